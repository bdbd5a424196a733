Option Strict Off
Imports System.Windows.Threading
Imports H2.Innsatu.MainWindow
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Excel
Imports GrapeCity.Windows.SpreadGrid.Input
Imports Microsoft.SqlServer.Server
Imports SkClasses.WPF.Common01.DataGrid
Imports SkClasses.WPF.LoadProcess
Imports FarPoint.Win
Imports FarPoint.Excel
Imports GrapeCity.Windows.SpreadGrid.ExcelFile
Imports System.Windows.Markup

Partial Public Class H2_Insatu
    Inherits System.Windows.Window


End Class
