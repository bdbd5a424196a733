' Shows a maintenance dialog for one construction package: its name and code, the applied standard
' unit-price district, a grid of condition rows and a grid of composition detail rows, with tabs
' that filter both grids by composition number. The caller fills the public properties before the
' window loads. The Loaded handler builds the detail list through ViewModel_Hosyu_Kosei and
' formats one header string per condition row. Each closing button sets DialogResult, and all but
' Cancel write a mode into str終了モード ("OK", "テスト" or "参照実行[_]" plus a district name) so the caller
' can tell which action ended the dialog. Errors in those handlers are logged and leave the window
' open.
Option Explicit On

Imports System.Collections.Generic
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses
Imports H2Classes
Imports H2Classes.Model
Imports H2.Kiniri

Public Class View_Hosyu_Kosei
    Implements IDisposable

    ''' <summary>
    ''' The logging objects come from Application.Current.Properties via TryCast, so each is Nothing
    ''' if its key is absent or holds another type; the catch blocks below write through both logs.
    ''' </summary>
    Dim myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Dim myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    Dim Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(System.Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Dim Global_CultureInfo As System.Globalization.CultureInfo = TryCast(System.Windows.Application.Current.Properties("ci"), System.Globalization.CultureInfo)
    Dim skData As New SkClasses.Common.SkStringMath.SkStringData


    Public Property lstJyokenClass As New List(Of JyokenClass)
    Public Property str終了モード As String = ""

    ''' <summary>
    ''' Read in Loaded for the key 適用基準単価, with an empty string as the default when the key is
    ''' missing.
    ''' </summary>
    Public Property dic設定 As Dictionary(Of String, Object)

    Public Property lstKensakuTaisyoMeisai As New List(Of KensakuTaisyoMeisai_Model)
    Public Property Sp_Kagami As Sp_Kagami       '施工パッケージ鏡明細データ　単価表番号名から、アクセス条件から取得
    Public Property lstSp_JyokenClass As List(Of Sp_JyokenClass)     '施工パッケージ条件マスタデータ
    Public Property lstSP_KoseiClass As List(Of SP_KoseiClass)       '施工パッケージ構成マスタデータ
    Public Property lstSP_KoseihiClass As List(Of SP_KoseihiClass)   '施工パッケージ構成費用区分マスタデータ
    ''' <summary>
    ''' Passed with the detail rows to Set_Csv追加構成 when OK is pressed.
    ''' </summary>
    Public Property str追加構成 As String = ""

    ''' <summary>
    ''' Holds one entry per condition row, with ID set to 構成番号 and Name to the formatted header, so
    ''' tab filtering can match on ID.
    ''' </summary>
    Private _lst_条件 As New List(Of ListClass)
    Private _lstTankahyou_Meisai As New List(Of Tankahyou_Meisai)

    Private Sub View_Hosyu_Kosei_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim cmDic As New SkClasses.Common.Dictionary
        If lstJyokenClass.Count > 0 Then
            Me.TextBlock_単価表名.Text = lstJyokenClass(0).C_Name.Trim
            Me.TextBlock_コード.Text = lstJyokenClass(0).C_code.Trim
        End If
        Dim eh4 As String = cmDic.ValueGet(Me.dic設定, "適用基準単価", "")
        If eh4.Length > 2 Then
            If eh4.Substring(0, 2) = "EH" Then eh4 = eh4.Substring(2)
        End If

        ' The "EH" prefix is dropped only when the value is longer than two characters, so "EH12"
        ' shows as "［12］" while a bare "EH" stays as "［EH］"; a blank value shows the 指定なし
        ' placeholder.
        Dim eh5 As String = cmDic.ValueGet(Me.dic設定, "適用基準単価", "")
        If eh5.Length > 2 Then
            If eh5.Substring(0, 2) = "EH" Then eh5 = eh5.Substring(2)
        End If
        If String.IsNullOrWhiteSpace(eh5) Then
            eh5 = "［" & "指定なし" & "］"
        Else
            eh5 = "［" & eh5 & "］"
        End If
        Me.TextBlock_基準地区名.Text = eh5


        Me.Title = "施工パッケージ保守"


        Dim vm_H As New ViewModel_Hosyu_Kosei
        ' The detail list is kept in a field so the tab handler can filter it later.
        Me._lstTankahyou_Meisai = vm_H.構成データ準備_All(Me._lstSP_KoseiClass)
        Dim list_c01 As New List(Of ListClass)
        ' Tab 0 is the show-all entry, and each following tab comes from one composition; for
        ' every tab but the first, the tab handler converts the selected item's Name with CInt, so
        ' those names must be numeric.
        list_c01.Add(New ListClass(1, "全表示", "1"))

        For Each k010 As SP_KoseiClass In Me.lstSP_KoseiClass
            list_c01.Add(New ListClass(1, k010.C_code_branch, "2"))
        Next
        Me.TabControl_構成.ItemsSource = list_c01
        Me.GcSpreadGrid_明細.ItemsSource = Me._lstTankahyou_Meisai

        '条件データ準備
        _lst_条件.Clear()
        For Each sp_j1 As Sp_JyokenClass In Me.lstSp_JyokenClass
            Dim cd1 As New ListClass

            ' Each condition row is tab-separated: fields 1 to 10 are the ten condition labels and
            ' fields 16 to 25 their paired texts, so 条件 needs at least 26 fields; the selected
            ' numbers are the comma-separated 条件選択番号 entry of Rem2.
            Dim kosei_header_C() As String = Microsoft.VisualBasic.Split(sp_j1.条件, vbTab)
            Dim kosei_header As String = ""
            Dim cs() As String = Microsoft.VisualBasic.Split(skData.PrmGet(sp_j1.Rem2, "条件選択番号"), ",")
            ' This warns and does not stop the load; a row with fewer than ten entries is skipped,
            ' since the loop below reads cs(0) to cs(9).
            If cs.Count < 11 Then
                MessageBox.Show("データ不正　条件選択番号が不正です。→" & sp_j1.Rem2)
            End If
            If cs.Count < 10 Then Continue For
            For ii As Integer = 0 To 9
                ' Only conditions with a non-blank label contribute; for example, label "A" at
                ' field 1, cs(0) = "3" and "B" at field 16 give "J1_A:3_B", and later parts are
                ' joined with two spaces.
                If String.IsNullOrWhiteSpace(kosei_header_C(ii + 1)) = False Then
                    If String.IsNullOrWhiteSpace(kosei_header) = False Then
                        kosei_header = kosei_header & "  "
                    End If
                    kosei_header = kosei_header & "J" & (ii + 1).ToString & "_" & kosei_header_C(ii + 1)
                    kosei_header = kosei_header & ":" & cs(ii) & "_" & kosei_header_C(ii + 1 + 15)
                End If
            Next
            cd1.ID = sp_j1.構成番号
            cd1.Name = kosei_header
            Me._lst_条件.Add(cd1)
        Next
        Me.GcSpreadGrid_条件.ItemsSource = Me._lst_条件
    End Sub
    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim vmH As New ViewModel_Hosyu_Kosei
            ' A False result keeps the dialog open and leaves the mode unchanged.
            If vmH.Set_Csv追加構成(Me._lstTankahyou_Meisai, Me.str追加構成) = False Then Return


            Me.DialogResult = True
            Me._str終了モード = "OK"

            Me.Close()
        Catch ex As Exception
            ' The exception message is logged as a warning to both logs, and the dialog stays
            ' open.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return
        End Try
    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
        ' Cancel leaves str終了モード at its initial empty string.
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub Button_Help_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub GcSpreadGrid_Itiran_Kaiso_SelectionChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub TabControl_構成_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The selected item's Name is read through late binding before the index check; on tab 0
        ' it is read but not converted.
        Dim mk As String = CType(Me.TabControl_構成.SelectedItem, Object).Name
        If Me.TabControl_構成.SelectedIndex = 0 Then
            Me.GcSpreadGrid_条件.ItemsSource = Me._lst_条件
            Me.GcSpreadGrid_明細.ItemsSource = Me._lstTankahyou_Meisai

        Else
            ' Both queries are deferred LINQ, evaluated when the grids enumerate them, and keep
            ' only rows whose ID or 構成番号 equals the tab's number.
            Me.GcSpreadGrid_条件.ItemsSource = (From x In Me._lst_条件 Where x.ID = CInt(mk))
            Me.GcSpreadGrid_明細.ItemsSource = (From x In Me._lstTankahyou_Meisai Where x.構成番号 = CInt(mk))

        End If
    End Sub

    Private Sub ExDataGrid_明細_GotFocus(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub ComboBox_単価補正値_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

    End Sub

    Private Sub GcSpreadGrid_明細_GotFocus(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub GcSpreadGrid_条件_GotFocus(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub Button_テスト実行_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Only a Yes answer proceeds; the prompt warns that data is updated before the test
            ' and that Cancel in this window will not undo it.
            If Windows.MessageBox.Show("テストを実行する前にデータを更新します。更新したデータは、この画面でキャンセルで終わっても元に戻せません。実行しますか", "テストモードの実行", MessageBoxButton.YesNo) <> MessageBoxResult.Yes Then Return
            Me.DialogResult = True
            Me._str終了モード = "テスト"
            Me.Close()
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return
        End Try
    End Sub

    Private Sub Button_参照実行_Click(sender As Object, e As RoutedEventArgs)

        Try
            ' A blank combo text stops here with a message asking the user to pick a reference
            ' district.
            If String.IsNullOrWhiteSpace(Me.ComboBo_参照元.Text) Then
                MessageBox.Show("参照する基準単価地区が指定されていません。「参照元」のコンボリストから参照する基準単価地区を選択してから実行してください。")
                Return
            End If

            Me.DialogResult = True
            ' The prefix and the selected item's Name are joined with "[_]", so a Name of K01
            ' gives "参照実行[_]K01" and the caller can split on that separator.
            Me._str終了モード = "参照実行" & "[_]" & Me.ComboBo_参照元.SelectedItem.Name
            Me.Close()
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return
        End Try
    End Sub

#Region "IDisposable Support"
    Dim disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Nothing is released here; the flag only marks the object as disposed, so repeated calls
        ' have no further effect.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
