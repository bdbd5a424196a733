Option Strict Off
Option Explicit On

Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath

''' <summary>
''' View model of the condition / additional-data maintenance (View_Hosyu_Jyoken, 追加データ編集) and of the
''' additional-parameter export/import (View_SP_ParametaOut). No file held it; its members are written from their
''' callers (H2_SP_Yobidashi.DataHensyu, H2_SP_JyokenJIdo.条件追加_sub, View_SP_ParametaOut, View_Hosyu_Jyoken).
''' The additional data ("csv+", handed by the outside program) is text: one row per line (CRLF), fields by tab.
''' The first line is the header (its fifth field "1" = rows carry their display order). A data row has the columns
''' in the order H2_SP_JyokenJIdo reads them (.条件追加_sub: dic追加コンボリスト_準備 and 新一覧定義の適用, .条件追加データ取込):
''' 0 テキスト(単価表コード), 1 No, 2 単価表名, 3 "タイトル" &amp; 条件番号, 4 表示順, 5 基準項目名 &amp; "[_]" &amp; 表示項目名,
''' 6 "基準" (a row naming its own base item; blank otherwise, the row then takes the base item of the row before),
''' 7 計算式 (基準明細コード), 8 the code (置換明細コード), 9 and 10 the two flags (一覧定義, 一覧定義_選択列: the
''' "kind=value,…" pairs 新一覧定義の適用 puts on the conditions), then 11 判定式, 12 パラメータ, 13 List順, 14 基準項目名パス,
''' which only this view model reads. An eight-field row (no 表示順; the readers put the group number in field 4) has
''' the name at 4, "基準" at 5, 計算式 at 6 and the code at 7.
''' </summary>
Public Class ViewModel_Hosyu_Jyoken

    Private ReadOnly sd As New SkStringData

    ''' <summary>The header written before the rows (field 4 "1": rows carry their display order).</summary>
    Public Const CsvPlusHeader As String = "テキスト" & vbTab & "No" & vbTab & "単価表名" & vbTab & "タイトル" & vbTab & "1" & vbTab & "名称" & vbTab & "基準" & vbTab & "計算式"

    Private Shared Function Fld(ByVal s() As String, ByVal i As Integer) As String
        If s Is Nothing OrElse i >= s.Length Then Return ""
        Return s(i).Trim
    End Function

    ''' <summary>
    ''' Reads one row of the additional data into lstSP_CsvPlus. False for the header, blank rows and rows that are no
    ''' condition row (fewer than eight fields or field 3 not "タイトル" + number). On a row read, intNo counts it,
    ''' dics(intNo) keeps the row and strKoumokuName the latest base item name.
    ''' </summary>
    Public Function Get_Parameter_sub(ByVal strHeader As String, ByVal strRec As String, ByRef intNo As Integer,
                                      ByRef dics As Dictionary(Of Integer, String), ByRef strKoumokuName As String,
                                      ByVal lstKeisu As List(Of JyokenClass), ByRef lstSP_CsvPlus As List(Of SP_CsvPlus),
                                      ByVal dic設定 As Dictionary(Of String, Object)) As Boolean
        If String.IsNullOrWhiteSpace(strRec) OrElse strRec = strHeader Then Return False
        Dim s() As String = Split(strRec, vbTab)
        If s.Length < 8 Then Return False
        Dim str条件番号 As String = Replace(Fld(s, 3), "タイトル", "")
        If Not IsNumeric(str条件番号) Then Return False
        Dim r As New SP_CsvPlus
        r.単価表コード = Fld(s, 0)
        r.No = Fld(s, 1)
        r.単価表名 = Fld(s, 2)
        r.条件番号 = CInt(str条件番号).ToString
        ' The name stands at 4 in an eight-field row, at 5 after the display order in a longer one.
        Dim k As Integer = If(s.Length = 8, 4, 5)
        If k = 5 Then r.表示順 = Fld(s, 4)
        ' As H2_SP_JyokenJIdo.条件追加データ取込 takes the representative: the head of the name when the next field is "基準", else that field.
        Dim str名称() As String = Split(Fld(s, k), "[_]")
        r.表示項目名 = str名称(str名称.Length - 1).Trim
        r.基準項目名 = If(Split(Fld(s, k + 1), "[_]")(0).Trim = "基準", str名称(0).Trim, Fld(s, k + 1))
        r.基準明細コード = Fld(s, k + 2)
        r.置換明細コード = Fld(s, k + 3)
        If k = 5 Then
            r.一覧定義 = Fld(s, 9)
            r.一覧定義_選択列 = Fld(s, 10)
            r.判定式 = Fld(s, 11)
            r.パラメータ = Fld(s, 12)
            r.List順 = Fld(s, 13)
            r.基準項目名パス = Fld(s, 14)
        End If
        If lstSP_CsvPlus Is Nothing Then lstSP_CsvPlus = New List(Of SP_CsvPlus)
        lstSP_CsvPlus.Add(r)
        intNo += 1
        If dics IsNot Nothing Then dics(intNo) = strRec
        If r.基準項目名 <> "" Then strKoumokuName = r.基準項目名
        Return True
    End Function

    ''' <summary>
    ''' Reads the condition sets and the additional data: one condition row per condition set (構成番号 = its index,
    ''' 条件 = its J1..J13 values joined by "[,]", Rem2) and the additional-data rows of strCSV追加. strCSV (the condition
    ''' text) and strItiran (the list definitions) are what the sets were built from; they are not read again here.
    ''' </summary>
    Public Sub Get_Parameter(ByVal lstKeisu As List(Of JyokenClass), ByRef 条件Spred As List(Of Sp_JyokenClass),
                             ByRef 構成費Spred As List(Of SP_KoseihiClass), ByRef 一覧定義Spred As List(Of SP_ItiranClass),
                             ByRef lstSP_CsvPlus As List(Of SP_CsvPlus), ByVal strCSV As String, ByVal strCSV追加 As String,
                             ByVal strItiran As String, ByVal dic設定 As Object)
        If 条件Spred Is Nothing Then 条件Spred = New List(Of Sp_JyokenClass)
        If lstSP_CsvPlus Is Nothing Then lstSP_CsvPlus = New List(Of SP_CsvPlus)
        If lstKeisu IsNot Nothing Then
            Dim i As Integer = 0
            For Each rec In lstKeisu
                i += 1
                Dim lst As New List(Of String)
                For n As Integer = 1 To 13
                    Dim v As Object = CallByName(rec, "J" & n & "_data", CallType.Get)
                    lst.Add(If(v Is Nothing, "", v.ToString))
                Next
                条件Spred.Add(New Sp_JyokenClass With {.構成番号 = i.ToString, .条件 = String.Join("[,]", lst).TrimEnd("[,]".ToCharArray), .Rem2 = rec.Rem2})
            Next
        End If
        If String.IsNullOrWhiteSpace(strCSV追加) Then Exit Sub
        Dim rows() As String = Split(strCSV追加, vbCrLf)
        Dim intNo As Integer = 0
        Dim dics As New Dictionary(Of Integer, String)
        Dim strKoumoku As String = ""
        For Each r In rows
            Get_Parameter_sub(rows(0), r, intNo, dics, strKoumoku, lstKeisu, lstSP_CsvPlus, TryCast(dic設定, Dictionary(Of String, Object)))
        Next
    End Sub

    ''' <summary>
    ''' Writes the additional-data rows back as text (header, then one row per entry in the form Get_Parameter_sub
    ''' reads), every row taking the given table code and name.
    ''' </summary>
    Public Sub Set_CsvPlusParameter(ByVal lstSP_CsvPlus As List(Of SP_CsvPlus), ByRef strCsvPlus As String,
                                    ByVal str単価表コード As String, ByVal str単価表名 As String)
        Dim sb As New System.Text.StringBuilder
        sb.Append(CsvPlusHeader)
        If lstSP_CsvPlus IsNot Nothing Then
            For Each r In lstSP_CsvPlus
                Dim f As New List(Of String) From {str単価表コード, r.No, str単価表名, "タイトル" & r.条件番号, r.表示順,
                    r.基準項目名 & "[_]" & r.表示項目名, If(String.IsNullOrWhiteSpace(r.基準項目名), "", "基準"), r.基準明細コード, r.置換明細コード,
                    r.一覧定義, r.一覧定義_選択列, r.判定式, r.パラメータ, If(r.List順 Is Nothing, "", r.List順.ToString), r.基準項目名パス}
                sb.Append(vbCrLf).Append(String.Join(vbTab, f.Select(Function(x) If(x, ""))))
            Next
        End If
        strCsvPlus = sb.ToString
    End Sub

    ''' <summary>
    ''' The selectable base item names of condition number int条件番号 (its J{n}_data values over the condition sets,
    ''' each once, in order), joined by CRLF into strOut. strKind names the column asked for ("基準項目名").
    ''' </summary>
    Public Sub Make_Dic選択項目(ByVal int条件番号 As Object, ByVal strKind As Object, ByVal lstJyoken As List(Of JyokenClass), ByRef strOut As String)
        strOut = ""
        If lstJyoken Is Nothing OrElse Not IsNumeric(int条件番号) Then Exit Sub
        Dim n As Integer = CInt(int条件番号)
        If n < 1 OrElse n > 13 Then Exit Sub
        Dim lst As New List(Of String)
        For Each rec In lstJyoken
            Dim v As Object = CallByName(rec, "J" & n & "_data", CallType.Get)
            Dim s As String = If(v Is Nothing, "", v.ToString)
            If s <> "" AndAlso Not lst.Contains(s) Then lst.Add(s)
        Next
        strOut = String.Join(vbCrLf, lst)
    End Sub

    ''' <summary>
    ''' The path of choices leading to base item str基準項目名 of condition number intNo: the J1..J{n} values of the first
    ''' condition set whose J{n} value is that name, joined by "/". str判定式 gets the filter on that path
    ''' ("条件選択番号=" and the 1-based choice numbers), strエラー a message when no set has the name ("" otherwise).
    ''' </summary>
    Public Function get_条件階層(ByVal lstJyoken As List(Of JyokenClass), ByVal intNo As Integer, ByVal str基準項目名 As String,
                              ByRef str判定式 As String, ByRef strエラー As String, ByVal dic設定 As Object, ByVal str単価項目 As String) As String
        strエラー = ""
        If lstJyoken Is Nothing OrElse intNo < 1 OrElse intNo > 13 OrElse String.IsNullOrWhiteSpace(str基準項目名) Then Return ""
        For Each rec In lstJyoken
            If CStr(If(CallByName(rec, "J" & intNo & "_data", CallType.Get), "")) <> str基準項目名 Then Continue For
            Dim lstPath As New List(Of String)
            Dim lstNum As New List(Of String)
            For n As Integer = 1 To intNo
                Dim v As String = CStr(If(CallByName(rec, "J" & n & "_data", CallType.Get), ""))
                lstPath.Add(v)
                Dim lstChoice As New List(Of String)
                For Each r2 In lstJyoken
                    Dim v2 As String = CStr(If(CallByName(r2, "J" & n & "_data", CallType.Get), ""))
                    If Not lstChoice.Contains(v2) Then lstChoice.Add(v2)
                Next
                lstNum.Add((lstChoice.IndexOf(v) + 1).ToString)
            Next
            str判定式 = "条件選択番号=" & String.Join(",", lstNum)
            Return String.Join("/", lstPath)
        Next
        strエラー = "条件" & intNo & "に「" & str基準項目名 & "」がありません。"
        Return ""
    End Function

    ''' <summary>
    ''' Sets the grid up with one bound column per field named (header = name, cell bound to the property of that
    ''' name): what the maintenance window's three grids share.
    ''' </summary>
    Private Shared Sub Spred_列準備(ByVal grid As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid, ByVal ParamArray strFields() As String)
        If grid Is Nothing Then Exit Sub
        grid.AutoGenerateColumns = False
        grid.ColumnCount = strFields.Length
        For i As Integer = 0 To strFields.Length - 1
            Dim dtf As New GrapeCity.Windows.SpreadGrid.BindingDataField
            dtf.Binding = New System.Windows.Data.Binding(strFields(i))
            grid.Columns(i).DataField = dtf
            grid.Columns(i).Name = strFields(i)
            grid.Columns(i).Header = strFields(i)
        Next
    End Sub

    ''' <summary>
    ''' The additional-data grid: one column per field of a row (SP_CsvPlus). The in-house mode (intSyanaiMode &lt;&gt; 0)
    ''' and the 公土研 edition show the same columns; the detail codes are shown to the in-house mode only.
    ''' </summary>
    Public Sub Spred_準備_CsvPlus(ByVal grid As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid, ByVal intSyanaiMode As Integer, ByVal blnEH公土研 As Boolean)
        Spred_列準備(grid, "No", "条件番号", "表示順", "List順", "判定式", "表示項目名", "基準項目名", "基準項目名パス", "パラメータ",
                   "基準明細コード", "置換明細コード", "一覧定義", "一覧定義_選択列")
        If grid Is Nothing OrElse intSyanaiMode <> 0 Then Exit Sub
        For i As Integer = 0 To grid.ColumnCount - 1
            If grid.Columns(i).Name = "基準明細コード" OrElse grid.Columns(i).Name = "置換明細コード" Then grid.Columns(i).IsVisible = False
        Next
    End Sub

    ''' <summary>The list-definition grid: the detail code and the list definition chosen for it.</summary>
    Public Sub Spred_準備_コード一覧定義(ByVal grid As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid, ByVal intSyanaiMode As Integer, ByVal blnEH公土研 As Boolean)
        Spred_列準備(grid, "基準明細コード", "一覧定義", "一覧定義_選択列")
    End Sub

    ''' <summary>The revision-history grid: the revision fields of the condition sets (JyokenClass).</summary>
    Public Sub Spred_準備_改訂履歴(ByVal grid As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid, ByVal intSyanaiMode As Integer, ByVal blnEH公土研 As Boolean)
        Spred_列準備(grid, "改訂年度", "改訂区分", "改訂内容_社内", "改訂内容_社外", "担当者", "資料名", "資料頁")
    End Sub

    ''' <summary>The grid row whose row header the mouse is on (0-based); -1 when the mouse is on no row header.</summary>
    Public Function MouseHitRowHead(ByVal grid As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid, ByVal e As System.Windows.Input.MouseEventArgs) As Integer
        If grid Is Nothing OrElse e Is Nothing Then Return -1
        Dim hit = TryCast(grid.HitTest(e.GetPosition(grid)), GrapeCity.Windows.SpreadGrid.CellHitTestInfo)
        If hit Is Nothing OrElse hit.Area <> GrapeCity.Windows.SpreadGrid.SpreadArea.RowHeader Then Return -1
        Return hit.RowIndex
    End Function

    ''' <summary>
    ''' The additional-data rows as the grid holds them now (cells read by column name, see Spred_準備_CsvPlus), in
    ''' grid order: List順 is renumbered 1, 2, ... and an empty display order takes the row's place.
    ''' </summary>
    Public Function lstSP_CsvPlus_更新(ByVal grid As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid) As List(Of SP_CsvPlus)
        Dim lst As New List(Of SP_CsvPlus)
        If grid Is Nothing Then Return lst
        Dim cell = Function(row As Integer, name As String) As String
                       Dim v As Object = grid.Cells(row, name).Value
                       Return If(v Is Nothing, "", v.ToString.Trim)
                   End Function
        For i As Integer = 0 To grid.RowCount - 1
            Dim r As New SP_CsvPlus
            r.No = cell(i, "No")
            r.条件番号 = cell(i, "条件番号")
            r.表示順 = cell(i, "表示順")
            r.判定式 = cell(i, "判定式")
            r.表示項目名 = cell(i, "表示項目名")
            r.基準項目名 = cell(i, "基準項目名")
            r.基準項目名パス = cell(i, "基準項目名パス")
            r.パラメータ = cell(i, "パラメータ")
            r.基準明細コード = cell(i, "基準明細コード")
            r.置換明細コード = cell(i, "置換明細コード")
            r.一覧定義 = cell(i, "一覧定義")
            r.一覧定義_選択列 = cell(i, "一覧定義_選択列")
            If r.条件番号 = "" AndAlso r.表示項目名 = "" AndAlso r.基準項目名 = "" Then Continue For
            r.List順 = (lst.Count + 1).ToString
            If r.表示順 = "" Then r.表示順 = r.List順
            lst.Add(r)
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Reads the grid back into lstSP_CsvPlus and checks it: every row needs a condition number 1 to 13 and a display
    ''' item name. The first faulty row is reported and False returned (the list is then left as it was).
    ''' </summary>
    Public Function Set_CsvPlusParameter_Check(ByVal grid As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid, ByRef lstSP_CsvPlus As List(Of SP_CsvPlus)) As Boolean
        Dim lst = lstSP_CsvPlus_更新(grid)
        Dim strErr As String = CsvPlusチェック(lst)
        If strErr <> "" Then
            System.Windows.MessageBox.Show(strErr, "追加データ")
            Return False
        End If
        lstSP_CsvPlus = lst
        Return True
    End Function

    ''' <summary>The check of Set_CsvPlusParameter_Check on a list: "" when every row is complete, else the first fault.</summary>
    Public Function CsvPlusチェック(ByVal lst As List(Of SP_CsvPlus)) As String
        If lst Is Nothing Then Return ""
        For i As Integer = 0 To lst.Count - 1
            Dim r = lst(i)
            If Not IsNumeric(r.条件番号) OrElse CInt(r.条件番号) < 1 OrElse CInt(r.条件番号) > 13 Then
                Return (i + 1) & "行目: 条件番号は1～13で入力してください。"
            End If
            If String.IsNullOrWhiteSpace(r.表示項目名) Then
                Return (i + 1) & "行目: 表示項目名を入力してください。"
            End If
        Next
        Return ""
    End Function

    ''' <summary>The explanation shown for a column of the additional-data grid (by its field name); "" for others.</summary>
    Public Function Disp説明(ByVal strColumn As String) As String
        Select Case strColumn
            Case "No" : Return "追加データの行番号。"
            Case "条件番号" : Return "追加する選択肢の条件の番号(1～13)。"
            Case "表示順" : Return "条件の選択リストに表示する順番。"
            Case "List順" : Return "追加データの並び順。"
            Case "判定式" : Return "この行を選択リストに出す条件(条件選択番号の判定式)。空欄は常に表示。"
            Case "表示項目名" : Return "選択リストに表示する名称。"
            Case "基準項目名" : Return "この行が追加される元の選択肢(条件の基準項目名)。"
            Case "基準項目名パス" : Return "基準項目名に至る各条件の選択肢(/区切り)。"
            Case "パラメータ" : Return "選択時に設定するパラメータ。"
            Case "基準明細コード" : Return "置換の対象となる明細のコード。"
            Case "置換明細コード" : Return "選択時に置き換える明細のコード。"
            Case "一覧定義" : Return "選択時に表示する一覧定義の名前。"
            Case "一覧定義_選択列" : Return "一覧定義から値を取り出す列。"
            Case Else : Return ""
        End Select
    End Function

End Class
