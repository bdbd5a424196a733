Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.9.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\ct\作業\Ct作業.mdb;Password=YOUR_PASSWORD;Us"& _ 
            "er ID=CTﾕｰｻﾞｰ;Jet OLEDB:System database=c:\ct\sys\ctsys.mdw;Jet OLEDB:Database Pass"& _ 
            "word=YOUR_DATABASE_PASSWORD")>  _
        Public ReadOnly Property Ct作業ConnectionString() As String
            Get
                Return CType(Me("Ct作業ConnectionString"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\ct\sys\ctsys.mdb;Password=YOUR_PASSWORD;Use"& _ 
            "r ID=CTﾕｰｻﾞｰ;Jet OLEDB:System database=c:\ct\sys\ctsys.mdw;Jet OLEDB:Database Passwo"& _ 
            "rd=YOUR_DATABASE_PASSWORD")>  _
        Public ReadOnly Property ctsysConnectionString() As String
            Get
                Return CType(Me("ctsysConnectionString"),String)
            End Get
        End Property
    End Class
End Namespace
