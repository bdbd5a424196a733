Namespace H2Classes.ViewModel

    ''' <summary>The estimate (積算) window's helpers that the COM entry classes call.</summary>
    Public Class ViewModel_Sekisan

        ''' <summary>
        ''' The text on the clipboard as a table: the first line names the columns (split by tabs). Only the columns
        ''' named in str必須 or str可能 (names split by "," or ";"; none named = all) are kept, in their order.
        ''' "" when the clipboard holds no text or a column of str必須 is missing.
        ''' </summary>
        Public Function Clipboard_読込(ByVal str必須 As String, ByVal str可能 As String) As String
            Dim text As String = ""
            If System.Windows.Clipboard.ContainsText() Then text = System.Windows.Clipboard.GetText()
            Return 表_絞込(text, str必須, str可能)
        End Function

        ''' <summary>The table text with only the required and allowed columns (see Clipboard_読込).</summary>
        Public Function 表_絞込(ByVal text As String, ByVal str必須 As String, ByVal str可能 As String) As String
            If String.IsNullOrEmpty(text) Then Return ""
            Dim lines = text.Replace(vbCrLf, vbLf).Split(CChar(vbLf)).Where(Function(l) l <> "").ToList
            If lines.Count = 0 Then Return ""
            Dim sep = New Char() {","c, ";"c}
            Dim 必須 = If(str必須, "").Split(sep, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim).ToList
            Dim 可能 = If(str可能, "").Split(sep, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim).ToList
            Dim header = lines(0).Split(CChar(vbTab)).Select(Function(s) s.Trim).ToList
            If 必須.Any(Function(n) Not header.Contains(n)) Then Return ""
            Dim keep As New List(Of Integer)
            For i = 0 To header.Count - 1
                If (必須.Count = 0 AndAlso 可能.Count = 0) OrElse 必須.Contains(header(i)) OrElse 可能.Contains(header(i)) Then keep.Add(i)
            Next
            Return String.Join(vbCrLf, lines.Select(Function(l)
                                                        Dim f = l.Split(CChar(vbTab))
                                                        Return String.Join(vbTab, keep.Select(Function(i) If(i < f.Length, f(i), "")))
                                                    End Function))
        End Function

    End Class

End Namespace
