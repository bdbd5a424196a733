Namespace H2Classes.ViewModel

    ''' <summary>The unit-price regions (単価地区) of the unit-price tables.</summary>
    Public Class ViewModel_単価地区

        ''' <summary>
        ''' The region name of a table's region (Row_TankaName.ChikuName, "code name" or "prefecture region"): the text
        ''' after the first blank, or the whole text when it has none — as the region picker (H2.Select) shows it.
        ''' </summary>
        Public Function Get地区名(ByVal strChikuName As String) As String
            If String.IsNullOrEmpty(strChikuName) Then Return ""
            Dim i As Integer = strChikuName.IndexOf(" "c)
            If i < 0 Then i = strChikuName.IndexOf("　"c)
            Return If(i < 0, strChikuName, strChikuName.Substring(i + 1))
        End Function

    End Class

End Namespace
