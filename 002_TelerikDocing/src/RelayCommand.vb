' ICommand that runs a parameterless Action, with its enabled state held in IsEnabled, which
' starts False.
Imports System.Windows.Input

Public Class RelayCommand
    Implements ICommand
    Private ReadOnly _handler As Action
    Private _isEnabled As Boolean
    Public Event CanExecuteChanged As EventHandler _
        Implements System.Windows.Input.ICommand.CanExecuteChanged
    Public Sub New(handler As Action)
        _handler = handler
    End Sub
    Public Property IsEnabled As Boolean
        Get
            Return _isEnabled
        End Get
        Set(value As Boolean)
            ' Raising the event only on a real change keeps bound controls from re-querying
            ' CanExecute needlessly.
            If value <> _isEnabled Then
                _isEnabled = value
                RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property
    Public Function CanExecute(parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        Return IsEnabled
    End Function
    Public Sub Execute(parameter As Object) Implements System.Windows.Input.ICommand.Execute
        ' The command parameter is ignored, and IsEnabled is not checked here.
        _handler()
    End Sub
End Class
