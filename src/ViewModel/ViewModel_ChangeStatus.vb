' Tracks, for one feature, which of its values have changed and why, and derives from that whether
' the whole feature is marked for writing. Each tracked value has a Boolean flag property and a
' reason property backed by a list of strings, and every setter raises PropertyChanged so bound
' views refresh. Update_ChangeStatus reads the flags, the feature's SOL comment lines and the
' dimension flags under VM_FeatureInPP, then sets IsChangeFeature. That setter copies the result
' into the feature's IsMarkedToWrite and, on False, runs Reset_ChangeStatus to clear every flag,
' reason list and SOL line status. The feature reference given to the constructor must not be
' Nothing before IsChangeFeature is set or either method runs, because all of them dereference it.
Option Explicit On 
Option Strict On

Imports System.ComponentModel
Imports System.Windows
Imports GalraTix.IXVIVANMessData

Namespace ViewModel
    ''' <summary>
    ''' Marked for serialization, so the flag fields, the reason lists and the two view model
    ''' references are part of the serialized state of an instance.
    ''' </summary>
    <Serializable>
    Public Class ViewModel_ChangeStatus : Implements INotifyPropertyChanged

#Region "Fields"

        ''' <summary>
        ''' Workspace view model handed in by the constructor and kept for the lifetime of this
        ''' object.
        ''' </summary>
        Private i_VM_Workspace As ViewModel_Workspace
        ''' <summary>
        ''' Feature whose change state is tracked here. IsChangeFeature writes its IsMarkedToWrite,
        ''' both methods walk its SOLComments, and Update_ChangeStatus reads its VM_FeatureInPP
        ''' dimensions. It is stored without a null check, so a Nothing here only fails when one of
        ''' those members runs.
        ''' </summary>
        Private i_VM_Feature As ViewModel_Feature
        ''' <summary>
        ''' Aggregate flag behind IsChangeFeature. It starts as False, the Boolean default, and is
        ''' normally written through the property, so the feature's IsMarkedToWrite stays in step
        ''' with it.
        ''' </summary>
        Protected _IsChangeFeature As Boolean
        ''' <summary>
        ''' Per-value flags all start False, so a new instance reports no change until a caller sets
        ''' one. No setter compares old and new values, so writing the same value again still raises
        ''' PropertyChanged.
        ''' </summary>
        Protected _IsChangeOn_ID As Boolean = False
        ''' <summary>
        ''' Reset_ChangeStatus does not assign this flag. It is recomputed from the feature's SOL
        ''' comment lines at the start of every Update_ChangeStatus call, so its value only lasts
        ''' until the next update.
        ''' </summary>
        Protected _IsChangeOnSOL_Comment As Boolean = False

        ''' <summary>
        ''' Flags for X, Y, Z, I, J, K, I1, J1 and K1. Every one of them takes part in the all-False
        ''' test in Update_ChangeStatus and is cleared by Reset_ChangeStatus.
        ''' </summary>
        Protected _IsChangeOn_X As Boolean = False
        Protected _IsChangeOn_Y As Boolean = False
        Protected _IsChangeOn_Z As Boolean = False
        Protected _IsChangeOn_I As Boolean = False
        Protected _IsChangeOn_J As Boolean = False
        Protected _IsChangeOn_K As Boolean = False
        Protected _IsChangeOn_I1 As Boolean = False
        Protected _IsChangeOn_J1 As Boolean = False
        Protected _IsChangeOn_K1 As Boolean = False

        ''' <summary>
        ''' Flags for Durchmesser, Breite and Länge. They follow the same rules as the coordinate
        ''' flags: included in the aggregate test and cleared on reset.
        ''' </summary>
        Protected _IsChangeOn_Durchmesser As Boolean = False
        Protected _IsChangeOn_Breite As Boolean = False
        Protected _IsChangeOn_Länge As Boolean = False
        ''' <summary>
        ''' First of the OTol flags. There are seven OTol axes (X, Y, Z, D, L, A, B), matched one to
        ''' one by the UTol flags below.
        ''' </summary>
        Protected _IsChangeOn_XAxis_OTol As Boolean = False

        Protected _IsChangeOn_YAxis_OTol As Boolean = False
        Protected _IsChangeOn_ZAxis_OTol As Boolean = False

        Protected _IsChangeOn_DAxis_OTol As Boolean = False
        Protected _IsChangeOn_LAxis_OTol As Boolean = False
        Protected _IsChangeOn_AAxis_OTol As Boolean = False
        Protected _IsChangeOn_BAxis_OTol As Boolean = False


        ''' <summary>
        ''' UTol flags, one per axis, mirroring the seven OTol flags above.
        ''' </summary>
        Protected _IsChangeOn_XAxis_UTol As Boolean = False
        Protected _IsChangeOn_YAxis_UTol As Boolean = False
        Protected _IsChangeOn_ZAxis_UTol As Boolean = False
        Protected _IsChangeOn_DAxis_UTol As Boolean = False
        Protected _IsChangeOn_LAxis_UTol As Boolean = False
        Protected _IsChangeOn_AAxis_UTol As Boolean = False
        Protected _IsChangeOn_BAxis_UTol As Boolean = False
        ''' <summary>
        ''' Flags for the two RefFeat entries, also part of the aggregate test and the reset.
        ''' </summary>
        Protected _IsChangeOn_RefFeat1 As Boolean = False
        Protected _IsChangeOn_RefFeat2 As Boolean = False

        ''' <summary>
        ''' One reason list per flag, created together with the instance, so Clear, Add and
        ''' String.Join in the reason properties never meet a Nothing list. A list keeps every
        ''' reason added since its last clear, in the order they were added.
        ''' </summary>
        Protected _IsChangeOn_ID_Reason As New List(Of String)
        Protected _IsChangeOn_X_Reason As New List(Of String)
        Protected _IsChangeOn_Y_Reason As New List(Of String)
        Protected _IsChangeOn_Z_Reason As New List(Of String)
        Protected _IsChangeOn_I_Reason As New List(Of String)
        Protected _IsChangeOn_J_Reason As New List(Of String)
        Protected _IsChangeOn_K_Reason As New List(Of String)
        Protected _IsChangeOn_I1_Reason As New List(Of String)
        Protected _IsChangeOn_J1_Reason As New List(Of String)
        Protected _IsChangeOn_K1_Reason As New List(Of String)

        Protected _IsChangeOn_Durchmesser_Reason As New List(Of String)
        Protected _IsChangeOn_Breite_Reason As New List(Of String)
        Protected _IsChangeOn_Länge_Reason As New List(Of String)
        Protected _IsChangeOn_XAxis_OTol_Reason As New List(Of String)
        Protected _IsChangeOn_YAxis_OTol_Reason As New List(Of String)
        Protected _IsChangeOn_ZAxis_OTol_Reason As New List(Of String)
        Protected _IsChangeOn_DAxis_OTol_Reason As New List(Of String)
        Protected _IsChangeOn_AAxis_OTol_Reason As New List(Of String)
        Protected _IsChangeOn_BAxis_OTol_Reason As New List(Of String)
        Protected _IsChangeOn_LAxis_OTol_Reason As New List(Of String)
        Protected _IsChangeOn_XAxis_UTol_Reason As New List(Of String)
        Protected _IsChangeOn_YAxis_UTol_Reason As New List(Of String)
        Protected _IsChangeOn_ZAxis_UTol_Reason As New List(Of String)
        Protected _IsChangeOn_DAxis_UTol_Reason As New List(Of String)
        Protected _IsChangeOn_AAxis_UTol_Reason As New List(Of String)
        Protected _IsChangeOn_BAxis_UTol_Reason As New List(Of String)
        Protected _IsChangeOn_LAxis_UTol_Reason As New List(Of String)
        Protected _IsChangeOn_RefFeat1_Reason As New List(Of String)
        Protected _IsChangeOn_RefFeat2_Reason As New List(Of String)
#End Region ' Fields

#Region "Properties"

        ''' <summary>
        ''' Only stores the two references. ByRef on reference types would let the constructor
        ''' reassign the caller's variables, but here they are only read, so passing them ByVal
        ''' would behave the same for this code.
        ''' </summary>
        Public Sub New(ByRef VM_Feature As ViewModel_Feature, ByRef VM_Workspace As ViewModel_Workspace)
            i_VM_Feature = VM_Feature
            i_VM_Workspace = VM_Workspace
        End Sub

        ''' <summary>
        ''' Aggregate change flag. Setting it also decides whether the feature is written: True
        ''' marks it, and False first wipes all tracked change state and then unmarks it.
        ''' Update_ChangeStatus is the usual writer, but any binding or caller that sets it gets the
        ''' same side effects.
        ''' </summary>
        Public Property IsChangeFeature As Boolean
            Get
                Return _IsChangeFeature
            End Get
            Set(ByVal updatedEntry As Boolean)
                ' The field is assigned before the reset, so any PropertyChanged handler that
                ' reads IsChangeFeature while Reset_ChangeStatus clears the other properties
                ' already sees the new False value.
                _IsChangeFeature = updatedEntry
                If updatedEntry = False Then
                    ' Clears all per-value flags, all reason lists and the status of each SOL
                    ' comment line. Its Boolean result is not checked here. If it fails, it shows
                    ' its own message box and this setter still goes on to unmark the feature.
                    Reset_ChangeStatus()
                    ' Unmarks the feature after the reset, so both the feature and this object end
                    ' up in the unchanged state.
                    i_VM_Feature.IsMarkedToWrite = False
                Else
                    ' Any True assignment marks the feature, even if no per-value flag is set. The
                    ' flags are not consulted here, only in Update_ChangeStatus.
                    i_VM_Feature.IsMarkedToWrite = True
                End If
                ' Raised last, after IsMarkedToWrite and the reset have been applied, so listeners
                ' reacting to this name see the finished state.
                OnPropertyChanged("IsChangeFeature")
            End Set
        End Property

        ''' <summary>
        ''' Plain flag property. It stores the value and raises PropertyChanged with a literal name.
        ''' That literal must stay identical to the property name or WPF bindings to it will not
        ''' refresh. The same pattern repeats for every Boolean flag below.
        ''' </summary>
        Public Property IsChangeOn_ID As Boolean
            Get
                Return _IsChangeOn_ID
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_ID = updatedEntry
                OnPropertyChanged("IsChangeOn_ID")
            End Set
        End Property

        ''' <summary>
        ''' Set by Update_ChangeStatus to True when at least one SOL comment line of the feature is
        ''' flagged as changed, otherwise False. It is one of the inputs to the aggregate test.
        ''' </summary>
        Public Property IsChangeOnSOL_Comment As Boolean
            Get
                Return _IsChangeOnSOL_Comment
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOnSOL_Comment = updatedEntry
                OnPropertyChanged("IsChangeOnSOL_Comment")
            End Set
        End Property

        ''' <summary>
        ''' Coordinate flag. Any True value among these is enough to make Update_ChangeStatus set
        ''' IsChangeFeature to True.
        ''' </summary>
        Public Property IsChangeOn_X As Boolean
            Get
                Return _IsChangeOn_X
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_X = updatedEntry
                OnPropertyChanged("IsChangeOn_X")
            End Set
        End Property

        Public Property IsChangeOn_Y As Boolean
            Get
                Return _IsChangeOn_Y
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_Y = updatedEntry
                OnPropertyChanged("IsChangeOn_Y")
            End Set
        End Property

        Public Property IsChangeOn_Z As Boolean
            Get
                Return _IsChangeOn_Z
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_Z = updatedEntry
                OnPropertyChanged("IsChangeOn_Z")
            End Set
        End Property

        Public Property IsChangeOn_I As Boolean
            Get
                Return _IsChangeOn_I
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_I = updatedEntry
                OnPropertyChanged("IsChangeOn_I")
            End Set
        End Property

        Public Property IsChangeOn_J As Boolean
            Get
                Return _IsChangeOn_J
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_J = updatedEntry
                OnPropertyChanged("IsChangeOn_J")
            End Set
        End Property

        Public Property IsChangeOn_K As Boolean
            Get
                Return _IsChangeOn_K
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_K = updatedEntry
                OnPropertyChanged("IsChangeOn_K")
            End Set
        End Property

        ''' <summary>
        ''' I1, J1 and K1 have their own flags and reasons, separate from I, J and K, and are
        ''' checked and reset independently of them.
        ''' </summary>
        Public Property IsChangeOn_I1 As Boolean
            Get
                Return _IsChangeOn_I1
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_I1 = updatedEntry
                OnPropertyChanged("IsChangeOn_I1")
            End Set
        End Property

        Public Property IsChangeOn_J1 As Boolean
            Get
                Return _IsChangeOn_J1
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_J1 = updatedEntry
                OnPropertyChanged("IsChangeOn_J1")
            End Set
        End Property

        Public Property IsChangeOn_K1 As Boolean
            Get
                Return _IsChangeOn_K1
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_K1 = updatedEntry
                OnPropertyChanged("IsChangeOn_K1")
            End Set
        End Property

        ''' <summary>
        ''' Durchmesser flag. It is cleared by Reset_ChangeStatus and only affects IsChangeFeature
        ''' through Update_ChangeStatus.
        ''' </summary>
        Public Property IsChangeOn_Durchmesser As Boolean
            Get
                Return _IsChangeOn_Durchmesser
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_Durchmesser = updatedEntry
                OnPropertyChanged("IsChangeOn_Durchmesser")
            End Set
        End Property

        Public Property IsChangeOn_Breite As Boolean
            Get
                Return _IsChangeOn_Breite
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_Breite = updatedEntry
                OnPropertyChanged("IsChangeOn_Breite")
            End Set
        End Property

        Public Property IsChangeOn_Länge As Boolean
            Get
                Return _IsChangeOn_Länge
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_Länge = updatedEntry
                OnPropertyChanged("IsChangeOn_Länge")
            End Set
        End Property

        ''' <summary>
        ''' OTol flag for the X axis. The seven OTol setters are identical apart from the name they
        ''' report.
        ''' </summary>
        Public Property IsChangeOn_XAxis_OTol As Boolean
            Get
                Return _IsChangeOn_XAxis_OTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_XAxis_OTol = updatedEntry
                OnPropertyChanged("IsChangeOn_XAxis_OTol")
            End Set
        End Property

        Public Property IsChangeOn_YAxis_OTol As Boolean
            Get
                Return _IsChangeOn_YAxis_OTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_YAxis_OTol = updatedEntry
                OnPropertyChanged("IsChangeOn_YAxis_OTol")
            End Set
        End Property

        Public Property IsChangeOn_ZAxis_OTol As Boolean
            Get
                Return _IsChangeOn_ZAxis_OTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_ZAxis_OTol = updatedEntry
                OnPropertyChanged("IsChangeOn_ZAxis_OTol")
            End Set
        End Property

        Public Property IsChangeOn_DAxis_OTol As Boolean
            Get
                Return _IsChangeOn_DAxis_OTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_DAxis_OTol = updatedEntry
                OnPropertyChanged("IsChangeOn_DAxis_OTol")
            End Set
        End Property

        Public Property IsChangeOn_LAxis_OTol As Boolean
            Get
                Return _IsChangeOn_LAxis_OTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_LAxis_OTol = updatedEntry
                OnPropertyChanged("IsChangeOn_LAxis_OTol")
            End Set
        End Property

        Public Property IsChangeOn_AAxis_OTol As Boolean
            Get
                Return _IsChangeOn_AAxis_OTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_AAxis_OTol = updatedEntry
                OnPropertyChanged("IsChangeOn_AAxis_OTol")
            End Set
        End Property

        Public Property IsChangeOn_BAxis_OTol As Boolean
            Get
                Return _IsChangeOn_BAxis_OTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_BAxis_OTol = updatedEntry
                OnPropertyChanged("IsChangeOn_BAxis_OTol")
            End Set
        End Property

        ''' <summary>
        ''' UTol flag for the X axis. It has the same semantics as its OTol counterpart but is
        ''' stored and reset on its own.
        ''' </summary>
        Public Property IsChangeOn_XAxis_UTol As Boolean
            Get
                Return _IsChangeOn_XAxis_UTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_XAxis_UTol = updatedEntry
                OnPropertyChanged("IsChangeOn_XAxis_UTol")
            End Set
        End Property

        Public Property IsChangeOn_YAxis_UTol As Boolean
            Get
                Return _IsChangeOn_YAxis_UTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_YAxis_UTol = updatedEntry
                OnPropertyChanged("IsChangeOn_YAxis_UTol")
            End Set
        End Property

        Public Property IsChangeOn_ZAxis_UTol As Boolean
            Get
                Return _IsChangeOn_ZAxis_UTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_ZAxis_UTol = updatedEntry
                OnPropertyChanged("IsChangeOn_ZAxis_UTol")
            End Set
        End Property

        Public Property IsChangeOn_DAxis_UTol As Boolean
            Get
                Return _IsChangeOn_DAxis_UTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_DAxis_UTol = updatedEntry
                OnPropertyChanged("IsChangeOn_DAxis_UTol")
            End Set
        End Property

        Public Property IsChangeOn_LAxis_UTol As Boolean
            Get
                Return _IsChangeOn_LAxis_UTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_LAxis_UTol = updatedEntry
                OnPropertyChanged("IsChangeOn_LAxis_UTol")
            End Set
        End Property

        Public Property IsChangeOn_AAxis_UTol As Boolean
            Get
                Return _IsChangeOn_AAxis_UTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_AAxis_UTol = updatedEntry
                OnPropertyChanged("IsChangeOn_AAxis_UTol")
            End Set
        End Property

        Public Property IsChangeOn_BAxis_UTol As Boolean
            Get
                Return _IsChangeOn_BAxis_UTol
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_BAxis_UTol = updatedEntry
                OnPropertyChanged("IsChangeOn_BAxis_UTol")
            End Set
        End Property

        ''' <summary>
        ''' RefFeat1 flag. It is the second-to-last term of the all-False chain in
        ''' Update_ChangeStatus, followed only by RefFeat2 and the dimension marker.
        ''' </summary>
        Public Property IsChangeOn_RefFeat1 As Boolean
            Get
                Return _IsChangeOn_RefFeat1
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_RefFeat1 = updatedEntry
                OnPropertyChanged("IsChangeOn_RefFeat1")
            End Set
        End Property

        Public Property IsChangeOn_RefFeat2 As Boolean
            Get
                Return _IsChangeOn_RefFeat2
            End Get
            Set(ByVal updatedEntry As Boolean)
                _IsChangeOn_RefFeat2 = updatedEntry
                OnPropertyChanged("IsChangeOn_RefFeat2")
            End Set
        End Property

        ''' <summary>
        ''' Reason text built from a list rather than held as one string. The getter joins all
        ''' collected reasons with CRLF. The setter appends any non-empty value and clears the list
        ''' on Nothing or "". Example: setting "a", then "b" makes the getter return "a" &amp;
        ''' vbCrLf &amp; "b", and setting "" makes it return "" again. Writing the getter's own
        ''' result back appends that joined text as one more entry instead of replacing the list.
        ''' </summary>
        Public Property IsChangeOn_ID_Reason As String
            Get
                ' String.Join over an empty list yields "", never Nothing, so a bound text field
                ' always receives a string.
                Return String.Join(vbCrLf, _IsChangeOn_ID_Reason)
            End Get
            Set(value As String)
                ' Both Nothing and "" clear the list. A whitespace-only value such as " " is not
                ' empty to IsNullOrEmpty, so it is appended as a reason.
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_ID_Reason.Clear()
                Else
                    ' The text is not compared with existing entries, so setting the same reason
                    ' twice stores it twice and the joined text shows it twice.
                    _IsChangeOn_ID_Reason.Add(value)           ' Element anfügen
                End If
                ' Raised on both branches, including clearing a list that was already empty.
                ' Reset_ChangeStatus therefore fires one notification per reason property even
                ' when nothing was stored.
                OnPropertyChanged("IsChangeOn_ID_Reason")
            End Set
        End Property

        ''' <summary>
        ''' Same append-or-clear behaviour as the ID reason. A list of N entries joins to a string
        ''' with N - 1 CRLF separators.
        ''' </summary>
        Public Property IsChangeOn_X_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_X_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_X_Reason.Clear()
                Else
                    _IsChangeOn_X_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_X_Reason")
            End Set
        End Property

        Public Property IsChangeOn_Y_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_Y_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_Y_Reason.Clear()
                Else
                    _IsChangeOn_Y_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_Y_Reason")
            End Set
        End Property

        Public Property IsChangeOn_Z_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_Z_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_Z_Reason.Clear()
                Else
                    _IsChangeOn_Z_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_Z_Reason")
            End Set
        End Property

        Public Property IsChangeOn_I_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_I_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_I_Reason.Clear()
                Else
                    _IsChangeOn_I_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_I_Reason")
            End Set
        End Property

        Public Property IsChangeOn_J_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_J_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_J_Reason.Clear()
                Else
                    _IsChangeOn_J_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_J_Reason")
            End Set
        End Property

        Public Property IsChangeOn_K_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_K_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_K_Reason.Clear()
                Else
                    _IsChangeOn_K_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_K_Reason")
            End Set
        End Property

        Public Property IsChangeOn_I1_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_I1_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_I1_Reason.Clear()
                Else
                    _IsChangeOn_I1_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_I1_Reason")
            End Set
        End Property

        Public Property IsChangeOn_J1_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_J1_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_J1_Reason.Clear()
                Else
                    _IsChangeOn_J1_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_J1_Reason")
            End Set
        End Property

        Public Property IsChangeOn_K1_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_K1_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_K1_Reason.Clear()
                Else
                    _IsChangeOn_K1_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_K1_Reason")
            End Set
        End Property

        ''' <summary>
        ''' Durchmesser reason. Reset_ChangeStatus clears it by assigning String.Empty, which takes
        ''' the clear branch.
        ''' </summary>
        Public Property IsChangeOn_Durchmesser_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_Durchmesser_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_Durchmesser_Reason.Clear()
                Else
                    _IsChangeOn_Durchmesser_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_Durchmesser_Reason")
            End Set
        End Property

        Public Property IsChangeOn_Breite_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_Breite_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_Breite_Reason.Clear()
                Else
                    _IsChangeOn_Breite_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_Breite_Reason")
            End Set
        End Property

        Public Property IsChangeOn_Länge_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_Länge_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_Länge_Reason.Clear()
                Else
                    _IsChangeOn_Länge_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_Länge_Reason")
            End Set
        End Property

        ''' <summary>
        ''' X-axis OTol reason. Each of the fourteen tolerance reasons has its own list, so OTol and
        ''' UTol texts for one axis never mix.
        ''' </summary>
        Public Property IsChangeOn_XAxis_OTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_XAxis_OTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_XAxis_OTol_Reason.Clear()
                Else
                    _IsChangeOn_XAxis_OTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_XAxis_OTol_Reason")
            End Set
        End Property

        Public Property IsChangeOn_YAxis_OTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_YAxis_OTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_YAxis_OTol_Reason.Clear()
                Else
                    _IsChangeOn_YAxis_OTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_YAxis_OTol_Reason")
            End Set
        End Property

        Public Property IsChangeOn_ZAxis_OTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_ZAxis_OTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_ZAxis_OTol_Reason.Clear()
                Else
                    _IsChangeOn_ZAxis_OTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_ZAxis_OTol_Reason")
            End Set
        End Property

        Public Property IsChangeOn_DAxis_OTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_DAxis_OTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_DAxis_OTol_Reason.Clear()
                Else
                    _IsChangeOn_DAxis_OTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_DAxis_OTol_Reason")
            End Set
        End Property

        Public Property IsChangeOn_AAxis_OTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_AAxis_OTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_AAxis_OTol_Reason.Clear()
                Else
                    _IsChangeOn_AAxis_OTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_AAxis_OTol_Reason")
            End Set
        End Property

        Public Property IsChangeOn_BAxis_OTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_BAxis_OTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_BAxis_OTol_Reason.Clear()
                Else
                    _IsChangeOn_BAxis_OTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_BAxis_OTol_Reason")
            End Set
        End Property

        Public Property IsChangeOn_LAxis_OTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_LAxis_OTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_LAxis_OTol_Reason.Clear()
                Else
                    _IsChangeOn_LAxis_OTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_LAxis_OTol_Reason")
            End Set
        End Property

        ''' <summary>
        ''' X-axis UTol reason, same pattern: append on non-empty text, clear on empty text, then
        ''' notify.
        ''' </summary>
        Public Property IsChangeOn_XAxis_UTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_XAxis_UTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_XAxis_UTol_Reason.Clear()
                Else
                    _IsChangeOn_XAxis_UTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_XAxis_UTol_Reason")
            End Set
        End Property

        Public Property IsChangeOn_YAxis_UTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_YAxis_UTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_YAxis_UTol_Reason.Clear()
                Else
                    _IsChangeOn_YAxis_UTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_YAxis_UTol_Reason")
            End Set
        End Property

        Public Property IsChangeOn_ZAxis_UTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_ZAxis_UTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_ZAxis_UTol_Reason.Clear()
                Else
                    _IsChangeOn_ZAxis_UTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_ZAxis_UTol_Reason")
            End Set
        End Property

        Public Property IsChangeOn_DAxis_UTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_DAxis_UTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_DAxis_UTol_Reason.Clear()
                Else
                    _IsChangeOn_DAxis_UTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_DAxis_UTol_Reason")
            End Set
        End Property

        Public Property IsChangeOn_AAxis_UTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_AAxis_UTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_AAxis_UTol_Reason.Clear()
                Else
                    _IsChangeOn_AAxis_UTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_AAxis_UTol_Reason")
            End Set
        End Property

        Public Property IsChangeOn_BAxis_UTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_BAxis_UTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_BAxis_UTol_Reason.Clear()
                Else
                    _IsChangeOn_BAxis_UTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_BAxis_UTol_Reason")
            End Set
        End Property

        Public Property IsChangeOn_LAxis_UTol_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_LAxis_UTol_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_LAxis_UTol_Reason.Clear()
                Else
                    _IsChangeOn_LAxis_UTol_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_LAxis_UTol_Reason")
            End Set
        End Property

        ''' <summary>
        ''' RefFeat1 reason. Like every reason list, it is emptied only by an empty assignment or by
        ''' Reset_ChangeStatus.
        ''' </summary>
        Public Property IsChangeOn_RefFeat1_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_RefFeat1_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_RefFeat1_Reason.Clear()
                Else
                    _IsChangeOn_RefFeat1_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_RefFeat1_Reason")
            End Set
        End Property

        ''' <summary>
        ''' RefFeat2 reason, the last of the reason properties that Reset_ChangeStatus clears.
        ''' </summary>
        Public Property IsChangeOn_RefFeat2_Reason As String
            Get
                Return String.Join(vbCrLf, _IsChangeOn_RefFeat2_Reason)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then      ' leere Liste / Collection leeren
                    _IsChangeOn_RefFeat2_Reason.Clear()
                Else
                    _IsChangeOn_RefFeat2_Reason.Add(value)           ' Element anfügen
                End If
                OnPropertyChanged("IsChangeOn_RefFeat2_Reason")
            End Set
        End Property
#End Region ' Properties

#Region "Methods"
        ''' <summary>
        ''' Returns the tracker to the unchanged state. It sets all 29 per-value flags to False,
        ''' empties all 29 reason lists, then clears the flag and reason on every SOL comment line
        ''' of the feature. It returns True only when all of that finishes. On an exception it shows
        ''' a warning box and returns False, and the assignments made before the failure stay in
        ''' effect. It does not set IsChangeFeature or IsChangeOnSOL_Comment, so calling it directly
        ''' leaves the feature's IsMarkedToWrite as it was.
        ''' </summary>
        Public Function Reset_ChangeStatus() As Boolean
            ' Stays False unless the last statement of the Try block is reached, so any exception
            ' yields False.
            Dim Success As Boolean = False

            Try
                ' The assignments go through the properties rather than the fields, so each one
                ' raises PropertyChanged and bound views drop their change indicators.
                IsChangeOn_ID = False
                IsChangeOn_X = False
                IsChangeOn_Y = False
                IsChangeOn_Z = False
                IsChangeOn_I = False
                IsChangeOn_J = False
                IsChangeOn_K = False
                IsChangeOn_I1 = False
                IsChangeOn_J1 = False
                IsChangeOn_K1 = False

                IsChangeOn_Durchmesser = False
                IsChangeOn_Breite = False
                IsChangeOn_Länge = False
                IsChangeOn_XAxis_OTol = False
                IsChangeOn_YAxis_OTol = False
                IsChangeOn_ZAxis_OTol = False
                IsChangeOn_DAxis_OTol = False
                IsChangeOn_AAxis_OTol = False
                IsChangeOn_LAxis_OTol = False
                IsChangeOn_BAxis_OTol = False
                IsChangeOn_XAxis_UTol = False
                IsChangeOn_YAxis_UTol = False
                IsChangeOn_ZAxis_UTol = False
                IsChangeOn_DAxis_UTol = False
                IsChangeOn_AAxis_UTol = False
                IsChangeOn_LAxis_UTol = False
                IsChangeOn_BAxis_UTol = False
                IsChangeOn_RefFeat1 = False
                IsChangeOn_RefFeat2 = False

                ' String.Empty takes the clear branch of each reason setter, so every list is
                ' emptied rather than given an empty entry.
                IsChangeOn_ID_Reason = String.Empty
                IsChangeOn_X_Reason = String.Empty
                IsChangeOn_Y_Reason = String.Empty
                IsChangeOn_Z_Reason = String.Empty
                IsChangeOn_I_Reason = String.Empty
                IsChangeOn_J_Reason = String.Empty
                IsChangeOn_K_Reason = String.Empty
                IsChangeOn_I1_Reason = String.Empty
                IsChangeOn_J1_Reason = String.Empty
                IsChangeOn_K1_Reason = String.Empty
                IsChangeOn_Durchmesser_Reason = String.Empty
                IsChangeOn_Breite_Reason = String.Empty
                IsChangeOn_Länge_Reason = String.Empty
                IsChangeOn_XAxis_OTol_Reason = String.Empty
                IsChangeOn_YAxis_OTol_Reason = String.Empty
                IsChangeOn_ZAxis_OTol_Reason = String.Empty
                IsChangeOn_DAxis_OTol_Reason = String.Empty
                IsChangeOn_AAxis_OTol_Reason = String.Empty
                IsChangeOn_LAxis_OTol_Reason = String.Empty
                IsChangeOn_BAxis_OTol_Reason = String.Empty

                IsChangeOn_XAxis_UTol_Reason = String.Empty
                IsChangeOn_YAxis_UTol_Reason = String.Empty
                IsChangeOn_ZAxis_UTol_Reason = String.Empty
                IsChangeOn_DAxis_UTol_Reason = String.Empty
                IsChangeOn_AAxis_UTol_Reason = String.Empty
                IsChangeOn_LAxis_UTol_Reason = String.Empty
                IsChangeOn_BAxis_UTol_Reason = String.Empty

                IsChangeOn_RefFeat1_Reason = String.Empty
                IsChangeOn_RefFeat2_Reason = String.Empty

                ' Clears the change state held on each SOL comment line of the feature. If
                ' SOLComments is Nothing, the For Each throws, the catch shows the warning and the
                ' function returns False after all flags and reasons above are already cleared.
                For Each SOLDefLine In i_VM_Feature.SOLComments
                    SOLDefLine.IsChangeOn_SOLDefinitionLine = False
                    SOLDefLine.IsChangeOn_SOLDefinitionLine_Reason = String.Empty
                Next

                ' Reached only when every flag, every reason and every SOL line has been cleared
                ' without an exception.
                Success = True
            Catch ex As Exception
                ' Any exception is shown as a modal warning instead of being passed to the caller.
                ' Callers learn of the failure only through the False return value.
                MessageBox.Show(ex.Message, "ViewModel_ChangeStatus - Reset_ChangeStatus()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            ' Assigning to the function name sets the return value. It holds False unless the Try
            ' block ran to its end.
            Reset_ChangeStatus = Success
        End Function

        ''' <summary>
        '''  Updating Feature propoerty IsChangeFeature if at leastone property of the current feature is an changed value and user selected the feature to write to PP
        ''' </summary>
        Public Function Update_ChangeStatus() As Boolean
            ' Runs in three steps, in this order: SOL comment lines, then the dimensions of
            ' VM_FeatureInPP, then the all-False test over every flag. The SOL step must come
            ' first because its result, IsChangeOnSOL_Comment, is one of the terms in that test.
            Dim Success As Boolean = False
            ' Marks a changed dimension for the final test. It starts False for each call.
            Dim DimChangeStaus As Boolean = False

            Try
                'Checking if Feature Child SOLComments has status IsChangeOn_SOLDefinitionLine = True
                IsChangeOnSOL_Comment = False
                ' The loop only ever switches the flag to True, and the line just above reset it
                ' to False first. Example: three lines flagged False, True, False leave
                ' IsChangeOnSOL_Comment True; no flagged line leaves it False.
                For Each SOLDefLine In i_VM_Feature.SOLComments
                    If SOLDefLine.IsChangeOn_SOLDefinitionLine = True Then
                        IsChangeOnSOL_Comment = True
                    End If
                Next

                'Adding Dimension ChangeStatus information to feature property IsChangeFeature
                If i_VM_Feature.VM_FeatureInPP IsNot Nothing AndAlso
                i_VM_Feature.VM_FeatureInPP.VM_Dimensions IsNot Nothing Then
                    ' Skipped entirely when VM_FeatureInPP or its VM_Dimensions is Nothing, so a
                    ' feature without dimension data is judged on its own flags only.
                    For Each Dimension As ViewModel_DimensionClass In i_VM_Feature.VM_FeatureInPP.VM_Dimensions
                        If Dimension.IsChangeOn_Dimension = True Then
                            ' One changed dimension is enough. Setting IsChangeFeature True here
                            ' also marks the feature for writing through that property's setter.
                            IsChangeFeature = True
                            DimChangeStaus = True
                            ' Leaves at the first changed dimension, returning True directly from
                            ' inside the Try block. The all-False test below is not evaluated in
                            ' this case, so the own flags cannot turn IsChangeFeature back to
                            ' False.
                            Return True
                        End If
                    Next

                End If

                'Updating IsFeatureChange regarding the changes of all Feature Properties
                If IsChangeOnSOL_Comment = False AndAlso IsChangeOn_ID = False AndAlso IsChangeOn_X = False AndAlso IsChangeOn_Y = False AndAlso
                   IsChangeOn_Z = False AndAlso IsChangeOn_I = False AndAlso IsChangeOn_J = False AndAlso IsChangeOn_K = False AndAlso
                   IsChangeOn_I1 = False AndAlso IsChangeOn_J1 = False AndAlso IsChangeOn_K1 = False AndAlso
                   IsChangeOn_Durchmesser = False AndAlso
                   IsChangeOn_Breite = False AndAlso IsChangeOn_Länge = False AndAlso
                   IsChangeOn_XAxis_OTol = False AndAlso IsChangeOn_YAxis_OTol = False AndAlso IsChangeOn_ZAxis_OTol = False AndAlso
                   IsChangeOn_DAxis_OTol = False AndAlso IsChangeOn_AAxis_OTol = False AndAlso IsChangeOn_LAxis_OTol = False AndAlso
                   IsChangeOn_BAxis_OTol = False AndAlso
                   IsChangeOn_XAxis_UTol = False AndAlso IsChangeOn_YAxis_UTol = False AndAlso IsChangeOn_ZAxis_UTol = False AndAlso
                   IsChangeOn_DAxis_UTol = False AndAlso IsChangeOn_AAxis_UTol = False AndAlso IsChangeOn_LAxis_UTol = False AndAlso
                   IsChangeOn_BAxis_UTol = False AndAlso
                   IsChangeOn_RefFeat1 = False AndAlso IsChangeOn_RefFeat2 = False AndAlso
                   DimChangeStaus = False Then
                    ' All inputs are False. Setting IsChangeFeature False runs Reset_ChangeStatus
                    ' and unmarks the feature. At this point every flag is already False, so the
                    ' reset mainly empties reason lists and SOL line reasons left behind, for
                    ' example a reason "x" still held after its flag was turned off.
                    IsChangeFeature = False
                Else
                    ' At least one flag or the SOL comment state is True. The setter marks the
                    ' feature for writing, and PropertyChanged fires even if IsChangeFeature was
                    ' already True.
                    IsChangeFeature = True
                End If


                ' Reached only through the all-flags branch. The early dimension return skips it
                ' and returns True on its own.
                Success = True
            Catch ex As Exception
                ' An exception, for example from a Nothing SOLComments, is shown as a warning. The
                ' function then returns False, and IsChangeFeature keeps whatever value it had
                ' before the call.
                MessageBox.Show(ex.Message, "ViewModel_ChangeStatus - Update_ChangeStatus()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            ' Holds True unless an exception was caught.
            Update_ChangeStatus = Success
        End Function

#End Region ' Methods

#Region "INotifyPropertyChanged"
        ''' <summary>
        ''' Standard change notification that bound views subscribe to. Every property setter and
        ''' both methods report through it.
        ''' </summary>
        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Overridable, so a derived class can add handling around each notification. Every setter
        ''' in this class passes a literal property name.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so setters work the same
            ' whether or not a view is bound. The event is raised on the calling thread.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

#End Region
    End Class
End Namespace
