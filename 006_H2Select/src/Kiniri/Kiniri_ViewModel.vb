Imports H2Classes.Model

Namespace Global.H2.Kiniri
    ''' <summary>
    ''' The search engine over past (金入り) design documents of the larger H2 program, which no file of the first
    ''' commit holds: plainest working form with the members its callers use (006 Select_ViewModel_Kensaku, 005
    ''' VB6_Innsatu / VB6_Kihon). The caller hands in its settings (dic設定: A011 名称・規格, A014 単位, A004 コード)
    ''' and the candidate lists it keeps between calls (the master's details are read in when it hands in none);
    ''' the Yobidashi_* calls narrow those candidates to the matching rows (lstTankahyoItiran_Hyoji_All) and hand
    ''' the state back. It lives here, in the search part,
    ''' because both 006 and 005 use it (005 references 006).
    ''' </summary>
    Public Class Kiniri_ViewModel
        Implements IDisposable

        Public Property dic設定 As New Dictionary(Of String, Object)
        Public Property dic自動計上設定 As New Dictionary(Of String, Object)
        Public Property A004 As String = ""
        Public Property A011 As String = ""
        Public Property A012 As String = ""
        Public Property A014 As String = ""
        Public Property M900 As String = ""

        ''' <summary>The candidates of the past design documents (金入りDB) and of the master.</summary>
        Public Property lstTankahyoItiran_金入DB As New List(Of KensakuTaisyoMeisai_Model)
        Public Property lstTankahyoItiran_Master As New List(Of KensakuTaisyoMeisai_Model)
        ''' <summary>The rows the last call found, best first.</summary>
        Public Property lstTankahyoItiran_Hyoji_All As New List(Of KensakuTaisyoMeisai_Model)

        Public Property str発注者 As String = ""
        Public Property str発注者_Master As String = ""
        Public Property str発注者_表示用 As String = ""
        Public Property dic工種 As New Dictionary(Of String, Boolean)
        Public Property DicKaisoAll As New Dictionary(Of String, Object)
        Public Property DicHyoAll As New Dictionary(Of String, Object)
        Public Property dic検索 As New Dictionary(Of String, Object)
        Public Property dic設計書情報 As New Dictionary(Of String, Object)
        Public Property dicTankahyoItiran_Taio As New Dictionary(Of String, Integer)
        Public Property _gOpenPDFInfo As String = ""
        ''' <summary>The PDF of the design document last opened (shared by every engine of the process).</summary>
        Public Shared Property gOpenPDFInfo As String
            Get
                Return s_gOpenPDFInfo
            End Get
            Set(value As String)
                s_gOpenPDFInfo = value
            End Set
        End Property
        Private Shared s_gOpenPDFInfo As String = ""
        Public Property intProgram_Mode As Integer

        Private Function 設定(ByVal key As String, ByVal value As String) As String
            If dic設定 IsNot Nothing AndAlso dic設定.ContainsKey(key) AndAlso dic設定(key) IsNot Nothing Then
                Return CStr(dic設定(key))
            End If
            Return value
        End Function

        ''' <summary>
        ''' The candidates of the master, when the caller hands in none: the details of the master named by
        ''' マスター区分 (D/E 基礎単価, B/C 単価表, J 機械運転, H/I 損料単価, DZ ユーザー基礎単価) that
        ''' ViewModel_Kensaku.マスターテキスト読込 gives. Each becomes a candidate of its own (the details stay as
        ''' they are) whose code (A001) is the detail's ID (A010); its 名称・規格 (A011) and unit (A014) are those the
        ''' details took from their parameters (ViewModel_Kensaku.M900名称単位), else its 名称 and 規格 and its 単位.
        ''' </summary>
        Private Sub 候補読込()
            If lstTankahyoItiran_Master IsNot Nothing AndAlso lstTankahyoItiran_Master.Count > 0 Then Return
            Dim table As String
            Select Case 設定("マスター区分", "")
                Case "B", "C" : table = "T156"
                Case "J" : table = "T154"
                Case "H", "I" : table = "T124"
                Case "DZ" : table = "T214"
                Case Else : table = "T116"
            End Select
            Dim vm As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim lst = vm.lst検索対象_to_lstKensakuTaisyoMeisai(vm.マスターテキスト読込(table, Nothing))
            For Each m In lst
                If String.IsNullOrEmpty(m.A001) Then m.A001 = m.A010
                If String.IsNullOrEmpty(m.A011) Then m.A011 = Trim(m.名称 & " " & m.規格)
                If String.IsNullOrEmpty(m.A014) Then m.A014 = m.単位
            Next
            lstTankahyoItiran_Master = lst
        End Sub

        ''' <summary>
        ''' The candidates (past documents first, then the master's, read by 候補読込 when none were handed in) whose
        ''' 名称・規格 (A011) holds every word of the keyword (A011, split on blanks), whose unit is the unit (A014) when
        ''' one is given, and which belong to the list definition (一覧定義名, one of the comma-separated names of their
        ''' parameter 一覧定義名) when one is given. Each row is kept once; the 単価表 index (dicTankahyoItiran_Taio)
        ''' counts the rows found per 名称・規格.
        ''' </summary>
        Public Function Yobidashi_Shiborikomi() As Boolean
            候補読込()
            Dim keyword As String = 設定("A011", A011)
            Dim unit As String = 設定("A014", A014)
            Dim 一覧定義名 As String = 設定("一覧定義名", "")
            Dim sk As New SkClasses.Common.SkStringMath.SkStringData
            Dim words() As String = If(keyword, "").Split(New Char() {" "c, "　"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim found As New List(Of KensakuTaisyoMeisai_Model)
            For Each lst In {lstTankahyoItiran_金入DB, lstTankahyoItiran_Master}
                If lst Is Nothing Then Continue For
                For Each row In lst
                    If found.Contains(row) Then Continue For
                    Dim text As String = If(row.A011, "")
                    If Not words.All(Function(w) text.IndexOf(w, StringComparison.OrdinalIgnoreCase) >= 0) Then Continue For
                    If Not String.IsNullOrEmpty(unit) AndAlso If(row.A014, "") <> unit Then Continue For
                    If 一覧定義名 <> "" AndAlso Not sk.PrmGet(row.M900, "一覧定義名").Split(","c).Contains(一覧定義名) Then Continue For
                    found.Add(row)
                Next
            Next
            lstTankahyoItiran_Hyoji_All = found
            dicTankahyoItiran_Taio = found.GroupBy(Function(r) If(r.A011, "")).ToDictionary(Function(g) g.Key, Function(g) g.Count)
            Return True
        End Function

        ''' <summary>The search of the COM host (検索): the same narrowing; the rows go back in dic設定("検索結果").</summary>
        Public Function Yobidashi_Kensaku() As Boolean
            Dim ok = Yobidashi_Shiborikomi()
            dic設定("検索結果") = String.Join("[改行]", lstTankahyoItiran_Hyoji_All.Select(Function(r) r.A011))
            Return ok
        End Function

        ''' <summary>詳細表示: the found rows' details (A011 and unit) go back in dic設定("詳細").</summary>
        Public Function Yobidashi_Syosai_Disp() As Boolean
            If lstTankahyoItiran_Hyoji_All.Count = 0 Then Yobidashi_Shiborikomi()
            dic設定("詳細") = String.Join("[改行]", lstTankahyoItiran_Hyoji_All.Select(Function(r) r.A011 & vbTab & r.A014))
            Return lstTankahyoItiran_Hyoji_All.Count > 0
        End Function

        ''' <summary>PDF表示: opens the design document's PDF named by dic設定("PDF") (remembered in gOpenPDFInfo).</summary>
        Public Function Yobidashi_SekeisyoPdf_Disp() As Boolean
            Dim pdf As String = 設定("PDF", _gOpenPDFInfo)
            If String.IsNullOrEmpty(pdf) OrElse Not IO.File.Exists(pdf) Then Return False
            gOpenPDFInfo = pdf
            _gOpenPDFInfo = pdf
            Process.Start(pdf)
            Return True
        End Function

        ''' <summary>過去の設計書: the past design documents known (dic設計書情報) go back in dic設定("過去の設計書").</summary>
        Public Function Yobidashi_KakoSekkeisyo() As Boolean
            dic設定("過去の設計書") = String.Join("[改行]", dic設計書情報.Keys)
            Return dic設計書情報.Count > 0
        End Function

        ''' <summary>既積算設計書_* / 既存設計書キー作成_*: the narrowing over every past document of the mode.</summary>
        Public Function Yobidashi_全設計書検索(ByVal strMode As String) As Boolean
            dic設定("モード") = strMode
            Return Yobidashi_Kensaku()
        End Function

        ''' <summary>一覧定義検索: the narrowing, to the candidates of the list definition (一覧定義名) when one is given.</summary>
        Public Function Yobidashi_一覧定義検索実行() As Boolean
            Return Yobidashi_Kensaku()
        End Function

        ''' <summary>The candidates whose code (A001) is strCode.</summary>
        Public Function コード検索(ByVal strCode As String, ByVal dicパラメータセンタ As Dictionary(Of String, Object)) As List(Of KensakuTaisyoMeisai_Model)
            Return 候補().Where(Function(r) r.A001 = strCode).ToList
        End Function

        ''' <summary>The candidates whose code (A001) is strCode among the direct-cost details (対象区分 in A006 when given).</summary>
        Public Function コード検索_直工明細(ByVal strCode As String, ByVal dicパラメータセンタ As Dictionary(Of String, Object), ByVal str対象区分 As String) As List(Of KensakuTaisyoMeisai_Model)
            Return 候補().Where(Function(r) r.A001 = strCode AndAlso (String.IsNullOrEmpty(str対象区分) OrElse r.A006 = str対象区分)).ToList
        End Function

        ''' <summary>
        ''' The details of one code in a master's details ("T116_基礎単価_明細" …, as ViewModel_Kensaku.マスターテキスト読込
        ''' gives them), found by the binary search of ViewModel_Kensaku.
        ''' </summary>
        Private Shared Function 二分探索(ByVal cacheName As String, ByVal strCode As String) As List(Of 検索対象)
            Dim vm As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim lst = vm.マスターテキスト読込(cacheName, Nothing)
            Dim props = H2Classes.ViewModel.ViewModel_Kensaku.検索対象保存先
            Dim dic階層 = If(props Is Nothing, Nothing, TryCast(props(cacheName & "_dic階層"), Dictionary(Of Integer, String)))
            Return vm.二分探索による検索(strCode, lst, Nothing, dic階層, New Row_Select_検索キーワード With {.コード = strCode})
        End Function

        Public Function 二分探索_T116(ByVal strCode As String, ByVal dicパラメータセンタ As Dictionary(Of String, Object)) As List(Of 検索対象)
            Return 二分探索("T116_基礎単価_明細", strCode)
        End Function
        Public Function 二分探索_T124(ByVal strCode As String, ByVal dicパラメータセンタ As Dictionary(Of String, Object)) As List(Of 検索対象)
            Return 二分探索("T124_損料単価_明細", strCode)
        End Function
        Public Function 二分探索_T154(ByVal strCode As String, ByVal dicパラメータセンタ As Dictionary(Of String, Object)) As List(Of 検索対象)
            Return 二分探索("T154_単価表_機械運転_明細", strCode)
        End Function
        Public Function 二分探索_T156(ByVal strCode As String, ByVal dicパラメータセンタ As Dictionary(Of String, Object)) As List(Of 検索対象)
            Return 二分探索("T156_単価表_明細", strCode)
        End Function

        Private Function 候補() As IEnumerable(Of KensakuTaisyoMeisai_Model)
            ' A row held by both lists is a candidate once.
            Return If(lstTankahyoItiran_金入DB, New List(Of KensakuTaisyoMeisai_Model)).Concat(If(lstTankahyoItiran_Master, New List(Of KensakuTaisyoMeisai_Model))).Distinct
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            lstTankahyoItiran_Hyoji_All = New List(Of KensakuTaisyoMeisai_Model)
        End Sub
    End Class
End Namespace
