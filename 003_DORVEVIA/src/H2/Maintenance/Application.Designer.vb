Option Strict On
Option Explicit On


Namespace H2.Maintenance

    Partial Public Class Application

        Friend ReadOnly Property Info() As Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
            <Global.System.Diagnostics.DebuggerHiddenAttribute()> _
            Get
                Return New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Global.System.Reflection.Assembly.GetExecutingAssembly)
            End Get
        End Property
    End Class
End Namespace
