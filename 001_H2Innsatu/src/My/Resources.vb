Namespace My.Resources
    ''' <summary>
    ''' The part's icon bitmaps (My.Resources.Excel_16px_1 …) that ResourceManager turns into ribbon images. The art
    ''' of the first commit is missing, so each is a blank (transparent) bitmap of the size its name gives.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        ''' <summary>
        ''' Builds a fresh square bitmap intSize pixels on each side in the default 32 bpp ARGB
        ''' format, so Blank(32) gives 32 × 32 = 1024 pixels, 4096 bytes of pixel data. A size of
        ''' zero or less makes the Bitmap constructor throw ArgumentException; every caller here
        ''' passes 16, 32 or 64.
        ''' </summary>
        Private Function Blank(ByVal intSize As Integer) As Global.System.Drawing.Bitmap
            ' Nothing caches the result: each call, and so each read of any property below,
            ' allocates a new GDI+ bitmap that the reader owns and should dispose. Two reads of
            ' the same property give two distinct objects, never equal by reference.
            Return New Global.System.Drawing.Bitmap(intSize, intSize)
        End Function

        ''' <summary>
        ''' Every 16 px property calls Blank(16), so each gives 16 × 16 = 256 pixels; a suffix such
        ''' as _1, _2 or _3 only tells apart images of the same size and does not change the result.
        ''' </summary>
        Friend ReadOnly Property Chohyo_16px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Chohyo_16px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Chohyo_16px_3 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        ''' <summary>
        ''' Chohyo has _1 to _3 at 16 and 32 px but only _2 and _3 at 64 px, so a name such as
        ''' Chohyo_64px_1 matches no property here.
        ''' </summary>
        Friend ReadOnly Property Chohyo_32px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property Chohyo_32px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property Chohyo_32px_3 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        ''' <summary>
        ''' Blank(64) is the largest size in this module: 64 × 64 = 4096 pixels, 16384 bytes at four
        ''' bytes per pixel.
        ''' </summary>
        Friend ReadOnly Property Chohyo_64px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(64)
            End Get
        End Property
        Friend ReadOnly Property Chohyo_64px_3 As Global.System.Drawing.Bitmap
            Get
                Return Blank(64)
            End Get
        End Property
        ''' <summary>
        ''' Excel has only _1 and _2, at 16 and 32 px, and no 64 px image.
        ''' </summary>
        Friend ReadOnly Property Excel_16px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Excel_16px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Excel_32px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property Excel_32px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        ''' <summary>
        ''' Hyoushi, Kousyubetu and UchiwakeHyo are the only families here with an unsuffixed name
        ''' at each size. They are also the only ones whose unsuffixed 32 px name fits a name built
        ''' as MyImageConverter builds it, the kind followed by "_32px", for example Hyoushi_32px.
        ''' </summary>
        Friend ReadOnly Property Hyoushi_16px As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Hyoushi_16px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Hyoushi_16px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Hyoushi_16px_3 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Hyoushi_32px As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property Hyoushi_32px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property Hyoushi_32px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property Hyoushi_32px_3 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        ''' <summary>
        ''' Hyoushi has _1 to _3 at 16 and 32 px but stops at _2 at 64 px.
        ''' </summary>
        Friend ReadOnly Property Hyoushi_64px As Global.System.Drawing.Bitmap
            Get
                Return Blank(64)
            End Get
        End Property
        Friend ReadOnly Property Hyoushi_64px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(64)
            End Get
        End Property
        Friend ReadOnly Property Hyoushi_64px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(64)
            End Get
        End Property
        ''' <summary>
        ''' Kousyubetu repeats the Hyoushi pattern name for name: unsuffixed plus _1 to _3 at 16 and
        ''' 32 px, unsuffixed plus _1 and _2 at 64 px.
        ''' </summary>
        Friend ReadOnly Property Kousyubetu_16px As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Kousyubetu_16px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Kousyubetu_16px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Kousyubetu_16px_3 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Kousyubetu_32px As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property Kousyubetu_32px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property Kousyubetu_32px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property Kousyubetu_32px_3 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property Kousyubetu_64px As Global.System.Drawing.Bitmap
            Get
                Return Blank(64)
            End Get
        End Property
        Friend ReadOnly Property Kousyubetu_64px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(64)
            End Get
        End Property
        Friend ReadOnly Property Kousyubetu_64px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(64)
            End Get
        End Property
        ''' <summary>
        ''' Pdf, like Excel and Printer, has _1 and _2 at 16 and 32 px only.
        ''' </summary>
        Friend ReadOnly Property Pdf_16px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Pdf_16px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Pdf_32px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property Pdf_32px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        ''' <summary>
        ''' Preview is spelled with a capital P at 16 px, while the 32 px pair at the end of the
        ''' module is spelled preview. Visual Basic source treats both spellings alike, but a lookup
        ''' by string through reflection matches the declared spelling unless it is told to ignore
        ''' case.
        ''' </summary>
        Friend ReadOnly Property Preview_16px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Preview_16px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Printer_16px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Printer_16px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property Printer_32px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property Printer_32px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        ''' <summary>
        ''' UchiwakeHyo follows the same sizes and suffixes as Hyoushi and Kousyubetu.
        ''' </summary>
        Friend ReadOnly Property UchiwakeHyo_16px As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property UchiwakeHyo_16px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property UchiwakeHyo_16px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property UchiwakeHyo_16px_3 As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property UchiwakeHyo_32px As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property UchiwakeHyo_32px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property UchiwakeHyo_32px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property UchiwakeHyo_32px_3 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        ''' <summary>
        ''' As with every 64 px property here, the result is Blank(64), so UchiwakeHyo_64px and its
        ''' _1 and _2 variants differ only in name.
        ''' </summary>
        Friend ReadOnly Property UchiwakeHyo_64px As Global.System.Drawing.Bitmap
            Get
                Return Blank(64)
            End Get
        End Property
        Friend ReadOnly Property UchiwakeHyo_64px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(64)
            End Get
        End Property
        Friend ReadOnly Property UchiwakeHyo_64px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(64)
            End Get
        End Property
        ''' <summary>
        ''' preview_32px_1 and _2 complete the preview family at 32 px; no 64 px preview image is
        ''' declared, and, as for every property, reading either one builds a new bitmap.
        ''' </summary>
        Friend ReadOnly Property preview_32px_1 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
        Friend ReadOnly Property preview_32px_2 As Global.System.Drawing.Bitmap
            Get
                Return Blank(32)
            End Get
        End Property
    End Module
End Namespace
