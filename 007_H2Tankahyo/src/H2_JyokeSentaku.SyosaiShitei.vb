' Builds option lists from a shared reference-code dictionary and handles selection changes in the
' detailed-specification combo boxes of the condition grid. The selection handler finds the grid
' row that owns the combo box and passes the chosen item to a view-model routine for that row. It
' then calls JyokenNext to continue from the following row. When the view-model reports a direct
' calculation, that row's selections are cleared and the row index steps back, so the next pass
' starts on the same row. Form fields such as _blnConbobox_keyDown, _Jyoken_SelectChangeF and
' _strJyoken_Old carry state between these handlers.
Option Explicit On

Imports System.Windows.Threading
Imports SkClasses.WPF
Imports System.Windows.Media
Imports System.Windows
Imports SkClasses.WPF.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window




#Region " 項目選択 "


#Region " 項目選択 - Sub "

#Region " 小型車割増 "

    Private ReadOnly Property List小型車割増(ByVal strタイトル As String, ByVal str選択項目 As String) As List(Of ListClass)
        Get
            Dim clsVM As New H2_ViewModelClass
            Dim wauto() As String
            Dim lstWork As New List(Of ListClass)

            ' Both sides are widened to full-width first, so a title written with half-width or
            ' full-width katakana matches the same keyword.
            If StrConv(strタイトル, VbStrConv.Wide).Contains(StrConv("生ｺﾝ", VbStrConv.Wide)) Then
                '生ｺﾝｸﾘｰﾄ代の計算
                If H2_SP_Yobidashi.gdic参照コード.ContainsKey("D003030199050000000000") = True Then
                    ' Split with a multi-character delimiter splits on the whole "[,]" sequence,
                    ' and the stored value must yield at least eight parts for the indexing below.
                    wauto = Split(H2_SP_Yobidashi.gdic参照コード.Item("D003030199050000000000"), "[,]")
                    ' The label is the first character of part 3, then part 7 in 【】, then the rest
                    ' of part 3, part 4 and part 6.
                    lstWork.Add(New ListClass(1, "D003030199050000000000", wauto(3).Substring(0, 1) & "【" & wauto(7) & "】" & wauto(3).Substring(1) & wauto(4) & wauto(6)))
                End If
                '生ｺﾝｸﾘｰﾄ代の計算(廃タイル)
                If H2_SP_Yobidashi.gdic参照コード.ContainsKey("D0999924K0160000000000") = True Then
                    wauto = Split(H2_SP_Yobidashi.gdic参照コード.Item("D0999924K0160000000000"), "[,]")
                    lstWork.Add(New ListClass(1, "D0999924K0160000000000", wauto(3).Substring(0, 1) & "【" & wauto(7) & "】" & wauto(3).Substring(1) & wauto(4) & wauto(6)))
                End If
                '生ｺﾝｸﾘｰﾄ代の計算(廃タイル)
                If H2_SP_Yobidashi.gdic参照コード.ContainsKey("D099994415077000000000") = True Then
                    wauto = Split(H2_SP_Yobidashi.gdic参照コード.Item("D099994415077000000000"), "[,]")
                    ' A part 6 that trims to "[-1]" is shown as "[見積単価]" instead of its raw text.
                    If String.IsNullOrWhiteSpace(wauto(6)) = False AndAlso wauto(6).Trim = "[-1]" Then
                        lstWork.Add(New ListClass(1, "D099994415077000000000", wauto(3).Substring(0, 1) & "【" & wauto(7) & "】" & wauto(3).Substring(1) & wauto(4) & "[見積単価]"))
                    Else
                        lstWork.Add(New ListClass(1, "D099994415077000000000", wauto(3).Substring(0, 1) & "【" & wauto(7) & "】" & wauto(3).Substring(1) & wauto(4) & wauto(6)))
                    End If
                End If
            ElseIf StrConv(strタイトル, VbStrConv.Wide).Contains(StrConv("アスファルト", VbStrConv.Wide)) Then
                'ｳﾞｪｰﾙ種類、表層厚、単価
                If H2_SP_Yobidashi.gdic参照コード.ContainsKey("D011030499051000000000") = True Then
                    wauto = Split(H2_SP_Yobidashi.gdic参照コード.Item("D011030499051000000000"), "[,]")
                    lstWork.Add(New ListClass(1, "D011030499051000000000", wauto(3).Substring(0, 1) & "【" & wauto(7) & "】" & wauto(3).Substring(1) & wauto(4) & wauto(6)))
                End If
                '生ｺﾝｸﾘｰﾄ代の計算(廃タイル) 
                If H2_SP_Yobidashi.gdic参照コード.ContainsKey("D0999924K0163000000000") = True Then
                    wauto = Split(H2_SP_Yobidashi.gdic参照コード.Item("D0999924K0163000000000"), "[,]")
                    lstWork.Add(New ListClass(1, "D0999924K0163000000000", wauto(3).Substring(0, 1) & "【" & wauto(7) & "】" & wauto(3).Substring(1) & wauto(4) & wauto(6)))
                End If
            End If

            ' The list is empty when the title matches neither keyword or none of the keys is
            ' present.
            Return lstWork
        End Get
    End Property


#End Region ' 項目選択 - Sub - 小型車割増

#End Region ' 項目選択 - Sub

    Private Sub ComboBox_SelectionChanged_詳細な指定(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)

        Dim gyo As Integer = -1

        Try
            ' Selection changes raised while the key-down flag is set are ignored.
            If _blnConbobox_keyDown = True Then Exit Sub

            Dim combobox1 = CType(sender, System.Windows.Controls.ComboBox)

            If combobox1.SelectedIndex = -1 Then Exit Sub

            ' Walks up the visual tree from the event source to the DataGridRow containing the
            ' combo box.
            Dim wParentRow = CType(e.OriginalSource, DependencyObject)
            While wParentRow IsNot Nothing AndAlso Not TypeOf wParentRow Is System.Windows.Controls.DataGridRow
                wParentRow = VisualTreeHelper.GetParent(wParentRow)
            End While
            Dim index As Integer = -1
            If wParentRow IsNot Nothing AndAlso TypeOf (wParentRow) Is System.Windows.Controls.DataGridRow Then
                Dim row = CType(wParentRow, System.Windows.Controls.DataGridRow)
                Dim meisai = TryCast(row.DataContext, Jyoken_Meisai)
                index = If(meisai Is Nothing, -1, meisai.行)
            Else
                ' Without an owning row, the change flag is reset and nothing else is done.
                index = -1
                _Jyoken_SelectChangeF = 0
                Exit Sub
            End If

            ' The grid's current item is the default row, but the row that actually contains the
            ' combo box wins when the two differ.
            Dim intGyo As Integer = Me.dgrJyoken.CurrentItem.行
            Dim intSa As Integer = 0
            intGyo = intGyo - intSa
            If index >= 0 AndAlso intGyo <> index Then
                intGyo = index
            End If

            ' intGyo is passed by reference and may come back one lower, or as -1.
            ComboBox_SelectionChanged_詳細な指定_sub(intGyo, intSa, combobox1.SelectedItem.Name, combobox1.SelectedItem.Disp)

            _Jyoken_SelectChangeF = 0

            If intGyo > -1 Then _strJyoken_Old(intGyo) = ""

            ' Continues from the row after intGyo. For example, if row 4 was stepped back to 3,
            ' processing resumes at row 4, and a result of -1 resumes at row 0.
            JyokenNext(_strHacyusya, intGyo + 1, intSa)

        Catch ex As Exception
            ' Errors are logged as warnings to both the event log and the file log, then
            ' swallowed.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            ' Runs on every exit path, including the early Exit Sub returns.
            _blnComboBox_SelectionChanged_F = False
        End Try

    End Sub

    Private Sub ComboBox_SelectionChanged_詳細な指定_sub(ByRef intGyo As Integer, ByVal intGyo_Hosei As Integer, ByVal combobox1_SelectedItem_Name As String, ByVal combobox1_SelectedItem_Disp As String)

        Dim clsVM As New H2_ViewModelClass
        Dim bln直接計算F As Boolean = False

        clsVM.ComboBox_詳細な指定Sub(_lstJyokenMeisai, _lstTankahyoMeisai,
                                     combobox1_SelectedItem_Name,
                                     combobox1_SelectedItem_Disp,
                                     intGyo,
                                     _int条件再設定F,
                                     _dic設定, bln直接計算F, _lstKisoTanka)

        ' The direct unit-price input routine is tried only if the first routine left the
        ' direct-calculation flag False.
        If bln直接計算F = False Then
            clsVM.ComboBox_詳細な指定_直接単価入力(_lstJyokenMeisai, _lstTankahyoMeisai,
                                         intGyo,
                                         _dic設定, bln直接計算F, _lstKisoTanka)
        End If

        ' On direct calculation, the row's detail and condition text are cleared. Rows above 0
        ' also lose their title and step back one, so the caller's JyokenNext re-enters the same
        ' row. Row 0 instead becomes -1.
        If bln直接計算F = True Then
            H2_SP_Yobidashi.gintautotan = 0
            _lstJyokenMeisai(intGyo).詳細な指定 = ""
            _lstJyokenMeisai(intGyo).選択条件 = ""
            If intGyo > 0 Then
                _lstJyokenMeisai(intGyo).タイトル = ""
                intGyo = intGyo - 1
            Else
                intGyo = -1
            End If
        End If
        _Jyoken_SelectChangeF = 0

    End Sub


#End Region ' 項目選択 - Sub

End Class
