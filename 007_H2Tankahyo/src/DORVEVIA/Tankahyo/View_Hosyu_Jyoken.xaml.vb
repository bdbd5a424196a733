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

Namespace Global.DORVEVIA.Tankahyo
    <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public Class View_Hosyu_Jyoken
        Inherits Window
        Implements IDisposable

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

        Dim _intRoeOld As Integer = -1
        Private _lstKensakuTaisyoMeisai As List(Of H2Classes.Model.KensakuTaisyoMeisai_Model) = New List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
        Private _lst検索対象 As List(Of H2Classes.Model.検索対象) = New List(Of H2Classes.Model.検索対象)
        Private _dic階層All As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        Private _bln編集F As Boolean = False
        Private _blnTextBox_コード_一覧定義_TextChangedF As Boolean = False
        Private _intGcSpreadGrid_CsvPlusMenuHeader_F As Integer = 0
        Private _strGcSpreadGrid_CsvPlus_Copy As String = ""
        Private _intPopUpMenuGyo_FiledKomoku As Integer = 0
        Private _intGcSpreadGrid_CsvPlus_CopyRowCount As Integer
        Private _intgcSSNiniKomoku_CopyRowCount As Integer
        Private disposedValue As Boolean

        Friend WithEvents RowDefinition_0 As RowDefinition
        Friend WithEvents RowDefinition_1 As RowDefinition
        Friend WithEvents RowDefinition_2 As RowDefinition
        Friend WithEvents RowDefinition_3 As RowDefinition
        Friend WithEvents TextBlock_基準地区名 As TextBlock
        Friend WithEvents TextBlock_コード As TextBlock
        Friend WithEvents TextBlock_単価表名 As TextBlock
        Friend WithEvents Button_ソート表示順 As Button
        Friend WithEvents Button_ソートList順 As Button
        Friend WithEvents ComboBo_参照元 As ComboBox
        Friend WithEvents Button_参照実行 As Button
        Friend WithEvents Button_行追加 As Button
        Friend WithEvents TextBox_追加行数 As TextBox
        Friend WithEvents StackPanel_Template As StackPanel
        Friend WithEvents Button_削除 As Button
        Friend WithEvents Button_テスト実行 As Button
        Friend WithEvents Button_OK As Button
        Friend WithEvents Button_Cancel As Button
        Friend WithEvents GcSpreadGrid_CsvPlus As ExGcSpreadGrid
        Friend WithEvents TabControl_設定 As TabControl
        Friend WithEvents TabItem_検索結果 As TabItem
        Friend WithEvents Grid_検索結果 As Grid
        Friend WithEvents StackPanel_一覧定義文字列作成 As StackPanel
        Friend WithEvents Button_自動作成 As Button
        Friend WithEvents Label_spKubun As Label
        Friend WithEvents ComboBox_spKubun As ComboBox
        Friend WithEvents TextBox_タイトル名 As TextBox
        Friend WithEvents GcSpreadGrid_コード_一覧定義 As ExGcSpreadGrid
        Friend WithEvents StackPanel_一覧定義選択 As StackPanel
        Friend WithEvents ComboBox_一覧定義選択 As DORVEVIA.Select.Select_View_ComboBox
        Friend WithEvents Button_定義編集_作成 As Button
        Friend WithEvents Button_OK_定義選択 As Button
        Friend WithEvents Button_Cancel_定義選択 As Button
        Friend WithEvents Button_一覧定義作成 As Button
        Friend WithEvents TextBox_検索コード As TextBox
        Friend WithEvents TextBox_検索キーワード As TextBox
        Friend WithEvents TextBox_除外検索キーワード As TextBox
        Friend WithEvents TextBox_有効キーワード As TextBox
        Friend WithEvents Label_所用時間 As Label
        Friend WithEvents Label_対象データ As Label
        Friend WithEvents Label_検索エンジン As Label
        Friend WithEvents TabItem_一覧定義_旧 As TabItem
        Friend WithEvents StackPanel_一覧定義_旧 As StackPanel
        Friend WithEvents Label_spKubun_旧 As Label
        Friend WithEvents ComboBox_spKubun_旧 As ComboBox
        Friend WithEvents TextBox_タイトル名_旧 As TextBox
        Friend WithEvents TextBox_コード_一覧定義_旧 As TextBox
        Friend WithEvents TabItem_パラメータ As TabItem
        Friend WithEvents WrapPanel_パラメータ As WrapPanel
        Friend WithEvents CheckBox_締固め密度 As CheckBox
        Friend WithEvents TextBox_締固め密度_国 As TextBox
        Friend WithEvents TextBox_締固め密度_都 As TextBox
        Friend WithEvents CheckBox_変数_締固め密度 As CheckBox
        Friend WithEvents TextBox_変数_締固め密度_国 As TextBox
        Friend WithEvents TextBox_変数_締固め密度_都 As TextBox
        Friend WithEvents CheckBox_厚み補正 As CheckBox
        Friend WithEvents TextBox_厚み補正_国 As TextBox
        Friend WithEvents TextBox_厚み補正_都 As TextBox
        Friend WithEvents CheckBox_変数_厚み補正 As CheckBox
        Friend WithEvents TextBox_変数_厚み補正_国 As TextBox
        Friend WithEvents TextBox_変数_厚み補正_都 As TextBox
        Friend WithEvents CheckBox_散布量補正 As CheckBox
        Friend WithEvents TextBox_散布量補正 As TextBox
        Friend WithEvents CheckBox_乳剤補正 As CheckBox
        Friend WithEvents TextBox_乳剤補正 As TextBox
        Friend WithEvents CheckBox_全明細補正 As CheckBox
        Friend WithEvents TextBox_全明細補正 As TextBox
        Friend WithEvents CheckBox_削除 As CheckBox
        Friend WithEvents CheckBox_下限 As CheckBox
        Friend WithEvents CheckBox_下限_含 As CheckBox
        Friend WithEvents TextBox_下限 As TextBox
        Friend WithEvents CheckBox_上限 As CheckBox
        Friend WithEvents CheckBox_上限_含 As CheckBox
        Friend WithEvents TextBox_上限 As TextBox
        Friend WithEvents CheckBox_表示 As CheckBox
        Friend WithEvents TextBox_表示 As TextBox
        Friend WithEvents CheckBox_単価係数 As CheckBox
        Friend WithEvents TextBox_単価係数 As TextBox
        Friend WithEvents CheckBox_ブロック数 As CheckBox
        Friend WithEvents TextBox_ブロック数 As TextBox
        Friend WithEvents TextBlock_編集 As TextBlock
        Friend WithEvents ExDataGrid_検索結果 As ExDataGrid
        Friend WithEvents TextBlock_項目名 As TextBlock
        Friend WithEvents TextBlock_説明 As TextBox
        Friend WithEvents GcSpreadGrid_改訂履歴 As ExGcSpreadGrid

        Public Sub New()
            InitializeComponent()
        End Sub

        Private Sub H2_sp_Tankahyo_Initialized(sender As Object, e As EventArgs)

            Try

                ' アイコンの設定
                Dim resourceManager As New ResourceManager()
                Me.Icon = resourceManager.CreateBitmapSource("Printer_32px_1")

                AddHandler Me.GcSpreadGrid_CsvPlus.CellBeginEdit, AddressOf GcSpreadGrid_CsvPlus_CellBeginEdit
                AddHandler Me.GcSpreadGrid_CsvPlus.CellEditEnded, AddressOf GcSpreadGrid_CsvPlus_CellEditEnded

                Me.GcSpreadGrid_CsvPlus.CanUserEditFormula = True

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End Try

        End Sub

        Private Sub H2_sp_Tankahyo_GotFocus(sender As Object, e As RoutedEventArgs)
            Me.Topmost = False
        End Sub


        Private Sub View_Hosyu_Jyoken_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            Try

                Dim vm As New H2_ViewModelClass
                vm.path取得(_dic設定)

                If _strMode = "一覧定義編集" Then
                    一覧定義選択()
                ElseIf _strMode = "追加データ編集" Then
                    追加条件編集()
                Else
                    MessageBox.Show("Modeが違います →" & _strMode)
                End If

                If (_dic設定.ContainsKey("一覧定義パス")) AndAlso (Not (String.IsNullOrEmpty(CStr(_dic設定("一覧定義パス"))))) Then
                    Me.ComboBox_一覧定義選択_準備(_str一覧定義_全)
                    If Not H2_SP_Yobidashi.gblnEH公土研 Then
                        Dim vm_k As New ViewModel_Kensaku
                        _lst検索対象 = vm_k.マスターテキスト読込("", _lst検索対象)
                        _dic階層All = TryCast(Application.Current.Properties("T116_基礎単価_明細_dic階層"), Dictionary(Of Integer, String))

                    End If

                    ' 基準コードコンボボックス
                    Me.ComboBox_spKubun.ItemsSource = Me.lst基準コード
                    Me.ComboBox_spKubun_旧.ItemsSource = Me.lst基準コード

                    Me.TabItem_パラメータ.Height = 0
                    Me.TabItem_一覧定義_旧.Height = 0
                    Me.TabItem_検索結果.Height = 0

                    Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "④")
                End If

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                MessageBox.Show("View_Hosyu_Jyoken_Loaded に失敗しました" & vbCrLf & ex.Message)
            End Try
        End Sub

    End Class
End Namespace
