' Builds fixed data strings for the partial class, and models unit-price records that are stored
' as "[,]"-separated text. The two functions of the partial class fill a ByRef string with
' constant text and return True. On an exception they log the message and return False, and the
' exception is not rethrown. Model_SP_Kensaku is a plain holder for search-row values.
' Model_SP_KijunTanka splits a record into properties by field position, and Get基準単価データ joins them
' back in the same order, so parsing and output must stay aligned.
Imports System.ComponentModel
Imports H2.Kiniri
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common


Partial Public Class H2_SP_HacyusyabetuData

    ' ■ 長崎県用の置換関数



    ''' <summary>
    ''' 長崎県用 追加データ置換
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 追加データ置換_長崎県(ByRef strData As String) As Boolean


        ' strData is cleared first, so whatever the caller's variable held is discarded. Each
        ' record is then prefixed with vbCrLf, so the result starts with a line break, and
        ' splitting it on line breaks yields an empty first element.
        Try
            strData = ""

            ' Each record has five "[,]"-separated fields: a code, its unit, a second code, a
            ' second unit, and a name text. Here, for example, a code in L is paired with a code
            ' in t.
            strData &= vbCrLf & "D011030200200000000000[,]L[,]D011030200210000000000[,]t[,]アスファルト乳剤　ＰＫ－３　プライムコート用"

            strData &= vbCrLf & "D011030200300000000000[,]L[,]D011030200310000000000[,]t[,]アスファルト乳剤　ＰＫ－４　タックコート用"

            strData &= vbCrLf & "D003010112203000000000[,]m3[,]D003010112204000000000[,]t[,]普通ポルトランドセメント　２５ｋｇ袋入"

            strData &= vbCrLf & "D003010222203000000000[,]m3[,]D003010222202000000000[,]t[,]高炉"

            strData &= vbCrLf & "D003010122202000000000[,]m3[,]D003010122203000000000[,]t[,]早強"

            strData &= vbCrLf & "D011030205700000000000[,]L[,]D011030205710000000000[,]t[,]アスファルト乳剤　ＰＫＲ　ゴム入り"

            ' The unit in this record is written with a full-width ｍ, unlike the half-width "m3"
            ' in the records above. An exact string comparison treats the two as different units.
            strData &= vbCrLf & "D003070200200000000000[,]ｍ3[,]D003070200201000000000[,]t[,]砂　細目（洗い）"

            strData &= vbCrLf & "D099000000075000000000[,]L[,]D099000000076000000000[,]t[,]瀝青材なし"    ' 長崎は歴青材なし

            ' Callers should check the Boolean result. If an exception occurs partway through,
            ' strData may hold only some of the records.
            Return True

        Catch ex As Exception
            ' The same message goes to both the event log and the file log, as a Warning with id
            ' 1. The caller sees only the False return.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Overwrites str階層名 with 45 names joined by commas. There is no leading or trailing comma, so
    ''' splitting on "," gives exactly one element per name, in the order appended.
    ''' </summary>
    Private Function 発注者階層名(ByRef str階層名 As String) As Boolean

        Try
            str階層名 = "青森県"
            str階層名 &= ",岩手県"
            str階層名 &= ",宮城県"
            str階層名 &= ",秋田県"
            str階層名 &= ",山形県"
            str階層名 &= ",福島県"
            str階層名 &= ",茨城県"
            str階層名 &= ",栃木県"
            str階層名 &= ",群馬県"
            str階層名 &= ",埼玉県"
            str階層名 &= ",千葉県"
            str階層名 &= ",東京都"
            str階層名 &= ",神奈川県"
            str階層名 &= ",横浜市役所"                'なぜか、(旧)があるから
            str階層名 &= ",相模原市"
            str階層名 &= ",川崎市"
            str階層名 &= ",小田原市"
            str階層名 &= ",下水道市場"
            str階層名 &= ",富山県"
            str階層名 &= ",石川県"
            str階層名 &= ",山梨県"
            str階層名 &= ",長野県"
            str階層名 &= ",岐阜県"
            str階層名 &= ",静岡県"
            str階層名 &= ",愛知県"
            str階層名 &= ",滋賀県"
            str階層名 &= ",京都府"
            str階層名 &= ",大阪府"
            str階層名 &= ",兵庫県"
            str階層名 &= ",奈良県"
            str階層名 &= ",鳥取県"
            str階層名 &= ",島根県"
            str階層名 &= ",岡山県"
            str階層名 &= ",広島県"
            str階層名 &= ",山口県"
            str階層名 &= ",香川県"
            str階層名 &= ",愛媛県"
            str階層名 &= ",高知県"
            str階層名 &= ",福岡県"
            str階層名 &= ",佐賀県"
            str階層名 &= ",長崎県"
            str階層名 &= ",熊本県"
            str階層名 &= ",鹿児島県"
            str階層名 &= ",九州地方"
            str階層名 &= ",中国地方"

            ' Reached only after all names are appended. Every success returns the same full list.
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
End Class

''' <summary>
''' 施工歩掛 工種体系ツリー検索 Model
''' </summary>
''' <remarks></remarks>
Public Class Model_SP_Kensaku
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Keeps the data manager reference. Objects built with the parameterless constructor leave it
    ''' Nothing, so any code that uses it must allow for that.
    ''' </summary>
    Public Sub New(ByVal DataSet_Hyoujyun1 As DataManager_Hyoujyun)
        _DataSet_Hyoujyun1 = DataSet_Hyoujyun1
    End Sub

    Public Sub New()
    End Sub

    Private _DataSet_Hyoujyun1 As DataManager_Hyoujyun

    Private _L001 As String
    Private _コード As String
    Private _Level2 As String
    Private _名称規格 As String
    Private _物調_名称規格 As String
    Private _経調_名称規格 As String
    Private _単位 As String

    ''' <summary>
    ''' None of the setters in this class call OnPropertyChanged. Assigning a property from code
    ''' therefore raises no PropertyChanged event.
    ''' </summary>
    Public Property L001 As String
        Get
            Return _L001
        End Get
        Set(ByVal value As String)
            _L001 = value
        End Set
    End Property

    Public Property コード As String
        Get
            Return _コード
        End Get
        Set(ByVal value As String)
            _コード = value
        End Set
    End Property

    Public Property Level2 As String
        Get
            Return _Level2
        End Get
        Set(ByVal value As String)
            _Level2 = value
        End Set
    End Property

    Public Property 名称規格 As String
        Get
            Return _名称規格
        End Get
        Set(ByVal value As String)
            _名称規格 = value
        End Set
    End Property

    Public Property 物調_名称規格 As String
        Get
            Return _物調_名称規格
        End Get
        Set(ByVal value As String)
            _物調_名称規格 = value
        End Set
    End Property

    Public Property 経調_名称規格 As String
        Get
            Return _経調_名称規格
        End Get
        Set(ByVal value As String)
            _経調_名称規格 = value
        End Set
    End Property

    Public Property 単位 As String
        Get
            Return _単位
        End Get
        Set(ByVal value As String)
            _単位 = value
        End Set
    End Property

#Region "INotifyPropertyChanged 実装"
    ''' <summary>
    ''' Raises PropertyChanged with the given name. A binding refreshes only if the name matches a
    ''' property exactly.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal ChangedPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(ChangedPropertyName))
    End Sub

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
#End Region
End Class


'####################################################################
'####################################################################
'基準単価  保守データ（ユーザーフォルダに出力されるデータ用）
'####################################################################
Public Class Model_SP_KijunTanka
    Implements INotifyPropertyChanged

    ''' <summary>     保守データがある場合の読込用</summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' 標準単価マスター保守データ（ユーザーフォルダに出力されるデータ用）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal str基準単価データ As String)

        ' The raw input is stored before it is split, so Original基準単価データ keeps the text exactly as
        ' received. The properties are then set by position.
        Original基準単価データ = str基準単価データ

        'ここで分解処理して保持しておく
        Set基準単価データ(str基準単価データ)

    End Sub

    Private _コード As String
    Private _基準コード As String
    Private _名称規格 As String
    Private _単位 As String
    Private _物調単価 As Decimal
    Private _物調単価の補正前単価 As Decimal
    Private _物調単価の補正式 As String
    Private _経調単価 As Decimal
    Private _経調単価の補正前単価 As Decimal
    Private _経調単価の補正式 As String
    Private _計算式 As String
    Private _Original基準単価データ As String
    Private _基準単価 As Decimal
    ''' <summary>
    ''' When this has a value, Get基準単価データ writes it in field 4 in place of 基準単価. For example, 基準単価
    ''' 1200 with 基準単価編集 1500 outputs 1500.
    ''' </summary>
    Private _基準単価編集 As Decimal?

    ''' <summary>
    ''' Created only on first use in Get基準単価データ, and only when 計算式 holds non-blank text.
    ''' </summary>
    Private skStrD As SkClasses.Common.SkStringMath.SkStringData

    Public Property コード As String
        Get
            Return _コード
        End Get
        Set(ByVal value As String)
            _コード = value
        End Set
    End Property

    Public Property 基準コード As String
        Get
            Return _基準コード
        End Get
        Set(ByVal value As String)
            _基準コード = value
        End Set
    End Property

    Public Property 名称規格 As String
        Get
            Return _名称規格
        End Get
        Set(ByVal value As String)
            _名称規格 = value
        End Set
    End Property

    Public Property 単位 As String
        Get
            Return _単位
        End Get
        Set(ByVal value As String)
            _単位 = value
        End Set
    End Property

    Public Property 物調単価 As Decimal
        Get
            Return _物調単価
        End Get
        Set(ByVal value As Decimal)
            _物調単価 = value
        End Set
    End Property

    Public Property 物調単価の補正前単価 As Decimal
        Get
            Return _物調単価の補正前単価
        End Get
        Set(ByVal value As Decimal)
            _物調単価の補正前単価 = value
        End Set
    End Property

    Public Property 物調単価の補正式 As String
        Get
            Return _物調単価の補正式
        End Get
        Set(ByVal value As String)
            _物調単価の補正式 = value
        End Set
    End Property

    Public Property 経調単価 As Decimal
        Get
            Return _経調単価
        End Get
        Set(ByVal value As Decimal)
            _経調単価 = value
        End Set
    End Property

    Public Property 経調単価の補正前単価 As Decimal
        Get
            Return _経調単価の補正前単価
        End Get
        Set(ByVal value As Decimal)
            _経調単価の補正前単価 = value
        End Set
    End Property

    Public Property 経調単価の補正式 As String
        Get
            Return _経調単価の補正式
        End Get
        Set(ByVal value As String)
            _経調単価の補正式 = value
        End Set
    End Property

    Public Property 計算式 As String
        Get
            Return _計算式
        End Get
        Set(ByVal value As String)
            _計算式 = value
        End Set
    End Property

    Public Property Original基準単価データ As String
        Get
            Return _Original基準単価データ
        End Get
        Set(ByVal value As String)
            _Original基準単価データ = value
        End Set
    End Property

    Public Property 基準単価 As Decimal
        Get
            Return _基準単価
        End Get
        Set(ByVal value As Decimal)

            _基準単価 = value

        End Set
    End Property

    Public Property 基準単価編集 As Decimal?
        Get
            Return _基準単価編集
        End Get
        Set(ByVal value As Decimal?)


            _基準単価編集 = value

        End Set
    End Property

    ''' <summary>
    ''' ユーザー保守単価を処理する
    ''' </summary>
    ''' <param name="str基準単価データ"></param>
    ''' <remarks></remarks>
    Public Sub Setユーザー保守基準単価データ(ByVal str基準単価データ As String)

        ' Only fields 0, 4 and 11 are read, and all other properties keep their current values.
        ' For example, "A[,]b[,]c[,]d[,]1200:x[,]…" sets コード to "A" and 基準単価 to 1200. Field 11 is
        ' stored as received.
        Dim mystr() As String = Split(str基準単価データ, "[,]")
        For i As Integer = 0 To mystr.Length - 1

            Select Case i

                Case 0  'コード
                    コード = mystr(i)
                Case 4  '基準単価
                    基準単価 = Get基準単価(mystr(i))
                Case 11 '計算式
                    計算式 = mystr(i)
                Case Else
                    'nop
            End Select
        Next i

    End Sub


    ''' <summary>
    ''' 標準単価データをClass構造体に代入する共通処理
    ''' </summary>
    ''' <param name="str基準単価データ"></param>
    ''' <remarks></remarks>
    Public Sub Set基準単価データ(ByVal str基準単価データ As String)

        ' Fields are matched by index after splitting on "[,]". A record with fewer fields leaves
        ' the later properties unchanged, and fields beyond index 11 are ignored.
        Dim mystr() As String = Split(str基準単価データ, "[,]")
        For i As Integer = 0 To mystr.Length - 1

            Select Case i

                Case 0  'コード
                    コード = mystr(i)
                Case 1  '基準コード
                    基準コード = mystr(i)
                Case 2  '名称規格
                    名称規格 = mystr(i)
                Case 3  '単位
                    単位 = mystr(i)
                Case 4  '基準単価
                    基準単価 = Get基準単価(mystr(i))
                Case 5  '物調単価
                    ' A non-numeric value is skipped rather than raising an error. The property
                    ' keeps its previous value, which is 0 on a new object.
                    If IsNumeric(mystr(i)) Then 物調単価 = CDec(mystr(i))
                Case 6  '物調単価の補正前単価
                    If IsNumeric(mystr(i)) Then 物調単価の補正前単価 = CDec(mystr(i))
                Case 7  '物調単価の補正式
                    物調単価の補正式 = mystr(i)
                Case 8  '経調単価
                    If IsNumeric(mystr(i)) Then 経調単価 = CDec(mystr(i))
                Case 9  '経調単価の補正前単価
                    If IsNumeric(mystr(i)) Then 経調単価の補正前単価 = CDec(mystr(i))
                Case 10 '経調単価の補正式
                    経調単価の補正式 = mystr(i)
                ' Field 11 is matched, but nothing is assigned here, so 計算式 keeps its current
                ' value on this path.
                Case 11 '計算式
                Case Else
                    'nop
            End Select
        Next i

    End Sub


    ''' <summary>
    ''' Writes the fields in the same order that Set基準単価データ reads them: code, base code, name, unit,
    ''' price, the three 物調 values, the three 経調 values, and the formula. The Decimals are converted
    ''' to text by default string conversion.
    ''' </summary>
    Public Function Get基準単価データ() As String
        Dim strReturn As String

        'ここは整形処理されてない元データ状態の連結を行う
        strReturn = コード & "[,]" & 基準コード & "[,]" & 名称規格 & "[,]" & 単位 & "[,]"
        ' The edited price takes precedence whenever it is set, even when it equals 基準単価. When it
        ' is Nothing, the parsed price is written.
        If (基準単価編集.HasValue = True) Then
            strReturn &= 基準単価編集.Value
        Else
            strReturn &= 基準単価
        End If
        strReturn &= "[,]" & 物調単価 & "[,]" & 物調単価の補正前単価 & "[,]" & 物調単価の補正式 & "[,]" & 経調単価 & "[,]" & 経調単価の補正前単価 & "[,]" & 経調単価の補正式
        ' A blank formula still adds a trailing "[,]", so the output always has twelve fields for
        ' the reader to split.
        If (String.IsNullOrWhiteSpace(計算式)) Then
            strReturn &= "[,]"
        Else


            ' Creating the converter lazily avoids building it for records that have no formula.
            If (skStrD Is Nothing) Then
                skStrD = New SkClasses.Common.SkStringMath.SkStringData
            End If
            'キーワードを日本語に変換して保守データに格納する
            strReturn &= "[,]" & skStrD.KeywordHenkanToWord(計算式)

        End If

        Return strReturn

    End Function

    ''' <summary>
    ''' 基準単価金額を返す（コロン以降は除外）
    ''' </summary>
    ''' <param name="str基準単価"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Get基準単価(ByVal str基準単価 As String) As Decimal
        ' Blank or whitespace-only input gives 0 before any parsing is attempted.
        If (String.IsNullOrWhiteSpace(str基準単価)) Then Return 0
        If (str基準単価.Contains(":") = True) Then
            ' Everything from the first colon onward is dropped. For example, "1200:abc" becomes
            ' "1200" and then 1200, while ":5" becomes an empty string and so gives 0.
            str基準単価 = str基準単価.Substring(0, str基準単価.IndexOf(":"))
        End If
        Dim decDummy As Decimal
        ' Text that is not a number after the cut, such as "abc", gives 0 instead of raising an
        ' error. TryParse uses the current culture's number format.
        If Not Decimal.TryParse(str基準単価, decDummy) Then
            decDummy = 0
        End If

        Return decDummy

    End Function

#Region "INotifyPropertyChanged 実装"
    Protected Sub OnPropertyChanged(ByVal ChangedPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(ChangedPropertyName))
    End Sub

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
#End Region
End Class
