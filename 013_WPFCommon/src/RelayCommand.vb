' Two ICommand adapters wrap delegates for WPF command bindings. RelayCommand runs a parameterless
' action, and RelayCommand2 passes the command parameter on to its action. Both decide enablement
' through a Func(Of Boolean) that never sees the parameter. Neither raises CanExecuteChanged on
' its own. Subscribers are forwarded to CommandManager.RequerySuggested, so CanExecute is
' re-queried whenever WPF's CommandManager suggests it.
Imports System.Windows.Input

Namespace WPFCommon
        Public Class RelayCommand
            Implements ICommand

            Private ReadOnly _methodToExecute As Action
            Private ReadOnly _canExecuteEvaluator As Func(Of Boolean)

            Public Sub New(ByVal methodToExecute As Action, _
                           ByVal canExecuteEvaluator As Func(Of Boolean))
                Me._methodToExecute = methodToExecute
                Me._canExecuteEvaluator = canExecuteEvaluator
            End Sub

            Public Sub New(ByVal methodToExecute As Action)
                ' With no evaluator given, the command is always enabled.
                Me.New(methodToExecute, Function() True)
            End Sub

            Public Custom Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
                AddHandler(ByVal value As EventHandler)
                    ' Because handlers are forwarded here, calling
                    ' CommandManager.InvalidateRequerySuggested is how code forces bound controls
                    ' to recheck CanExecute.
                    AddHandler CommandManager.RequerySuggested, value
                End AddHandler
                RemoveHandler(ByVal value As EventHandler)
                    RemoveHandler CommandManager.RequerySuggested, value
                End RemoveHandler
                RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
                End RaiseEvent
            End Event

            Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
                ' The evaluator is invoked without a null check, so it must not be Nothing.
                Return _canExecuteEvaluator.Invoke
            End Function
            Public Sub Execute(parameter As Object) Implements ICommand.Execute
                _methodToExecute.Invoke()
            End Sub
        End Class

    Public Class RelayCommand2
        Implements ICommand

        Private ReadOnly _methodToExecute As Action(Of Object)
        Private ReadOnly _canExecuteEvaluator As Func(Of Boolean)

        Public Sub New(ByVal methodToExecute As Action(Of Object), _
                       ByVal canExecuteEvaluator As Func(Of Boolean))
            Me._methodToExecute = methodToExecute
            Me._canExecuteEvaluator = canExecuteEvaluator
        End Sub

        Public Sub New(ByVal methodToExecute As Action(Of Object))
            ' Same default as RelayCommand: the command stays enabled unless an evaluator is
            ' supplied.
            Me.New(methodToExecute, Function() True)
        End Sub

        Public Custom Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
            AddHandler(ByVal value As EventHandler)
                AddHandler CommandManager.RequerySuggested, value
            End AddHandler
            RemoveHandler(ByVal value As EventHandler)
                RemoveHandler CommandManager.RequerySuggested, value
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            End RaiseEvent
        End Event

        Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            Return _canExecuteEvaluator.Invoke
        End Function
        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            ' The binding's CommandParameter reaches the action unchanged. It is Nothing when none
            ' is set.
            _methodToExecute.Invoke(parameter)
        End Sub
    End Class
End Namespace
