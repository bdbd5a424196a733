' A modal dialog that lets the user pick one entry from a combo box filled from a hierarchy
' dictionary and returns the chosen ID through the public _strID field. The constructor stores the
' starting ID and dictionary. Loaded fills the list, preselects the starting ID and then opens the
' drop-down. SelectionChanged copies each new choice into _strID, and the OK and Cancel buttons
' set DialogResult so the caller knows whether to read it.
Imports System.Windows

''' <summary>
''' Innsatu_View_SelectCombobox.xaml の相互作用ロジック
''' </summary>
Public Class Innsatu_View_SelectCombobox
    Implements IDisposable


#Region "生成項目"

    ''' <summary>
    ''' アプリケーション環境情報
    ''' </summary>
    Private Global_Variable As H2Classes.Model.Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

#End Region

    Public _strID As String

    Private _dic階層 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

    ''' <summary>
    ''' イベントログ書込用のオブジェクト
    ''' </summary>
    Private myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    ''' <summary>
    ''' ファイルログ書込を行うオブジェクト
    ''' </summary>
    Private myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)


    Public Sub New(strID As String, dic階層 As Dictionary(Of String, Object))

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _strID = strID
        _dic階層 = dic階層

    End Sub


    Private Sub Innsatu_View_SelectCombobox_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        ' An empty dictionary skips filling, leaving the combo box with whatever items the markup
        ' gives it.
        If _dic階層.Count > 0 Then
            '選択コンボボックスを初期化する
            Call New H2.Innsatu.H2_Insatu_ViewModel().Select_View_ComboBox_listSet(SelectComboBox_1, _dic階層)
        End If
        ' A Nothing ID is normalized to an empty string and no item is preselected.
        If _strID Is Nothing OrElse _strID = "" Then
            _strID = ""
        Else
            ' A new row object carries the ID in both ID and Kaisou_ID and is assigned as the
            ' selection. Whether it matches a listed item depends on how the control compares
            ' items.
            Dim rc As New H2Classes.Model.Row_Select_Base
            rc.ID = _strID
            rc.Kaisou_ID = _strID
            rc.Kaisou_HyoujyunUser = 0
            SelectComboBox_1.SelectedItem = rc
        End If

        ' Opening is queued at ApplicationIdle priority, so it runs after pending layout and
        ' rendering of the filled list.
        Me.Dispatcher.BeginInvoke(New Action(
        Sub()
            SelectComboBox_1.IsDropDownOpen = True
        End Sub), Windows.Threading.DispatcherPriority.ApplicationIdle)

    End Sub

    Private Sub SelectComboBox_1_SelectionChanged(sender As Object, e As EventArgs)
        ' If the selection is cleared or is not a Row_Select_Base, the exception is swallowed and
        ' _strID keeps its previous value.
        Try
            Dim rc As New H2Classes.Model.Row_Select_Base
            rc = SelectComboBox_1.SelectedItem
            _strID = rc.ID
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        ' When shown with ShowDialog, setting DialogResult closes the window, and True tells the
        ' caller to use _strID.
        Me.DialogResult = True
    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = False
    End Sub


    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ''' <summary>
    ''' The flag only guards against repeated calls, because no resources are released here.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' オブジェクトの破棄
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


End Class
