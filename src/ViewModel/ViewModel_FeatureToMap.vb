' Pairs a feature to be mapped with one candidate feature and the distance between them, exposing
' each as a bindable property that raises PropertyChanged when set. IsUseForMappingAlready has no
' storage of its own and reads and writes the flag on the candidate held in VM_Feature, so
' VM_Feature must be assigned before that property is touched.
Imports System.ComponentModel
Imports System.Windows

Namespace ViewModel
Public Class ViewModel_FeatureToMap
    Implements INotifyPropertyChanged

#Region " Constructor"

    Public Sub New()

    End Sub


    ''' <summary>
    ''' The second argument, not the first, becomes VM_Feature. The fields are assigned directly, so
    ''' no PropertyChanged is raised during construction.
    ''' </summary>
    Public Sub New(ByRef FeatureToBeMapped As ViewModel_Feature, ByRef MappedFeature As ViewModel_Feature, ByVal DistanceBetween As Double)

        Try
            ' initialize properties
            _VM_Feature = MappedFeature
            _VM_FeatureToBeMapped = FeatureToBeMapped
            _Distance = DistanceBetween

        Catch ex As Exception
            ' Any exception is shown to the user and swallowed, so the caller still receives an
            ' object.
            MessageBox.Show(ex.Message, "ViewModel_FeatureToMap - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub

#End Region

#Region " Properties"

    Protected _VM_FeatureToBeMapped As ViewModel_Feature
    Public Property VM_FeatureToBeMapped As ViewModel_Feature
        Get
            Return _VM_FeatureToBeMapped
        End Get
        Set(value As ViewModel_Feature)
            _VM_FeatureToBeMapped = value
            OnPropertyChanged("VM_FeatureToBeMapped")
        End Set
    End Property

    Protected _VM_Feature As ViewModel_Feature
    Public Property VM_Feature As ViewModel_Feature
        Get
            Return _VM_Feature
        End Get
        Set(value As ViewModel_Feature)
            _VM_Feature = value
            OnPropertyChanged("VM_Feature")
        End Set
    End Property


    Protected _Distance As Double
    Public Property Distance As Double
        Get
            Return _Distance
        End Get
        Set(value As Double)
            _Distance = value
            OnPropertyChanged("Distance")
        End Set
    End Property

    ''' <summary>
    ''' Because the flag lives on the shared candidate, every pair holding the same
    ''' ViewModel_Feature instance reads the same value, yet the change notification is raised only
    ''' by the pair whose setter ran.
    ''' </summary>
    Public Property IsUseForMappingAlready As Boolean
        Get
            Return VM_Feature.IsUseForMappingAlready
        End Get
        Set(value As Boolean)
            VM_Feature.IsUseForMappingAlready = value
            OnPropertyChanged("IsUseForMappingAlready")
        End Set
    End Property

#End Region

#Region " Implement INotifyPropertyChanged "

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The name passed must match the property name exactly, or bound views will not refresh.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region

End Class
End Namespace
