''' <summary>
''' Loaded of the print-settings control g: nothing joined it. It does the set-up the other pieces
''' of g expect to have happened (the item lists read by the cell editors, the tooltip timer, the
''' template grid's mouse handler and the display properties the host sets before showing it).
''' </summary>
Partial Public Class g

    Private Sub H2_InsatuSttei_UC_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            ' The item lists are read by GcSS_CellEnter (print functions of T400).
            If _lstT400 Is Nothing OrElse _lstT400.Count = 0 Then
                Dim lst = H2_Insatu_ViewModel1.get_lstT400("印刷関数_")
                If lst IsNot Nothing Then _lstT400 = lst
            End If

            ' OpenPopup shows the tooltip of the template cell one tick after the mouse stops.
            RemoveHandler _dtToolTip.Tick, AddressOf OpenPopup
            AddHandler _dtToolTip.Tick, AddressOf OpenPopup
            RemoveHandler GcSSImage_01.MouseMove, AddressOf GcSSImage_01_MouseMove
            AddHandler GcSSImage_01.MouseMove, AddressOf GcSSImage_01_MouseMove

            ' Display properties set by the host before the control is shown.
            GcSSImage_01.HorizontalScrollBarVisibility = If(_ImageScrollBarVisible, ScrollBarVisibility.Auto, ScrollBarVisibility.Hidden)
            GcSSImage_01.VerticalScrollBarVisibility = If(_ImageScrollBarVisible, ScrollBarVisibility.Auto, ScrollBarVisibility.Hidden)
            If _UCBackgroundColor IsNot Nothing Then Me.Background = _UCBackgroundColor
            If _ImageScale > 0 Then ScaleSlider.Value = _ImageScale

            ' GcSpread_SizeChanged reads the template once the control has a real size.
            _InitTemplateReadFlg = 1
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

End Class
