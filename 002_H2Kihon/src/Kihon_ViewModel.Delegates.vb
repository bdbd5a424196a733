' Adds to the partial Kihon_ViewModel, which implements IDisposable, one nested delegate type with
' no parameters; this part holds no state or other behavior.
Imports System.Text.Encoding
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Media3D
Imports GrapeCity.Windows.SpreadGrid
Imports H2.PDFConv
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports Microsoft.Office.Interop
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports RibbonControlsLibrary.Ribbon
Imports SkClasses
Imports SkClasses.Model
Imports SkClasses.Protection
Imports SkClasses.Service
Imports SkClasses.View
Imports SkClasses.ViewModel
Imports ユーティリティクラス

Partial Public Class Kihon_ViewModel
    Implements IDisposable

#Region "Property"

    ''' <summary>
    ''' Any method matching 設定内容更新EventHandler receives no arguments and returns nothing.
    ''' </summary>
    Friend Delegate Sub 設定内容更新EventHandler()

#End Region

#Region "terget"

#End Region

End Class
