' Declares the shared state of a partial WPF user control: dictionaries, lists, a spread grid and
' template data exposed as public properties, plus private flags, counters and copy buffers for
' editing and dragging, and tooltip objects. Several private fields are read once from
' Application.Current.Properties by key, so the application must store those objects under those
' keys before the control is created. The three hand-written properties at the end just pass
' values to private fields.
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses.Common.SkLog
Imports H2Classes.Model

Partial Public Class H2_InsatuSttei_UC
    Inherits System.Windows.Controls.UserControl
    Implements IDisposable

    ''' <summary>
    ''' TryCast yields Nothing when the key is absent or holds another type, so this field can be
    ''' Nothing and should be checked before use.
    ''' </summary>
    Private Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
    Private H2_Insatu_ViewModel1 As New H2_Insatu_ViewModel
    ''' <summary>
    ''' These auto-properties start with empty instances, so they are not Nothing unless a caller
    ''' assigns Nothing.
    ''' </summary>
    Public Property _dic帳票パターン As New Dictionary(Of String, Object)
    Public Property _dic帳票定義 As New Dictionary(Of String, Object)

    Public Property _dicコード付替 As New Dictionary(Of String, Object)

    Public Property _dic設定値 As New Dictionary(Of String, Object)

    Public Property _dic定数 As New Dictionary(Of String, Object)

    Public Property _dic基本項目 As New Dictionary(Of String, String)

    Public Property _dic追加項目 As New Dictionary(Of String, String)

    Public Property _strTemplateExcelFileWorkPath As String

    Public Property _strWorkExcelFileFullPath As String

    Public Property _strPaternID As String

    Public Property _gcSSImage As New GcSpreadGrid
    Public Property _lstU000_U040_Kijyun As New List(Of Row_U000_U040)
    Public Property _lstU000_U040_Taisyo As New List(Of Row_U000_U040)
    Public Property _strExcelFilePath As String

    Private _recTemplateProperty As New TemplateProperty
    Private _dic任意登録項目 As New Dictionary(Of String, String)

    Private _lstKomokumei As New List(Of DataSet_Sonota.T400Row)

    Private _intGcSSFiledKomokuMenuHeader_F As Integer = 0

    Private _intGcSSNiniKomokuMenuHeader_F As Integer = 0

    Private _strgcssFiledKomoku_Copy As String = ""

    Private _strGcSSNiniKomoku_Copy As String = ""

    Private _intPopUpMenuGyo_FiledKomoku As Integer = 0

    Private _intPopUpMenuGyo_NiniKomoku As Integer = 0

    Private _RemovedPosition As String

    Private _TemplateActiveCell As Cell

    Private _ToolTip1 As New System.Windows.Controls.ToolTip

    Private _dtToolTip As New System.Windows.Threading.DispatcherTimer

    Private ImageScrollBarVisible As Boolean = True

    Private UCBackgroundColor As System.Windows.Media.SolidColorBrush = Nothing

    Private ImageScale As Double = 1
    Private _IsTemplateEditingFiledKomoku As Boolean = False

    Private _IsTemplateEditingNiniKoumoku As Boolean = False

    Private _IsNiniKomokuEditing As Boolean = False
    Private _IsFiledKomokuEditing As Boolean = False

    Private _IsCellDragging As Boolean = False
    Private _DragFrom As String = ""
    Private _EditingRowIdx As Integer
    Private _InitFlg As Integer = 0
    Private _InitTemplateReadFlg As Integer = 1
    Private _IsKomokuExist As Boolean = False
    Private _strMode As String = ""
    ''' <summary>
    ''' Like Global_Variable, this field and the two log fields below come from
    ''' Application.Current.Properties and are Nothing if their keys are missing or hold another
    ''' type.
    ''' </summary>
    Private _dsSonota As DataSet_Sonota = TryCast(Application.Current.Properties("dataset_sonota"), DataSet_Sonota)
    Private _lstT400 As New List(Of DataSet_Sonota.T400Row)
    Private myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Private myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)

    Private _intgcssFiledKomoku_CopyRowCount As Integer
    Private _intgcSSNiniKomoku_CopyRowCount As Integer

    Private disposedValue As Boolean


    ''' <summary>
    ''' Field initializers run before InitializeComponent here, so the Application.Current lookups
    ''' and new collections already exist when the XAML loads.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Starts as True through its backing field, and any value is stored unchanged with no change
    ''' notification.
    ''' </summary>
    Public Property _ImageScrollBarVisible As Boolean
        Get
            Return ImageScrollBarVisible
        End Get
        Set(value As Boolean)
            ImageScrollBarVisible = value
        End Set
    End Property

    Public Property _UCBackgroundColor As System.Windows.Media.SolidColorBrush
        Get
            Return UCBackgroundColor
        End Get
        Set(value As System.Windows.Media.SolidColorBrush)
            UCBackgroundColor = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1, and any Double, including zero or negative values, is stored without checks.
    ''' </summary>
    Public Property _ImageScale As Double
        Get
            Return ImageScale
        End Get
        Set(value As Double)
            ImageScale = value
        End Set
    End Property

End Class
