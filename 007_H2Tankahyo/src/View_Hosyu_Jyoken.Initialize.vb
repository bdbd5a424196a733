Option Explicit On

Imports H2.Tankahyo
Imports System.Windows
Imports System.Windows.Controls
Imports System.Data.SqlClient
Imports System.Globalization
Imports GrapeCity.Windows.SpreadGrid
Imports DORVEVIA.Kihon
Imports DORVEVIA.Select
Imports DORVEVIA.Sekisan

Imports H2Classes.Model
Imports H2Classes.ViewModel

Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF
Imports SkClasses.WPF.Design
Imports SkClasses.WPF.Gakusyu
Imports SkClasses.WPF.Windows
Imports SkClasses.WPF.Windows.Controls
Imports SkClasses.WPF.Windows.SpreadGrid
Imports SkProtection.SkProtection

    Partial Public Class View_Hosyu_Jyoken
        Inherits Window
        Implements IDisposable

        ''' <summary>
        ''' TryCast gives Nothing when the application property is missing or holds another type,
        ''' and every Catch block in this class writes through these two loggers.
        ''' </summary>
        Dim myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
        Dim myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)

        Dim Global_Protect As SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection_GI)

        Dim Global_CultureInfo As CultureInfo = TryCast(Application.Current.Properties("ci"), CultureInfo)
        Dim skData As SkStringData = New SkClasses.Common.SkStringMath.SkStringData

        Public Property lstJyokenClass As List(Of JyokenClass) = New List(Of JyokenClass)
        Public Property lstSP_CsvPlus As List(Of SP_CsvPlus) = New List(Of SP_CsvPlus)
        Public Property str終了モード As String = ""
        Public Property dic設定 As Dictionary(Of String, Object)
        Public Property strCsvPlus_org As String
        Public Property str単価表コード As String
        Public Property str単価表名 As String
        Public Property strMode As String
        Public Property str一覧定義_全 As String
        Public Property str一覧定義_選択 As String
        Public Property lst基準コード As List(Of ListClass) = New List(Of ListClass)

        ''' <summary>
        ''' Button_ソート sets this back to -1 before each re-sort.
        ''' </summary>
        Dim _intRoeOld As Integer = -1
        ''' <summary>
        ''' This list is handed to each View_Hosyu_kisoItiran dialog opened from 一覧定義編集.
        ''' </summary>
        Private _lstKensakuTaisyoMeisai As List(Of H2Classes.Model.KensakuTaisyoMeisai_Model) = New List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
        ''' <summary>
        ''' This is filled in Loaded only when a 一覧定義パス is configured and gblnEH公土研 is False.
        ''' Otherwise it stays empty.
        ''' </summary>
        Private _lst検索対象 As List(Of H2Classes.Model.検索対象) = New List(Of H2Classes.Model.検索対象)
        Private _dic階層All As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        Private _bln編集F As Boolean = False
        ''' <summary>
        ''' ComboBox_spKubun_SelectionChanged raises this flag while it writes the textboxes. Both
        ''' TextChanged handlers return early while it is True, so those writes never call
        ''' 一覧定義_SS更新.
        ''' </summary>
        Private _blnTextBox_コード_一覧定義_TextChangedF As Boolean = False
        Private _intGcSpreadGrid_CsvPlusMenuHeader_F As Integer = 0
        Private _strGcSpreadGrid_CsvPlus_Copy As String = ""
        Private _intPopUpMenuGyo_FiledKomoku As Integer = 0
        Private _intGcSpreadGrid_CsvPlus_CopyRowCount As Integer
        Private _intgcSSNiniKomoku_CopyRowCount As Integer
        Private disposedValue As Boolean


        Public Sub New()
            InitializeComponent()
        End Sub

        Private Sub H2_sp_Tankahyo_Initialized(sender As Object, e As EventArgs)

            Try

                ' アイコンの設定
                Dim resourceManager As New ResourceManager()
                Me.Icon = resourceManager.CreateBitmapSource("Printer_32px_1")

                ' These handlers are attached in Initialized, so they are already in place before
                ' Loaded runs.
                AddHandler Me.GcSpreadGrid_CsvPlus.CellBeginEdit, AddressOf GcSpreadGrid_CsvPlus_CellBeginEdit
                AddHandler Me.GcSpreadGrid_CsvPlus.CellEditEnded, AddressOf GcSpreadGrid_CsvPlus_CellEditEnded

                Me.GcSpreadGrid_CsvPlus.CanUserEditFormula = True

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End Try

        End Sub

        Private Sub H2_sp_Tankahyo_GotFocus(sender As Object, e As RoutedEventArgs)
            ' Topmost is cleared each time the window gets focus.
            Me.Topmost = False
        End Sub


        Private Sub View_Hosyu_Jyoken_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            Try

                Dim vm As New H2_ViewModelClass
                ' _dic設定 is read below with ContainsKey, so if it is still Nothing here, Loaded
                ' ends in the Catch and shows a message.
                vm.path取得(_dic設定)

                ' strMode must be set by the caller before the window opens. Any other value shows
                ' a message, but the rest of Loaded still runs.
                If _strMode = "一覧定義編集" Then
                    一覧定義選択()
                ElseIf _strMode = "追加データ編集" Then
                    追加条件編集()
                Else
                    MessageBox.Show("Modeが違います →" & _strMode)
                End If

                ' The list-definition setup runs only when the key exists and its value is
                ' non-empty.
                If (_dic設定.ContainsKey("一覧定義パス")) AndAlso (Not (String.IsNullOrEmpty(CStr(_dic設定("一覧定義パス"))))) Then
                    Me.ComboBox_一覧定義選択_準備(_str一覧定義_全)
                    If Not H2_SP_Yobidashi.gblnEH公土研 Then
                        Dim vm_k As New ViewModel_Kensaku
                        _lst検索対象 = vm_k.マスターテキスト読込("", _lst検索対象)
                        ' The cast gives Nothing if the application property is absent.
                        _dic階層All = TryCast(Application.Current.Properties("T116_基礎単価_明細_dic階層"), Dictionary(Of Integer, String))

                    End If

                    ' 基準コードコンボボックス
                    Me.ComboBox_spKubun.ItemsSource = Me.lst基準コード
                    ' Both combos are bound to the same list instance.
                    Me.ComboBox_spKubun_旧.ItemsSource = Me.lst基準コード

                    ' A height of 0 hides these tab headers while the items stay in the
                    ' TabControl.
                    Me.TabItem_パラメータ.Height = 0
                    Me.TabItem_一覧定義_旧.Height = 0
                    Me.TabItem_検索結果.Height = 0

                    Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "④")
                End If

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                ' Unlike the other handlers, Loaded also shows the error to the user.
                MessageBox.Show("View_Hosyu_Jyoken_Loaded に失敗しました" & vbCrLf & ex.Message)
            End Try
        End Sub

    End Class
