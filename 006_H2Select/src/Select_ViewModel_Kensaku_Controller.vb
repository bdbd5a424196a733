Imports H2Classes.Model

''' <summary>
''' Holds the four search view models of the unit-price search (基礎単価, 単価表, 損料単価, 機械運転), the
''' detail categories the user ticked (_明細区分) and the caller's settings, and hands each search to the view
''' model of the keyword's master category (マスター区分: D/E 基礎単価, B/C 単価表, H/I 損料単価, J 機械運転).
''' Used by the search panel (Select_View_UserControl, Select_View_Base), the 一覧定義 viewer and 005's
''' VB6_Kihon. Written from those callers; the view models are made on first use.
''' </summary>
Public Class Select_ViewModel_Kensaku_Controller

    ''' <summary>The detail categories searched together (check boxes of the search panel).</summary>
    Public Class Kensaku_明細区分
        Public Property bln基礎単価 As Boolean
        Public Property bln単価表 As Boolean
        Public Property bln損料単価 As Boolean
        Public Property bln機械運転 As Boolean
    End Class

    Public _明細区分 As New Kensaku_明細区分

    Private _基礎単価 As Select_ViewModel_Kensaku_基礎単価
    Private _単価表 As Select_ViewModel_Kensaku_単価表
    Private _損料単価 As Select_ViewModel_Kensaku_損料単価
    Private _単価表_機械運転 As Select_ViewModel_Kensaku_単価表_機械運転
    Private _dicprm_value As Dictionary(Of String, Object)
    Private _検索範囲_value As String

    Public ReadOnly Property _Select_ViewModel_Kensaku_基礎単価 As Select_ViewModel_Kensaku_基礎単価
        Get
            If _基礎単価 Is Nothing Then _基礎単価 = Prepare(New Select_ViewModel_Kensaku_基礎単価)
            Return _基礎単価
        End Get
    End Property
    Public ReadOnly Property _Select_ViewModel_Kensaku_単価表 As Select_ViewModel_Kensaku_単価表
        Get
            If _単価表 Is Nothing Then _単価表 = Prepare(New Select_ViewModel_Kensaku_単価表)
            Return _単価表
        End Get
    End Property
    Public ReadOnly Property _Select_ViewModel_Kensaku_損料単価 As Select_ViewModel_Kensaku_損料単価
        Get
            If _損料単価 Is Nothing Then _損料単価 = Prepare(New Select_ViewModel_Kensaku_損料単価)
            Return _損料単価
        End Get
    End Property
    Public ReadOnly Property _Select_ViewModel_Kensaku_単価表_機械運転 As Select_ViewModel_Kensaku_単価表_機械運転
        Get
            If _単価表_機械運転 Is Nothing Then _単価表_機械運転 = Prepare(New Select_ViewModel_Kensaku_単価表_機械運転)
            Return _単価表_機械運転
        End Get
    End Property

    ''' <summary>A new view model takes the settings already given to the controller.</summary>
    Private Function Prepare(Of T As Select_ViewModel_Kensaku)(ByVal vm As T) As T
        If _dicprm_value IsNot Nothing Then vm._dicprm = _dicprm_value
        If _検索範囲_value IsNot Nothing Then vm._検索範囲 = _検索範囲_value
        Return vm
    End Function

    ''' <summary>The view models made so far.</summary>
    Private Iterator Function Created() As IEnumerable(Of Select_ViewModel_Kensaku)
        If _基礎単価 IsNot Nothing Then Yield _基礎単価
        If _単価表 IsNot Nothing Then Yield _単価表
        If _損料単価 IsNot Nothing Then Yield _損料単価
        If _単価表_機械運転 IsNot Nothing Then Yield _単価表_機械運転
    End Function

    Public Property 設計書ID As String
    Public Property 積算ID As String

    ''' <summary>The caller's parameters, handed to every search view model.</summary>
    Public Property _dicprm As Dictionary(Of String, Object)
        Get
            Return _dicprm_value
        End Get
        Set(value As Dictionary(Of String, Object))
            _dicprm_value = value
            For Each vm In Created()
                vm._dicprm = value
            Next
        End Set
    End Property

    ''' <summary>The search range ("", "優先低も含める", "優先低も含める,全て") of every search view model.</summary>
    Public Sub change検索範囲(ByVal 検索範囲 As String)
        _検索範囲_value = 検索範囲
        For Each vm In Created()
            vm._検索範囲 = 検索範囲
        Next
    End Sub

    ''' <summary>The view model of a master category; Nothing for an unknown one.</summary>
    Public Function ViewModel_マスター区分(ByVal マスター区分 As String) As Select_ViewModel_Kensaku
        Select Case マスター区分
            Case "D", "E" : Return _Select_ViewModel_Kensaku_基礎単価
            Case "B", "C" : Return _Select_ViewModel_Kensaku_単価表
            Case "H", "I" : Return _Select_ViewModel_Kensaku_損料単価
            Case "J" : Return _Select_ViewModel_Kensaku_単価表_機械運転
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>The view model of the first ticked detail category (基礎単価, 単価表, 損料単価, 機械運転).</summary>
    Private Function ViewModel_明細区分() As Select_ViewModel_Kensaku
        If _明細区分.bln基礎単価 Then Return _Select_ViewModel_Kensaku_基礎単価
        If _明細区分.bln単価表 Then Return _Select_ViewModel_Kensaku_単価表
        If _明細区分.bln損料単価 Then Return _Select_ViewModel_Kensaku_損料単価
        If _明細区分.bln機械運転 Then Return _Select_ViewModel_Kensaku_単価表_機械運転
        Return Nothing
    End Function

    Public Function 複数コード名称取得(ByVal keyword As Row_Select_検索キーワード) As Row_Select_検索結果
        Dim vm = ViewModel_マスター区分(keyword.マスター区分)
        If vm Is Nothing Then Return Nothing
        Return vm.複数コード名称取得(keyword)
    End Function

    Public Function 一覧取得(ByVal keyword As Row_Select_検索キーワード) As List(Of Row_Select_検索結果)
        Dim vm = ViewModel_マスター区分(keyword.マスター区分)
        If vm Is Nothing Then Return Nothing
        Return vm.一覧取得(keyword)
    End Function

    ''' <summary>Replacement candidates: the search of the keyword in its master category.</summary>
    Public Function 置換候補取得(ByVal keyword As Row_Select_検索キーワード) As List(Of Row_Select_検索結果)
        Dim vm = ViewModel_マスター区分(keyword.マスター区分)
        If vm Is Nothing Then Return Nothing
        Return vm.検索開始(keyword)
    End Function

    ''' <summary>Fills prices and the other after-search columns of the results (view model of the ticked category).</summary>
    Public Function 検索後処理(ByVal lst検索結果 As List(Of Row_Select_検索結果)) As Boolean
        Dim vm = ViewModel_明細区分()
        If vm Is Nothing Then Return False
        Return vm.検索後処理(lst検索結果)
    End Function

    Public Function 登録単価_マスター照合(ByVal keyword As Row_Select_検索キーワード) As Row_Select_検索結果
        Dim vm = ViewModel_マスター区分(keyword.マスター区分)
        If vm Is Nothing Then Return Nothing
        Return vm.登録単価_マスター照合(keyword)
    End Function

    ''' <summary>A registered price whose remark names a rental page (物調Page): matched in the 損料単価 master.</summary>
    Public Function 登録単価_マスター照合_lorneto_損料単価(ByVal keyword As Row_Select_検索キーワード) As Row_Select_検索結果
        Return _Select_ViewModel_Kensaku_損料単価.登録単価_マスター照合(keyword)
    End Function

    ''' <summary>
    ''' A registered price whose remark names a 建設物価 (bit 1, 物調Page) and/or 積算資料 (bit 2, 経調Page) page:
    ''' matched in the 基礎単価 master on the pages named by intMode.
    ''' </summary>
    Public Function 登録単価_マスター照合_lorneto_建設物価積算資料ページ指定(ByVal keyword As Row_Select_検索キーワード, ByVal intMode As Integer) As Row_Select_検索結果
        If (intMode And 1) = 0 Then keyword.物調Page = Nothing
        If (intMode And 2) = 0 Then keyword.経調Page = Nothing
        Return _Select_ViewModel_Kensaku_基礎単価.登録単価_マスター照合(keyword)
    End Function

    ''' <summary>
    ''' A registered price whose remark names a 建設物価 (bit 1, 物調検索キーワード) and/or 積算資料 (bit 2,
    ''' 経調検索キーワード) code: matched in the 基礎単価 master on the codes named by intMode.
    ''' </summary>
    Public Function 登録単価_マスター照合_lorneto_物調経調コード指定(ByVal keyword As Row_Select_検索キーワード, ByVal intMode As Integer) As Row_Select_検索結果
        If (intMode And 1) = 0 Then keyword.物調検索キーワード = Nothing
        If (intMode And 2) = 0 Then keyword.経調検索キーワード = Nothing
        Return _Select_ViewModel_Kensaku_基礎単価.登録単価_マスター照合(keyword)
    End Function

    ''' <summary>
    ''' Whether a registered price is to be looked up among the prefecture prices: it must carry a name or
    ''' spec. The keyword then searches name and spec ("名称 規格") under the registered code.
    ''' </summary>
    Public Function 登録単価_マスター照合_lorneto_県単価判定(ByVal strName As String, ByVal strKikaku As String, ByVal strTourokuCode As String, ByVal keyword As Row_Select_検索キーワード) As Boolean
        Dim text As String = (If(strName, "").Trim & " " & If(strKikaku, "").Trim).Trim
        If text = "" Then Return False
        keyword.名称_規格 = text
        keyword.コード = If(strTourokuCode, "")
        Return True
    End Function

    ''' <summary>The prefecture-price lookup: the 基礎単価 master for the keyword's client (発注者名).</summary>
    Public Function 登録単価_マスター照合_lorneto_県単価(ByVal keyword As Row_Select_検索キーワード) As Row_Select_検索結果
        If String.IsNullOrEmpty(keyword.マスター区分) Then keyword.マスター区分 = "D"
        Return _Select_ViewModel_Kensaku_基礎単価.登録単価_マスター照合(keyword)
    End Function

    ''' <summary>
    ''' The detail lines (separated by "[改行]" or line breaks) of strMeisaiMojiretu whose text holds every
    ''' word (split on blanks, full- or half-width) of the keyword's 名称_規格; all lines for a blank keyword.
    ''' Each kept line is returned as a KensakuTaisyoMeisai_Model with the line in A010.
    ''' </summary>
    Public Function 検索対象明細文字列_絞込(ByVal strMeisaiMojiretu As String, ByVal keyword As Row_Select_検索キーワード) As List(Of KensakuTaisyoMeisai_Model)
        Dim result As New List(Of KensakuTaisyoMeisai_Model)
        If String.IsNullOrEmpty(strMeisaiMojiretu) Then Return result
        Dim words() As String = If(keyword.名称_規格, "").Split(New Char() {" "c, "　"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim lines() As String = strMeisaiMojiretu.Split(New String() {"[改行]", vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        For Each line As String In lines
            Dim ok As Boolean = True
            For Each w As String In words
                If line.IndexOf(w, StringComparison.OrdinalIgnoreCase) < 0 Then
                    ok = False
                    Exit For
                End If
            Next
            If ok Then result.Add(New KensakuTaisyoMeisai_Model With {.A010 = line})
        Next
        Return result
    End Function

End Class
