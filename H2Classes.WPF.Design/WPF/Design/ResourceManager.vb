Imports System.Reflection

Namespace H2Classes.WPF.Design

    ''' <summary>
    ''' The images of the H2 design library by name (see SkClasses.WPF.Design.ResourceManager), from its Images/ folder:
    ''' among them "SplashScreen_17", "StartUp_Menu_19" … of the program kinds 17 and 19, which 005's ResourceManager
    ''' hands on here (its Case Else).
    ''' </summary>
    Public Class ResourceManager
        Inherits SkClasses.WPF.Design.ResourceManager

        Protected Overrides ReadOnly Property ResourceAssembly As Assembly
            Get
                Return GetType(ResourceManager).Assembly
            End Get
        End Property

    End Class

End Namespace
