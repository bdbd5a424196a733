' Turns up to ten preview cells into editable drop-downs listing the subcontractor company names,
' with the row chosen by form type.
Option Explicit On
Imports System.ComponentModel
Imports GrapeCity.Windows.SpreadGrid

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged

#Region "広島県フォーム"
    Sub Disp_Preview_Hiroshima_SS下請負人CellSet(ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal 広島内訳設計書Data As H2_HiroshimaUtiwake)

        ' With no subcontractors, the cells keep their current type.
        If 広島内訳設計書Data Is Nothing OrElse 広島内訳設計書Data.下請負人情報Collection Is Nothing OrElse 広島内訳設計書Data.下請負人情報Collection.Count = 0 Then
            Exit Sub
        End If

        ' One combo type is shared by all target cells; IsEditable allows names outside the list.
        Dim cbt As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType
        cbt.IsEditable = True

        For Each cs As Row_下請負人情報 In 広島内訳設計書Data.下請負人情報Collection
            cbt.Items.Add(cs.会社名)
        Next

        cbt.DropDownButtonVisibility = CellButtonVisibility.ShowAlways

        If GcSp.RowCount >= 4 Then
            For I = 1 To 10
                ' With 20 columns, I=5 fills column 19 and I=6 exits.
                If GcSp.ColumnCount < 14 + I + 1 Then Exit For

                ' Change-design forms use row 13, others row 6; columns run 15 to 24.
                Select Case 広島内訳設計書Data.帳票種類
                    Case 広島県内訳書種類.変更設計内訳書, 広島県内訳書種類.変更設計内訳書_率, 広島県内訳書種類.変更設計内訳書_例
                        DirectCast(GcSp.Cells(13, 14 + I), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType = cbt
                    Case Else
                        DirectCast(GcSp.Cells(6, 14 + I), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType = cbt
                End Select

            Next
        End If
    End Sub
#End Region

End Class
