' Builds the status bar's view model: a main-activity text, a timer text, a progress text and a
' progress bar, all created on the same workspace. The constructor starts the main activity at the
' localised Ready text and leaves the timer and progress texts empty. The progress bar starts
' collapsed. VM_PCD and SliderValue are passed straight through to the workspace, so they need the
' workspace-taking constructor to have run. Setters raise PropertyChanged with literal names,
' except SliderWidth, which raises none.
Imports System.ComponentModel
Imports System.Windows

Namespace ViewModel
<Serializable()>
Public Class ViewModel_StatusBar
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Leaves the workspace and all child view models as Nothing. Reading VM_PCD or SliderValue on
    ''' such an instance fails.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByRef VM_Workspace As ViewModel_Workspace)

        Try
            ' This instance replaces the application resource "AppStatusBar" only when an existing
            ' resource under that key is already a ViewModel_StatusBar. Otherwise nothing is
            ' registered, and views bound to that key keep their old object.
            If TryCast(Application.Current.TryFindResource("AppStatusBar"), ViewModel_StatusBar) IsNot Nothing Then
                Application.Current.Resources("AppStatusBar") = Me
            End If

            ' The workspace must be stored before the children are built, because each child and
            ' the Ready text take it from this field.
            i_VM_Workspace = VM_Workspace

            _Hauptaktivität = New ViewModel_TextBox(i_VM_Workspace)
            _Hauptaktivität.Visibility = Visibility.Visible

            ' The main activity starts at the Ready text, read from the "Activity_Ready" key.
            _Hauptaktivität.Text = i_VM_Workspace.Localize.StatusBarMessages.Ready

            _Timer = New ViewModel_TextBox(i_VM_Workspace)
            _Timer.Text = String.Empty
            _Progress = New ViewModel_TextBox(i_VM_Workspace)
            _Progress.Text = String.Empty

            _ProgressBar = New ViewModel_ProgressBar(i_VM_Workspace)
            ' ViewModel_ProgressBar already starts collapsed, so this line only restates that
            ' state.
            _ProgressBar.Visibility = Visibility.Collapsed

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "ViewModel_StatusBar - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Public ReadOnly Property VM_PCD As Common.PCDConnect.ViewModel.ViewModel_PCDConnect
        Get
            ' Read from the workspace on every access and not cached. This instance raises no
            ' notification when the workspace's VM_PCD changes.
            Return i_VM_Workspace.VM_PCD
        End Get
    End Property

    Private _HideAnimatedSwitch As Boolean = False
    Public Property HideAnimatedSwitch As Boolean
        Get
            Return _HideAnimatedSwitch
        End Get
        Set(value As Boolean)
            _HideAnimatedSwitch = value
            OnPropertyChanged("HideAnimatedSwitch")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Private i_VM_Workspace As ViewModel_Workspace

    Protected _Hauptaktivität As ViewModel_TextBox
    Public Property Hauptaktivität() As ViewModel_TextBox
        Get
            Return _Hauptaktivität
        End Get
        Set(ByVal value As ViewModel_TextBox)
            _Hauptaktivität = value
            OnPropertyChanged("Hauptaktivität")
        End Set
    End Property

    Protected _Timer As ViewModel_TextBox
    Public Property Timer() As ViewModel_TextBox
        Get
            Return _Timer
        End Get
        Set(ByVal value As ViewModel_TextBox)
            _Timer = value
            OnPropertyChanged("Timer")
        End Set
    End Property
    Protected _Progress As ViewModel_TextBox
    Public Property Progress() As ViewModel_TextBox
        Get
            Return _Progress
        End Get
        Set(ByVal value As ViewModel_TextBox)
            _Progress = value
            OnPropertyChanged("Progress")
        End Set
    End Property

    Protected _ProgressBar As ViewModel_ProgressBar
    Public Property ProgressBar() As ViewModel_ProgressBar
        Get
            Return _ProgressBar
        End Get
        Set(ByVal value As ViewModel_ProgressBar)
            _ProgressBar = value
            OnPropertyChanged("ProgressBar")
        End Set
    End Property

    Protected _BlinkStatus As Common.PCDConnect.UserControl_BlinkLed.ENUM_BLINK_STATUS
    ''' <summary>
    ''' Until it is set, the value is the enum's default, which is the member with value 0.
    ''' </summary>
    Public Property BlinkStatus() As Common.PCDConnect.UserControl_BlinkLed.ENUM_BLINK_STATUS

        Get
            Return _BlinkStatus
        End Get
        Set(ByVal value As Common.PCDConnect.UserControl_BlinkLed.ENUM_BLINK_STATUS)
            _BlinkStatus = value
            OnPropertyChanged("BlinkStatus")
        End Set
    End Property


    ''' <summary>
    ''' Stored in the workspace's ScaleValue, not in this class. Changes made to ScaleValue
    ''' elsewhere raise no SliderValue notification here.
    ''' </summary>
    Public Property SliderValue As Double
        Get
            Return i_VM_Workspace.ScaleValue
        End Get
        Set(value As Double)
            i_VM_Workspace.ScaleValue = value
            OnPropertyChanged("SliderValue")
        End Set
    End Property

    ''' <summary>
    ''' Starts at 150. Its setter raises no PropertyChanged, so a bound view does not see later
    ''' changes.
    ''' </summary>
    Private _SliderWidth As Double = 150
    Public Property SliderWidth As Double
        Get
            Return _SliderWidth
        End Get
        Set(value As Double)
            _SliderWidth = value
        End Set
    End Property

End Class
End Namespace
