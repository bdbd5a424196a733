Imports H2Classes.Model

Namespace H2Classes.ViewModel

    Partial Public Class ViewModel_Tanka

        ''' <summary>
        ''' The prefectures the licence grants basic unit prices for (protect.KisoTan, 13 characters each: year and
        ''' month (6), class (2), prefecture code (2), district (3); "9999999999999" grants every prefecture, as in
        ''' 005 VB6_Kihon.Check県単価権限). 権限内の県あり is True when every prefecture is granted; list_Ken gets
        ''' the names of the granted prefectures (T400 rows of 名称_区分 "県コード": 行 = code, リストデータ = name).
        ''' </summary>
        Public Sub get単価権限内の県(ByRef 権限内の県あり As Boolean, ByRef list_Ken As List(Of String))
            権限内の県あり = False
            If list_Ken Is Nothing Then list_Ken = New List(Of String)
            Dim protect = TryCast(AppProperty("protect"), SkProtection.SkProtection.SkProtection_GI)
            If protect Is Nothing OrElse protect.KisoTan Is Nothing Then Return
            Dim dsSonota = TryCast(AppProperty("dataset_sonota"), DataSet_Sonota)
            For Each code As String In protect.KisoTan
                If code Is Nothing OrElse code.Length <> 13 Then Continue For
                If code = "9999999999999" Then
                    権限内の県あり = True
                    Exit For
                End If
                Dim intKen As Integer
                If Not Integer.TryParse(code.Substring(8, 2), intKen) OrElse dsSonota Is Nothing Then Continue For
                Dim row = dsSonota.T400.FirstOrDefault(Function(r) r.A000_名称_区分 = "県コード" AndAlso r.L003_行 = intKen)
                If row IsNot Nothing AndAlso Not list_Ken.Contains(row.A010_リストデータ) Then list_Ken.Add(row.A010_リストデータ)
            Next
        End Sub

    End Class

End Namespace
