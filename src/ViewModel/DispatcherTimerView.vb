' Wraps a WPF DispatcherTimer for data binding, and also drives a second timer,
' DispatcherTimer_PP, owned by the workspace ViewModel. Each setter first writes to the relevant
' timer and then raises PropertyChanged, so bound views re-read the new value. The workspace and
' timer passed to the constructor must be set before any timer property is used.
Imports System.ComponentModel
Imports System.Windows.Threading
Namespace ViewModel
''' <summary>
''' ViewModel für Objekt DispatcherTimer
''' </summary>
Public Class DispatcherTimerView
    Implements INotifyPropertyChanged

#Region "Member"

    Private _DispatcherTimer As DispatcherTimer
    Private _VM_Workspace As ViewModel_Workspace

#End Region 'Member

#Region "Constructors"

    ''' <summary>
    ''' konstruiert eine ViewModel für einen DispatcherTimer
    ''' </summary>
    ''' <param name="_VM_Workspace">zugehöriges ViewModel des Workspace</param>
    ''' <param name="_DispatcherTimer">DispatcherTimer</param>
    Sub New(ByRef _VM_Workspace As ViewModel_Workspace, _
            ByVal _DispatcherTimer As DispatcherTimer)

        Me.VM_Workspace = _VM_Workspace

        Me.DispatcherTimer = _DispatcherTimer

    End Sub

#End Region 'Constructors

#Region "Properties"

    Public Property DispatcherTimer() As DispatcherTimer
        Get
            Return _DispatcherTimer
        End Get
        Set(ByVal Value As DispatcherTimer)
            _DispatcherTimer = Value
        End Set
    End Property

    Public Property VM_Workspace() As ViewModel_Workspace
        Get
            Return Me._VM_Workspace
        End Get
        Set(ByVal value As ViewModel_Workspace)
            Me._VM_Workspace = value
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the wrapped timer with no stored copy, so it needs
    ''' DispatcherTimer to be set.
    ''' </summary>
    Public Property IsEnabled() As Boolean
        Get
            Return DispatcherTimer.IsEnabled
        End Get
        Set(ByVal Value As Boolean)
            DispatcherTimer.IsEnabled = Value
            OnPropertyChanged("IsEnabled")
        End Set
    End Property

    ''' <summary>
    ''' The getter returns this last-set value rather than reading DispatcherTimer_PP.IsEnabled, so
    ''' changes made to that timer elsewhere are not reflected here.
    ''' </summary>
    Protected _IsEnabled_DispatcherTimerPP As Boolean
    Public Property IsEnabled_DispatcherTimerPP() As Boolean
        Get
            Return _IsEnabled_DispatcherTimerPP
        End Get
        Set(ByVal Value As Boolean)
            _IsEnabled_DispatcherTimerPP = Value
            If Value = True Then
                VM_Workspace.DispatcherTimer_PP.IsEnabled = True
            Else
                VM_Workspace.DispatcherTimer_PP.IsEnabled = False
            End If

            OnPropertyChanged("IsEnabled_DispatcherTimerPP")
        End Set
    End Property

    Public Property Interval_DispatcherTimerPP() As Integer
        Get
            ' Returns the whole seconds of the interval and drops the 10 ms, so an interval set
            ' with 75 reads back as 75.
            Return CInt(Math.Truncate(VM_Workspace.DispatcherTimer_PP.Interval.TotalSeconds))
        End Get
        Set(ByVal Value As Integer)
            ' The TimeSpan arguments are days, hours, minutes, seconds and milliseconds, so Value
            ' 75 gives 00:01:15.010. A negative Value gives a negative span, which DispatcherTimer
            ' rejects with an exception.
            VM_Workspace.DispatcherTimer_PP.Interval = New System.TimeSpan(0, 0, 0, Value, 10)
            OnPropertyChanged("Interval_DispatcherTimerPP")
        End Set
    End Property

#End Region 'Properties

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged As PropertyChangedEventHandler _
       Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Uses Me as the sender; with no subscribers, RaiseEvent does nothing.
    ''' </summary>
    Public Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region 'INotifyPropertyChanged

End Class
End Namespace
