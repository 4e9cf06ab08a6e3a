' Supplies change notification to derived view models, whose setters call OnPropertyChanged with a
' property's name to raise PropertyChanged.
Imports Xceed.Wpf.AvalonDock.Layout

Namespace ViewModel
    Public Class ViewModel_AvalonBase
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The name must match the property exactly for bindings to refresh.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class
End Namespace
