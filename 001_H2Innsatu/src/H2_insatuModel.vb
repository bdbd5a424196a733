Imports SkClasses.Common.SkStringMath

Public Class H2_insatuModel

    Public Sub New()

    End Sub

End Class

''' <summary>
''' Holds one template record as text. Each property just stores and returns its backing field with
''' no validation. The read-only properties at the end derive report settings from 帳票種類 and from
''' key/value text in 定義情報.
''' </summary>
Public Class TemplateProperty

    ''' <summary>
    ''' Copies each argument to its backing field in the same order. 帳票種類 arrives as Integer but its
    ''' field is String, so it is stored as text; for example, 2 becomes "2".
    ''' </summary>
    Public Sub New(テンプレートID As String, テンプレート名 As String, 管理区分 As String, 帳票種類 As Integer,
                   対象表 As String, 表題出力条件 As String, 明細出力条件 As String, 表末1出力条件 As String, 表末2出力条件 As String, 表末3出力条件 As String, 表末4出力条件 As String, 表末5出力条件 As String,
                   出力範囲1 As String, 出力範囲2 As String, 出力範囲3 As String, Excel出力列 As String,
                   開始レコード1 As String, 終了レコード1 As String, 明細当行数1 As String, 開始レコード2 As String, 終了レコード2 As String, 明細当行数2 As String, 開始レコード3 As String, 終了レコード3 As String, 明細当行数3 As String,
                   定義情報 As String, 設定情報 As String, 経費明細情報 As String, 出力 As String, 備考 As String, 社内備考 As String, 開始日 As String, 終了日 As String, その他 As String)

        Me._テンプレートID = テンプレートID
        Me._テンプレート名 = テンプレート名
        Me._管理区分 = 管理区分
        Me._帳票種類 = 帳票種類
        Me._対象表 = 対象表
        Me._表題出力条件 = 表題出力条件
        Me._明細出力条件 = 明細出力条件
        Me._表末1出力条件 = 表末1出力条件
        Me._表末2出力条件 = 表末2出力条件
        Me._表末3出力条件 = 表末3出力条件
        Me._表末4出力条件 = 表末4出力条件
        Me._表末5出力条件 = 表末5出力条件
        Me._出力範囲1 = 出力範囲1
        Me._出力範囲2 = 出力範囲2
        Me._出力範囲3 = 出力範囲3
        Me._Excel出力列 = Excel出力列
        Me._開始レコード1 = 開始レコード1
        Me._終了レコード1 = 終了レコード1
        Me._明細当行数1 = 明細当行数1
        Me._開始レコード2 = 開始レコード2
        Me._終了レコード2 = 終了レコード2
        Me._明細当行数2 = 明細当行数2
        Me._開始レコード3 = 開始レコード3
        Me._終了レコード3 = 終了レコード3
        Me._明細当行数3 = 明細当行数3
        Me._定義情報 = 定義情報
        Me._設定情報 = 設定情報
        Me._経費明細情報 = 経費明細情報
        Me._出力 = 出力
        Me._備考 = 備考
        Me._社内備考 = 社内備考
        Me._開始日 = 開始日
        Me._終了日 = 終了日
        Me._その他 = その他

    End Sub
    ''' <summary>
    ''' Leaves every field Nothing; callers fill the record through the property setters.
    ''' </summary>
    Public Sub New()
    End Sub


    Private _テンプレートID As String
    Property テンプレートID As String
        Set(value As String)
            Me._テンプレートID = value
        End Set
        Get
            Return Me._テンプレートID
        End Get
    End Property


    Private _テンプレート名 As String
    Property テンプレート名 As String
        Set(value As String)
            Me._テンプレート名 = value
        End Set
        Get
            Return Me._テンプレート名
        End Get
    End Property


    Private _管理区分 As String
    Property 管理区分 As String
        Set(value As String)
            Me._管理区分 = value
        End Set
        Get
            Return Me._管理区分
        End Get
    End Property


    ''' <summary>
    ''' Kept as String, although the constructor takes an Integer and the derived properties compare
    ''' it with numbers. Those comparisons convert the text to a number, so a non-numeric value
    ''' raises InvalidCastException when a derived property is read.
    ''' </summary>
    Private _帳票種類 As String
    Property 帳票種類 As String
        Set(value As String)
            Me._帳票種類 = value
        End Set
        Get
            Return Me._帳票種類
        End Get
    End Property

    Private _対象表 As String
    Property 対象表 As String
        Set(value As String)
            Me._対象表 = value
        End Set
        Get
            Return Me._対象表
        End Get
    End Property


    Private _表題出力条件 As String
    Property 表題出力条件 As String
        Set(value As String)
            Me._表題出力条件 = value
        End Set
        Get
            '条件式なので 文字列のテンプレートID=  はある 数値は無い 3=4　日付は無い 
            Return Me._表題出力条件
        End Get
    End Property


    Private _明細出力条件 As String
    Property 明細出力条件 As String
        Set(value As String)
            Me._明細出力条件 = value
        End Set
        Get
            Return Me._明細出力条件
        End Get
    End Property

    ''' <summary>
    ''' 表末1 through 表末5 are five parallel text slots, each stored independently; nothing here checks
    ''' or combines them.
    ''' </summary>
    Private _表末1出力条件 As String
    Property 表末1出力条件 As String
        Set(value As String)
            Me._表末1出力条件 = value
        End Set
        Get
            Return Me._表末1出力条件
        End Get
    End Property

    Private _表末2出力条件 As String
    Property 表末2出力条件 As String
        Set(value As String)
            Me._表末2出力条件 = value
        End Set
        Get
            Return Me._表末2出力条件
        End Get
    End Property


    Private _表末3出力条件 As String
    Property 表末3出力条件 As String
        Set(value As String)
            Me._表末3出力条件 = value
        End Set
        Get
            Return Me._表末3出力条件
        End Get
    End Property


    Private _表末4出力条件 As String
    Property 表末4出力条件 As String
        Set(value As String)
            Me._表末4出力条件 = value
        End Set
        Get
            Return Me._表末4出力条件
        End Get
    End Property


    Private _表末5出力条件 As String
    Property 表末5出力条件 As String
        Set(value As String)
            Me._表末5出力条件 = value
        End Set
        Get
            Return Me._表末5出力条件
        End Get
    End Property

    ''' <summary>
    ''' 出力範囲1 to 3 are three parallel text slots kept exactly as given; their format is not checked
    ''' here.
    ''' </summary>
    Private _出力範囲1 As String
    Property 出力範囲1 As String
        Set(value As String)
            Me._出力範囲1 = value
        End Set
        Get
            Return Me._出力範囲1
        End Get
    End Property


    Private _出力範囲2 As String
    Property 出力範囲2 As String
        Set(value As String)
            Me._出力範囲2 = value
        End Set
        Get
            Return Me._出力範囲2
        End Get
    End Property


    Private _出力範囲3 As String
    Property 出力範囲3 As String
        Set(value As String)
            Me._出力範囲3 = value
        End Set
        Get
            Return Me._出力範囲3
        End Get
    End Property


    ''' <summary>
    ''' The getter returns the stored text unchanged; no column letter or number format is enforced.
    ''' </summary>
    Private _Excel出力列 As String
    Property Excel出力列 As String
        Set(value As String)
            Me._Excel出力列 = value
        End Set
        Get

            Return Me._Excel出力列
        End Get
    End Property

    ''' <summary>
    ''' 開始レコード, 終了レコード and 明細当行数 come in three numbered sets, all held as strings, so any numeric
    ''' conversion or range check is left to the caller.
    ''' </summary>
    Private _開始レコード1 As String
    Property 開始レコード1 As String
        Set(value As String)
            Me._開始レコード1 = value
        End Set
        Get
            Return Me._開始レコード1
        End Get
    End Property


    Private _終了レコード1 As String
    Property 終了レコード1 As String
        Set(value As String)
            Me._終了レコード1 = value
        End Set
        Get
            Return Me._終了レコード1
        End Get
    End Property


    Private _明細当行数1 As String
    Property 明細当行数1 As String
        Set(value As String)
            Me._明細当行数1 = value
        End Set
        Get
            Return Me._明細当行数1
        End Get
    End Property


    Private _開始レコード2 As String
    Property 開始レコード2 As String
        Set(value As String)
            Me._開始レコード2 = value
        End Set
        Get
            Return Me._開始レコード2
        End Get
    End Property


    Private _終了レコード2 As String
    Property 終了レコード2 As String
        Set(value As String)
            Me._終了レコード2 = value
        End Set
        Get
            Return Me._終了レコード2
        End Get
    End Property


    Private _明細当行数2 As String
    Property 明細当行数2 As String
        Set(value As String)
            Me._明細当行数2 = value
        End Set
        Get
            Return Me._明細当行数2
        End Get
    End Property


    Private _開始レコード3 As String
    Property 開始レコード3 As String
        Set(value As String)
            Me._開始レコード3 = value
        End Set
        Get
            Return Me._開始レコード3
        End Get
    End Property


    Private _終了レコード3 As String
    Property 終了レコード3 As String
        Set(value As String)
            Me._終了レコード3 = value
        End Set
        Get
            Return Me._終了レコード3
        End Get
    End Property


    Private _明細当行数3 As String
    Property 明細当行数3 As String
        Set(value As String)
            Me._明細当行数3 = value
        End Set
        Get
            Return Me._明細当行数3
        End Get
    End Property


    ''' <summary>
    ''' 定義情報 is the source for the derived properties below; each reads one key from it through
    ''' SkStringData.PrmGet.
    ''' </summary>
    Private _定義情報 As String
    Property 定義情報 As String
        Set(value As String)
            Me._定義情報 = value
        End Set
        Get
            Return Me._定義情報
        End Get
    End Property


    Private _設定情報 As String
    Property 設定情報 As String
        Set(value As String)
            Me._設定情報 = value
        End Set
        Get
            Return Me._設定情報
        End Get
    End Property


    Private _経費明細情報 As String
    Property 経費明細情報 As String
        Set(value As String)
            Me._経費明細情報 = value
        End Set
        Get
            Return Me._経費明細情報
        End Get
    End Property


    ''' <summary>
    ''' Stored as plain text like the other fields; no derived property here reads it.
    ''' </summary>
    Private _出力 As String
    Property 出力 As String
        Set(value As String)
            Me._出力 = value
        End Set
        Get
            Return Me._出力
        End Get
    End Property


    Private _備考 As String
    Property 備考 As String
        Set(value As String)
            Me._備考 = value
        End Set
        Get
            Return Me._備考
        End Get
    End Property


    Private _社内備考 As String
    Property 社内備考 As String
        Set(value As String)
            Me._社内備考 = value
        End Set
        Get
            Return Me._社内備考
        End Get
    End Property


    ''' <summary>
    ''' 開始日 and 終了日 are strings, not dates, so no date parsing or ordering between them happens in
    ''' this class.
    ''' </summary>
    Private _開始日 As String
    Property 開始日 As String
        Set(value As String)
            Me._開始日 = value
        End Set
        Get
            Return Me._開始日
        End Get
    End Property


    Private _終了日 As String
    Property 終了日 As String
        Set(value As String)
            Me._終了日 = value
        End Set
        Get
            Return Me._終了日
        End Get
    End Property


    Private _その他 As String
    Property その他 As String
        Set(value As String)
            Me._その他 = value
        End Set
        Get
            Return Me._その他
        End Get
    End Property

    ''' <summary>
    ''' Applies to 帳票種類 1 and 2. The key's value goes through Boolean.TryParse, so only text such as
    ''' True or false (any case) counts. Any other value, or any other 帳票種類, yields False.
    ''' </summary>
    Public ReadOnly Property 工事費単位で改ページする As Boolean
        Get
            Dim MyStrMath As New SkStringData
            Dim stData As String
            Dim bData As Boolean
            If Me.帳票種類 = 1 OrElse Me.帳票種類 = 2 Then
                stData = MyStrMath.PrmGet(Me.定義情報, "工事費単位で改ページする")
                If Boolean.TryParse(stData, bData) = False Then bData = False
            Else
                bData = False
            End If
            '工事費順ソートにより、工事途中でページが変わる場合に見出しを表示する              
            Return bData

        End Get
    End Property

    ''' <summary>
    ''' Only 帳票種類 2 reads this key; for example, type 1 returns False even when 定義情報 sets the key to
    ''' True.
    ''' </summary>
    Public ReadOnly Property Is1ページ複数単価表 As Boolean
        Get
            Dim MyStrMath As New SkStringData
            Dim stData As String
            Dim bData As Boolean
            If Me.帳票種類 = 2 Then
                stData = MyStrMath.PrmGet(Me.定義情報, "１ページに複数の単価表を出力する")
                If Boolean.TryParse(stData, bData) = False Then bData = False
            Else
                bData = False
            End If
            '単価表　１ページに複数の単価集計表を出力する              
            Return bData

        End Get
    End Property


    ''' <summary>
    ''' Same rule as the other flags: 帳票種類 2 only, and text that isn't a Boolean counts as False.
    ''' </summary>
    Public ReadOnly Property Is未入力明細非表示 As Boolean
        Get
            Dim MyStrMath As New SkStringData
            Dim stData As String
            Dim bData As Boolean
            If Me.帳票種類 = 2 Then
                stData = MyStrMath.PrmGet(Me.定義情報, "未入力明細行は非表示にする")
                If Boolean.TryParse(stData, bData) = False Then bData = False
            Else
                bData = False
            End If
            Return bData

        End Get
    End Property

    ''' <summary>
    ''' Returns the raw text for key 明細範囲1 without parsing, and an empty string for any 帳票種類 other
    ''' than 2.
    ''' </summary>
    Public ReadOnly Property 明細範囲1 As String
        Get
            Dim MyStrMath As New SkStringData
            If Me.帳票種類 = 2 Then
                Return MyStrMath.PrmGet(Me.定義情報, "明細範囲1")
            Else
                Return ""
            End If


        End Get
    End Property
    ''' <summary>
    ''' Returns 18 for other 帳票種類, and also when the 基本行高さ text doesn't parse as a Double in the
    ''' current culture. For example, "20.5" gives 20.5 but "abc" gives 18.
    ''' </summary>
    Public ReadOnly Property 明細行高さ初期値 As Double
        Get
            Dim MyStrMath As New SkStringData
            Dim dblData As Double = 0
            If Me.帳票種類 = 2 Then
                ' A failed TryParse has already written 0 into dblData, which is why the fallback
                ' of 18 is assigned afterwards.
                If Double.TryParse(MyStrMath.PrmGet(Me.定義情報, "基本行高さ"), dblData) = False Then
                    dblData = 18
                End If
                Return dblData
            Else
                Return 18
            End If


        End Get
    End Property
    ''' <summary>
    ''' Same pattern as 明細行高さ初期値, using key 基本行数 with a default of 3. The result is a Double, so a
    ''' value like 2.5 passes through unrounded.
    ''' </summary>
    Public ReadOnly Property 明細行標準行数 As Double
        Get
            Dim MyStrMath As New SkStringData
            Dim dblData As Double = 0
            If Me.帳票種類 = 2 Then
                If Double.TryParse(MyStrMath.PrmGet(Me.定義情報, "基本行数"), dblData) = False Then
                    dblData = 3
                End If
                Return dblData
            Else
                Return 3
            End If


        End Get
    End Property

    ''' <summary>
    ''' 帳票種類 2 only; a non-Boolean value means False.
    ''' </summary>
    Public ReadOnly Property IsPDF読込の表に合わせる As Boolean
        Get
            Dim MyStrMath As New SkStringData
            Dim stData As String
            Dim bData As Boolean
            If Me.帳票種類 = 2 Then
                stData = MyStrMath.PrmGet(Me.定義情報, "PDF読込の表に行を合わせる")
                If Boolean.TryParse(stData, bData) = False Then bData = False
            Else
                bData = False
            End If
            Return bData

        End Get
    End Property


End Class
