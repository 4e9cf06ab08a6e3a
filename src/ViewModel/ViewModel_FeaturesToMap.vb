' Holds candidate pairings for features and a ListCollectionView over itself. The view hides pairs
' whose candidate is already used for mapping or already present in PP, and sorts the rest by
' ascending Distance, so the first item of the view is the nearest candidate still available.
' Nothing here assigns VM_ClosestFeature.
Imports System.ComponentModel
Imports Common.MTObservableCollection
Imports System.Windows.Data
Imports System.Windows

Namespace ViewModel
Public Class ViewModel_FeaturesToMap
    Inherits MTObservableCollection(Of ViewModel_FeatureToMap)

#Region " Constructor"

    Public Sub New()

        Try
            ' declare and define collectionView with list of Features available for mapping
            _CollectionView_AvailableFeaturesForMapping = New ListCollectionView(Me)

            ' filter -> only those which are not already mapped
            _CollectionView_AvailableFeaturesForMapping.Filter = AddressOf FeatureAvailableForMapping

            ' sort the view by distance (Ascending!)
            _CollectionView_AvailableFeaturesForMapping.SortDescriptions.Add(New System.ComponentModel.SortDescription("Distance", ListSortDirection.Ascending))

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ViewModel_FeaturesToMap - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub

#End Region

#Region " Properties "

    Protected _VM_ClosestFeature As ViewModel_FeatureToMap
    Public Property VM_ClosestFeature As ViewModel_FeatureToMap
        Get
            Return _VM_ClosestFeature
        End Get
        Set(value As ViewModel_FeatureToMap)
            _VM_ClosestFeature = value
            OnPropertyChanged(New PropertyChangedEventArgs("VM_ClosestFeature"))
        End Set
    End Property

    Protected _CollectionView_AvailableFeaturesForMapping As ListCollectionView
    Public Property CollectionView_AvailableFeaturesForMapping As ListCollectionView
        Get
            Return _CollectionView_AvailableFeaturesForMapping
        End Get
        Set(value As ListCollectionView)
            _CollectionView_AvailableFeaturesForMapping = value
            OnPropertyChanged(New PropertyChangedEventArgs("CollectionView_AvailableFeaturesForMapping"))
        End Set
    End Property

#End Region

#Region " Methods"

    ''' <summary>
    ''' The view calls this for each item and keeps the item only when both flags are False. For
    ''' example, a pair with IsUseForMappingAlready False and IsAlreadyPresentInPP True returns
    ''' False and is hidden. Changing a flag on an item already in the view does not re-run the
    ''' filter by itself. The view applies it again on Refresh or when items are added.
    ''' </summary>
    Public Function FeatureAvailableForMapping(ByVal de As Object) As Boolean
        Dim EvaluationResult As Boolean = False
        Dim tmpViewModel_FeatureToMap As ViewModel_FeatureToMap = TryCast(de, ViewModel_FeatureToMap)

        If tmpViewModel_FeatureToMap.IsUseForMappingAlready = False AndAlso tmpViewModel_FeatureToMap.VM_Feature.IsAlreadyPresentInPP = False Then
            EvaluationResult = True
        End If

        Return EvaluationResult
    End Function

#End Region

End Class
End Namespace
