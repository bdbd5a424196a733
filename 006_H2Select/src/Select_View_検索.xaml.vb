' Window code-behind that reads shared application state and loggers from the application's
' property bag as the window object is built. When the window loads, it creates a master-search
' view model and asks it to fetch its items source.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Threading
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.Model.CalcModel
Imports H2Classes.ViewModel
Imports H2Classes.ViewModel.F_規格等__参照_P
Imports H2Classes.ViewModel.H2CalcModel
Imports H2Classes.ViewModel.H2NRTableVews
Imports SkClasses.Common.SkLog
Imports SkClasses.Model

Public Class Select_View_検索

    ''' <summary>
    ''' TryCast gives Nothing if the "variable" entry is missing or of another type, so that entry
    ''' must be stored before this window is constructed.
    ''' </summary>
    Protected Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)

    ''' <summary>
    ''' The "eventlog" and "filelog" entries follow the same rule and become Nothing under the same
    ''' conditions.
    ''' </summary>
    Protected myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Protected myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Dim viewModel = New ViewModel_マスター検索()
        viewModel.getItemsSource()
    End Sub

    Private Sub Button_検索_Click(sender As Object, e As RoutedEventArgs) Handles Button_検索.Click

    End Sub


    Private Sub Button_DataSet検索_Click(sender As Object, e As RoutedEventArgs) Handles Button_DataSet検索.Click

    End Sub

    Private Sub TextBox1_KeyDown(sender As Object, e As Input.KeyEventArgs)
        Select Case e.Key

        End Select
    End Sub


    Private Sub Button_DB検索_Click(sender As Object, e As RoutedEventArgs)

    End Sub

End Class
