Namespace ViewModel
    ''' <summary>
    ''' ICommand that runs a delegate. CanExecuteChanged follows CommandManager.RequerySuggested, so
    ''' CommandManager.InvalidateRequerySuggested refreshes every command.
    ''' </summary>
    Public Class RelayCommand
        Implements ICommand

        ''' <summary>
        ''' Never Nothing, because every constructor ends in the (Action(Of Object), Predicate)
        ''' constructor, which throws on a missing delegate.
        ''' </summary>
        Private ReadOnly _execute As Action(Of Object)
        ''' <summary>
        ''' Nothing means CanExecute always returns True.
        ''' </summary>
        Private ReadOnly _canExecute As Predicate(Of Object)

        Public Sub New(execute As Action)
            Me.New(execute, Nothing)
        End Sub

        Public Sub New(execute As Action, canExecute As Func(Of Boolean))
            ' Wraps the parameterless delegates so that they ignore the command parameter. A
            ' missing canExecute stays Nothing rather than becoming a predicate, which CanExecute
            ' treats as always runnable.
            Me.New(Sub(p) execute(), If(canExecute Is Nothing, Nothing, New Predicate(Of Object)(Function(p) canExecute())))
        End Sub

        Public Sub New(execute As Action(Of Object))
            Me.New(execute, Nothing)
        End Sub

        Public Sub New(execute As Action(Of Object), canExecute As Predicate(Of Object))
            If execute Is Nothing Then Throw New ArgumentNullException(NameOf(execute))
            _execute = execute
            _canExecute = canExecute
        End Sub

        ''' <summary>
        ''' RaiseEvent is empty, so a new answer from canExecute reaches a bound control only when
        ''' WPF requeries or InvalidateRequerySuggested is called.
        ''' </summary>
        Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
            AddHandler(value As EventHandler)
                AddHandler CommandManager.RequerySuggested, value
            End AddHandler
            RemoveHandler(value As EventHandler)
                RemoveHandler CommandManager.RequerySuggested, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As EventArgs)
            End RaiseEvent
        End Event

        Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            Return _canExecute Is Nothing OrElse _canExecute(parameter)
        End Function

        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            ' Does not consult CanExecute. WPF controls check it first, but a direct call runs the
            ' delegate regardless.
            _execute(parameter)
        End Sub
    End Class
End Namespace
