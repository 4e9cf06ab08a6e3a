' Runs long edits of the active part program's command list on a BackgroundWorker: searching for
' label-delimited ranges, wrapping them in group and end-group commands, removing existing group
' commands, and opening or closing groups. Each public entry method refuses to start while the
' shared worker is busy, caches the workspace and the program's Commands object in module fields,
' hides the PCD view, wires a DoWork, ProgressChanged and RunWorkerCompleted handler set, starts
' the worker and then pumps messages until it finishes. The search must run before group creation,
' because creation writes only the PCDMISGroup entries the search left in i_GroupsToWrite. Every
' completion handler restores the cursor, hides progress elements and sets IsPCDVisible back to
' True.
Imports PCDLRN
Imports System.ComponentModel
Imports System.Windows
Imports Common.BasisKlassen
Imports System.Text.RegularExpressions

Module Module_GroupUngroup

    ''' <summary>
    ''' Unique IDs of the group and end-group commands collected by the delete worker's first pass
    ''' and removed in its second pass. It is cleared by DeleteGroups_FromBackGroundWorker before
    ''' each run and by the search worker.
    ''' </summary>
    Public i_GroupsToDelete As List(Of UID) = New List(Of UID)
    ''' <summary>
    ''' Receives the UID of each tip command met during the delete worker's scan of the program.
    ''' </summary>
    Public i_ListOfTipCommands As List(Of UID) = New List(Of UID)
    ''' <summary>
    ''' Ranges found by the search worker, in program order. The create worker consumes them in that
    ''' order, so the list must be filled by FindCommandsToGroup_FromBackGroundWorker before
    ''' GroupThePartProgram_FromBackgroundWorker is called.
    ''' </summary>
    Private i_GroupsToWrite As List(Of PCDMISGroup) = New List(Of PCDMISGroup)
    ''' <summary>
    ''' Start time of the current run. The progress handlers subtract it from the current time to
    ''' show elapsed HH:MM:SS, and the completion handlers compute their total from it.
    ''' </summary>
    Private i_Date1 As DateTime
    ''' <summary>
    ''' The one worker shared by all operations. The IsBusy guard at the top of each entry method
    ''' checks this field, so only one operation can run at a time.
    ''' </summary>
    Private i_AsyncWorker As BackgroundWorker
    Private i_MainWindow As MainWindow
    Private i_VM_Workspace As GalraTix.ViewModel.ViewModel_Workspace
    ''' <summary>
    ''' Reaches the status bar through VM_MainWindow and i_VM_Workspace, so it is only usable after
    ''' an entry method has stored the workspace.
    ''' </summary>
    Public ReadOnly Property VM_StatusBar As GalraTix.ViewModel.ViewModel_StatusBar
        Get
            Return VM_MainWindow.VM_StatusBar
        End Get
    End Property
    Public ReadOnly Property VM_MainWindow As GalraTix.ViewModel.ViewModel_MainWindow
        Get
            Return i_VM_Workspace.VM_MainWindow
        End Get
    End Property
    ''' <summary>
    ''' Commands collection of the active part program, captured by the entry method. Every worker
    ''' indexes it from 1 to Count or looks commands up by unique ID.
    ''' </summary>
    Private i_cmds As Commands

    Private i_HeaderGroupToWrite As PCDMISGroup
    ''' <summary>
    ''' Writes a group start and group end command around each range in i_GroupsToWrite. No wait
    ''' cursor or progress range is set here; the create worker's own progress reports fill in the
    ''' status bar. With an empty list, the worker inserts nothing and the completion handler only
    ''' refreshes the part.
    ''' </summary>
    Public Sub GroupThePartProgram_FromBackgroundWorker(ByRef VM_Workspace As ViewModel.ViewModel_Workspace)
        Try
            '   https://msdn.microsoft.com/de-de/library/cc221403(v=vs.95).aspx

            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Sub
            ' A new worker is created for each call, so the handlers attached below are the only
            ' ones on it. Reusing one instance would attach a second handler set on the next call.
            i_AsyncWorker = New BackgroundWorker()
            i_VM_Workspace = VM_Workspace
            i_MainWindow = VM_Workspace.MainWindow

            'EXIT if PCD not visible, ergo no PartProgram available
            If (i_VM_Workspace.VM_PCD.PCD Is Nothing) Then Exit Sub
            If (i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing) Then
                Exit Sub
            Else

            End If
            ' Hidden for the duration of the run. The completion handler sets it back to True in
            ' its Finally block.
            i_VM_Workspace.VM_PCD.IsPCDVisible = False

            'Connection to the active CommandsObject
            i_cmds = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands

            i_Date1 = DateTime.Now

            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_CreateGroups
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_CreateGroups
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_CreateGroups

            ' ReportProgress throws unless this flag is set, and every DoWork handler here reports
            ' progress.
            i_AsyncWorker.WorkerReportsProgress = True

            ' A worker created just above is not yet busy, so this reaches RunWorkerAsync.
            If i_AsyncWorker.IsBusy Then
                i_AsyncWorker.CancelAsync()
            Else
                i_AsyncWorker.RunWorkerAsync()
            End If

            ' Keeps the caller waiting until the worker is done while letting pending messages
            ' run, so the progress and completion callbacks can still update the status bar.
            Do While i_AsyncWorker.IsBusy
                Application.DoEvents()
            Loop

            Trace.WriteLine("")
        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so the caller cannot tell whether the
            ' operation started.
            MessageBox.Show(ex.Message, "GroupThePartProgram_FromBackgroundWorker", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the search worker, which fills i_GroupsToWrite for a later create run. Unlike the
    ''' other entry methods, it sets the progress bar range here, because the search worker reports
    ''' the 1-based command index rather than a percentage.
    ''' </summary>
    Public Sub FindCommandsToGroup_FromBackGroundWorker(ByRef VM_Workspace As ViewModel.ViewModel_Workspace)
        '   https://msdn.microsoft.com/de-de/library/cc221403(v=vs.95).aspx
        Try
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Sub
            i_AsyncWorker = New BackgroundWorker()
            i_VM_Workspace = VM_Workspace
            i_MainWindow = VM_Workspace.MainWindow

            'EXIT if PCD not visible, ergo no PartProgram available
            If (i_VM_Workspace.VM_PCD.PCD Is Nothing) Then Exit Sub
            If (i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing) Then
                Exit Sub
            Else

            End If
            i_VM_Workspace.VM_PCD.IsPCDVisible = False

            'Connection to the active CommandsObject
            i_cmds = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands

            i_Date1 = DateTime.Now

            'Progressbar
            VM_StatusBar.ProgressBar.IsIndeterminate = False
            VM_StatusBar.ProgressBar.Minimum = 0
            ' Matches the search worker's ReportProgress(i, ...) for i = 1..Count. With 200
            ' commands, the bar is full at command 200.
            VM_StatusBar.ProgressBar.Maximum = i_cmds.Count
            VM_StatusBar.ProgressBar.Value = 0
            VM_StatusBar.ProgressBar.Visibility = Visibility.Visible

            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_FindGroups
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_FindGroups
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_FindGroups

            'Add ability to cancel worker
            i_AsyncWorker.WorkerReportsProgress = True
            If i_AsyncWorker.IsBusy Then
                i_AsyncWorker.CancelAsync()
            Else
                ' Wait cursor until the completion handler resets it to Arrow in its Finally
                ' block.
                If i_MainWindow IsNot Nothing Then i_MainWindow.Cursor = System.Windows.Input.Cursors.Wait
                i_AsyncWorker.RunWorkerAsync()
            End If

            Do While i_AsyncWorker.IsBusy
                Application.DoEvents()
            Loop

            Trace.WriteLine("")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "FindCommandsToGroup_FromBackGroundWorker()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Starts the worker that removes every group start and group end command from the program,
    ''' leaving the grouped commands in place. The start time is set inside the worker, not here.
    ''' </summary>
    Public Sub DeleteGroups_FromBackGroundWorker(ByRef VM_Workspace As ViewModel.ViewModel_Workspace)
        Try
            '   https://msdn.microsoft.com/de-de/library/cc221403(v=vs.95).aspx
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Sub
            i_AsyncWorker = New BackgroundWorker()
            i_VM_Workspace = VM_Workspace
            i_MainWindow = VM_Workspace.MainWindow

            'EXIT if PCD not visible, ergo no PartProgram available
            If (i_VM_Workspace.VM_PCD.PCD Is Nothing) Then Exit Sub
            If (i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing) Then
                Exit Sub
            Else

            End If
            i_VM_Workspace.VM_PCD.IsPCDVisible = False

            'Connection to the active CommandsObject
            i_cmds = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands

            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_DeleteGroups
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_DeleteGroups
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_DeleteGroups

            'Add ability to cancel worker
            i_AsyncWorker.WorkerReportsProgress = True

            ' Emptied before the run so the worker removes only the UIDs it collects this time.
            i_GroupsToDelete.Clear()
            If i_AsyncWorker.IsBusy Then
                i_AsyncWorker.CancelAsync()
            Else
                If i_MainWindow IsNot Nothing Then i_MainWindow.Cursor = System.Windows.Input.Cursors.Wait
                i_AsyncWorker.RunWorkerAsync()
            End If

            Do While i_AsyncWorker.IsBusy
                Application.DoEvents()
            Loop

        Catch ex As Exception
            MessageBox.Show(ex.Message, "DeleteGroups_FromBackGroundWorker()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the worker that opens every group in the program by writing toggle value 2 to each
    ''' group start command.
    ''' </summary>
    Public Sub ExpandGroups_FromBackGroundWorker(ByRef VM_Workspace As ViewModel.ViewModel_Workspace)
        '   https://msdn.microsoft.com/de-de/library/cc221403(v=vs.95).aspx
        Try
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Sub
            i_AsyncWorker = New BackgroundWorker()
            i_VM_Workspace = VM_Workspace
            i_MainWindow = VM_Workspace.MainWindow

            'EXIT if PCD not visible, ergo no PartProgram available
            If (i_VM_Workspace.VM_PCD.PCD Is Nothing) Then Exit Sub
            If (i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing) Then
                Exit Sub
            Else

            End If
            i_VM_Workspace.VM_PCD.IsPCDVisible = False


            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_ExpandGroups
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_ExpandGroups
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_ExpandGroups

            'Add ability to cancel worker
            i_AsyncWorker.WorkerReportsProgress = True

            If (i_VM_Workspace.VM_PCD.PCD Is Nothing) Then Exit Sub
            If (i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing) Then
                Exit Sub
            Else

            End If

            ' After the PCD view is hidden through IsPCDVisible, the application's own Visible
            ' flag is set directly from the user's setting in VM_Settings.
            i_VM_Workspace.VM_PCD.PCD.Visible = i_VM_Workspace.VM_Settings.IsPCDVisible

            'Connection to the active CommandsObject
            i_cmds = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands

            i_Date1 = DateTime.Now

            If i_AsyncWorker.IsBusy Then
                i_AsyncWorker.CancelAsync()
            Else
                ' This method and CollapseGroups set the cursor through the main-window view
                ' model, while the search and delete entries set it on the window itself; all
                ' completion handlers reset it through the view model.
                VM_MainWindow.Cursor = System.Windows.Input.Cursors.Wait
                i_AsyncWorker.RunWorkerAsync()
            End If

            Do While i_AsyncWorker.IsBusy
                Application.DoEvents()
            Loop
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ExpandGroups_FromBackGroundWorker", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the worker that closes every group in the program by writing toggle value 1 to each
    ''' group start command. The setup order matches ExpandGroups_FromBackGroundWorker.
    ''' </summary>
    Public Sub CollapseGroups_FromBackGroundWorker(ByRef VM_Workspace As ViewModel.ViewModel_Workspace)
        '   https://msdn.microsoft.com/de-de/library/cc221403(v=vs.95).aspx
        Try
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Sub
            i_AsyncWorker = New BackgroundWorker()
            i_VM_Workspace = VM_Workspace
            i_MainWindow = VM_Workspace.MainWindow

            'EXIT if PCD not visible, ergo no PartProgram available
            If (i_VM_Workspace.VM_PCD.PCD Is Nothing) Then Exit Sub
            If (i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing) Then
                Exit Sub
            Else

            End If
            i_VM_Workspace.VM_PCD.IsPCDVisible = False

            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_CollapseGroups
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_CollapseGroups
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_CollapseGroups

            'Add ability to cancel worker
            i_AsyncWorker.WorkerReportsProgress = True
            i_AsyncWorker.WorkerReportsProgress = True

            If (i_VM_Workspace.VM_PCD.PCD Is Nothing) Then Exit Sub
            If (i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing) Then
                Exit Sub
            Else

            End If

            ' Sets the application's Visible flag directly from the user's setting after the PCD
            ' view has been hidden through IsPCDVisible.
            i_VM_Workspace.VM_PCD.PCD.Visible = i_VM_Workspace.VM_Settings.IsPCDVisible

            'Connection to the active CommandsObject
            i_cmds = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands

            i_Date1 = DateTime.Now

            If i_AsyncWorker.IsBusy Then
                i_AsyncWorker.CancelAsync()
            Else
                VM_MainWindow.Cursor = System.Windows.Input.Cursors.Wait
                i_AsyncWorker.RunWorkerAsync()
            End If

            Do While i_AsyncWorker.IsBusy
                Application.DoEvents()
            Loop
        Catch ex As Exception
            MessageBox.Show(ex.Message, "CollapseGroups_FromBackGroundWorker", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

#Region "Worker Functions 'FindGroups_FromBackGroundWorker('"

    ''' <summary>
    ''' Scans the whole program once and queues label-delimited ranges as PCDMISGroup entries.
    ''' f_FindHeaderGroup is True only outside existing groups, so commands already inside a group
    ''' are never queued again. Labels are tried in a fixed order: header start, header end,
    ''' measurement start, then feature name and measurement end. A range is queued only when its
    ''' end label pairs with the recorded start label. Only the first matching kind of label is
    ''' handled for each command.
    ''' </summary>
    Private Sub bwAsync_DoWork_FindGroups(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try


            Dim f_Groups As MatchCollection = Nothing

            ' Rebuilt each time a measurement start label is found. Until then it is a blank
            ' group, so an end label seen first cannot pair with any start label.
            Dim c_Group_Missing_Feature As New PCDMISGroup()
            ' The single header group of this run. Its start is recorded by a header start label
            ' and cleared at each end of an existing group.
            Dim c_Group_Kopfdaten As New PCDMISGroup()

            c_Group_Kopfdaten.GroupID = RegexPattern.m_PatternIXVIVANMessKopfdatenGroup

            ' Both lists start empty, so a later create run writes exactly what this scan finds.
            i_GroupsToWrite.Clear()
            i_GroupsToDelete.Clear()

            Dim f_Msg As String = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_SearchingForGroups")
            Dim f_Activity As New ClsStatusBarInfo()
            ' Lets the progress handler turn the reported command index into a percentage.
            f_Activity.PGBMaximum = i_cmds.Count
            f_Activity.Message = f_Msg

            'Start with the Header
            '   Find commands to group
            Dim f_FindHeaderGroup As Boolean = True
            For i As Integer = 1 To i_cmds.Count
                Dim f_CmdsToGroup As Integer = i_GroupsToWrite.Count
                ' The same f_Activity instance is passed with every report, and its Message is
                ' changed later in the loop. The status bar therefore shows whichever message is
                ' current when the callback runs on the UI side.
                i_AsyncWorker.ReportProgress(i, f_Activity)
                Dim f_Cmd As Command = i_cmds.Item(i)
                Select Case f_Cmd.Type
                    Case PCDLRN.OBTYPE.pcdTypeGroupLang
                        '   new f_Activity-Info for the statusbar
                        f_Activity.Message = f_Msg & " - " & f_Cmd.ID

                        ' Entering an existing group: labels are ignored until its end-group
                        ' command resets the flag.
                        f_FindHeaderGroup = False
                        Continue For

                    Case PCDLRN.OBTYPE.pcdTypeGroupEndLang
                        f_FindHeaderGroup = True
                        ' Clearing the header start means a header end label after an existing
                        ' group cannot complete a header group whose start came before that group.
                        c_Group_Kopfdaten.StartLabelID = String.Empty

                        Continue For
                    ' Unlike other non-feature commands, the labels (pcdTypeComment) fall through to
                    ' the label checks below.
                    Case PCDLRN.OBTYPE.pcdTypeComment
                        '   Comments are at two positions::
                        '       At the very beginning with a unique coordinatesystem: V0
                        '       If in line, then write the Label with F(MEAS_TO_FIND)="MEASURETitle" and V0
                        Trace.WriteLine(f_Cmd.ID)
                    ' Other commands that are not features are skipped here, so only features and
                    ' comments reach the label checks below.
                    Case Else
                        If Not f_Cmd.IsFeature Then
                            Continue For
                        End If
                End Select

                ' Label matching only runs outside existing groups and needs a non-blank ID. That
                ' also guarantees the ID has at least one character for the Substring call further
                ' down.
                If f_FindHeaderGroup AndAlso
                    Not String.IsNullOrWhiteSpace(f_Cmd.ID) Then

                    'If the current Command should be grouped we check if it is the first command
                    f_Groups = m_regexNORDEVIKMessKopfdatenLabel_S.Matches(f_Cmd.ID)
                    ' Requires exactly one match, starting at position 0. An ID with two matches,
                    ' or with the match later in the text, falls through to the next kind of
                    ' label.
                    If f_Groups.Count = 1 Then
                        If f_Groups(0).Index = 0 Then
                            ' A later header start label overwrites this one; only the most recent
                            ' start counts when the end label arrives.
                            c_Group_Kopfdaten.StartLabelID = f_Cmd.ID
                            c_Group_Kopfdaten.GroupStartAt = New UID(f_Cmd)
                        End If
                    Else
                        'Check if Groups End
                        f_Groups = m_regexNORDEVIKMessKopfdatenLabel_E.Matches(f_Cmd.ID)
                        If f_Groups.Count = 1 Then
                            If f_Groups(0).Index = 0 Then
                                ' The end is recorded even when the group is not queued. The
                                ' header group is queued only if the recorded start label is
                                ' exactly the header pattern followed by "_S".
                                c_Group_Kopfdaten.EndLabelID = f_Cmd.ID
                                c_Group_Kopfdaten.GroupEndAt = New UID(f_Cmd)

                                '* If the startLabel isn't started with a RegExp_Label_S then
                                '  The Group isn't finished with a Label like this "_E_.*Featuretype_Run"

                                If String.Equals(c_Group_Kopfdaten.StartLabelID,
                               RegexPattern.m_PatternIXVIVANMessKopfdaten & "_S") = True Then

                                    '   So do finish it by the startlabel containing only one UniqueNumber
                                    i_GroupsToWrite.Add(c_Group_Kopfdaten)

                                    '   new f_Activity-Info for the statusbar
                                    f_Activity.Message = f_Msg & " - " & c_Group_Kopfdaten.GroupID
                                End If
                            End If
                        Else
                            '   No Header Group! So it has to be a "normal" measure_group
                            '   Find Labels belonging to IXVIVAN MessFeaturs

                            f_Groups = m_regexNORDEVIKMessLabel_S.Matches(f_Cmd.ID)
                            If f_Groups.Count = 1 Then
                                If f_Groups(0).Index = 0 Then
                                    ' A fresh object for each measurement start, so groups already
                                    ' queued keep their own data. An earlier start that never met
                                    ' its end label is dropped.
                                    c_Group_Missing_Feature = New PCDMISGroup()
                                    ' Placeholder ID, replaced when a following feature's ID
                                    ' matches the feature pattern at position 0.
                                    c_Group_Missing_Feature.GroupID = "MISSING_FEATURE_GROUP"
                                    c_Group_Missing_Feature.GroupStartAt = New UID(f_Cmd)
                                    c_Group_Missing_Feature.StartLabelID = f_Cmd.ID
                                End If
                            Else
                                ' Labels also reach this branch; the feature check keeps them
                                ' out of the feature-name match.
                                If f_Cmd.IsFeature Then
                                    ' The feature pattern is tried only on feature commands;
                                    ' comments that matched none of the earlier labels skip
                                    ' straight to the end-label check.
                                    f_Groups = m_regexNORDEVIKMessFeature.Matches(f_Cmd.ID)
                                    If f_Groups.Count = 1 Then
                                        Dim f_Match As Match = f_Groups(0)
                                        If f_Match.Index = 0 Then

                                            ' The matched text plus "_GROUP" becomes the group
                                            ' command's ID. For example, a match "F1" gives
                                            ' "F1_GROUP".
                                            c_Group_Missing_Feature.GroupID = f_Match.Value & "_GROUP"

                                        End If
                                        ' Any feature whose ID matches the feature pattern exactly
                                        ' once skips the end-label check, even if the match is not
                                        ' at position 0.
                                        Continue For
                                    End If
                                End If

                                'EndLabel eher schwer festzustellen - Darf keine Sonderzeichen enthalten.
                                f_Groups = Module_GlobalDeclarations.m_regexNORDEVIKMessLabel_E.Matches(f_Cmd.ID)
                                If f_Groups.Count = 1 Then
                                    If f_Groups(0).Index = 0 Then
                                        ' Start and end are stored before checking the pair. A
                                        ' mismatched end still overwrites GroupEndAt, but the
                                        ' group is not queued.
                                        c_Group_Missing_Feature.GroupEndAt = New UID(f_Cmd)
                                        c_Group_Missing_Feature.EndLabelID = f_Cmd.ID

                                        ' Builds the expected start label by replacing the last
                                        ' character of the end label with "S". For example, "M1_E"
                                        ' gives "M1_S", and the group is queued only if that
                                        ' equals StartLabelID.
                                        Dim f_String As String = f_Cmd.ID.Substring(0, f_Cmd.ID.Length - 1) & "S"
                                        If String.Equals(c_Group_Missing_Feature.StartLabelID, f_String) = True _
                                           Then
                                            ' The same object could be queued again if a second
                                            ' matching end label follows before a new start label
                                            ' creates a fresh object.
                                            i_GroupsToWrite.Add(c_Group_Missing_Feature)

                                            '   new f_Activity-Info for the statusbar
                                            f_Activity.Message = f_Msg & " - " & c_Group_Missing_Feature.GroupID
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            Next


        Catch ex As Exception
            ' Because the exception is caught inside DoWork, the completion handler receives no
            ' Error and takes its normal path. The message box is raised from the worker thread.
            MessageBox.Show(ex.Message, "bwAsync_DoWork_FindGroups", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

        Exit Sub

    End Sub

    ''' <summary>
    ''' On success, sets the status text to the localized "Activity_Ready". The Finally block runs
    ''' on every outcome and restores the cursor, hides both progress elements and shows the PCD
    ''' view again.
    ''' </summary>
    Private Sub bwAsync_RunWorkerCompleted_FindGroups(ByVal sender As Object,
                                                      ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)
            Else
                If e.Cancelled = True Then
                Else
                    Dim f_Datum21 As DateTime = DateTime.Now
                    ' Elapsed time since the entry method set i_Date1, built from the tick
                    ' difference.
                    Dim f_Uhrzeit21 As New TimeSpan(f_Datum21.Ticks - i_Date1.Ticks)

                    Dim f_String As String = "Time for analysing the possibility to add groups:"
                    Dim f_StatusBarState As String = String.Empty
                    f_StatusBarState &= f_String & vbNewLine
                    f_StatusBarState &= vbNewLine
                    f_StatusBarState &= "      " & f_Uhrzeit21.Hours.ToString.PadLeft(2, "0") _
                        & ":" & f_Uhrzeit21.Minutes.ToString.PadLeft(2, "0") _
                        & ":" & f_Uhrzeit21.Seconds.ToString.PadLeft(2, "0")

                    VM_StatusBar.Hauptaktivität.Text = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage,
                                                                           "Activity_Ready")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_FindGroups", MessageBoxButton.OK,
                            MessageBoxImage.Error)
        Finally
            VM_MainWindow.Cursor = System.Windows.Input.Cursors.Arrow

            VM_StatusBar.ProgressBar.Visibility = Visibility.Hidden
            VM_StatusBar.Progress.Visibility = Visibility.Hidden
            i_VM_Workspace.VM_PCD.IsPCDVisible = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows the current message and a percentage label for the search. The bar value is the raw
    ''' command index, which fits the Maximum of Count set by the entry method.
    ''' </summary>
    Private Sub bwAsync_ProgressChanged_FindGroups(ByVal sender As Object,
                                                   ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try
            Dim f_Activity As ClsStatusBarInfo = TryCast(e.UserState, ClsStatusBarInfo)

            If f_Activity IsNot Nothing Then
                VM_StatusBar.Hauptaktivität.Text = f_Activity.Message
                ' Index over total, times 100, rounded by CInt. For example, 37 of 200 gives 18.5,
                ' which rounds to even as 18. PGBMaximum is never zero here, because no report is
                ' made when the program has no commands.
                Dim f_ProzentuellerAnteil As Integer = CInt((e.ProgressPercentage / f_Activity.PGBMaximum) * 100)
                ' Values 0 and 1 keep the percentage label hidden. With 200 commands, it first
                ' appears at command 3 (1.5 rounds to 2).
                If f_ProzentuellerAnteil > 1 Then
                    VM_StatusBar.Progress.Visibility = Visibility.Visible
                    VM_StatusBar.Progress.Text = f_ProzentuellerAnteil & "%"
                Else
                End If
            End If
            VM_StatusBar.ProgressBar.Value = e.ProgressPercentage
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_FindGroups", MessageBoxButton.OK,
                            MessageBoxImage.Error)
        End Try
    End Sub

#End Region

#Region "Worker Functions 'DeleteGroups_FromBackGroundWorker('"

    ''' <summary>
    ''' Works in two passes. The first walks every command by index and records the unique IDs of
    ''' group starts and ends. The second looks each one up by ID and removes it. Because removal
    ''' happens after the index walk, commands that disappear do not disturb the walk, and an ID
    ''' that no longer resolves is simply skipped.
    ''' </summary>
    Private Sub bwAsync_DoWork_DeleteGroups(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try

            ' Timing starts when the worker begins, because the entry method does not set i_Date1
            ' for this operation.
            i_Date1 = DateTime.Now

            Dim f_MsgDeleting As String = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage,
                                                              "Activity_DeletingGroupCommandsFor")
            Dim f_MsgSearch As String = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage,
                                                            "Activity_SearchingForGroups")
            '   Create a new Activity object and initialise with a string to be displayed to the user
            Dim f_ActivityInfo As New ClsStatusBarInfo()

            ' The first pass reports the command index against the full command count.
            f_ActivityInfo.PGBMaximum = i_cmds.Count
            Dim cGroupCmdsAll As Integer = i_cmds.Count
            '   Loop through all commands to delete Groups
            For i As Integer = 1 To i_cmds.Count
                '   this tells the async worker class that a result is available
                '   and it raises the ProgressChanged event to pass the result to the main thread
                i_AsyncWorker.ReportProgress(i, f_ActivityInfo)

                'you can't use objects in a different thread withinh a different thread
                'for instance use DispatchInvoke e.g.

                Dim cCmd As Command = i_cmds.Item(i)
                Select Case cCmd.Type
                    Case OBTYPE.pcdTypeGroupLang, OBTYPE.pcdTypeGroupEndLang
                        '   new f_Activity-Info for the statusbar
                        f_ActivityInfo.Message = f_MsgSearch & " - " & cCmd.ID

                        i_GroupsToDelete.Add(New UID(cCmd))
                    Case OBTYPE.pcdTypeTip
                        ' Tip commands are recorded but not removed.
                        i_ListOfTipCommands.Add(New UID(cCmd))
                End Select
            Next

            '       Set the parameters for the Progressbar by the number of commands to delete
            f_ActivityInfo.Message = f_MsgDeleting
            ' The second pass reports against the number of group commands instead. The progress
            ' handler copies PGBMaximum into the bar's Maximum on every report, so the bar
            ' restarts for this phase. For example, with 12 group commands it runs from 1 to 12.
            f_ActivityInfo.PGBMaximum = i_GroupsToDelete.Count
            For Each GrpUID As UID In i_GroupsToDelete
                '       this tells the async worker class that a result is available
                '       and it raises the ProgressChanged event to pass the result to the main thread
                i_AsyncWorker.ReportProgress(i_GroupsToDelete.IndexOf(GrpUID) + 1, f_ActivityInfo)

                '       you can't use objects in a different thread withinh a different thread
                '       for instance use DispatchInvoke e.g.
                Dim f_Command As PCDLRN.Command = i_cmds.FindByUniqueID(GrpUID.Hi, GrpUID.Lo)
                If f_Command Is Nothing Then Continue For

                Select Case f_Command.Type
                    '       Information for the Activity Progress Bar
                    '       Problem: Well, it's with the group open and closed!
                    Case OBTYPE.pcdTypeGroupLang
                        f_ActivityInfo.Message = f_MsgDeleting & " - " & f_Command.ID
                        ' Writes the same toggle value 2 that the expand worker uses to open a
                        ' group, before the group start is removed.
                        f_Command.SetToggleString(2, ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 0)
                        f_Command.Remove()
                    Case OBTYPE.pcdTypeGroupEndLang

                        f_Command.Remove()

                End Select

            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_DoWork_DeleteGroups", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' On success, refreshes the part program that owns i_cmds so the removals are shown, then
    ''' clears the status text and timer. The Finally block hides the progress elements, restores
    ''' the cursor and shows the PCD view.
    ''' </summary>
    Private Sub bwAsync_RunWorkerCompleted_DeleteGroups(ByVal sender As Object,
                                                        ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)
            Else

                If e.Cancelled = True Then
                Else
                    Dim f_Datum21 As DateTime = DateTime.Now
                    Dim f_Uhrzeit21 As New TimeSpan(f_Datum21.Ticks - i_Date1.Ticks)

                    Dim f_String As String = "Time for deleting the existing groups:"
                    Dim f_StatusBarState As String = String.Empty
                    f_StatusBarState &= f_String & vbNewLine
                    f_StatusBarState &= vbNewLine
                    f_StatusBarState &= "      " & f_Uhrzeit21.Hours.ToString.PadLeft(2, "0") _
                        & ":" & f_Uhrzeit21.Minutes.ToString.PadLeft(2, "0") _
                        & ":" & f_Uhrzeit21.Seconds.ToString.PadLeft(2, "0")

                    ' Parent is taken as the owning PartProgram; when it is Nothing, the refresh
                    ' is skipped.
                    Dim f_PP As PartProgram = i_cmds.Parent
                    If f_PP IsNot Nothing Then
                        f_PP.RefreshPart()
                    End If
                    VM_StatusBar.Hauptaktivität.Text =
                        StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_Ready")
                    VM_StatusBar.Timer.Text = String.Empty
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_DeleteGroups", MessageBoxButton.OK,
                            MessageBoxImage.Error)
        Finally
            VM_StatusBar.ProgressBar.Visibility = Visibility.Hidden
            VM_StatusBar.Timer.Visibility = Visibility.Hidden
            VM_StatusBar.Progress.Visibility = Visibility.Hidden
            VM_MainWindow.Cursor = System.Windows.Input.Cursors.Arrow
            i_VM_Workspace.VM_PCD.IsPCDVisible = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows the current message, the elapsed time and the bar for both delete phases. The bar's
    ''' Maximum is reset from PGBMaximum on each report, so both phases are scaled correctly.
    ''' </summary>
    Private Sub bwAsync_ProgressChanged_DeleteGroups(ByVal sender As Object,
                                                     ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try
            Dim f_Activity As ClsStatusBarInfo = TryCast(e.UserState, ClsStatusBarInfo)
            Dim f_Datum22 As DateTime = DateTime.Now
            Dim f_Uhrzeit22 As New TimeSpan(f_Datum22.Ticks - i_Date1.Ticks)

            ' TimeSpan parts padded to two digits. For example, 65 seconds gives "00:01:05". Hours
            ' wrap at 24 because only the Hours component is used.
            Dim f_TimeLapsed As String = f_Uhrzeit22.Hours.ToString.PadLeft(2, "0") & ":" &
                                         f_Uhrzeit22.Minutes.ToString.PadLeft(2, "0") & ":" &
                                         f_Uhrzeit22.Seconds.ToString.PadLeft(2, "0")

            If f_Activity IsNot Nothing Then
                VM_StatusBar.Hauptaktivität.Text = f_Activity.Message
                VM_StatusBar.Timer.Visibility = Visibility.Visible
                VM_StatusBar.Timer.Text = f_TimeLapsed
                With VM_StatusBar.ProgressBar
                    .IsIndeterminate = False
                    .Visibility = Visibility.Visible
                    .Maximum = f_Activity.PGBMaximum
                    .Value = e.ProgressPercentage
                End With

                ' The same rounding as the search handler. For example, 5 of 12 gives 41.67, shown
                ' as "42%".
                Dim f_ProzentuellerAnteil As Integer = CInt((e.ProgressPercentage / f_Activity.PGBMaximum) * 100)

                If f_ProzentuellerAnteil > 1 Then
                    VM_StatusBar.Progress.Visibility = Visibility.Visible
                    VM_StatusBar.Progress.Text = f_ProzentuellerAnteil & "%"
                Else
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_DeleteGroups", MessageBoxButton.OK,
                            MessageBoxImage.Error)
        End Try
    End Sub

#End Region

#Region "Worker Functions 'CollapseGroups_FromBackGroundWorker('"

    ''' <summary>
    ''' Walks every command and writes toggle value 1 to each group start, which is the same value
    ''' the create worker writes after inserting a group. Progress is reported as a percentage
    ''' against a fixed maximum of 100.
    ''' </summary>
    Private Sub bwAsync_DoWork_CollapseGroups(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim f_Activity As String = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage,
                                                           "Activity_SchließeGruppe")
            Dim f_ActivityInfo As New ClsStatusBarInfo()

            f_ActivityInfo.PGBMaximum = 100
            f_ActivityInfo.Message = f_Activity
            Dim f_PrevPercentage As Integer = 0
            '   Loop through all commands to collapse Groups
            For i As Integer = 1 To i_cmds.Count
                '   this tells the async worker class that a result is available
                '   and it raises the ProgressChanged event to pass the result to the main thread
                Dim f_Percentage As Integer = CInt((i / i_cmds.Count) * 100)

                If f_Percentage = f_PrevPercentage Then
                Else
                    i_AsyncWorker.ReportProgress(f_Percentage, f_ActivityInfo)
                End If

                '       you can't use objects in a different thread withinh a different thread
                '       for instance use DispatchInvoke e.g.
                Dim f_Command As PCDLRN.Command = i_cmds.Item(i)
                Select Case f_Command.Type
                    Case OBTYPE.pcdTypeGroupLang
                        f_ActivityInfo.Message = f_Activity & " - " & f_Command.ID
                        ' Value 1 closes the group; the expand worker writes 2 at the same
                        ' position to open it.
                        f_Command.SetToggleString(1, ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 0)
                    Case OBTYPE.pcdTypeGroupEndLang

                End Select
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_DoWork_CollapseGroups", MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the other completion handlers. The Finally block also clears the percentage
    ''' text so the next run starts blank.
    ''' </summary>
    Private Sub bwAsync_RunWorkerCompleted_CollapseGroups(ByVal sender As Object,
                                                          ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)

            Else
                If e.Cancelled = True Then
                Else
                    Dim f_Datum21 As DateTime = DateTime.Now
                    Dim f_Uhrzeit21 As New TimeSpan(f_Datum21.Ticks - i_Date1.Ticks)

                    Dim f_String As String = "Time for analysing the possibility to add groups:"
                    Dim f_StatusBarState As String = String.Empty
                    f_StatusBarState &= f_String & vbNewLine
                    f_StatusBarState &= vbNewLine
                    f_StatusBarState &= "      " & f_Uhrzeit21.Hours.ToString.PadLeft(2, "0") _
                        & ":" & f_Uhrzeit21.Minutes.ToString.PadLeft(2, "0") _
                        & ":" & f_Uhrzeit21.Seconds.ToString.PadLeft(2, "0")

                    VM_StatusBar.Hauptaktivität.Text =
                        StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_Ready")
                    VM_StatusBar.Timer.Text = String.Empty
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_CollapseGroups", MessageBoxButton.OK,
                            MessageBoxImage.Error)
        Finally
            VM_MainWindow.Cursor = System.Windows.Input.Cursors.Arrow

            VM_StatusBar.ProgressBar.Visibility = Visibility.Hidden
            VM_StatusBar.Progress.Visibility = Visibility.Hidden
            VM_StatusBar.Progress.Text = String.Empty
            i_VM_Workspace.VM_PCD.IsPCDVisible = True
        End Try
    End Sub

    ''' <summary>
    ''' The value reported is already a percentage, so it is shown as-is and used directly as the
    ''' bar value against a Maximum of 100.
    ''' </summary>
    Private Sub bwAsync_ProgressChanged_CollapseGroups(ByVal sender As Object,
                                                       ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try
            ' UserState is converted implicitly; the collapse worker always passes its
            ' ClsStatusBarInfo, so the status update runs on each report.
            Dim f_Activity As ClsStatusBarInfo = e.UserState

            Dim f_Datum22 As DateTime = DateTime.Now
            Dim f_Uhrzeit22 As New TimeSpan(f_Datum22.Ticks - i_Date1.Ticks)

            Dim f_TimeLapsed As String = f_Uhrzeit22.Hours.ToString.PadLeft(2, "0") & ":" _
                & f_Uhrzeit22.Minutes.ToString.PadLeft(2, "0") & ":" _
                & f_Uhrzeit22.Seconds.ToString.PadLeft(2, "0")

            If f_Activity IsNot Nothing Then
                VM_StatusBar.Hauptaktivität.Text = f_Activity.Message
                VM_StatusBar.Timer.Visibility = Visibility.Visible
                VM_StatusBar.Timer.Text = f_TimeLapsed
                VM_StatusBar.Progress.Text = e.ProgressPercentage & "%"
                VM_StatusBar.Progress.Visibility = Visibility.Visible

                With VM_StatusBar.ProgressBar
                    .IsIndeterminate = False
                    .Visibility = Visibility.Visible
                    .Maximum = f_Activity.PGBMaximum
                    .Value = e.ProgressPercentage
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_CollapseGroups", MessageBoxButton.OK,
                            MessageBoxImage.Error)
        End Try
    End Sub

#End Region

#Region "Worker Functions 'ExpandGroups_FromBackGroundWorker('"

    ''' <summary>
    ''' Opens every group by writing toggle value 2 to each group start command, reporting a
    ''' percentage against a fixed maximum of 100, in the same way as the collapse worker.
    ''' </summary>
    Private Sub bwAsync_DoWork_ExpandGroups(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            '   Create a new Activity object and initialise with a string to be displayed to the user
            Dim f_Activity As String = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage,
                                                           "Activity_ÖffneGruppe")

            Dim f_GroupCmds As Integer = 0
            For i As Integer = 1 To i_cmds.Count
                If i_cmds.Item(i).Type = OBTYPE.pcdTypeGroupLang Then
                    f_GroupCmds += 1
                End If
            Next

            Dim f_ActivityInfo As New ClsStatusBarInfo()

            f_ActivityInfo.PGBMaximum = 100
            f_ActivityInfo.Message = f_Activity

            '   Loop through all commands to expand Groups
            Dim f_PrevPercentage As Integer = -1
            For i As Integer = 1 To i_cmds.Count
                '   this tells the async worker class that a result is available
                '   and it raises the ProgressChanged event to pass the result to the main thread
                Dim f_Percentage As Integer = CInt((i / i_cmds.Count) * 100)
                If f_Percentage = f_PrevPercentage Then
                Else
                    i_AsyncWorker.ReportProgress(f_Percentage, f_ActivityInfo)
                End If

                Dim f_Command As PCDLRN.Command = i_cmds.Item(i)
                Select Case f_Command.Type
                    Case OBTYPE.pcdTypeGroupLang
                        Dim f_ToggleBefore = f_Command.GetToggleValue(ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 1)
                        ' Value 2 opens the group; the collapse worker writes 1 at the same
                        ' position.
                        f_Command.SetToggleString(2, ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 0)
                        Dim f_ToggleAfter = f_Command.GetToggleValue(ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 1)
                        ' The next report shows the ID of the group that was just opened.
                        f_ActivityInfo.Message = f_Activity & " - " & f_Command.ID

                    Case OBTYPE.pcdTypeGroupEndLang
                End Select
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_DoWork_ExpandGroups", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the status text and timer after any run without an error, whether cancelled or not.
    ''' The Finally block hides the progress elements and restores the cursor and the PCD view.
    ''' </summary>
    Private Sub bwAsync_RunWorkerCompleted_ExpandGroups(ByVal sender As Object,
                                                        ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)

            Else
                If e.Cancelled = True Then
                End If
                VM_StatusBar.Hauptaktivität.Text =
                    StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_Ready")
                VM_StatusBar.Timer.Text = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_ExpandGroups", MessageBoxButton.OK,
                            MessageBoxImage.Error)
        Finally
            VM_StatusBar.ProgressBar.Visibility = Visibility.Hidden
            VM_StatusBar.Timer.Visibility = Visibility.Hidden
            VM_StatusBar.Progress.Text = String.Empty
            VM_MainWindow.Cursor = System.Windows.Input.Cursors.Arrow
            i_VM_Workspace.VM_PCD.IsPCDVisible = True
        End Try
    End Sub

    ''' <summary>
    ''' Same display logic as the collapse handler. The worker reports percentages, so the bar
    ''' Maximum comes from PGBMaximum, which is 100.
    ''' </summary>
    Private Sub bwAsync_ProgressChanged_ExpandGroups(ByVal sender As Object,
                                                     ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try
            Dim f_Activity As ClsStatusBarInfo = e.UserState

            Dim f_Datum22 As DateTime = DateTime.Now
            Dim f_Uhrzeit22 As New TimeSpan(f_Datum22.Ticks - i_Date1.Ticks)

            Dim f_TimeLapsed As String = f_Uhrzeit22.Hours.ToString.PadLeft(2, "0") & ":" _
                & f_Uhrzeit22.Minutes.ToString.PadLeft(2, "0") & ":" _
                & f_Uhrzeit22.Seconds.ToString.PadLeft(2, "0")

            If f_Activity IsNot Nothing Then
                VM_StatusBar.Hauptaktivität.Text = f_Activity.Message
                VM_StatusBar.Timer.Visibility = Visibility.Visible
                VM_StatusBar.Timer.Text = f_TimeLapsed
                VM_StatusBar.Progress.Text = e.ProgressPercentage & "%"
                VM_StatusBar.Progress.Visibility = Visibility.Visible

                With VM_StatusBar.ProgressBar
                    .IsIndeterminate = False
                    .Visibility = Visibility.Visible
                    .Maximum = f_Activity.PGBMaximum
                    .Value = e.ProgressPercentage
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_ExpandGroups", MessageBoxButton.OK,
                            MessageBoxImage.Error)
        End Try
    End Sub

#End Region

#Region "Worker Functions 'CreateGroups_FromBackgroundWorker('"

    ''' <summary>
    ''' For each queued range, in list order, inserts a group start command directly before its
    ''' start label and a group end command directly after its end label. It records the unique IDs
    ''' of the new commands in the PCDMISGroup, then finds the new group start again by that ID to
    ''' close it and redraw it.
    ''' </summary>
    Private Sub bwAsync_DoWork_CreateGroups(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' A report with no UserState. The progress handler ignores the status update for it
            ' because there is no ClsStatusBarInfo.
            i_AsyncWorker.ReportProgress(1)

            Dim f_Command As Command

            '   Create Groups

            For Each GrpToWr As PCDMISGroup In i_GroupsToWrite

                Dim f_GroupEndAt_PrevGroup As New UID
                Dim f_IndexOfGroupToWrite As Integer = i_GroupsToWrite.IndexOf(GrpToWr)
                Dim f_ActivityInfo As New ClsStatusBarInfo()
                ' The bar scale is the number of queued groups and the value is the 0-based list
                ' index, so the last group shows Count-1 of Count.
                f_ActivityInfo.PGBMaximum = i_GroupsToWrite.Count
                f_ActivityInfo.Message = GrpToWr.GroupID
                i_AsyncWorker.ReportProgress(f_IndexOfGroupToWrite, f_ActivityInfo)
                If f_IndexOfGroupToWrite > 0 Then
                    '   Set the Stop ID to the appropriate Command below the GroupStart
                    '   This should be the first Measure command following the last command of the previous group
                    f_GroupEndAt_PrevGroup.Hi = i_GroupsToWrite(f_IndexOfGroupToWrite - 1).WrittenGroupEndAt.Hi
                    f_GroupEndAt_PrevGroup.Lo = i_GroupsToWrite(f_IndexOfGroupToWrite - 1).WrittenGroupEndAt.Lo
                End If

                'The end line is 1 line below the actual "end" command:
                '               !Messraum G83_BLOCK_RADIUS  !MEAS_FEATURE="G83_BLOCk" F(G83_BL102)=MEAS/CYLNDR,F(G83_BL102)
                '    ENDME                                                                                   _E
                '    ! TIP/TRIGGER                                                                                  !
                '   >MEAS_OPERATION/TOUCH_TRIGGER                                                                    1
                '               ENDMEAS/                                                   _E

                f_Command = i_cmds.FindByUniqueID(GrpToWr.GroupStartAt.Hi, GrpToWr.GroupStartAt.Lo)
                ' If a start label can no longer be found, the whole run ends; later groups in the
                ' list are not written.
                If f_Command Is Nothing Then Exit Sub
                ' Stepping back one command and setting the insertion point after it places the
                ' new group start directly before the start label.
                f_Command.Prev()
                i_cmds.InsertionPointAfter(f_Command)
                f_Command = i_cmds.Add(OBTYPE.pcdTypeGroupLang, True)
                f_Command.ID = GrpToWr.GroupID
                ' Stores the inserted command's unique ID so it can be looked up again after the
                ' end command is added.
                f_Command.GetUniqueID(GrpToWr.WrittenGroupStartAt.Hi, GrpToWr.WrittenGroupStartAt.Lo)

                f_Command = i_cmds.FindByUniqueID(GrpToWr.GroupEndAt.Hi, GrpToWr.GroupEndAt.Lo)
                ' Sets the insertion point right after the end label, so the group closes behind
                ' it.
                i_cmds.InsertionPointAfter(f_Command)
                f_Command = i_cmds.Add(OBTYPE.pcdTypeGroupEndLang, True)
                f_Command.GetUniqueID(GrpToWr.WrittenGroupEndAt.Hi, GrpToWr.WrittenGroupEndAt.Lo)
                Dim f_IndexOfAddedGroup As Integer = 0
                f_IndexOfAddedGroup = i_GroupsToWrite.IndexOf(GrpToWr)
                ' Looked up again because f_Command now refers to the inserted end command. The
                ' new group is set to toggle value 1, the value the collapse worker writes, and
                ' then redrawn.
                f_Command = i_cmds.FindByUniqueID(GrpToWr.WrittenGroupStartAt.Hi, GrpToWr.WrittenGroupStartAt.Lo)
                f_Command.SetToggleString(1, ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 0)
                f_Command.ReDraw()
            Next


        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_DoWork_CreateGroups", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' On success, clears the status text and refreshes the part through the parent of i_cmds. The
    ''' Finally block refreshes the active part program again on every outcome before hiding the
    ''' progress elements and restoring the cursor and the PCD view.
    ''' </summary>
    Private Sub bwAsync_RunWorkerCompleted_CreateGroups(ByVal sender As Object,
                                                        ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)
            Else
                If e.Cancelled = True Then
                Else
                    'Profiling
                    Dim f_Datum21 As DateTime = DateTime.Now
                    Dim f_Uhrzeit21 As New TimeSpan(f_Datum21.Ticks - i_Date1.Ticks)

                    Dim f_String As String = "Time for analysing the possibility to add groups:"
                    Dim f_StatusBarState As String = String.Empty
                    f_StatusBarState &= f_String & vbNewLine
                    f_StatusBarState &= vbNewLine
                    f_StatusBarState &= "      " & f_Uhrzeit21.Hours.ToString.PadLeft(2, "0") _
                        & ":" & f_Uhrzeit21.Minutes.ToString.PadLeft(2, "0") _
                        & ":" & f_Uhrzeit21.Seconds.ToString.PadLeft(2, "0")
                    VM_StatusBar.Hauptaktivität.Text =
                        StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_Ready")
                    VM_StatusBar.Timer.Text = String.Empty
                    Dim f_Part As PartProgram = i_cmds.Parent
                    If f_Part IsNot Nothing Then
                        f_Part.RefreshPart()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_CreateGroups", MessageBoxButton.OK,
                            MessageBoxImage.Error)
        Finally
            i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.RefreshPart()
            VM_StatusBar.ProgressBar.Visibility = Visibility.Hidden
            VM_StatusBar.Timer.Visibility = Visibility.Hidden
            VM_MainWindow.Cursor = System.Windows.Input.Cursors.Arrow
            i_VM_Workspace.VM_PCD.IsPCDVisible = True
        End Try
    End Sub

    ''' <summary>
    ''' Updates the status bar only when a main window is known and the report carries a
    ''' ClsStatusBarInfo, so the create worker's first report, which has no UserState, leaves the
    ''' display unchanged.
    ''' </summary>
    Private Sub bwAsync_ProgressChanged_CreateGroups(ByVal sender As Object,
                                                     ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try
            Dim f_Activity As ClsStatusBarInfo = TryCast(e.UserState, ClsStatusBarInfo)
            Dim f_Datum22 As DateTime = DateTime.Now
            Dim f_Uhrzeit22 As New TimeSpan(f_Datum22.Ticks - i_Date1.Ticks)

            Dim f_TimeLapsed As String = f_Uhrzeit22.Hours.ToString.PadLeft(2, "0") & ":" _
                & f_Uhrzeit22.Minutes.ToString.PadLeft(2, "0") & ":" _
                & f_Uhrzeit22.Seconds.ToString.PadLeft(2, "0")

            If i_MainWindow IsNot Nothing AndAlso f_Activity IsNot Nothing Then
                VM_StatusBar.Hauptaktivität.Text = f_Activity.Message
                VM_StatusBar.Timer.Visibility = Visibility.Visible
                VM_StatusBar.Timer.Text = f_TimeLapsed

                With VM_StatusBar.ProgressBar
                    .IsIndeterminate = False
                    .Visibility = Visibility.Visible
                    .Maximum = f_Activity.PGBMaximum
                    .Value = e.ProgressPercentage
                End With
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_CreateGroups", MessageBoxButton.OK,
                            MessageBoxImage.Error)
        End Try
    End Sub

#End Region

#Region "I am not a command object only a helpfull structure to group commands automatically"

    ''' <summary>
    ''' One range queued for grouping. It holds the unique IDs and label IDs of the commands that
    ''' bound the range as found by the search, the ID given to the inserted group command, and the
    ''' unique IDs of the group start and end commands once written.
    ''' </summary>
    <Serializable> _
    Public Class PCDMISGroup
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Takes the range start from the given command's unique ID.
        ''' </summary>
        Public Sub New(Cmd As PCDLRN.Command)
            GroupStartAt = New UID(Cmd)
        End Sub

        ''' <summary>
        ''' Becomes the ID of the inserted group start command. The search sets it from the header
        ''' pattern, the placeholder "MISSING_FEATURE_GROUP" or a feature name plus "_GROUP".
        ''' </summary>
        Public Property GroupID As String

        Public Property IsGroupedAlready As Boolean

        Public Property StartLabelID As String

        Public Property EndLabelID As String

        ''' <summary>
        ''' Filled by the create worker right after inserting the group start, and then used to find
        ''' that command again.
        ''' </summary>
        Public Property WrittenGroupStartAt As New UID

        ''' <summary>
        ''' Filled by the create worker right after inserting the group end.
        ''' </summary>
        Public Property WrittenGroupEndAt As New UID

        ''' <summary>
        ''' Unique ID of the start label found by the search; the group start is inserted directly
        ''' before it.
        ''' </summary>
        Public Property GroupStartAt As New UID

        ''' <summary>
        ''' Unique ID of the end label found by the search; the group end is inserted directly after
        ''' it.
        ''' </summary>
        Public Property GroupEndAt As New UID

        Public Property ShowDetails As Integer

    End Class

#End Region

End Module
