' Applies the workspace's marked changes to the active part program on a BackgroundWorker, while
' the calling UI thread pumps messages until the work ends.
' ChangeManagerUpdate_FromBackgroundWorker stores the workspace in module fields, wires the
' DoWork, ProgressChanged and RunWorkerCompleted handlers and starts the worker. DoWork rewrites
' the header block through Replace_Header when the header changed, then updates, removes or trims
' the commands of each marked feature. The handlers share the start time, the worker, the
' workspace and the list of removed features through module fields, so the entry function must set
' these before the worker runs. Replace_Header locates the labelled header with
' Get_HeaderCommandsToReplace, writes the new header between two temporary commands and then
' removes them.
Imports PCDLRN
Imports Common.BasisKlassen
Imports System.Windows
Imports GalraTix.IXVIVANMessData

Module Module_ChangeManagerUpdate
    ''' <summary>
    ''' Start time of the current run; both the progress timer and the completion message measure
    ''' elapsed time from here.
    ''' </summary>
    Dim i_Date1 As DateTime
    ''' <summary>
    ''' The single worker of this module; a new one is made for each run, and Replace_Header checks
    ''' whether it is busy before sending progress to it.
    ''' </summary>
    Dim i_AsyncWorker As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Workspace shared by all handlers, set by the entry function before the worker starts.
    ''' </summary>
    Dim i_VM_Workspace As ViewModel.ViewModel_Workspace
    ''' <summary>
    ''' Features whose commands DoWork removed from the part program; RunWorkerCompleted then takes
    ''' them out of the feature view.
    ''' </summary>
    Dim i_VM_RemovedFeatureList As List(Of ViewModel.ViewModel_Feature)


    ''' <summary>
    ''' Runs the update synchronously from the caller's view: it starts the worker and then loops on
    ''' DoEvents until the worker is no longer busy. It exits early without starting anything when
    ''' no part program is active.
    ''' </summary>
    Public Function ChangeManagerUpdate_FromBackgroundWorker(ByRef LocMainWindow As MainWindow, ByRef VM_Workspace As ViewModel.ViewModel_Workspace) As GalraTix.IXVIVANMessData.IXVIVANMessElements
        Try
            ' Because of the DoEvents loop below, a second call can arrive while a run is active;
            ' it returns at once instead of starting another run.
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Function
            ' A fresh worker per call means the AddHandler lines below attach to a new object, so
            ' handlers never stack up from earlier runs.
            i_AsyncWorker = New System.ComponentModel.BackgroundWorker

            i_VM_Workspace = VM_Workspace

            If i_VM_Workspace.VM_PCD.PCD Is Nothing Then Exit Function
            If i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then Exit Function

            ' The window is hidden only when the settings ask for it; RunWorkerCompleted and the
            ' DoWork error path make it visible again.
            If Not VM_Workspace.VM_Settings.IsPCDVisible Then
                If Not i_VM_Workspace.VM_PCD.PCD Is Nothing Then
                    i_VM_Workspace.VM_PCD.PCD.Visible = False
                End If
            End If

            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_ChangeManagerUpdate
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_ChangeManagerUpdate
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_ChangeManagerUpdate
            i_AsyncWorker.WorkerReportsProgress = True

            If i_AsyncWorker.IsBusy = True Then
                i_AsyncWorker.CancelAsync()
            Else
                ' Taken just before the start, so the timer in the status bar begins at 00:00:00.
                i_Date1 = DateTime.Now

                With i_VM_Workspace.VM_MainWindow.VM_StatusBar
                    .Timer.Visibility = Visibility.Visible
                    .Hauptaktivität.Visibility = Visibility.Visible
                    .ProgressBar.Visibility = Visibility.Visible
                    .Progress.Visibility = Visibility.Visible
                    .Progress.Text = String.Empty
                End With

                ' Reset here and again in DoWork, so a list from an earlier run can never be
                ' applied to this one.
                i_VM_RemovedFeatureList = New List(Of ViewModel.ViewModel_Feature)
                i_AsyncWorker.RunWorkerAsync(VM_Workspace)
            End If

            ' Keeps the UI responsive while blocking the caller, so code after this call sees the
            ' finished result.
            While i_AsyncWorker.IsBusy
                Application.DoEvents()
            End While

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ChangeManagerUpdate_FromBackgroundWorker", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function
    ''' <summary>
    ''' Works on the active program's Commands collection. It first rewrites the header if it
    ''' changed, then walks a snapshot of the marked features and reports progress once per feature.
    ''' </summary>
    Public Sub bwAsync_DoWork_ChangeManagerUpdate(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim LocAsync As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
            If i_VM_Workspace.VM_PCD.PCD Is Nothing Then Exit Sub
            If i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then Exit Sub
            Dim curCmds As PCDLRN.Commands = CType(i_VM_Workspace.VM_PCD.PCD.ActivePartProgram, PCDLRN.IPartProgram).Commands
            If curCmds Is Nothing Then Exit Sub

            ' Errors from an earlier run are cleared before Replace_Header and its helpers may add
            ' new ones.
            i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Clear()

            ' Nothing to do when neither the header nor any feature is marked; the completed
            ' handler still runs and resets the status bar.
            If Not i_VM_Workspace.IXVIVANMessKopfdaten.IsChangeOnHeader AndAlso
                 Not i_VM_Workspace.VM_Features.HasMarkedUpdateItems Then
                Exit Sub
            End If
            Try
                If i_VM_Workspace.IXVIVANMessKopfdaten.IsChangeOnHeader = True Then
                    ' Replace_Header returns the command after which later insertions should go:
                    ' the end of the header group, or the last written header command when there
                    ' is no group.
                    Dim LocCmdHeader As PCDLRN.Command = Replace_Header(i_VM_Workspace.IXVIVANMessKopfdaten.Header, i_VM_Workspace)
                    ' The program's header is compared with the header data only after the
                    ' rewrite, so the compare sees the new header commands.
                    Module_ChangeManagerCompare.Compare_HeaderPPvsSOL(curCmds, i_VM_Workspace.IXVIVANMessKopfdaten)
                    If LocCmdHeader IsNot Nothing Then
                        ' Moves the insertion point behind the header, so feature commands added
                        ' later do not land inside or before it.
                        curCmds.InsertionPointAfter(LocCmdHeader)
                    End If
                End If
            Catch exh As Exception
                ' A header failure is reported on its own, and the feature updates below still
                ' run.
                MessageBox.Show(exh.Message, "bwAsync_DoWork_ChangeManagerUpdate - Replace_Header()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            ' Only features marked to write that are not fully mapped are taken. Copying them to a
            ' list first keeps the loop independent of changes to the collection view.
            Dim LocVM_ChangeFeature As New List(Of ViewModel.ViewModel_Feature)
            i_VM_RemovedFeatureList = New List(Of ViewModel.ViewModel_Feature)
            For Each tmpItem As ViewModel.ViewModel_Feature In i_VM_Workspace.VM_Features.CollectionView_Features
                If tmpItem.IsMarkedToWrite = True And tmpItem.IsMappedFully = False Then
                    LocVM_ChangeFeature.Add(tmpItem)
                End If
            Next
            ' One-based position of the current feature, reported as the progress value.
            Dim LocCounter As Integer = 0

            '======================================================
            ' Update,Verify features to PP and compare design
            '======================================================
            Dim LocCmdGroup As PCDLRN.Command
            ' Toggle value of the feature's group, saved before the group is changed so it can be
            ' restored after an update.
            Dim isCheckBoxGroup As Integer

            For Each tmpItem As ViewModel.ViewModel_Feature In LocVM_ChangeFeature
                LocCounter += 1
                ' The progress value is the item index, not a percent. Maximum is the item count,
                ' so the bar shows for example 3 of 12. Each report gets its own object, so a
                ' queued report keeps its own feature's message.
                Dim LocStatusBarInfo As New ClsStatusBarInfo With {.PGBMaximum = LocVM_ChangeFeature.Count}
                LocStatusBarInfo.Message = i_VM_Workspace.Localize.StatusBarMessages.UpdatingPPWithChangeManager & " " & tmpItem.ID & "..."
                i_AsyncWorker.ReportProgress(LocCounter, LocStatusBarInfo)

                'Checken des Gruppenquadrates
                LocCmdGroup = curCmds(tmpItem.ID & "_GROUP")
                ' The result of GetGroupCmd replaces the lookup by the ID plus "_GROUP" on the
                ' line above.
                LocCmdGroup = GetGroupCmd(tmpItem, curCmds, ENUM_READ_CASE.UPDATE)
                If LocCmdGroup IsNot Nothing Then
                    ' The group's toggle is read, then set to 2 while the feature's commands are
                    ' changed. It is set back to 1 only in the update branch below and only when
                    ' it was 1; after a removal or a switch trim it stays at 2.
                    isCheckBoxGroup = LocCmdGroup.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 1)
                    LocCmdGroup.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 1)
                End If
                ' Features with a structure but no feature command are handled by trimming their
                ' switch block instead of updating or removing commands.
                If tmpItem.HasStructureButNoFeatureCmd Then
                    'Update / Verify PP-Commands (Switch-Design)
                    '===========================================
                    'SWITCH
                    Dim strCmdSwitch As PCDLRN.Command = Nothing
                    Dim strCmdCasesFirst As PCDLRN.Command = Nothing
                    Dim strCmdCasesLast As PCDLRN.Command = Nothing
                    Dim strCmdEnd As PCDLRN.Command = Nothing
                    ' GetLabels fills the four ByRef commands from the current command and returns
                    ' True only when the switch structure was found.
                    If GalraTix.GetLabels(tmpItem.IXVIVANMessFeature,
                                              curCmds.CurrentCommand,
                                              strCmdSwitch,
                                              strCmdCasesFirst,
                                              strCmdCasesLast,
                                              strCmdEnd,
                                              ENUM_READ_CASE.UPDATE) Then
                        'Prüfen ob "El sind alle p123" nur ein "El" vorhanden
                        strCmdCasesFirst.Next()
                        ' Next and Prev move each command object in place, so both now point one
                        ' step inside the cases. If they are the same command, only one entry
                        ' exists and nothing is removed. Otherwise every command from the first to
                        ' the last inner position is removed; the comment below describes this as
                        ' keeping only the first entry.
                        strCmdCasesLast.Prev()
                        If String.Equals(strCmdCasesFirst.ID, strCmdCasesLast.ID) = False Then
                            'Mehrere El sind vorhanden
                            'Alle "El" löschen außer strCmdCasesFirst
                            curCmds.RemoveCommandRange(strCmdCasesFirst, strCmdCasesLast)
                        End If
                    End If
                Else
                    ' Features not yet in the part program get no change in this loop.
                    If tmpItem.IsAlreadyPresentInPP Then
                        If tmpItem.IsFoundInPPButNotPresentInSOL Then
                            'Kommando ist in PP aber nicht in SOL -> DELETE
                            If tmpItem.Remove_Feature(curCmds) Then
                                ' A removed feature is only recorded here; it leaves the view in
                                ' RunWorkerCompleted.
                                i_VM_RemovedFeatureList.Add(tmpItem)
                            End If
                        Else
                            'Kommando ist in PP und in SOL
                            tmpItem.Update_Feature(curCmds)
                            ' The group toggle is restored only after a successful update branch,
                            ' and only when it was 1 before.
                            If LocCmdGroup IsNot Nothing AndAlso isCheckBoxGroup = 1 Then LocCmdGroup.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 1)
                        End If
                    End If
                End If
            Next

        Catch exc As Exception
            MessageBox.Show(exc.Message, "bwAsync_DoWork_ChangeManagerUpdate", MessageBoxButton.OK, MessageBoxImage.Warning)
            ' The window is shown again on error, because otherwise it would stay hidden until
            ' completion.
            If Not i_VM_Workspace.VM_PCD.PCD Is Nothing Then i_VM_Workspace.VM_PCD.PCD.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' Runs after DoWork ends, on the thread that started the worker when that thread has a
    ''' synchronization context. The Finally block always resets the status bar and shows the
    ''' window, even when the work failed.
    ''' </summary>
    Public Sub bwAsync_RunWorkerCompleted_ChangeManagerUpdate(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)
            ElseIf e.Cancelled = False Then

                Dim ldate As DateTime = DateTime.Now
                ' Elapsed time since the start. For example, 3725 seconds gives 01:02:05; only the
                ' hour part of the TimeSpan is printed, so a run of a day or more would wrap.
                Dim lspan As New TimeSpan(ldate.Ticks - i_Date1.Ticks)
                Dim tmpMsg As String = "Time for importing the SOL file"
                Dim strMsg As String = String.Empty
                ' The message is built but not shown in this method.
                strMsg = strMsg & tmpMsg & vbNewLine
                strMsg = strMsg & vbNewLine
                strMsg = strMsg & "      " & lspan.Hours.ToString.PadLeft(2, "0") & ":" &
                         lspan.Minutes.ToString.PadLeft(2, "0") & ":" &
                         lspan.Seconds.ToString.PadLeft(2, "0")

                ' Each removed feature is unmarked and then taken out of the collection view, so
                ' it no longer counts as a pending change.
                For Each tmpItem As ViewModel.ViewModel_Feature In i_VM_RemovedFeatureList
                    tmpItem.IsMarkedToWrite = False
                    i_VM_Workspace.VM_Features.CollectionView_Features.Remove(tmpItem)
                Next
                i_VM_Workspace.VM_MainWindow.VM_StatusBar.Hauptaktivität.Text = i_VM_Workspace.Localize.StatusBarMessages.Ready

                Dim lCounterChanges As Integer = 0
                ' Counts features that are still both a change and marked to write after this run.
                ' The result goes into CounterMarkedUpdateFeatures.
                For Each curVM_Feature As ViewModel.ViewModel_Feature In i_VM_Workspace.VM_Features
                    If curVM_Feature.VM_Status.IsChangeFeature AndAlso
                        curVM_Feature.IsMarkedToWrite Then
                        lCounterChanges += 1
                    End If
                Next
                i_VM_Workspace.VM_Features.CounterMarkedUpdateFeatures = lCounterChanges
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message, "bwAsync_RunWorkerCompleted_ChangeManagerUpdate", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            With i_VM_Workspace.VM_MainWindow.VM_StatusBar
                .Timer.Visibility = Visibility.Collapsed
                .ProgressBar.Visibility = Visibility.Collapsed
                .Progress.Text = String.Empty
            End With
            If Not i_VM_Workspace.VM_PCD.PCD Is Nothing Then
                i_VM_Workspace.VM_PCD.PCD.Visible = True
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Shows the message, the position of the current feature and the elapsed time in the status
    ''' bar for each report that DoWork makes.
    ''' </summary>
    Public Sub bwAsync_ProgressChanged_ChangeManagerUpdate(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try
            ' A report whose state is not a ClsStatusBarInfo throws here and is caught below; one
            ' with no state changes nothing.
            Dim UserState As ClsStatusBarInfo = CType(e.UserState, ClsStatusBarInfo)
            If UserState IsNot Nothing Then
                With i_VM_Workspace.VM_MainWindow.VM_StatusBar
                    .Hauptaktivität.Text = UserState.Message
                    .ProgressBar.Maximum = UserState.PGBMaximum
                    ' The value is the item index (for example 3 of Maximum 12), not a percent,
                    ' even though the property is named ProgressPercentage.
                    .ProgressBar.Value = e.ProgressPercentage
                    ' Reads, for example, "3 of 12" with the localized word between the numbers.
                    .Progress.Text = e.ProgressPercentage & " " & i_VM_Workspace.Localize.StatusBarMessages.Message_Of & " " & UserState.PGBMaximum
                    Dim ldate As DateTime = DateTime.Now
                    ' Measured from i_Date1, which the entry function sets, so the timer shows the
                    ' time since this run began.
                    Dim lspan As New TimeSpan(ldate.Ticks - i_Date1.Ticks)
                    .Timer.Text = lspan.Hours.ToString.PadLeft(2, "0") & ":" &
                             lspan.Minutes.ToString.PadLeft(2, "0") & ":" &
                             lspan.Seconds.ToString.PadLeft(2, "0")
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_ChangeManagerUpdate", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the header's change flags, then flags Abteilung as changed when it differs from the
    ''' given header, storing that header's value as the reason.
    ''' </summary>
    Private Sub Compare_HeaderPPvsSOL(ByVal HeaderPP As IXVIVANMessKopfdaten)
        Try

            i_VM_Workspace.IXVIVANMessKopfdaten.Reset_IsChangeStatus()
            With i_VM_Workspace.IXVIVANMessKopfdaten
                If String.Equals(.Abteilung, HeaderPP.Abteilung) = False Then
                    .IsChangeOnAbteilung = True
                    .IsChangeOnAbteilung_Reason = HeaderPP.Abteilung
                End If

            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerVerify - Compare_HeaderPPvsSOL()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the commands between the start and end header labels, leaving both labels in place.
    ''' When a label is missing, it records an error instead and changes nothing.
    ''' </summary>
    Private Sub Update_Header(ByVal HeaderPP As IXVIVANMessKopfdaten, ByRef cmds As Commands)
        Try
            Dim StartHeader As Command = cmds.Item("BMWMESS_KOPFDATEN_S")
            Dim EndHeader As Command = cmds.Item("BMWMESS_KOPFDATEN_E")
            If StartHeader Is Nothing OrElse
                EndHeader Is Nothing Then
                Dim strMessage As String = String.Empty
                ' When both labels are missing, only the start label name goes into the message.
                If StartHeader Is Nothing Then
                    strMessage = "BMWMESS_KOPFDATEN_S"
                ElseIf EndHeader Is Nothing Then
                    strMessage = strMessage & "|BMWMESS_KOPFDATEN_E"
                End If

                Dim VMError As New ViewModel.ViewModel_Error(strMessage,
                                                             -1,
                                                             ViewModel.ENUM_STATUS.STATUS_ERROR,
                                                             "Label is missing - Fehler in der Stukturierung der Kopfdaten",
                                                             ViewModel.ENUM_STATUS_TYPE.STATUS_MANDATORYROLENANE_MISSING,
                                                             i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Name,
                                                             Nothing)

                i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Add(VMError)
                Exit Sub
            End If

            ' The walk begins at the start label and removes each command after it until the end
            ' label is reached.
            Dim LocCmd As Command = cmds.Item(StartHeader)
            If LocCmd Is Nothing Then Exit Sub
            Dim lcount As Integer = 0
            ' Next moves LocCmd to the following command before it is removed. The counter stops
            ' the walk at the 100th step before removing it, so at most 99 commands are deleted.
            Do
                LocCmd.Next()
                If LocCmd Is Nothing Then Exit Do
                lcount += 1
                If LocCmd.ID = "BMWMESS_KOPFDATEN_E" OrElse
                    lcount = 100 Then
                    Exit Do
                End If
                LocCmd.Remove()
            Loop While True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerVerify - Update_Header()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the header's start and end labels, its enclosing group commands, the command to insert
    ''' behind and the arm assignment, all through the ByRef parameters. The result is set to True
    ''' at the start and stays True on every path, so callers must check which ByRef commands are
    ''' still Nothing.
    ''' </summary>
    Private Function Get_HeaderCommandsToReplace(ByRef Start_LabelCmd As Command,
                                                      ByRef End_LabelCmd As Command,
                                                      ByRef Start_GroupCmd As Command,
                                                      ByRef End_GroupCmd As Command,
                                                      ByRef Insert_BehindCmd As Command,
                                                      ByVal SearchString_LabelStart As String,
                                                      ByVal SearchString_LabelEnd As String,
                                                      ByVal SearchString_Group As String,
                                                      ByRef CurArmAssignment As ViewModel.ENUM_ARMASSIGNMENT,
                                                      ByRef curCmds As Commands
                                             ) As Boolean
        Get_HeaderCommandsToReplace = True
        Try

            Dim LocCmds As Commands = curCmds
            If LocCmds Is Nothing Then Exit Function

            Dim UidHeaderStartLabel As UID = Nothing
            Dim UidHeaderStartGroup As UID = Nothing
            Dim UidHeaderEndGroup As UID = Nothing
            Dim UidHeaderEndLabel As UID = Nothing

            ' The start label is fetched twice by name: Start_LabelCmd keeps the label, while
            ' LocCmd is moved as a cursor.
            Start_LabelCmd = LocCmds("BMWMESS_KOPFDATEN_S")
            Dim LocCmd As Command = LocCmds("BMWMESS_KOPFDATEN_S")
            If LocCmd Is Nothing Then Exit Function
            ' UIDs are taken before Next and Prev move the command objects in place. LocCmd is a
            ' cursor of its own, so Start_LabelCmd stays on the start label even when a search
            ' below ends early. At the end the commands are fetched again by unique ID, so the
            ' ByRef results point at the labels and groups rather than wherever the cursors stopped.
            UidHeaderStartLabel = New UID(Start_LabelCmd)

            ' The arm follows the start label's flags in the order master, slave, both; when none
            ' is set, the caller's value is kept.
            If LocCmd.MasterArm Then
                CurArmAssignment = ViewModel.ENUM_ARMASSIGNMENT.ARM1
            ElseIf LocCmd.SlaveArm Then
                CurArmAssignment = ViewModel.ENUM_ARMASSIGNMENT.ARM2
            ElseIf LocCmd.BothArms Then
                CurArmAssignment = ViewModel.ENUM_ARMASSIGNMENT.BOTHARMS
            End If

            ' Searches forward from the start label for at most 200 commands; End_LabelCmd stays
            ' Nothing when the end label lies farther away.
            Dim CounterProcedure As Integer = 1
            Do
                LocCmd.Next()
                If String.Equals(LocCmd.ID, SearchString_LabelEnd) Then
                    End_LabelCmd = LocCmds("BMWMESS_KOPFDATEN_E")
                    UidHeaderEndLabel = New UID(End_LabelCmd)
                    Exit Do
                End If
                CounterProcedure += 1
            Loop While CounterProcedure <= 200

            ' Without an end label nothing more is looked up and the remaining ByRef commands are
            ' left as they were.
            If End_LabelCmd Is Nothing Then Exit Function

            'Start-Endbereich wurde gefunden
            If Start_LabelCmd Is Nothing Then
                LocCmd = LocCmds(CType(2, PCDLRN.ENUM_FIELD_TYPES))
                CounterProcedure = 1
                Do
                    LocCmd.Prev()
                    If String.Equals(LocCmd.ID, SearchString_LabelStart) Then
                        Start_LabelCmd = LocCmd
                        Exit Do
                    End If
                    CounterProcedure += 1
                Loop While CounterProcedure <= 200
            End If
            If Start_LabelCmd Is Nothing Then Exit Function

            ' By default the new header goes behind the command just before the start label.
            LocCmd = LocCmds(Start_LabelCmd.ID)
            LocCmd.Prev()
            Insert_BehindCmd = LocCmd

            ' The search for the group end begins at the end label.
            LocCmd = LocCmds(End_LabelCmd.ID)
            CounterProcedure = 1
            Do
                LocCmd.Next()
                ' The first group end within 200 steps after the end label is taken.
                If LocCmd.Type = PCDLRN.OBTYPE.pcdTypeGroupEndLang Then
                    End_GroupCmd = LocCmd
                    UidHeaderEndGroup = New UID(End_GroupCmd)
                    Exit Do
                End If
                CounterProcedure += 1
            Loop While CounterProcedure <= 200

            ' Searches backward from the start label for at most 200 commands for the group start;
            ' when it is found, the group start is fetched again by name.
            LocCmd = LocCmds(Start_LabelCmd.ID)
            CounterProcedure = 1
            Do
                LocCmd.Prev()
                If String.Equals(LocCmd.ID, SearchString_Group) Then
                    Start_GroupCmd = LocCmds("BMWMESS_KOPFDATEN_GROUP")
                    UidHeaderStartGroup = New UID(Start_GroupCmd)
                    Exit Do
                End If
                CounterProcedure += 1
            Loop While CounterProcedure <= 200

            'Suche die neuen Commands - Kopfdaten
            If UidHeaderStartLabel IsNot Nothing Then
                ' The commands are fetched again by unique ID, so each ByRef result is the
                ' labelled command itself and not a cursor moved by Next or Prev.
                Start_LabelCmd = LocCmds.FindByUniqueID(UidHeaderStartLabel.Hi, UidHeaderStartLabel.Lo)
            End If
            If UidHeaderEndLabel IsNot Nothing Then
                End_LabelCmd = LocCmds.FindByUniqueID(UidHeaderEndLabel.Hi, UidHeaderEndLabel.Lo)
            End If
            If UidHeaderStartGroup IsNot Nothing Then
                Start_GroupCmd = LocCmds.FindByUniqueID(UidHeaderStartGroup.Hi, UidHeaderStartGroup.Lo)
            End If
            If UidHeaderEndGroup IsNot Nothing Then
                End_GroupCmd = LocCmds.FindByUniqueID(UidHeaderEndGroup.Hi, UidHeaderEndGroup.Lo)
            End If

            ' With a group present, insertion moves behind the command before the group start, so
            ' the new header lands ahead of the whole group.
            If Start_GroupCmd IsNot Nothing Then
                LocCmd = LocCmds(Start_GroupCmd.ID)
                LocCmd.Prev()
                Insert_BehindCmd = LocCmd
            End If

            Get_HeaderCommandsToReplace = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerUpdate - Get_HeaderCommandsToReplace()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function

    ''' <summary>
    ''' Replaces the header block of the active part program with the given lines and returns the
    ''' command behind which the caller should continue. It returns Nothing when no program or
    ''' commands are available.
    ''' </summary>
    Public Function Replace_Header(ByVal Header As List(Of String),
                                   ByRef curVM_Workspace As ViewModel.ViewModel_Workspace
        ) As PCDLRN.Command

        Dim LocCmd As PCDLRN.Command
        Try

            Trace.WriteLine(vbNewLine & "Replace_Header - Entry")

            If curVM_Workspace.VM_PCD.PCD Is Nothing OrElse
                curVM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then
                Replace_Header = Nothing
                Exit Function
            End If
            Dim curCmds As PCDLRN.Commands = CType(curVM_Workspace.VM_PCD.PCD.ActivePartProgram, PCDLRN.IPartProgram).Commands
            If curCmds Is Nothing Then
                Replace_Header = Nothing
                Exit Function
            End If

            Dim GroupCmdStart As PCDLRN.Command = Nothing
            Dim GroupCmdEnd As PCDLRN.Command = Nothing
            Dim LastGroup_StartCmd As PCDLRN.Command = Nothing
            Dim LastGroup_EndCmd As PCDLRN.Command = Nothing
            Dim LastLabel_StartCmd As PCDLRN.Command = Nothing
            Dim LastLabel_EndCmd As PCDLRN.Command = Nothing
            Dim LastInsert_BehindCmd As PCDLRN.Command = Nothing
            Dim CurArmAssignment As ViewModel.ENUM_ARMASSIGNMENT = ViewModel.ENUM_ARMASSIGNMENT.ARM1
            Dim SearchString_LabelStart As String = "BMWMESS_KOPFDATEN_S"
            Dim SearchString_LabelEnd As String = "BMWMESS_KOPFDATEN_E"
            Dim SearchString_Group As String = "BMWMESS_KOPFDATEN_GROUP"
            Dim CmdsToUpdate As New List(Of String)

            ' The first two ByRef arguments receive the start and end labels, and the next two
            ' receive the group start and group end, whatever the local names suggest.
            If Get_HeaderCommandsToReplace(GroupCmdStart, GroupCmdEnd, LastGroup_StartCmd, LastGroup_EndCmd, LastInsert_BehindCmd,
                                            SearchString_LabelStart, SearchString_LabelEnd, SearchString_Group, CurArmAssignment, curCmds) Then

                'Save groups state
                Dim isCheckBoxGroup As Integer
                If LastGroup_StartCmd IsNot Nothing AndAlso
                    LastGroup_EndCmd IsNot Nothing Then
                    isCheckBoxGroup = LastGroup_StartCmd.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 1)
                    ' The group's toggle is saved and set to 2 while its contents are replaced;
                    ' the saved value is written back once the header is rewritten.
                    LastGroup_StartCmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 1)
                End If

                '--------------------------------
                'Delete "last Header commands" if exist.
                '--------------------------------
                If GroupCmdStart IsNot Nothing AndAlso
                    GroupCmdEnd IsNot Nothing Then

                    ' The old label range is kept so it can be removed after the helper commands
                    ' are in place.
                    LastLabel_StartCmd = GroupCmdStart
                    LastLabel_EndCmd = GroupCmdEnd

                    ' With old labels present, the new commands go where the old header began;
                    ' otherwise they go at the end of the program.
                    LocCmd = curCmds(GroupCmdStart.ID)
                    LocCmd.Prev()
                    curCmds.InsertionPointAfter(LocCmd)
                Else
                    curCmds.InsertionPointAfter(curCmds.LastCommand)
                End If

                ' Two temporary commands are added, and the insertion point moves after the first
                ' one, so the header written next lands between them. Their unique IDs are kept
                ' because the command objects may move.
                Dim CmdGroupStart As PCDLRN.Command = curCmds.Add(CType(150, PCDLRN.OBTYPE), True)
                Dim CmdGroupEnd As PCDLRN.Command = curCmds.Add(CType(150, PCDLRN.OBTYPE), True)
                curCmds.InsertionPointAfter(CmdGroupStart)
                Dim lList As New List(Of UID)
                lList.Add(New UID(CmdGroupStart))
                lList.Add(New UID(CmdGroupEnd))

                'Entfernen der alten Kopfdaten Kommandos LastLabel_StartCmd-LastLabel_EndCmd
                If LastLabel_StartCmd IsNot Nothing AndAlso
                    LastLabel_EndCmd IsNot Nothing Then
                    ' The old header is removed only after the helpers exist, so the insertion
                    ' position does not depend on the deleted commands.
                    curCmds.RemoveCommandRange(LastLabel_StartCmd, LastLabel_EndCmd)
                End If

                'Schreiben der Kopfdaten
                ' Progress goes to this module's worker only while it runs; a finished worker
                ' (from an earlier update, when called from the IST dialog) refuses reports.
                Write_Header(CmdGroupStart,
                             Header,
                             curVM_Workspace,
                             If(i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy, i_AsyncWorker, Nothing),
                             isCheckBoxGroup,
                             LastGroup_StartCmd
                             )

                ' Prev moves the helper-end object onto the command before it, the last written
                ' header line, which becomes the result when there is no group.
                LastInsert_BehindCmd = CmdGroupEnd
                LastInsert_BehindCmd.Prev()

                'Entfernen der eingefügten Hilfs-Gruppenkommandos
                For Each tmpUID In lList
                    Dim tmpCmd As PCDLRN.Command = curCmds.FindByUniqueID(tmpUID.Hi, tmpUID.Lo)
                    If tmpCmd IsNot Nothing Then
                        tmpCmd.Remove()
                    End If
                Next

                'Restore State of Group
                If LastGroup_StartCmd IsNot Nothing AndAlso
                    LastGroup_EndCmd IsNot Nothing Then
                    ' With a group present, its saved toggle is restored and the group end becomes
                    ' both the insertion point and the result.
                    LastGroup_StartCmd.SetToggleString(isCheckBoxGroup, PCDLRN.ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 1)
                    curCmds.InsertionPointAfter(LastGroup_EndCmd)
                    LastInsert_BehindCmd = LastGroup_EndCmd
                End If
            End If

            Trace.WriteLine("Replace_Header - Exit")
            ' Returns the last insertion target. It is still Nothing when no group exists and no
            ' header was written.
            Replace_Header = LastInsert_BehindCmd

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerVerify - Replace_Header()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function

End Module
