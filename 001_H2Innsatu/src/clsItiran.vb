' Holds row records for list displays and list settings. ZenhyoList is a bindable row that carries
' position fields (ID, ParentID, Line, Level, Expand) alongside item fields. ItiranPaternClaas is
' a plain auto-property record, and ItiranteigiClass is a record filled through its constructor or
' setters. None of the three types refers to another. Only ZenhyoList implements
' INotifyPropertyChanged, and it raises the event only from the 出力, 名称 and 規格 setters, so every
' other change reaches listeners only if they re-read the object.
Imports System.ComponentModel
''' <summary>
''' Bindable row object. Its full constructor copies every argument straight into backing fields
''' without going through the property setters, so no PropertyChanged event fires while a row is
''' being built, even for the three notifying properties.
''' </summary>
Public Class ZenhyoList

    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Declared ahead of the constructors because 出力 is one of the three properties whose setter
    ''' notifies listeners; the other backing fields sit beside their own properties further down.
    ''' </summary>
    Private _出力 As Boolean

    ''' <summary>
    ''' Arguments map one-to-one, by name and in order, onto the backing fields below. Callers must
    ''' therefore pass all of them positionally, and swapping two of the same type, such as 行番号 and
    ''' 階層順, compiles without any warning.
    ''' </summary>
    Public Sub New(ByVal 出力 As Boolean,
                   ByVal ID As Integer,
                   ByVal ParentID As Integer,
                   ByVal Line As Integer,
                   ByVal Level As Integer,
                   ByVal Text As String,
                   ByVal Expand As Boolean,
                   ByVal レコードID As String,
                   ByVal 行番号 As Integer,
                   ByVal 階層順 As Integer,
                   ByVal 明細種別 As String,
                   ByVal レベル As Integer,
                   ByVal ページ番号 As Integer,
                   ByVal 表示ページ番号 As Integer,
                   ByVal 累積ページ番号 As Integer,
                   ByVal 設計番号 As Integer,
                   ByVal 積算番号 As Integer,
                   ByVal 階層ID As Integer,
                   ByVal 歩掛年月 As String,
                   ByVal 区分 As String,
                   ByVal ユーザー As String,
                   ByVal タイプ As String,
                   ByVal コード As String,
                   ByVal 付替コード As String,
                   ByVal コード編集 As String,
                   ByVal 名称 As String,
                   ByVal 規格 As String,
                   ByVal 備考 As String,
                   ByVal 明細備考 As String,
                   ByVal 数量 As Decimal,
                   ByVal 単位 As String,
                   ByVal 単価 As Decimal,
                   ByVal 金額 As Decimal,
                   ByVal カナ名 As String,
                   ByVal キーワード As String,
                   ByVal コード_編集 As String,
                   ByVal 名称編集 As String,
                   ByVal 規格編集 As String,
                   ByVal 数量編集 As String,
                   ByVal 単位編集 As String,
                   ByVal 備考_ As String,
                   ByVal 更新日 As String,
                   ByVal Item As String,
                   ByVal key名称 As String,
                   ByVal strM900 As String,
                   ByVal strA001 As String,
                   ByVal IsSelected As Boolean)
        ' The base is Object, so this call does no work of its own; the field assignments that
        ' follow are the whole initialisation.
        MyBase.New()
        Me._出力 = 出力
        Me._ID = ID
        Me._ParentID = ParentID
        Me._Line = Line
        Me._Level = Level
        Me._Text = Text
        Me._Expand = Expand
        Me._レコードID = レコードID
        Me._行番号 = 行番号
        Me._階層順 = 階層順
        Me._明細種別 = 明細種別
        ' The レベル argument is an Integer, but the field is a String, so the number is implicitly
        ' converted to its text form (3 becomes "3"); reading レベル back yields that string, not the
        ' Integer.
        Me._レベル = レベル
        Me._ページ番号 = ページ番号
        Me._表示ページ番号 = 表示ページ番号
        Me._累積ページ番号 = 累積ページ番号
        Me._設計番号 = 設計番号
        Me._積算番号 = 積算番号
        Me._階層ID = 階層ID
        Me._歩掛年月 = 歩掛年月
        Me._区分 = 区分
        Me._ユーザー = ユーザー
        Me._タイプ = タイプ
        Me._コード = コード
        Me._付替コード = 付替コード
        Me._コード編集 = コード編集
        Me._名称 = 名称
        Me._規格 = 規格
        Me._備考 = 備考
        Me._明細備考 = 明細備考
        Me._数量 = 数量
        Me._単位 = 単位
        Me._単価 = 単価
        Me._金額 = 金額
        Me._カナ名 = カナ名
        Me._キーワード = キーワード
        Me._コード_編集 = コード_編集
        Me._名称編集 = 名称編集
        Me._規格編集 = 規格編集
        Me._数量編集 = 数量編集
        Me._単位編集 = 単位編集
        Me._備考_ = 備考_
        Me._更新日 = 更新日
        Me._Item = Item
        Me._key名称 = key名称
        Me._strM900 = strM900
        Me._strA001 = strA001
        Me._IsSelected = IsSelected
    End Sub
    ''' <summary>
    ''' Leaves every String field Nothing, every numeric field 0 and every Boolean False, so a
    ''' caller using this form must set each needed value through the properties.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Notifies listeners under the name "出力" after storing the value. The event fires even when
    ''' the new value equals the old one, because the setter never compares them.
    ''' </summary>
    Public Property 出力() As Boolean
        Get
            Return _出力
        End Get
        Set(ByVal Value As Boolean)
            _出力 = Value
            OnPropertyChanged("出力")
        End Set
    End Property

    ''' <summary>
    ''' ID, ParentID, Line and Level are stored only; no setter here checks their ranges or keeps
    ''' them consistent with one another, so that rule lies with whoever fills the row.
    ''' </summary>
    Private _ID As Integer
    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property
    Private _ParentID As Integer
    Public Property ParentID() As Integer
        Get
            Return _ParentID
        End Get
        Set(ByVal Value As Integer)
            _ParentID = Value
        End Set
    End Property

    Private _Line As Integer
    Public Property Line() As Integer
        Get
            Return _Line
        End Get
        Set(ByVal Value As Integer)
            _Line = Value
        End Set
    End Property
    Private _Level As Integer
    Public Property Level() As Integer
        Get
            Return _Level
        End Get
        Set(ByVal Value As Integer)
            _Level = Value
        End Set
    End Property
    Private _Text As String
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal Value As String)
            _Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Expand is a plain flag with no notification, so toggling it in code does not by itself tell
    ''' a bound view to refresh.
    ''' </summary>
    Private _Expand As Boolean
    Public Property Expand() As Boolean
        Get
            Return _Expand
        End Get
        Set(ByVal Value As Boolean)
            _Expand = Value
        End Set
    End Property
    Private _レコードID As String
    Public Property レコードID() As String
        Get
            Return _レコードID
        End Get
        Set(ByVal Value As String)
            _レコードID = Value
        End Set
    End Property
    Private _行番号 As Integer
    Public Property 行番号() As Integer
        Get
            Return _行番号
        End Get
        Set(ByVal Value As Integer)
            _行番号 = Value
        End Set
    End Property

    Private _階層順 As Integer
    Public Property 階層順() As Integer
        Get
            Return _階層順
        End Get
        Set(ByVal Value As Integer)
            _階層順 = Value
        End Set
    End Property

    Private _明細種別 As String
    Public Property 明細種別() As String
        Get
            Return _明細種別
        End Get
        Set(ByVal Value As String)
            _明細種別 = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed String although its constructor argument is Integer; code that compares レベル
    ''' numerically has to convert it back first.
    ''' </summary>
    Private _レベル As String
    Public Property レベル() As String
        Get
            Return _レベル
        End Get
        Set(ByVal Value As String)
            _レベル = Value
        End Set
    End Property

    ''' <summary>
    ''' The three page numbers are independent fields; nothing in this class derives 表示ページ番号 or
    ''' 累積ページ番号 from ページ番号.
    ''' </summary>
    Private _ページ番号 As Integer
    Public Property ページ番号() As Integer
        Get
            Return _ページ番号
        End Get
        Set(ByVal Value As Integer)
            _ページ番号 = Value
        End Set
    End Property

    Private _表示ページ番号 As Integer
    Public Property 表示ページ番号() As Integer
        Get
            Return _表示ページ番号
        End Get
        Set(ByVal Value As Integer)
            _表示ページ番号 = Value
        End Set
    End Property
    Private _累積ページ番号 As Integer
    Public Property 累積ページ番号() As Integer
        Get
            Return _累積ページ番号
        End Get
        Set(ByVal Value As Integer)
            _累積ページ番号 = Value
        End Set
    End Property

    Private _設計番号 As Integer
    Public Property 設計番号() As Integer
        Get
            Return _設計番号
        End Get
        Set(ByVal Value As Integer)
            _設計番号 = Value
        End Set
    End Property

    Private _積算番号 As Integer
    Public Property 積算番号() As Integer
        Get
            Return _積算番号
        End Get
        Set(ByVal Value As Integer)
            _積算番号 = Value
        End Set
    End Property
    Private _階層ID As Integer
    Public Property 階層ID() As Integer
        Get
            Return _階層ID
        End Get
        Set(ByVal Value As Integer)
            _階層ID = Value
        End Set
    End Property
    Private _歩掛年月 As String
    Public Property 歩掛年月() As String
        Get
            Return _歩掛年月
        End Get
        Set(ByVal Value As String)
            _歩掛年月 = Value
        End Set
    End Property
    Private _区分 As String
    Public Property 区分() As String
        Get
            Return _区分
        End Get
        Set(ByVal Value As String)
            _区分 = Value
        End Set
    End Property
    Private _ユーザー As String
    Public Property ユーザー() As String
        Get
            Return _ユーザー
        End Get
        Set(ByVal Value As String)
            _ユーザー = Value
        End Set
    End Property
    Private _タイプ As String
    Public Property タイプ() As String
        Get
            Return _タイプ
        End Get
        Set(ByVal Value As String)
            _タイプ = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored only, and not referenced by any other member of this class.
    ''' </summary>
    Private _key名称 As String
    Public Property key名称() As String
        Get
            Return _key名称
        End Get
        Set(ByVal Value As String)
            _key名称 = Value
        End Set
    End Property


    Private _コード As String
    Public Property コード() As String
        Get
            Return _コード
        End Get
        Set(ByVal Value As String)
            _コード = Value
        End Set
    End Property
    Private _付替コード As String
    Public Property 付替コード() As String
        Get
            Return _付替コード
        End Get
        Set(ByVal Value As String)
            _付替コード = Value
        End Set
    End Property
    Private _コード編集 As String
    Public Property コード編集() As String
        Get
            Return _コード編集
        End Get
        Set(ByVal Value As String)
            _コード編集 = Value
        End Set
    End Property
    ''' <summary>
    ''' Computed on every read from the current 名称 and 規格 joined by a CR-LF pair; for example "A"
    ''' and "B" give "A" &amp; vbCrLf &amp; "B". Because &amp; treats Nothing as an empty string, a
    ''' row with neither value set returns just the line break. No event is ever raised under the
    ''' name 名称_規格, so a listener tracking it must react to the 名称 or 規格 events instead.
    ''' </summary>
    Public ReadOnly Property 名称_規格() As String
        Get
            Return _名称 & vbCrLf & _規格
        End Get
    End Property
    Private _名称 As String
    Public Property 名称() As String
        Get
            Return _名称
        End Get
        Set(ByVal Value As String)
            _名称 = Value
            ' Raised after the field is assigned, so a handler that reads 名称 or 名称_規格 already sees
            ' the new value.
            OnPropertyChanged("名称")
        End Set
    End Property
    Private _規格 As String
    Public Property 規格() As String
        Get
            Return _規格
        End Get
        Set(ByVal Value As String)
            _規格 = Value
            ' Same order as in 名称: store first, then notify, so a handler reading 名称_規格 already
            ' sees the updated second line.
            OnPropertyChanged("規格")
        End Set
    End Property
    Private _備考 As String
    Public Property 備考() As String
        Get
            Return _備考
        End Get
        Set(ByVal Value As String)
            _備考 = Value
        End Set
    End Property
    Private _明細備考 As String
    Public Property 明細備考() As String
        Get
            Return _明細備考
        End Get
        Set(ByVal Value As String)
            _明細備考 = Value
        End Set
    End Property
    ''' <summary>
    ''' 数量, 単価 and 金額 are three independent Decimal fields; nothing here computes 金額 from the other
    ''' two, so changing 数量 or 単価 leaves 金額 as it was.
    ''' </summary>
    Private _数量 As Decimal
    Public Property 数量() As Decimal
        Get
            Return _数量
        End Get
        Set(ByVal Value As Decimal)
            _数量 = Value
        End Set
    End Property
    Private _単位 As String
    Public Property 単位() As String
        Get
            Return _単位
        End Get
        Set(ByVal Value As String)
            _単位 = Value
        End Set
    End Property
    Private _単価 As Decimal
    Public Property 単価() As Decimal
        Get
            Return _単価
        End Get
        Set(ByVal Value As Decimal)
            _単価 = Value
        End Set
    End Property
    Private _金額 As Decimal
    Public Property 金額() As Decimal
        Get
            Return _金額
        End Get
        Set(ByVal Value As Decimal)
            _金額 = Value
        End Set
    End Property
    Private _カナ名 As String
    Public Property カナ名() As String
        Get
            Return _カナ名
        End Get
        Set(ByVal Value As String)
            _カナ名 = Value
        End Set
    End Property
    Private _キーワード As String
    Public Property キーワード() As String
        Get
            Return _キーワード
        End Get
        Set(ByVal Value As String)
            _キーワード = Value
        End Set
    End Property
    ''' <summary>
    ''' コード_編集 and コード編集 are separate fields with separate constructor arguments, as are 備考_ and 備考;
    ''' setting one member of such a pair never changes the other.
    ''' </summary>
    Private _コード_編集 As String
    Public Property コード_編集() As String
        Get
            Return _コード_編集
        End Get
        Set(ByVal Value As String)
            _コード_編集 = Value
        End Set
    End Property
    Private _名称編集 As String
    Public Property 名称編集() As String
        Get
            Return _名称編集
        End Get
        Set(ByVal Value As String)
            _名称編集 = Value
        End Set
    End Property
    Private _規格編集 As String
    Public Property 規格編集() As String
        Get
            Return _規格編集
        End Get
        Set(ByVal Value As String)
            _規格編集 = Value
        End Set
    End Property
    Private _数量編集 As String
    Public Property 数量編集() As String
        Get
            Return _数量編集
        End Get
        Set(ByVal Value As String)
            _数量編集 = Value
        End Set
    End Property
    Private _単位編集 As String
    Public Property 単位編集() As String
        Get
            Return _単位編集
        End Get
        Set(ByVal Value As String)
            _単位編集 = Value
        End Set
    End Property
    Private _備考_ As String
    Public Property 備考_() As String
        Get
            Return _備考_
        End Get
        Set(ByVal Value As String)
            _備考_ = Value
        End Set
    End Property
    ''' <summary>
    ''' Held as text rather than a date, so sorting or comparing on it is a string comparison.
    ''' </summary>
    Private _更新日 As String
    Public Property 更新日() As String
        Get
            Return _更新日
        End Get
        Set(ByVal Value As String)
            _更新日 = Value
        End Set
    End Property
    Private _Item As String
    Public Property Item() As String
        Get
            Return _Item
        End Get
        Set(ByVal Value As String)
            _Item = Value
        End Set
    End Property
    Private _strM900 As String
    Public Property strM900() As String
        Get
            Return _strM900
        End Get
        Set(ByVal Value As String)
            _strM900 = Value
        End Set
    End Property
    Private _strA001 As String
    Public Property strA001() As String
        Get
            Return _strA001
        End Get
        Set(ByVal Value As String)
            _strA001 = Value
        End Set
    End Property

    ''' <summary>
    ''' Selection state with no notification; code that changes it programmatically must refresh any
    ''' bound view itself.
    ''' </summary>
    Private _IsSelected As Boolean
    Public Property IsSelected() As Boolean
        Get
            Return _IsSelected
        End Get
        Set(ByVal value As Boolean)
            _IsSelected = value
        End Set
    End Property

    ''' <summary>
    ''' Only the 出力, 名称 and 規格 setters raise this event.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Protected so that a derived class can raise the event for its own properties, or for the
    ''' computed 名称_規格, under the same sender.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        ' RaiseEvent does nothing when no handler is attached, so setters may call this before any
        ' binding exists.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class


''' <summary>
''' Plain record made only of auto-properties, with no constructor logic and no change notification;
''' every string starts as Nothing until it is assigned.
''' </summary>
Public Class ItiranPaternClaas
    Public Property パターンID As String
    Public Property パターン名 As String
    Public Property 表示 As String
    Public Property 分類1 As String
    Public Property 分類2 As String
    Public Property 分類3 As String
    Public Property 備考 As String
    Public Property 社内備考 As String
    Public Property 更新日 As String
    Public Property 作成日 As String
    ''' <summary>
    ''' Nullable, so a missing value stays distinguishable from 0; consumers must check HasValue, or
    ''' handle Nothing, before using it.
    ''' </summary>
    Public Property 表示順 As System.Nullable(Of Integer)
    Public Property バージョン日付 As String
    Public Property 動作モード As String

End Class

''' <summary>
''' Record without change notification, filled either by the full constructor or property by
''' property after the empty one. Several of its fields are held as String even where the
''' constructor accepts another type.
''' </summary>
Public Class ItiranteigiClass

    ''' <summary>
    ''' 帳票種類 arrives as an Integer and 更新日 and 作成日 as DateTime values, but all three land in String
    ''' fields, so the original types are lost at construction.
    ''' </summary>
    Public Sub New(ByVal テンプレートID As String,
                   ByVal テンプレート名 As String,
                   ByVal 出力 As String,
                   ByVal 帳票種類 As Integer,
                   ByVal 分類1 As String,
                   ByVal 分類2 As String,
                   ByVal 分類3 As String,
                   ByVal 備考 As String,
                   ByVal 社内備考 As String,
                   ByVal 更新日 As DateTime,
                   ByVal 作成日 As DateTime)
        _テンプレートID = テンプレートID
        _テンプレート名 = テンプレート名
        ' Unlike ZenhyoList, 出力 here is a String, not a Boolean.
        _出力 = 出力
        ' Implicit Integer-to-String conversion, so 2 is stored and read back as "2".
        _帳票種類 = 帳票種類
        _分類1 = 分類1
        _分類2 = 分類2
        _分類3 = 分類3
        _備考 = 備考
        _社内備考 = 社内備考
        ' Each DateTime becomes text at this point, formatted by VB's default Date-to-String
        ' conversion; afterwards only that text is available.
        _更新日 = 更新日
        _作成日 = 作成日
    End Sub
    ''' <summary>
    ''' Leaves every field Nothing, so every value must come from the setters.
    ''' </summary>
    Public Sub New()

    End Sub
    Private _テンプレートID As String
    Public Property テンプレートID() As String
        Get
            Return _テンプレートID
        End Get
        Set(ByVal Value As String)
            _テンプレートID = Value
        End Set
    End Property
    Private _テンプレート名 As String
    Public Property テンプレート名() As String
        Get
            Return _テンプレート名
        End Get
        Set(ByVal Value As String)
            _テンプレート名 = Value
        End Set
    End Property
    Private _出力 As String
    Public Property 出力() As String
        Get
            Return _出力
        End Get
        Set(ByVal Value As String)
            _出力 = Value
        End Set
    End Property
    ''' <summary>
    ''' Typed String to match the field, while the constructor parameter of the same name is an
    ''' Integer.
    ''' </summary>
    Private _帳票種類 As String
    Public Property 帳票種類() As String
        Get
            Return _帳票種類
        End Get
        Set(ByVal Value As String)
            _帳票種類 = Value
        End Set
    End Property
    Private _分類1 As String
    Public Property 分類1() As String
        Get
            Return _分類1
        End Get
        Set(ByVal Value As String)
            _分類1 = Value
        End Set
    End Property
    Private _分類2 As String
    Public Property 分類2() As String
        Get
            Return _分類2
        End Get
        Set(ByVal Value As String)
            _分類2 = Value
        End Set
    End Property
    Private _分類3 As String
    Public Property 分類3() As String
        Get
            Return _分類3
        End Get
        Set(ByVal Value As String)
            _分類3 = Value
        End Set
    End Property
    Private _備考 As String
    Public Property 備考() As String
        Get
            Return _備考
        End Get
        Set(ByVal Value As String)
            _備考 = Value
        End Set
    End Property
    Private _社内備考 As String
    Public Property 社内備考() As String
        Get
            Return _社内備考
        End Get
        Set(ByVal Value As String)
            _社内備考 = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds whatever text the constructor produced from a DateTime or a setter supplied, so the
    ''' format depends on which path filled the object.
    ''' </summary>
    Private _更新日 As String
    Public Property 更新日() As String
        Get
            Return _更新日
        End Get
        Set(ByVal Value As String)
            _更新日 = Value
        End Set
    End Property
    ''' <summary>
    ''' Same as 更新日: text only, with no date parsing or validation on set.
    ''' </summary>
    Private _作成日 As String
    Public Property 作成日() As String
        Get
            Return _作成日
        End Get
        Set(ByVal Value As String)
            _作成日 = Value
        End Set
    End Property
End Class
