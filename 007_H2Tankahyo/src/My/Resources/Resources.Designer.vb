Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  細かく型指定されたリソース検索用のクラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("H2.Tankahyo.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  すべてについて、現在のスレッドの CurrentUICulture プロパティをオーバーライドします
        '''  現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  A_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property A_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  A_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property A_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  B_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property B_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("B_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  B_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property B_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("B_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  BS_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property BS_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BS_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  BS_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property BS_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BS_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  C_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property C_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("C_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  C_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property C_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("C_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Chohyo_16px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Chohyo_16px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chohyo_16px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Chohyo_16px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Chohyo_16px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chohyo_16px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Chohyo_16px_3 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Chohyo_16px_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chohyo_16px_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Chohyo_32px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Chohyo_32px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chohyo_32px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Chohyo_32px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Chohyo_32px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chohyo_32px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Chohyo_32px_3 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Chohyo_32px_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chohyo_32px_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Chohyo_64px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Chohyo_64px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chohyo_64px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Chohyo_64px_3 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Chohyo_64px_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chohyo_64px_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  D_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property D_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  D_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property D_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  E_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property E_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  E_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property E_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("E_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Excel_16px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Excel_16px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Excel_16px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Excel_16px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Excel_16px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Excel_16px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Excel_32px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Excel_32px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Excel_32px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Excel_32px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Excel_32px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Excel_32px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  H_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property H_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("H_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  H_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property H_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("H_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Hyoushi_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Hyoushi_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hyoushi_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Hyoushi_16px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Hyoushi_16px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hyoushi_16px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Hyoushi_16px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Hyoushi_16px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hyoushi_16px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Hyoushi_16px_3 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Hyoushi_16px_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hyoushi_16px_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Hyoushi_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Hyoushi_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hyoushi_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Hyoushi_32px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Hyoushi_32px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hyoushi_32px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Hyoushi_32px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Hyoushi_32px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hyoushi_32px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Hyoushi_32px_3 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Hyoushi_32px_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hyoushi_32px_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Hyoushi_64px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Hyoushi_64px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hyoushi_64px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Hyoushi_64px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Hyoushi_64px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hyoushi_64px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Hyoushi_64px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Hyoushi_64px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hyoushi_64px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  I_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property I_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  I_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property I_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  J_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property J_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("J_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  J_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property J_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("J_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Kousyubetu_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Kousyubetu_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kousyubetu_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Kousyubetu_16px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Kousyubetu_16px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kousyubetu_16px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Kousyubetu_16px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Kousyubetu_16px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kousyubetu_16px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Kousyubetu_16px_3 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Kousyubetu_16px_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kousyubetu_16px_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Kousyubetu_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Kousyubetu_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kousyubetu_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Kousyubetu_32px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Kousyubetu_32px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kousyubetu_32px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Kousyubetu_32px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Kousyubetu_32px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kousyubetu_32px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Kousyubetu_32px_3 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Kousyubetu_32px_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kousyubetu_32px_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Kousyubetu_64px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Kousyubetu_64px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kousyubetu_64px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Kousyubetu_64px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Kousyubetu_64px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kousyubetu_64px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Kousyubetu_64px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Kousyubetu_64px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kousyubetu_64px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Pdf_16px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Pdf_16px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pdf_16px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Pdf_16px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Pdf_16px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pdf_16px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Pdf_32px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Pdf_32px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pdf_32px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Pdf_32px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Pdf_32px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pdf_32px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Preview_16px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Preview_16px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Preview_16px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Preview_16px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Preview_16px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Preview_16px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  preview_32px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property preview_32px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("preview_32px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  preview_32px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property preview_32px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("preview_32px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Printer_16px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Printer_16px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Printer_16px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Printer_16px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Printer_16px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Printer_16px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Printer_32px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Printer_32px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Printer_32px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Printer_32px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property Printer_32px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Printer_32px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  UchiwakeHyo_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property UchiwakeHyo_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UchiwakeHyo_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  UchiwakeHyo_16px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property UchiwakeHyo_16px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UchiwakeHyo_16px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  UchiwakeHyo_16px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property UchiwakeHyo_16px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UchiwakeHyo_16px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  UchiwakeHyo_16px_3 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property UchiwakeHyo_16px_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UchiwakeHyo_16px_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  UchiwakeHyo_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property UchiwakeHyo_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UchiwakeHyo_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  UchiwakeHyo_32px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property UchiwakeHyo_32px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UchiwakeHyo_32px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  UchiwakeHyo_32px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property UchiwakeHyo_32px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UchiwakeHyo_32px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  UchiwakeHyo_32px_3 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property UchiwakeHyo_32px_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UchiwakeHyo_32px_3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  UchiwakeHyo_64px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property UchiwakeHyo_64px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UchiwakeHyo_64px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  UchiwakeHyo_64px_1 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property UchiwakeHyo_64px_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UchiwakeHyo_64px_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  UchiwakeHyo_64px_2 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property UchiwakeHyo_64px_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UchiwakeHyo_64px_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  W_16px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property W_16px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("W_16px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  W_32px に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property W_32px() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("W_32px", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  施工パッケージ用語の説明 に類似した型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property 施工パッケージ用語の説明() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("施工パッケージ用語の説明", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
