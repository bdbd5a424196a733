Namespace H2Classes.Model

    ''' <summary>Small helper classes shared by the H2 programs (nested, partial: other files may add members).</summary>
    Partial Public Class H2Classes_Classes

        ''' <summary>Tells which product family a program kind (ProKubu) belongs to.</summary>
        Partial Public Class プログラムモード判定

            ''' <summary>The program kinds of the EH family (公土研 products: 3, 9, 15 and 18).</summary>
            Public Shared ReadOnly EH製品区分 As Integer() = {3, 9, 15, 18}

            ''' <summary>
            ''' True when the program kind is one of the EH family. str製品名 names the product the caller is
            ''' handling (e.g. "ピラミッドⅢ"); the family decides alone.
            ''' </summary>
            Public Function EH判定(ByVal ProKubu As Object, ByVal str製品名 As String) As Boolean
                Dim kubu As Integer
                If ProKubu Is Nothing OrElse Not Integer.TryParse(ProKubu.ToString, kubu) Then Return False
                Return EH製品区分.Contains(kubu)
            End Function

        End Class

        ''' <summary>One parameter-center setting handed to a parameter string builder (filled by the parameter-center view model).</summary>
        Partial Public Class PropertyCenter
        End Class

    End Class

End Namespace
