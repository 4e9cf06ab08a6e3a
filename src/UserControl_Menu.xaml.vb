' Opens a SOL file picked from the recent-files menu. It checks the path, stores the file's full
' path in the settings, and clears old features and errors. It then starts the import through
' Create_Messelemente_FromBackgroundWorker, and any failure is shown in a message box.
Imports System.Windows
Imports System.Windows.Input

Public Class UserControl_Menu


    Private Sub RecentSOLFileList_dMenuClick(sender As Object, e As RecentFileListLib_NS.Common.RecentFileList.MenuClickEventArgs)

        Trace.WriteLine("")
        ' Both placeholders take the same name, so the caption reads "RecentSOLFileList_dMenuClick
        ' - RecentSOLFileList_dMenuClick".
        Dim expCaption = String.Format(Globalization.CultureInfo.CurrentCulture, "{0} - {1}", NameOf(RecentSOLFileList_dMenuClick), NameOf(RecentSOLFileList_dMenuClick))

        Try

            If m_VM_Workspace Is Nothing Then Return

            m_VM_Workspace.VM_MainWindow.Cursor = Cursors.Wait
            Application.DoEvents()

            If String.IsNullOrEmpty(e.Filepath) Then Return

            Dim myFileInfo As New IO.FileInfo(e.Filepath)

            ' A vanished file is removed from the recent list before the throw, so the menu stops
            ' offering it.
            If (Not myFileInfo.Exists()) Then
                RecentSOLFileList.RemoveFile(e.Filepath)
                Throw New Exception("File not found - " & e.Filepath)
            End If

            m_VM_Workspace.VM_Settings.SOLFileName = myFileInfo.FullName
            m_VM_Workspace.VM_Features.Clear()
            m_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Clear()

            Create_Messelemente_FromBackgroundWorker(m_VM_Workspace)

            ' This is recorded only when the import call returned without throwing.
            m_VM_Workspace.VM_Settings.IXVIVANMessPropertiesPresenter.LastImportedSOLFile = myFileInfo.FullName

        Catch exp As Exception

            MessageBox.Show(exp.Message, expCaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)

        Finally
            ' An import that stops before its worker starts (licence refused, missing file) leaves
            ' nothing else to reset the wait cursor.
            If m_VM_Workspace IsNot Nothing Then m_VM_Workspace.VM_MainWindow.Cursor = Cursors.Arrow
        End Try

    End Sub


End Class
