' Part of the GrapeCity SpreadGrid stand-in: a command that runs an action with its parameter.
Namespace GrapeCity.Windows.SpreadGrid

    Friend Class GridCommand
        Implements ICommand

        Private ReadOnly _run As Action(Of Object)

        Public Sub New(run As Action(Of Object))
            _run = run
        End Sub

        Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

        Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            Return True
        End Function

        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            _run(parameter)
        End Sub

    End Class

End Namespace
