Namespace H2.PDFConv
    ''' <summary>
    ''' Chooses the PDF read definition (自動読込 + 8 characters, rows of T400 in the shared "dataset_sonota") for a
    ''' design document of the larger program (VB6_Kihon.Show_PDFFilePaths, mode 自動読込定義自動選択); plainest
    ''' working form. Characters 6-7 of a definition name are its prefecture code: the first definition of the
    ''' caller's 県コード (any definition when none is given) is returned in "return_value".
    ''' </summary>
    Public Class AutoSelectPDFConv
        Public Function GetPDFPatternID(ByRef sdicPrm As Dictionary(Of String, Object)) As Boolean
            Dim dic As New SkClasses.Common.Dictionary
            Dim ken As String = CStr(dic.ValueGet(sdicPrm, "県コード", ""))
            Dim id As String = SelectPatternID(定義一覧(), ken)
            dic.ValueSet(sdicPrm, "return_value", id)
            Return id <> ""
        End Function

        Public Function GetPDFPatternID(ByRef sdicPrm As Scripting.Dictionary) As Boolean
            Dim dic As New SkClasses.Common.Dictionary
            Dim gdic = dic.ConvertFromScriptingDictionary(sdicPrm)
            Dim ret = GetPDFPatternID(gdic)
            sdicPrm = dic.ConvertToScriptingDictionary(gdic)
            Return ret
        End Function

        ''' <summary>The first definition name of the prefecture ken (any, when ken is blank); "" when none.</summary>
        Public Shared Function SelectPatternID(ByVal names As IEnumerable(Of String), ByVal ken As String) As String
            For Each name In names
                If name Is Nothing OrElse Not name.StartsWith("自動読込") OrElse name.Length <> 12 Then Continue For
                If String.IsNullOrEmpty(ken) OrElse name.Substring(5, 2) = ken Then Return name
            Next
            Return ""
        End Function

        Private Shared Function 定義一覧() As List(Of String)
            Dim ds = TryCast(System.Windows.Application.Current.Properties("dataset_sonota"), H2Classes.Model.DataSet_Sonota)
            If ds Is Nothing Then Return New List(Of String)
            Return (From r In ds.T400 Select r.A000_名称_区分).ToList
        End Function
    End Class
End Namespace
