''' <summary>
''' 端数処理ViewのTreeViewにデータをバインドする為のView Model
''' </summary>
Public Class TreeViewModel_計算設定_端数処理
    Inherits SkClasses.Model.Collections.TreeView_Model

    ''' <summary>
    ''' Passes empty text, zero line and level, and a Nothing item to the base; the string
    ''' properties declared here stay Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New("", "", "", 0, 0, False, "", Nothing)
        ' Every constructor sets _Visible to True, so nodes start visible until a caller changes
        ' it.
        _Visible = True
    End Sub

    ''' <summary>
    ''' A category node (Kihon_ViewModel_KeisanSettei.HasuSyoriTreeUpdate.vb): only its 明細区分, which is also its
    ''' 親明細区分.
    ''' </summary>
    Public Sub New(ByVal HyoujyunUser As String, ByVal ID As String, ByVal ParentID As String, ByVal Line As Integer, Level As Integer, ByVal Expand As Boolean, ByVal Text As String, ByVal Item As Object, ByVal MeisaiKubun As String)
        ' Fills the remaining arguments with False and empty strings, so through the 15-argument
        ' form 親明細区分 ends up equal to MeisaiKubun.
        Me.New(HyoujyunUser, ID, ParentID, Line, Level, Expand, Text, Item, MeisaiKubun, False, "", "", "", "", "")
    End Sub

    ''' <summary>
    ''' As the 15-argument form, with no 参照設定ID (Kihon_ViewModel_KeisanSettei.HasuSyoriTreeUpdate.vb, 機械運転).
    ''' </summary>
    Public Sub New(ByVal HyoujyunUser As String, ByVal ID As String, ByVal ParentID As String, ByVal Line As Integer, Level As Integer, ByVal Expand As Boolean, ByVal Text As String, ByVal Item As Object, ByVal MeisaiKubun As String, ByVal 共通仮設費 As Boolean, ByVal UtiwakeType As String, ByVal Kubun As String, ByVal KubunMei As String, ByVal Taisyo As String)
        Me.New(HyoujyunUser, ID, ParentID, Line, Level, Expand, Text, Item, MeisaiKubun, 共通仮設費, UtiwakeType, Kubun, KubunMei, Taisyo, "")
    End Sub

    ''' <summary>
    ''' 特殊
    ''' </summary>
    Public Sub New(ByVal HyoujyunUser As String, ByVal ID As String, ByVal ParentID As String, ByVal Line As Integer, Level As Integer, ByVal Expand As Boolean, ByVal Text As String, ByVal Item As Object, ByVal MeisaiKubun As String, ByVal 共通仮設費 As Boolean, ByVal UtiwakeType As String, ByVal Kubun As String, ByVal KubunMei As String, ByVal Taisyo As String, ByVal 参照設定ID As String, ByVal OyaMeisaiKubun As String)
        ' This form and the 17-argument form take 親明細区分 from a separate argument; the 9-, 14- and
        ' 15-argument forms copy MeisaiKubun into it instead.
        MyBase.New(HyoujyunUser, ID, ParentID, Line, Level, Expand, Text, Item)
        Me.明細区分 = MeisaiKubun
        ' The Kubun argument goes into 明細集計区分. No constructor here sets 区分, 親明細区分名 or キーワード, so
        ' they start as Nothing.
        Me.明細集計区分 = Kubun
        Me.明細区分名 = KubunMei
        Me.内訳種類 = UtiwakeType
        Me.Is共通仮設費 = 共通仮設費
        Me.設定対象項目 = Taisyo
        Me.設定ID = 参照設定ID
        Me.親明細区分 = OyaMeisaiKubun
        Me._Visible = True
    End Sub

    ''' <summary>
    ''' Makes the same assignments as the 16-argument form plus the background colour code. The
    ''' constructor bodies are written out separately rather than chained, so a field added to one
    ''' must be added to the others.
    ''' </summary>
    Public Sub New(ByVal HyoujyunUser As String, ByVal ID As String, ByVal ParentID As String, ByVal Line As Integer, Level As Integer, ByVal Expand As Boolean, ByVal Text As String, ByVal Item As Object, ByVal MeisaiKubun As String, ByVal 共通仮設費 As Boolean, ByVal UtiwakeType As String, ByVal Kubun As String, ByVal KubunMei As String, ByVal Taisyo As String, ByVal 参照設定ID As String, ByVal OyaMeisaiKubun As String, ByVal BackGroudColorCode As String)
        MyBase.New(HyoujyunUser, ID, ParentID, Line, Level, Expand, Text, Item)
        Me.明細区分 = MeisaiKubun
        Me.明細集計区分 = Kubun
        Me.明細区分名 = KubunMei
        Me.内訳種類 = UtiwakeType
        Me.Is共通仮設費 = 共通仮設費
        Me.設定対象項目 = Taisyo
        Me.設定ID = 参照設定ID
        Me.親明細区分 = OyaMeisaiKubun
        Me._Background_ColorCode = BackGroudColorCode
        Me._Visible = True
    End Sub

    Public Sub New(ByVal HyoujyunUser As String, ByVal ID As String, ByVal ParentID As String, ByVal Line As Integer, Level As Integer, ByVal Expand As Boolean, ByVal Text As String, ByVal Item As Object, ByVal MeisaiKubun As String, ByVal 共通仮設費 As Boolean, ByVal UtiwakeType As String, ByVal Kubun As String, ByVal KubunMei As String, ByVal Taisyo As String, ByVal 参照設定ID As String)
        MyBase.New(HyoujyunUser, ID, ParentID, Line, Level, Expand, Text, Item)
        Me.明細区分 = MeisaiKubun
        Me.明細集計区分 = Kubun
        Me.明細区分名 = KubunMei
        Me.内訳種類 = UtiwakeType
        Me.Is共通仮設費 = 共通仮設費
        Me.設定対象項目 = Taisyo
        Me.設定ID = 参照設定ID
        ' The node's own 明細区分 doubles as its 親明細区分; for example, MeisaiKubun "A" gives both
        ' properties "A".
        Me.親明細区分 = MeisaiKubun
        Me._Visible = True
    End Sub

    ''' <summary>
    ''' Reads and writes the base class's _Text directly; the setter raises no notification, which
    ''' 名称更新 adds.
    ''' </summary>
    Public Property 名称 As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property

    ''' <summary>
    ''' The properties from here on are plain storage. Their setters raise no PropertyChanged, so a
    ''' binding sees a change only if some caller raises it.
    ''' </summary>
    Private _明細区分 As String
    Public Property 明細区分 As String
        Get
            Return _明細区分
        End Get
        Set(value As String)
            _明細区分 = value
        End Set
    End Property

    Private _親明細区分 As String
    Public Property 親明細区分 As String
        Get
            Return _親明細区分
        End Get
        Set(value As String)
            _親明細区分 = value
        End Set
    End Property

    Private _親明細区分名 As String
    Public Property 親明細区分名 As String
        Get
            Return _親明細区分名
        End Get
        Set(value As String)
            _親明細区分名 = value
        End Set
    End Property

    Private _明細区分名 As String
    Public Property 明細区分名 As String
        Get
            Return _明細区分名
        End Get
        Set(value As String)
            _明細区分名 = value
        End Set
    End Property

    Private _設定対象項目 As String
    Public Property 設定対象項目 As String
        Get
            Return _設定対象項目
        End Get
        Set(value As String)
            _設定対象項目 = value
        End Set
    End Property

    Private _明細集計区分 As String
    Public Property 明細集計区分 As String
        Get
            Return _明細集計区分
        End Get
        Set(value As String)
            _明細集計区分 = value
        End Set
    End Property

    ''' <summary>
    ''' 区分 is separate from 明細区分 and 明細集計区分 and is written only through this setter.
    ''' </summary>
    Private _区分 As String
    Public Property 区分 As String
        Get
            Return _区分
        End Get
        Set(value As String)
            _区分 = value
        End Set
    End Property

    Private _Is共通仮設費 As Boolean
    Public Property Is共通仮設費 As Boolean
        Get
            Return _Is共通仮設費
        End Get
        Set(value As Boolean)
            _Is共通仮設費 = value
        End Set
    End Property


    ''' <summary>
    ''' 表示用
    ''' </summary>
    Public ReadOnly Property 直工共通仮設費 As String
        Get
            ' Computed on every read: False gives "直工" and True gives "共通仮設費".
            If Me.Is共通仮設費 = False Then
                Return "直工"
            Else
                Return "共通仮設費"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Receives the UtiwakeType argument; nodes built with the 9-argument form get an empty string.
    ''' </summary>
    Private _内訳種類 As String
    Public Property 内訳種類 As String
        Get
            Return _内訳種類
        End Get
        Set(value As String)
            _内訳種類 = value
        End Set
    End Property


    ''' <summary>
    ''' Holds the 参照設定ID argument, which is an empty string for nodes built with the 9- or
    ''' 14-argument forms.
    ''' </summary>
    Private _設定ID As String
    Public Property 設定ID As String
        Get
            Return _設定ID
        End Get
        Set(value As String)
            _設定ID = value
        End Set
    End Property


    ''' <summary>
    ''' Use this rather than the 名称 setter when bound views must refresh.
    ''' </summary>
    Public Sub 名称更新(new名称 As String)
        名称 = new名称
        ' The notification goes out under the names "名称" and "Text", so bindings on either refresh.
        OnPropertyChanged("名称")
        OnPropertyChanged("Text")

    End Sub

    ''' <summary>
    ''' キーワード
    ''' </summary>
    Private _キーワード As String
    Public Property キーワード As String
        Get
            Return _キーワード
        End Get
        Set(value As String)
            _キーワード = value
        End Set
    End Property

End Class
