' Reads measurement definitions embedded as prefixed comment lines in the active part program of
' the measuring application, turns them into measurement elements, and can then write their
' measured values to a text file. Each of the two entry functions creates the shared
' BackgroundWorker, attaches its DoWork, ProgressChanged and RunWorkerCompleted handlers, starts
' it and pumps messages until it finishes, so callers wait as if the call were synchronous. The
' scan fills i_VM_Workspace.IXVIVANMessElementsPP, flags features it cannot match and keeps
' i_Cmds. The writer walks those elements, writes group header lines when they change and fills
' each element's template lines with values read from the matching feature or dimension. Handlers
' and helpers read the module fields rather than parameters, so an entry function must have set
' them first.
Imports System.Windows
Imports GalraTix.ToleranzRekordTools
Imports GalraTix.ViewModel
Imports Common.ProcessIPDFile.ProcessIPDFile

Module Module_ExportIST


    ''' <summary>
    ''' Start time of the current worker run; both progress handlers subtract it from the current
    ''' time to show the elapsed hh:mm:ss.
    ''' </summary>
    Dim i_Date1 As DateTime
    ''' <summary>
    ''' One worker shared by the scan and the write. Each entry function replaces it with a new
    ''' instance, so handlers from an earlier run are not attached twice. While a run is busy, a new
    ''' call returns at once.
    ''' </summary>
    Dim i_AsyncWorker As System.ComponentModel.BackgroundWorker
    Private i_MainWindow As MainWindow
    Private i_HeaderWindow As Window_Header
    ''' <summary>
    ''' Set by each entry function before its worker starts; the handlers and helpers below read it,
    ''' so they must not run before one of those functions has set it.
    ''' </summary>
    Private i_VM_Workspace As ViewModel_Workspace

    ''' <summary>
    ''' Elements whose start/end marker range holds no dimension of an accepted type. The writer
    ''' appends to it, and this module never clears it.
    ''' </summary>
    Public Property i_FeaturesWithNoDimension As New List(Of IXVIVANMessData.IXVIVANMessElement)

    ''' <summary>
    ''' Reaches the status bar through VM_MainWindow and i_VM_Workspace, so the access throws if it
    ''' happens before i_VM_Workspace is set.
    ''' </summary>
    Public ReadOnly Property VM_StatusBar As ViewModel.ViewModel_StatusBar
        Get
            Return VM_MainWindow.VM_StatusBar
        End Get
    End Property
    Public ReadOnly Property VM_MainWindow As ViewModel_MainWindow
        Get
            Return i_VM_Workspace.VM_MainWindow
        End Get
    End Property

    Public IstErsterKommentarNachKopfdaten As Boolean = False

    ''' <summary>
    ''' When True, the writer still emits a line for template lines whose code has no case of its
    ''' own.
    ''' </summary>
    Public IstAenderungsHistorie As Boolean = False
    Dim SlashKommentare As New IXVIVANMessData.Kommentar
    Dim ProzentKommentare As New IXVIVANMessData.Kommentar
    Dim curIxvivanSNR As New IXVIVANMessData.SNR
    Dim curIxvivanLNR As New IXVIVANMessData.IxvivanLNR
    Dim curIxvivanModals As New IXVIVANMessData.Modals
    Dim curFMKName As New IXVIVANMessData.FMKName
    Dim curToleranzRekord As New IXVIVANMessData.ToleranzRekord

    Dim HasAttributBlechstärke As Boolean = False
    Dim HasAttributEinzelteilKennung As Boolean = False

    Private PP As PCDLRN.PartProgram
    ''' <summary>
    ''' Command collection of the active part program, refreshed by the scan worker and by the write
    ''' path. Read_SOLDefinitionsFromPP and Write_AMesselementToOutputFile search features starting
    ''' from its last command.
    ''' </summary>
    Private i_Cmds As PCDLRN.Commands
    ''' <summary>
    ''' Exceptions caught by the write worker are collected here instead of surfacing through
    ''' RunWorkerCompleted. Write_ISTFile_FromBackgroundWorker clears the list before each run and
    ''' shows the entries afterwards.
    ''' </summary>
    Private i_Errors As New List(Of System.Exception)

#Region "Create Feature Definitions from PP"

    ''' <summary>
    ''' Always returns Nothing. The scan result is left in VM_Workspace.IXVIVANMessElementsPP, and
    ''' unmeasured features are left in VM_Features_NotMeasured.
    ''' </summary>
    Public Function Create_MesselementeFromPP_FromBackgroundWorker(ByRef VM_Workspace As ViewModel_Workspace) As IXVIVANMessData.IXVIVANMessElements
        Try

            'The BackgroundWorker runs the scan of the DMIS file.
            'Then, the loop running over each hit is run in the main thread allowing the user to interact with the UI
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Function
            i_AsyncWorker = New System.ComponentModel.BackgroundWorker

            i_MainWindow = VM_Workspace.MainWindow
            i_VM_Workspace = VM_Workspace

            ' The scan appends to this list, so it is emptied first to keep features from a
            ' previous run out of the dialog.
            VM_Workspace.VM_Features_NotMeasured.Clear()

            ' Any failure to get the application instance or its active part program becomes one
            ' generic exception. The outer Catch shows it, and the function returns without
            ' scanning.
            Try
                If i_VM_Workspace.VM_PCD.PCD Is Nothing Then
                    i_VM_Workspace.VM_PCD.PCD = Common.PCDConnect.PCDConnect.Get_PCDMISInstanceIfPossibleAndMangeAllErrors()
                    i_VM_Workspace.VM_PCD.PCD.ActivePartProgram = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram
                End If
                If i_VM_Workspace.VM_PCD.PCD Is Nothing OrElse i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then
                    Throw New System.Exception("Can't access PC-DMIS")
                End If
            Catch ex As System.Exception
                Throw New System.Exception("Can't access PC-DMIS")
            End Try
            ' When requested, the application window is hidden during the scan. The completion
            ' handler makes it visible again in its Finally block.
            If VM_Workspace.IsPCDVisible = False Then
                If i_VM_Workspace.VM_PCD.PCD IsNot Nothing Then
                    i_VM_Workspace.VM_PCD.PCD.Visible = False
                End If
            End If
            ' The handlers are attached to the worker created above, so each run has exactly one
            ' subscription per event.
            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_CreateMesselementePP
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_CreateMesselementeFromPP
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_CreateMesselementeFromPP
            i_AsyncWorker.WorkerReportsProgress = True
            If i_AsyncWorker.IsBusy Then
                ' Cancel the asynchronous operation.
                i_AsyncWorker.CancelAsync()
            Else
                i_Date1 = DateTime.Now

                VM_StatusBar.Timer.Visibility = Visibility.Visible
                VM_StatusBar.Progress.Visibility = Visibility.Visible
                VM_StatusBar.ProgressBar.Visibility = Visibility.Visible

                i_AsyncWorker.RunWorkerAsync(VM_Workspace)
            End If
            ' Pumps messages while the worker runs, so the progress and completion handlers can
            ' run on this thread. The code below therefore sees the finished scan.
            While i_AsyncWorker.IsBusy
                Application.DoEvents()
            End While

            ' Features that were not found, or were found but not marked, are listed in a modal
            ' dialog before any export happens.
            If VM_Workspace.VM_Features_NotMeasured.Count > 0 Then
                i_VM_Workspace.Dialog_NotMeasuredFeatures = New Window_NotMeasuredFeatures(i_VM_Workspace)
                i_VM_Workspace.Dialog_NotMeasuredFeatures.ShowDialog()
            End If

            Dim IstHeaderOK As Boolean = False
            ' Export runs only when one of the two export settings is on; otherwise the function
            ' ends after the scan.
            If i_VM_Workspace.VM_Settings.IsExportToIST OrElse i_VM_Workspace.VM_Settings.IsExportToISTFromUI Then

                ' Silent mode deletes any existing output file and writes at once. The header
                ' dialog then opens only when the write returned False, that is, when errors were
                ' collected or the write could not start.
                If i_VM_Workspace.VM_Settings.IsExportSilent Then
                    Dim myFI As New System.IO.FileInfo(i_VM_Workspace.VM_Settings.FileNameIST)
                    If myFI IsNot Nothing AndAlso myFI.Exists Then
                        myFI.Delete()
                    End If

                    If Write_ISTFile_FromBackgroundWorker(i_VM_Workspace) = False Then
                        IstHeaderOK = True
                    End If
                Else

                    ' In interactive mode, an empty element collection shows an information
                    ' message and no header dialog opens.
                    If VM_Workspace.IXVIVANMessElementsPP.Count = 0 Then
                        MessageBox.Show(i_VM_Workspace.Localize.Messages.KeinBMWNMessElementVorhanden, i_VM_Workspace.VM_MainWindow.Title, MessageBoxButton.OK, MessageBoxImage.Information)
                    Else
                        IstHeaderOK = True
                    End If


                End If

                If IstHeaderOK = True Then
                    Dim dlg As New Window_Header(VM_Workspace)
                    With dlg
                        .DataContext = VM_Workspace
                        .Topmost = True
                        .ShowDialog()
                        If .DialogResult.HasValue = True Then
                            If .DialogResult.Value = True Then
                                .Close()
                            End If
                        End If
                    End With

                End If
                ' Unless the export was started from the UI, the main window is closed once the
                ' export step is over.
                If i_MainWindow IsNot Nothing AndAlso i_VM_Workspace.VM_Settings.IsExportToISTFromUI = False Then
                    i_MainWindow.Close()
                End If
            End If

        Catch ex As System.Exception
            ' Exceptions from every step above end here. The message box title names this
            ' function.
            MessageBox.Show(ex.Message, "Create_MesselementeFromPP_FromBackgroundWorker()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Runs on the worker thread. It walks every command of the active part program in order and
    ''' collects the prefixed comment lines into CAQMessLinesPP, skipping the header block. It then
    ''' hands the lines to Read_SOLDefinitionsFromPP, which builds the elements.
    ''' </summary>
    Public Sub bwAsync_DoWork_CreateMesselementeFromPP(ByVal sender As Object,
                                              ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try

            Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)

            Dim _Info As New System.Collections.Generic.List(Of IXVIVANMessData.OneSNR)
            Dim _SlashKommentarePP As New IXVIVANMessData.Kommentar
            Dim _ProzentKommentarePP As New IXVIVANMessData.Kommentar
            Dim _IxvivanSNRPP As New IXVIVANMessData.SNR
            Dim _IxvivanLNRPP As New IXVIVANMessData.IxvivanLNR
            Dim _IxvivanModalsPP As New IXVIVANMessData.Modals
            Dim _IxvivanFMKNamePP As New IXVIVANMessData.FMKName
            Dim _IxvivanToleranzRekordPP As New IXVIVANMessData.ToleranzRekord
            ' A new collection is made on every scan, so elements from an earlier scan are dropped
            ' even if this run ends early.
            i_VM_Workspace.IXVIVANMessElementsPP = New IXVIVANMessData.IXVIVANMessElements


            Dim CAQMessLinesPP As New List(Of String)

            Dim StatusBarInfo As New Common.BasisKlassen.ClsStatusBarInfo

            StatusBarInfo.PGBMaximum = 100
            StatusBarInfo.Message = i_VM_Workspace.Localize.StatusBarMessages.EinlesenMessProgramm

            ' Without an application instance or part program the worker ends here, and the
            ' collection stays empty.
            If i_VM_Workspace.VM_PCD.PCD Is Nothing OrElse i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then Return
            i_Cmds = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands

            Dim fktItem As PCDLRN.Command
            Dim lastItem As PCDLRN.Command
            ' Both marker commands are looked up once. Whether both exist also decides below
            ' whether the header block is skipped during the loop.
            fktItem = i_Cmds.Item("BMWMESS_KOPFDATEN_S")
            lastItem = i_Cmds.Item("BMWMESS_KOPFDATEN_E")

            Dim Header As New List(Of String)
            ' The header is read only when both marker commands exist. Otherwise
            ' IXVIVANMessKopfdaten keeps its previous value.
            If fktItem IsNot Nothing AndAlso lastItem IsNot Nothing Then
                Header = IXVIVANMessData.IXVIVANMessKopfdaten.Read_HeaderFromPP(fktItem)
                i_VM_Workspace.IXVIVANMessKopfdaten = New IXVIVANMessData.IXVIVANMessKopfdaten(Header, i_VM_Workspace)
            End If

            Dim RunningInHeaderBlock As Boolean = False
            ' Command indexes are 1-based. Progress is the share of commands visited: with 3
            ' commands, CInt gives 33, 67 and 100.
            For cmdIndex As Integer = 1 To i_Cmds.Count
                Dim curCmd As PCDLRN.Command = i_Cmds.Item(cmdIndex)
                worker.ReportProgress(CInt(cmdIndex / i_Cmds.Count * 100), StatusBarInfo) 'scanning the file
                If curCmd Is Nothing Then Exit For 'that should never happen

                ' Header skipping applies only when both markers exist. The start marker sets the
                ' flag before the check below, so the start marker is skipped. The end marker
                ' clears the flag first, so the end marker itself is handled like any other
                ' command.
                If fktItem IsNot Nothing AndAlso lastItem IsNot Nothing Then
                    If String.Equals(curCmd.ID, "BMWMESS_KOPFDATEN_S") Then RunningInHeaderBlock = True
                    If String.Equals(curCmd.ID, "BMWMESS_KOPFDATEN_E") Then RunningInHeaderBlock = False
                End If


                If RunningInHeaderBlock = True Then
                    Continue For
                End If

                If curCmd.IsComment Then
                    Dim fktComment As PCDLRN.Comment = curCmd.CommentCommand
                    For k = 1 To 30
                        Dim line As String = fktComment.GetLine(k)

                        If InStr(1, line, "IXVIVAN-MESS  : ", CompareMethod.Text) = 1 Then
                            ' The prefix is removed and the remaining text is appended. The list
                            ' order is the order in which Read_SOLDefinitionsFromPP later builds
                            ' elements.
                            Dim lineCorectedSave As String = line.Replace("IXVIVAN-MESS  : ", "")
                            CAQMessLinesPP.Add(lineCorectedSave)

                        Else

                            'exit here, because a Block with successor lines with "IXVIVAN-MESS  : " is only allowed
                            Exit For

                        End If
                    Next
                End If

                ' Command types only produce debug output here; they do not change the collected
                ' lines.
                Select Case curCmd.Type
                    Case PCDLRN.OBTYPE.PCD_LOCATE_PLANE
                        Debug.WriteLine("Plane")

                    Case PCDLRN.OBTYPE.PCD_LOCATE_COORDINATE_SYSTEM
                        Debug.WriteLine("Coordinate System END")

                End Select

            Next

            ' Element building runs here, still on the worker thread, and reports its own progress
            ' through the same worker.
            Read_SOLDefinitionsFromPP(CAQMessLinesPP, worker, i_VM_Workspace)

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "bwAsync_DoWork_CreateMesselementeFromPP", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Sub
    Public Sub bwAsync_RunWorkerCompleted_CreateMesselementeFromPP(ByVal sender As Object,
                                                          ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            ' e.Error is set only when an exception escapes DoWork. A cancelled run updates
            ' nothing here but still reaches the Finally block.
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)
            ElseIf e.Cancelled Then
            Else
                VM_StatusBar.Hauptaktivität.Text = i_VM_Workspace.Localize.StatusBarMessages.Ready
                VM_StatusBar.Timer.Text = String.Empty
                If i_VM_Workspace.VM_PCD.PCD IsNot Nothing Then
                    i_VM_Workspace.VM_PCD.PCD.StatusBar = i_VM_Workspace.Localize.StatusBarMessages.Ready
                End If
            End If

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_CreateMesselementeFromPP", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            ' Runs in every case. The progress display is hidden, the cursor restored and the
            ' application window shown again even if the update above failed.
            VM_StatusBar.ProgressBar.Visibility = Visibility.Hidden
            VM_StatusBar.Progress.Visibility = Visibility.Hidden
            VM_StatusBar.Timer.Visibility = Visibility.Hidden
            VM_MainWindow.Cursor = System.Windows.Input.Cursors.Arrow

            If i_VM_Workspace.VM_PCD.PCD IsNot Nothing Then
                i_VM_Workspace.VM_PCD.PCD.Visible = True
            End If
        End Try
    End Sub


    Public Sub bwAsync_ProgressChanged_CreateMesselementePP(ByVal sender As Object,
                                           ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try


            Dim dtAct As DateTime = DateTime.Now

            ' Elapsed time since i_Date1. For 3725 seconds, Hours is 1, Minutes 2 and Seconds 5,
            ' giving 01:02:05. TimeSpan.Hours runs only from 0 to 23, so days are not shown.
            Dim diff As New TimeSpan(dtAct.Ticks - i_Date1.Ticks)

            Dim strIsBetrug As String = diff.Hours.ToString.PadLeft(2, Chr(48)) + ":" +
                                      diff.Minutes.ToString.PadLeft(2, Chr(48)) + ":" +
                                      diff.Seconds.ToString.PadLeft(2, Chr(48))


            '3.zurück
            Dim StatusBarInfo As Common.BasisKlassen.ClsStatusBarInfo = CType(e.UserState, Common.BasisKlassen.ClsStatusBarInfo)

            ' UserState carries the message and the bar maximum. Without it, only the bar value
            ' below is updated.
            If StatusBarInfo IsNot Nothing Then
                VM_StatusBar.Hauptaktivität.Text = StatusBarInfo.Message
                VM_StatusBar.Timer.Text = strIsBetrug
                VM_StatusBar.Progress.Text = e.ProgressPercentage.ToString & "%"
                VM_StatusBar.ProgressBar.Maximum = StatusBarInfo.PGBMaximum
            End If


            If VM_StatusBar.ProgressBar IsNot Nothing Then
                With VM_StatusBar.ProgressBar
                    .Value = e.ProgressPercentage
                    .Visibility = Visibility.Visible
                End With
            End If
            ' While the application window is visible, its own status bar is set to a localized
            ' ready text on every report.
            If i_VM_Workspace.VM_PCD.PCD IsNot Nothing AndAlso i_VM_Workspace.VM_PCD.PCD.Visible Then
                i_VM_Workspace.VM_PCD.PCD.StatusBar = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_Ready")
            End If


        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_CreateMesselementePP", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub
#End Region


#Region "Write IST File"
    ''' <summary>
    ''' Returns True only when the worker collected no errors. It depends on
    ''' i_VM_Workspace.IXVIVANMessKopfdaten and IXVIVANMessElementsPP already filled by the scan.
    ''' </summary>
    Public Function Write_ISTFile_FromBackgroundWorker(ByRef VM_Workspace As ViewModel_Workspace) As Boolean
        Dim bRet As Boolean = False

        Try
            i_Errors.Clear()
            'The BackgroundWorker runs the scan of the DMIS file.
            'Then, the loop running over each hit is run in the main thread allowing the user to interact with the UI
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Function
            i_AsyncWorker = New System.ComponentModel.BackgroundWorker
            ' Progress is shown in the header dialog's status bar. When the workspace has no
            ' header dialog, the progress display is skipped throughout this run.
            i_HeaderWindow = VM_Workspace.HeaderDialog
            i_VM_Workspace = VM_Workspace

            Try
                If i_VM_Workspace.VM_PCD.PCD Is Nothing OrElse i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then
                    Exit Function
                End If
                i_Cmds = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands
            Catch ex As System.Exception
                Throw New System.Exception("Can't access PC-DMIS")
            End Try

            If VM_Workspace.IsPCDVisible = False Then
                If i_VM_Workspace.VM_PCD.PCD IsNot Nothing Then
                    i_VM_Workspace.VM_PCD.PCD.Visible = False
                End If
            End If
            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_WriteISTFile
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_WriteISTFile
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_WriteISTFile
            i_AsyncWorker.WorkerReportsProgress = True
            If i_AsyncWorker.IsBusy Then
                ' Cancel the asynchronous operation.
                i_AsyncWorker.CancelAsync()
            Else
                ' Timestamp for the elapsed-time text in bwAsync_ProgressChanged_WriteISTFile.
                i_Date1 = DateTime.Now
                If i_HeaderWindow IsNot Nothing Then
                    i_HeaderWindow.VM_StatusbarHeader.Timer.Visibility = Visibility.Visible
                    i_HeaderWindow.VM_StatusbarHeader.Progress.Visibility = Visibility.Visible
                    i_HeaderWindow.VM_StatusbarHeader.ProgressBar.Visibility = Visibility.Visible
                    i_HeaderWindow.VM_StatusbarHeader.ProgressBar.IsIndeterminate = False
                End If
                i_AsyncWorker.RunWorkerAsync(VM_Workspace)
            End If


            ' Blocks the caller while pumping messages, as the scan does. i_Errors is complete
            ' once the loop ends.
            While i_AsyncWorker.IsBusy
                Application.DoEvents()
            End While

            If i_Errors.Count > 0 Then
                ' Each collected error is shown in its own message box, titled with the main
                ' window title.
                For Each Ex In i_Errors
                    MessageBox.Show(Ex.Message, i_VM_Workspace.VM_MainWindow.Title, MessageBoxButton.OK, MessageBoxImage.Warning)
                Next
            Else
                bRet = True
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Write_ISTFile_FromBackgroundWorker()", MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try
        Return bRet
    End Function


    ''' <summary>
    ''' Writes the header lines and then each measured element to the file named in the settings.
    ''' Exceptions are added to i_Errors rather than rethrown, so the caller decides how to report
    ''' them.
    ''' </summary>
    Public Sub bwAsync_DoWork_WriteISTFile(ByVal sender As Object,
                                              ByVal e As System.ComponentModel.DoWorkEventArgs)

        Try
            Trace.WriteLine("bwAsync_DoWork_WriteISTFile - Entry")

            Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)


            Try
                ' Leaving here writes nothing and records no error, so the caller gets True even
                ' though no file was written.
                If i_VM_Workspace.VM_PCD.PCD Is Nothing OrElse i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then
                    Exit Sub
                End If
                i_Cmds = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands
            Catch ex As System.Exception
                Throw New System.Exception("Can't access PC-DMIS")
            End Try

            Dim StatusBarInfo As New Common.BasisKlassen.ClsStatusBarInfo

            StatusBarInfo.PGBMaximum = 100
            StatusBarInfo.Message = i_VM_Workspace.Localize.StatusBarMessages.SchreibeISTDatei

            ' FileMode.Create overwrites an existing file. The StreamWriter in the Using block
            ' takes over this stream and closes it when disposed, also when an exception leaves
            ' the block.
            Dim fsWrite As New System.IO.FileStream(i_VM_Workspace.VM_Settings.FileNameIST,
                                           System.IO.FileMode.Create,
                                           System.IO.FileAccess.Write)

            Using strmOut As New System.IO.StreamWriter(fsWrite)

                ' The header counts as one step. With 3 elements, anzTotal is 4: the header
                ' reports 25, and the elements report 25, 50 and 75 by their list position.
                Dim anzTotal As Integer = i_VM_Workspace.IXVIVANMessElementsPP.Count + 1


                For Each item In i_VM_Workspace.IXVIVANMessKopfdaten.Header
                    Trace.WriteLine(item)
                    strmOut.WriteLine(item)
                Next

                Dim perct As Integer = (1 / anzTotal * 100)
                i_AsyncWorker.ReportProgress(perct, StatusBarInfo)

                Dim mElLast As GalraTix.IXVIVANMessData.IXVIVANMessElement = Nothing
                For Each mEl In i_VM_Workspace.IXVIVANMessElementsPP
                    perct = CInt((i_VM_Workspace.IXVIVANMessElementsPP.IndexOf(mEl) + 1) / anzTotal * 100)
                    i_AsyncWorker.ReportProgress(perct, StatusBarInfo)

                    ' Elements that were not measured write nothing and do not become mElLast, so
                    ' the change checks compare against the last element actually written.
                    If mEl.IsNotMeasured = True Then
                        Continue For
                    End If

                    ' Region, area and part-number lines act as group headers. Each is written
                    ' only when it differs from the previously written element, and all three are
                    ' written for the first one. Part numbers are compared by TeilNr but written
                    ' as their full Inline text.
                    If mElLast IsNot Nothing Then
                        If Not String.Equals(mEl.Region.Inline, mElLast.Region.Inline) Then
                            strmOut.WriteLine(mEl.Region.Inline)
                            Trace.WriteLine(mEl.Region.Inline)
                        End If
                        If Not String.Equals(mEl.Bereich.Inline, mElLast.Bereich.Inline) Then
                            strmOut.WriteLine(mEl.Bereich.Inline)
                            Trace.WriteLine(mEl.Bereich.Inline)
                        End If

                        If Not String.Equals(mEl.SNR.TeilNr, mElLast.SNR.TeilNr) Then
                            strmOut.WriteLine(mEl.SNR.Inline)
                            Trace.WriteLine(mEl.SNR.Inline)
                        End If
                    Else
                        strmOut.WriteLine(mEl.Region.Inline)
                        strmOut.WriteLine(mEl.Bereich.Inline)
                        strmOut.WriteLine(mEl.SNR.Inline)
                        Trace.WriteLine(mEl.Region.Inline)
                        Trace.WriteLine(mEl.Bereich.Inline)
                        Trace.WriteLine(mEl.SNR.Inline)
                    End If

                    mElLast = mEl

                    ' Element lines follow their group headers. Failures inside one element are
                    ' reported within the call and do not stop this loop.
                    Write_AMesselementToOutputFile(mEl, strmOut)
                Next
            End Using
            Trace.WriteLine("bwAsync_DoWork_WriteISTFile - Exit")
        Catch ex As System.Exception
            i_Errors.Add(ex)
        End Try
    End Sub
    Public Sub bwAsync_RunWorkerCompleted_WriteISTFile(ByVal sender As Object,
                                              ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        Try

            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)
            ElseIf e.Cancelled Then
            Else
                ' Only the header dialog's text is updated; the main window status bar is not
                ' touched on this path.
                If i_HeaderWindow IsNot Nothing Then
                    i_HeaderWindow.VM_StatusbarHeader.Hauptaktivität.Text = i_VM_Workspace.Localize.StatusBarMessages.Ready

                End If
            End If

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_WriteISTFile", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            ' Always resets the header dialog's progress display and cursor, and shows the
            ' application window again even if the code above failed.
            If i_HeaderWindow IsNot Nothing Then
                i_HeaderWindow.VM_StatusbarHeader.ProgressBar.Visibility = Visibility.Hidden
                i_HeaderWindow.VM_StatusbarHeader.Progress.Visibility = Visibility.Hidden
                i_HeaderWindow.VM_StatusbarHeader.Timer.Visibility = Visibility.Hidden
                i_HeaderWindow.Cursor = System.Windows.Input.Cursors.Arrow
            End If

            If i_VM_Workspace.VM_PCD.PCD IsNot Nothing Then
                i_VM_Workspace.VM_PCD.PCD.Visible = True
            End If
        End Try
    End Sub


    Public Sub bwAsync_ProgressChanged_WriteISTFile(ByVal sender As Object,
                                           ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try

            Dim dtAct As DateTime = DateTime.Now

            Dim diff As New TimeSpan(dtAct.Ticks - i_Date1.Ticks)

            Dim strIsBetrug As String = diff.Hours.ToString.PadLeft(2, Chr(48)) + ":" +
                                      diff.Minutes.ToString.PadLeft(2, Chr(48)) + ":" +
                                      diff.Seconds.ToString.PadLeft(2, Chr(48))

            '3.zurück
            Dim StatusBarInfo As Common.BasisKlassen.ClsStatusBarInfo = CType(e.UserState, Common.BasisKlassen.ClsStatusBarInfo)

            ' The text fields need both the status info and the header dialog; the bar value below
            ' needs only the dialog.
            If StatusBarInfo IsNot Nothing AndAlso i_HeaderWindow IsNot Nothing Then
                i_HeaderWindow.VM_StatusbarHeader.Hauptaktivität.Text = StatusBarInfo.Message
                i_HeaderWindow.VM_StatusbarHeader.Timer.Text = strIsBetrug
                i_HeaderWindow.VM_StatusbarHeader.Progress.Text = e.ProgressPercentage.ToString & "%"
            End If

            If i_HeaderWindow IsNot Nothing Then
                i_HeaderWindow.VM_StatusbarHeader.ProgressBar.Value = e.ProgressPercentage
            End If
            ' Processes pending messages, so the new values can be drawn before the next report is
            ' handled.
            Application.DoEvents()

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_WriteISTFile", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Always returns False. Elements that are not measured are still added to
    ''' IXVIVANMessElementsPP and are then skipped by the writer through IsNotMeasured.
    ''' </summary>
    Public Function Read_SOLDefinitionsFromPP(ByVal CAQMessLinesPP As List(Of String), ByRef Loc_AsyncWorker As System.ComponentModel.BackgroundWorker, ByRef VM_Workspace As ViewModel_Workspace) As Boolean

        Read_SOLDefinitionsFromPP = False

        Dim i As Integer

        Dim TempCurrIDPP As String
        Try
            Dim AnzahlMessLinesPP As Integer = CAQMessLinesPP.Count

            ' One pass over the collected lines in order. The current index is passed to
            ' Find_IXVIVANMessFeature together with the full list.
            For i = 0 To CAQMessLinesPP.Count - 1
                TempCurrIDPP = CAQMessLinesPP(i)

                ' Progress is reported before a line is handled, so with 4 lines it reports 0, 25,
                ' 50 and 75 and never reaches 100 in this method.
                Dim perct As Integer = CInt((i / AnzahlMessLinesPP * 100))
                Dim StatusBarInfo As New Common.BasisKlassen.ClsStatusBarInfo
                StatusBarInfo.Message = VM_Workspace.Localize.StatusBarMessages.ErstelleIXVIVANMessElemente
                StatusBarInfo.PGBMaximum = 100
                Loc_AsyncWorker.ReportProgress(perct, StatusBarInfo)


                Dim mElPP As GalraTix.IXVIVANMessData.IXVIVANMessElement = Find_IXVIVANMessFeature(TempCurrIDPP, CAQMessLinesPP, i, VM_Workspace)
                ' When no element comes back for a line, nothing is added for that line.
                If mElPP IsNot Nothing Then

                    'only doing this for calibration features
                    Select Case mElPP.NummerischeDaten.Item(0).strK
                        Case "K041"
                            ' K041 elements are checked through their dimensions rather than a
                            ' single feature, and this method never adds them to the not-measured
                            ' list.
                            If Not AreRequestedDimensionPresenntAndMarked(mElPP, i_Cmds.LastCommand, ENUM_READ_CASE.IST, Nothing) Then

                            End If

                        Case Else
                            ' Any other element needs a feature that is found from the last
                            ' command and is also marked. Otherwise it is flagged and listed for
                            ' the not-measured dialog.
                            Dim fkt = GetFeature(mElPP, i_Cmds.LastCommand, ENUM_READ_CASE.IST, Nothing)
                            If fkt Is Nothing OrElse fkt.Marked = False Then
                                mElPP.IsNotMeasured = True
                                VM_Workspace.VM_Features_NotMeasured.Add(New ViewModel_Feature(mElPP, VM_Workspace))

                            End If

                    End Select


                    ' Every element built is kept, flagged or not. The writer relies on the flag
                    ' to skip it.
                    VM_Workspace.IXVIVANMessElementsPP.Add(mElPP)

                End If

            Next
        Catch ex As System.Exception
            ' An exception on any line ends the whole pass, and elements built before it stay in
            ' the collection. The number shown is the 0-based position in the line list.
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine &
                            "Line " & i, "Module_ExportIST - Read_SOLDefinitionsFromPP()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Fills measured values into one element's template lines and writes them. Each template line
    ''' is paired by index with a NummerischeDaten entry, whose code selects what is read and where
    ''' it is placed. NummerischeDaten therefore needs at least as many entries as InLines.
    ''' </summary>
    Public Sub Write_AMesselementToOutputFile(ByVal mEl As GalraTix.IXVIVANMessData.IXVIVANMessElement, ByVal SWriter As System.IO.StreamWriter)

        Try
            Dim Cmds = i_Cmds


            Dim x1 As Double
            Dim y1 As Double
            Dim z1 As Double

            Dim PData As PCDLRN.PointData
            ' One PointData object created through COM serves as the output buffer for every
            ' GetData call below.
            PData = CreateObject("PCDLRN.PointData")

            Dim Measured_Line As String = Nothing


            ' The Catch below reports an error and returns, so the next element is still written. An
            ' element with no feature (K041 distances) reaches the checks below with CMD Nothing.
            Dim CMD = Module_ReadFromPPShortOrLong.GetFeature(mEl, i_Cmds.LastCommand, ENUM_READ_CASE.IST, Nothing)

            Dim fkt As PCDLRN.FeatCmd = CMD?.FeatureCommand

            With Cmds
                For i As Integer = 0 To mEl.InLines.Count - 1
                    Select Case mEl.NummerischeDaten.Item(i).strK
                        ' Point-type codes need a feature, and that feature must be a DCC feature.
                        ' If not, a message box is shown and End terminates the whole application
                        ' at once, without returning to the caller or finishing the file.
                        Case "K001", "K002", "K003", "K004", "K005", "K006", "K007", "K008", "K009", "K010", "K042"
                            If CMD Is Nothing Then
                                MsgBox("Folgendes Element ist nicht im Messprogramm" & vbCrLf & vbCrLf & mEl.Adresse.FinalName, MsgBoxStyle.Critical, "PROGRAMMABBRUCH")
                                End
                            End If

                            If CMD.IsDCCFeature = False Then
                                MsgBox("Fehler in subWriteAMesselementToOutputFile()" & vbCrLf & vbCrLf & "Cmd '" & mEl.Adresse.FinalName & "' ist kein AutoFeature")
                                End
                            End If

                            fkt.GetPoint(0, 3, x1, y1, z1)       'Istwerte aus Feature holen        'Nach Definition Meas/Target: GetPoint 0=Meas, 1=Target'
                            ' Coordinates are scaled by 100 and printed as a sign plus at least
                            ' six digits. For example, x1 = 12.3456 becomes 1234.56, which rounds
                            ' to 1235 and gives X+001235.
                            Dim sx As String = fktDblToStr("X", x1, 1 / 100)
                            Dim sy As String = fktDblToStr("Y", y1, 1 / 100)
                            Dim sz As String = fktDblToStr("Z", z1, 1 / 100)

                            ' The three values overwrite the template from offset &H6 onward
                            ' without changing the line length; see fktInsStr.
                            mEl.InLines(i).Line = fktInsStr(mEl.InLines(i).Line, sx & " " & sy & " " & sz, &H6)
                            Select Case mEl.NummerischeDaten.Item(i).strK
                                Case "K004", "K005", "K006" 'cFORM, cUMFORM, cKANTENORTKZ
                                    ' These form codes also read the feature's X position from the
                                    ' measured dataset in part coordinates. That value overwrites
                                    ' a W value at offset &H31.
                                    fkt.GetData(PData, PCDLRN.FDATA_TYPES.FDATA_X_POSITION, PCDLRN.FDATA_DATASET.FDATA_MFT_DATASET, PCDLRN.FDATA_COORDSYS.FDATA_PRT_COORDSYS, "", 0)
                                    Dim sw As String = fktDblToStr("W", PData.X, 1 / 100)

                                    mEl.InLines(i).Line = fktInsStr(mEl.InLines(i).Line, sw, &H31)

                                Case "K007" 'cWELLIGKEIT
                                    fkt.GetData(PData, PCDLRN.FDATA_TYPES.FDATA_X_POSITION, PCDLRN.FDATA_DATASET.FDATA_MFT_DATASET, PCDLRN.FDATA_COORDSYS.FDATA_PRT_COORDSYS, "", 0)
                                    Dim sw As String = fktDblToStr("W", PData.X, 1 / 1000)           'Wellentiefe [mm] --> Im Merkmal als µm

                                    mEl.InLines(i).Line = fktInsStr(mEl.InLines(i).Line, sw, &H31)

                            End Select

                            SWriter.WriteLine(mEl.InLines(i).Line)
                            Trace.WriteLine(mEl.InLines(i).Line)

                        ' The best-fit diameter goes into the X slot and the X position into the Y
                        ' slot, both scaled by 100, at offset &H6.
                        Case "K102" 'X/Y auf Kreis
                            fkt.GetData(PData, PCDLRN.FDATA_TYPES.FDATA_BESTFIT_DIA, PCDLRN.FDATA_DATASET.FDATA_MFT_DATASET, PCDLRN.FDATA_COORDSYS.FDATA_PRT_COORDSYS, "", 0)
                            x1 = PData.X
                            fkt.GetData(PData, PCDLRN.FDATA_TYPES.FDATA_X_POSITION, PCDLRN.FDATA_DATASET.FDATA_MFT_DATASET, PCDLRN.FDATA_COORDSYS.FDATA_PRT_COORDSYS, "", 0)
                            y1 = PData.X

                            Dim sx As String = fktDblToStr("X", x1, 1 / 100)
                            Dim sy As String = fktDblToStr("Y", y1, 1 / 100)

                            mEl.InLines(i).Line = fktInsStr(mEl.InLines(i).Line, sx & " " & sy, &H6)

                            SWriter.WriteLine(mEl.InLines(i).Line)
                            Trace.WriteLine(mEl.InLines(i).Line)

                        Case "K103", "K104", "K105", "K106" 'K103= KREIS; K104=ebene; K105=ZYLINDER; K106=SCHLITZ
                            ' For these codes only a W value is filled in: the measured X position
                            ' scaled by 100, at offset &H31.
                            fkt.GetData(PData, PCDLRN.FDATA_TYPES.FDATA_X_POSITION, PCDLRN.FDATA_DATASET.FDATA_MFT_DATASET, PCDLRN.FDATA_COORDSYS.FDATA_PRT_COORDSYS, "", 0)
                            Dim sw As String = fktDblToStr("W", PData.X, 1 / 100)
                            mEl.InLines(i).Line = fktInsStr(mEl.InLines(i).Line, sw, &H31)

                            SWriter.WriteLine(mEl.InLines(i).Line)
                            Trace.WriteLine(mEl.InLines(i).Line)

                        Case "K111" 'cVEKTORX
                            ' Vector codes are scaled by 100000, so a component of 0.5 becomes
                            ' X+050000. The line is built in a local copy, so unlike the other
                            ' cases the element's stored template line is not changed.
                            fkt.GetVector(PCDLRN.FVECTOR_TYPES.FVECTOR_BEST_FIT_VECTOR, PCDLRN.FDATA_DATASET.FDATA_MFT_DATASET, x1, y1, z1)
                            Dim sx As String = fktDblToStr("X", x1, 1 / 100000)
                            Dim sy As String = fktDblToStr("Y", y1, 1 / 100000)
                            Dim sz As String = fktDblToStr("Z", z1, 1 / 100000)

                            Dim Line As String = fktInsStr(mEl.InLines(i).Line, sx & " " & sy & " " & sz, &H6)

                            SWriter.WriteLine(Line)
                            Trace.WriteLine(Line)

                        Case "K112" 'cANGLE_DEGREES
                            fkt.GetVector(PCDLRN.FVECTOR_TYPES.FVECTOR_ANGLE_DEGREES, PCDLRN.FDATA_DATASET.FDATA_MFT_DATASET, x1, y1, z1)
                            Dim sx As String = fktDblToStr("X", x1, 1 / 100000)
                            Dim sy As String = fktDblToStr("Y", y1, 1 / 100000)
                            Dim sz As String = fktDblToStr("Z", z1, 1 / 100000)

                            Dim Line As String = fktInsStr(mEl.InLines(i).Line, sx & " " & sy & " " & sz, &H6)

                            SWriter.WriteLine(Line)
                            Trace.WriteLine(Line)

                        Case "K021", "K022", "K023", "K024", "K025", "K026", "K028", "K029", "K030", "K031", "K032", "K037", "K038"
                            ' Dimension codes find the command carrying this element's start
                            ' marker ID and step forward from it, at most 101 steps, without
                            ' checking the start marker itself. The first dimension of a listed
                            ' type supplies Measured, scaled by 1000 (0.25 becomes W+000250),
                            ' which is written at offset &H31.
                            CMD = .Item("BMWMESS_" & mEl.Adresse.FinalName & "_SK")
                            For iCnt As Integer = 0 To 100
                                CMD.Next()
                                If CMD.IsDimension Then
                                    Select Case CMD.Type
                                        Case PCDLRN.OBTYPE.PCD_DIM_CROSSDIMENSION, PCDLRN.OBTYPE.PCD_DIM_DIAMETER, PCDLRN.OBTYPE.PCD_DIM_DISTANCE, PCDLRN.OBTYPE.PCD_DIM_DISTANCE_TRUE_POSITION, PCDLRN.OBTYPE.PCD_DIM_HEIGHT, PCDLRN.OBTYPE.PCD_DIM_DEFINED_CROSS_SECTION_AREA, PCDLRN.OBTYPE.PCD_DIM_FREE_DISTANCE, PCDLRN.OBTYPE.PCD_DIM_PROFILE_DIMENSION, PCDLRN.OBTYPE.PCD_DIM_RADIUS, PCDLRN.OBTYPE.PCD_DIM_REL_POS, PCDLRN.OBTYPE.PCD_DIM_WALL_THICKNESS
                                            Dim CmdDimension As PCDLRN.DimensionCmd = CMD.DimensionCommand

                                            Dim sx As String = fktDblToStr("W", CmdDimension.Measured, 1 / 1000)

                                            mEl.InLines(i).Line = fktInsStr(mEl.InLines(i).Line, sx, &H31)

                                            SWriter.WriteLine(mEl.InLines(i).Line)
                                            Trace.WriteLine(mEl.InLines(i).Line)
                                            Exit For
                                    End Select
                                End If

                                ' Reaching the element's end marker without a usable dimension
                                ' records the element in i_FeaturesWithNoDimension and writes no
                                ' line for it.
                                If String.Equals(CMD.ID, "BMWMESS_" & mEl.Adresse.FinalName & "_EK") Then
                                    'Nothing found
                                    i_FeaturesWithNoDimension.Add(mEl)

                                    Exit For
                                End If
                            Next
                            ' This also leaves the InLines loop, so template lines after a
                            ' dimension code in the same element are not handled.
                            Exit For


                        Case Else
                            If IstAenderungsHistorie Then
                                SWriter.WriteLine(Measured_Line)
                                Trace.WriteLine(Measured_Line)
                            End If

                    End Select

                Next
            End With

        Catch ex As System.Exception
            ' Any other exception is reported for this element only. The caller then continues
            ' with the next element.
            GenericExeptionMessage(ex, "Module_ExportIST - subWriteAMesselementToOutputFile")
        End Try

    End Sub

    ''' <summary>
    ''' Overwrites characters of sIn with sInsert, starting after the first iPos characters, and
    ''' keeps the total length: ("ABCDEFGHIJ", "xy", 2) gives "ABxyEFGHIJ". If sIn is shorter than
    ''' iPos plus the insert length, Strings.Right gets a negative length and throws. That is shown
    ''' in a message box, and the function returns Nothing.
    ''' </summary>
    Private Function fktInsStr(ByVal sIn As String, ByVal sInsert As String, ByVal iPos As Integer) As String

        Dim sTeil1 As String
        Dim sTeil2 As String
        Dim sRet As String

        fktInsStr = Nothing
        sRet = Nothing

        Try

            sTeil1 = Strings.Left(sIn, iPos)
            sTeil2 = Strings.Right(sIn, Len(sIn) - iPos - Len(sInsert))
            sIn = sTeil1 & sInsert & sTeil2


            sRet = sIn

            Return sRet

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Module_ExportIST - fktInsStr()", MessageBoxButton.OK, MessageBoxImage.Warning)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Divides by dblUnit, so 1/100 scales by 100, then formats the result through fktLngToStr
    ''' behind the axis letter. For example, ("W", -0.034, 1/1000) gives -34 and then W-000034.
    ''' </summary>
    Private Function fktDblToStr(ByVal sXYZ As String, ByVal dVal As Double, ByVal dblUnit As Double) As String
        Dim sRet As String

        fktDblToStr = Nothing
        sRet = Nothing

        Try

            dVal = dVal / dblUnit
            ' Passing the Double to a Long parameter rounds to the nearest whole number, with
            ' halves going to the even number, so 2.5 gives 2. A value outside the Long range
            ' throws; it is reported here, and the function returns Nothing.
            Dim s As String = fktLngToStr(dVal)
            sRet = sXYZ & s

            Return sRet

        Catch ex As System.Exception

            MessageBox.Show(ex.Message, "Module_ExportIST - fktDblToStr()", MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

    End Function
    ''' <summary>
    ''' Returns a sign, + for zero and positive values, followed by the absolute value padded with
    ''' leading zeros to six digits: 42 gives +000042 and -7 gives -000007. Values with more than
    ''' six digits are neither padded nor cut, so 1234567 gives +1234567 and the field grows.
    ''' </summary>
    Private Function fktLngToStr(ByVal lVal As Long) As String

        Dim sQVZ As String
        Dim s As String
        Dim sRet As String


        fktLngToStr = Nothing
        sRet = Nothing

        Try

            If lVal < 0 Then
                sQVZ = "-"
                lVal = Math.Abs(lVal)
            Else
                sQVZ = "+"
            End If
            s = lVal
            Select Case Len(s)
                Case 1
                    s = "00000" & s
                Case 2
                    s = "0000" & s
                Case 3
                    s = "000" & s
                Case 4
                    s = "00" & s
                Case 5
                    s = "0" & s
                Case Else
            End Select
            sQVZ = sQVZ & s
            sRet = sQVZ

            Return sRet

        Catch ex As System.Exception

            MessageBox.Show(ex.Message, "Module_ExportIST - fktLngToStr()", MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try
    End Function
    ''' <summary>
    ''' Builds a K131 line from the current element's point number and a reference element. It uses
    ''' the reference's last two region characters, its side (L gives Y-, R gives Y+, any other
    ''' value adds no Y text), the last four characters of its point number and the last three
    ''' characters of its second numeric code. Non-numeric pieces make the Long conversion throw;
    ''' the message is shown and an empty string is returned.
    ''' </summary>
    Public Function ftkCreateTheRelativeMeasurementLineK131(ByVal mElAktuell As GalraTix.IXVIVANMessData.IXVIVANMessElement, ByRef mElBezug As GalraTix.IXVIVANMessData.IXVIVANMessElement) As String
        Dim sRet As String = String.Empty
        Try

            Dim sMpunkt As String = mElAktuell.Adresse.Messpunktnummer

            ' With a region ending in 07 this appends X+000007.
            Dim s As String = " X" & fktLngToStr(Right(mElBezug.Region.Messregion, 2))
            sMpunkt = sMpunkt & s
            Select Case mElBezug.Bereich.Bereich
                Case "L"
                    sMpunkt = sMpunkt & " Y-"
                Case "R"
                    sMpunkt = sMpunkt & " Y+"
            End Select
            s = fktLngToStr(Right(mElBezug.Adresse.Messpunktnummer, 4))
            ' Drops the sign that fktLngToStr adds, because the Y sign is already written: 12
            ' becomes +000012 and then 000012.
            s = Right(s, 6)
            sMpunkt = sMpunkt & s & " Z"
            ' Item(1) is the reference's second numeric entry. A code such as K004 yields 004,
            ' then 4, then +000004 after the Z.
            s = mElBezug.NummerischeDaten.Item(1).strK

            s = Right(s, 3)
            s = fktLngToStr(s)
            sMpunkt = sMpunkt & s
            ' Closes the line with a zero W value and the K131 code.
            sMpunkt = sMpunkt & "                 W+000000 K131"
            sRet = sMpunkt

            Return sRet

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Module_ExportIST - ftkCreateTheRelativeMeasurementLineK131()", MessageBoxButton.OK, MessageBoxImage.Warning)
            Return sRet
        End Try

    End Function
End Module
