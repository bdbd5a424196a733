' Turns an image name into a WPF ImageSource. A few names map to embedded GDI+ bitmaps, and every
' other name is passed to the H2Classes design ResourceManager. Any failure is reported through
' three loggers taken from the application properties, and the lookup then returns Nothing.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Diagnostics

Namespace H2.Sekisan
    Public Class ResourceManager
        Private _myEventlog As SkClasses.Common.SkLog.SKEventLog
        Private _myFilelog As SkClasses.Common.SkLog.SKFileLog
        Private _myMessagelog As SkClasses.Common.SkLog.SKMessageLog

        ''' <summary>
        ''' TryCast leaves a logger Nothing if its key is absent or holds another type, so these
        ''' properties must be set before construction.
        ''' </summary>
        Sub New()
            Me._myEventlog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
            Me._myFilelog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
            Me._myMessagelog = TryCast(Application.Current.Properties("messagelog"), SkClasses.Common.SkLog.SKMessageLog)
        End Sub

        Public Function CreateBitmapSource(ByVal strResourceName As String) As ImageSource
            Try
                ' Matching is case-insensitive, so "Close_13" and "CLOSE_13" both take the first
                ' branch.
                Select Case strResourceName.ToLower
                    Case "close_13"
                        Return ToBitmapSource(My.Resources.Close_13)
                    Case "mainte_13"
                        Return ToBitmapSource(My.Resources.Mainte_13)
                    Case "mypage_13"
                        Return ToBitmapSource(My.Resources.MyPage_13)
                    Case "sekisan_13"
                        Return ToBitmapSource(My.Resources.Sekisan_13)
                    Case "splashscreen_13"
                        Return ToBitmapSource(My.Resources.SplashScreen_13)
                    Case "startup_menu_13"
                        Return ToBitmapSource(My.Resources.StartUp_Menu_13)

                    Case Else
                        ' Names not listed above are resolved by the shared design library
                        ' instead.
                        Dim resMng As New H2Classes.WPF.Design.ResourceManager
                        Return resMng.CreateBitmapSource(strResourceName)
                End Select

            Catch ex As Exception
                ' Any exception, including one from the delegated lookup, is sent to all three
                ' logs as a Warning with id 1, and callers must then handle a Nothing result.
                Me._myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                Me._myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Me._myMessagelog.Show(ex.Message, EventLogEntryType.Warning, 1)
                Return Nothing
            End Try
        End Function

        <System.Runtime.InteropServices.DllImport("gdi32.dll")>
        Private Shared Function DeleteObject(ByVal hObject As System.IntPtr) As Boolean
        End Function

        ''' <summary>
        ''' The Using block disposes the bitmap passed in, and the Finally releases the GDI handle
        ''' from GetHbitmap whether or not the conversion throws. Int32Rect.Empty converts the whole
        ''' image.
        ''' </summary>
        Private Shared Function ToBitmapSource(ByVal bmp As System.Drawing.Bitmap) As ImageSource
            Using bmp
                Dim hBitmap As System.IntPtr = bmp.GetHbitmap()
                Try
                    Return Global.System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBitmap, System.IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions)
                Finally
                    DeleteObject(hBitmap)
                End Try
            End Using
        End Function
    End Class
End Namespace
