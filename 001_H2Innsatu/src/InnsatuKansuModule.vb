''' <summary>
''' Module-level helpers, constants and enums that the printing classes use unqualified and no file
''' declared. Each is written from its callers (named in its summary).
''' </summary>
Public Module InnsatuKansuModule

    ''' <summary>T150 kinds passed to DataManager_Hyoujyun.T151_FillBy_L000_A000_L003_I000_I001 (H2_Insatu_Kansu.HensuItiran): 0 標準, 11 変数設定.</summary>
    Public Const gcnT150_0_標準 As Integer = 0
    Public Const gcnT150_11_変数設定 As Integer = 11

    ''' <summary>
    ''' An A1-style range ("A1:C3") for 1-based Excel rows and columns (the indices Worksheet.Cells
    ''' takes in H2_Insatu_ViewModel.ExcelMerge / .ExcelOutput). An index below 1 gives "".
    ''' </summary>
    Public Function GetExcelRangeStringFromIndex(intRowS As Integer, intColS As Integer, intRowE As Integer, intColE As Integer) As String
        If intRowS < 1 OrElse intColS < 1 OrElse intRowE < 1 OrElse intColE < 1 Then Return ""
        Return ExcelColumnName(intColS) & intRowS & ":" & ExcelColumnName(intColE) & intRowE
    End Function

    ''' <summary>The column letters of a 1-based column number: 1 A, 26 Z, 27 AA, 703 AAA.</summary>
    Public Function ExcelColumnName(intCol As Integer) As String
        Dim s As String = ""
        Dim n As Integer = intCol
        While n > 0
            Dim m As Integer = (n - 1) Mod 26
            s = ChrW(AscW("A"c) + m) & s
            n = (n - 1) \ 26
        End While
        Return s
    End Function

    ''' <summary>The LineStyle of one border of an Excel cell (-4142 xlLineStyleNone when there is none).</summary>
    Public Function GetBorderLineStyle(FromSheet As Object, intRow As Integer, intCol As Integer, index As Integer) As Integer
        Dim cell As Object = FromSheet.Cells(intRow, intCol)
        Return CInt(cell.Borders(index).LineStyle)
    End Function

    ''' <summary>
    ''' Reads a colour written as "RGB(r,g,b)" (the 文字色 / 背景色 of an Excel formula item, e.g.
    ''' 文字色=RGB(255,0,0)). False when the text has another form (a plain number is handled by the caller).
    ''' </summary>
    Public Function RGB_変数変換(strRGB As String, ByRef intR As Integer, ByRef intG As Integer, ByRef intB As Integer) As Boolean
        If String.IsNullOrWhiteSpace(strRGB) Then Return False
        Dim s As String = strRGB.Replace(" ", "").ToUpperInvariant()
        If Not (s.StartsWith("RGB(") AndAlso s.EndsWith(")")) Then Return False
        Dim parts() As String = s.Substring(4, s.Length - 5).Split(","c)
        If parts.Length <> 3 Then Return False
        Dim v(2) As Integer
        For i As Integer = 0 To 2
            If Not Integer.TryParse(parts(i), v(i)) OrElse v(i) < 0 OrElse v(i) > 255 Then Return False
        Next
        intR = v(0) : intG = v(1) : intB = v(2)
        Return True
    End Function

    ''' <summary>
    ''' The edited name / specification / unit of a detail row ("名称_編集", "規格_編集", "単位_編集"),
    ''' kept as parameters in its M900 予備2 text; "" when there is none.
    ''' </summary>
    Public Function get編集_名称規格単位_取得(strKey As String, strM900予備2 As String) As String
        If String.IsNullOrEmpty(strM900予備2) Then Return ""
        Return New SkClasses.Common.SkStringMath.SkStringData().PrmGet(strM900予備2, strKey)
    End Function

    ''' <summary>
    ''' One unit-price slot of a design document (M100_基礎単価01位 ...: "table:name") added to the
    ''' kinds (r) and the names (r1) that 標準_表紙_単価詳細設定_積算 prints. A slot without exactly
    ''' one colon adds nothing (as the master screen reads these slots).
    ''' </summary>
    Public Sub get単価詳細設定文字(str単価位 As String, ByRef r As String, ByRef r1 As String)
        If String.IsNullOrEmpty(str単価位) Then Exit Sub
        Dim aryStr() As String = str単価位.Split(":"c)
        If aryStr.Length <> 2 Then Exit Sub
        r = If(String.IsNullOrEmpty(r), aryStr(0), r & "、" & aryStr(0))
        r1 = If(String.IsNullOrEmpty(r1), aryStr(1), r1 & "、" & aryStr(1))
    End Sub


End Module

''' <summary>Kinds of detail that 印刷変数_明細種別 (H2_Insatu_Kansu.InsatuTeisuHensu) returns.</summary>
Public Enum eHYOJI_ID_明細種類
    _01_直接工 = 1
    _02_経費積上 = 2
    _03_経費明細 = 3
End Enum

''' <summary>Print constants: enmKikaku is the frame (枠) 印刷変数_枠 returns from _dic定数("枠").</summary>
Public Class Define
    Public Enum enmKikaku
        Waku1 = 1
        Waku2 = 2
    End Enum
End Class
