' Gives view models one PropertyChanged event and an overridable method that raises it for the
' named property.
Imports System.ComponentModel

<Serializable>
Public Class ViewModel_Base : Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub RaisePropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
