Imports System.Reflection

Namespace H2Classes.WPF.Design

    ''' <summary>The images of the H2 design library by name (see SkClasses.WPF.Design.ResourceManager).</summary>
    Public Class ResourceManager
        Inherits SkClasses.WPF.Design.ResourceManager

        Protected Overrides ReadOnly Property ResourceAssembly As Assembly
            Get
                Return GetType(ResourceManager).Assembly
            End Get
        End Property

    End Class

End Namespace
