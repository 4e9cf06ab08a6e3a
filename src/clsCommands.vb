' Supplies shell-launch commands for opening files and folders, bound to a workspace given at
' construction. Each command is built on first access and then cached, so all bindings share one
' instance, and it can always execute. The handlers ignore parameters of the wrong type. They
' report Process.Start failures in a message box instead of letting them propagate.
Imports System.IO
Imports System.Windows
Public Class clsCommands
    Private _VM_Workspace As ViewModel.ViewModel_Workspace
    Public Sub New(ByRef _VM_Workspace As ViewModel.ViewModel_Workspace)
        Dim Klassen_Methode As String = $"{NameOf(clsCommands)} - Sub New()"
        Try
            ' The parameter shares the field's name and hides it here, so the assignment goes
            ' through the property to reach the field.
            Me.VM_Workspace = _VM_Workspace
        Catch ex As Exception
            MessageBox.Show(ex.Message, Klassen_Methode, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

#Region "Properties"
    Public Property VM_Workspace As GalraTix.ViewModel.ViewModel_Workspace
        Get
            Return _VM_Workspace
        End Get
        Set(value As GalraTix.ViewModel.ViewModel_Workspace)
            _VM_Workspace = value
        End Set
    End Property

#End Region

#Region "Command_OpenFile"
    Private _Command_OpenFile As GalraTix.ViewModel.RelayCommand
    Public ReadOnly Property Command_OpenFile As GalraTix.ViewModel.RelayCommand
        Get
            If _Command_OpenFile Is Nothing Then
                _Command_OpenFile = New GalraTix.ViewModel.RelayCommand(
                Sub(obj)
                    ' Only a FileInfo parameter is acted on; null or any other type makes the
                    ' command do nothing.
                    If Not obj Is Nothing Then
                        Dim FileInf As System.IO.FileInfo = TryCast(obj, FileInfo)
                        If Not FileInf Is Nothing Then
                            ' The directory is taken up front so the folder fallback still has a
                            ' target when the file itself is gone.
                            Dim Pfad As System.IO.DirectoryInfo = FileInf.Directory
                            Dim Klassen_Methode As String = $"{NameOf(clsCommands)} - {NameOf(Command_OpenFile)}"
                            Try
                                Dim OpenFolderNeeded As Boolean = False
                                If Not FileInf Is Nothing Then
                                    ' A fresh FileInfo is built from the path so Exists reflects
                                    ' the disk now rather than state cached on the passed object.
                                    Dim L_FileInfo As New System.IO.FileInfo(FileInf.FullName)
                                    If L_FileInfo Is Nothing Then
                                        OpenFolderNeeded = True
                                    End If
                                    If L_FileInfo.Exists Then
                                        ' UseShellExecute opens the file with its registered
                                        ' application, and ErrorDialog lets the shell show its own
                                        ' dialog when no such application can start it.
                                        Process.Start(New ProcessStartInfo() With {
                                            .FileName = L_FileInfo.FullName,
                                            .UseShellExecute = True,
                                            .ErrorDialog = True})
                                    Else
                                        OpenFolderNeeded = True
                                    End If
                                Else
                                    OpenFolderNeeded = True
                                End If
                                ' Example: for a deleted C:\data\r.pdf, OpenFolderNeeded is True
                                ' and C:\data is opened if it still exists; if the folder is gone
                                ' too, nothing happens.
                                If Not Pfad Is Nothing _
                                        AndAlso OpenFolderNeeded _
                                        AndAlso Pfad.Exists Then
                                    Process.Start(New ProcessStartInfo() With {
                                            .FileName = Pfad.FullName,
                                            .ErrorDialog = True,
                                            .UseShellExecute = True})
                                End If
                            Catch ex As Exception
                                ' Exceptions from either Process.Start call land here and are
                                ' shown with the command name as caption.
                                MessageBox.Show(ex.Message, Klassen_Methode, MessageBoxButton.OK, MessageBoxImage.Error)
                            End Try
                        End If
                    End If
                End Sub, Function() True)
            End If
            Return _Command_OpenFile
        End Get
    End Property
#End Region

#Region "Command_OpenFolder"
    Private _Command_OpenFolder As GalraTix.ViewModel.RelayCommand
    Public ReadOnly Property Command_OpenFolder As GalraTix.ViewModel.RelayCommand
        Get
            If _Command_OpenFolder Is Nothing Then
                _Command_OpenFolder = New GalraTix.ViewModel.RelayCommand(
                Sub(obj)
                    ' Only a DirectoryInfo parameter is handled; other values are ignored, and a
                    ' directory that does not exist is skipped without any message.
                    If Not obj Is Nothing Then
                        Dim FileInf As System.IO.DirectoryInfo = TryCast(obj, DirectoryInfo)
                        If Not FileInf Is Nothing Then
                            Dim Klassen_Methode As String = $"{NameOf(clsCommands)} - {NameOf(Command_OpenFolder)}"
                            Try
                                If Not FileInf Is Nothing _
                                        AndAlso FileInf.Exists Then
                                    ' Starting a folder path through the shell opens it in the
                                    ' shell's file browser.
                                    Process.Start(New ProcessStartInfo() With {
                                            .FileName = FileInf.FullName,
                                            .ErrorDialog = True,
                                            .UseShellExecute = True})
                                End If
                            Catch ex As Exception
                                MessageBox.Show(ex.Message, Klassen_Methode, MessageBoxButton.OK, MessageBoxImage.Error)
                            End Try
                        End If
                    End If
                End Sub, Function() True)
            End If
            Return _Command_OpenFolder
        End Get
    End Property
#End Region

End Class
