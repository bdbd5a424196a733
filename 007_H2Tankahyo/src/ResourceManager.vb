' Turns a resource name, matched without regard to case, into a WPF ImageSource built from a
' bitmap embedded in the application's resources. Names with no case of their own go, with their
' original spelling, to the CreateBitmapSource of H2Classes.WPF.Design.ResourceManager. Every
' local match goes through ToBitmapSource, which hands a GDI+ Bitmap to WPF by way of a native
' HBITMAP and then frees that handle with the DeleteObject import. Any exception is written to
' both loggers and the caller gets Nothing. The loggers are read from
' Application.Current.Properties when an instance is constructed, so those entries must be in
' place before a ResourceManager is created.
Imports System.Windows
Imports System.Windows.Interop
Imports System.Windows.Media.Imaging

Public Class ResourceManager
    ''' <summary>
    ''' Read once per instance from the application property "eventlog"; TryCast gives Nothing when
    ''' the key is absent or holds another type.
    ''' </summary>
    Dim myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    ''' <summary>
    ''' Read the same way from "filelog"; both loggers receive the same warning text.
    ''' </summary>
    Dim myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)

    ''' <summary>
    ''' Returns the image, or Nothing if anything fails. A Nothing name also ends here, because
    ''' ToLower throws, the exception is caught and logged, and Nothing is returned.
    ''' </summary>
    Public Function CreateBitmapSource(strResourceName As String) As System.Windows.Media.ImageSource
        Try
            ' Lowercasing makes the match case-insensitive, so "Excel_16PX_1" and "excel_16px_1"
            ' both reach the same case. This only works while every Case label stays all
            ' lowercase.
            Select Case strResourceName.ToLower()
                Case "chohyo_16px_1"
                    ' Each branch copies the resource bitmap into a BitmapSource through
                    ' ToBitmapSource, which frees the GDI handle. New branches should follow the
                    ' same form.
                    Return ToBitmapSource(My.Resources.Chohyo_16px_1)
                Case "chohyo_16px_2"
                    Return ToBitmapSource(My.Resources.Chohyo_16px_2)
                Case "chohyo_16px_3"
                    Return ToBitmapSource(My.Resources.Chohyo_16px_3)
                Case "chohyo_32px_1"
                    Return ToBitmapSource(My.Resources.Chohyo_32px_1)
                Case "chohyo_32px_2"
                    Return ToBitmapSource(My.Resources.Chohyo_32px_2)
                Case "chohyo_32px_3"
                    Return ToBitmapSource(My.Resources.Chohyo_32px_3)
                ' There is no "chohyo_64px_1" label, so that name falls to Case Else and is
                ' resolved by the H2Classes manager.
                Case "chohyo_64px_2"
                    Return ToBitmapSource(My.Resources.Chohyo_64px_2)
                Case "chohyo_64px_3"
                    Return ToBitmapSource(My.Resources.Chohyo_64px_3)

                Case "excel_16px_1"
                    Return ToBitmapSource(My.Resources.Excel_16px_1)
                Case "excel_16px_2"
                    Return ToBitmapSource(My.Resources.Excel_16px_2)
                Case "excel_32px_1"
                    Return ToBitmapSource(My.Resources.Excel_32px_1)
                Case "excel_32px_2"
                    Return ToBitmapSource(My.Resources.Excel_32px_2)

                Case "hyoushi_16px"
                    Return ToBitmapSource(My.Resources.Hyoushi_16px)
                Case "hyoushi_16px_1"
                    Return ToBitmapSource(My.Resources.Hyoushi_16px_1)
                Case "hyoushi_16px_2"
                    Return ToBitmapSource(My.Resources.Hyoushi_16px_2)
                Case "hyoushi_16px_3"
                    Return ToBitmapSource(My.Resources.Hyoushi_16px_3)
                Case "hyoushi_32px"
                    Return ToBitmapSource(My.Resources.Hyoushi_32px)
                Case "hyoushi_32px_1"
                    Return ToBitmapSource(My.Resources.Hyoushi_32px_1)
                Case "hyoushi_32px_2"
                    Return ToBitmapSource(My.Resources.Hyoushi_32px_2)
                Case "hyoushi_32px_3"
                    Return ToBitmapSource(My.Resources.Hyoushi_32px_3)
                Case "hyoushi_64px"
                    Return ToBitmapSource(My.Resources.Hyoushi_64px)
                Case "hyoushi_64px_1"
                    Return ToBitmapSource(My.Resources.Hyoushi_64px_1)
                Case "hyoushi_64px_2"
                    Return ToBitmapSource(My.Resources.Hyoushi_64px_2)

                ' Callers use the label spelling "koushubetsu", while the resource properties are
                ' spelled Kousyubetu. A new entry needs the label and the property name each in
                ' its own spelling.
                Case "koushubetsu_16px"
                    Return ToBitmapSource(My.Resources.Kousyubetu_16px)
                Case "koushubetsu_16px_1"
                    Return ToBitmapSource(My.Resources.Kousyubetu_16px_1)
                Case "koushubetsu_16px_2"
                    Return ToBitmapSource(My.Resources.Kousyubetu_16px_2)
                Case "koushubetsu_16px_3"
                    Return ToBitmapSource(My.Resources.Kousyubetu_16px_3)
                Case "koushubetsu_32px"
                    Return ToBitmapSource(My.Resources.Kousyubetu_32px)
                Case "koushubetsu_32px_1"
                    Return ToBitmapSource(My.Resources.Kousyubetu_32px_1)
                Case "koushubetsu_32px_2"
                    Return ToBitmapSource(My.Resources.Kousyubetu_32px_2)
                Case "koushubetsu_32px_3"
                    Return ToBitmapSource(My.Resources.Kousyubetu_32px_3)
                Case "pdf_16px_1"
                    Return ToBitmapSource(My.Resources.Pdf_16px_1)
                Case "pdf_16px_2"
                    Return ToBitmapSource(My.Resources.Pdf_16px_2)
                Case "pdf_32px_1"
                    Return ToBitmapSource(My.Resources.Pdf_32px_1)
                Case "pdf_32px_2"
                    Return ToBitmapSource(My.Resources.Pdf_32px_2)

                Case "preview_16px_1"
                    Return ToBitmapSource(My.Resources.Preview_16px_1)
                Case "preview_16px_2"
                    Return ToBitmapSource(My.Resources.Preview_16px_2)
                Case "preview_32px_1"
                    Return ToBitmapSource(My.Resources.preview_32px_1)
                Case "preview_32px_2"
                    Return ToBitmapSource(My.Resources.preview_32px_2)

                Case "printer_16px_1"
                    Return ToBitmapSource(My.Resources.Printer_16px_1)
                Case "printer_16px_2"
                    Return ToBitmapSource(My.Resources.Printer_16px_2)
                Case "printer_32px_1"
                    Return ToBitmapSource(My.Resources.Printer_32px_1)
                Case "printer_32px_2"
                    Return ToBitmapSource(My.Resources.Printer_32px_2)

                Case "uchiwakehyo_16px"
                    Return ToBitmapSource(My.Resources.UchiwakeHyo_16px)
                Case "uchiwakehyo_16px_1"
                    Return ToBitmapSource(My.Resources.UchiwakeHyo_16px_1)
                Case "uchiwakehyo_16px_2"
                    Return ToBitmapSource(My.Resources.UchiwakeHyo_16px_2)
                Case "uchiwakehyo_16px_3"
                    Return ToBitmapSource(My.Resources.UchiwakeHyo_16px_3)
                Case "uchiwakehyo_32px"
                    Return ToBitmapSource(My.Resources.UchiwakeHyo_32px)
                Case "uchiwakehyo_32px_1"
                    Return ToBitmapSource(My.Resources.UchiwakeHyo_32px_1)
                Case "uchiwakehyo_32px_2"
                    Return ToBitmapSource(My.Resources.UchiwakeHyo_32px_2)
                Case "uchiwakehyo_32px_3"
                    Return ToBitmapSource(My.Resources.UchiwakeHyo_32px_3)
                Case "uchiwakehyo_64px"
                    Return ToBitmapSource(My.Resources.UchiwakeHyo_64px)
                Case "uchiwakehyo_64px_1"
                    Return ToBitmapSource(My.Resources.UchiwakeHyo_64px_1)
                Case "uchiwakehyo_64px_2"
                    Return ToBitmapSource(My.Resources.UchiwakeHyo_64px_2)

                ' These names are served from the Kousyubetu resources, so "ichiranhyo_32px" and
                ' "koushubetsu_32px" give the same picture. Only the ichiranhyo labels reach the
                ' 64px Kousyubetu images, because the koushubetsu group stops at 32px.
                Case "ichiranhyo_32px"
                    Return ToBitmapSource(My.Resources.Kousyubetu_32px)
                Case "ichiranhyo_32px_1"
                    Return ToBitmapSource(My.Resources.Kousyubetu_32px_1)
                Case "ichiranhyo_32px_2"
                    Return ToBitmapSource(My.Resources.Kousyubetu_32px_2)
                Case "ichiranhyo_32px_3"
                    Return ToBitmapSource(My.Resources.Kousyubetu_32px_3)
                Case "ichiranhyo_64px"
                    Return ToBitmapSource(My.Resources.Kousyubetu_64px)
                Case "ichiranhyo_64px_1"
                    Return ToBitmapSource(My.Resources.Kousyubetu_64px_1)
                Case "ichiranhyo_64px_2"
                    Return ToBitmapSource(My.Resources.Kousyubetu_64px_2)
                Case Else
                    ' Receives the name as the caller passed it, not the lowercased form. A new
                    ' H2Classes manager is created on each call, and any exception it throws is
                    ' caught and logged below like a local one.
                    Return New H2Classes.WPF.Design.ResourceManager().CreateBitmapSource(strResourceName)
            End Select
        Catch ex As Exception
            ' Only the message is logged, not the stack trace, as a Warning with event id 1 in
            ' both logs.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Returning Nothing leaves the caller with no image to show instead of an exception to
            ' handle.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' gdi32 DeleteObject releases the native HBITMAP made by GetHbitmap. The garbage collector
    ''' does not free that handle, so every GetHbitmap call needs a matching DeleteObject.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("gdi32.dll")>
    Private Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Copies a resource bitmap into a BitmapSource (no palette, whole bitmap, own pixel size),
    ''' then frees the GDI handle and the bitmap.
    ''' </summary>
    Friend Shared Function ToBitmapSource(ByVal bmp As System.Drawing.Bitmap) As System.Windows.Media.ImageSource
        ' Using disposes the Bitmap argument when the function returns, so the caller must pass a
        ' bitmap that no other code still needs.
        Using bmp
            ' GetHbitmap makes a new native GDI bitmap from the managed one, and this method owns
            ' that handle until it is deleted below.
            Dim hBitmap As IntPtr = bmp.GetHbitmap()
            Try
                ' CreateBitmapSourceFromHBitmap copies the pixels into the BitmapSource, so the
                ' result stays valid after the handle is deleted. The Return value is computed
                ' before the Finally block runs.
                Return Imaging.CreateBitmapSourceFromHBitmap(hBitmap, IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions())
            Finally
                ' The Finally block runs whether or not the conversion throws, so the handle is
                ' freed on both paths. The Boolean result of DeleteObject is not checked.
                DeleteObject(hBitmap)
            End Try
        End Using
    End Function

End Class
