' Converts between a Select_View_ComboBox selection and a 週休補正 value when the combo's view model
' is Select_ViewModel_週休2日補正. Both methods rely on lstMeisai and 週休補正リスト being aligned by
' position.
Imports H2Classes.Model
Imports H2Classes.Model.Global_Const_発注者マスター

Public Module Select_View_ComboBox_週休2日補正Extensions
    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetSelected週休2日補正(svComboBox As Select_View_ComboBox) As 週休補正
        Dim viewModel = TryCast(svComboBox.ViewModel, Select_ViewModel_週休2日補正)
        If IsNothing(viewModel) Then Return Nothing
        If IsNothing(viewModel.週休補正リスト) Then Return Nothing
        Dim selectedItem As Row_Select_Base = svComboBox.SelectedItem
        If IsNothing(selectedItem) Then Return Nothing

        ' The row ID is parsed as a position in 週休補正リスト. For example, ID "2" returns the third
        ' entry.
        Return viewModel.週休補正リスト(CInt(selectedItem.ID))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SetSelected週休2日補正(svComboBox As Select_View_ComboBox, arg週休補正 As 週休補正)
        Dim viewModel = TryCast(svComboBox.ViewModel, Select_ViewModel_週休2日補正)
        If IsNothing(viewModel) Then Return
        If IsNothing(viewModel.週休補正リスト) Then Return

        Dim selectedCombo補正 As 週休補正 = arg週休補正
        ' The match is made on 週休補正区分. If no entry matches, FindIndex gives -1, and indexing
        ' lstMeisai with -1 throws.
        Dim selected補正Index = viewModel.週休補正リスト.FindIndex(Function(p) p.週休補正区分 = selectedCombo補正.週休補正区分)
        Dim selecedItem As Row_Select_Base = viewModel.lstMeisai(selected補正Index)
        svComboBox.SelectedItem = selecedItem
    End Sub
End Module
