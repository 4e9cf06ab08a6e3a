' Holds the state of the structure-mapping pane, which pairs features found in the measurement
' program (PP) with features read from a SOL file. The class is an observable collection of
' ViewModel_Feature and implements IAvalonPane, so a docking layout can host it as a pane. The
' constructor stores the workspace, creates three ViewModel_Mappen objects and then calls
' UpdateViewPresenters. That method builds three filtered views over the workspace's VM_Features:
' PP-only features, SOL-only features, and features that are fully mapped and marked to write. Two
' finder methods search the SOL-only view for partners of a PP feature, one by Messpunktnummer and
' one by distance between theoretical centers with the same KNr. Mark commands set
' IsMarkedForMapping on PP features, and three completion flags combine into IsMappingCompleted.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports PCDLRN
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports GalraTix.CModule_WAi
Imports GalraTix.CModule_PCDLRN
Imports Common.Math.WAI
Imports Common.Math

Namespace ViewModel

    ''' <summary>
    ''' ineits class to store a items in ListCollection view
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Partial Public Class ViewModel_MapStructure
        Inherits Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature)
        Implements AvalonDock.Presentation.ViewModel.IAvalonPane

#Region "ClassName"
        'Classname
        Const ConstClassName = "ViewModel_MapStructure"
#End Region

#Region "P R O P E R T I E S"
        ''' <summary>
        ''' P R O P E R T I E S 
        ''' </summary>
        ''' <remarks></remarks>

        ''' <summary>
        ''' Workspacepräsenter
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _VM_Workspace As ViewModel_Workspace
        ''' <summary>
        ''' ref. on Workspace presenter
        ''' </summary>
        ''' <remarks></remarks>
        Public Property VM_Workspace() As ViewModel_Workspace
            Get
                Return _VM_Workspace
            End Get

            Set(value As ViewModel_Workspace)
                ' VM_Features, the Mappen view models, the title and the label texts all read
                ' through this reference, so it has to be set before any of them is used; the
                ' constructor assigns it first.
                _VM_Workspace = value
                OnPropertyChanged(New PropertyChangedEventArgs("VM_Workspace"))
            End Set
        End Property

        ''' <summary>
        ''' Ref. on SDKs Featurecollection
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property VM_Features() As ViewModel_Features
            Get
                ' Passes straight through to the workspace, so a Nothing VM_Workspace makes this
                ' getter throw. UpdateViewPresenters gives this collection to all three views as
                ' their source, so the views keep the instance that was present when they were
                ' built, even if the workspace later replaces it.
                Return VM_Workspace.VM_Features
            End Get
        End Property


        ''' <summary>
        ''' Collectionview for features, only present in PP => Mapping of PP features to SOL features
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CollectionView_FeaturesOnlyInPP As ICollectionView
        ''' <summary>
        ''' Holds the view that UpdateViewPresenters builds with the filter
        ''' IsFeatureOnlyPresentInPP. Command_MarkAll and Command_UnmarkAll enumerate this view, so
        ''' they act only on the features it currently shows. Assigning a new view raises the
        ''' change, so bound lists rebind to it.
        ''' </summary>
        Public Property CollectionView_FeaturesOnlyInPP() As ICollectionView
            Get
                Return _CollectionView_FeaturesOnlyInPP
            End Get
            Set(ByVal value As ICollectionView)
                _CollectionView_FeaturesOnlyInPP = value
                OnPropertyChanged(New PropertyChangedEventArgs("CollectionView_FeaturesOnlyInPP"))
            End Set
        End Property

        ''' <summary>
        ''' Collectionview for features, only present in SOL
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CollectionView_FeaturesOnlyInSOL As ICollectionView
        ''' <summary>
        ''' Both finder methods enumerate this view as their pool of candidates, so its filter
        ''' decides which SOL features can ever be proposed as partners of a PP feature.
        ''' </summary>
        Public Property CollectionView_FeaturesOnlyInSOL() As ICollectionView
            Get
                Return _CollectionView_FeaturesOnlyInSOL
            End Get
            Set(ByVal value As ICollectionView)
                _CollectionView_FeaturesOnlyInSOL = value
                OnPropertyChanged(New PropertyChangedEventArgs("CollectionView_FeaturesOnlyInSOL"))
            End Set
        End Property

        ''' <summary>
        ''' Collectionview for marked, mapped features
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CollectionView_MarkedMappedFeatures As ICollectionView
        ''' <summary>
        ''' Built by UpdateViewPresenters with the filter IsMappedFeatureMarked;
        ''' ListCollectionView_MarkedMappedFeatures exposes the same view under its concrete type.
        ''' </summary>
        Public Property CollectionView_MarkedMappedFeatures() As ICollectionView
            Get
                Return _CollectionView_MarkedMappedFeatures
            End Get
            Set(ByVal value As ICollectionView)
                _CollectionView_MarkedMappedFeatures = value
                OnPropertyChanged(New PropertyChangedEventArgs("CollectionView_MarkedMappedFeatures"))
            End Set
        End Property

        ''' <summary>
        ''' Listcollectionview for datagrid items 
        ''' </summary>
        ''' <remarks></remarks>
        <NonSerialized()>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _ListCollectionView_MarkedMappedFeatures As ListCollectionView
        Public Property ListCollectionView_MarkedMappedFeatures() As ListCollectionView
            Get
                ' Returns the marked-mapped view cast to ListCollectionView, or Nothing when that
                ' view is of another type. UpdateViewPresenters always creates a
                ' ListCollectionView, so after construction this getter gives back the same object
                ' as CollectionView_MarkedMappedFeatures.
                Return TryCast(Me.CollectionView_MarkedMappedFeatures, ListCollectionView)
            End Get

            Set(value As ListCollectionView)
                _ListCollectionView_MarkedMappedFeatures = value
                OnPropertyChanged(New PropertyChangedEventArgs("ListCollectionView_MarkedMappedFeatures"))
            End Set
        End Property

        ''' <summary>
        ''' counter for mapped and marked features
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _Counter_MappedAndMarked As Integer = 0
        Public Property Counter_MappedAndMarked() As Integer
            Get
                Return _Counter_MappedAndMarked
            End Get
            Set(ByVal value As Integer)
                _Counter_MappedAndMarked = value
                OnPropertyChanged(New PropertyChangedEventArgs("Counter_MappedAndMarked"))
            End Set
        End Property

        ''' <summary>
        ''' index of currently selected object in collectionview
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _SelectedIndex As Integer
        Public Property SelectedIndex() As Integer
            Get
                Return _SelectedIndex
            End Get

            Set(value As Integer)
                _SelectedIndex = value
                OnPropertyChanged(New PropertyChangedEventArgs("SelectedIndex"))
            End Set
        End Property

        ''' <summary>
        ''' Selected item 
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _SelectedItem As ViewModel_Feature
        ''' <summary>
        ''' The SelectedIndex and SelectedItem setters do not update each other, so each holds
        ''' whatever a binding last wrote to it.
        ''' </summary>
        Public Property SelectedItem() As ViewModel_Feature
            Get
                Return _SelectedItem
            End Get

            Set(value As ViewModel_Feature)
                _SelectedItem = value
                OnPropertyChanged(New PropertyChangedEventArgs("SelectedItem"))
            End Set
        End Property

        ''' <summary>
        ''' Collection for selected features in listctontrols
        ''' </summary>
        ''' <remarks></remarks>
        Protected _SelectedFeatures As New Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature)
        ''' <summary>
        ''' The instance is created together with the object, and the property has no setter, so
        ''' bindings always see the same collection; only its contents change.
        ''' </summary>
        Public ReadOnly Property SelectedFeatures() As Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature)
            Get
                Return _SelectedFeatures
            End Get

        End Property

        ''' <summary>
        ''' SelectedFeatures
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _SelectedItems_OnlyPPFeatures As IList
        ''' <summary>
        ''' Holds an IList handed over from the view. Command_MarkSelected and
        ''' Command_UnMarkSelected enumerate it and cast each element to ViewModel_Feature, so it
        ''' must contain only features. It is Nothing until something assigns it.
        ''' </summary>
        Public Property SelectedItems_OnlyPPFeatures() As IList
            Get
                Return _SelectedItems_OnlyPPFeatures
            End Get

            Set(value As IList)
                _SelectedItems_OnlyPPFeatures = value
                OnPropertyChanged(New PropertyChangedEventArgs("SelectedItems_OnlyPPFeatures"))
            End Set
        End Property

        ''' <summary>
        ''' true, if all mappings are completed
        ''' if one of the properties below is set to true, value for this property is checked;
        ''' if one is set to false, it is false
        ''' </summary>
        ''' <remarks></remarks>
        Protected _IsMappingCompleted As Boolean
        ''' <summary>
        ''' The three part-flag setters below write this value. Assigning it directly bypasses their
        ''' rule that it becomes True only when all three part flags are True.
        ''' </summary>
        Public Property IsMappingCompleted() As Boolean
            Get
                Return _IsMappingCompleted
            End Get
            Set(ByVal value As Boolean)
                _IsMappingCompleted = value
                OnPropertyChanged(New PropertyChangedEventArgs("IsMappingCompleted"))
            End Set
        End Property

        ''' <summary>
        ''' true, if all SNR Mappings are completed
        ''' </summary>
        ''' <remarks></remarks>
        Protected _IsSNRMappingCompleted As Boolean = False
        Public Property IsSNRMappingCompleted() As Boolean
            Get
                Return _IsSNRMappingCompleted
            End Get
            Set(ByVal value As Boolean)
                ' The field is stored before the recheck because CheckIf_IsMappingCompleted reads
                ' the three flags through their getters. Only True triggers the recheck. Setting
                ' False also sets IsMappingCompleted to False.
                _IsSNRMappingCompleted = value
                If value = True Then
                    ' Example: Region and Bereich are already True, so setting SNR to True makes
                    ' CheckIf_IsMappingCompleted return True and IsMappingCompleted becomes True.
                    ' If Bereich were still False, IsMappingCompleted would stay False.
                    IsMappingCompleted = CheckIf_IsMappingCompleted()
                Else
                    IsMappingCompleted = False
                End If
                ' This flag's change is raised after IsMappingCompleted has been updated, so a
                ' listener reacting to it already sees the new combined flag.
                OnPropertyChanged(New PropertyChangedEventArgs("IsSNRMappingCompleted"))
            End Set
        End Property

        ''' <summary>
        ''' true, if all mappings of Regions are completed
        ''' </summary>
        ''' <remarks></remarks>
        Protected _IsRegionMappingCompleted As Boolean = False
        Public Property IsRegionMappingCompleted() As Boolean
            Get
                Return _IsRegionMappingCompleted
            End Get
            Set(ByVal value As Boolean)
                ' Same order and rule as IsSNRMappingCompleted: store first, recheck on True,
                ' False clears IsMappingCompleted.
                _IsRegionMappingCompleted = value
                If value = True Then
                    IsMappingCompleted = CheckIf_IsMappingCompleted()
                Else
                    IsMappingCompleted = False
                End If
                ' Raised after IsMappingCompleted for the same reason as in IsSNRMappingCompleted.
                OnPropertyChanged(New PropertyChangedEventArgs("IsRegionMappingCompleted"))
            End Set
        End Property

        ''' <summary>
        ''' true, if all mappings of Bereiche are completed
        ''' </summary>
        ''' <remarks></remarks>
        Protected _IsBereichMappingCompleted As Boolean = False
        Public Property IsBereichMappingCompleted() As Boolean
            Get
                Return _IsBereichMappingCompleted
            End Get
            Set(ByVal value As Boolean)
                ' Same order and rule as IsSNRMappingCompleted: store first, recheck on True,
                ' False clears IsMappingCompleted.
                _IsBereichMappingCompleted = value
                If value = True Then
                    IsMappingCompleted = CheckIf_IsMappingCompleted()
                Else
                    IsMappingCompleted = False
                End If
                OnPropertyChanged(New PropertyChangedEventArgs("IsBereichMappingCompleted"))
            End Set
        End Property

        ''' <summary>
        ''' Ref. to expression viewmodel for mapping of SNRs
        ''' </summary>
        ''' <remarks></remarks>
        <NonSerialized()>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _VM_SNRMappen As ViewModel_Mappen
        ''' <summary>
        ''' Binary serialization skips NonSerialized fields and does not run the constructor, so
        ''' after deserialization these three references are Nothing until they are reassigned.
        ''' CheckIf_IsSNRMappingCompleted enumerates this object and expects ViewModel_IDMappen
        ''' elements.
        ''' </summary>
        Public Property VM_SNRMappen() As ViewModel_Mappen
            Get
                Return _VM_SNRMappen
            End Get

            Set(value As ViewModel_Mappen)
                _VM_SNRMappen = value
                OnPropertyChanged(New PropertyChangedEventArgs("VM_SNRMappen"))
            End Set
        End Property

        ''' <summary>
        ''' Ref. to expression viewmodel for mapping of Regions
        ''' </summary>
        ''' <remarks></remarks>
        <NonSerialized()>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _VM_RegionMappen As ViewModel_Mappen
        Public Property VM_RegionMappen() As ViewModel_Mappen
            Get
                Return _VM_RegionMappen
            End Get

            Set(value As ViewModel_Mappen)
                _VM_RegionMappen = value
                OnPropertyChanged(New PropertyChangedEventArgs("VM_RegionMappen"))
            End Set
        End Property

        ''' <summary>
        ''' Ref. to expression viewmodel for mapping of Bereiche
        ''' </summary>
        ''' <remarks></remarks>
        <NonSerialized()>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _VM_BereichMappen As ViewModel_Mappen
        Public Property VM_BereichMappen() As ViewModel_Mappen
            Get
                Return _VM_BereichMappen
            End Get

            Set(value As ViewModel_Mappen)
                _VM_BereichMappen = value
                OnPropertyChanged(New PropertyChangedEventArgs("VM_BereichMappen"))
            End Set
        End Property


        ''' <summary>
        ''' List of SNRs found in SOL file
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _SNRListSOL As List(Of String)
        ''' <summary>
        ''' The constructor creates this list empty, so callers can add to it without a Nothing
        ''' check. Replacing the list raises the change; adding to or removing from a List(Of
        ''' String) raises nothing.
        ''' </summary>
        Public Property SNRListSOL() As List(Of String)
            Get
                Return _SNRListSOL
            End Get

            Set(value As List(Of String))
                _SNRListSOL = value
                OnPropertyChanged(New PropertyChangedEventArgs("SNRListSOL"))
            End Set
        End Property


        ''' <summary>
        ''' List of Regions found in SOL file
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _RegionListSOL As List(Of String)
        Public Property RegionListSOL() As List(Of String)
            Get
                Return _RegionListSOL
            End Get

            Set(value As List(Of String))
                _RegionListSOL = value
                OnPropertyChanged(New PropertyChangedEventArgs("RegionListSOL"))
            End Set
        End Property

        ''' <summary>
        ''' List of Bereiche found in SOL file
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _BereichListSOL As List(Of String)
        Public Property BereichListSOL() As List(Of String)
            Get
                Return _BereichListSOL
            End Get

            Set(value As List(Of String))
                _BereichListSOL = value
                OnPropertyChanged(New PropertyChangedEventArgs("BereichListSOL"))
            End Set
        End Property

        ''' <summary>
        ''' Label Membername
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Label_ElementInMessprogramm_Content() As String
            Get
                ' Read_ResX is called on every get with the workspace's current language, so the
                ' text follows the setting whenever a binding reads it again. The getter reads the
                ' field directly, so the workspace must already be set.
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Label_ElementInMessprogramm.Content")
            End Get
        End Property
        Public ReadOnly Property Label_ElementInSOLDatei_Content() As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Label_ElementInSOLDatei.Content")
            End Get
        End Property
        Public ReadOnly Property Label_Abstand_Content() As String
            Get
                ' Appends a colon to the localized text, so the resource entry holds only the bare
                ' word.
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Label_Abstand_Content.Content") & ":"
            End Get
        End Property

#End Region

#Region " M E T H O D S"
        ''' <summary>
        ''' M E T H O D S 
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub UpdateViewPresenters()

            ' Used as the caption of the warning box when building a view fails.
            Dim StrFunktionsname As String = String.Format("{0} - {1}", ConstClassName, "UpdateViewPresenters")
            Try
                ' All three views share VM_Features as their source, but each keeps its own
                ' filter, sort and current item. ListCollectionView applies its filter when the
                ' source collection changes or Refresh is called, not when a feature's flags
                ' change. A feature whose flags change therefore needs a Refresh before it moves
                ' between views.
                CollectionView_FeaturesOnlyInPP = New ListCollectionView(VM_Features) With
                                    {
                                        .Filter = New Predicate(Of Object)(AddressOf IsFeatureOnlyPresentInPP)
                                    }

                ' The SOL filter is the negation of the PP filter, so each feature appears in
                ' exactly one of these two views.
                CollectionView_FeaturesOnlyInSOL = New ListCollectionView(VM_Features) With
                                    {
                                        .Filter = New Predicate(Of Object)(AddressOf IsFeatureOnlyPresentInSOL)
                                    }

                ' This filter tests IsMappedFully and IsMarkedToWrite. The mark commands below set
                ' a different flag, IsMarkedForMapping.
                CollectionView_MarkedMappedFeatures = New ListCollectionView(VM_Features) With
                                    {
                                        .Filter = New Predicate(Of Object)(AddressOf IsMappedFeatureMarked)
                                    }


            Catch ex As Exception
                ' A failure is shown as a warning and is not rethrown. Views not yet assigned keep
                ' their previous value, which is Nothing on the first call from the constructor.
                MessageBox.Show(ex.Message, StrFunktionsname, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

        End Sub

        ''' <summary>
        ''' Checks if a feature is only present in PP
        ''' </summary>
        ''' <param name="de"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsFeatureOnlyPresentInPP(ByVal de As Object) As Boolean
            ' Predicate of the PP-only view. It returns the feature's
            ' IsFoundInPPButNotPresentInSOL flag unchanged, and the argument is cast with TryCast
            ' to ViewModel_Feature.
            Dim Modyfied As Boolean = False

            Dim VM_Feature As ViewModel_Feature = TryCast(de, ViewModel_Feature)
            If VM_Feature.IsFoundInPPButNotPresentInSOL Then
                Modyfied = True
            End If
            Return Modyfied
        End Function

        ''' <summary>
        ''' Checks if a feature is only present in SOL
        ''' </summary>
        ''' <param name="de"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsFeatureOnlyPresentInSOL(ByVal de As Object) As Boolean
            Dim Modyfied As Boolean = False

            Dim VM_Feature As ViewModel_Feature = TryCast(de, ViewModel_Feature)
            ' Negated flag: every feature whose IsFoundInPPButNotPresentInSOL is False is accepted
            ' here, whether or not it came from a SOL file.
            If Not VM_Feature.IsFoundInPPButNotPresentInSOL Then
                Modyfied = True
            End If
            Return Modyfied
        End Function

        ''' <summary>
        ''' Checks if a feature is mapped fully and marked to write
        ''' </summary>
        ''' <param name="de"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsMappedFeatureMarked(ByVal de As Object) As Boolean
            Dim Modyfied As Boolean = False

            Dim VM_Feature As ViewModel_Feature = TryCast(de, ViewModel_Feature)
            ' Both flags must be True. Example: a feature that is mapped fully but not marked to
            ' write gives False and stays out of the marked view.
            If VM_Feature.IsMappedFully = True AndAlso VM_Feature.IsMarkedToWrite Then
                Modyfied = True
            End If
            Return Modyfied
        End Function

        ''' <summary>
        ''' Returns true if all features are mapped
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckIf_IsSNRMappingCompleted() As Boolean

            ' An empty mapping collection yields True, because the loop has nothing to reject. The
            ' first unmapped entry returns False at once, without looking at the rest. Each
            ' element is converted to ViewModel_IDMappen, so an element of another type throws
            ' InvalidCastException.
            Dim bCheck As Boolean = False

            For Each mapObj As ViewModel_IDMappen In VM_SNRMappen
                If mapObj.IsMapped = False Then
                    bCheck = False
                    Return bCheck
                End If
            Next

            bCheck = True

            Return bCheck
        End Function

        ''' <summary>
        ''' Returns true if all features are mapped
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckIf_IsRegionMappingCompleted() As Boolean

            Dim bCheck As Boolean = False

            ' Same rule as CheckIf_IsSNRMappingCompleted: True when empty, False at the first
            ' unmapped entry, here applied to VM_RegionMappen.
            For Each mapObj As ViewModel_IDMappen In VM_RegionMappen
                If mapObj.IsMapped = False Then
                    bCheck = False
                    Return bCheck
                End If
            Next

            bCheck = True

            Return bCheck
        End Function

        ''' <summary>
        ''' Returns true if all features are mapped
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckIf_IsBereichMappingCompleted() As Boolean

            Dim bCheck As Boolean = False

            ' Same rule again, applied to VM_BereichMappen.
            For Each mapObj As ViewModel_IDMappen In VM_BereichMappen
                If mapObj.IsMapped = False Then
                    bCheck = False
                    Return bCheck
                End If
            Next

            bCheck = True

            Return bCheck
        End Function

        ''' <summary>
        ''' Returns true if all features are mapped
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckIf_IsMappingCompleted() As Boolean

            ' Reads the three stored flags, not the Mappen collections, and does not call the
            ' three CheckIf_Is...MappingCompleted functions. The flags must therefore be set from
            ' those results before this check says anything about the mappings themselves.
            Dim bCheck As Boolean = False

            If Me.IsSNRMappingCompleted AndAlso
                Me.IsRegionMappingCompleted AndAlso
                Me.IsBereichMappingCompleted Then

                bCheck = True
            End If

            Return bCheck
        End Function

        ''' <summary>
        ''' Returns feature in SOL which can be mapped to feature in PP (same messpunktnummer)
        ''' </summary>
        ''' <param name="VM_FeaturePP"></param>
        ''' <param name="IDToCompare"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Find_FeatureInSOL_ByPunktnummer(ByVal VM_FeaturePP As ViewModel_Feature,
                                                        ByVal IDToCompare As String) As ViewModel_FeaturesToMap

            ' The result is created before the Try, so a failure inside the loop returns the list
            ' with whatever matches were added before it.
            Dim VM_FeaturesToMap_New As New ViewModel_FeaturesToMap()

            Try
                ' -1 means no distance has been recorded yet. Distances are lengths and never
                ' negative, so the first match always takes the slot.
                Dim SmallestDist As Double = -1
                Dim VM_FeatureToMap_Smallest As ViewModel_FeatureToMap = Nothing

                ' The passed IDToCompare is replaced here by the PP feature's own Messpunktnummer,
                ' so the value of the argument does not affect the search.
                IDToCompare = VM_FeaturePP.IXVIVANMessFeature.Adresse.Messpunktnummer

                For Each VM_FeatureSOL As ViewModel_Feature In CollectionView_FeaturesOnlyInSOL
                    ' String.Equals compares ordinally and is case sensitive. Two Nothing numbers
                    ' compare equal, so SOL features without a Messpunktnummer match a PP feature
                    ' that also has none.
                    If String.Equals(VM_FeatureSOL.IXVIVANMessFeature.Adresse.Messpunktnummer, _
                                     IDToCompare) Then

                        Dim vektor3d_delta As New Common.Math.WAI.Vektor3
                        ' Distance between the two Center points, taken as the length of their
                        ' difference vector.
                        Dim Distanz As Double = (VM_FeatureSOL.Center - VM_FeaturePP.Center).Lenght

                        ' Strict less-than keeps the first of several equal distances. With
                        ' matches at 5, 3 and 3, the closest is the first 3.
                        If Distanz < SmallestDist OrElse SmallestDist = -1 Then
                            SmallestDist = Distanz
                            VM_FeatureToMap_Smallest = New ViewModel_FeatureToMap(VM_FeaturePP,
                                                                              VM_FeatureSOL,
                                                                              Distanz)

                        End If

                        ' Every match is added, including the closest, so the list holds all
                        ' candidates. VM_ClosestFeature is a separate object with the same content
                        ' as one of them.
                        VM_FeaturesToMap_New.Add(New ViewModel_FeatureToMap(VM_FeaturePP,
                                                                            VM_FeatureSOL,
                                                                            Distanz))

                    End If
                Next

                ' With no match, VM_ClosestFeature keeps the value the new ViewModel_FeaturesToMap
                ' gave it.
                If VM_FeatureToMap_Smallest IsNot Nothing Then
                    VM_FeaturesToMap_New.VM_ClosestFeature = VM_FeatureToMap_Smallest
                End If

            Catch ex As Exception
                ' The PP feature's ID is appended to the message, so the warning shows which
                ' feature failed.
                MessageBox.Show(ex.Message & Constants.vbCrLf & Constants.vbCrLf & VM_FeaturePP.ID,
                               "ViewModel_MapStructure - Find_FeatureInSOL_ByPunktnummer()",
                               MessageBoxButton.OK, MessageBoxImage.Warning)

            End Try

            Return VM_FeaturesToMap_New
        End Function

        ''' <summary>
        ''' Returns the closest feature in SOL (by coordinates, same KNr) which can be mapped to feature in PP
        ''' </summary>
        ''' <param name="VM_FeaturePP"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Find_ClosestFeatureInSOL_ByKoordinaten(ByRef VM_FeaturePP As ViewModel_Feature) As ViewModel_FeatureToMap

            ' Stays Nothing unless the loop completes, so an exception gives the caller Nothing. A
            ' run that finds no candidate instead returns the placeholder with Distance 99999.
            Dim VM_FeaturesToMap_founded As ViewModel_FeatureToMap = Nothing

            Try
                Dim VM_FeatureToMap_Closest As New ViewModel_FeatureToMap()
                ' 99999 is the starting threshold. A SOL feature is only taken when its distance
                ' is at most the current best, so nothing farther than 99999 units is ever chosen.
                VM_FeatureToMap_Closest.Distance = 99999

                ' The Parent of the PP feature's PCDLRN command is the Commands collection
                ' searched below for an existing command with the SOL feature's ID.
                Dim Commands As Commands = VM_FeaturePP.PCDCmd.Parent

                For Each VM_Feature_SOL As ViewModel_Feature In CollectionView_FeaturesOnlyInSOL

                    Dim Vektor3dDelta As Common.Math.WAI.Vektor3
                    Dim Distanz As Double

                    ' Reference point on the PP side. It starts as the PP feature's CenterTheo,
                    ' and the branch below overwrites it with TheoFeatureCenterPP before any
                    ' comparison is made.
                    Dim Center_Feature_SOL As Common.Math.WAI.Point = VM_FeaturePP.IXVIVANMessFeature.Feature.CenterTheo

                    ' When the PP feature has no TheoFeatureCenterPP, no SOL feature is compared
                    ' at all, and the placeholder with Distance 99999 is returned.
                    If VM_FeaturePP.TheoFeatureCenterPP IsNot Nothing Then
                        Center_Feature_SOL = VM_FeaturePP.TheoFeatureCenterPP

                        Vektor3dDelta = VM_Feature_SOL.IXVIVANMessFeature.Feature.CenterTheo - Center_Feature_SOL
                        Distanz = Vektor3dDelta.Lenght

                        ' Less-than-or-equal lets a later SOL feature at the same distance replace
                        ' an earlier one, which is the opposite tie rule to
                        ' Find_FeatureInSOL_ByPunktnummer. Example: two qualifying features at
                        ' distance 4 select the second.
                        If Distanz <= VM_FeatureToMap_Closest.Distance Then
                            'check if there is already a command for this feature
                            If Commands.Item(VM_Feature_SOL.ID) Is Nothing Then
                                ' The KNr must also match exactly. The distance test comes first,
                                ' but the threshold is lowered only when this test and the command
                                ' test also pass, so a nearer SOL feature that is rejected does
                                ' not shut out farther ones.
                                If String.Equals(VM_Feature_SOL.KNr, VM_FeaturePP.KNr) Then

                                VM_FeatureToMap_Closest = New ViewModel_FeatureToMap(VM_FeaturePP,
                                                                              VM_Feature_SOL,
                                                                              Distanz)
                                End If
                            End If
                        End If
                    End If
                Next

                VM_FeaturesToMap_founded = VM_FeatureToMap_Closest

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ViewModel_MapStructure - Find_ClosestFeatureInSOL_ByKoordinaten()",
                                MessageBoxButton.OK, MessageBoxImage.Warning)

            End Try


            Return VM_FeaturesToMap_founded
        End Function

#End Region


#Region " C O M M A N D S "

        ''' <summary>
        ''' Each command is created on first read and cached in its field, so every binding shares
        ''' one instance.
        ''' </summary>
        Private _Command_MarkAll As RelayCommand
        ''' <summary>
        ''' Marks all mapped items in datagrid, unmarks the others
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Command_MarkAll() As RelayCommand
            Get
                If _Command_MarkAll Is Nothing Then
                    _Command_MarkAll = New RelayCommand(Sub(a)
                                                            ' Sets each PP-only feature's mark to its
                                                            ' IsMappedFully value: mapped features become marked
                                                            ' and all others unmarked. It acts on what the view
                                                            ' currently shows, so features filtered out are left
                                                            ' untouched.
                                                            For Each VM_Feature As ViewModel_Feature In CollectionView_FeaturesOnlyInPP
                                                                If VM_Feature.IsMappedFully Then
                                                                    VM_Feature.IsMarkedForMapping = True
                                                                Else
                                                                    VM_Feature.IsMarkedForMapping = False
                                                                End If
                                                            Next
                                                        End Sub,
                                                        Function(a) True)
                End If
                Return _Command_MarkAll
            End Get
        End Property

        Private _Command_UnmarkAll As RelayCommand
        ''' <summary>
        ''' Unmarks all Items in datagrid
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Command_UnmarkAll() As RelayCommand
            Get
                If _Command_UnmarkAll Is Nothing Then
                    _Command_UnmarkAll = New RelayCommand(Sub(a)
                                                              For Each VM_Feature As ViewModel_Feature In CollectionView_FeaturesOnlyInPP
                                                                  ' Clears the mark on every feature in the PP-only
                                                                  ' view; features outside the view keep their mark.
                                                                  VM_Feature.IsMarkedForMapping = False
                                                              Next
                                                          End Sub,
                                                          Function(a) True)
                End If
                Return _Command_UnmarkAll
            End Get
        End Property

        Private _Command_MarkSelected As RelayCommand
        ''' <summary>
        ''' Marks selected mapped Items in datagrid
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Command_MarkSelected() As RelayCommand
            Get
                If _Command_MarkSelected Is Nothing Then
                    _Command_MarkSelected = New RelayCommand(Sub(a)
                                                                 Try
                                                                     ' Trace.Write sends the command name to the attached
                                                                     ' trace listeners, if any.
                                                                     Trace.Write("Command_MarkSelected")
                                                                     ' The grid's selection, as UserControl_StrukturMappen
                                                                     ' hands it on. Selected features that are not fully
                                                                     ' mapped keep their current mark rather than being
                                                                     ' cleared.
                                                                     Dim SelectedList As IList = SelectedItems_OnlyPPFeatures
                                                                     For Each VM_Feature As ViewModel_Feature In SelectedList
                                                                         If VM_Feature.IsMappedFully Then
                                                                             VM_Feature.IsMarkedForMapping = True
                                                                         End If
                                                                     Next
                                                                 Catch ex As Exception
                                                                     GenericExeptionMessage(ex, "Command_MarkSelected")
                                                                 End Try
                                                             End Sub,
                                                             Function(a)
                                                                 ' CanExecute always returns True after writing an
                                                                 ' empty trace entry, so the command stays enabled
                                                                 ' with nothing selected. A Nothing selection then
                                                                 ' throws inside the Try and is reported through
                                                                 ' GenericExeptionMessage.
                                                                 Trace.Write("")
                                                                 Return True
                                                             End Function)
                End If
                Return _Command_MarkSelected
            End Get
        End Property

        Private _Command_UnMarkSelected As RelayCommand
        ''' <summary>
        ''' Unmarks selected Items in datagrid
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Command_UnMarkSelected() As RelayCommand
            Get
                If _Command_UnMarkSelected Is Nothing Then
                    _Command_UnMarkSelected = New RelayCommand(Sub(a)
                                                                   Try
                                                                       Trace.Write("Command_UnMarkSelected")
                                                                       ' Unlike marking, unmarking ignores IsMappedFully
                                                                       ' and clears every selected feature. A Nothing list
                                                                       ' throws inside the Try and is passed to
                                                                       ' GenericExeptionMessage.
                                                                       For Each VM_Feature As ViewModel_Feature In SelectedItems_OnlyPPFeatures
                                                                           VM_Feature.IsMarkedForMapping = False
                                                                       Next
                                                                   Catch ex As Exception
                                                                       GenericExeptionMessage(ex, "Command_UnMarkSelected")
                                                                   End Try
                                                               End Sub,
                                                               Function(a) True)
                End If
                Return _Command_UnMarkSelected
            End Get
        End Property


        Private _Command_OpenSOLFile As RelayCommand
        ''' <summary>
        ''' XmlIgnore excludes this command from XML serialization of the view model.
        ''' </summary>
        <XmlIgnore()>
        Public ReadOnly Property Command_OpenSOLFile() As RelayCommand
            Get
                If _Command_OpenSOLFile Is Nothing Then
                    ' Both delegates forward to the private methods below, and CanExecute always
                    ' returns True.
                    _Command_OpenSOLFile = New RelayCommand(Sub(a) OnClickExecute_OpenSOLFile(),
                                                            Function(a) Me.OnClickCanExecute_OpenSOLFile())
                End If
                Return _Command_OpenSOLFile
            End Get
        End Property

        Private Function OnClickCanExecute_OpenSOLFile() As Boolean
            Trace.Write("")
            Return True
        End Function

        Private Sub OnClickExecute_OpenSOLFile()
            Try
                ' Writes a trace entry, and the Try passes any exception to GenericExeptionMessage
                ' together with the method name.
                Trace.Write("OnClickExecute_OpenSOLFile")

            Catch ex As Exception
                GenericExeptionMessage(ex, "OnClickExecute_OpenSOLFile")
            End Try

        End Sub


#Region " I A v a l o n P a n e "
        ''' <summary>
        ''' ContentId, IconSource and IsActive are auto-properties and raise no change notification,
        ''' unlike the pane properties below. The constructor assigns IconSource.
        ''' </summary>
        Public Property ContentId As String Implements AvalonDock.Presentation.ViewModel.IAvalonPane.ContentId

        Public Property IconSource As ImageSource Implements AvalonDock.Presentation.ViewModel.IAvalonPane.IconSource

        Public Property IsActive As Boolean Implements AvalonDock.Presentation.ViewModel.IAvalonPane.IsActive

        Protected _IsSelected As Boolean
        Public Property IsSelected As Boolean Implements AvalonDock.Presentation.ViewModel.IAvalonPane.IsSelected
            Get
                Return _IsSelected
            End Get
            Set(value As Boolean)
                _IsSelected = value

                OnPropertyChanged(New PropertyChangedEventArgs("IsSelected"))
            End Set
        End Property
        ''' <summary>
        ''' Default caption. The constructor replaces it with the localized StrukturMappen title,
        ''' provided construction reaches that step.
        ''' </summary>
        Protected _Title As String = "IXVIVANMessSettings"
        Public Property Title As String Implements AvalonDock.Presentation.ViewModel.IAvalonPane.Title
            Get
                Return _Title
            End Get
            Set(value As String)
                _Title = value

                OnPropertyChanged(New PropertyChangedEventArgs("Title"))
            End Set
        End Property

        ''' <summary>
        ''' Defaults: CanClose starts False and IsVisible starts True. Each setter raises its own
        ''' change notification.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _CanClose As Boolean = False
        Public Property CanClose As Boolean Implements AvalonDock.Presentation.ViewModel.IAvalonPane.CanClose
            Get
                Return _CanClose
            End Get
            Set(value As Boolean)
                _CanClose = value

                OnPropertyChanged(New PropertyChangedEventArgs("CanClose"))
            End Set
        End Property

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IsVisible As Boolean = True
        Public Property IsVisible As Boolean Implements AvalonDock.Presentation.ViewModel.IAvalonPane.IsVisible
            Get
                Return _IsVisible
            End Get
            Set(value As Boolean)
                _IsVisible = value

                OnPropertyChanged(New PropertyChangedEventArgs("IsVisible"))
            End Set
        End Property

#End Region

#End Region


#Region " S u b  N e w "

        ''' <summary>
        ''' The workspace must be usable here, because its Localize and VM_Features members are read
        ''' during construction. The parameter is never reassigned, so passing it ByRef has no
        ''' effect on the caller's variable.
        ''' </summary>
        Public Sub New(ByRef _WorkspacePresenter As ViewModel_Workspace)
            Dim Methodname As String = String.Format("{0} - Sub New()", ConstClassName)

            Try
                ' Set first, because the Mappen view models, the title and the views built in
                ' UpdateViewPresenters all read the workspace.
                VM_Workspace = _WorkspacePresenter

                ' Three separate ViewModel_Mappen objects, one each for SNR, Region and Bereich
                ' mapping, all bound to the same workspace.
                VM_SNRMappen = New ViewModel_Mappen(VM_Workspace)
                VM_RegionMappen = New ViewModel_Mappen(VM_Workspace)
                VM_BereichMappen = New ViewModel_Mappen(VM_Workspace)

                SNRListSOL = New List(Of String)
                RegionListSOL = New List(Of String)
                BereichListSOL = New List(Of String)

                Title = VM_Workspace.Localize.DocumentTitle.StrukturMappen
                ' The pack URI must resolve to a resource in the GalraTix assembly. If it does
                ' not, the constructor throws here and UpdateViewPresenters is not reached.
                IconSource = New BitmapImage(New Uri("pack://application:,,,/GalraTix;component/Images/Mappen.png"))

                ' Runs last, after the workspace is set, because the three views take VM_Features
                ' from it.
                Me.UpdateViewPresenters()
            Catch ex As Exception
                ' Any failure is shown and swallowed, so the object still exists but may lack the
                ' members that were to be assigned after the failing step.
                MessageBox.Show(ex.Message, Methodname, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Six theme names, numbered 0 to 5 in declaration order because no values are given.
    ''' </summary>
    Public Enum ENUM_AVALONTHEME
        AERO
        VS2010
        METRO
        EXPRESSION_DARK
        EXPRESSION_LIGHT
        GENERICTHEME
    End Enum

End Namespace
