' Ribbon command that always reports itself executable and runs AutocadCommands.PlotManCmd;
' CanExecuteChanged is never raised by this class.
Imports System.Windows.Input

Friend Class PlotManCommandHandler
    Implements ICommand

    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        AutocadCommands.PlotManCmd()
    End Sub

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function
End Class
