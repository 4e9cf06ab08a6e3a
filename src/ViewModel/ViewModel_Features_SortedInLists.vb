Imports System.ComponentModel
Imports System.Linq
Imports System.Windows
Imports Common.MTObservableCollection

Namespace ViewModel

''' <summary>
''' The collection of all features in the workspace. Write marking, lookup by ID and removal of
''' deletion candidates all act on this list.
''' </summary>
Public Class ViewModel_Features_SortedInLists
    Inherits MTObservableCollection(Of ViewModel_Feature)


#Region " Constructors"

    Public Sub New(ByRef Parent As ViewModel_Workspace)
        i_VM_Workspace = Parent
    End Sub

    ''' <summary>
    ''' Wraps each element in source order, one view model per element. An empty source gives an
    ''' empty list.
    ''' </summary>
    Public Sub New(ByVal IXVIVANMessFeatures As MTObservableCollection(Of GalraTix.IXVIVANMessData.IXVIVANMessElement), ByRef VM_Workspace As ViewModel_Workspace)

        ' The workspace is stored before the loop because each new feature is handed
        ' i_VM_Workspace, so assigning it afterwards would give every feature Nothing instead of
        ' the workspace.
        i_VM_Workspace = VM_Workspace

        ' There is no Try here, so a source that is Nothing makes For Each throw and the
        ' constructor fails.
        For Each tmpElement As GalraTix.IXVIVANMessData.IXVIVANMessElement In IXVIVANMessFeatures
            ' Every feature shares the one workspace reference this list holds, and list order
            ' follows source order, so the first element becomes index 0.
            Me.Add(New ViewModel_Feature(tmpElement, i_VM_Workspace))
        Next
    End Sub

#End Region

#Region " Public Properties"

    ''' <summary>
    ''' The value lives in the workspace settings, so every holder of that settings object sees the
    ''' change. Only this object raises the notification.
    ''' </summary>
    Public Property SOLFileName As String
        Get
            ' Read through on each call and not cached, so a change made directly on the settings
            ' object shows up on the next read. It throws if the workspace or its settings are
            ' Nothing.
            Return i_VM_Workspace.VM_Settings.SOLFileName
        End Get
        Set(value As String)

            i_VM_Workspace.VM_Settings.SOLFileName = value
            ' The notification is raised even when the new value equals the old one. It comes
            ' after the store, so a listener that reads the property in its handler already sees
            ' the new value.
            OnPropertyChanged(New PropertyChangedEventArgs("SOLFileName"))
        End Set
    End Property

    ''' <summary>
    ''' The four views below start as Nothing. In this class only their setters assign them, so
    ''' whatever builds and groups a view must set it here before a binding can show it.
    ''' </summary>
    Protected _GroupedBySNR As ICollectionView
    Public Property GroupedBySNR As ICollectionView
        Get
            Return _GroupedBySNR
        End Get
        Set(value As ICollectionView)
            _GroupedBySNR = value
            ' Store first, then notify, the same order as the other setters, so handlers read the
            ' new view.
            OnPropertyChanged(New PropertyChangedEventArgs("GroupedBySNR"))
        End Set
    End Property

    Protected _GroupedByRegion As ICollectionView
    Public Property GroupedByRegion As ICollectionView
        Get
            Return _GroupedByRegion
        End Get
        Set(value As ICollectionView)
            _GroupedByRegion = value
            OnPropertyChanged(New PropertyChangedEventArgs("GroupedByRegion"))
        End Set
    End Property

    Protected _GroupedByBereich As ICollectionView
    Public Property GroupedByBereich As ICollectionView
        Get
            Return _GroupedByBereich
        End Get
        Set(value As ICollectionView)
            _GroupedByBereich = value
            OnPropertyChanged(New PropertyChangedEventArgs("GroupedByBereich"))
        End Set
    End Property

    ''' <summary>
    ''' Like the grouped views, this is only a holder; the class never refreshes or filters it.
    ''' </summary>
    Protected _Ungrouped As ICollectionView
    Public Property Ungrouped As ICollectionView
        Get
            Return _Ungrouped
        End Get
        Set(value As ICollectionView)
            _Ungrouped = value
            OnPropertyChanged(New PropertyChangedEventArgs("Ungrouped"))
        End Set
    End Property

    ''' <summary>
    ''' Only the constructors assign this field. The first constructor takes whatever it is given,
    ''' so a Nothing parent later breaks SOLFileName and every menu caption.
    ''' </summary>
    Protected i_VM_Workspace As ViewModel_Workspace
    Public ReadOnly Property VM_Workspace As ViewModel_Workspace
        Get
            Return i_VM_Workspace
        End Get
    End Property

    ''' <summary>
    ''' The numbers are given outright, so code that stores or compares the integer value sees 0 for
    ''' REPLACE and 1 for ADD.
    ''' </summary>
    Public Enum ENUM_HEADER
        REPLACE = 0
        ADD = 1
    End Enum

    ''' <summary>
    ''' Starts as ADD until something sets it.
    ''' </summary>
    Protected _Header As ENUM_HEADER = ENUM_HEADER.ADD
    Public Property Header As ENUM_HEADER
        Get
            Return _Header
        End Get
        Set(value As ENUM_HEADER)
            _Header = value
            ' Raised on every set, also when the value is unchanged.
            OnPropertyChanged(New PropertyChangedEventArgs("Header"))
        End Set
    End Property

    ''' <summary>
    ''' Created once by the field initializer and reused by MarkedFeatures, which never replaces the
    ''' instance.
    ''' </summary>
    Protected _MarkedFeatures As New MTObservableCollection(Of ViewModel_Feature)

    ''' <summary>
    ''' Rebuilt on every read. The same instance is cleared and refilled each time, so a caller
    ''' holding an earlier result sees its contents replaced on the next read.
    ''' </summary>
    Public ReadOnly Property MarkedFeatures() As MTObservableCollection(Of ViewModel_Feature)
        Get
            ' Clearing first drops features unmarked since the last read. For example, five
            ' features with two marked give a count of 2; after one is unmarked, the next read
            ' gives 1.
            _MarkedFeatures.Clear()

            ' The result keeps this list's order, so it is a filtered copy in the same sequence.
            For Each tmpVMFeature As ViewModel_Feature In Me
                If tmpVMFeature.IsMarkedToWrite = True Then
                    _MarkedFeatures.Add(tmpVMFeature)
                End If
            Next

            Return _MarkedFeatures
        End Get
    End Property

    ''' <summary>
    ''' The setter raises no change notification, so bindings keep the old instance after a
    ''' replacement.
    ''' </summary>
    Protected _IPDDefaults As New Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults
    ''' <summary>
    ''' Starts as a new default instance, so reading it never gives Nothing unless a caller assigns
    ''' Nothing.
    ''' </summary>
    Public Property IPDDefaults As Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults
        Get
            Return _IPDDefaults
        End Get
        Set(value As Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults)
            _IPDDefaults = value
        End Set
    End Property

#End Region

#Region " Commands and Methods"

#Region " Command Mark All / Unmark All"

    Private _Command_MarkAll As RelayCommand
    Public ReadOnly Property Command_MarkAll As RelayCommand
        Get

            If _Command_MarkAll Is Nothing Then
                ' Created on first access. Later reads return the same command instance, so
                ' bindings all share it.
                _Command_MarkAll = New RelayCommand(AddressOf OnClickExecute_MarkAll, AddressOf OnClickCanExecute_MarkAll)
            End If

            Return _Command_MarkAll
        End Get
    End Property

    ''' <summary>
    ''' Always True, so controls bound to the command stay enabled. Trace.Write("") writes an empty
    ''' trace entry each time the UI asks whether the command can run.
    ''' </summary>
    Private Function OnClickCanExecute_MarkAll() As Boolean
        Trace.Write("")

        Return True
    End Function

    Private Sub OnClickExecute_MarkAll()

        Try

            Trace.Write("OnClickExecute_MarkAll")

            ' An exception part way through stops the loop, and features already marked stay
            ' marked.
            For Each tmpVM_Feature As ViewModel_Feature In Me
                ' Each feature is assigned on its own, including those already marked, so any
                ' per-feature change notification fires once for each feature in the list.
                tmpVM_Feature.IsMarkedToWrite = True

            Next


        Catch ex As Exception
            ' Errors here go to GenericExeptionMessage with the handler name as context, not to a
            ' message box as in the handlers further down.
            GenericExeptionMessage(ex, "OnClickExecute_MarkAll")
        End Try
    End Sub

    Private _Command_UnmarkAll As RelayCommand
    Public ReadOnly Property Command_UnmarkAll As RelayCommand
        Get

            If _Command_UnmarkAll Is Nothing Then
                ' Same lazy creation as Command_MarkAll; one instance is shared by all bindings.
                _Command_UnmarkAll = New RelayCommand(AddressOf OnClickExecute_UnmarkAll, AddressOf OnClickCanExecute_UnmarkAll)
            End If

            Return _Command_UnmarkAll
        End Get
    End Property


    Private Function OnClickCanExecute_UnmarkAll() As Boolean
        Trace.Write("")

        Return True
    End Function

    Private Sub OnClickExecute_UnmarkAll()

        Try

            Trace.Write("OnClickExecute_UnmarkAll")

            ' An exception part way through stops the loop, and features already unmarked stay
            ' unmarked.
            For Each tmpVM_Feature As ViewModel_Feature In Me
                ' The mirror of MarkAll: every feature is set to False, whatever its state.
                tmpVM_Feature.IsMarkedToWrite = False

            Next


        Catch ex As Exception
            GenericExeptionMessage(ex, "OnClickExecute_UnmarkAll")
        End Try
    End Sub

#End Region

#Region " Command Mark Selected/ Unmark Selected"

    Private _Command_MarkSelected_OrderedByGroups As RelayCommand
    Public ReadOnly Property Command_MarkSelected_OrderedByGroups As RelayCommand
        Get

            If _Command_MarkSelected_OrderedByGroups Is Nothing Then
                ' Created once on first read, like the other commands.
                _Command_MarkSelected_OrderedByGroups = New RelayCommand(AddressOf OnClickExecute_Command_MarkSelected_OrderedByGroups, AddressOf OnClickCanExecute_Command_MarkSelected_OrderedByGroups)
            End If

            Return _Command_MarkSelected_OrderedByGroups
        End Get
    End Property

    Private Function OnClickCanExecute_Command_MarkSelected_OrderedByGroups() As Boolean
        Trace.Write("OnClickCanExecute_Command_AssignStandardPart")

        Return True
    End Function

    ''' <summary>
    ''' The body writes one trace entry and changes no feature's mark.
    ''' </summary>
    Private Sub OnClickExecute_Command_MarkSelected_OrderedByGroups()

        Try

            Trace.Write("OnClickExecute_Command_MarkSelected_OrderedByGroups")

        Catch ex As Exception
            ' Errors here are shown directly in a message box titled with the handler name.
            MessageBox.Show(ex.Message, "OnClickExecute_Command_MarkSelected_OrderedByGroups", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    Private _Command_UnMarkSelected_OrderedByGroups As RelayCommand
    Public ReadOnly Property Command_UnMarkSelected_OrderedByGroups As RelayCommand
        Get

            If _Command_UnMarkSelected_OrderedByGroups Is Nothing Then
                _Command_UnMarkSelected_OrderedByGroups = New RelayCommand(AddressOf OnClickExecute_Command_UnMarkSelected_OrderedByGroups, AddressOf OnClickCanExecute_Command_UnMarkSelected_OrderedByGroups)
            End If

            Return _Command_UnMarkSelected_OrderedByGroups
        End Get
    End Property

    Private Function OnClickCanExecute_Command_UnMarkSelected_OrderedByGroups() As Boolean
        Trace.Write("OnClickCanExecute_Command_AssignStandardPart")

        Return True
    End Function

    ''' <summary>
    ''' Like the Mark Selected handler, this writes a trace entry and leaves every feature as it is.
    ''' </summary>
    Private Sub OnClickExecute_Command_UnMarkSelected_OrderedByGroups()

        Try

            Trace.Write("OnClickExecute_Command_UnMarkSelected_OrderedByGroups")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "OnClickExecute_Command_UnMarkSelected_OrderedByGroups", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub
#End Region

#Region " MenuItem Header"

    Public ReadOnly Property MenuItem_MarkAll_Header As String
        Get
            ' Read again on every get in the currently selected language. Nothing in this class
            ' raises a notification for the captions, so bound menus do not update on their own
            ' when the language changes.
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_MarkAll.Header")
        End Get
    End Property

    ''' <summary>
    ''' Every caption uses the same lookup, with the key built as the menu item name plus ".Header";
    ''' a new caption needs a matching resource key.
    ''' </summary>
    Public ReadOnly Property MenuItem_UnmarkAll_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_UnmarkAll.Header")
        End Get
    End Property

    Public ReadOnly Property MenuItem_MarkSelected_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_MarkSelected.Header")
        End Get
    End Property

    Public ReadOnly Property MenuItem_UnmarkSelected_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_UnmarkSelected.Header")
        End Get
    End Property

    Public ReadOnly Property MenuItem_SelectMarked_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_SelectMarked.Header")
        End Get
    End Property

    Public ReadOnly Property MenuItem_UseMarkedForAlignment_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_UseMarkedForAlignment.Header")
        End Get
    End Property

    Public ReadOnly Property MenuItem_MarkByColor_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_MarkByColor.Header")
        End Get
    End Property

    Public ReadOnly Property MenuItem_UpdateCandidates_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_UpdateCandidates.Header")
        End Get
    End Property

    Public ReadOnly Property MenuItem_ConvertionCandidates_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_ConvertionCandidates.Header")
        End Get
    End Property

    Public ReadOnly Property MenuItem_DeletionCandidates_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_DeletionCandidates.Header")
        End Get
    End Property

    Public ReadOnly Property MenuItem_AdditionCandidates_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_AdditionCandidates.Header")
        End Get
    End Property

    Public ReadOnly Property MenuItem_EqualCandidates_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_EqualCandidates.Header")
        End Get
    End Property

    Public ReadOnly Property MenuItem_VectorPoints_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_VectorPoints.Header")
        End Get
    End Property

    Public ReadOnly Property MenuItem_MarkByType_Header As String
        Get
            Return StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MenuItem_MarkByType.Header")
        End Get
    End Property

#End Region

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns the first feature whose ID matches exactly, using ordinal and case-sensitive
    ''' comparison, or Nothing if none matches. A Nothing ID matches a feature whose ID is also
    ''' Nothing.
    ''' </summary>
    Public Function FindByID(ByVal ID As String) As ViewModel_Feature
        ' Stays Nothing unless a match is found, so no match, an empty list and an exception all
        ' return Nothing.
        Dim Result As ViewModel_Feature = Nothing

        Try
            For Each tmpFeature As ViewModel_Feature In Me
                ' The shared String.Equals compares by ordinal and case, so "A1" does not match
                ' "a1".
                If String.Equals(tmpFeature.ID, ID) Then
                    Result = tmpFeature
                    ' Leaving at the first match means that, when IDs repeat, the earliest feature
                    ' in list order is returned and later ones are never reached.
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' The error is shown to the user and not rethrown; the caller gets Nothing and cannot
            ' tell an error from a miss.
            MessageBox.Show(ex.Message, "ViewModel_Features - FindByID()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Returns True when both passes finish, including when nothing is a candidate, and False when
    ''' an exception is caught. For example, four features of which the second and fourth are
    ''' candidates leave two features and return True.
    ''' </summary>
    Public Function Remove_DeletionCandidates() As Boolean
        Dim Result As Boolean = False
        Dim tmpFeaturesToBeRemoved As List(Of ViewModel_Feature)

        Try
            ' Candidates are gathered in a separate list first because removing items from this
            ' collection while For Each is still walking it would make the enumerator throw.
            tmpFeaturesToBeRemoved = New List(Of ViewModel_Feature)

            ' ------------------------------------
            '   build list of all deletion candidates
            ' ------------------------------------
            For Each tmpVM_Feature As ViewModel_Feature In Me
                ' A deletion candidate is a feature found in PP but not present in SOL.
                If tmpVM_Feature.IsFoundInPPButNotPresentInSOL = True Then
                    tmpFeaturesToBeRemoved.Add(tmpVM_Feature)
                End If
            Next

            ' ------------------------------------
            '   Remove all elements from List of "Deletion Candidates" (tmpFeaturesToBeRemoved)
            ' ------------------------------------
            For Each tmpFeature As ViewModel_Feature In tmpFeaturesToBeRemoved
                ' Remove takes the first equal item and its Boolean result is ignored. If an
                ' exception stops this loop, the features already removed stay removed and the
                ' method returns False.
                Me.Remove(tmpFeature)
            Next

            Result = True

        Catch ex As Exception
            ' The message box is the only report of the error; the caller sees only the False
            ' result.
            MessageBox.Show(ex.Message, "ViewModel_Features - Remove_DeletionCandidates()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Return Result
    End Function

#End Region

End Class
End Namespace
