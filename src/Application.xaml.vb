' WPF application object that sets up logging, reads settings, localizes and then either runs a
' windowless export or opens the main window. The constructor makes sure the per-user data folder
' exists and creates the shared log writer only when no other process has the same name. OnStartup
' hands off to ComposeObjects, which reads the settings, sets the thread culture from the language
' code, builds the string tables and localizer, and passes them to the workspace view model. The
' shared helpers switch culture for current and new threads and pump the dispatcher queue. A
' failure at any stage is shown in a warning box instead of being rethrown.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports GalraTix.IXVIVANMessData
Imports GalraTix.IXVIVANMessProperties
Imports GalraTix.DataAccess
Imports GalraTix.ViewModel
Imports Common.BasisKlassen
Imports System.Windows.Threading
Imports System.Reflection
Imports System.Diagnostics


Partial Public Class Application
    Inherits System.Windows.Application
    ''' <summary>
    ''' Handed to the LogfileWriter constructor in New; this class never assigns it.
    ''' </summary>
    Friend FriendTraceListener As TextWriterTraceListener
    ''' <summary>
    ''' Prefix for the method names shown as message box captions.
    ''' </summary>
    Private Const ConstClassName As String = "Application"


#Region "Variables"
    Public Shared ReadOnly Property AssemblyInfo As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo = New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Assembly.GetExecutingAssembly())

    ''' <summary>
    ''' Per-user roaming data folder, created in New if it is missing.
    ''' </summary>
    Private Shared ReadOnly DIApplicationDirectory As DirectoryInfo = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Fabrikam\IXVIVANMess-Converter")
    Public Shared Property DILogfileFolder As DirectoryInfo = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\Fabrikam\IXVIVANMess")
    ''' <summary>
    ''' Computed once when the type is initialized. Shared initializers run in textual order, so
    ''' DILogfileFolder is already set here, but assigning a new DILogfileFolder later leaves this
    ''' path unchanged.
    ''' </summary>
    Public Shared ReadOnly Property LogfileName As String = DILogfileFolder.FullName & "\NORDEVIKMessLogfile.txt"
    Public Shared Property IXVIVANMessLogfileWriter As LogfileWriter
#End Region

#Region "Constructors"
    Public Sub New()
        Dim sMethodName As String = $"{ConstClassName} - Sub New()"
        Try
            If Not DIApplicationDirectory.Exists Then DIApplicationDirectory.Create()
            ' A second running instance sees two processes and skips this, so
            ' IXVIVANMessLogfileWriter stays Nothing there and any code using it must allow for
            ' that.
            Dim p As Process() = Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
            ' The returned array includes this process, so a count of 1 means no other instance
            ' with this process name is running.
            If p.Count = 1 Then
                IXVIVANMessLogfileWriter = New LogfileWriter(FriendTraceListener, DILogfileFolder, LogfileName)
            End If
        Catch ex As Exception
            ' A failure here, such as being unable to create the folder, only shows a warning, and
            ' construction of the application still completes.
            MessageBox.Show(
                ex.Message,
                sMethodName,
                MessageBoxButton.OK,
                MessageBoxImage.Warning
                )
        End Try
    End Sub
#End Region

#Region "Overrides"

    ''' <summary>
    ''' The base call raises the Startup event before any objects are composed.
    ''' </summary>
    Protected Overrides Sub OnStartup(ByVal e As StartupEventArgs)
        MyBase.OnStartup(e)
        Dim sMethodName As String = $"{ConstClassName} - OnStartup"
        Try
            ComposeObjects()
        Catch ex As Exception
            MessageBox.Show(
                ex.Message,
                sMethodName,
                MessageBoxButton.OK,
                MessageBoxImage.Warning
            )
        End Try

    End Sub

#End Region

    Private Sub ComposeObjects()
        Dim sMethodName As String = $"{ConstClassName} - ComposeObjects"
        Try
            ' Settings einlesen
            Dim SettingsReader = New ClsSettingsReader
            Dim _IXVIVANMessProperties As IXVIVANMessProperties.IXVIVANMessProperties = SettingsReader.GetSettings

            ' "gb" maps to en-US and "de" to de-DE. Any other value leaves the culture untouched.
            ' Only the formatting culture changes here, not CurrentUICulture.
            Select Case _IXVIVANMessProperties.SelectedLanguage
                Case "gb"
                    Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                Case "de"
                    Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
            End Select

            ' Stringtables erzeugen
            StringRes = New GalraTix.Localize.StringRes

            Dim _Localize As ViewModel.Localize = New ViewModel.Localize(_IXVIVANMessProperties.SelectedLanguage)

            ' The export runs inside the workspace constructor; closing its dialogs must not end
            ' the program before the export is done.
            Me.ShutdownMode = ShutdownMode.OnExplicitShutdown
            ' The workspace receives the settings, the reader that produced them and the
            ' localizer, so it can work from the same settings source.
            Dim VM_Workspace As ViewModel_Workspace = New ViewModel_Workspace(_IXVIVANMessProperties, SettingsReader, _Localize)
            ' In export mode MainWindow is never created; the export is done, so the program ends.
            If VM_Workspace.VM_Settings.IsExportToIST = True Then
                Shutdown()
                Exit Sub ' Export without Window
            End If
            ' Restored so that closing the main window ends the program.
            Me.ShutdownMode = ShutdownMode.OnLastWindowClose

            Dim oMainWindow = New MainWindow(VM_Workspace)
            oMainWindow.Show()
        Catch pEx As Exception
            ' Any exception from reading settings, localizing or building the workspace lands
            ' here, and the main window is then not shown.
            MessageBox.Show(
                pEx.Message,
                sMethodName,
                MessageBoxButton.OK,
                MessageBoxImage.Warning
            )
        End Try

    End Sub

#Region "Shared Methods"
    ''' <summary>
    ''' Delegates to SetCulture, which reports its own errors.
    ''' </summary>
    Public Shared Sub ChangeCulture(_CultureInfo As CultureInfo)
        Try
            SetCulture(_CultureInfo)
        Catch ex As Exception
            MessageBox.Show(
                ex.Message,
                "Application - ChangeCulture()",
                MessageBoxButton.OK,
                MessageBoxImage.Warning
            )
        End Try
    End Sub

    ''' <summary>
    ''' Sets the culture of the calling thread, and the process-wide defaults used by threads that
    ''' have not set their own culture.
    ''' </summary>
    Public Shared Sub SetCulture(_CultureInfo As CultureInfo)
        Try
            Thread.CurrentThread.CurrentCulture = _CultureInfo
            Thread.CurrentThread.CurrentUICulture = _CultureInfo

            CultureInfo.DefaultThreadCurrentCulture = _CultureInfo
            CultureInfo.DefaultThreadCurrentUICulture = _CultureInfo
        Catch ex As Exception
            MessageBox.Show(
                ex.Message,
                "Application - SetCulture()",
                MessageBoxButton.OK,
                MessageBoxImage.Warning
            )
        End Try
    End Sub

    ''' <summary>
    ''' Queues a Background-priority callback that ends the nested frame, then PushFrame runs a
    ''' nested message loop. Everything queued at higher priority, such as input and rendering, is
    ''' processed before that callback stops the loop. This lets the UI refresh during long work on
    ''' the UI thread.
    ''' </summary>
    Public Shared Sub DoEvents()
        Dim frame = New DispatcherFrame()
        Dim oDispatcher = Dispatcher.CurrentDispatcher
        oDispatcher.BeginInvoke(DispatcherPriority.Background, New DispatcherOperationCallback(Function(f)
                                                                                                   CType(f, DispatcherFrame).Continue = False
                                                                                                   Return Nothing
                                                                                               End Function), frame)
        Dispatcher.PushFrame(frame)
    End Sub
#End Region
End Class
