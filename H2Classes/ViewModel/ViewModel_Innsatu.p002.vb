Namespace H2Classes.ViewModel

    Partial Public Class ViewModel_Innsatu

        ''' <summary>
        ''' The value of one free item (任意登録項目) of a design document: strM015 holds the entries
        ''' "フィールド名=…;項目名=…;項目値=…" joined by "[改行]" (split only where "[改行]" is followed by
        ''' "フィールド名", as 001's SekkeisyoKihonkoumoku_Read does, so a value may hold "[改行]"). The entry whose
        ''' 項目名 (its フィールド名 when it has none) equals str項目名 gives str項目値. False, and str項目値 left
        ''' as it was, when no entry has that name. Written from its caller (002 Kihon_ViewModel.5).
        ''' </summary>
        Public Function getDic任意登録項目(ByVal strM015 As String, ByVal str項目名 As String, ByRef str項目値 As String) As Boolean
            If String.IsNullOrEmpty(strM015) OrElse String.IsNullOrEmpty(str項目名) Then Return False
            Dim sk As New SkClasses.Common.SkStringMath.SkStringData
            For Each entry As String In Split(Replace(strM015, "[改行]フィールド名", "[[改行]]フィールド名"), "[[改行]]")
                If Trim(entry) = "" Then Continue For
                Dim name As String = sk.PrmGet(entry, "項目名")
                If name = "" Then name = sk.PrmGet(entry, "フィールド名")
                If name = str項目名 Then
                    str項目値 = sk.PrmGet(entry, "項目値")
                    Return True
                End If
            Next
            Return False
        End Function

    End Class

End Namespace
