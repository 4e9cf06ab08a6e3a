' Code-behind for the main window, which ties it to one ViewModel_Workspace that serves as
' DataContext and keeps a back-reference to the window. The parameterless constructor also runs
' the start-up logic: a single-instance check, command-line options for IST export and silent
' mode, and, when exporting, running the export and closing at once. Window events are passed on
' to workspace commands. InitializeSettings loads or recreates the colour styles file, and a
' recent-file click reloads a SOL file into the workspace.
Imports System.ComponentModel
Imports System.IO

Public Class MainWindow
    ''' <summary>
    ''' This is a bare file name, so File.Exists resolves it against the current working directory,
    ''' not the application folder.
    ''' </summary>
    Private Const IXVIVANMessLayoutFileName As String = "IXVIVANMessLayout.xml"
    Private i_DefaultRFTColorsFile As String
    Private i_DLLPath As String
    Private _VM_Workspace As ViewModel.ViewModel_Workspace
    Public Property VM_Workspace() As ViewModel.ViewModel_Workspace
        Get
            Return _VM_Workspace
        End Get
        Set(ByVal value As ViewModel.ViewModel_Workspace)
            _VM_Workspace = value
        End Set
    End Property


#Region "Fields"

    Private Const ConstClassName As String = "MainWindow"

#End Region
    ''' <summary>
    ''' Used when a workspace is supplied. Unlike the parameterless constructor, it skips the
    ''' instance check, the command-line parsing and the automatic export.
    ''' </summary>
    Public Sub New(_WorkspacePresenter As ViewModel.ViewModel_Workspace)
        ' This call is required by the designer.
        InitializeComponent()

        Dim o_clsFunc As String = String.Format("{0} - Sub New()", ConstClassName)

        Try
            ' Sets DataContext before the back-reference; the recent-file handlers and the search
            ' provider use the same workspace through m_VM_Workspace.
            Me.DataContext = _WorkspacePresenter
            _WorkspacePresenter.MainWindow = Me
            m_VM_Workspace = _WorkspacePresenter
            VM_Workspace = _WorkspacePresenter
        Catch ex As Exception
            MessageBox.Show(ex.Message, o_clsFunc, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Sub
    ''' <summary>
    ''' The workspace is created and linked first, because the command-line options write into its
    ''' settings and the export reads them.
    ''' </summary>
    Public Sub New()

        Try
            ' This call is required by the designer.
            InitializeComponent()

            m_VM_Workspace = New ViewModel.ViewModel_Workspace()
            InitializeMainWindow()
            m_VM_Workspace.MainWindow = Me
            Me.DataContext = m_VM_Workspace
            VM_Workspace = m_VM_Workspace

            'Überprüfen ob GalraTix.exe öfter geöffnet wird, dann beenden
            If (Process.GetProcessesByName(System.Windows.Application.ResourceAssembly.GetName().Name).Length > 1) Then
                System.Windows.Application.Current.Shutdown()
            End If

            'Abfrage on context
            Dim Kommandozeilen As String() = Environment.GetCommandLineArgs()
            ' Index 0 is the program path, which matches no option. Options are compared in lower
            ' case, so "-IST" and "-ist" both match.
            For i As Integer = 0 To UBound(Kommandozeilen)
                Select Case Kommandozeilen(i).ToLower()
                    ' Export mode is switched on even when no file name follows the option. The
                    ' name is taken only when its folder exists.
                    Case "-ist"
                        'IST-Dateiname merken
                        If i + 1 < Kommandozeilen.Count() Then
                            Dim Kommandozeilen_Negative As String = Kommandozeilen(i + 1)
                            Dim Fi As New FileInfo(Kommandozeilen_Negative)

                            If Not Fi Is Nothing AndAlso Not Fi.Directory Is Nothing AndAlso Fi.Directory.Exists Then
                                ' Example: "-ist C:\Data\part.sol" gives FileNameIST
                                ' "C:\Data\part.ist". The name "part.sol" loses its 4-character
                                ' extension and gains ".ist". Only the folder has to exist, not
                                ' the file.
                                Dim NewFileName As String = Fi.Name.Substring(0, Fi.Name.Length - Fi.Extension.Length)
                                NewFileName &= ".ist"
                                m_VM_Workspace.VM_Settings.FileNameIST = Path.Combine(Fi.DirectoryName, NewFileName)
                            End If
                        End If
                        'Automatisch exportieren
                        m_VM_Workspace.VM_Settings.IsExportToIST = True
                    Case "-silent"
                        'im Silent Modus laufen
                        m_VM_Workspace.VM_Settings.IsExportSilent = True
                End Select
            Next

            'Hard-Coded Check of Attributes. If not browsable -> IDType TYP_LONG
            If Not DirectCast(TypeDescriptor.GetProperties(GetType(ViewModel.ViewModel_IXVIVANMessProperties))("IDType").Attributes.Item(GetType(BrowsableAttribute)), BrowsableAttribute).Browsable Then
                VM_Workspace.VM_Settings.IXVIVANMessPropertiesPresenter.IDType = ViewModel.ENUM_ID_TYP.TYP_LONG
            End If

            Trace.WriteLine(m_VM_Workspace.Localize.DocumentTitle.MainWindow)
            Trace.WriteLine(Now)


            'Automatisches Starten der ExportIST-Funktion
            If m_VM_Workspace.VM_Settings.IsExportToIST Then
                ' Runs the export from the measurement program and then closes the window without
                ' further user interaction.
                Create_MesselementeFromPP_FromBackgroundWorker(m_VM_Workspace)
                Me.Close()
            End If
        Catch ex As Exception
            GenericExeptionMessage(ex, "MainWindow - Sub New()")
        End Try
    End Sub

    Private Sub InitializeMainWindow()

        Dim o_clsFunc As String = String.Format("{0} - {1}", ConstClassName, "InitializeMainWindow")

    End Sub

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The ?. operator makes both window events do nothing when DataContext is not a
        ' ViewModel_Workspace.
        TryCast(DataContext, ViewModel.ViewModel_Workspace)?.Command_LoadedEvent.Execute(Nothing)
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        TryCast(DataContext, ViewModel.ViewModel_Workspace)?.Command_ClosingEvent.Execute(Nothing)
    End Sub

    Public Property DGV As DataGrid

    Public Sub InitTabControls(ByRef ixvivanSNRPP As List(Of IXVIVANMessData.OneSNR), ByRef ixvivanSNRDatei As List(Of IXVIVANMessData.OneSNR), ByRef MessElementAusPP As List(Of IXVIVANMessData.IXVIVANMessElement), ByRef MessElAusSOLDatei As List(Of IXVIVANMessData.IXVIVANMessElement))

    End Sub

    Public Sub InitializeSettings()
        'Windowsgröße unterdrücken
        Try
            ' Resets the window content scale to 1:1.
            m_ScaleValue.ScaleX = 1.0
            m_ScaleValue.ScaleY = 1.0

            'Settings für Farben im Sol Editor, diese getrennt abspeichern
            i_DefaultRFTColorsFile = AppContext.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & "\" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & "_ColorSettings.Xml"
            Dim fFileColorsSettings As New FileInfo(i_DefaultRFTColorsFile)
            If Not fFileColorsSettings Is Nothing Then
                If fFileColorsSettings.Exists = True Then
                    ' A file that cannot be read is replaced by the default styles, so a damaged
                    ' file is overwritten instead of stopping start-up. A missing file is created
                    ' the same way.
                    Try
                        m_VM_Workspace.SOLRichTextBoxStyles = RichTextBoxStyles.XmlDeserialize(i_DefaultRFTColorsFile)
                    Catch ex As Exception
                        m_VM_Workspace.SOLRichTextBoxStyles = GalraTix.IXVIVANMessDataProvider.DataProviderForStyles.CreateRichTextboxStyles()
                        m_VM_Workspace.SOLRichTextBoxStyles.XMLSerialize(i_DefaultRFTColorsFile)
                    End Try
                Else
                    m_VM_Workspace.SOLRichTextBoxStyles = GalraTix.IXVIVANMessDataProvider.DataProviderForStyles.CreateRichTextboxStyles()
                    m_VM_Workspace.SOLRichTextBoxStyles.XMLSerialize(i_DefaultRFTColorsFile)
                End If
            End If

        Catch ex As Exception
            GenericExeptionMessage(ex, "InitializeSettings")
        End Try

    End Sub

    Private Sub menuItemFlowDocColors_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub SaveLayout(sender As Object, e As RoutedEventArgs)

    End Sub


    Private Sub RestoreLayout(sender As Object, e As RoutedEventArgs)

        Try
            If System.IO.File.Exists(IXVIVANMessLayoutFileName) Then
            End If
        Catch ex As Exception
            GenericExeptionMessage(ex, "RestoreLayout")
        End Try
    End Sub

    ''' <summary>
    ''' Handles a pick from the recent SOL list. An existing file becomes the stored last file and
    ''' is reloaded, with features and errors cleared first so old entries do not mix with the new
    ''' load. A file that no longer exists is removed from the list.
    ''' </summary>
    Private Sub RecentSOLFileList_dMenuClick(sender As Object, e As RecentFileListLib_NS.Common.RecentFileList.MenuClickEventArgs) Handles RecentSOLFileList.dMenuClick
        Try
            Dim fFile As New FileInfo(e.Filepath)
            If fFile.Exists Then
                'Set as Last SOL File
                My.Settings.sLastSOLFile = fFile.FullName
                My.Settings.Save()
                m_VM_Workspace.VM_Settings.SOLFileName = fFile.FullName
                m_VM_Workspace.VM_Features.Clear()
                m_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Clear()
                Create_Messelemente_FromBackgroundWorker(m_VM_Workspace)
                ' Recorded only after the load call returns; if that call throws, the Catch skips
                ' this step.
                m_VM_Workspace.VM_Settings.IXVIVANMessPropertiesPresenter.LastImportedSOLFile = fFile.FullName
            Else
                RecentSOLFileList.RemoveFile(e.Filepath)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "MainWindow - RecentFileList_dMenuClick()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub
    Private Sub UserControl_MainToolbar_Loaded(sender As Object, e As RoutedEventArgs)

    End Sub
End Class
