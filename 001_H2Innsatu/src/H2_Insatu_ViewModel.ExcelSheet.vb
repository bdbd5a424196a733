Option Strict Off
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath

''' <summary>
''' Members of H2_Insatu_ViewModel that the Excel writers call and no file held: reading the template rows of the
''' work sheet as items ("Row=..[;]RowTop=..[;]Col=..[;]IsFormula=..[;]値=..", the item form Excel数式配置 reads),
''' the print setup, the page frames, the template texts of a page, the page numbers of a page holding several unit
''' price tables (the FarPoint form of the formulas is in H2_Insatu_ViewModel.ExcelFast.vb).
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    Private Shared Function ExcelEncode(ByVal s As String) As String
        Return If(s, "").Replace("=", "[EQ]").Replace("""", "[QUOT]").Replace(",", "[COMMA]")
    End Function

    Private Shared Function ExcelDecode(ByVal s As String) As String
        Return If(s, "").Replace("[EQ]", "=").Replace("[QUOT]", """").Replace("[COMMA]", ",")
    End Function

    ''' <summary>
    ''' Reads row intRow of the template sheet (columns 1 to intCol) and appends one item per filled cell to
    ''' str帳票部名 (items joined by "[項目]"): Row is the row within its page (intRow - intRowOffset), RowTop the sheet
    ''' row, 値 the cell's R1C1 formula (IsFormula=True) or its value, encoded.
    ''' </summary>
    Public Sub ExcelSheet初期化(ByVal xlookupSheet As Object, ByVal intCol As Integer, ByVal intRow As Integer,
                               ByRef str帳票部名 As String, ByVal intRowOffset As Integer)
        Dim mershal As New SkClasses.Common.Runtime.Mershal
        For c As Integer = 1 To intCol
            Dim cell As Object = Nothing
            Try
                cell = xlookupSheet.Cells(intRow, c)
                Dim blnFormula As Boolean = CBool(cell.HasFormula)
                Dim strValue As String = If(blnFormula, CStr(cell.FormulaR1C1), CStr(If(cell.Value, "")))
                If strValue = "" Then Continue For
                Dim strItem As String = "Row=" & (intRow - intRowOffset).ToString & "[;]RowTop=" & intRow.ToString & "[;]Col=" & c.ToString &
                                        "[;]IsFormula=" & blnFormula.ToString & "[;]値=" & ExcelEncode(strValue)
                str帳票部名 = If(String.IsNullOrEmpty(str帳票部名), strItem, str帳票部名 & "[項目]" & strItem)
            Finally
                If cell IsNot Nothing Then mershal.ReleaseComObject(cell)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The print setup of the work sheet from the pattern's printer settings in dic定数: margins (プリンター_余白上/下/左/右,
    ''' in centimetres) and the zoom (プリンター_縮小率, 10 to 400 percent); settings that are not numbers are left as the
    ''' template has them. A sheet holding several unit-price tables a page fits each page to one page wide.
    ''' </summary>
    Public Sub ExcelSheet型設定(ByVal xlookupSheet As Object, ByVal recTemplateProperty As TemplateProperty,
                               ByVal bln1ページに複数の単価表があり As Boolean, ByVal dic定数 As Dictionary(Of String, Object))
        Dim dic As New SkClasses.Common.Dictionary
        Dim ps As Object = xlookupSheet.PageSetup
        Dim pt = Function(key As String) As Double?
                     Dim d As Double
                     If Double.TryParse(CStr(dic.ValueGet(dic定数, key, "")), d) Then Return d * 72 / 2.54
                     Return Nothing
                 End Function
        If pt("プリンター_余白上").HasValue Then ps.TopMargin = pt("プリンター_余白上").Value
        If pt("プリンター_余白下").HasValue Then ps.BottomMargin = pt("プリンター_余白下").Value
        If pt("プリンター_余白左").HasValue Then ps.LeftMargin = pt("プリンター_余白左").Value
        If pt("プリンター_余白右").HasValue Then ps.RightMargin = pt("プリンター_余白右").Value
        Dim intZoom As Integer
        If bln1ページに複数の単価表があり Then
            ps.Zoom = False
            ps.FitToPagesWide = 1
            ps.FitToPagesTall = False
        ElseIf Integer.TryParse(CStr(dic.ValueGet(dic定数, "プリンター_縮小率", "")), intZoom) AndAlso intZoom >= 10 AndAlso intZoom <= 400 Then
            ps.Zoom = intZoom
        End If
        Call New SkClasses.Common.Runtime.Mershal().ReleaseComObject(ps)
    End Sub

    ''' <summary>
    ''' The page frames: the rows of a following page (for a 工種別内訳 report the rows after the first page,
    ''' otherwise the first page's rows) are copied below for every further page of dicPageKomoku, each page starting
    ''' on a page break; the corners of the detail range (明細範囲1) go to the 改ページ arguments.
    ''' </summary>
    Public Sub Excel枠の作成(ByVal xlookupSheet As Object, ByVal recTemplateProperty As TemplateProperty,
                            ByVal intページ行数 As Integer, ByVal int出力行2 As Integer, ByVal dicPageKomoku As Dictionary(Of Integer, String),
                            ByRef int改ページ左X As Integer, ByRef int改ページ左Y As Integer,
                            ByRef int改ページ右X As Integer, ByRef int改ページ右Y As Integer, ByVal int_Page_LineStyle As Integer)
        Dim mershal As New SkClasses.Common.Runtime.Mershal
        If Not String.IsNullOrEmpty(recTemplateProperty.明細範囲1) AndAlso recTemplateProperty.明細範囲1.Contains(":") Then
            ExcelColRowBunkatu(Split(recTemplateProperty.明細範囲1, ":")(0), int改ページ左X, int改ページ左Y)
            ExcelColRowBunkatu(Split(recTemplateProperty.明細範囲1, ":")(1), int改ページ右X, int改ページ右Y)
        End If
        If int出力行2 <= 0 Then int出力行2 = intページ行数
        Dim blnKosyubetu As Boolean = CInt(Val(recTemplateProperty.帳票種類)) = 1
        Dim intSrcTop As Integer = If(blnKosyubetu, intページ行数 + 1, 1)
        Dim intPages As Integer = If(dicPageKomoku Is Nothing, 1, dicPageKomoku.Count)
        For intPage As Integer = 1 To intPages - 1
            Dim intDst As Integer = (intPage - 1) * int出力行2 + intページ行数 + 1
            If intDst <> intSrcTop Then
                Dim src As Object = xlookupSheet.Rows(intSrcTop.ToString & ":" & (intSrcTop + int出力行2 - 1).ToString)
                Dim dst As Object = xlookupSheet.Rows(intDst.ToString & ":" & (intDst + int出力行2 - 1).ToString)
                src.Copy(dst)
                mershal.ReleaseComObject(src)
                mershal.ReleaseComObject(dst)
            End If
            Dim rowBreak As Object = xlookupSheet.Rows(intDst)
            xlookupSheet.HPageBreaks.Add(rowBreak)
            mershal.ReleaseComObject(rowBreak)
        Next
    End Sub

    ''' <summary>The template texts of a page (items without a formula) into the empty cells of its value array.</summary>
    Public Sub Excelテンプレート項目書込(ByRef Val(,) As Object, ByVal strArr2() As String)
        Dim st As New SkStringData
        For Each strItem As String In strArr2
            Dim intRow, intCol As Integer
            If Not Integer.TryParse(st.PrmGet(strItem, "Row", "[;]"), intRow) OrElse Not Integer.TryParse(st.PrmGet(strItem, "Col", "[;]"), intCol) Then Continue For
            If st.PrmGet(strItem, "IsFormula", "[;]") = "True" Then Continue For
            If intRow < 1 OrElse intCol < 1 OrElse intRow - 1 > Val.GetUpperBound(0) OrElse intCol - 1 > Val.GetUpperBound(1) Then Continue For
            If Val(intRow - 1, intCol - 1) Is Nothing OrElse CStr(Val(intRow - 1, intCol - 1)) = "" Then
                Val(intRow - 1, intCol - 1) = ExcelDecode(st.PrmGet(strItem, "値", "[;]"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' A page holding several unit-price tables shows the page number given to it in dicPageData (its 表示ページ番号, or
    ''' the entry itself when it is a number) in place of every "[ページ番号]" mark of its value array.
    ''' </summary>
    Public Sub Excel複数単価表ページ付直(ByRef Val(,) As Object, ByVal dicPageData As Dictionary(Of Integer, String),
                                      ByVal Dic出力行2Height As Dictionary(Of Integer, Integer), ByVal intPageKey As Integer)
        If dicPageData Is Nothing OrElse Not dicPageData.ContainsKey(intPageKey) Then Exit Sub
        Dim st As New SkStringData
        Dim strPage As String = st.PrmGet(dicPageData(intPageKey), "表示ページ番号")
        If strPage = "" AndAlso IsNumeric(dicPageData(intPageKey)) Then strPage = dicPageData(intPageKey)
        If strPage = "" Then Exit Sub
        For r As Integer = 0 To Val.GetUpperBound(0)
            For c As Integer = 0 To Val.GetUpperBound(1)
                If TypeOf Val(r, c) Is String AndAlso CStr(Val(r, c)).Contains("[ページ番号]") Then Val(r, c) = CStr(Val(r, c)).Replace("[ページ番号]", strPage)
            Next
        Next
    End Sub

End Class
