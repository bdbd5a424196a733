' Sets up the rounding-settings grid when the view loads. The 設定値 column gets a drop-down of
' rounding rules, built from 端数処理Items plus a fixed set of special rules, with 処理しない placed
' second. Rows are then walked in order: runs of adjacent rows sharing 分類１ merge their
' first-column cell, and the 労務費_配管工_補正率 row gets its own editable drop-down. Errors while
' building the list are written to the event and file logs kept in application properties.
Imports System.Windows
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Kihon.H2KihonClass
Imports H2Classes.Model
Imports SkClasses.Common.SkLog

Public Class Kihon_View_KeisanSettei_HasuuSyori_Base

    ''' <summary>
    ''' Both logs come from application-wide properties when the view is created; TryCast leaves a
    ''' field Nothing if the entry is missing or of another type.
    ''' </summary>
    Dim myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Dim myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)

    Private Function TankaSyousaiSettei_Set_TankaSyuruiCombo(intDisplay As Integer) As ComboBoxCellType
        Try
            '#１　単価集計方法
            Dim combo1 As New 端数処理Items

            Dim TankaItems As New List(Of combo)
            Dim I As Integer = 0
            For Each kvp As KeyValuePair(Of String, 端数処理Parameter) In combo1
                Dim addItem As New combo
                addItem.ID = I
                addItem.Name = kvp.Key
                TankaItems.Add(addItem)
                I += 1
            Next
            Dim addItemF As New combo
            addItemF.ID = I + 1
            addItemF.Name = "10000円以上は100円止め,10000円未満は10円止め"
            TankaItems.Add(addItemF)
            I += 1
            特殊端数処理追加(TankaItems, I)

            Dim addItemKoumoku As New combo
            addItemKoumoku.ID = I + 1
            addItemKoumoku.Name = "処理しない"
            TankaItems.Insert(1, addItemKoumoku)

            ' SelectedValuePath is Name, so the cell stores the rule text, not the ID.
            Dim ctTanka As New ComboBoxCellType() With {
                    .ItemsSource = TankaItems,
                    .SelectedValuePath = "Name"}
            Dim dt As DataTemplate = FindResource("端数処理ComboItemTemplate")
            ctTanka.ItemTemplate = dt
            ctTanka.UpdateSourceTrigger = SpreadUpdateSourceTrigger.LostFocus
            Return ctTanka


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, EventIDEnum.EventID_Warning_UnExpected)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, EventIDEnum.EventID_Warning_UnExpected)
            ' After logging, the caller receives Nothing in place of a cell type.
            Return Nothing
        Finally

        End Try
    End Function

    Private Sub 特殊端数処理追加(ByRef 端数処理ComboList As List(Of combo), ByRef intID As Integer)
        Dim 特殊端数() As String = New String() {"100万円以上1万円止め,10万円以上1,000円止め",
            "10万円以上1,000円止め,1万円以上100円止め",
            "100万円以上は1000円未満切り上げ,10万円以上は100円未満切り上げ,1万円以上は10円未満切り上げ",
            "有効４桁切り上げ",
            "有効３桁四捨五入",
            "有効３桁切り上げ",
            "有効３桁切り捨て",
            "10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入",
            "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,100円以上は10円未満切り捨て",
            "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,10円以上は10円未満切り捨て",
            "100万円以上1,000円止め,100万円未満100円止め,100円未満1円止め"}

        Try
            For Each tmp As String In 特殊端数
                Dim addItem As New combo
                ' Each ID is one past the caller's counter, and the counter is advanced ByRef so
                ' the caller sees the last ID used.
                addItem.ID = intID + 1
                addItem.Name = tmp
                端数処理ComboList.Add(addItem)
                intID += 1
            Next
        Catch ex As Exception
            ' Rethrown so the caller's handler logs it.
            Throw

        End Try
    End Sub

    Private Sub Kihon_View_KeisanSettei_HasuuSyori_Base_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        GcSpreadGrid_Hasusyori.Columns("設定値").CellType = TankaSyousaiSettei_Set_TankaSyuruiCombo(0)

        Dim myList = CType(GcSpreadGrid_Hasusyori.ItemsSource, List(Of Row_KeisanSettei_Meisai))
        If myList IsNot Nothing AndAlso myList.Count >= 2 Then

            Dim myCellRange As CellRange
            ' Rows 1 to the end, column 0 only; text there turns transparent wherever the formula
            ' holds.
            myCellRange = New CellRange(1, 0, myList.Count - 1, 1)

            Dim myStyleInfo As StyleInfo = New StyleInfo()
            myStyleInfo.Foreground = New SolidColorBrush(Colors.Transparent)
            Dim myCondition As String = "$A1=$A2"
            GcSpreadGrid_Hasusyori.ConditionalFormat.AddFormulaRule(myCondition, myStyleInfo, myCellRange)
            Dim intGroupCnt As Integer = 0
            Dim strKey As String = ""
            Dim intStartRowIndex As Integer
            For ix As Integer = 0 To myList.Count - 1
                ' Groups are runs of adjacent rows with equal 分類１. For A, A, B, row 0 starts a
                ' group that reaches 2 and is merged when B arrives, while B's group of 1 is left
                ' alone.
                If strKey = myList(ix).分類１ Then
                    intGroupCnt += 1
                Else
                    If intGroupCnt > 1 Then
                        myCellRange = New CellRange(intStartRowIndex, 0, intGroupCnt, 1)
                        GcSpreadGrid_Hasusyori(myCellRange.Row, myCellRange.Column).RowSpan = myCellRange.RowCount
                        GcSpreadGrid_Hasusyori(myCellRange.Row, myCellRange.Column).VerticalAlignment = CellVerticalAlignment.Center
                    End If
                    strKey = myList(ix).分類１
                    intStartRowIndex = ix
                    intGroupCnt = 1
                End If

                ' This row replaces the column's combo with an editable one offering 設定しない or 4%,
                ' shown by Name.
                Select Case myList(ix).名称_ID
                    Case "労務費_配管工_補正率"
                        Dim muenCellType As New ComboBoxCellType
                        Dim item1 As New List(Of combo)
                        With item1
                            item1.Add(New combo With {.ID = "設定しない", .Name = "設定しない"})
                            .Add(New combo With {.ID = "0.04", .Name = "4%"})
                        End With
                        muenCellType.ItemsSource = item1
                        muenCellType.ContentPath = "Name"
                        muenCellType.IsEditable = True
                        GcSpreadGrid_Hasusyori(ix, GcSpreadGrid_Hasusyori.Columns("設定値").Index).CellType = muenCellType
                End Select


            Next
            ' The last group never meets a key change inside the loop, so it is merged here.
            If intGroupCnt > 1 Then
                myCellRange = New CellRange(intStartRowIndex, 0, intGroupCnt, 1)
                GcSpreadGrid_Hasusyori(myCellRange.Row, myCellRange.Column).RowSpan = myCellRange.RowCount
                GcSpreadGrid_Hasusyori(myCellRange.Row, myCellRange.Column).VerticalAlignment = CellVerticalAlignment.Center
            End If
        End If
    End Sub


End Class
Friend Class combo
    Public Property ID As String
    Public Property Name As String

    ''' <summary>
    ''' Returning Name makes the item show its text wherever no path or template picks a field.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
