Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>The property data of a design document (設計書): the parts of its calculation settings that it keeps.</summary>
    Public Class ViewModel_PropertyData_設計書

        ''' <summary>Of the calculation-setting items only the rounding settings (those with a 端数処理設定項目).</summary>
        Public Function LstFilter_Row_KeisanSettei_Meisai(ByVal lst As List(Of Row_KeisanSettei_Meisai)) As List(Of Row_KeisanSettei_Meisai)
            If lst Is Nothing Then Return New List(Of Row_KeisanSettei_Meisai)
            Return lst.Where(Function(r) Not String.IsNullOrEmpty(r.端数処理設定項目)).ToList
        End Function

    End Class

End Namespace
