Imports System.ComponentModel
Imports System.Windows

Namespace ViewModel
 ''' <summary>
 ''' Wraps a ViewModel_Feature for binding, keeping its own dimension view models and reporting
 ''' their changes through PropertyChanged.
 ''' </summary>
 Public Class ViewModel_FeatureInPP
  Implements INotifyPropertyChanged

  Private _VM_Feature As ViewModel_Feature
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _VM_Dimensions As ViewModel_DimensionsClass
  <DebuggerBrowsable(DebuggerBrowsableState.Never)>
  Protected _VM_DistanceDimensions As ViewModel_DistanceDimensionsClass = New ViewModel_DistanceDimensionsClass
#Region "Communication"
  Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  ''' <summary>
  ''' The name passed in must match the property name exactly, or bound views will not refresh.
  ''' </summary>
  Protected Overridable Sub OnPropertyChanged(propertyName As String)
   RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
  End Sub
#End Region

  Sub New(_ViewModel_Feature As ViewModel_Feature)
   Try
    ' Must be set first, because Me is handed to the dimensions object and the feature should
    ' already be in place.
    VM_Feature = _ViewModel_Feature
    _VM_Dimensions = New ViewModel_DimensionsClass(Me)
   Catch ex As Exception
    ' Any error is shown to the user and then swallowed, so the object can still be created with
    ' _VM_Dimensions left as Nothing.
    MessageBox.Show(ex.Message, "ViewModel_FeatureInPP - New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
   End Try
  End Sub

#Region "Refs"
  Public Property VM_Feature As ViewModel_Feature
   Get
    Return _VM_Feature
   End Get
   Set(value As ViewModel_Feature)
    ' Reassigning the feature raises no change notification, so bindings to PPFeature or
    ' VM_LocationDimensions are not told about it.
    _VM_Feature = value
   End Set
  End Property

  Public ReadOnly Property PPFeature As GalraTix.IXVIVANMessData.FeatureData
   Get
    Return VM_Feature.PPFeature
   End Get
  End Property

#End Region

#Region "Properties"
  Public Property VM_Dimensions As ViewModel_DimensionsClass
   Get
    Return _VM_Dimensions
   End Get
   Set(value As ViewModel_DimensionsClass)
    _VM_Dimensions = value
    ' Raised after the field is assigned, so handlers that read the property get the new value.
    OnPropertyChanged("VM_Dimensions")
   End Set
  End Property

  Public Property VM_DistanceDimensions As ViewModel_DistanceDimensionsClass
   Get
    Return _VM_DistanceDimensions
   End Get
   Set(value As ViewModel_DistanceDimensionsClass)
    _VM_DistanceDimensions = value
    OnPropertyChanged("VM_DistanceDimensions")
   End Set
  End Property

  Public Property VM_LocationDimensions As LocationDimensionsClass
   Get
    ' No backing field here: the value is stored on the feature data and shared with every holder
    ' of that feature.
    Return VM_Feature.PPFeature.LocationDimensions
   End Get
   Set(value As LocationDimensionsClass)
    VM_Feature.PPFeature.LocationDimensions = value
    ' Only this object's listeners are notified, even though the value is written to the shared
    ' feature data.
    OnPropertyChanged("VM_LocationDimensions")
   End Set
  End Property

#End Region

 End Class
End Namespace
