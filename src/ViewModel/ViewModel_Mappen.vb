' Backs a mapping view in which each source ID gets a mapped counterpart. ViewModel_IDMappen holds
' one ID, and ViewModel_Mappen holds the observable list of these entries. Each entry keeps a
' reference to the shared workspace. Assigning a mapped ID goes through that reference to
' recompute three mapping-completion flags on the workspace's VM_MapStructure, and the candidate
' lists an entry offers are read from that same structure. The workspace must therefore be
' supplied before an entry is bound or edited, while ViewModel_Mappen adds a selection and a
' lookup by ID on top of the collection.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Windows

Imports System.Xml.Serialization
Imports System.ComponentModel
Imports Common.MTObservableCollection

Namespace ViewModel

    ''' <summary>
    ''' VM-Klasse IDMappen
    ''' </summary>
    Public Class ViewModel_IDMappen
        Implements INotifyPropertyChanged


#Region "INotifyPropertyChanged-Member"

        ''' <summary>
        ''' Standardimplementierung von INotifyPropertyChanged
        ''' Formular-Controls und Code können Daten-Änderungen erfahren, indem sie auf das 
        ''' PropertyChanged-Ereignis achten
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        '################################################################################################

        Public Sub New(ByVal IDToMap As String, ByRef VM_Workspace As ViewModel_Workspace)
            ' Only the reference is kept: ByRef would let this constructor reassign the caller's
            ' variable, which it never does. MappedID assignments and the three list getters
            ' dereference this field, so passing Nothing makes them throw.
            i_VM_Workspace = VM_Workspace

            ' The backing field is written directly, so no PropertyChanged fires during
            ' construction, and MappedID and IsMapped start as Nothing and False.
            _ID = IDToMap
        End Sub

#End Region

#Region "Properties/Member"

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected i_VM_Workspace As ViewModel_Workspace

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _SelectedItem As ViewModel_IDMappen
        Public Property SelectedItem() As ViewModel_IDMappen
            Get
                Return _SelectedItem
            End Get
            Set(ByVal value As ViewModel_IDMappen)
                _SelectedItem = value
                OnPropertyChanged("SelectedItem")
            End Set
        End Property

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _ID As String
        Public Property ID() As String
            Get
                Return _ID
            End Get
            Set(ByVal Value As String)
                ' Changing ID recomputes neither IsMapped nor the completion flags; only the
                ' MappedID setter does that.
                _ID = Value
                OnPropertyChanged("ID")
            End Set
        End Property

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _MappedID As String
        Public Property MappedID() As String
            Get
                Return _MappedID
            End Get
            Set(ByVal Value As String)
                ' The new value is stored and IsMapped updated before the three completion checks
                ' run, so any check that reads this entry sees its new state; the MappedID
                ' notification is raised last.
                _MappedID = Value

                ' Nothing and an empty string both count as unmapped: "" gives IsMapped False,
                ' while "X12" gives True.
                If String.IsNullOrEmpty(Value) = False Then
                    Me.IsMapped = True
                Else
                    Me.IsMapped = False
                End If

                ' These checks run on every assignment, including one that repeats the current
                ' value, because the setter never compares the old and new values.
                i_VM_Workspace.VM_MapStructure.IsSNRMappingCompleted = i_VM_Workspace.VM_MapStructure.CheckIf_IsSNRMappingCompleted()
                i_VM_Workspace.VM_MapStructure.IsRegionMappingCompleted = i_VM_Workspace.VM_MapStructure.CheckIf_IsRegionMappingCompleted()
                i_VM_Workspace.VM_MapStructure.IsBereichMappingCompleted = i_VM_Workspace.VM_MapStructure.CheckIf_IsBereichMappingCompleted()

                OnPropertyChanged("MappedID")
            End Set
        End Property

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _IsMapped As Boolean
        Public Property IsMapped() As Boolean
            Get
                Return _IsMapped
            End Get
            Set(ByVal Value As Boolean)
                _IsMapped = Value
                OnPropertyChanged("IsMapped")
            End Set
        End Property

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _MappedIDList As New List(Of String)
        Public Property MappedIDList() As List(Of String)
            Get
                Return _MappedIDList
            End Get
            Set(ByVal Value As List(Of String))
                _MappedIDList = Value
                OnPropertyChanged("MappedIDList")
            End Set
        End Property


        ''' <summary>
        ''' Passes through whatever VM_MapStructure.SNRListSOL returns, without copying it and
        ''' without raising its own change notification; the Region and Bereich lists below work the
        ''' same way.
        ''' </summary>
        Public ReadOnly Property SNRListSOL() As List(Of String)
            Get
                Return i_VM_Workspace.VM_MapStructure.SNRListSOL
            End Get
        End Property

        Public ReadOnly Property RegionListSOL() As List(Of String)
            Get
                Return i_VM_Workspace.VM_MapStructure.RegionListSOL
            End Get
        End Property

        Public ReadOnly Property BereichListSOL() As List(Of String)
            Get
                Return i_VM_Workspace.VM_MapStructure.BereichListSOL
            End Get
        End Property


#End Region

#Region "Methodes"

        ''' <summary>
        ''' Raises the PropertyChanged event.
        ''' </summary>
        ''' <param name="propertyName">The name of the changed property.</param>
        Protected Overridable Overloads Sub OnPropertyChanged(ByVal propertyName As String)

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))

        End Sub

#End Region
    End Class

    ''' <summary>
    ''' VM-Klasse ViewModel_IDMappens
    ''' </summary>
    Public Class ViewModel_Mappen
        Inherits Common.MTObservableCollection.MTObservableCollection(Of ViewModel_IDMappen)


#Region "Properties/Member"

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected i_VM_Workspace As ViewModel_Workspace


        Public Sub New(ByRef VM_Workspace As ViewModel_Workspace)
            i_VM_Workspace = VM_Workspace
        End Sub

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Protected _SelectedItem As ViewModel_IDMappen
        Public Property SelectedItem() As ViewModel_IDMappen
            Get
                Return _SelectedItem
            End Get
            Set(ByVal value As ViewModel_IDMappen)
                _SelectedItem = value
                ' Raises the event through the inherited OnPropertyChanged overload that takes
                ' PropertyChangedEventArgs.
                OnPropertyChanged(New PropertyChangedEventArgs("SelectedItem"))
            End Set
        End Property

        ''' <summary>
        ''' Scans the entries in order and returns the first one whose ID equals sID under ordinal,
        ''' case-sensitive comparison, or Nothing if none matches. With entries "A1" and "a1",
        ''' FindByID("a1") returns the second entry, and an ID of Nothing matches an sID of Nothing.
        ''' </summary>
        Public Function FindByID(ByVal sID As String) As ViewModel_IDMappen

            Dim HPVMCSVFeature As ViewModel_IDMappen = Nothing

            Try

                For Each VMCSVFeature As ViewModel_IDMappen In Me
                    If String.Equals(VMCSVFeature.ID, sID) Then
                        HPVMCSVFeature = VMCSVFeature
                        Exit For
                    End If
                Next


            Catch ex As Exception
                ' Any exception during the scan is shown as a warning box, after which the method
                ' still returns whatever was found before the failure.
                System.Windows.MessageBox.Show(ex.Message, "ViewModel_CSVFeature - FindByID_VMCSVFeature()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return HPVMCSVFeature

        End Function

#End Region

    End Class


End Namespace
