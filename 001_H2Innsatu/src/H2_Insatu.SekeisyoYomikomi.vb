Imports H2Classes.Model

''' <summary>
''' Design-document loading of the print window, as the comparison window's SekeisyoYomikomi does it
''' (H2_insatu_Hikaku.TorokuTankaCheck.vb): the loaders in H2_Insatu (opening, pattern change, reload buttons) call it with H2_Insatu's fields.
''' </summary>
Partial Public Class H2_Insatu

    ''' <summary>
    ''' Loads the estimate's lines into lstU000_U040_Kijyun through H2_Insatu_ViewModel.Load_Sekeisyo, unless a list
    ''' already holds lines: as the comparison window does, intSekisanNo(0) is the estimate dic定数 names (積算No),
    ''' intSekisanNo(1) is -1 (none compared) and 基準枠 is 1 unless dic定数 names one. Then it fills dicL002_L003:
    ''' 設計書階層カウントNo of each base line -> index of the compared line with that number, -1 when it has none
    ''' (H2_Insatu_ViewModelHyoji reads the compared line by it). A failed load is reported and returns False,
    ''' as in the comparison window.
    ''' </summary>
    Public Function SekeisyoYomikomi(ByVal intSekeisyoNo As Integer, ByVal intSekisanNo() As Integer,
                                     ByRef recU030_Kijyun As Object, ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                     ByRef lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                     ByRef dsSekkeisyo As DataSet_Sekkeisyo, ByRef dsSagyo As DataSet_Sagyo,
                                     ByRef dic定数 As Dictionary(Of String, Object), ByRef dic帳票 As Dictionary(Of String, Object),
                                     ByRef strパターンID As String, ByRef dicL002_L003 As Dictionary(Of Integer, Integer)) As Boolean
        Try
            If lstU000_U040_Kijyun.Count = 0 AndAlso lstU000_U040_Taisyo.Count = 0 Then
                AddHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change
                Dim dic As New SkClasses.Common.Dictionary
                intSekisanNo(0) = CInt(dic.ValueGet(dic定数, "積算No", 0))
                intSekisanNo(1) = -1
                Dim int積算検索実指示 As Integer() = New Integer() {-1, -1}
                If _H2_Insatu_ViewModel1.Load_Sekeisyo(intSekeisyoNo, CInt(dic.ValueGet(dic定数, "基準枠", 1)), intSekisanNo, int積算検索実指示,
                                                      recU030_Kijyun, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dsSekkeisyo, dsSagyo,
                                                      dic定数, _dicL005, Global_Variable.CS_Sekkeisyo, Global_Variable.CS_Sagyo,
                                                      Global_Variable.Sekkeisyo_Data, RibbonTab_Hiroshima.IsSelected) = False Then
                    MessageBox.Show("設計書データの読み込みに失敗しました⇒" & intSekeisyoNo)
                    RemoveHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change
                    Return False
                End If
                RemoveHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change
            End If

            dicL002_L003.Clear()
            Dim dicTaisyo As New Dictionary(Of Integer, Integer)
            For i As Integer = 0 To lstU000_U040_Taisyo.Count - 1
                Dim no = lstU000_U040_Taisyo(i).U000_L002_設計書階層カウントNo
                If no.HasValue AndAlso Not dicTaisyo.ContainsKey(no.Value) Then dicTaisyo.Add(no.Value, i)
            Next
            For Each row In lstU000_U040_Kijyun
                Dim no = row.U000_L002_設計書階層カウントNo
                If Not no.HasValue OrElse dicL002_L003.ContainsKey(no.Value) Then Continue For
                dicL002_L003.Add(no.Value, If(dicTaisyo.ContainsKey(no.Value), dicTaisyo(no.Value), -1))
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

End Class
