Namespace SkClasses.Common

    ''' <summary>Excel cell addresses: column numbers to letters and "H40" split into column and row.</summary>
    Public Class SkExcel

        ''' <summary>Column number to letters (1 → "A", 28 → "AB"); "" outside 1..26^4.</summary>
        Public Function ExcelColNotoChr(ByVal intCol As Integer) As String
            If intCol < 1 OrElse intCol > 456976 Then Return ""
            Dim s As String = ""
            Dim n As Integer = intCol
            Do While n > 0
                Dim r As Integer = (n - 1) Mod 26
                s = Chr(65 + r) & s
                n = (n - 1) \ 26
            Loop
            Return s
        End Function

        ''' <summary>Column letters to number ("AB" → 28); 0 for no letters.</summary>
        Public Function ExcelColChrToNo(ByVal strCol As String) As Integer
            Dim n As Integer = 0
            For Each c As Char In If(strCol, "").ToUpperInvariant
                If c < "A"c OrElse c > "Z"c Then Exit For
                n = n * 26 + (AscW(c) - 64)
            Next
            Return n
        End Function

        ''' <summary>Splits an address ("$H$40" or "H40") into the column letters and the row text.</summary>
        Public Function ExcelColRowBunkatu(ByVal strZahyoMojiretu As String, ByRef strCol As String, ByRef strRow As String) As Boolean
            Dim s As String = Replace(If(strZahyoMojiretu, ""), "$", "")
            Dim i As Integer = 0
            Do While i < s.Length AndAlso Not Char.IsDigit(s(i))
                i += 1
            Loop
            strCol = s.Substring(0, i)
            strRow = s.Substring(i)
            Return True
        End Function

        ''' <summary>Splits an address into column number and row number ("H40" → 8, 40); False when either is missing.</summary>
        Public Function ExcelColRowBunkatu(ByVal strZahyoMojiretu As String, ByRef intCol As Integer, ByRef intRow As Integer) As Boolean
            Dim c As String = ""
            Dim r As String = ""
            ExcelColRowBunkatu(strZahyoMojiretu, c, r)
            intCol = ExcelColChrToNo(c)
            If Not Integer.TryParse(r, intRow) Then intRow = 0
            Return intCol > 0 AndAlso intRow > 0
        End Function

    End Class

End Namespace
