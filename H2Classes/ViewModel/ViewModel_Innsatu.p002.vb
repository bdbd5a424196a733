Namespace H2Classes.ViewModel

    Partial Public Class ViewModel_Innsatu

        ''' <summary>
        ''' The value of one free item (任意登録項目) of a design document: strM015 is the document's M015 parameter
        ''' text, where each added 工事情報 item is an item "name=value" with its value in keyword form (as
        ''' ViewModel_T030_設計書.save_DataSet writes Row_T030_設計書.T030_M015_dic追加項目). The item str項目名 gives
        ''' str項目値. False, and str項目値 left as it was, when M015 has no such item. Written from its caller (002
        ''' Kihon_ViewModel.CyouhyouKoumoku).
        ''' </summary>
        Public Function getDic任意登録項目(ByVal strM015 As String, ByVal str項目名 As String, ByRef str項目値 As String) As Boolean
            If String.IsNullOrEmpty(strM015) OrElse String.IsNullOrEmpty(str項目名) Then Return False
            Dim sk As New SkClasses.Common.SkStringMath.SkStringData
            Dim dic As Dictionary(Of String, String) = SkClasses.Common.SkStringMath.SkStringData.PrmToDictionary(strM015)
            If Not dic.ContainsKey(str項目名.Trim) Then Return False
            str項目値 = sk.KeywordHenkanToWord(dic(str項目名.Trim))
            Return True
        End Function

    End Class

End Namespace
