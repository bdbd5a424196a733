Option Strict Off
Option Explicit On

Partial Public Class H2_JyokeSentaku

    ''' <summary>Lets the dispatcher run the queued work (layout, rendering) before going on, as View_Hosyu_kisoItiran does.</summary>
    Private Sub DoEvents()
        ' The frame keeps a nested message loop running until its Continue is set to False.
        Dim frame As New System.Windows.Threading.DispatcherFrame()
        Dim cbDelegate As New System.Windows.Threading.DispatcherOperationCallback(Function(obj)
                                                                                       ' Clearing Continue is what ends the nested loop
                                                                                       ' started below.
                                                                                       DirectCast(obj, System.Windows.Threading.DispatcherFrame).Continue = False
                                                                                       Return Nothing
                                                                                   End Function)
        ' Background priority ranks below input and rendering, so those queued items run before
        ' this callback ends the frame.
        System.Windows.Threading.Dispatcher.CurrentDispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Background, cbDelegate, frame)
        ' Blocks here, pumping messages, until the callback runs.
        System.Windows.Threading.Dispatcher.PushFrame(frame)
    End Sub

End Class
