' Stand-in for the maker's Common.MTObservableCollection: an ObservableCollection whose change
' notices reach the UI dispatcher when the change is made on a worker thread.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Windows.Threading

Namespace Common.MTObservableCollection

    Public Class MTObservableCollection(Of T)
        Inherits ObservableCollection(Of T)

        Private ReadOnly _Dispatcher As Dispatcher

        Public Sub New()
            ' The application's (UI) dispatcher, also for a collection made on a worker thread.
            Try
                _Dispatcher = ApplicationDispatcher()
            Catch ex As Exception
                ' No WPF application here (e.g. a test): notices are raised in place.
            End Try
        End Sub

        Private Shared Function ApplicationDispatcher() As Dispatcher
            Dim app = System.Windows.Application.Current
            Return If(app Is Nothing, Nothing, app.Dispatcher)
        End Function

        Private Sub Raise(action As Action)
            If _Dispatcher Is Nothing OrElse _Dispatcher.CheckAccess() OrElse _Dispatcher.HasShutdownStarted Then
                action()
            Else
                InvokeOnDispatcher(action)
            End If
        End Sub

        Private Sub InvokeOnDispatcher(action As Action)
            _Dispatcher.Invoke(action)
        End Sub

        Protected Overrides Sub OnCollectionChanged(e As NotifyCollectionChangedEventArgs)
            Raise(Sub() MyBase.OnCollectionChanged(e))
        End Sub

        Protected Overrides Sub OnPropertyChanged(e As PropertyChangedEventArgs)
            Raise(Sub() MyBase.OnPropertyChanged(e))
        End Sub
    End Class

End Namespace
