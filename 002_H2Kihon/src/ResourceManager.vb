''' <summary>
''' Turns a resource name into a WPF ImageSource, matching the name case-insensitively through
''' ToLower. "warning" and the spelling "warnig" both give the Warning bitmap, which goes through
''' ToBitmapSource. That function creates an HBITMAP, copies it into a BitmapSource, frees the
''' handle through gdi32 DeleteObject in Finally, and disposes the bitmap with Using. The names
''' "cab", "delete_16x" and "search4printer" are icons converted directly from their handles. Every
''' other name is passed to H2Classes.WPF.Design.ResourceManager.CreateBitmapSource. Any exception,
''' including the one from a Nothing name reaching ToLower, is written as a warning to the event log
''' and the file log taken from Application.Current.Properties when the object is constructed, and
''' Nothing is returned.
''' </summary>
Public Class ResourceManager
    Dim myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Dim myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    Public Sub New()

    End Sub

    <System.Runtime.InteropServices.DllImport("gdi32.dll")>
    Private Shared Function DeleteObject(hObject As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Copies a resource bitmap into a BitmapSource (no palette, whole bitmap, own pixel size),
    ''' then frees the GDI handle and the bitmap.
    ''' </summary>
    Friend Shared Function ToBitmapSource(bmp As System.Drawing.Bitmap) As System.Windows.Media.ImageSource
        Using bmp
            Dim hBitmap As IntPtr = bmp.GetHbitmap()
            Try
                Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBitmap, IntPtr.Zero, System.Windows.Int32Rect.Empty, System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions())
            Finally
                DeleteObject(hBitmap)
            End Try
        End Using
    End Function
    Public Function CreateBitmapSource(strResourceName As String) As System.Windows.Media.ImageSource
        Try
            Select Case strResourceName.ToLower
                Case "warning", "warnig"
                    Return ToBitmapSource(My.Resources.Warning)
                Case "cab"
                    Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHIcon(My.Resources.cab.Handle, System.Windows.Int32Rect.Empty, System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions())
                Case "delete_16x"
                    Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHIcon(My.Resources.delete_16x.Handle, System.Windows.Int32Rect.Empty, System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions())
                Case "search4printer"
                    Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHIcon(My.Resources.search4printer.Handle, System.Windows.Int32Rect.Empty, System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions())

                Case Else
                    Dim cls As New H2Classes.WPF.Design.ResourceManager()
                    Return cls.CreateBitmapSource(strResourceName)
            End Select
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try
    End Function
End Class
