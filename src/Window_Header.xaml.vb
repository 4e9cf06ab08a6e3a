' Sets up the header window for a workspace. It builds its components, registers itself as the
' workspace's header dialog, and takes its document title from the workspace's localised strings.
' It also creates a status bar view model set up for a compact display. The window keeps the
' workspace reference for later use and points its MainWindow property at itself.
Imports System.Windows
Imports System.Windows.Threading


Partial Public Class Window_Header
    Private i_VM_Workspace As GalraTix.ViewModel.ViewModel_Workspace

    Public Property DispatcherTimer_PCD As DispatcherTimer
    Public Property DispatcherTimer_PP As DispatcherTimer

    ''' <summary>
    ''' Initializes a new instance of the <see cref="Window_Header"/> class.
    ''' </summary>
    ''' <param name="VM_Workspace">The visual model worspace.</param>
    Public Sub New(ByRef VM_Workspace As GalraTix.ViewModel.ViewModel_Workspace)
        Try
            ' Named elements such as LayoutDocument_Kopfdaten exist only after
            ' InitializeComponent, so it must run first.
            Me.InitializeComponent()
            i_VM_Workspace = VM_Workspace
            i_VM_Workspace.HeaderDialog = Me
            Me.LayoutDocument_Kopfdaten.Title = i_VM_Workspace.Localize.DocumentTitle.Kopfdaten
            Me._MainWindow = Me
            Me.VM_StatusbarHeader = New GalraTix.ViewModel.ViewModel_StatusBar(VM_Workspace)
            Me.VM_StatusbarHeader.HideAnimatedSwitch = True
            Me.VM_StatusbarHeader.SliderWidth = 50.0
            Me.VM_StatusbarHeader.Hauptaktivität.Text = String.Empty
            Me.VM_StatusbarHeader.ProgressBar.Visibility = Visibility.Collapsed
        Catch ex As Exception
            ' Any failure goes to the shared handler and leaves the window with whatever setup had
            ' completed up to that point.
            Module_GlobalDeclarations.GenericExeptionMessage(ex, "Window_Header - Sub New()")
        End Try
    End Sub

    Protected _MainWindow As Window_Header
    Public Property MainWindow As Window_Header
        Get
            Return _MainWindow
        End Get
        Set(ByVal value As Window_Header)
            _MainWindow = value
        End Set
    End Property

    Private _VM_StatusbarHeader As GalraTix.ViewModel.ViewModel_StatusBar

    Public Property VM_StatusbarHeader As GalraTix.ViewModel.ViewModel_StatusBar
        Get
            Return _VM_StatusbarHeader
        End Get
        Set(ByVal value As GalraTix.ViewModel.ViewModel_StatusBar)
            _VM_StatusbarHeader = value
        End Set
    End Property

End Class
