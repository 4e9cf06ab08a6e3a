' Exposes the main window's actions as RelayCommand properties whose execute handlers mostly hand
' the shared ViewModel_Workspace to background-worker routines for importing, grouping, verifying,
' mapping and writing. Each command is built on first read and cached in a private backing field,
' so every binding to the same property gets the same instance. All state is reached through
' WorkspacePresenter: the settings view models, feature and mapping collections, the PCD
' application object, the main window and the document list. The file-choosing commands seed their
' dialogs through Get_LastUsedFileName and Get_LastUsedDirectoryName, then store the chosen path
' in My.Settings and/or the settings view model for later commands. Most handlers wrap their work
' in Try and report failures through GenericExeptionMessage or a message box, so errors surface as
' a message.
Option Explicit On
Option Strict On
Option Infer On

Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Threading
Imports GalraTix.IXVIVANMessData

Imports Common.HexagonLicensingPresenter.ViewModel
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports PCDLRN

Namespace ViewModel

  Public Class ViewModel_Commands
#Region "Class Variables"

    ''' <summary>
    ''' Set once by the constructor and read by every command handler when it runs, not when the
    ''' command is created; hidden from debugger variable displays.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public WorkspacePresenter As ViewModel_Workspace

    ''' <summary>
    ''' Assigned at construction from the workspace's feature view model, not from
    ''' WorkspacePresenter.VM_Settings, which the handlers below read directly.
    ''' </summary>
    Private _SettingsView As ViewModel_Settings
    Private _Commands As clsCommands
#End Region

    ''' <summary>
    ''' The passed workspace must already have VM_Features with its VM_Settings in place, because
    ''' that settings object is read here; nothing else is read from the workspace until a command
    ''' executes.
    ''' </summary>
    Public Sub New(ByRef _VM_Workspace As ViewModel_Workspace)
      WorkspacePresenter = _VM_Workspace
      Me.SettingsView = _VM_Workspace.VM_Features.VM_Settings
      ' The clsCommands instance receives the same workspace, so both command holders act on one
      ' shared presenter.
      Me.Commands = New clsCommands(_VM_Workspace)

    End Sub

#Region "Commands"

    ''' <summary>
    ''' Passes the workspace's localization object through so bindings on this view model reach the
    ''' same localized strings as the rest of the window.
    ''' </summary>
    Public ReadOnly Property Localize() As Object
      Get
        Return WorkspacePresenter.Localize
      End Get
    End Property


    Public Property SettingsView() As ViewModel_Settings
      Get
        Return Me._SettingsView
      End Get
      Set(value As ViewModel_Settings)
        Me._SettingsView = value
      End Set
    End Property


    Public Property Commands() As clsCommands
      Get
        Return Me._Commands
      End Get
      Set(value As clsCommands)
        Me._Commands = value
      End Set
    End Property

    ''' <summary>
    ''' Lazy pattern used by every command here: the RelayCommand is created on the first read, kept
    ''' in the field below, and reused afterwards, so bindings never see a new instance.
    ''' </summary>
    Public ReadOnly Property DeleteGroups As RelayCommand
      Get
        If _DeleteGroups Is Nothing Then
          _DeleteGroups = New RelayCommand(
                AddressOf DeleteGroups_NotExecute,
                Function() True)
        End If
        Return _DeleteGroups
      End Get
    End Property
    Private _DeleteGroups As RelayCommand


    ''' <summary>
    ''' Calls the group deletion routine directly, with no Try block and no check for an active part
    ''' program; RemoveAllGroups_Execute runs the same routine after such checks.
    ''' </summary>
    Private Sub DeleteGroups_NotExecute()

      Module_GroupUngroup.DeleteGroups_FromBackGroundWorker(WorkspacePresenter)

    End Sub


    Public ReadOnly Property AddGroups As RelayCommand
      Get
        If _AddGroups Is Nothing Then
          _AddGroups = New RelayCommand(
                AddressOf AddGroups_Execute,
                Function() True)
        End If
        Return _AddGroups
      End Get

    End Property
    Private _AddGroups As RelayCommand


    ''' <summary>
    ''' The two steps run in this order: the commands to group are found first, then the part
    ''' program is grouped; an exception in the first step skips the second and is reported once.
    ''' </summary>
    Private Sub AddGroups_Execute()
      Try
        Module_GroupUngroup.FindCommandsToGroup_FromBackGroundWorker(WorkspacePresenter)
        Module_GroupUngroup.GroupThePartProgram_FromBackgroundWorker(WorkspacePresenter)

      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_AddGroups")
      End Try
    End Sub

    Public ReadOnly Property ExpandGroups As RelayCommand
      Get
        If _ExpandGroups Is Nothing Then
          _ExpandGroups = New RelayCommand(
                AddressOf ExpandGroups_Execute,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _ExpandGroups
      End Get
    End Property
    Private _ExpandGroups As RelayCommand

    Private Sub ExpandGroups_Execute()
      Try
        Module_GroupUngroup.ExpandGroups_FromBackGroundWorker(WorkspacePresenter)

      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_ExpandGroups")
      End Try
    End Sub

    Public ReadOnly Property CollapseGroups As RelayCommand
      Get
        If _CollapseGroups Is Nothing Then
          _CollapseGroups = New RelayCommand(
                AddressOf CollapseGroups_Execute,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _CollapseGroups
      End Get
    End Property
    Private _CollapseGroups As RelayCommand


    Private Sub CollapseGroups_Execute()
      Try
        Module_GroupUngroup.CollapseGroups_FromBackGroundWorker(WorkspacePresenter)

      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_CollapseGroups")
      End Try
    End Sub


    Public ReadOnly Property MakePCDVisible As RelayCommand
      Get
        If _MakePCDVisible Is Nothing Then
          _MakePCDVisible = New RelayCommand(
                AddressOf MakePCDVisible_Execute,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _MakePCDVisible
      End Get
    End Property
    Private _MakePCDVisible As RelayCommand


    ''' <summary>
    ''' Only changes visibility when the workspace holds a PCD application object; with none, the
    ''' command has no effect and shows nothing.
    ''' </summary>
    Private Sub MakePCDVisible_Execute()
      Try
        Trace.Write("OnClickExecute_MakePCDVisible")
        Dim pcdapp As PCDLRN.Application = WorkspacePresenter.VM_PCD.PCD
        If Not pcdapp Is Nothing Then
          pcdapp.Visible = True
        End If

      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_MakePCDVisible")
      End Try
    End Sub

    ''' <summary>
    ''' Built with only an execute handler, while the other commands here also pass a can-execute
    ''' function that returns True.
    ''' </summary>
    Public ReadOnly Property ImportSOL As RelayCommand
      Get
        If _ImportSOL Is Nothing Then
          _ImportSOL = New RelayCommand(
                AddressOf ExecuteImportSOL)
        End If
        Return _ImportSOL
      End Get
    End Property
    Private _ImportSOL As RelayCommand

    ''' <summary>
    ''' Filter pattern for the open dialog; the two resource keys below are looked up in the
    ''' language currently selected in the settings.
    ''' </summary>
    Private Const SOL_FILE_EXTENSION As String = "*.SOL"
    Private Const RES_KEY_DIALOG_TITLE As String = "SOLDateiAuswählen.Title"
    Private Const RES_KEY_DIALOG_FILTER As String = "SOLDateiAuswählen.Filter"

    ''' <summary>
    ''' Flow: show the dialog, stop quietly when it returns Nothing (the user cancelled), otherwise
    ''' apply the file; a failure in either step is reported under this method's name.
    ''' </summary>
    Private Sub ExecuteImportSOL()
      Try
        Trace.WriteLine(String.Format("{0} - {1}()", NameOf(ViewModel_Commands), NameOf(ImportSOL)))
        Dim selectedFile = ShowSOLOpenFileDialog()
        If selectedFile Is Nothing Then
          Exit Sub
        End If
        ApplySelectedSOLFile(selectedFile)
      Catch ex As Exception
        GenericExeptionMessage(ex, NameOf(ExecuteImportSOL))
      End Try
    End Sub

    ''' <summary>
    ''' Opens in the folder of the SOL file last stored in My.Settings, or in My Documents when none
    ''' is stored or that folder is gone. Returning from inside the Using block still disposes the
    ''' dialog; Nothing means the dialog was not confirmed.
    ''' </summary>
    Private Function ShowSOLOpenFileDialog() As FileInfo
      Dim sMyDocPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
      Dim lastUsedDirectoryAndFileName As FileInfo = Get_LastUsedFileName(My.Settings.sLastSOLFile, sMyDocPath)
      ' Example: sLastSOLFile "C:\Parts\a.SOL" gives DirectoryName "C:\Parts"; if that folder no
      ' longer exists, Get_LastUsedDirectoryName falls back to My Documents.
      Dim lastUsedDirectoryName As DirectoryInfo = Get_LastUsedDirectoryName(lastUsedDirectoryAndFileName.DirectoryName, sMyDocPath)
      Dim defaultCulture = WorkspacePresenter.VM_Settings.SelectedLanguage
      Dim dialogTitle As String = StringRes.Read_ResX(defaultCulture, RES_KEY_DIALOG_TITLE)
      Dim dialogFilter As String = StringRes.Read_ResX(defaultCulture, RES_KEY_DIALOG_FILTER)
      ' EnsureFileExists makes the dialog refuse names of files that are not there, so a confirmed
      ' result names a file that existed when it was chosen.
      Using mySOLOpenFileDialog As CommonOpenFileDialog = New CommonOpenFileDialog With {
        .InitialDirectory = lastUsedDirectoryName.FullName,
        .Title = dialogTitle,
        .EnsureFileExists = True,
        .ShowPlacesList = True
      }
        mySOLOpenFileDialog.Filters.Add(New CommonFileDialogFilter(dialogFilter, SOL_FILE_EXTENSION))
        ' Any result other than Ok, such as a cancelled dialog, falls through to Return Nothing
        ' after the Using block.
        If mySOLOpenFileDialog.ShowDialog = CommonFileDialogResult.Ok Then
          Return New FileInfo(mySOLOpenFileDialog.FileName)
        End If
      End Using
      Return Nothing
    End Function

    ''' <summary>
    ''' The path is saved to My.Settings first, so it is remembered even if loading later fails. The
    ''' old features and error messages are cleared before Create_Messelemente_FromBackgroundWorker
    ''' is called, so the new file does not add to the previous file's lists.
    ''' </summary>
    Private Sub ApplySelectedSOLFile(file As FileInfo)
      My.Settings.sLastSOLFile = file.FullName
      My.Settings.Save()
      Dim workspace As ViewModel_Workspace = WorkspacePresenter
      With workspace
        .VM_Settings.SOLFileName = file.FullName
        .VM_Features.Clear()
        .VM_ErrorWarningMessages.VM_Errors.Clear()
        Create_Messelemente_FromBackgroundWorker(workspace)
        ' After the load call the path goes into the recent files list and becomes
        ' LastImportedSOLFile, which Command_ImportRecent reads to reimport the same file.
        .VM_RecentFiles.InsertFile(file.FullName)
        .VM_Settings.IXVIVANMessPropertiesPresenter.LastImportedSOLFile = file.FullName
      End With
    End Sub

    ''' <summary>
    ''' Reimports the last imported SOL file; DoEvents is called before the import handler starts.
    ''' </summary>
    Public ReadOnly Property Command_ImportRecent As RelayCommand
      Get
        If _Command_ImportRecent Is Nothing Then
          _Command_ImportRecent = New RelayCommand(
                Sub()
                  Application.DoEvents()
                  OnClickExecute_ImportRecent()
                End Sub,
                Function() True)
        End If
        Return _Command_ImportRecent
      End Get
    End Property
    Private _Command_ImportRecent As RelayCommand

    ''' <summary>
    ''' Validation failures are raised as exceptions so the single Catch shows them: an empty name
    ''' gives "Filename may not be empty", a missing file gives "File not found - " followed by the
    ''' path.
    ''' </summary>
    Private Sub OnClickExecute_ImportRecent()
      Try
        Trace.Write("OnClickExecute_ImportRecent")

        If String.IsNullOrEmpty(WorkspacePresenter.VM_Settings.IXVIVANMessPropertiesPresenter.LastImportedSOLFile) Then
          Throw New Exception("Filename may not be empty")
        End If

        Dim SolFile As New FileInfo(WorkspacePresenter.VM_Settings.IXVIVANMessPropertiesPresenter.LastImportedSOLFile)
        If Not SolFile.Exists Then
          Throw New Exception("File not found - " & WorkspacePresenter.VM_Settings.IXVIVANMessPropertiesPresenter.LastImportedSOLFile)
        End If

        ' Repeats the clear-then-load steps of ApplySelectedSOLFile but neither saves My.Settings
        ' nor touches the recent files list, since the path is already the last imported one.
        WorkspacePresenter.VM_Settings.SOLFileName = SolFile.FullName
        WorkspacePresenter.VM_Features.Clear()
        WorkspacePresenter.VM_ErrorWarningMessages.VM_Errors.Clear()
        Create_Messelemente_FromBackgroundWorker(WorkspacePresenter)

      Catch ex As Exception
        MessageBox.Show(ex.Message, NameOf(OnClickExecute_ImportRecent), MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Sub


    Public ReadOnly Property Command_ImportSelectedFromRecentFilesList As RelayCommand
      Get
        If _Command_ImportSelectedFromRecentFilesList Is Nothing Then
          _Command_ImportSelectedFromRecentFilesList = New RelayCommand(
                Sub(obj)
                  Try
                    Trace.Write("Command_ImportBFC()")
                    Dim fileName = obj
                  Catch ex As Exception
                    MessageBox.Show(ex.Message, NameOf(Command_ImportSelectedFromRecentFilesList), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                  End Try
                End Sub, Function() True)
        End If
        Return _Command_ImportSelectedFromRecentFilesList
      End Get
    End Property
    Private _Command_ImportSelectedFromRecentFilesList As RelayCommand


    Public ReadOnly Property CloseApplication As RelayCommand
      Get
        If _CloseApplication Is Nothing Then
          _CloseApplication = New RelayCommand(
                AddressOf CloseApplication_Execute,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _CloseApplication
      End Get
    End Property
    Private _CloseApplication As RelayCommand

    Private Sub CloseApplication_Execute()
      Try
        Trace.WriteLine("Class ViewModel_Commands - CloseApplication()")

        WorkspacePresenter.MainWindow.Close()

      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_OpenPartProgram")
      End Try
    End Sub


    Public ReadOnly Property Command_ZeigeInformationenZurLizens As RelayCommand
      Get
        If _Command_ZeigeInformationenZurLizens Is Nothing Then
          _Command_ZeigeInformationenZurLizens = New RelayCommand(
                    Sub(parameter)
                      ' Built once per execution and used as the message box caption when any step
                      ' below fails.
                      Dim callerName = $"{NameOf(ViewModel_Commands)} - {NameOf(Command_ZeigeInformationenZurLizens)}"
                      Try

                        ' The three license checks run before the view is built; their return
                        ' values are not read here.
                        WorkspacePresenter.IsIXVIVANConverterLizensePresent()
                        WorkspacePresenter.IsMTAConverterLizensePresent()
                        WorkspacePresenter.IsHullAutoMessLizensePresent()

                        ' The license view is constructed with the PCD application object, so
                        ' nothing is added while VM_PCD or its PCD is missing.
                        If WorkspacePresenter.VM_PCD IsNot Nothing AndAlso WorkspacePresenter.VM_PCD.PCD IsNot Nothing Then
                          Dim CIV As New ClsLicenceInformationView(WorkspacePresenter.LicenseModuleCSV, WorkspacePresenter.LicenseModuleIXVIVAN, WorkspacePresenter.HullLicensePresenter, "License Info", WorkspacePresenter.VM_PCD.PCD)
                          ' Once this view is in _Documents, the can-execute function below
                          ' returns False, which keeps a second license view from being opened.
                          WorkspacePresenter._Documents.Add(CIV)
                        End If
                      Catch ex As Exception
                        MessageBox.Show(ex.Message, callerName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                      End Try
                    End Sub,
                                    Function(x) Command_ZeigeInformationenZurLizens_CanExecute())
        End If
        Return _Command_ZeigeInformationenZurLizens
      End Get
    End Property
    Private _Command_ZeigeInformationenZurLizens As RelayCommand

    ''' <summary>
    ''' True only when _Documents holds no ClsLicenceInformationView and a PCD application object
    ''' exists. SingleOrDefault would throw if two such views were in the list; the execute path
    ''' adds at most one while this returns True.
    ''' </summary>
    Private Function Command_ZeigeInformationenZurLizens_CanExecute() As Boolean
      If WorkspacePresenter._Documents.Where(Function(x) TypeOf x Is ClsLicenceInformationView).SingleOrDefault Is Nothing AndAlso WorkspacePresenter.VM_PCD.PCD IsNot Nothing Then
        Return True
      End If
      Return False
    End Function

    Public ReadOnly Property SelectISTFile As RelayCommand
      Get
        If _SelectISTFile Is Nothing Then
          _SelectISTFile = New RelayCommand(
                AddressOf OnClickExecute_SelectISTFile,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _SelectISTFile
      End Get
    End Property
    Private _SelectISTFile As RelayCommand



    Private Sub OnClickExecute_SelectISTFile()
      Try
        Trace.Write("OnClickExecute_SelectISTFile")

        ' Seeds the dialog folder from sLastISTFile in My.Settings, falling back to My Documents
        ' when no path is stored or its folder is gone.
        Dim LastUsedFileISTName = Get_LastUsedFileName(My.Settings.sLastISTFile, Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
        Dim lastUsedDirectoryName As DirectoryInfo = Get_LastUsedDirectoryName(LastUsedFileISTName.DirectoryName, Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))

        Dim ISTTitel As String = StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "ISTDateiAuswählen.Title")
        Dim ISTFilter As String = StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "ISTDateiAuswählen.Filter")
        ' A save dialog is used because the IST file is an output; EnsureFileExists is False so
        ' the user may name a file that does not exist yet.
        Dim ofdSaveIST As Microsoft.WindowsAPICodePack.Dialogs.CommonSaveFileDialog = New Microsoft.WindowsAPICodePack.Dialogs.CommonSaveFileDialog()
        With ofdSaveIST
          .InitialDirectory = lastUsedDirectoryName.FullName
          .Title = ISTTitel
          .EnsureFileExists = False
          .ShowPlacesList = True


          ' Default name is the active part program name up to its first dot plus ".ist":
          ' "Door.v2.PRG" splits into "Door", "v2", "PRG" and yields "Door.ist"; a name with no
          ' dot is used whole.
          If WorkspacePresenter.VM_PCD.PCD IsNot Nothing AndAlso WorkspacePresenter.VM_PCD.PCD.ActivePartProgram IsNot Nothing Then
            Dim tmpValueArray() As String = WorkspacePresenter.VM_PCD.PCD.ActivePartProgram.Name.Split(CChar("."))
            ofdSaveIST.DefaultFileName = tmpValueArray(0) & ".ist"
          End If

          ofdSaveIST.IsExpandedMode = True
          ' EnsurePathExists still requires the chosen folder to exist, and DefaultExtension
          ' appends ".ist" when the typed name has none.
          .EnsurePathExists = True
          .DefaultExtension = ".ist"
          .Filters.Add(New CommonFileDialogFilter(ISTFilter, "*.IST"))

          ' On Ok the path is both persisted in My.Settings, which ExportIST_Execute later reads,
          ' and placed on VM_Settings.FileNameIST; on cancel neither value changes.
          If ofdSaveIST.ShowDialog = CommonFileDialogResult.Ok Then
            LastUsedFileISTName = New FileInfo(ofdSaveIST.FileName)

            My.Settings.sLastISTFile = LastUsedFileISTName.FullName
            My.Settings.Save()

            WorkspacePresenter.VM_Settings.FileNameIST = LastUsedFileISTName.FullName
          End If
        End With
        ofdSaveIST = Nothing

      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_SelectISTFile")
      End Try
    End Sub


    Public ReadOnly Property SelectIPDFile As RelayCommand
      Get
        If _SelectIPDFile Is Nothing Then
          _SelectIPDFile = New RelayCommand(
                AddressOf OnClickExecute_SelectIPDFile,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _SelectIPDFile
      End Get
    End Property
    Private _SelectIPDFile As RelayCommand


    Private Sub OnClickExecute_SelectIPDFile()
      Try
        Trace.Write("OnClickExecute_SelectIPDFile")
        Dim ofdOpen As CommonOpenFileDialog = New CommonOpenFileDialog()


        Dim LastUsedFileISTName As FileInfo = Nothing
        Dim LastUsedDirectoryName As DirectoryInfo = Nothing

        ' With no IPD file configured, both the file and the folder fall back to My Documents; a
        ' FileInfo built from a folder path reports Exists as False, so no default file name is
        ' prefilled in that case.
        Dim IPDFilename As String = WorkspacePresenter.VM_Settings.IXVIVANMessSettings.IPDFileName
        If String.IsNullOrWhiteSpace(IPDFilename) Then
          LastUsedFileISTName = New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
          LastUsedDirectoryName = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
        Else
          ' Example: IPDFileName "D:\Cfg\line.ipd" opens the dialog in "D:\Cfg" if that folder
          ' exists and prefills "line.ipd" if the file itself still exists.
          LastUsedFileISTName = Get_LastUsedFileName(IPDFilename, Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
          LastUsedDirectoryName = Get_LastUsedDirectoryName(LastUsedFileISTName.DirectoryName, Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
        End If


        Dim IPDTitel As String = StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "IPDDateiAuswählen.Title")
        Dim IPDFilter As String = StringRes.Read_ResX(WorkspacePresenter.VM_Settings.SelectedLanguage, "IPDDateiAuswählen.Filter")

        With ofdOpen
          .InitialDirectory = LastUsedDirectoryName.FullName
          .Title = IPDTitel
          .EnsureFileExists = True
          .ShowPlacesList = True
          ' The previous name is only prefilled while that file still exists on disk.
          If LastUsedFileISTName.Exists Then
            .DefaultFileName = LastUsedFileISTName.Name
          End If
          .EnsurePathExists = True
          .DefaultExtension = ".ipd"
          .Filters.Add(New CommonFileDialogFilter(IPDFilter, "*.IPD"))

          ' The result is written to IXVIVANMessPropertiesPresenter.IPDFileName, while the
          ' starting point above is read from IXVIVANMessSettings.IPDFileName; the path is not
          ' stored in My.Settings.
          If ofdOpen.ShowDialog = CommonFileDialogResult.Ok Then
            LastUsedFileISTName = New FileInfo(ofdOpen.FileName)
            WorkspacePresenter.VM_Settings.IXVIVANMessPropertiesPresenter.IPDFileName = LastUsedFileISTName.FullName
          End If
        End With
      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_SelectIPDFile")
      End Try
    End Sub

    Public ReadOnly Property WriteISTFile As RelayCommand
      Get
        If _WriteISTFile Is Nothing Then
          _WriteISTFile = New RelayCommand(
                AddressOf OnClickExecute_WriteISTFile,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _WriteISTFile
      End Get
    End Property
    Private _WriteISTFile As RelayCommand


    Private Sub OnClickExecute_WriteISTFile()
      Try
        Trace.Write("OnClickExecute_WriteISTFile")


        With WorkspacePresenter
          Dim z0 As Integer = .IXVIVANMessElementsPP.Count

          ' Wait cursor covers header creation and the write; it is reset to the arrow after the
          ' write call returns, whatever its result.
          .VM_MainWindow.Cursor = Cursors.Wait
          ' The header is rebuilt from the current header data and substituted into the workspace
          ' before writing, so the IST file carries the header as it stands at this moment.
          .IXVIVANMessKopfdaten.Header = .IXVIVANMessKopfdaten.Create_Header()
          Replace_Header(.IXVIVANMessKopfdaten.Header, WorkspacePresenter)

          If Write_ISTFile_FromBackgroundWorker(WorkspacePresenter) = True Then
            ' The count shown is IXVIVANMessElementsPP.Count as it stands after writing.
            MessageBox.Show($"{.Localize.Messages.ISTDateiWurdeGeschrieben}{Environment.NewLine & Environment.NewLine}{.Localize.Messages.NumberOfFeaturesThatWereWritten & .IXVIVANMessElementsPP.Count}",
                                .VM_MainWindow.Title, MessageBoxButton.OK, MessageBoxImage.Information)
            ' The header dialog's result is set to True only when the write reports success; a
            ' False result shows no message and leaves the dialog result unchanged.
            .HeaderDialog.DialogResult = True
          End If
          .VM_MainWindow.Cursor = Cursors.Arrow

        End With
      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_WriteISTFile")
      End Try

    End Sub

    Public ReadOnly Property ShowProperties As RelayCommand
      Get
        If _ShowProperties Is Nothing Then
          _ShowProperties = New RelayCommand(
                Sub()
                  Try
                    Trace.Write("OnClickExecute_ShowProperties")

                  Catch ex As Exception
                    GenericExeptionMessage(ex, "OnClickExecute_ShowProperties")
                  End Try
                End Sub,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _ShowProperties
      End Get
    End Property
    Private _ShowProperties As RelayCommand

    Public ReadOnly Property VerifyAll As RelayCommand
      Get
        If _VerifyAll Is Nothing Then
          _VerifyAll = New RelayCommand(
                AddressOf OnClickExecute_VerifyAll,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _VerifyAll
      End Get
    End Property
    Private _VerifyAll As RelayCommand


    Private Sub OnClickExecute_VerifyAll()
      Try
        Trace.Write("OnClickExecute_VerifyAll")

        VerifyAll_FromBackgroundWorker(WorkspacePresenter, Nothing)

      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_VerifyAll_new")
      End Try
    End Sub

    Public ReadOnly Property ChangeManagerVerify As RelayCommand
      Get
        If _ChangeManagerVerify Is Nothing Then
          _ChangeManagerVerify = New RelayCommand(
                AddressOf OnClickExecute_ChangeManagerVerify,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _ChangeManagerVerify
      End Get
    End Property
    Private _ChangeManagerVerify As RelayCommand


    ''' <summary>
    ''' False asks the change manager comparison to cover all features; Command_CM_VerifyMarked
    ''' passes True to limit it to marked ones.
    ''' </summary>
    Private Sub OnClickExecute_ChangeManagerVerify()
      Try
        Trace.Write("OnClickExecute_ChangeManagerVerify")
        ChangeManager_CompareFromBackgroundWorker(WorkspacePresenter, False)
      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_ChangeManagerVerify")
      End Try

    End Sub

    Public ReadOnly Property Command_CM_VerifyMarked As RelayCommand
      Get
        If _Command_CM_VerifyMarked Is Nothing Then
          _Command_CM_VerifyMarked = New RelayCommand(
                Sub() Command_CM_VerifyMarked_Execute(),
                Function()
                  Return True
                End Function)
        End If
        Return _Command_CM_VerifyMarked
      End Get
    End Property
    Private _Command_CM_VerifyMarked As RelayCommand


    ''' <summary>
    ''' Same comparison as ChangeManagerVerify with the flag set, so only features marked for
    ''' verification are compared.
    ''' </summary>
    Private Sub Command_CM_VerifyMarked_Execute()
      Try
        Dim verifyOnlyMarkedFeatures As Boolean = True
        ChangeManager_CompareFromBackgroundWorker(WorkspacePresenter, verifyOnlyMarkedFeatures)

      Catch ex As Exception
        GenericExeptionMessage(ex, "Command_CM_VerifyMarked")
      End Try
    End Sub

    Public ReadOnly Property ChangeManagerUpdate As RelayCommand
      Get
        If _ChangeManagerUpdate Is Nothing Then
          _ChangeManagerUpdate = New RelayCommand(
                AddressOf OnClickExecute_ChangeManagerUpdate,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _ChangeManagerUpdate
      End Get
    End Property
    Private _ChangeManagerUpdate As RelayCommand


    Private Sub OnClickExecute_ChangeManagerUpdate()
      Try
        Trace.Write("OnClickExecute_ChangeManagerVerify")

        With WorkspacePresenter
          ' The main window is read into a local, handed to the worker routine, and then assigned
          ' back, so whatever the local holds after the call becomes the workspace's MainWindow.
          Dim tmpMainWindow = .MainWindow
          ChangeManagerUpdate_FromBackgroundWorker(tmpMainWindow, WorkspacePresenter)

          .MainWindow = tmpMainWindow

        End With

      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_ChangeManagerUpdate")
      End Try

    End Sub


    Public ReadOnly Property WritePartProgram As RelayCommand
      Get
        If _WritePartProgram Is Nothing Then
          _WritePartProgram = New RelayCommand(
                AddressOf OnClickExecute_WritePartProgram,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _WritePartProgram
      End Get
    End Property
    Private _WritePartProgram As RelayCommand


    Private Sub OnClickExecute_WritePartProgram()
      Try
        Trace.Write("OnClickExecute_WritePartProgram")

        ' Hier einfügen das für alle Meßelemente gesetzt wird dass diese nicht geschrieben werden solle.
        For Each tmpMesselement As ViewModel_Feature In WorkspacePresenter.VM_Features
          If tmpMesselement.IsFoundInPPButNotPresentInSOL Then
            tmpMesselement.IsMarkedToWrite = False
          End If
        Next

        With WorkspacePresenter
          ' Same read-pass-assign-back handling of MainWindow as in the change manager update
          ' command.
          Dim tmpMainWindow = .MainWindow
          Write_Messelemente_FromBackgroundWorker(tmpMainWindow, WorkspacePresenter)
          .MainWindow = tmpMainWindow
        End With

      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_WritePartProgram")
      End Try

    End Sub

#End Region

    Public ReadOnly Property Command_WritePOVectorPoints As RelayCommand
      Get
        If _Command_WritePOVectorPoints Is Nothing Then
          _Command_WritePOVectorPoints = New RelayCommand(
                AddressOf Command_WritePOVectorPoints_Execute,
                Function()
                  Return True
                End Function)
        End If
        Return _Command_WritePOVectorPoints
      End Get
    End Property
    Private _Command_WritePOVectorPoints As RelayCommand

    ''' <summary>
    ''' Hands the whole workspace to the PO feature writer; failures are shown in a message box
    ''' captioned with this command's name.
    ''' </summary>
    Private Sub Command_WritePOVectorPoints_Execute()
      Try
        Trace.WriteLine("")

        Write_ThePOFeatures_FromBackgroundWorker(WorkspacePresenter)

      Catch ex As Exception
        MessageBox.Show(ex.Message, "ViewModel_Commands - Command_WritePOVectorPoints()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try

    End Sub

    Public ReadOnly Property ImportPPHeader As RelayCommand
      Get
        If _ImportPPHeader Is Nothing Then
          _ImportPPHeader = New RelayCommand(
                AddressOf ImportPPHeader_Execute,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _ImportPPHeader
      End Get
    End Property
    Private _ImportPPHeader As RelayCommand


    Private Sub ImportPPHeader_Execute()
      Try
        Trace.Write("OnClickExecute_ImportPPHeader")
        ' A missing part program or commands collection ends the command quietly; a missing PCD
        ' object raises an exception that the Catch reports.
        Dim pp As PartProgram = WorkspacePresenter.VM_PCD.PCD.ActivePartProgram
        If pp Is Nothing Then Exit Sub
        Dim ppCommands As PCDLRN.Commands = pp.Commands
        If ppCommands Is Nothing Then Exit Sub
        ' The header command is looked up in the part program's commands by a fixed item name.
        Dim command As PCDLRN.Command = ppCommands.Item("BMWMESS_KOPFDATEN_S")

        Dim tmpPPCommands As New List(Of String)
        ' The empty list created above is replaced straight away by the lines read from that
        ' command.
        tmpPPCommands = IXVIVANMessKopfdaten.Read_HeaderFromPP(command)
        ' The lines are parsed into a temporary header object; its fields are then copied one by
        ' one onto the workspace's existing header, which stays the same object.
        Dim tmpPPHeader As New IXVIVANMessKopfdaten(tmpPPCommands, WorkspacePresenter)

        With WorkspacePresenter.IXVIVANMessKopfdaten
          .ObjectCode = tmpPPHeader.ObjectCode

          .Lieferant = tmpPPHeader.Lieferant
          .LieferantNr = tmpPPHeader.LieferantNr
          .WENr = tmpPPHeader.WENr
          .TeileID = tmpPPHeader.TeileID
          .ProtokollNr = tmpPPHeader.ProtokollNr
          .AuftragsNr = tmpPPHeader.AuftragsNr
          .Baugruppe = tmpPPHeader.Baugruppe
          .Messgruppe = tmpPPHeader.Messgruppe
          .Fertigungszustand = tmpPPHeader.Fertigungszustand
          .Ausstattungsvariante = tmpPPHeader.Ausstattungsvariante
          .Fertigungsanlagen = tmpPPHeader.Fertigungsanlagen
          .NamePruefer = tmpPPHeader.NamePruefer
          .UserID = tmpPPHeader.UserID
          .Telefon = tmpPPHeader.Telefon
          .Abteilung = tmpPPHeader.Abteilung
          .Datum = tmpPPHeader.Datum
          .Uhrzeit = tmpPPHeader.Uhrzeit
        End With


        ' After copying, the header is compared against the part program's commands through a
        ' local variable, which is then assigned back to the workspace property.
        Dim tmpEstimate As PCDLRN.Commands = ppCommands
        With WorkspacePresenter
          Dim tmpIXVIVANMessKopfdaten = .IXVIVANMessKopfdaten

          Compare_HeaderPPvsSOL(tmpEstimate, tmpIXVIVANMessKopfdaten)

          .IXVIVANMessKopfdaten = tmpIXVIVANMessKopfdaten
        End With

      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_ImportPPHeader")
      End Try
    End Sub

    Public ReadOnly Property RemoveAllGroups As RelayCommand
      Get
        If _RemoveAllGroups Is Nothing Then
          _RemoveAllGroups = New RelayCommand(
                AddressOf RemoveAllGroups_Execute,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _RemoveAllGroups
      End Get
    End Property
    Private _RemoveAllGroups As RelayCommand


    ''' <summary>
    ''' Same deletion as DeleteGroups, but only after confirming an active part program with a
    ''' commands collection; otherwise the command ends without a message.
    ''' </summary>
    Private Sub RemoveAllGroups_Execute()

      Try
        Trace.Write("OnClickExecute_RemoveAllGroups")
        Dim thePartProgram As PartProgram = WorkspacePresenter.VM_PCD.PCD.ActivePartProgram
        If thePartProgram Is Nothing Then Exit Sub
        If thePartProgram.Commands Is Nothing Then Exit Sub

        Module_GroupUngroup.DeleteGroups_FromBackGroundWorker(WorkspacePresenter)

      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_RemoveAllGroups")
      End Try
    End Sub


    Public ReadOnly Property ExportIST As RelayCommand
      Get
        If _ExportIST Is Nothing Then
          _ExportIST = New RelayCommand(
                AddressOf ExportIST_Execute,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _ExportIST
      End Get
    End Property
    Private _ExportIST As RelayCommand


    Private Sub ExportIST_Execute()
      Try
        Trace.Write("OnClickExecute_ExportIST")
        ' Ends quietly when there is no active part program or it has no commands collection.
        Dim thePartProgram As PartProgram = WorkspacePresenter.VM_PCD.PCD.ActivePartProgram
        If thePartProgram Is Nothing Then Exit Sub
        If thePartProgram.Commands Is Nothing Then Exit Sub

        With WorkspacePresenter
          ' Marks the export as visible and started from the UI, and takes the target path from
          ' sLastISTFile, the value SelectISTFile saves, before starting the worker that builds
          ' features from the part program.
          .VM_Settings.IsExportSilent = False
          .VM_Settings.IsExportToISTFromUI = True
          .VM_Settings.FileNameIST = My.Settings.sLastISTFile
          Create_MesselementeFromPP_FromBackgroundWorker(WorkspacePresenter)
        End With

      Catch ex As Exception
        GenericExeptionMessage(ex, "OnClickExecute_ExportIST")
      End Try


    End Sub

    Public ReadOnly Property Command_ThemeAero As RelayCommand
      Get
        If _Command_ThemeAero Is Nothing Then
          _Command_ThemeAero = New RelayCommand(
                AddressOf OnClickExecute_ThemeAero,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _Command_ThemeAero
      End Get
    End Property
    Private _Command_ThemeAero As RelayCommand

    ''' <summary>
    ''' Each theme command only assigns one ENUM_AVALONTHEME value to VM_Settings.AvalonTheme; any
    ''' failure is shown in a message box captioned with the handler's name.
    ''' </summary>
    Private Sub OnClickExecute_ThemeAero()
      Try
        Trace.Write("OnClickExecute_ThemeAero")
        WorkspacePresenter.VM_Settings.AvalonTheme = ENUM_AVALONTHEME.AERO


      Catch ex As Exception
        MessageBox.Show(ex.Message, "OnClickExecute_ThemeAero", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Sub

    Public ReadOnly Property Command_ThemeVS2012 As RelayCommand
      Get
        If _Command_ThemeVS2012 Is Nothing Then
          _Command_ThemeVS2012 = New RelayCommand(
                AddressOf OnClickExecute_ThemeVS2012,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _Command_ThemeVS2012
      End Get
    End Property
    Private _Command_ThemeVS2012 As RelayCommand

    Private Sub OnClickExecute_ThemeVS2012()
      Try
        Trace.Write("OnClickExecute_ThemeVS2012")
        ' This command assigns the VS2010 enumerator of ENUM_AVALONTHEME.
        WorkspacePresenter.VM_Settings.AvalonTheme = ENUM_AVALONTHEME.VS2010

      Catch ex As Exception
        MessageBox.Show(ex.Message, "OnClickExecute_ThemeVS2012", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Sub

    Public ReadOnly Property Command_ThemeMetro As RelayCommand
      Get
        If _Command_ThemeMetro Is Nothing Then
          _Command_ThemeMetro = New RelayCommand(
                AddressOf OnClickExecute_ThemeMetro,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _Command_ThemeMetro
      End Get
    End Property
    Private _Command_ThemeMetro As RelayCommand

    Private Sub OnClickExecute_ThemeMetro()
      Try
        Trace.Write("OnClickExecute_ThemeMetro")
        WorkspacePresenter.VM_Settings.AvalonTheme = ENUM_AVALONTHEME.METRO

      Catch ex As Exception
        MessageBox.Show(ex.Message, "OnClickExecute_ThemeMetro", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Sub

    Public ReadOnly Property Command_ThemeExpressionDark As RelayCommand
      Get
        If _Command_ThemeExpressionDark Is Nothing Then
          _Command_ThemeExpressionDark = New RelayCommand(
                AddressOf OnClickExecute_ThemeExpressionDark,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _Command_ThemeExpressionDark
      End Get
    End Property
    Private _Command_ThemeExpressionDark As RelayCommand


    Private Sub OnClickExecute_ThemeExpressionDark()
      Try
        Trace.Write("OnClickExecute_ThemeMetro")
        WorkspacePresenter.VM_Settings.AvalonTheme = ENUM_AVALONTHEME.EXPRESSION_DARK

      Catch ex As Exception
        MessageBox.Show(ex.Message, "OnClickExecute_ThemeExpressionDark", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Sub

    Public ReadOnly Property Command_ThemeExpressionLight As RelayCommand
      Get
        If _Command_ThemeExpressionLight Is Nothing Then
          _Command_ThemeExpressionLight = New RelayCommand(
                AddressOf OnClickExecute_ThemeExpressionLight,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _Command_ThemeExpressionLight
      End Get
    End Property
    Private _Command_ThemeExpressionLight As RelayCommand

    Private Sub OnClickExecute_ThemeExpressionLight()
      Try
        Trace.Write("OnClickExecute_ThemeExpressionLight")
        WorkspacePresenter.VM_Settings.AvalonTheme = ENUM_AVALONTHEME.EXPRESSION_LIGHT

      Catch ex As Exception
        MessageBox.Show(ex.Message, "OnClickExecute_ThemeExpressionLight", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Sub


    Public ReadOnly Property Command_ThemeGeneric As RelayCommand
      Get
        If _Command_ThemeGeneric Is Nothing Then
          _Command_ThemeGeneric = New RelayCommand(
                    AddressOf ThemeGeneric_Execute,
                    Function()
                      Trace.Write("")
                      Return True
                    End Function)
        End If
        Return _Command_ThemeGeneric
      End Get
    End Property
    Private _Command_ThemeGeneric As RelayCommand


    ''' <summary>
    ''' Assigns the generic theme value, following the same pattern as the other theme commands.
    ''' </summary>
    Private Sub ThemeGeneric_Execute()
      Try
        Trace.Write("Command_ThemeGeneric")
        WorkspacePresenter.VM_Settings.AvalonTheme = ENUM_AVALONTHEME.GENERICTHEME
      Catch ex As Exception
        MessageBox.Show(ex.Message, "Command_ThemeGeneric", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Sub


    Public ReadOnly Property Command_StrukturMappen As RelayCommand
      Get
        If _Command_StrukturMappen Is Nothing Then
          _Command_StrukturMappen = New RelayCommand(
                AddressOf StrukturMappen_Execute,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _Command_StrukturMappen
      End Get
    End Property
    Private _Command_StrukturMappen As RelayCommand

    Private Sub StrukturMappen_Execute()
      Try
        Trace.Write("Command_StrukturMappen")

        ' The dialog works directly on the workspace's mapping collections, so its edits are
        ' already in VM_MapStructure when it closes.
        Dim theDialog = New Window_StrukturMappen(WorkspacePresenter)

        theDialog.ShowDialog()

        ' Only an accepted dialog leads anywhere; any other close leaves the mappings as the
        ' dialog left them.
        If theDialog.DialogResult = True Then
          ' Confirming applies the mappings to the part program; declining clears MappedID and
          ' IsMapped in all three mapping lists and resets the four completion flags, so mapping
          ' starts over from nothing.
          If MessageBox.Show("This will Update the current Part Program", "Update Part Program", MessageBoxButton.OKCancel, MessageBoxImage.Question) = MessageBoxResult.OK Then
            ChangeManagerMappen_FromBackgroundWorker(WorkspacePresenter)
          Else
            For Each tmpMap In WorkspacePresenter.VM_MapStructure.VM_SNRMappen
              tmpMap.MappedID = Nothing
              tmpMap.IsMapped = False
            Next
            For Each tmpMap In WorkspacePresenter.VM_MapStructure.VM_RegionMappen
              tmpMap.MappedID = Nothing
              tmpMap.IsMapped = False
            Next
            For Each tmpMap In WorkspacePresenter.VM_MapStructure.VM_BereichMappen
              tmpMap.MappedID = Nothing
              tmpMap.IsMapped = False
            Next
            WorkspacePresenter.VM_MapStructure.IsSNRMappingCompleted = False
            WorkspacePresenter.VM_MapStructure.IsRegionMappingCompleted = False
            WorkspacePresenter.VM_MapStructure.IsBereichMappingCompleted = False
            WorkspacePresenter.VM_MapStructure.IsMappingCompleted = False
          End If
          Trace.WriteLine("Mappen")
        End If
      Catch ex As Exception
        MessageBox.Show(ex.Message, NameOf(Command_StrukturMappen), MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Sub


    Public ReadOnly Property Command_AutoMappenPunktnummer As RelayCommand
      Get
        If _Command_AutoMappenPunktnummer Is Nothing Then
          _Command_AutoMappenPunktnummer = New RelayCommand(
                AddressOf AutoMappen_Execute,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _Command_AutoMappenPunktnummer
      End Get
    End Property
    Private _Command_AutoMappenPunktnummer As RelayCommand


    ''' <summary>
    ''' Compares every feature found only in the part program with every feature found only in the
    ''' SOL file, so the work grows with the product of the two counts.
    ''' </summary>
    Private Sub AutoMappen_Execute()
      Dim currentPP As ViewModel_Feature
      Try
        Trace.Write("Command_AutoMappenPunktnummer")

        For Each ppItem As Object In WorkspacePresenter.VM_MapStructure.CollectionView_FeaturesOnlyInPP
          currentPP = TryCast(ppItem, ViewModel_Feature)
          For Each currentSOL As ViewModel_Feature In WorkspacePresenter.VM_MapStructure.CollectionView_FeaturesOnlyInSOL
            ' String.Equals is ordinal and case-sensitive, so "P1" and "p1" do not match; two
            ' Nothing values do count as equal.
            If String.Equals(currentSOL.IXVIVANMessFeature.Adresse.Messpunktnummer, currentPP.Messpunkt_PP) Then
              Dim tmpSNR = WorkspacePresenter.VM_MapStructure.VM_SNRMappen.FindByID(currentPP.SNR_PP)
              ' Entries already marked IsMapped are left alone. This loop sets MappedID without
              ' setting IsMapped, so a later match overwrites an earlier one: a part program
              ' feature with SNR "A" matching SOL features with SNR "X" and then "Y" leaves "A"
              ' mapped to "Y".
              If tmpSNR IsNot Nothing AndAlso Not tmpSNR.IsMapped Then
                tmpSNR.MappedID = currentSOL.SNR
              End If

              ' Region and Bereich follow the same rule: each is looked up by the part program
              ' feature's own value and only filled while not yet IsMapped.
              Dim tmpRegion = WorkspacePresenter.VM_MapStructure.VM_RegionMappen.FindByID(currentPP.Region_PP)
              If tmpRegion IsNot Nothing AndAlso Not tmpRegion.IsMapped Then
                tmpRegion.MappedID = currentSOL.Region
              End If

              Dim tmpBereich = WorkspacePresenter.VM_MapStructure.VM_BereichMappen.FindByID(currentPP.Bereich_PP)
              If tmpBereich IsNot Nothing AndAlso Not tmpBereich.IsMapped Then
                tmpBereich.MappedID = currentSOL.Bereich
              End If
            End If
          Next
          Trace.WriteLine("")
        Next


      Catch ex As Exception
        MessageBox.Show(ex.Message, NameOf(Command_AutoMappenPunktnummer), MessageBoxButton.OK, MessageBoxImage.Exclamation)

      End Try
    End Sub
    Public ReadOnly Property Command_FeaturesMappenByPunktnummer As RelayCommand
      Get
        If _Command_FeaturesMappenByPunktnummer Is Nothing Then
          _Command_FeaturesMappenByPunktnummer = New RelayCommand(
                AddressOf FeaturesMappen_Execute,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _Command_FeaturesMappenByPunktnummer
      End Get
    End Property
    Private _Command_FeaturesMappenByPunktnummer As RelayCommand

    ''' <summary>
    ''' Only delegates to the feature mapping worker; errors are shown in a message box captioned
    ''' with the command name.
    ''' </summary>
    Private Sub FeaturesMappen_Execute()
      Try
        Trace.Write("Command_FeaturesMappenByPunktnummer")

        FeaturesMappen_FromBackgroundWorker(WorkspacePresenter)


      Catch ex As Exception
        MessageBox.Show(ex.Message, NameOf(Command_FeaturesMappenByPunktnummer), MessageBoxButton.OK, MessageBoxImage.Exclamation)

      End Try
    End Sub

    Public ReadOnly Property Command_PartProgramMappen As RelayCommand
      Get
        If _Command_PartProgramMappen Is Nothing Then
          _Command_PartProgramMappen = New RelayCommand(
                AddressOf PartProgramMappen_Execute,
                Function()
                  Trace.Write("")
                  Return True
                End Function)
        End If
        Return _Command_PartProgramMappen
      End Get
    End Property
    Private _Command_PartProgramMappen As RelayCommand

    ''' <summary>
    ''' Runs the same mapping worker as a confirmed Command_StrukturMappen, without showing the
    ''' dialog or asking for confirmation.
    ''' </summary>
    Private Sub PartProgramMappen_Execute()
      Try
        Trace.Write("Command_PartProgramMappen")

        ChangeManagerMappen_FromBackgroundWorker(WorkspacePresenter)

      Catch ex As Exception
        MessageBox.Show(ex.Message, NameOf(Command_PartProgramMappen), MessageBoxButton.OK, MessageBoxImage.Exclamation)

      End Try
    End Sub

#Region "Function and Subs"

    ''' <summary>
    ''' Returns the named folder when it is given and exists, otherwise the default folder. Example:
    ''' "C:\Old" that was deleted gives a DirectoryInfo for the default; an empty or whitespace name
    ''' goes straight to the default. The default itself is not checked for existence.
    ''' </summary>
    Public Function Get_LastUsedDirectoryName(sDirectoryName As String, ByVal sDefaultDirectoryName As String) As DirectoryInfo
      Get_LastUsedDirectoryName = Nothing
      Try
        Dim LastUsedDirectory As DirectoryInfo = Nothing
        If Not String.IsNullOrWhiteSpace(sDirectoryName) Then
          LastUsedDirectory = New DirectoryInfo(sDirectoryName)
        End If
        If LastUsedDirectory Is Nothing Then
          LastUsedDirectory = New DirectoryInfo(sDefaultDirectoryName)
        Else
          If Not LastUsedDirectory.Exists Then
            LastUsedDirectory = New DirectoryInfo(sDefaultDirectoryName)
          End If
        End If
        Get_LastUsedDirectoryName = LastUsedDirectory
      Catch ex As Exception
        ' After the message the function returns Nothing, so callers that read a member of the
        ' result raise an exception into their own Try blocks.
        MessageBox.Show(ex.Message, NameOf(Get_LastUsedDirectoryName), MessageBoxButton.OK, MessageBoxImage.Exclamation)

      End Try
    End Function

    ''' <summary>
    ''' Returns a FileInfo for the given name when it is not blank, otherwise for the default path;
    ''' unlike the folder variant it does not check whether the file exists, so callers test Exists
    ''' themselves where it matters.
    ''' </summary>
    Public Function Get_LastUsedFileName(ByVal sFileName As String, ByVal sDefaultFileName As String) As FileInfo
      Get_LastUsedFileName = Nothing
      Try
        Dim LastUsedFile As FileInfo = Nothing
        If Not String.IsNullOrWhiteSpace(sFileName) Then
          LastUsedFile = New FileInfo(sFileName)
        End If
        If LastUsedFile Is Nothing Then
          LastUsedFile = New FileInfo(sDefaultFileName)
        End If
        Get_LastUsedFileName = LastUsedFile
      Catch ex As Exception
        ' On failure the message is shown and Nothing is returned; the callers above read
        ' DirectoryName from the result straight away.
        MessageBox.Show(ex.Message, "Get_LastUsedFileNameAndDirectoryName", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
    End Function

#End Region

  End Class
End Namespace
