Imports System.Windows.Interop
Imports System.Windows.Media.Imaging
Imports System.Windows.Media
Imports SkClasses.Common.SkLog
Imports H2.Innsatu.H2_Insatu


''' <summary>
''' Turns icon names into ImageSource objects for the printing screens. It reads the
''' application's own resources first, then the SkClasses library for foward/back, then the
''' H2Classes library for any other name. gdicIconImage is not a field of this class, so cached
''' icons are kept across instances of this class.
''' </summary>
Public Class ResourceManager
    ''' <summary>
    ''' Both logs are read once in the constructor from Application.Current.Properties under
    ''' "eventlog" and "filelog".
    ''' </summary>
    Dim myEventlog As SkEventLog
    ''' <summary>
    ''' Neither log is used when a lookup succeeds. CreateBitmapSource writes to both only from its
    ''' Catch block, so a run in which every icon converts never touches them.
    ''' </summary>
    Dim myFilelog As SkFileLog

    ''' <summary>
    ''' Only the two log references are captured here. No icon is converted and the shared cache is
    ''' untouched, so creating several instances in a row costs two dictionary reads each and
    ''' nothing more.
    ''' </summary>
    Public Sub New()
        ' Application.Current must be a running WPF application when this constructor runs.
        ' TryCast leaves a field Nothing when the stored object is not of the expected log
        ' type, instead of throwing here.
        myEventlog = TryCast(System.Windows.Application.Current.Properties.Item("eventlog"), SkEventLog)
        ' A missing "filelog" key also ends as Nothing. The Properties dictionary gives Nothing
        ' for an absent key, and TryCast passes Nothing through without throwing, so the
        ' constructor itself does not fail when a log entry is absent.
        myFilelog = TryCast(System.Windows.Application.Current.Properties.Item("filelog"), SkFileLog)
    End Sub

    ''' <summary>
    ''' Returns the icon for strResourceName, or Nothing when the lookup fails or the library
    ''' gives no picture. Names are matched without regard to case, and each name is converted
    ''' at most once while its cache entry stays present.
    ''' </summary>
    Public Function CreateBitmapSource(ByVal strResourceName As String) As ImageSource

        ' Everything from the cache check to the final return sits inside this Try. An exception
        ' from the lower-casing, a resource property, the bitmap conversion or either library
        ' manager leads to the same Catch and the same Nothing result.
        Try
            ' The cache is keyed by the lower-cased name, so "Excel_16PX_1" and "excel_16px_1"
            ' share one entry and are converted only once. A null strResourceName makes
            ' ToLower throw here, and the Catch below turns that into a logged warning and a
            ' Nothing result.
            If gdicIconImage.ContainsKey(strResourceName.ToLower) Then
                ' ToLower follows the current thread culture's casing rules, and the same call is
                ' repeated at every cache access, which keeps the check, the Add and the final
                ' read on one key. Example: "PDF_16px_1" becomes "pdf_16px_1", and once that entry
                ' exists the call returns here without creating a library manager or reaching the
                ' Select.
                Return gdicIconImage.Item(strResourceName.ToLower)
            End If

            ' This manager is created on every cache miss, before the Select. Only the
            ' foward/back cases below read from it.
            Dim oSkResourceManager = New SkClasses.WPF.Design.ResourceManager

            ' Every Case label must be written in lower case, because it is compared with
            ' strResourceName.ToLower. A label containing an upper-case letter would never
            ' match, and its name would fall through to Case Else.
            Select Case strResourceName.ToLower
                ' Trace for "Chohyo_16PX_1": the lower-cased text "chohyo_16px_1" equals this
                ' label. GetHbitmap produces a GDI bitmap handle from the
                ' My.Resources.Chohyo_16px_1 Bitmap, and that handle is turned into the
                ' BitmapSource that is stored under "chohyo_16px_1" and then returned by the
                ' lookup after End Select.
                Case "chohyo_16px_1"
                    ' IntPtr.Zero means no palette, Int32Rect.Empty converts the whole bitmap,
                    ' and FromEmptyOptions keeps the bitmap's own pixel size. Every branch
                    ' below converts with these same arguments; only the resource and the key
                    ' differ.
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Chohyo_16px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))

                ' Select Case compares whole strings, so only "chohyo_16px_2" matches this label.
                ' A name with trailing text, such as "chohyo_16px_2_x", matches no label here and
                ' is sent to the H2Classes library by Case Else.
                Case "chohyo_16px_2"
                    ' The key given to Add is recomputed from strResourceName rather than taken
                    ' from the label. The cache entry and the later lookup agree only because both
                    ' are built with the same ToLower call on the same argument.
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Chohyo_16px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "chohyo_16px_3"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Chohyo_16px_3.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' For the 32px names the resource Bitmap is used at its stored pixel size, since
                ' the conversion passes FromEmptyOptions. The 16px, 32px and 64px suffixes are
                ' only part of the lookup text and are not used as a size anywhere in this method.
                Case "chohyo_32px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Chohyo_32px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))

                ' Trace for "chohyo_32px_2": after the miss at the top, this label matches and one
                ' conversion runs. The second and every later call for that name, in any casing,
                ' return from the first cache check without converting again.
                Case "chohyo_32px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Chohyo_32px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "chohyo_32px_3"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Chohyo_32px_3.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' The chohyo set has no 64px_1 variant, so "chohyo_64px_1" is not handled here
                ' and goes to Case Else.
                Case "chohyo_64px_2"
                    ' Like every branch in this Select, this one adds exactly one entry and does
                    ' not return. That leaves the single return to the lookup after End Select.
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Chohyo_64px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "chohyo_64px_3"
                    ' chohyo_64px_3 is the last chohyo label, so "chohyo_64px_4" or any other
                    ' unlisted chohyo number has no label and goes to the H2Classes library.
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Chohyo_64px_3.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' The excel group covers only 16px and 32px, each with _1 and _2. A request such
                ' as "excel_16px_3" has no label here and is resolved by the H2Classes library
                ' instead.
                Case "excel_16px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Excel_16px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))

                ' Trace for "Excel_16PX_2": lower-cased to "excel_16px_2", it matches this label
                ' and converts Excel_16px_2. "excel_16px_20" would not match, since the comparison
                ' is on the whole string.
                Case "excel_16px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Excel_16px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "excel_32px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Excel_32px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))

                Case "excel_32px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Excel_32px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' hyoushi_16px and hyoushi_16px_1 are separate labels with separate resources.
                ' Because matching is on the whole string, "hyoushi_16px" never picks up the _1
                ' bitmap, and each name gets its own cache entry.
                Case "hyoushi_16px"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Hyoushi_16px.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "hyoushi_16px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Hyoushi_16px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "hyoushi_16px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Hyoushi_16px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "hyoushi_16px_3"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Hyoushi_16px_3.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "hyoushi_32px"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Hyoushi_32px.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "hyoushi_32px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Hyoushi_32px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "hyoushi_32px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Hyoushi_32px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "hyoushi_32px_3"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Hyoushi_32px_3.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' Trace for "HYOUSHI_64PX": ToLower gives "hyoushi_64px", which matches here and
                ' not the _1 or _2 labels below. The Hyoushi_64px resource is then converted and
                ' cached under "hyoushi_64px".
                Case "hyoushi_64px"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Hyoushi_64px.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "hyoushi_64px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Hyoushi_64px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "hyoushi_64px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Hyoushi_64px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' The Case label spelling "koushubetsu" is the name callers use. The resource
                ' property is spelled Kousyubetu, so changing one spelling does not change the
                ' other.
                Case "koushubetsu_16px"
                    ' Trace for "Koushubetsu_16px": it lower-cases to "koushubetsu_16px", matches
                    ' this label, and stores the converted Kousyubetu_16px bitmap under
                    ' "koushubetsu_16px".
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_16px.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "koushubetsu_16px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_16px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "koushubetsu_16px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_16px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "koushubetsu_16px_3"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_16px_3.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "koushubetsu_32px"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_32px.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "koushubetsu_32px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_32px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "koushubetsu_32px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_32px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "koushubetsu_32px_3"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_32px_3.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' The pdf, preview and printer groups each cover 16px and 32px with _1 and _2
                ' only. A 64px request such as "printer_64px_1", or a _3 variant such as
                ' "pdf_16px_3", is passed to the H2Classes library by Case Else.
                Case "pdf_16px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Pdf_16px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "pdf_16px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Pdf_16px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "pdf_32px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Pdf_32px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "pdf_32px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Pdf_32px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "preview_16px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Preview_16px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "preview_16px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Preview_16px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "preview_32px_1"
                    ' Visual Basic resolves identifiers without regard to case, so the lower-case
                    ' spelling of My.Resources.preview_32px_1 binds to the resource property
                    ' whatever the casing of its declaration. Only the string label's case affects
                    ' matching.
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.preview_32px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "preview_32px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.preview_32px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' Trace for "Printer_16px_1": it is lower-cased to "printer_16px_1", matched here,
                ' converted from Printer_16px_1 and cached. A following call for "printer_16px_1"
                ' then reads that same BitmapSource object from the cache.
                Case "printer_16px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Printer_16px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "printer_16px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Printer_16px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "printer_32px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Printer_32px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "printer_32px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Printer_32px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' The resource property here is spelled UchiwakeHyo with a capital H, while the
                ' label is all lower case. The label is what must stay lower case for matching;
                ' the property spelling can be written in any case.
                Case "uchiwakehyo_16px"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.UchiwakeHyo_16px.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "uchiwakehyo_16px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.UchiwakeHyo_16px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "uchiwakehyo_16px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.UchiwakeHyo_16px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "uchiwakehyo_16px_3"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.UchiwakeHyo_16px_3.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "uchiwakehyo_32px"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.UchiwakeHyo_32px.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "uchiwakehyo_32px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.UchiwakeHyo_32px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "uchiwakehyo_32px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.UchiwakeHyo_32px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "uchiwakehyo_32px_3"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.UchiwakeHyo_32px_3.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' Compare "uchiwakehyo_64px_2" and "uchiwakehyo_64px_3". The first matches the
                ' label below and converts UchiwakeHyo_64px_2. The second matches no label in this
                ' Select and is resolved by the H2Classes library.
                Case "uchiwakehyo_64px"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.UchiwakeHyo_64px.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "uchiwakehyo_64px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.UchiwakeHyo_64px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "uchiwakehyo_64px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.UchiwakeHyo_64px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' The ichiranhyo names reuse the Kousyubetu bitmaps, so ichiranhyo_32px and
                ' koushubetsu_32px show the same picture. They are still cached under separate
                ' keys and converted separately, once each.
                Case "ichiranhyo_32px"
                    ' Caching under "ichiranhyo_32px" leaves any "koushubetsu_32px" entry
                    ' unchanged. The two keys are independent, so a request for one never fills or
                    ' reads the other's entry.
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_32px.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' Here the name and the resource share no stem: the key starts with ichiranhyo,
                ' while the bitmap is a Kousyubetu one. Renaming that resource group therefore
                ' means changing both the koushubetsu and the ichiranhyo branches.
                Case "ichiranhyo_32px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_32px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "ichiranhyo_32px_2"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_32px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "ichiranhyo_32px_3"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_32px_3.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' Kousyubetu_64px, Kousyubetu_64px_1 and Kousyubetu_64px_2 are reached only
                ' through these ichiranhyo names. There is no koushubetsu_64px label, so a
                ' call for "koushubetsu_64px" goes to Case Else instead.
                Case "ichiranhyo_64px"
                    ' Trace: "Ichiranhyo_64px" lower-cases to "ichiranhyo_64px", matches this
                    ' label, and stores the converted Kousyubetu_64px bitmap under
                    ' "ichiranhyo_64px". A later "ICHIRANHYO_64PX" then returns that same object
                    ' from the first cache check.
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_64px.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "ichiranhyo_64px_1"
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_64px_1.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                Case "ichiranhyo_64px_2"
                    ' ichiranhyo_64px_2 is the last image name resolved inside this file. There is
                    ' no ichiranhyo_64px_3 label, so that name goes to Case Else like any other
                    ' unlisted name.
                    gdicIconImage.Add(strResourceName.ToLower, Imaging.CreateBitmapSourceFromHBitmap(My.Resources.Kousyubetu_64px_2.GetHbitmap(),
                                                                                IntPtr.Zero,
                                                                                 Int32Rect.Empty,
                                                                                 BitmapSizeOptions.FromEmptyOptions()))
                ' The foward/back pictures are taken from the SkClasses library by a fixed
                ' literal name. The spelling "foward" is the key passed to that library and
                ' must match it exactly.
                Case "foward_16px"
                    Dim oResourceManager = New SkClasses.WPF.Design.ResourceManager
                    gdicIconImage.Add(strResourceName.ToLower, oSkResourceManager.CreateBitmapSource("foward_16px"))
                ' Trace for "Foward_32PX": the lower-cased name matches this label, and the
                ' SkClasses manager built before the Select is asked for "foward_32px". Its
                ' result, a picture or Nothing, is cached under that same text.
                Case "foward_32px"
                    Dim oResourceManager = New SkClasses.WPF.Design.ResourceManager
                    gdicIconImage.Add(strResourceName.ToLower, oSkResourceManager.CreateBitmapSource("foward_32px"))
                ' The back names follow the same route as foward. Once the label has matched, the
                ' literal passed to the library is identical to the cache key, so the two agree
                ' for all four of these names.
                Case "back_16px"
                    Dim oResourceManager = New SkClasses.WPF.Design.ResourceManager
                    gdicIconImage.Add(strResourceName.ToLower, oSkResourceManager.CreateBitmapSource("back_16px"))
                Case "back_32px"
                    Dim oResourceManager = New SkClasses.WPF.Design.ResourceManager
                    gdicIconImage.Add(strResourceName.ToLower, oSkResourceManager.CreateBitmapSource("back_32px"))
                ' Any name not listed above goes to the H2Classes library. This includes size
                ' variants missing from the lists, such as chohyo_64px_1, hyoushi_64px_3 and
                ' excel_64px_1.
                Case Else
                    ' Trace for "Chohyo_64px_1": no label matches "chohyo_64px_1", so this library
                    ' is asked with "Chohyo_64px_1", and its result is stored under
                    ' "chohyo_64px_1". An exception thrown here leaves the name uncached and is
                    ' handled by the Catch.
                    Dim oResourceManager = New H2Classes.WPF.Design.ResourceManager
                    ' The caller's original casing is passed to the library, while the cache
                    ' key is lower-cased. Whatever the first call for a name returns is then
                    ' served for every later casing of that name.
                    gdicIconImage.Add(strResourceName.ToLower, oResourceManager.CreateBitmapSource(strResourceName))
            End Select

            ' This second lookup, rather than returning the converted value directly, gives
            ' every branch one exit. An entry can hold Nothing if a library call in the
            ' foward/back or Case Else branches returned Nothing, because Add accepts Nothing
            ' as a value. In that case Nothing is returned here and also cached, so later
            ' calls return Nothing from the cache without asking the library again. The Else
            ' branch is reached only when a branch finished without adding an entry.
            If gdicIconImage.ContainsKey(strResourceName.ToLower) Then
                ' Returns the single cached object, so every caller asking for the same name
                ' shares one ImageSource.
                Return gdicIconImage.Item(strResourceName.ToLower)
            Else
                ' Each branch above either adds an entry for the lower-cased key or throws into
                ' the Catch. A new Case added without its Add would end here instead, and because
                ' nothing would be cached, it would run its branch again on every call.
                Return Nothing
            End If


        Catch ex As Exception
            ' A failure adds no cache entry, so the next call for the same name tries again.
            ' Both logs receive the same message as a warning with event id 1. This block
            ' writes to both fields, so it relies on both having been found by the
            ' constructor.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            ' Only ex.Message is written to either log, not the exception type or stack trace. The
            ' requested resource name is therefore not recorded unless the message text itself
            ' contains it.
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Callers cannot tell a failed lookup from a name that yielded no picture: both
            ' return Nothing.
            Return Nothing
        End Try

    End Function
End Class
