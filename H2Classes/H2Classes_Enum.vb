Namespace H2Classes.Model

    ''' <summary>Enumerations shared by the H2 programs.</summary>
    Public Class H2Classes_Enum

        ''' <summary>
        ''' The kinds of report (帳票種類) a print pattern defines; the number is what a pattern stores, and pattern
        ''' maintenance takes it as the position of the name (0 to 3). 見積書 is the kind of the estimate list the bulk
        ''' code re-assignment builds (no template of a pattern), so it comes after them.
        ''' </summary>
        Public Enum PrintType As Integer
            表紙形式 = 0
            工種別内訳形式 = 1
            内訳表_単価表形式 = 2
            一覧表形式 = 3
            見積書 = 4
        End Enum

    End Class

End Namespace
