' Part of the FarPoint Spread stand-in (linked into the SpreadGrid stand-in too): the font resolver through which PDFsharp
' finds the font SpreadPdf and the SpreadGrid's PdfOut draw with, a
' gothic face holding the Japanese glyphs of the sheets: MS Gothic, Meiryo or Yu Gothic from the Windows font folder,
' IPAGothic (Debian's fonts-ipafont-gothic) elsewhere. Every family asked for is drawn with it.
Imports PdfSharp.Fonts

Namespace FarPoint.Win.Spread

    Friend Class SpreadPdfFont
        Implements IFontResolver

        Public Const FaceName As String = "Gothic"

        Private Shared Function Candidates() As IEnumerable(Of String)
            Dim lst As New List(Of String)
            Dim windowsFonts = Environment.GetFolderPath(Environment.SpecialFolder.Fonts)
            If Not String.IsNullOrEmpty(windowsFonts) Then lst.AddRange({"msgothic.ttc", "meiryo.ttc", "YuGothR.ttc"}.Select(Function(f) IO.Path.Combine(windowsFonts, f)))
            lst.AddRange({"/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf", "/usr/share/fonts/truetype/fonts-japanese-gothic.ttf"})
            Return lst
        End Function

        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo(FaceName)
        End Function

        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            Dim file = Candidates().FirstOrDefault(AddressOf IO.File.Exists)
            If file Is Nothing Then Return Nothing
            Return FirstFont(IO.File.ReadAllBytes(file))
        End Function

        ' A TrueType collection (.ttc, as Windows keeps its Japanese fonts) is cut to its first font, as PDFsharp reads
        ' single fonts only: that font's table directory, then its tables, with the offsets moved to their new places.
        Private Shared Function FirstFont(data As Byte()) As Byte()
            If data.Length < 16 OrElse Text.Encoding.ASCII.GetString(data, 0, 4) <> "ttcf" Then Return data
            Dim start = ReadInt(data, 12)
            Dim count = (CInt(data(start + 4)) << 8) Or data(start + 5)
            Dim head(12 + 16 * count - 1) As Byte
            Array.Copy(data, start, head, 0, head.Length)
            Using ms As New IO.MemoryStream()
                ms.Write(head, 0, head.Length)
                For i = 0 To count - 1
                    Dim rec = 12 + 16 * i
                    Dim offset = ReadInt(head, rec + 8), length = ReadInt(head, rec + 12)
                    Dim newOffset = CInt(ms.Position)
                    For b = 0 To 3
                        head(rec + 8 + b) = CByte((newOffset >> (24 - 8 * b)) And &HFF)
                    Next
                    ms.Write(data, offset, length)
                    While ms.Position Mod 4 <> 0
                        ms.WriteByte(0)
                    End While
                Next
                ms.Position = 0
                ms.Write(head, 0, head.Length)
                Return ms.ToArray()
            End Using
        End Function

        Private Shared Function ReadInt(data As Byte(), index As Integer) As Integer
            Return (CInt(data(index)) << 24) Or (CInt(data(index + 1)) << 16) Or (CInt(data(index + 2)) << 8) Or data(index + 3)
        End Function

    End Class

End Namespace
