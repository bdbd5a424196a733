' Holds the state of the partial class H2_HiroshimaUtiwake for the Hiroshima breakdown sheet and
' the helpers that read it. Get広島内訳書Dic and Set広島内訳書Dic pack and unpack that state into a single
' string-keyed dictionary under the same keys. Trade-name lookups search the T114労務費 rows, to
' which Add労務費 can append rows built from U040 rows. The subcontractor list is kept twice: as an
' XML string in 下請負人情報 and as an observable collection rebuilt from that string on demand. The
' other members derive layout values such as footer row counts, cover-item coordinates and whether
' a 広島市 expense category is present.
Imports System.IO
Imports H2Classes.Model
Imports SkClasses
Imports System.Text

Partial Public Class H2_HiroshimaUtiwake

#Region "■DataSource■"
    ' 直（見積）、経費明細

    Public Property dic設計書明細To労務費リスト As Dictionary(Of Integer, String)
        Get
            Return _dic設計書明細To労務費リスト
        End Get
        Set(value As Dictionary(Of Integer, String))
            _dic設計書明細To労務費リスト = value
        End Set
    End Property
    Public Property dic労務費一覧 As Dictionary(Of String, List(Of Integer))
        Get
            Return _dic労務費一覧
        End Get
        Set(value As Dictionary(Of String, List(Of Integer)))
            _dic労務費一覧 = value
        End Set
    End Property
    Public Property dic会社情報 As Dictionary(Of String, Object)
        Get
            Return _dic会社情報
        End Get
        Set(value As Dictionary(Of String, Object))
            _dic会社情報 = value
        End Set
    End Property
    Public Property dic明細金額データ As Dictionary(Of String, Object)
        Get
            Return _dic明細金額データ
        End Get
        Set(value As Dictionary(Of String, Object))
            _dic明細金額データ = value
        End Set
    End Property
    Public Property Dic機器単体費直工明細 As Dictionary(Of String, Integer)
        Get
            Return _Dic機器単体費直工明細
        End Get
        Set(value As Dictionary(Of String, Integer))
            _Dic機器単体費直工明細 = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the dictionary read back by Set広島内訳書Dic, so each key here must match the key tested
    ''' there. Null parts are left out, and 数量編集 and 単位編集 are also left out when empty, so a round
    ''' trip turns an empty edit dictionary into Nothing. The numeric mode is stored as text; for
    ''' example, mode 2 is written as "工事費単位個別設定" and read back as 2, and any mode outside 0, 1, 2
    ''' and -1 is written as an empty string.
    ''' </summary>
    Public Function Get広島内訳書Dic() As Dictionary(Of String, Object)
        Dim dic広島内訳書 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        If dic明細金額データ IsNot Nothing Then
            dic広島内訳書.Add("明細金額データ", dic明細金額データ)
        End If
        If dic会社情報 IsNot Nothing Then
            dic広島内訳書.Add("会社情報", dic会社情報)
        End If
        If dic設定 IsNot Nothing Then
            dic広島内訳書.Add("出力設定", dic設定)
        End If
        'input設定として
        If dic労務賃金 IsNot Nothing Then
            dic広島内訳書.Add("労務賃金", dic労務賃金)
        End If
        If dic数量編集データ IsNot Nothing AndAlso dic数量編集データ.Count > 0 Then
            dic広島内訳書.Add("数量編集", dic数量編集データ)
        End If
        If dic単位編集データ IsNot Nothing AndAlso dic単位編集データ.Count > 0 Then
            dic広島内訳書.Add("単位編集", dic単位編集データ)
        End If
        Select Case _工事費計出力項目Mode
            Case 0
                dic広島内訳書.Add("工事費計出力項目Mode", "工事費にする")
            Case 1
                dic広島内訳書.Add("工事費計出力項目Mode", "工事費計にする")
            Case 2
                dic広島内訳書.Add("工事費計出力項目Mode", "工事費単位個別設定")
            Case -1
                dic広島内訳書.Add("工事費計出力項目Mode", "未設定")
            Case Else
                dic広島内訳書.Add("工事費計出力項目Mode", "")
        End Select

        'input工事別外設定として
        If Dic工事費別出力設定 IsNot Nothing AndAlso Dic工事費別出力設定.Count > 0 Then
            dic広島内訳書.Add("工事費別出力設定", Dic工事費別出力設定)
        End If

        Return dic広島内訳書
    End Function
    ''' <summary>
    ''' HIROSHIMA内訳書用Dictionaryを設定する
    ''' </summary>
    ''' <param name="dic広島内訳書"></param>
    ''' <returns>完全データReadならTrue,一部データないときFalse</returns>
    Public Function Set広島内訳書Dic(dic広島内訳書 As Dictionary(Of String, Object)) As Boolean
        Dim blnOK As Boolean = True
        If dic広島内訳書 Is Nothing Then
            ' With no input dictionary, the mode becomes "not set" and every other field keeps its
            ' previous value.
            _工事費計出力項目Mode = -1
            Return False
        End If
        '------------------------------------------------------------------
        '  会社情報ない時、Save時は設定付加、ないときは　False 
        '------------------------------------------------------------------
        If dic広島内訳書.ContainsKey("会社情報") Then
            dic会社情報 = TryCast(dic広島内訳書("会社情報"), Dictionary(Of String, Object))
            If dic会社情報 IsNot Nothing AndAlso dic会社情報.ContainsKey("出力会社名代表者名") Then
                出力会社名代表者名 = dic会社情報("出力会社名代表者名")
            Else
                出力会社名代表者名 = ""
            End If
        Else
            blnOK = False
        End If
        '------------------------------------------------------------------
        '  明細金額データ = SS(M216)データ　ない時、設定有りの時はOK　ないときはFalse
        ' （M109データは必要なし)
        '------------------------------------------------------------------
        If dic広島内訳書.ContainsKey("明細金額データ") Then
            dic明細金額データ = TryCast(dic広島内訳書("明細金額データ"), Dictionary(Of String, Object))
        Else
            blnOK = False
        End If
        '------------------------------------------------------------------
        '  出力設定　ない時、設定有りの時はOK　ないときは
        '------------------------------------------------------------------
        If dic広島内訳書.ContainsKey("出力設定") Then
            dic設定 = TryCast(dic広島内訳書("出力設定"), Dictionary(Of String, Object))
            ' The mode is reset here and refined further down. The 出力設定 check must run before the
            ' mode key is read, because a missing 出力設定 forces -1 and the mode key is then ignored.
            _工事費計出力項目Mode = 0
            _bln帳票TemplateSet = True
        Else
            _工事費計出力項目Mode = -1
            blnOK = False
        End If
        '------------------------------------------------------------------
        '  労務賃金　ない時、設定有りの時はOK　ないときは　False 
        '------------------------------------------------------------------
        If dic広島内訳書.ContainsKey("労務賃金") Then
            dic労務賃金 = TryCast(dic広島内訳書("労務賃金"), Dictionary(Of String, Object))
        Else
            blnOK = False
        End If
        '------------------------------------------------------------------
        '  補正数量編集データ　ない時、はNothing　設定有りの時はOK　ないときは　False 
        '------------------------------------------------------------------
        If dic広島内訳書.ContainsKey("数量編集") Then
            dic数量編集データ = TryCast(dic広島内訳書("数量編集"), Dictionary(Of String, Object))
        Else
            dic数量編集データ = Nothing
        End If
        '------------------------------------------------------------------
        '  単位編集データ　ない時、はNothing　設定有りの時はOK　ないときは　False 
        '------------------------------------------------------------------
        If dic広島内訳書.ContainsKey("単位編集") Then
            dic単位編集データ = TryCast(dic広島内訳書("単位編集"), Dictionary(Of String, Object))
        Else
            dic単位編集データ = Nothing
        End If
        If _工事費計出力項目Mode <> -1 Then
            If dic広島内訳書.ContainsKey("工事費計出力項目Mode") Then
                ' The stored value is an Object compared with strings. Text it does not recognise
                ' and a missing key both give mode 0, so mode -1 comes back only from "未設定" or
                ' from a missing 出力設定.
                Select Case dic広島内訳書("工事費計出力項目Mode")
                    Case "工事費にする"
                        _工事費計出力項目Mode = 0
                    Case "工事費計にする"
                        _工事費計出力項目Mode = 1
                    Case "工事費単位個別設定"
                        _工事費計出力項目Mode = 2
                    Case "未設定"
                        _工事費計出力項目Mode = -1
                    Case Else
                        _工事費計出力項目Mode = 0
                End Select
            Else
                _工事費計出力項目Mode = 0
            End If
        End If

        If dic広島内訳書.ContainsKey("工事費別出力設定") Then
            Dic工事費別出力設定 = TryCast(dic広島内訳書("工事費別出力設定"), Dictionary(Of String, Object))
        Else
            Dic工事費別出力設定 = Nothing

        End If

        Return blnOK
    End Function

    ''' <summary>
    ''' Resolves the row in two steps: first the 対応表 row index to a 設計書明細 SS row through
    ''' 設計書明細SS行Data, then that row to its 労務費 text. It returns an empty string when either step
    ''' finds no entry.
    ''' </summary>
    Public Function Get労務費Checkデータ(taiyouRowIndex As Integer) As String
        Dim strR As String
        ' 対応表計算書行番号から設計書明細データへ
        If 設計書明細SS行Data.ContainsKey(taiyouRowIndex) Then
            Dim sekkeiSSRowIndex = Me.設計書明細SS行Data(taiyouRowIndex)
            If dic設計書明細To労務費リスト.ContainsKey(sekkeiSSRowIndex) Then
                strR = dic設計書明細To労務費リスト(sekkeiSSRowIndex)
            Else
                strR = ""
            End If
        Else
            strR = ""
        End If
        Return strR
    End Function
#End Region

    ''' <summary>
    ''' Returns True and sets str職種名称 on the first row with a matching A004 ID that qualifies, and
    ''' returns False when no row qualifies, even if rows with that ID exist. A row qualifies in one
    ''' of two ways. If its 予備1 contains "単価種類=1034", the plain A011 name is used. Otherwise, if its
    ''' 設計書No is over 10000, the 親職種名称 parameter is used.
    ''' </summary>
    Public Function Get労務職種名称Fromコード(strKey標準コード As String, ByRef str職種名称 As String) As Boolean
        If Me.T114労務費 Is Nothing OrElse Me.T114労務費.Count = 0 Then
            Return False
        End If
        If String.IsNullOrWhiteSpace(strKey標準コード) Then
            Return False
        End If
        Dim blnFind As Boolean = False
        Try
            Dim query = From row In T114労務費
                Where row.A004_基礎単価標準ID = strKey標準コード
            If query IsNot Nothing Then
                Dim sData As New SkClasses.Common.SkStringMath.SkStringData
                For Each r In query
                    If r.M900_M_予備1 IsNot Nothing AndAlso r.M900_M_予備1.Contains("単価種類=1034") Then
                        str職種名称 = r.A011_名称
                        blnFind = True
                        Exit For
                    ElseIf r.L000_設計書No > 10000 Then
                        ' 2014以降 標準JVAデータ
                        str職種名称 = sData.PrmGet(r.M900_M_予備1, "親職種名称")
                        ' When 予備1 has no 親職種名称, the row's own A011 name is used. A © in the
                        ' parent name is written as "(C)".
                        If String.IsNullOrWhiteSpace(str職種名称) Then
                            str職種名称 = r.A011_名称
                        ElseIf str職種名称.Contains("©"c) Then
                            str職種名称 = str職種名称.Replace("©", "(C)")
                        End If
                        blnFind = True
                        Exit For
                    End If
                Next
                Return blnFind
            End If
            Return False
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Tries three matches in order and returns on the first hit. The first is an exact A004 ID
    ''' match, which takes only the first such row. The second and third compare narrowed text per
    ''' row: the A011 name, then a keyword token. For each row the name is checked before that row's
    ''' keyword. A False return leaves str職種名称 unchanged.
    ''' </summary>
    Public Function Get労務職種名称(strKey名称 As String, ByRef str職種名称 As String) As Boolean
        If Me.T114労務費 Is Nothing OrElse Me.T114労務費.Count = 0 Then
            Return False
        End If
        If String.IsNullOrWhiteSpace(strKey名称) Then
            Return False
        End If
        ' These four keys count as found but have no trade name, so callers get True with an empty
        ' str職種名称.
        Select Case strKey名称
            Case "諸雑費", "諸雑費関連", "補正", "その他労務"
                str職種名称 = ""
                Return True
        End Select
        Try
            ' An old trade name in the search key is mapped to its current name before the
            ' lookups below.
            Select Case strKey名称
                Case "機械設備製作工標準賃金"
                    strKey名称 = "機械設備製作工"
                Case "交通誘導員A"
                    strKey名称 = "交通誘導警備員A"
                Case "交通誘導員B"
                    strKey名称 = "交通誘導警備員B"
            End Select
            Dim rowT114 = (From row In T114労務費
                Where row.A004_基礎単価標準ID = strKey名称).FirstOrDefault

            Dim sData As New SkClasses.Common.SkStringMath.SkStringData
            If rowT114 IsNot Nothing Then
                ' The parent name from 予備1 is preferred over A011, and © becomes "(C)". The two
                ' fallback matches below apply the same rule.
                str職種名称 = sData.PrmGet(rowT114.M900_M_予備1, "親職種名称")
                If String.IsNullOrWhiteSpace(str職種名称) Then
                    str職種名称 = rowT114.A011_名称
                ElseIf str職種名称.Contains("©"c) Then
                    str職種名称 = str職種名称.Replace("©", "(C)")
                End If
                Return True
            End If
            ' 半角変換名称検索
            Dim strKey As String = StrConv(strKey名称, VbStrConv.Narrow)
            ' Only the first space-separated word of the key is searched. For example, "特殊作業員 2人"
            ' becomes "特殊作業員". A key whose trimmed text has no inner space is kept whole.
            If strKey.Trim.IndexOf(" ") > 0 Then
                strKey = Split(strKey, " ")(0)
            End If
            For Each r12 In T114労務費
                Dim str名称 As String = StrConv(r12.A011_名称, VbStrConv.Narrow)
                ' A match on the exact name replaces the © sign, like the other lookups.
                If str名称 = strKey Then
                    str職種名称 = sData.PrmGet(r12.M900_M_予備1, "親職種名称")
                    If String.IsNullOrWhiteSpace(str職種名称) Then
                        str職種名称 = r12.A011_名称
                    ElseIf str職種名称.Contains("©"c) Then
                        str職種名称 = str職種名称.Replace("©", "(C)")
                    End If
                    Return True
                End If
                str名称 = StrConv(r12.A015_キーワード, VbStrConv.Narrow)
                ' The key must equal one whole space-separated token of the keyword. With the
                ' keyword "A B C", the key "B" matches but "A B" does not, because Split yields
                ' only single tokens. The Contains test only screens out rows before the split.
                If str名称.Contains(strKey) = True AndAlso Split(str名称, " ").Contains(strKey) Then
                    str職種名称 = sData.PrmGet(r12.M900_M_予備1, "親職種名称")
                    If String.IsNullOrWhiteSpace(str職種名称) Then
                        str職種名称 = r12.A011_名称
                    ElseIf str職種名称.Contains("©"c) Then
                        str職種名称 = str職種名称.Replace("©", "(C)")
                    End If
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Appends a new T114 row built from a U040 row on each call, with no duplicate check, unless
    ''' 予備2 carries the "SPkubun=RXr" marker. The U040 user ID becomes the A004 ID and the U040
    ''' keyword becomes the A015 keyword, so both trade-name lookups above can find the row by ID,
    ''' name or keyword.
    ''' </summary>
    Public Sub Add労務費(str労務費名称 As String, rowT040 As Row_U000_U040)
        If rowT040 Is Nothing Then
            Exit Sub
        End If
        If rowT040.U040_M900_M_予備2 Is Nothing OrElse Not rowT040.U040_M900_M_予備2.Contains("SPkubun=RXr") Then
            Dim rowT114_労務費_input = New Row_T114 With {
                .A004_基礎単価標準ID = rowT040.U040_A004_ユーザーID, .I010_集計区分_0_材料費_1_労務費_2_経費_3_損料_4_市場単価 = rowT040.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価,
                .A011_名称 = str労務費名称, .A015_キーワード = rowT040.U040_A015_キーワード_経費明細_最低制限価格_調整変数}
            Me.T114労務費.Add(rowT114_労務費_input)
        End If
    End Sub

    Public Property 労務単価Max As Dictionary(Of String, Decimal)
        Get
            Return _労務単価Max
        End Get
        Set(value As Dictionary(Of String, Decimal))
            _労務単価Max = value
        End Set
    End Property

    Public Property 労務単価Min As Dictionary(Of String, Decimal)
        Get
            Return _労務単価Min
        End Get
        Set(value As Dictionary(Of String, Decimal))
            _労務単価Min = value
        End Set
    End Property

    Public Property 設計単価 As Dictionary(Of String, Decimal)
        Get
            Return _設計単価
        End Get
        Set(value As Dictionary(Of String, Decimal))
            _設計単価 = value
        End Set
    End Property

    Public Property 入力単価 As Dictionary(Of String, Decimal)
        Get
            Return _入力単価
        End Get
        Set(value As Dictionary(Of String, Decimal))
            _入力単価 = value
        End Set
    End Property

    Public Property AutoSet最低賃金 As Boolean
        Get
            Return _AutoSet最低賃金
        End Get
        Set(value As Boolean)
            _AutoSet最低賃金 = value
        End Set
    End Property
    ''' <summary>
    ''' Takes the first non-zero value for the trade name from 設計単価, then 入力単価, then 労務単価Min, and
    ''' gives 0 when none applies. A stored 0 counts as missing. For example, 設計単価 = 0 and 入力単価 =
    ''' 15000 gives 15000.
    ''' </summary>
    Public Function GetInitial最低賃金(str職種名称 As String) As Decimal

        GetInitial最低賃金 = 0
        If Me.設計単価 IsNot Nothing AndAlso Me.設計単価.ContainsKey(str職種名称) Then
            GetInitial最低賃金 = Me.設計単価(str職種名称)
        End If
        If 0 = GetInitial最低賃金 AndAlso Me.入力単価 IsNot Nothing AndAlso Me.入力単価.ContainsKey(str職種名称) Then
            GetInitial最低賃金 = Me.入力単価(str職種名称)
        End If
        If 0 = GetInitial最低賃金 AndAlso Me.労務単価Min IsNot Nothing AndAlso Me.労務単価Min.ContainsKey(str職種名称) Then
            GetInitial最低賃金 = Me.労務単価Min(str職種名称)
        End If
    End Function

    ' 内訳書(見積)作成時にShowしなかった労務明細行（金額変更有）
    Public ReadOnly Property 内訳書金額変更有無 As Boolean
        Get
            ' True only when at least one detail row has been recorded as having a changed amount.
            If 内訳書金額変更有明細行番号 IsNot Nothing AndAlso 内訳書金額変更有明細行番号.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public Property 内訳書金額変更有明細行番号 As Dictionary(Of Integer, Decimal)
        Get
            Return _内訳書金額変更有明細行番号
        End Get
        Set(value As Dictionary(Of Integer, Decimal))
            _内訳書金額変更有明細行番号 = value
        End Set
    End Property
#Region "下請負人情報"
    Private WithEvents _下請負人情報Collection As Collections.ObjectModel.ObservableCollection(Of Row_下請負人情報)
    ''' <summary>
    ''' The getter creates an empty collection when the field is Nothing, so callers never receive
    ''' Nothing from it, although the field itself can still be Nothing.
    ''' </summary>
    Public Property 下請負人情報Collection As Collections.ObjectModel.ObservableCollection(Of Row_下請負人情報)
        Get
            If _下請負人情報Collection Is Nothing Then
                _下請負人情報Collection = New Collections.ObjectModel.ObservableCollection(Of Row_下請負人情報)
            End If
            Return _下請負人情報Collection
        End Get
        Set(value As Collections.ObjectModel.ObservableCollection(Of Row_下請負人情報))
            _下請負人情報Collection = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the field directly instead of through the lazy property, so it returns Nothing when
    ''' the collection was never built. Otherwise it returns the first row whose 会社名 equals the
    ''' argument.
    ''' </summary>
    Public Function Get下請負人会社情報(str会社名 As String) As Row_下請負人情報
        If _下請負人情報Collection Is Nothing Then
            Return Nothing
        End If
        Return (From row In _下請負人情報Collection Where row.会社名 = str会社名).FirstOrDefault()
    End Function

    Private Sub _下請負人情報Collection_CollectionChanged(sender As Object, e As Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _下請負人情報Collection.CollectionChanged
        Select Case e.Action
            Case Collections.Specialized.NotifyCollectionChangedAction.Add
            Case Collections.Specialized.NotifyCollectionChangedAction.Remove
            Case Collections.Specialized.NotifyCollectionChangedAction.Replace
            Case Collections.Specialized.NotifyCollectionChangedAction.Move
            Case Collections.Specialized.NotifyCollectionChangedAction.Reset
        End Select

    End Sub

    ''' <summary>
    ''' Serializes the collection as a List(Of Row_下請負人情報), the same type Set下請負人情報Collection
    ''' deserializes, so the string can be fed back into it. An empty or missing collection gives an
    ''' empty string. The result is not stored in 下請負人情報.
    ''' </summary>
    Public Function Get下請負人情報Data() As String
        If _下請負人情報Collection Is Nothing OrElse _下請負人情報Collection.Count = 0 Then
            Return ""
        End If
        Dim serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(List(Of Row_下請負人情報)))
        Dim writer As New System.IO.StringWriter()
        serializer.Serialize(writer, _下請負人情報Collection.ToList)
        Return writer.ToString()
    End Function
    ''' <summary>
    ''' Blank input clears the collection to Nothing, and the property getter later turns that into
    ''' an empty collection. Parse errors from the XML reader are rethrown, and the collection keeps
    ''' its previous contents.
    ''' </summary>
    Public Sub Set下請負人情報Collection(strData As String)
        If String.IsNullOrWhiteSpace(strData) Then
            _下請負人情報Collection = Nothing
            Exit Sub
        End If
        Try
            Dim serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(List(Of Row_下請負人情報)))
            Dim textReader As System.IO.TextReader = New System.IO.StringReader(strData)
            Dim r = serializer.Deserialize(textReader)
            Dim wk As List(Of Row_下請負人情報) = r
            _下請負人情報Collection = New Collections.ObjectModel.ObservableCollection(Of Row_下請負人情報)(wk)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds the collection from the stored XML string and marks it as loaded. The flag lets
    ''' callers tell an unbuilt collection apart from one built from empty data.
    ''' </summary>
    Public Sub Creat下請負人情報Collection()
        Set下請負人情報Collection(_下請負人情報)
        Me._Loaded下請負人情報Collection = True
    End Sub
    Public ReadOnly Property Loaded下請負人情報Collection As Boolean
        Get
            Return _Loaded下請負人情報Collection
        End Get
    End Property

    Public Property 下請負人情報 As String
        Get
            Return _下請負人情報
        End Get
        Set(value As String)
            _下請負人情報 = value
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the collection from the stored string, discarding any edits made to the collection
    ''' since then, and leaves the loaded flag unchanged.
    ''' </summary>
    Public Sub 下請負人情報CollectionRollBack()
        Set下請負人情報Collection(_下請負人情報)
    End Sub
    Public Property 下請負人情報更新State As Boolean
        Get
            Return _下請負人情報更新State
        End Get
        Set(value As Boolean)
            _下請負人情報更新State = value
        End Set
    End Property

#End Region

#Region "第1表紙項目"
    ''' <summary>
    ''' 出力対象外 広島用(設定bln第1表紙)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property 元請負人建設業許可番号 As String
        Get
            Return _元請負人建設業許可番号
        End Get
        Set(value As String)
            _元請負人建設業許可番号 = value
        End Set
    End Property
    Public Property 表紙TemplateProperty As TemplateProperty
        Get
            Return _表紙TemplateProperty
        End Get
        Set(value As TemplateProperty)
            _表紙TemplateProperty = value
        End Set
    End Property

    ''' <summary>
    ''' Only the exact setting value "社名のみ" turns this off; any other value, including a missing
    ''' one, gives True.
    ''' </summary>
    Public ReadOnly Property Is出力氏名 As Boolean
        Get
            Dim str出力 As String = Me.Get設定値("入札者の出力設定")
            If str出力 = "社名のみ" Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public Property 出力会社名代表者名 As String
        Get
            Return _出力会社名代表者名
        End Get
        Set(value As String)
            _出力会社名代表者名 = value
        End Set
    End Property
#End Region

    Public Property 技術提案列Visible As Boolean
        Get
            Return _技術提案列Visible
        End Get
        Set(value As Boolean)
            _技術提案列Visible = value
        End Set
    End Property
    Public Property 書式年版 As Integer
        Get
            Return _書式年版
        End Get
        Set(value As Integer)
            _書式年版 = value
        End Set
    End Property
    ''' <summary>
    ''' The two 業務委託土木-type sheets have no footer rows before format 202309 and two from then on.
    ''' Kinds 10 to 12 have none. Other kinds get three when the 技術提案 column is visible. Otherwise
    ''' they get none before 202309 and two from then on. For example, 書式年版 202208 with the column
    ''' hidden gives 0, and 202309 with it hidden gives 2.
    ''' </summary>
    Public Function GetFooterRowCount() As Integer
        Select Case Me.帳票種類
            Case 広島県内訳書種類.業務委託土木, 広島県内訳書種類.土木災害簡略版
                If 書式年版 < 202309 Then
                    Return 0
                Else
                    ' 県様式
                    Return 2
                End If
            Case 10 To 12
                Return 0
            Case Else
                If 書式年版 < 202309 Then
                    If Me.技術提案列Visible Then
                        Return 3
                    End If
                    Return 0
                ElseIf 技術提案列Visible Then
                    Return 3
                Else
                    Return 2
                End If
        End Select
    End Function

    Public Property 内訳鑑出力項目簡略 As Boolean
        Get
            Return _内訳鑑出力項目簡略
        End Get
        Set(value As Boolean)
            _内訳鑑出力項目簡略 = value
        End Set
    End Property
    ''' <summary>
    ''' The simplified 内訳鑑 layout moves the start of the detail rows three rows up.
    ''' </summary>
    Public Function Get内訳明細開始RowOffset() As Integer
        If Me.内訳鑑出力項目簡略 Then
            Return -3
        End If
        Return 0
    End Function
    ''' <summary>
    ''' 表紙の設定情報から、項目名、出力座標を展開する
    ''' </summary>
    ''' <param name="recTemplate"></param>
    ''' <returns></returns>
    Public Function Get表紙出力項目座標(recTemplate As TemplateProperty) As Dictionary(Of String, System.Windows.Point)
        ' Every section marker is given a double break in front of it, and the text is then split
        ' on that double break. Each section therefore becomes one command string, while single
        ' [改行] breaks inside a section stay in place.
        Dim aryCommand As String() = Split(Replace(recTemplate.設定情報, "[改行]セクション", "[[改行]]セクション"), "[[改行]]")

        Dim dicOutput As Dictionary(Of String, System.Windows.Point) = New Dictionary(Of String, System.Windows.Point)
        Dim sData As New SkClasses.Common.SkStringMath.SkStringData
        Dim sb As New System.Text.StringBuilder
        sb.Clear()
        Dim dic位置 As New Dictionary(Of String, Integer())

        Try
            For Each strFuncs As String In aryCommand
                Dim strKey名称 As String = sData.PrmGet(strFuncs, "項目名")
                Dim strValue As String
                strValue = sData.PrmGet(strFuncs, "出力指定")
                ' Items with a blank 出力指定 or "false" in any letter case get no coordinate.
                If String.IsNullOrWhiteSpace(strValue) Then
                    Continue For
                End If
                If strValue.ToLower = "false" Then
                    Continue For
                End If
                ' Only the part before the first comma is used, read as "column:row". For example,
                ' "3:12,5:20" gives Point(3, 12) with X as the column. A part that does not parse
                ' becomes -1, positions without a colon are skipped, and when an item name
                ' repeats, the first one is kept.
                Dim strPosition As String = sData.PrmGet(strFuncs, "座標")
                If strPosition.Contains(",") Then
                    strPosition = strPosition.Split(","c)(0)
                End If
                If strPosition.Contains(":"c) Then
                    Dim intCol As Integer
                    Dim intRow As Integer
                    If Not Integer.TryParse(strPosition.Split(":"c)(0), intCol) Then
                        intCol = -1
                    End If
                    If Not Integer.TryParse(strPosition.Split(":"c)(1), intRow) Then
                        intRow = -1
                    End If
                    If Not dicOutput.ContainsKey(strKey名称) Then
                        dicOutput.Add(strKey名称, New System.Windows.Point(intCol, intRow))
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
        Return dicOutput
    End Function

#Region "広島市経費区分"
    ''' <summary>
    ''' True only for the two 業務委託土木-type sheet kinds. Is広島市経費区分出力 is a separately stored flag.
    ''' </summary>
    Public ReadOnly Property Is広島県業務委託経費区分出力 As Boolean
        Get
            Select Case Me.帳票種類
                Case 広島県内訳書種類.業務委託土木, 広島県内訳書種類.土木災害簡略版
                    Return True
            End Select

            Return False
        End Get
    End Property

    Public Property Is広島市経費区分出力 As Boolean
        Get
            Return _Is広島市経費区分出力
        End Get
        Set(value As Boolean)
            _Is広島市経費区分出力 = value
        End Set
    End Property

    ''' <summary>
    ''' The 積算No searched for is the first entry of sekisanNo that is not -1, and it defaults to 0
    ''' when the array is empty or all -1. For example, {-1, 2} searches 2. blnDataType picks the
    ''' 設計書 table T031 over the 作業 table U031. The method returns True when a row with that 積算No has
    ''' a non-null A011 title containing "広島市".
    ''' </summary>
    Public Function 広島市経費区分Check(dsSekkeisyo As H2Classes.Model.DataSet_Sekkeisyo, dsSagyo As H2Classes.Model.DataSet_Sagyo, blnDataType As Boolean, sekisanNo() As Integer) As Boolean
        Dim blnFind = False
        Dim sekisanIndex = 0
        If sekisanNo.Length = 0 Then
            sekisanIndex = 0
        Else
            For Each no In sekisanNo
                If no <> -1 Then
                    sekisanIndex = no
                    Exit For
                End If
            Next
        End If

        If blnDataType Then
            For Each rowT In dsSekkeisyo.T031
                If rowT.L001_積算No = sekisanIndex Then
                    If Not rowT.IsA011_経費区分名称_子設計書基本情報_事業名称タイトルNull Then
                        If rowT.A011_経費区分名称_子設計書基本情報_事業名称タイトル.Contains("広島市") Then
                            blnFind = True
                            Exit For
                        End If
                    End If
                End If
            Next
        Else
            For Each rowT In dsSagyo.U031
                If rowT.L001_積算No = sekisanIndex Then
                    If Not rowT.IsA011_経費区分名称_子設計書基本情報_事業名称タイトルNull Then
                        If rowT.A011_経費区分名称_子設計書基本情報_事業名称タイトル.Contains("広島市") Then
                            blnFind = True
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        Return blnFind
    End Function

#End Region
End Class
