' Holds the feature rows shown in a docked grid pane, each a ViewModel_Feature wrapped around one
' IXVIVANMessElement, and offers sorted, grouped and selection-filtered views of those rows. Two
' ListCollectionView objects sit over the same rows: CollectionView_Features carries the sort and
' grouping chosen through SelectedFilter or SelectedFilterItem, and
' CollectionView_SelectedFeatures lets through only rows whose own selection flag is set. The mark
' commands walk these views and set each row's IsMarkedToWrite flag, several of them based on
' status flags that FindByID writes when it matches a part-program ID to a row. Settings, file
' paths and localized texts are read through the workspace view model given to the constructor, so
' it must be stored before any of them is used. Property notices go out on the base collection's
' event; those sent through On_PropertyChanged also fire the shadowing PropertyChanged event.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Imports Common
Imports Common.ProcessIPDFile
Imports Xceed.Wpf.AvalonDock.Layout
Imports Xceed.Wpf.Toolkit.PropertyGrid.Attributes
Imports AvalonDock.Presentation

Namespace ViewModel

    ''' ---------------------------------------------------------------------------------------
    ''' <class>ViewModel_Features</class>
    ''' <summary>
    ''' Features are corecolectionf objects, to present features on a datagrid
    '''   
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------

    Public Class ViewModel_Features
        Inherits Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature)
        Implements AvalonDock.Presentation.ViewModel.IAvalonPane

#Region "Members private, const etc."

        ''' <summary>
        ''' Used once, by the single-argument constructor, to turn the pane icon's pack URI into an
        ''' ImageSource; TryCast there leaves IconSource as Nothing if the converted object is not
        ''' an ImageSource.
        ''' </summary>
        Private ReadOnly ISC As ImageSourceConverter = New ImageSourceConverter()
        ' Reference to the PD.

        Protected WorkspacePresenter As ViewModel_Workspace

        ''' <summary>
        ''' Prefix for message-box captions built with String.Format, producing captions of the form
        ''' ViewModel_Features - UpdateFilterOnFeaturesCollection.
        ''' </summary>
        Private Const ConstClassName As String = "ViewModel_Features"

#End Region

#Region "Constructor ViewModel_Features"

        ''' ---------------------------------------------------------------------------------------
        ''' <summary>
        '''     ViewModel_Features constructors
        ''' </summary>
        ''' ---------------------------------------------------------------------------------------
        Public Sub New()

        End Sub

        ''' ---------------------------------------------------------------------------------------
        ''' <summary>
        '''     creates a new instance of ViewModel_Features.
        ''' </summary>
        ''' <param name="_WorkspacePresenter"> Passing the presenter </param>
        ''' <remarks></remarks>
        ''' ---------------------------------------------------------------------------------------
        Public Sub New(ByVal _WorkspacePresenter As ViewModel_Workspace)

            ' The presenter has to be stored first because Localize, VM_Settings and every
            ' following step read through it; a Nothing argument makes the next step throw a
            ' NullReferenceException out of the constructor.
            WorkspacePresenter = _WorkspacePresenter
            ' Title goes through On_PropertyChanged, so both the shadowing event and the base
            ' collection's notice fire, although no handler can be attached yet at this point.
            Me.Title = Me.Localize.DocumentTitle.Features
            Me.IconSource = TryCast(ISC.ConvertFromInvariantString("pack://application:,,,/Images/SOL.png"), ImageSource)
            ' Restores the last grouping choice from the index saved in My.Settings; the setter
            ' writes that index back and saves the settings again. CollectionView_Features is
            ' still Nothing here, so the setter applies no sort or grouping at this point.
            Me.SelectedFilter = SeletetedFilterSource.Item(My.Settings.SelectedFilter)
            Me.SettingsPresenter = WorkspacePresenter.VM_Settings
            Me.IXVIVANMessSettings = WorkspacePresenter.VM_Settings.IXVIVANMessSettings
            ' SettingsPresenter must already be assigned, because this setter writes the value
            ' back into it before calling UpdateFilterOnFeaturesCollection, which leaves the view
            ' untouched while CollectionView_Features is still Nothing.
            SelectedFilterItem = SettingsPresenter.SelectedFilterItem
            ' Assigned through the backing field, so no CollectionView_Features notice is raised,
            ' while the next step goes through the property and does raise one. Both views wrap
            ' this same collection, so added or removed rows appear in each, but sorting one does
            ' not reorder the other.
            _CollectionView_Features = New ListCollectionView(Me)
            Me.CollectionView_SelectedFeatures = New ListCollectionView(Me)
            ' The filter is only re-run when the view refreshes; SelectedFeatures forces that
            ' refresh on each read, so a later change to a row's selection flag is picked up
            ' there.
            Me.CollectionView_SelectedFeatures.Filter = AddressOf IsSelectedFilter
            ' VM_ActivePartProgram and VM_RecentSOLfile only hand on the workspace's file rows, so
            ' the workspace's notices for them are passed on.
            AddHandler WorkspacePresenter.PropertyChanged, Sub(sender, e) If e.PropertyName = "VM_ActivePartProgram" OrElse e.PropertyName = "VM_RecentSOLfile" Then OnPropertyChanged(New PropertyChangedEventArgs(e.PropertyName))

        End Sub

        ''' ---------------------------------------------------------------------------------------
        ''' <summary>
        '''      a new instance of ViewModel_Features.
        ''' </summary>
        ''' <param name="IXVIVANMessFeatures"></param>
        ''' <remarks></remarks>
        ''' ---------------------------------------------------------------------------------------
        Public Sub New(ByVal IXVIVANMessFeatures As Common.MTObservableCollection.MTObservableCollection(Of IXVIVANMessData.IXVIVANMessElement), ByRef VM_Workspace As ViewModel_Workspace)

            ' This overload sets neither SettingsPresenter, IXVIVANMessSettings nor the
            ' collection views. Members that use them, such as SelectedFilterItem and the mark
            ' commands, need an instance made by the other constructor.
            WorkspacePresenter = VM_Workspace

            ' Each element gets its own ViewModel_Feature holding a reference to the workspace;
            ' Add goes through the InsertItem override, so one InsertItem notice is raised per
            ' element, and an empty source leaves the collection empty.
            For Each _IXVIVANMessFeature As IXVIVANMessData.IXVIVANMessElement In IXVIVANMessFeatures
                Me.Add(New ViewModel_Feature(_IXVIVANMessFeature, WorkspacePresenter))
            Next

            ' A fixed English title, unlike the localized title the single-argument constructor
            ' sets; Title and CanClose both go through On_PropertyChanged.
            Me.Title = "Features"
            CanClose = False

        End Sub

#End Region

#Region "Events, Properties"

        ''' <summary>
        ''' Every insert, whether made by Add or Insert, raises a property notice named InsertItem
        ''' after the base collection has stored the row. A failure in the base insert or in a
        ''' change handler is shown in a message box and swallowed, so the caller gets no exception
        ''' and the row may be missing.
        ''' </summary>
        Protected Overrides Sub InsertItem(index As Integer, item As ViewModel_Feature)
            Try
                MyBase.InsertItem(index, item)
                MyBase.OnPropertyChanged(New PropertyChangedEventArgs("InsertItem"))

            Catch ex As Exception
                MessageBox.Show(ex.GetBaseException().Message)
            End Try
        End Sub


        ''' <summary>
        ''' This property and the next two are read from the workspace on every access. The
        ''' constructor's handler forwards notices only for VM_RecentSOLfile and
        ''' VM_ActivePartProgram, so a binding to RecentSOLfileFileInfo is not told when the
        ''' workspace value changes.
        ''' </summary>
        Public ReadOnly Property RecentSOLfileFileInfo As IO.FileInfo
            Get
                Return WorkspacePresenter.RecentSOLfileFileInfo
            End Get
        End Property

        Public ReadOnly Property VM_RecentSOLfile As ViewModel_FileInfo
            Get
                Return WorkspacePresenter.VM_RecentSOLfile
            End Get
        End Property

        Public ReadOnly Property VM_ActivePartProgram As ViewModel_FileInfo
            Get
                Return WorkspacePresenter.VM_ActivePartProgram
            End Get
        End Property


        ''' <summary>
        ''' Assigned only by the single-argument constructor; the SelectedFilterItem setter writes
        ''' every new value through it, so the grouping choice is kept in the shared settings
        ''' object.
        ''' </summary>
        Private ReadOnly SettingsPresenter As ViewModel_Settings

        Private ReadOnly IXVIVANMessSettings As IXVIVANMessProperties.IXVIVANMessProperties

        Public Property Features_Dictionary As New System.Collections.Generic.Dictionary(Of String, ViewModel_Feature)

        ''' <summary>
        ''' Read from the workspace's VM_PCD on each access; this class raises no notice for it, so
        ''' a binding sees a new value only when it reads again.
        ''' </summary>
        Public ReadOnly Property IsPPAccessibleFromAutomation As Boolean
            Get
                Return WorkspacePresenter.VM_PCD.IsPPAccessible
            End Get
        End Property


        ''' <summary>
        ''' Set by grid bindings and by the search-box lookup in
        ''' OnClickExecute_Command_SelectByLikeOperator; the setter raises only the base
        ''' collection's notice, not the shadowing event.
        ''' </summary>
        Public Property SelectedItem As ViewModel_Feature
            Get
                Return Me._SelectedItem
            End Get
            Set(ByVal value As ViewModel_Feature)
                Me._SelectedItem = value

                Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedItem"))
            End Set
        End Property
        Protected _SelectedItem As ViewModel_Feature

        Public Property SelectedIndex As Integer
            Get
                Return Me._SelectedIndex
            End Get
            Set(ByVal value As Integer)
                Me._SelectedIndex = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedIndex"))
            End Set
        End Property
        Private _SelectedIndex As Integer


        ''' <summary>
        ''' Separate from the per-row IsSelectedItem flag that IsSelectedFilter reads; assigning
        ''' this property does not change which rows CollectionView_SelectedFeatures lets through.
        ''' </summary>
        Public Property IsSelectedItem As ViewModel_Feature
            Get
                Return Me._IsSelectedItem
            End Get
            Set(ByVal Value As ViewModel_Feature)
                Me._IsSelectedItem = Value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("IsSelectedItem"))
            End Set
        End Property
        Protected _IsSelectedItem As ViewModel_Feature

        Public Property SelectedFeatures As Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature)
            Get
                ' Each read refreshes CollectionView_SelectedFeatures so that its filter re-checks
                ' IsSelectedItem, and returns the rows that view then holds.
                Me.CollectionView_SelectedFeatures.Refresh()
                ' A new collection is built on every read, so a reference a caller keeps does not
                ' follow later selection changes, and a collection assigned through the setter is
                ' replaced on the next read. The getter itself raises no notice.
                _SelectedFeatures = New Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature)
                For Each _Feature As ViewModel_Feature In Me.CollectionView_SelectedFeatures
                    _SelectedFeatures.Add(_Feature)
                Next
                Return _SelectedFeatures
            End Get
            Set(ByVal value As Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature))
                _SelectedFeatures = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedFeatures"))

            End Set
        End Property
        Private _SelectedFeatures As Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature)


        ''' <summary>
        ''' The file name lives in the workspace settings, so every view model sharing those
        ''' settings sees the same value; the open-file and open-folder commands read it at the
        ''' moment they run, not when they were created.
        ''' </summary>
        Public Property SOLFileName As String
            Get
                Return WorkspacePresenter.VM_Settings.SOLFileName
            End Get
            Set(value As String)
                WorkspacePresenter.VM_Settings.SOLFileName = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("SOLFileName"))
            End Set
        End Property


        Public Property GroupedBySNR As ICollectionView
            Get
                Return Me._GroupedBySNR
            End Get
            Set(ByVal value As ICollectionView)
                Me._GroupedBySNR = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("GroupedBySNR"))
            End Set
        End Property
        Protected _GroupedBySNR As ICollectionView

        Public Property GroupedByRegion As ICollectionView
            Get
                Return Me._GroupedByRegion
            End Get
            Set(ByVal value As ICollectionView)
                Me._GroupedByRegion = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("GroupedByRegion"))
            End Set
        End Property
        Protected _GroupedByRegion As ICollectionView

        Public Property GroupedByBereich As ICollectionView
            Get
                Return Me._GroupedByBereich
            End Get
            Set(ByVal value As ICollectionView)
                Me._GroupedByBereich = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("GroupedByBereich"))
            End Set
        End Property
        Protected _GroupedByBereich As ICollectionView

        Public ReadOnly Property VM_Settings As ViewModel_Settings
            Get
                Return WorkspacePresenter.VM_Settings
            End Get
        End Property

        ''' <summary>
        ''' Filtered view over this collection whose Filter is IsSelectedFilter, set up by the
        ''' single-argument constructor; SelectedFeatures copies its rows after refreshing it.
        ''' </summary>
        Public Property CollectionView_SelectedFeatures As ListCollectionView
            Get
                Return Me._CollectionView_SelectedFeatures
            End Get
            Set(ByVal value As ListCollectionView)
                Me._CollectionView_SelectedFeatures = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("CollectionView_SelectedFeatures"))
            End Set
        End Property
        Protected _CollectionView_SelectedFeatures As ListCollectionView


        ''' <summary>
        ''' Main grid view over this collection. SelectedFilter and UpdateFilterOnFeaturesCollection
        ''' replace its sort and group descriptions, and the mark commands walk it; it has no
        ''' filter, so those commands reach every row in the view's current order.
        ''' </summary>
        Public Property CollectionView_Features As ListCollectionView
            Get
                Return Me._CollectionView_Features
            End Get
            Set(ByVal value As ListCollectionView)
                Me._CollectionView_Features = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("CollectionView_Features"))
            End Set
        End Property
        Protected _CollectionView_Features As ListCollectionView


        Public Property Ungrouped As ICollectionView
            Get
                Return Me._Ungrouped
            End Get
            Set(ByVal value As ICollectionView)
                Me._Ungrouped = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("Ungrouped"))
            End Set
        End Property
        Protected _Ungrouped As ICollectionView

        Public ReadOnly Property ScaleTransform As ScaleTransform
            Get
                Return WorkspacePresenter.ScaleTransform
            End Get
        End Property

        ''' <summary>
        ''' The setter stores the choice, writes it to the shared settings, rebuilds the sort and
        ''' grouping of CollectionView_Features and only then raises its notice, so listeners find
        ''' the view already regrouped. It does not update SelectedFilter, which keeps its own index
        ''' in the user settings.
        ''' </summary>
        Public Property SelectedFilterItem As ENUM_FILTER
            Get
                Return _SelectedFilterItem
            End Get
            Set(value As ENUM_FILTER)
                _SelectedFilterItem = value
                SettingsPresenter.SelectedFilterItem = value
                UpdateFilterOnFeaturesCollection()
                Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedFilterItem"))
            End Set
        End Property
        Private _SelectedFilterItem As ENUM_FILTER


        ''' <summary>
        ''' Each read asks the filter source for its values; the single-argument constructor indexes
        ''' this list with the saved setting to pick the starting SelectedFilter.
        ''' </summary>
        Public ReadOnly Property SeletetedFilterSource As ItemCollection
            Get
                Return Me._SeletetedFilterSource.GetValues()
            End Get
        End Property
        Protected _SeletetedFilterSource As New SelectedFilterSource

        ''' <summary>
        ''' Unlike SelectedFilterItem, this setter takes the enum from the chosen Item's Value and
        ''' applies the same sort and grouping rules inline; the choice is stored as a list index in
        ''' the user settings, not in the shared settings presenter.
        ''' </summary>
        Public Property SelectedFilter As Item
            Get
                Return Me._SelectedFilter
            End Get

            Set(ByVal value As Item)

                Me._SelectedFilter = value

                ' GetIndex maps the chosen item back to its position in the filter source, and
                ' Save writes the settings on every change, so the next start restores the same
                ' choice through the constructor.
                My.Settings.SelectedFilter = _SeletetedFilterSource.GetIndex(value)
                My.Settings.Save()
                ' Depending on how you need to refresh your CollectionView, you could also do it from here
                If Not Me.CollectionView_Features Is Nothing Then
                    ' Both lists are cleared first so descriptions never pile up across choices;
                    ' AUS therefore ends with no sort and no grouping, leaving rows in collection
                    ' order.
                    Me.CollectionView_Features.GroupDescriptions.Clear()
                    Me.CollectionView_Features.SortDescriptions.Clear()
                    ' Value must hold a boxed ENUM_FILTER, otherwise DirectCast throws
                    ' InvalidCastException out of the setter; a value matching none of the cases
                    ' leaves the view cleared, the same as AUS.
                    Select Case DirectCast(value.Value, ENUM_FILTER)

                        Case ENUM_FILTER.AUS

                        Case ENUM_FILTER.TEIL

                            ' Example: with TEIL, rows sort by SNR and, among rows with equal SNR,
                            ' by ID, and one group header is made per distinct SNR value. The
                            ' REGION, BEREICH and TYP cases follow the same pattern on Region,
                            ' Bereich and KNr.
                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("SNR", ListSortDirection.Ascending))
                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("ID", ListSortDirection.Ascending))
                            Me.CollectionView_Features.GroupDescriptions.Add(New PropertyGroupDescription("SNR"))

                        Case ENUM_FILTER.REGION

                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("Region", ListSortDirection.Ascending))
                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("ID", ListSortDirection.Ascending))
                            Me.CollectionView_Features.GroupDescriptions.Add(New PropertyGroupDescription("Region"))

                        Case ENUM_FILTER.BEREICH

                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("Bereich", ListSortDirection.Ascending))
                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("ID", ListSortDirection.Ascending))
                            Me.CollectionView_Features.GroupDescriptions.Add(New PropertyGroupDescription("Bereich"))

                        Case ENUM_FILTER.TYP

                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("KNr", ListSortDirection.Ascending))
                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("ID", ListSortDirection.Ascending))
                            Me.CollectionView_Features.GroupDescriptions.Add(New PropertyGroupDescription("KNr"))

                    End Select
                End If

                Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedFilter"))
            End Set
        End Property
        Protected _SelectedFilter As New Item


        Public Property SelectedItemSearchBox As ViewModel_Feature
            Get
                Return Me._SelectedItemSearchBox
            End Get
            Set(ByVal Value As ViewModel_Feature)
                Me._SelectedItemSearchBox = Value
                ' Setting a row here, for example from a search box, selects the first collection
                ' row whose ID matches this row's ID before the notice is raised.
                OnClickExecute_Command_SelectByLikeOperator(Value)
                Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedItemSearchBox"))
            End Set
        End Property
        Protected _SelectedItemSearchBox As ViewModel_Feature

        Public ReadOnly Property VM_Workspace As ViewModel_Workspace
            Get
                Return Me.WorkspacePresenter
            End Get
        End Property

        Public Enum ENUM_HEADER
            UNKOWN
            REPLACE
            ADD
        End Enum

        Public Property Header As ENUM_HEADER
            Get
                Return Me._Header
            End Get
            Set(value As ENUM_HEADER)
                Me._Header = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("Header"))
            End Set
        End Property
        ''' <summary>
        ''' Starts as ADD; this class only stores the value and announces changes to it.
        ''' </summary>
        Protected _Header As ENUM_HEADER = ENUM_HEADER.ADD

        ''' <summary>
        ''' Read through the workspace, which is why the single-argument constructor stores
        ''' WorkspacePresenter before it sets Title from Localize.
        ''' </summary>
        Public ReadOnly Property Localize As Localize
            Get
                Return Me.WorkspacePresenter.Localize
            End Get
        End Property


        Public Property HasMarkedItems As Boolean
            Get
                Return Me._HasMarkedItems
            End Get
            Set(ByVal value As Boolean)
                Me._HasMarkedItems = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("HasMarkedItems"))
            End Set
        End Property
        Protected _HasMarkedItems As Boolean

        Public Property HasMarkedUpdateItems As Boolean
            Get
                Return Me._HasMarkedUpdateItems
            End Get
            Set(ByVal value As Boolean)
                Me._HasMarkedUpdateItems = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("HasMarkedUpdateItems"))
            End Set
        End Property
        Protected _HasMarkedUpdateItems As Boolean

        ''' <summary>
        ''' Keeps HasMarkedItems in step with the count: 3 gives True, while 0 or any negative value
        ''' gives False. The HasMarkedItems notice goes out before the count's own notice.
        ''' </summary>
        Public Property CounterMarkedItems As Integer
            Get
                Return Me._CounterMarkedItems
            End Get
            Set(ByVal value As Integer)
                Me._CounterMarkedItems = value

                If value > 0 Then
                    Me.HasMarkedItems = True
                Else
                    Me.HasMarkedItems = False
                End If

                Me.OnPropertyChanged(New PropertyChangedEventArgs("CounterMarkedItems"))
            End Set
        End Property
        Protected _CounterMarkedItems As Integer = 0


        ''' <summary>
        ''' Same pattern as CounterMarkedItems, here driving HasMarkedUpdateItems. A negative value
        ''' is still stored and is also reported in a message box, which blocks until it is
        ''' dismissed, before the count's notice is raised.
        ''' </summary>
        Public Property CounterMarkedUpdateFeatures As Integer
            Get
                Return Me._CounterMarkedUpdateFeatures
            End Get
            Set(ByVal value As Integer)
                Me._CounterMarkedUpdateFeatures = value

                If value > 0 Then
                    Me.HasMarkedUpdateItems = True
                Else
                    Me.HasMarkedUpdateItems = False
                End If

                If value < 0 Then
                    MessageBox.Show("CounterMarkedUpdateFeatures : " & value)
                End If
                Me.OnPropertyChanged(New PropertyChangedEventArgs("CounterMarkedUpdateFeatures"))
            End Set
        End Property
        Protected _CounterMarkedUpdateFeatures As Integer = 0


        Public Property MarkedItems As Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature)
            Get
                Return Me._MarkedItems
            End Get
            Set(ByVal value As Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature))
                Me._MarkedItems = value
                Me.OnPropertyChanged(New PropertyChangedEventArgs("MarkedItems"))
            End Set
        End Property
        ''' <summary>
        ''' Starts as an empty collection, so readers get Nothing only if a caller assigns it.
        ''' </summary>
        Protected _MarkedItems As New Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature)

        ''' Contains declaration of defaultvalues refering to using PartProgram (usually SOL)
        ''' SNR is updated according IXVIVANMess_Properties
        Public Property IPDDefaults As Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults
            Get
                Return Me._IPDDefaults
            End Get
            Set(ByVal value As Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults)
                Me._IPDDefaults = value
                ' Goes through On_PropertyChanged, so both the shadowing event and the base
                ' collection's notice fire; PPFeaturesCnt below does the same.
                On_PropertyChanged("IPDDefaults")
            End Set
        End Property
        ''' <summary>
        ''' Starts with a fresh IPDDefaults instance, so readers get Nothing only if a caller
        ''' assigns it.
        ''' </summary>
        Protected _IPDDefaults As New Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults

        Public Property PPFeaturesCnt As Integer
            Get
                Return Me._PPFeaturesCnt
            End Get
            Set(ByVal value As Integer)
                Me._PPFeaturesCnt = value
                On_PropertyChanged("PPFeaturesCnt")
            End Set
        End Property
        Protected _PPFeaturesCnt As Integer

#End Region

#Region "Commands Markierung platzieren"

        ''' <summary>
        ''' Backing field for the <see cref="Command_MarkAll"/> property
        ''' </summary>
        Private _Command_MarkAll As RelayCommand

        ''' <summary>
        ''' Gets an instance of the DelegateCommand, that runs the command given a parameter.
        ''' </summary>
        Public ReadOnly Property Command_MarkAll As RelayCommand
            Get
                ' Created on the first read and then cached, so every binding shares one command
                ' instance; each command property below follows the same lazy pattern. CanExecute
                ' always returns True.
                If _Command_MarkAll Is Nothing Then
                    _Command_MarkAll = New RelayCommand(
                        Sub(a)


                            ' This iterates the main view in its current sort order. Every row
                            ' is marked, including features already present in the part program.
                            For Each _Feature As ViewModel_Feature In CollectionView_Features
                                _Feature.IsMarkedToWrite = True
                            Next
                        End Sub,
                        Function(c) True)
                End If
                Return _Command_MarkAll
            End Get
        End Property


        ''' <summary>
        ''' Backing field for the <see cref="Command_UnmarkAll"/> property
        ''' </summary>
        Private _Command_UnmarkAll As RelayCommand

        ''' <summary>
        ''' Gets an instance of the DelegateCommand, that runs the command given a parameter.
        ''' </summary>
        Public ReadOnly Property Command_UnmarkAll As RelayCommand
            Get
                If _Command_UnmarkAll Is Nothing Then
                    _Command_UnmarkAll = New RelayCommand(
                        Sub(a)


                            ' Because CollectionView_Features has no filter, this loop clears the
                            ' flag on every row of the collection, just in the view's order.
                            For Each _Feature As ViewModel_Feature In CollectionView_Features
                                _Feature.IsMarkedToWrite = False
                            Next

                        End Sub,
                        Function(c) True)
                End If
                Return _Command_UnmarkAll
            End Get
        End Property

        ''' <summary>
        ''' Backing field for the <see cref="Command_MarkSelected"/> property
        ''' </summary>
        Private _Command_MarkSelected As RelayCommand

        ''' <summary>
        ''' Gets an instance of the DelegateCommand, that runs the command given a parameter.
        ''' </summary>
        Public ReadOnly Property Command_MarkSelected As RelayCommand
            Get
                If _Command_MarkSelected Is Nothing Then
                    _Command_MarkSelected = New RelayCommand(
                        Sub(a)

                            Try
                                Trace.Write("Command_MarkSelected")
                                ' Reading SelectedFeatures also refreshes the selection view.
                                Dim SelectedList As IList = SelectedFeatures
                                ' Each selected row gets IsMarkedToWrite True, and rows that are
                                ' not selected keep their flag, so this adds to the existing
                                ' marking instead of replacing it.
                                For Each Feature As ViewModel_Feature In SelectedList
                                    Feature.IsMarkedToWrite = True
                                Next

                            Catch ex As Exception
                                ' Failures go to GenericExeptionMessage with the command name as
                                ' context; rows handled before the failure stay marked.
                                GenericExeptionMessage(ex, "Command_MarkSelected")
                            End Try

                        End Sub,
                        Function(c)
                            Trace.Write("")
                            Return True

                        End Function)

                End If
                Return _Command_MarkSelected
            End Get
        End Property

        ''' <summary>
        ''' Backing field for the <see cref="Command_UnMarkSelected"/> property
        ''' </summary>
        Private _Command_UnMarkSelected As RelayCommand

        ''' <summary>
        ''' Gets an instance of the DelegateCommand, that runs the command given a parameter.
        ''' </summary>
        Public ReadOnly Property Command_UnMarkSelected As RelayCommand
            Get
                If _Command_UnMarkSelected Is Nothing Then
                    _Command_UnMarkSelected = New RelayCommand(
                        Sub(a)

                            Try
                                Trace.Write("Command_UnMarkSelected")
                                ' Reading SelectedFeatures here also refreshes the selection view,
                                ' as in Command_MarkSelected; only selected rows are unmarked and
                                ' all others keep their flag.
                                For Each Feature As ViewModel_Feature In SelectedFeatures
                                    Feature.IsMarkedToWrite = False
                                Next

                            Catch ex As Exception
                                GenericExeptionMessage(ex, "Command_UnMarkSelected")
                            End Try

                        End Sub,
                        Function(c) True)

                End If
                Return _Command_UnMarkSelected
            End Get
        End Property

        Public ReadOnly Property Command_MarkSelected_OrderedByGroups As RelayCommand
            Get

                If _Command_MarkSelected_OrderedByGroups Is Nothing Then
                    _Command_MarkSelected_OrderedByGroups = New RelayCommand(
                        Sub(a)
                            OnClickExecute_Command_MarkSelected_OrderedByGroups()
                        End Sub,
                        Function(a)
                            Return OnClickCanExecute_Command_MarkSelected_OrderedByGroups()
                        End Function)
                End If
                Return _Command_MarkSelected_OrderedByGroups
            End Get
        End Property
        Private _Command_MarkSelected_OrderedByGroups As RelayCommand
        Private Function OnClickCanExecute_Command_MarkSelected_OrderedByGroups() As Boolean
            Trace.Write("OnClickCanExecute_Command_AssignStandardPart")
            Return True
        End Function
        Private Sub OnClickExecute_Command_MarkSelected_OrderedByGroups()

            Try

                Trace.Write("OnClickExecute_Command_MarkSelected_OrderedByGroups")

            Catch ex As Exception
                MessageBox.Show(ex.Message, "OnClickExecute_Command_MarkSelected_OrderedByGroups", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub
        Public ReadOnly Property Command_UnMarkSelected_OrderedByGroups As RelayCommand
            Get

                If _Command_UnMarkSelected_OrderedByGroups Is Nothing Then
                    _Command_UnMarkSelected_OrderedByGroups = New RelayCommand(
                        Sub(a)
                            OnClickExecute_Command_UnMarkSelected_OrderedByGroups()
                        End Sub,
                        Function(a)
                            Return OnClickCanExecute_Command_UnMarkSelected_OrderedByGroups()
                        End Function)
                End If
                Return _Command_UnMarkSelected_OrderedByGroups
            End Get
        End Property
        Private _Command_UnMarkSelected_OrderedByGroups As RelayCommand
        Private Function OnClickCanExecute_Command_UnMarkSelected_OrderedByGroups() As Boolean
            Trace.Write("OnClickCanExecute_Command_AssignStandardPart")
            Return True
        End Function
        Private Sub OnClickExecute_Command_UnMarkSelected_OrderedByGroups()

            Try

                Trace.Write("OnClickExecute_Command_UnMarkSelected_OrderedByGroups")

            Catch ex As Exception
                MessageBox.Show(ex.Message, "OnClickExecute_Command_UnMarkSelected_OrderedByGroups", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

        Private _Command_UpdateCandidates As RelayCommand

        Public ReadOnly Property Command_UpdateCandidates As RelayCommand
            Get
                If _Command_UpdateCandidates Is Nothing Then
                    _Command_UpdateCandidates = New RelayCommand(
                        Sub(a)

                            Try

                                ' Unlike the selection-based commands, this pass rewrites every
                                ' row: rows whose status has IsChangeFeature are marked and all
                                ' others unmarked, so earlier marks are replaced. FindByID sets
                                ' IsChangeFeature True when a part-program ID matched a row only
                                ' under the other name form, and False on a direct match.
                                For Each _Feature As ViewModel_Feature In CollectionView_Features
                                    If _Feature.VM_Status.IsChangeFeature Then
                                        _Feature.IsMarkedToWrite = True
                                    Else
                                        _Feature.IsMarkedToWrite = False
                                    End If

                                Next

                            Catch ex As Exception
                                ' An exception stops the loop; rows visited before it keep their
                                ' new flag and the remaining rows keep their old one.
                                GenericExeptionMessage(ex, "Command_UpdateCandidates")
                            End Try
                        End Sub,
                        Function(c)
                            Trace.Write("")
                            Return True
                        End Function)
                End If
                Return _Command_UpdateCandidates
            End Get
        End Property

        Private _Command_MarkAdditionCandidates As RelayCommand

        Public ReadOnly Property Command_MarkAdditionCandidates As RelayCommand
            Get
                If _Command_MarkAdditionCandidates Is Nothing Then
                    _Command_MarkAdditionCandidates = New RelayCommand(
                        Sub(a)
                            Try

                                For Each _Feature As ViewModel_Feature In CollectionView_Features
                                    ' Marks rows not present in the part program and unmarks all
                                    ' others; a row that FindByID has matched by its short or long
                                    ' name carries IsAlreadyPresentInPP True and is therefore
                                    ' unmarked here.
                                    If Not _Feature.IsAlreadyPresentInPP Then
                                        _Feature.IsMarkedToWrite = True
                                    Else
                                        _Feature.IsMarkedToWrite = False
                                    End If

                                Next

                            Catch ex As Exception
                                GenericExeptionMessage(ex, "Command_MarkAdditionCandidates")
                            End Try

                        End Sub,
                        Function(c)
                            Trace.Write("")
                            Return True
                        End Function)
                End If
                Return _Command_MarkAdditionCandidates
            End Get
        End Property

        Private _Command_DeletionCandidates As RelayCommand

        Public ReadOnly Property Command_DeletionCandidates As RelayCommand
            Get
                If _Command_DeletionCandidates Is Nothing Then
                    _Command_DeletionCandidates = New RelayCommand(
                        Sub(a)
                            Try

                                For Each _Feature As ViewModel_Feature In CollectionView_Features
                                    ' Marks exactly the rows Remove_DeletionCandidates would
                                    ' remove, those flagged IsFoundInPPButNotPresentInSOL, and
                                    ' unmarks every other row.
                                    If _Feature.IsFoundInPPButNotPresentInSOL Then
                                        _Feature.IsMarkedToWrite = True
                                    Else
                                        _Feature.IsMarkedToWrite = False
                                    End If

                                Next

                            Catch ex As Exception
                                GenericExeptionMessage(ex, "Command_DeletionCandidates")
                            End Try

                        End Sub,
                        Function(c)
                            Trace.Write("")
                            Return True
                        End Function)
                End If
                Return _Command_DeletionCandidates
            End Get
        End Property

        Public ReadOnly Property Command_OpenSOLFile As RelayCommand
            Get

                If _Command_OpenSOLFile Is Nothing Then
                    _Command_OpenSOLFile = New RelayCommand(
                        Sub(a)
                            OnClickExecute_OpenSOLFile()
                        End Sub,
                        Function(a)
                            Return OnClickCanExecute_OpenSOLFile()
                        End Function)
                End If
                Return _Command_OpenSOLFile
            End Get
        End Property
        Private _Command_OpenSOLFile As RelayCommand
        Private Function OnClickCanExecute_OpenSOLFile() As Boolean
            Trace.Write("")
            Return True
        End Function
        Private Sub OnClickExecute_OpenSOLFile()

            Try
                Trace.Write("OnClickExecute_OpenSOLFile")

                ' The path comes from SOLFileName when the command runs; a path that FileInfo
                ' rejects throws, and the exception is reported through GenericExeptionMessage.
                Dim _File As New IO.FileInfo(SOLFileName)
                If _File Is Nothing Then
                    Return
                End If

                ' A missing file does nothing and shows no message. With UseShellExecute the shell
                ' opens the file in the program registered for its extension, and ErrorDialog lets
                ' Windows show its own error dialog if the start fails.
                If (_File.Exists) Then
                    Process.Start(New ProcessStartInfo() With {
                              .ErrorDialog = True,
                              .FileName = SOLFileName,
                              .UseShellExecute = True})
                End If
            Catch ex As Exception
                GenericExeptionMessage(ex, "OnClickExecute_OpenSOLFile")
            End Try

        End Sub


        Public ReadOnly Property Command_OpenFileFolder As RelayCommand
            Get

                If _Command_OpenFileFolder Is Nothing Then
                    _Command_OpenFileFolder = New RelayCommand(
                        Sub(a)
                            OnClickExecute_OpenFileFolder()
                        End Sub,
                        Function(a)
                            Return OnClickCanExecute_OpenFileFolder()
                        End Function)
                End If
                Return _Command_OpenFileFolder
            End Get
        End Property
        Private _Command_OpenFileFolder As RelayCommand
        Private Function OnClickCanExecute_OpenFileFolder() As Boolean
            Trace.Write("")
            Return True
        End Function
        Private Sub OnClickExecute_OpenFileFolder()

            Try
                Trace.Write("OnClickExecute_OpenFileFolder")

                Dim _File As New IO.FileInfo(SOLFileName)
                If _File Is Nothing Then
                    Return
                End If

                ' The folder is opened only when the file itself exists, so an existing folder
                ' without the file is not shown; the shell opens DirectoryName in the file
                ' browser.
                If (_File.Exists) Then
                    Process.Start(New ProcessStartInfo() With {
                              .ErrorDialog = True,
                              .FileName = _File.DirectoryName,
                              .UseShellExecute = True})
                End If
            Catch ex As Exception
                GenericExeptionMessage(ex, "OnClickExecute_OpenFileFolder")
            End Try

        End Sub

#End Region

#Region "Item context menus translations"

        Public ReadOnly Property MenuItem_MarkAll_Header As String
            Get
                ' Each header is read from the resources for the currently selected language on
                ' every access and raises no notice, so a language change appears only when the
                ' binding reads the header again.
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_MarkAll.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_UnmarkAll_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_UnmarkAll.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_MarkSelected_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_MarkSelected.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_UnmarkSelected_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_UnmarkSelected.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_SelectMarked_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_SelectMarked.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_UseMarkedForAlignment_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_UseMarkedForAlignment.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_MarkByColor_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_MarkByColor.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_OpenFile_Header As String
            Get
                ' An ellipsis is appended to the resource text here and in the folder header
                ' below; the other headers return the resource text unchanged.
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_OpenFile.Header") & "..."
            End Get
        End Property

        Public ReadOnly Property MenuItem_OpenFileFolder_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_OpenFileFolder.Header") & "..."
            End Get
        End Property
        Public ReadOnly Property MenuItem_ConvertionCandidates_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_ConvertionCandidates.Header")
            End Get
        End Property
        Public ReadOnly Property MenuItem_UpdateCandidates_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_UpdateCandidates.Header")
            End Get
        End Property
        Public ReadOnly Property MenuItem_DeletionCandidates_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_DeletionCandidates.Header")
            End Get
        End Property
        Public ReadOnly Property MenuItem_AdditionCandidates_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_AdditionCandidates.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_EqualCandidates_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_EqualCandidates.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_VectorPoints_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_VectorPoints.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_MarkByType_Header As String
            Get
                Return StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "MenuItem_MarkByType.Header")
            End Get
        End Property

#End Region

#Region "Methods"

        ''' ------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Searches a feature by ID (sort or longname), if found returns feature object, otherwise nothing.
        ''' Performs timeconsuming search operation, to accelerate use of Features-dictionary collection
        ''' </summary>
        ''' <param name="ID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' ------------------------------------------------------------------------------------------
        Public Function FindByID(ByVal ID As String) As ViewModel_Feature

            ' Walks rows in collection order and returns the first match, changing that row's
            ' status as a side effect; later rows carrying the same name are never reached.
            Try
                Dim _Feature As ViewModel_Feature = Nothing
                For Each _Feature In Me
                    ' The ID form comes from the settings and is re-read for each row. A match on
                    ' the configured form is a plain hit; a match on the other form means the part
                    ' program names the row differently, so it is flagged as a change on ID with
                    ' the given ID kept as the reason.
                    Select Case WorkspacePresenter.VM_Settings.IXVIVANMessPropertiesPresenter.IDType
                        Case ENUM_ID_TYP.TYP_SHORT
                            ' Example: in short mode, if ID equals a row's FinalNameShort, that
                            ' row is returned with IsAlreadyPresentInPP True and all change flags
                            ' cleared; if ID instead equals its FinalNameLong, IsChangeFeature and
                            ' IsChangeOn_ID become True and IsChangeOn_ID_Reason holds ID. When a
                            ' row's short and long names are equal, the configured form is tested
                            ' first, so no change is recorded.
                            If String.Equals(_Feature.IXVIVANMessFeature.Adresse.FinalNameShort, ID) Then 'found item
                                _Feature.IsAlreadyPresentInPP = True
                                _Feature.VM_Status.IsChangeFeature = False
                                _Feature.VM_Status.IsChangeOn_ID = False
                                _Feature.VM_Status.IsChangeOn_ID_Reason = String.Empty
                                Return _Feature
                            ElseIf String.Equals(_Feature.IXVIVANMessFeature.Adresse.FinalNameLong, ID) Then
                                _Feature.IsAlreadyPresentInPP = True
                                _Feature.VM_Status.IsChangeFeature = True
                                _Feature.VM_Status.IsChangeOn_ID = True
                                _Feature.VM_Status.IsChangeOn_ID_Reason = ID
                                Return _Feature
                            End If
                        Case ENUM_ID_TYP.TYP_LONG
                            If String.Equals(_Feature.IXVIVANMessFeature.Adresse.FinalNameLong, ID) Then
                                _Feature.IsAlreadyPresentInPP = True
                                _Feature.VM_Status.IsChangeFeature = False
                                _Feature.VM_Status.IsChangeOn_ID = False
                                _Feature.VM_Status.IsChangeOn_ID_Reason = String.Empty
                                Return _Feature
                            ElseIf String.Equals(_Feature.IXVIVANMessFeature.Adresse.FinalNameShort, ID) Then
                                _Feature.IsAlreadyPresentInPP = True
                                _Feature.VM_Status.IsChangeFeature = True
                                _Feature.VM_Status.IsChangeOn_ID = True
                                _Feature.VM_Status.IsChangeOn_ID_Reason = ID
                                Return _Feature
                            End If
                    End Select
                    'Extraeinstellung das SOL-file bereits referenzierte ID's sein müssen (ohne k-00&&), wird nicht unterstützt
                    'This case is a temporary solution
                    If String.Equals(_Feature.ID, ID) Then
                        ' Reached only when neither name form matched this row; the row is
                        ' returned as it is, with IsAlreadyPresentInPP and VM_Status left
                        ' untouched.
                        Return _Feature
                    End If
                Next

            Catch ex As Exception
                ' The exception is shown in a message box and the function then returns Nothing,
                ' so callers cannot tell a failure apart from no match.
                MessageBox.Show(ex.Message, "ViewModel_Features - FindByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return Nothing

        End Function

        ''' ------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Remove all candidates which will be deleted
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks> 
        ''' ------------------------------------------------------------------------------------------
        Public Function Remove_DeletionCandidates() As Boolean

            ' False is the result unless the removal loop finishes; if an exception occurs midway,
            ' rows removed before it stay removed and False is still returned.
            Remove_DeletionCandidates = False

            Try
                ' Remove an existing object from the collection
                Dim ToDeleteItems As New List(Of ViewModel_Feature)
                ' Rows are gathered into a separate list first because removing from a collection
                ' while For Each walks it makes the enumerator throw InvalidOperationException.
                For Each _Feature As ViewModel_Feature In Me
                    If _Feature.IsFoundInPPButNotPresentInSOL Then
                        ToDeleteItems.Add(_Feature)
                    End If
                Next

                'Need to make a new object for the removal 
                For Each _Feature As ViewModel_Feature In ToDeleteItems
                    ' IndexOf skips a row that is already gone; each Remove raises a collection
                    ' change, so both collection views drop the row immediately.
                    If Not Me.IndexOf(_Feature) = -1 Then
                        Me.Remove(_Feature)
                    End If
                Next

                Remove_DeletionCandidates = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ViewModel_Features - Remove_DeletionCandidates()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function


        ''' <summary>
        ''' Returns the configured name form of the first row whose Messregion and Messpunktnummer
        ''' both equal the arguments, compared with ordinal, case-sensitive String.Equals. An empty
        ''' string comes back when no row matches, when the ID form is neither short nor long, or
        ''' after an exception shown in a message box, so callers cannot tell these cases apart.
        ''' </summary>
        Public Function FindReferenceFeatureIDByRegionAndPointNr(ByVal MNr As String, ByVal PktNr As String) As String

            Dim Functionname As String = String.Format("{0} - {1}", ConstClassName, "FindReferenceFeatureIDByRegionAndPointNr")
            Try
                For Each _Feature As ViewModel_Feature In Me
                    If String.Equals(_Feature.IXVIVANMessFeature.Adresse.Messregion, MNr) AndAlso
                        String.Equals(_Feature.IXVIVANMessFeature.Adresse.Messpunktnummer, PktNr) Then

                        Dim RefFeatureID As String = String.Empty
                        Select Case WorkspacePresenter.VM_Settings.IXVIVANMessPropertiesPresenter.IDType
                            Case ENUM_ID_TYP.TYP_SHORT
                                RefFeatureID = _Feature.IXVIVANMessFeature.Adresse.FinalNameShort
                            Case ENUM_ID_TYP.TYP_LONG
                                RefFeatureID = _Feature.IXVIVANMessFeature.Adresse.FinalNameLong
                        End Select
                        Return RefFeatureID

                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, Functionname, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

            Return String.Empty

        End Function


        ''' ------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Creates collectionview for Groups (Region, BP, Bereich)
        ''' Sort order según [SNR] [ID] / [Region] / [Bereich]
        ''' </summary>
        Public Function UpdateFilterOnFeaturesCollection() As Boolean
            Dim FunctionName As String = String.Format("{0} - {1}", ConstClassName, "UpdateFilterOnFeaturesCollection")

            ' True is returned whenever no exception occurs, including when
            ' CollectionView_Features is Nothing and nothing has changed.
            UpdateFilterOnFeaturesCollection = False

            Try

                If Not Me.CollectionView_Features Is Nothing Then

                    ' Clearing both lists first means each call replaces the previous grouping
                    ' instead of adding to it, and AUS ends with no sort or grouping at all.
                    Me.CollectionView_Features.GroupDescriptions.Clear()
                    Me.CollectionView_Features.SortDescriptions.Clear()

                    ' Uses the enum held in SelectedFilterItem, not SelectedFilter, with the same
                    ' rules as the SelectedFilter setter. Example with REGION: rows sort by Region
                    ' and then by ID, and one group is made for each distinct Region value.
                    Select Case SelectedFilterItem
                        Case ENUM_FILTER.AUS

                        Case ENUM_FILTER.TEIL

                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("SNR", ListSortDirection.Ascending))
                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("ID", ListSortDirection.Ascending))
                            Me.CollectionView_Features.GroupDescriptions.Add(New PropertyGroupDescription("SNR"))

                        Case ENUM_FILTER.REGION

                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("Region", ListSortDirection.Ascending))
                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("ID", ListSortDirection.Ascending))
                            Me.CollectionView_Features.GroupDescriptions.Add(New PropertyGroupDescription("Region"))

                        Case ENUM_FILTER.BEREICH

                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("Bereich", ListSortDirection.Ascending))
                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("ID", ListSortDirection.Ascending))
                            Me.CollectionView_Features.GroupDescriptions.Add(New PropertyGroupDescription("Bereich"))

                        Case ENUM_FILTER.TYP

                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("KNr", ListSortDirection.Ascending))
                            Me.CollectionView_Features.SortDescriptions.Add(New SortDescription("ID", ListSortDirection.Ascending))
                            Me.CollectionView_Features.GroupDescriptions.Add(New PropertyGroupDescription("KNr"))

                    End Select
                End If

                UpdateFilterOnFeaturesCollection = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, FunctionName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function

#End Region

#Region "Routed events"

        ''' ------------------------------------------------------------------------------------------
        ''' <summary>
        ''' On select <seealso cref="ViewModel_Feature"/>
        ''' </summary>
        ''' <param name="de"></param>
        ''' <returns></returns>
        ''' <remarks>Filter predicate for collectview</remarks>
        ''' ------------------------------------------------------------------------------------------
        Private Function IsSelectedFilter(ByVal de As Object) As Boolean

            Dim FunctionName As String = String.Format(CultureInfo.CurrentCulture, "{0} - {1}", ConstClassName, "IsSelectedFilter")

            ' The function name is set to False before the Try so that False is returned when the
            ' body throws, for example when the view passes an object that is not a
            ' ViewModel_Feature and TryCast yields Nothing.
            IsSelectedFilter = False

            Try

                'determine the predicate
                '-----------------------------------------------
                Return TryCast(de, ViewModel_Feature).IsSelectedItem

            Catch ex As Exception
                MessageBox.Show(ex.Message, FunctionName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Function


        Private Sub OnClickExecute_Command_SelectByLikeOperator(VM_Feature As ViewModel_Feature)
            Try

                Trace.Write("OnClickExecute_Command_SelectByLikeOperator")

                ' Walks the collection itself, not a view, so the first match follows insertion
                ' order. Like treats the given ID as a pattern: *, ? and # in it act as wildcards,
                ' so an ID of A* matches A12, while an ID without them matches only an equal ID
                ' under the file's Option Compare setting. A Nothing argument throws on .ID, which
                ' is caught and shown.
                For Each Item As ViewModel_Feature In Me
                    If Item.ID Like VM_Feature.ID Then
                        ' Exit For keeps only the first match; when no row matches, SelectedItem
                        ' keeps its previous value.
                        SelectedItem = Item
                        Exit For
                    End If
                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, "OnClickExecute_Command_SelectByLikeOperator", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try

        End Sub

#End Region



#Region "INotifyPropertyChanged implementation:"

        ''' <summary>
        ''' The Shadows event hides the base collection's PropertyChanged and implements no
        ''' interface. On_PropertyChanged raises this event and also the base collection's notice,
        ''' so its notices (IPDDefaults, PPFeaturesCnt and the IAvalonPane properties) reach
        ''' handlers attached through ViewModel_Features itself as well as handlers attached
        ''' through the base type or an interface the base implements. Me.OnPropertyChanged, which
        ''' the other properties use, raises only the base collection's notice.
        ''' </summary>
        Public Shadows Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)

        Protected Sub On_PropertyChanged(ByVal propertyName As String)
            ' The shadowing event fires before the base collection's notice, so its handlers run
            ' first.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
            MyBase.OnPropertyChanged(New PropertyChangedEventArgs(propertyName))
        End Sub

#End Region



#Region "IAvalonPane implementation:"

        Public Property CanClose As Boolean Implements AvalonDock.Presentation.ViewModel.IAvalonPane.CanClose
            Get
                Return Me._CanClose
            End Get
            Set(value As Boolean)
                ' The Boolean backing field starts False; the constructor that takes a feature
                ' collection also sets it False explicitly, and the single-argument constructor
                ' leaves it at that default.
                Me._CanClose = value
                Me.On_PropertyChanged("CanClose")
            End Set
        End Property
        Protected _CanClose As Boolean

        Public Property ContentId As String Implements AvalonDock.Presentation.ViewModel.IAvalonPane.ContentId
            Get
                Return Me._ContentId
            End Get
            Set(value As String)
                Me._ContentId = value
                Me.On_PropertyChanged("ContentId")
            End Set
        End Property
        Protected _ContentId As String

        Public Property IconSource As ImageSource Implements AvalonDock.Presentation.ViewModel.IAvalonPane.IconSource
            Get
                Return Me._IconSource
            End Get
            Set(value As ImageSource)
                Me._IconSource = value
                Me.On_PropertyChanged("IconSource")
            End Set
        End Property
        Protected _IconSource As ImageSource

        Public Property IsActive As Boolean Implements AvalonDock.Presentation.ViewModel.IAvalonPane.IsActive
            Get
                Return Me._IsActive
            End Get
            Set(value As Boolean)
                Me._IsActive = value
                Me.On_PropertyChanged("IsActive")
            End Set
        End Property
        Protected _IsActive As Boolean

        Public Property IsSelected As Boolean Implements AvalonDock.Presentation.ViewModel.IAvalonPane.IsSelected
            Get
                Return Me._IsSelected
            End Get
            Set(value As Boolean)
                Me._IsSelected = value
                Me.On_PropertyChanged("IsSelected")
            End Set
        End Property
        Protected _IsSelected As Boolean

        ''' <summary>
        ''' Keeps internal track of IsVisible state
        ''' <seealso cref="IAvalonPane.IsVisible"/> property
        ''' </summary>
        Public Property IsVisible As Boolean Implements AvalonDock.Presentation.ViewModel.IAvalonPane.IsVisible
            Get
                Return Me._IsVisible
            End Get
            Set(value As Boolean)
                Me._IsVisible = value
                Me.On_PropertyChanged("IsVisible")
            End Set
        End Property
        Protected _IsVisible As Boolean

        Public Property Title As String Implements AvalonDock.Presentation.ViewModel.IAvalonPane.Title
            Get
                Return Me._Title
            End Get
            Set(value As String)
                Me._Title = value
                ' The single-argument constructor sets this from Localize.DocumentTitle.Features,
                ' and the other constructor sets a fixed text; either way both notices fire.
                Me.On_PropertyChanged("Title")
            End Set
        End Property
        Protected _Title As String

#End Region

    End Class

End Namespace
