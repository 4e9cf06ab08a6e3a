' Compares the SOL features loaded in the workspace with the commands of the active part program,
' and records which features are present, missing, duplicated or unsupported.
' VerifyAll_FromBackgroundWorker resets the state, attaches three handlers to a BackgroundWorker
' and waits for it. bwAsync_DoWork_VerifyAll scans the part program and then the SOL features, and
' calls Verify_FeatureStructure to check a feature's four label commands.
' bwAsync_RunWorkerCompleted_VerifyAll merges the part-program-only features and turns the
' collected findings into errors and warnings. The module fields carry the workspace, worker,
' start time and finding lists between these steps, so a run must start through
' VerifyAll_FromBackgroundWorker, which creates them.
Imports System.ComponentModel
Imports System.Windows.Data
Imports System.Windows
Imports System.Windows.Input
Imports System.Text.RegularExpressions
Imports GalraTix.ViewModel
Imports Common.BasisKlassen
Imports System.Text.Json
Module Module_VerifyAll
    ''' <summary>
    ''' Start time of the run, set just before the worker starts; the completed handler subtracts it
    ''' from the current time to get the elapsed time.
    ''' </summary>
    Private i_Date1 As Date
    Private i_AsyncWorker As BackgroundWorker
    Private i_MainWindow As GalraTix.MainWindow
    Private i_VM_Workspace As GalraTix.ViewModel.ViewModel_Workspace


    '                            F E L D E R
    Private i_DuplicatesInSOL As List(Of ViewModel_Feature)
    ''' <summary>
    ''' Part-program features whose ID appears a second or later time in the command list; rebuilt
    ''' at the start of each scan.
    ''' </summary>
    Private i_DuplicatesInPP As List(Of ViewModel_Feature)
    ''' <summary>
    ''' SOL features whose own IsSupported is False; the completed handler turns each one into a
    ''' warning.
    ''' </summary>
    Private i_UnSupportedFeaturesList As List(Of ViewModel_Feature)
    ''' <summary>
    ''' Missing-label errors gathered by Verify_FeatureStructure; the list must exist before that
    ''' method is called, and it is copied into the workspace errors after the worker completes.
    ''' </summary>
    Private i_FeaturesWithMissingLabels As ViewModel_Errors
    ''' <summary>
    ''' Errors for IDs that occur more than once among the part program's feature commands;
    ''' published in the completed handler like the missing-label list.
    ''' </summary>
    Private i_FeaturesExistMoreThanOnce As ViewModel_Errors

#Region "Properties"
    Public ReadOnly Property VM_StatusBar() As ViewModel_StatusBar
        Get
            Return VM_MainWindow().VM_StatusBar
        End Get
    End Property
    ''' <summary>
    ''' Reads i_VM_Workspace, so these properties only work after VerifyAll_FromBackgroundWorker has
    ''' stored a workspace.
    ''' </summary>
    Public ReadOnly Property VM_MainWindow() As ViewModel_MainWindow
        Get
            Return i_VM_Workspace.VM_MainWindow
        End Get
    End Property
#End Region
    ' ************************************************************************************************
    ' ************************************************************************************************
    '                       M E T H O D S
    Public Function VerifyAll_FromBackgroundWorker(ByRef VM_Workspace As GalraTix.ViewModel.ViewModel_Workspace, Optional LocAsyncWorker As BackgroundWorker = Nothing) As IXVIVANMessData.IXVIVANMessElements
        '                       M E T H O D S
        Try
            ' If the previous run's worker is still busy, the call returns at once; the function
            ' never assigns its result, so every caller gets Nothing.
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Function
            ' A worker supplied by the caller is reused; otherwise a new one is created for this
            ' run.
            If LocAsyncWorker Is Nothing Then
                i_AsyncWorker = New BackgroundWorker
            Else
                i_AsyncWorker = LocAsyncWorker
            End If
            i_MainWindow = VM_Workspace.MainWindow
            i_VM_Workspace = VM_Workspace

            ' Verification needs both a PCD object and an active part program; without either,
            ' nothing is reset and no worker starts.
            If Not i_VM_Workspace.VM_PCD.PCD Is Nothing Then
                i_VM_Workspace.VM_PCD.PCD.ActivePartProgram = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram
                If i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then
                    Exit Function
                End If
            Else
                Exit Function
            End If
            ' Hides the PCD window during the run when the workspace says it should not be
            ' visible; the Finally block of the completed handler makes it visible again.
            If VM_Workspace.IsPCDVisible = False Then
                If Not (i_VM_Workspace.VM_PCD.PCD Is Nothing) Then
                    i_VM_Workspace.VM_PCD.PCD.Visible = False
                End If
            End If
            ' Fresh finding lists for each run; DoWork and Verify_FeatureStructure fill them, and
            ' the completed handler drains them into the workspace.
            i_FeaturesWithMissingLabels = New ViewModel_Errors(VM_Workspace)
            i_FeaturesExistMoreThanOnce = New ViewModel_Errors(VM_Workspace)
            ' Errors and warnings from an earlier run are dropped, so the error and warning
            ' documents reflect this run only.
            i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Clear()
            i_VM_Workspace.VM_ErrorWarningMessages.VM_Warnings.Clear()

            ' Deletion candidates are removed before the scan, so they are neither matched nor
            ' reported.
            i_VM_Workspace.VM_Features.Remove_DeletionCandidates()
            i_VM_Workspace.VM_MapStructure.Counter_MappedAndMarked = 0

            ' DoWork runs on the worker thread; ProgressChanged and RunWorkerCompleted are raised
            ' on the thread that called RunWorkerAsync, so they may touch the status bar and
            ' documents.
            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_VerifyAll
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_VerifyAll
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_VerifyAll
            ' ReportProgress in DoWork throws unless WorkerReportsProgress is True, so this must
            ' be set before the run starts.
            i_AsyncWorker.WorkerReportsProgress = True
            If i_AsyncWorker.IsBusy Then
                i_AsyncWorker.CancelAsync()
            Else
                ' The start time and the status bar elements are set only when a new run actually
                ' starts; the completed handler collapses these elements again.
                i_Date1 = DateTime.Now
                VM_StatusBar.Timer.Visibility = Visibility.Visible
                VM_StatusBar.Progress.Visibility = Visibility.Visible
                VM_StatusBar.ProgressBar.Visibility = Visibility.Visible
                ' The workspace is passed as the argument, but DoWork reads the module field
                ' i_VM_Workspace set above.
                i_AsyncWorker.RunWorkerAsync(VM_Workspace)
            End If

            ' Holds the caller in this loop until the worker is no longer busy, calling
            ' Application.DoEvents on each pass.
            While (i_AsyncWorker.IsBusy)
                Application.DoEvents()
            End While

        Catch ex As Exception
            MessageBox.Show(ex.Message, "VerifyAll_FromBackgroundWorker (1)", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function
    ''' <summary>
    ''' Runs on the worker thread in two passes. The first pass goes over the part program commands
    ''' and builds the list of feature IDs found there; the second goes over the SOL features and
    ''' checks each one against that list. An exception ends the work and shows the ID of the last
    ''' feature command handled.
    ''' </summary>
    Public Sub bwAsync_DoWork_VerifyAll(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        '                       M E T H O D S
        Dim strCurrentFeatureID As String = String.Empty
        Try
            Dim LocWorker As BackgroundWorker = CType(sender, BackgroundWorker)
            ' Every SOL feature's flags are cleared before the early exits below, so a run that
            ' stops there still leaves no stale presence marks.
            For Each SolFeature In i_VM_Workspace.VM_Features
                SolFeature.IsAlreadyPresentInPP = False
                SolFeature.IsVectorPointAlreadyPresentInPP = False
                SolFeature.IsFoundInPPButNotPresentInSOL = False
                SolFeature.VM_Status.Reset_ChangeStatus()
                SolFeature.VM_Status.IsChangeFeature = False
            Next
            If i_VM_Workspace.VM_PCD.PCD Is Nothing Then
                Exit Sub
            End If
            If i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then
                Exit Sub
            End If
            Dim Cmds = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands
            If Cmds Is Nothing Then
                Exit Sub
            End If

            ' The PP-only list is rebuilt here; the completed handler merges it into VM_Features
            ' only when the run ended without error or cancellation.
            i_DuplicatesInPP = New List(Of ViewModel_Feature)
            i_VM_Workspace.VM_FeaturesPPOnly.Clear()

            ' BMWMESS_KOPFDATEN_S
            Try
                ' When both header commands are missing, the header is to be added; when both are
                ' present, it is replaced. When exactly one is present, an error with line -1
                ' names the missing one.
                If Cmds.Item("BMWMESS_KOPFDATEN_S") Is Nothing AndAlso Cmds.Item("BMWMESS_KOPFDATEN_E") Is Nothing Then
                    i_VM_Workspace.VM_Features.Header = ViewModel_Features.ENUM_HEADER.ADD
                ElseIf Not Cmds.Item("BMWMESS_KOPFDATEN_S") Is Nothing AndAlso Not Cmds.Item("BMWMESS_KOPFDATEN_E") Is Nothing Then
                    i_VM_Workspace.VM_Features.Header = ViewModel_Features.ENUM_HEADER.REPLACE
                Else
                    Dim KopfDaten As String = String.Empty
                    If Cmds.Item("BMWMESS_KOPFDATEN_S") Is Nothing Then
                        KopfDaten = "BMWMESS_KOPFDATEN_S"
                    ElseIf Cmds.Item("BMWMESS_KOPFDATEN_E") Is Nothing Then
                        KopfDaten = "BMWMESS_KOPFDATEN_E"
                    End If
                    Dim VMFeature_Header As New ViewModel_Feature
                    VMFeature_Header.Image = m_Image_Header
                    Dim VMError_Header As New ViewModel_Error(KopfDaten, -1, ENUM_STATUS.STATUS_ERROR, "Label is missing - Fehler in der Stukturierung der Kopfdaten",
                                                                 ENUM_STATUS_TYPE.STATUS_MANDATORYROLENANE_MISSING, i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Name, VMFeature_Header)


                    i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Add(VMError_Header)

                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Module_VerifyAll - bwAsync_DoWork_VerifyAll(1)", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            ' FeatureListInPart holds each matching feature ID once, in command order; the SOL
            ' pass below tests the SOL names against it.
            Dim FeatureListInPart As New List(Of String)
            Dim DuplicatesInPartList As New List(Of String)
            Dim statusbarinfo As New ClsStatusBarInfo
            statusbarinfo.PGBMaximum = 100
            statusbarinfo.Message = "Verify Part Programm ..."

            Dim patternIXVIVANMessFeature = RegexPattern.m_PatternIXVIVANMessFeature()
            Dim patternIXVIVANMessFeature_PO = RegexPattern.m_PatternIXVIVANMessFeature_PO()
            ' MatchCollection
            ' When the program triggers a Match you can extract a Match object from .Matches(text) 
            ' Matches(text)(0) is the full match
            ' Matches(text)(i) are group matches starting from 1 etc
            ' Matches(text)(i).Index gives the index of the starting char of a match
            ' Matches(text)(i).Value gives the matched text

            i_VM_Workspace.VM_Features.PPFeaturesCnt = 0

            Dim Cmd As PCDLRN.Command
            ' Commands are indexed from 1. With 40 commands, command 10 reports 10 / 40 * 100 =
            ' 25; the Double result is converted to the Integer percentage.
            For IndPP As Integer = 1 To Cmds.Count
                Dim qmFeature As MatchCollection = Nothing
                LocWorker.ReportProgress((IndPP / Cmds.Count) * 100, statusbarinfo)
                Cmd = Cmds.Item(IndPP)
                ' Only feature commands with a non-empty ID are examined.
                If Cmd.IsFeature AndAlso (Not String.IsNullOrEmpty(Cmd.ID)) Then
                    strCurrentFeatureID = Cmd.ID
                    ' An ID that matches the _PO pattern from its first character is looked up in
                    ' VM_Features with "_PO" removed; if found, that feature is marked as having
                    ' its vector point, and the command is skipped. Otherwise the command falls
                    ' through to the normal pattern test below.
                    Dim regExprPatternPO = New Regex(patternIXVIVANMessFeature_PO)
                    qmFeature = regExprPatternPO.Matches(Cmd.ID)
                    If qmFeature.Count = 1 AndAlso qmFeature(0).Index = 0 Then
                        Dim VMPPFeature = i_VM_Workspace.VM_Features.FindByID(Cmd.ID.Replace("_PO", ""))
                        If Not VMPPFeature Is Nothing Then
                            VMPPFeature.IsVectorPointAlreadyPresentInPP = True
                            Continue For
                        End If
                    End If
                    Dim regExprPattern = New Regex(patternIXVIVANMessFeature)
                    qmFeature = regExprPattern.Matches(Cmd.ID)
                    ' A command counts as a feature only when the pattern matches exactly once,
                    ' starting at index 0.
                    If qmFeature.Count = 1 Then

                        Dim qm As Match = qmFeature.Item(0)
                        If qm.Index = 0 Then
                            Dim strFN As String = qm.Value
                            Dim VMPPFeature = i_VM_Workspace.VM_Features.FindByID(Cmd.ID)
                            ' IDs not in the SOL list become PP-only features with line -1. Every
                            ' matched command, new or known, gets the next IndexInPP, so the first
                            ' matching command gets 1.
                            If VMPPFeature Is Nothing Then
                                i_VM_Workspace.VM_Features.PPFeaturesCnt += 1
                                VMPPFeature = New ViewModel_Feature(Cmd, i_VM_Workspace, -1)
                                VMPPFeature.IndexInPP = i_VM_Workspace.VM_Features.PPFeaturesCnt
                                i_VM_Workspace.VM_FeaturesPPOnly.Add(VMPPFeature)
                                ' A new PP-only feature is checked at once against its own
                                ' command.
                                Verify_FeatureStructure(Cmds, VMPPFeature, i_VM_Workspace, Cmd)
                            Else
                                i_VM_Workspace.VM_Features.PPFeaturesCnt += 1
                                VMPPFeature.IndexInPP = i_VM_Workspace.VM_Features.PPFeaturesCnt
                                VMPPFeature.IsAlreadyPresentInPP = True
                            End If
                            strCurrentFeatureID = Cmd.ID
                            ' The first occurrence of an ID stays in FeatureListInPart; each later
                            ' occurrence is recorded as a duplicate, with its IndexInPP in the
                            ' error.
                            If FeatureListInPart.IndexOf(strCurrentFeatureID) = -1 Then
                                FeatureListInPart.Add(strCurrentFeatureID)
                            Else
                                DuplicatesInPartList.Add(strCurrentFeatureID)
                                i_DuplicatesInPP.Add(VMPPFeature)
                                Trace.WriteLine("Duplicate Feature")
                                If Not VMPPFeature Is Nothing Then
                                    i_FeaturesExistMoreThanOnce.Add(New GalraTix.ViewModel.ViewModel_Error(strCurrentFeatureID, VMPPFeature.IndexInPP, GalraTix.ViewModel.ENUM_STATUS.STATUS_ERROR, "Feature exists more than once in the part program : " & strCurrentFeatureID, GalraTix.ViewModel.ENUM_STATUS_TYPE.STATUS_FEATURE_EXISTS_MORE_THAN_ONCE, i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Name, VMPPFeature))

                                Else
                                    i_FeaturesExistMoreThanOnce.Add(New GalraTix.ViewModel.ViewModel_Error(strCurrentFeatureID, -9999, GalraTix.ViewModel.ENUM_STATUS.STATUS_ERROR, "Feature exists more than once in the part program  : " & strCurrentFeatureID, GalraTix.ViewModel.ENUM_STATUS_TYPE.STATUS_FEATURE_EXISTS_MORE_THAN_ONCE, i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Name, VMPPFeature))
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            statusbarinfo.PGBMaximum = 100
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            Dim FeatureListInSOL = New List(Of ViewModel_Feature)
            i_DuplicatesInSOL = New List(Of ViewModel_Feature)
            i_UnSupportedFeaturesList = New List(Of ViewModel_Feature)

            Dim DuplicateList As New List(Of String)
            For Each FeatureInSOL As ViewModel_Feature In i_VM_Workspace.VM_Features
                statusbarinfo.Message = i_VM_Workspace.Localize.StatusBarMessages.VerifyingSOLFeatures & " " & FeatureInSOL.ID & "..."

                ' NumObjects is the zero-based position, so with 4 features the reported progress
                ' goes 0, 25, 50, 75.
                Dim NumObjects = i_VM_Workspace.VM_Features.IndexOf(FeatureInSOL)
                ' The first occurrence of a SOL ID goes into DuplicateList. A later occurrence
                ' takes, as its IndexInPP, the Index of the feature FindByID returns for that ID,
                ' and is listed as a SOL duplicate.
                If DuplicateList.IndexOf(FeatureInSOL.ID) = -1 Then
                    DuplicateList.Add(FeatureInSOL.ID)
                Else
                    Dim Dupl = i_VM_Workspace.VM_Features.FindByID(FeatureInSOL.ID)
                    FeatureInSOL.IndexInPP = Dupl.Index
                    i_DuplicatesInSOL.Add(FeatureInSOL)
                End If
                ' There are two support checks. The feature's own IsSupported feeds the warning
                ' list used after completion; the IXVIVANMessFeature one chooses the branch below.
                If Not FeatureInSOL.IsSupported Then
                    i_UnSupportedFeaturesList.Add(FeatureInSOL)
                End If
                LocWorker.ReportProgress((NumObjects / i_VM_Workspace.VM_Features.Count) * 100, statusbarinfo)
                ' The first numeric data entry is read before the support check, so every SOL
                ' feature needs at least one entry.
                Dim NummerischeDatenValue As String = FeatureInSOL.IXVIVANMessFeature.NummerischeDaten(0).strK
                If FeatureInSOL.IXVIVANMessFeature.IsSupported = True Then
                    ' Listed type codes are accepted silently; any other code on a supported
                    ' feature adds an error.
                    Select Case NummerischeDatenValue
                        Case "K001", "K004", "K008", "K009", "K010", "K041", "K042", "K043", "K044", " XXXX"
                        Case Else
                            Dim VMError = New ViewModel_Error(NummerischeDatenValue, -1, ENUM_STATUS.STATUS_ERROR, "Elementtyp wird von CAQMess nicht unterstützt", ENUM_STATUS_TYPE.STATUS_TYPENOTYETSUPPORTED, i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Name, FeatureInSOL)
                            i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Add(VMError)
                    End Select

                    ' A feature whose long and short final names are both absent from the part
                    ' program gets IndexInPP 99999, so the IndexInPP sort in the completed handler
                    ' places it after every feature found there.
                    If FeatureListInPart.IndexOf(FeatureInSOL.IXVIVANMessFeature.Adresse.FinalNameLong) = -1 Then
                        If FeatureListInPart.IndexOf(FeatureInSOL.IXVIVANMessFeature.Adresse.FinalNameShort) = -1 Then
                            FeatureInSOL.IndexInPP = 99999
                        End If
                    End If

                Else
                    ' A warning is added only when none is found under this feature's ID.
                    Dim VMWarning = i_VM_Workspace.VM_ErrorWarningMessages.VM_Warnings.FindByID(FeatureInSOL.ID)
                    If VMWarning Is Nothing Then
                        VMWarning = New ViewModel_Warning(NummerischeDatenValue, FeatureInSOL.LineNrInSOL, ENUM_STATUS.STATUS_ERROR, "Not Yet Supported", ENUM_STATUS_TYPE.STATUS_TYPENOTYETSUPPORTED, i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Name, FeatureInSOL)
                        i_VM_Workspace.VM_ErrorWarningMessages.VM_Warnings.Add(VMWarning)

                    End If
                End If
                ' Called without a command, so Verify_FeatureStructure uses the feature's stored
                ' PCDCmd or the current command.
                Verify_FeatureStructure(Cmds, FeatureInSOL, i_VM_Workspace, Nothing)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & strCurrentFeatureID, "bwAsync_DoWork_VerifyAll(2)", MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

    End Sub
    ''' <summary>
    ''' Runs after DoWork ends. On a worker error it shows the message and leaves, and Finally still
    ''' resets the status bar. On cancellation it skips the merge and the timing, but it still
    ''' publishes the findings and sorts the view.
    ''' </summary>
    Public Sub bwAsync_RunWorkerCompleted_VerifyAll(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        '                       M E T H O D S

        Try
            If Not (e.Error Is Nothing) Then
                MessageBox.Show(e.Error.Message)
                Exit Sub
            ElseIf e.Cancelled Then
            Else
                ' Complete Event Code
                Dim Date2 As DateTime = DateTime.Now

                ' The elapsed time is formatted as hh:mm:ss; for example, 3725 seconds gives
                ' "01:02:05".
                Dim TimeDifference As TimeSpan = New TimeSpan(Date2.Ticks - i_Date1.Ticks)
                Dim FirstText As String = "Time for importing the SOL file"
                Dim outstring As String = String.Empty

                outstring &= FirstText & vbCrLf
                outstring &= vbCrLf
                outstring &= "      " & TimeDifference.Hours.ToString.PadLeft(2, "0"c) & ":" & TimeDifference.Minutes.ToString.PadLeft(2, "0"c) & ":" & TimeDifference.Seconds.ToString.PadLeft(2, "0"c)


                ' Part-program-only features join the main feature list only here, after a
                ' successful run.
                For Each VM_Feature In i_VM_Workspace.VM_FeaturesPPOnly
                    i_VM_Workspace.VM_Features.Add(VM_Feature)
                Next
                VM_StatusBar.Hauptaktivität.Text = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_Ready")
            End If
            ' Selects the first part-program-only feature in the map view, when there is one.
            If Not (i_VM_Workspace.VM_MapStructure.CollectionView_FeaturesOnlyInPP.IsEmpty) Then
                Dim ListviewPPOnly As ListCollectionView = i_VM_Workspace.VM_MapStructure.CollectionView_FeaturesOnlyInPP
                If ListviewPPOnly.Count > 0 Then
                    i_VM_Workspace.VM_MapStructure.SelectedItem = ListviewPPOnly.GetItemAt(0)
                End If
            End If
            ' SOL duplicates are reported with their SOL line number and an empty file name.
            For Each FeatureInSOL As ViewModel_Feature In i_DuplicatesInSOL
                Dim strDescription As String = i_VM_Workspace.Localize.Messages.FeatureExistsMoreThanOnceInSOLFile
                Dim VMError = New ViewModel_Error(FeatureInSOL.ID, FeatureInSOL.LineNrInSOL, ENUM_STATUS.STATUS_ERROR, strDescription, ENUM_STATUS_TYPE.STATUS_FEATURE_EXISTS_MORE_THAN_ONCE, "", FeatureInSOL)

                i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Add(VMError)
            Next
            For Each Feature In i_UnSupportedFeaturesList
                Dim strDescription As String = i_VM_Workspace.Localize.Messages.UnsupportedFeatureType
                Dim VMWaring = New ViewModel_Warning(Feature.ID, Feature.LineNrInSOL, ENUM_STATUS.STATUS_ERROR, strDescription, ENUM_STATUS_TYPE.STATUS_TYPENOTYETSUPPORTED, "", Feature)
                i_VM_Workspace.VM_ErrorWarningMessages.VM_Warnings.Add(VMWaring)
            Next
            ' Findings from both lists are copied as new errors without a feature reference.
            For Each MissingLabel In i_FeaturesWithMissingLabels
                i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Add(New ViewModel_Error(MissingLabel.ID, MissingLabel.Line, MissingLabel.Status, MissingLabel.Description, MissingLabel.Type, MissingLabel.File, Nothing))
            Next
            For Each MissingLabel In i_FeaturesExistMoreThanOnce
                i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Add(New ViewModel_Error(MissingLabel.ID, MissingLabel.Line, MissingLabel.Status, MissingLabel.Description, MissingLabel.Type, MissingLabel.File, Nothing))
            Next

            ' The error document is added and activated when there are errors and it is not yet
            ' open. With no errors it is removed, even when warnings exist.
            If i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Count > 0 Then
                If i_VM_Workspace._Documents.IndexOf(i_VM_Workspace.VM_ErrorWarningMessages) = -1 Then
                    i_VM_Workspace._Documents.Add(i_VM_Workspace.VM_ErrorWarningMessages)
                    If i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Count > 0 Then
                        i_VM_Workspace.VM_ErrorWarningMessages.IsActive = True
                        i_VM_Workspace.VM_ErrorWarningMessages.IsSelected = True
                    End If
                End If
            Else
                i_VM_Workspace._Documents.Remove(i_VM_Workspace.VM_ErrorWarningMessages)
            End If
            If Not i_VM_Workspace.VM_Features.CollectionView_Features Is Nothing Then
                With i_VM_Workspace.VM_Features.CollectionView_Features
                    .SortDescriptions.Clear()
                    ' Sorting by IndexInPP and then by Index gives part program order first, with
                    ' SOL order among equal values, including the 99999 group at the end.
                    .SortDescriptions.Add(New System.ComponentModel.SortDescription("IndexInPP", ListSortDirection.Ascending))
                    .SortDescriptions.Add(New System.ComponentModel.SortDescription("Index", ListSortDirection.Ascending))
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_VerifyAll", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            ' Runs on every path, including an early exit, so the progress display and cursor
            ' never stay in the busy state.
            VM_StatusBar.ProgressBar.Visibility = Visibility.Collapsed
            VM_StatusBar.Progress.Visibility = Visibility.Collapsed
            VM_StatusBar.Timer.Visibility = Visibility.Collapsed
            VM_MainWindow.Cursor = Cursors.Arrow
            If Not i_VM_Workspace.VM_PCD.PCD Is Nothing Then
                i_VM_Workspace.VM_PCD.PCD.Visible = True
            End If
        End Try

    End Sub
    ''' <summary>
    ''' UserState carries the ClsStatusBarInfo message from DoWork; the percentage is written both
    ''' as text and to the progress bar.
    ''' </summary>
    Public Sub bwAsync_ProgressChanged_VerifyAll(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        '                       M E T H O D S
        Try
            ' this event is raised on the main (GUI) so feel free to play with GUI components here, just like a normal event
            Dim mute As ClsStatusBarInfo = CType(e.UserState, ClsStatusBarInfo)
            If Not (mute Is Nothing) Then
                VM_StatusBar.Hauptaktivität.Text = mute.Message
                VM_StatusBar.Progress.Text = e.ProgressPercentage.ToString & "%"
            End If
            If Not (VM_StatusBar.ProgressBar Is Nothing) Then
                With VM_StatusBar.ProgressBar
                    .IsIndeterminate = False
                    .Value = e.ProgressPercentage
                    .Visibility = Visibility.Visible
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_VerifyAll", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Decides whether a feature has its feature command and its four label commands in the part
    ''' program, and updates the feature's presence flags accordingly.
    ''' </summary>
    Public Function Verify_FeatureStructure(ByRef Cmds As PCDLRN.Commands,
                                                    ByRef VM_Feature As ViewModel_Feature,
                                                    ByRef VM_Workspace As ViewModel_Workspace,
                                                    Optional ByVal cmdFeatureInPP As PCDLRN.Command = Nothing) As Boolean
        ' The Boolean result is never set to True on any path; the callers here ignore it.
        Verify_FeatureStructure = False
        Try

            Dim FeatureName As String = String.Empty
            If Not VM_Feature.IXVIVANMessFeature Is Nothing Then
                If Not VM_Feature.IXVIVANMessFeature.Adresse Is Nothing Then
                    FeatureName = VM_Feature.IXVIVANMessFeature.Adresse.FinalName
                End If
            End If
            ' The search starts from the feature's stored PCDCmd when set, otherwise from the
            ' given part-program command (whose ID then becomes FeatureName), and otherwise from
            ' Cmds.CurrentCommand.
            Dim CurrentCmd As PCDLRN.Command = Cmds.CurrentCommand
            If Not VM_Feature.PCDCmd Is Nothing Then
                CurrentCmd = VM_Feature.PCDCmd
            ElseIf Not cmdFeatureInPP Is Nothing Then
                CurrentCmd = cmdFeatureInPP
                FeatureName = cmdFeatureInPP.ID
            End If

            Dim FeatureCmd As PCDLRN.Command = Module_ReadFromPPShortOrLong.GetFeature(VM_Feature.IXVIVANMessFeature, CurrentCmd, Module_ReadFromPPShortOrLong.ENUM_READ_CASE.UNDEFINED, VM_Feature)
            If Not VM_Feature.IXVIVANMessFeature Is Nothing Then
                ' A feature present under its old name is reported under FinalNameOld, so the
                ' missing-label errors use the name that is actually in the part program.
                If Not VM_Feature.IXVIVANMessFeature.Adresse Is Nothing AndAlso VM_Feature.IXVIVANMessFeature.Status.IsPresentInPPWithOldName Then
                    FeatureName = VM_Feature.IXVIVANMessFeature.Adresse.FinalNameOld
                End If
            End If


            Dim S1 As PCDLRN.Command = Nothing
            Dim S2 As PCDLRN.Command = Nothing
            Dim S3 As PCDLRN.Command = Nothing
            Dim S4 As PCDLRN.Command = Nothing
            Module_ReadFromPPShortOrLong.GetLabels(VM_Feature.IXVIVANMessFeature, CurrentCmd, S1, S2, S3, S4, Module_ReadFromPPShortOrLong.ENUM_READ_CASE.UNDEFINED)
            ' When the feature command is found, the feature is marked present unless it is
            ' present only under its old name. The command is stored for later runs, and each
            ' missing label adds an error with the suffix _S, _SK, _EK or _E.
            If Not FeatureCmd Is Nothing Then
                If VM_Feature.IsPresentInPPWithOldName = False Then
                    VM_Feature.IsAlreadyPresentInPP = True
                End If
                VM_Feature.PCDCmd = FeatureCmd
                ' If a Feature will be reactivated we search one more time and we must compare also the result with "Nothing" 
                ' and not with "VM_Feature.PCDCmd.ID <> "" Then" which is already present from before
                If S1 Is Nothing Then
                    ' Uses i_VM_Workspace for the part program name, not the VM_Workspace
                    ' parameter, and writes to i_FeaturesWithMissingLabels, so a run must have set
                    ' both first.
                    i_FeaturesWithMissingLabels.Add(New GalraTix.ViewModel.ViewModel_Error(FeatureName & "_S", VM_Feature.IndexInPP, GalraTix.ViewModel.ENUM_STATUS.STATUS_ERROR, VM_Feature.Localize.Message_FeatureLabelFehlt & " " & FeatureName, GalraTix.ViewModel.ENUM_STATUS_TYPE.STATUS_MANDATORYROLENANE_MISSING, i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Name, VM_Feature))
                End If
                If S2 Is Nothing Then
                    i_FeaturesWithMissingLabels.Add(New GalraTix.ViewModel.ViewModel_Error(FeatureName & "_SK", VM_Feature.IndexInPP, GalraTix.ViewModel.ENUM_STATUS.STATUS_ERROR, VM_Feature.Localize.Message_FeatureLabelFehlt & " " & FeatureName, GalraTix.ViewModel.ENUM_STATUS_TYPE.STATUS_MANDATORYROLENANE_MISSING, i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Name, VM_Feature))
                End If
                If S3 Is Nothing Then

                    i_FeaturesWithMissingLabels.Add(New GalraTix.ViewModel.ViewModel_Error(FeatureName & "_EK", VM_Feature.IndexInPP, GalraTix.ViewModel.ENUM_STATUS.STATUS_ERROR, VM_Feature.Localize.Message_FeatureLabelFehlt & " " & FeatureName, GalraTix.ViewModel.ENUM_STATUS_TYPE.STATUS_MANDATORYROLENANE_MISSING, i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Name, VM_Feature))

                End If
                If S4 Is Nothing Then
                    i_FeaturesWithMissingLabels.Add(New GalraTix.ViewModel.ViewModel_Error(FeatureName & "_E", VM_Feature.IndexInPP, GalraTix.ViewModel.ENUM_STATUS.STATUS_ERROR, VM_Feature.Localize.Message_FeatureLabelFehlt & " " & FeatureName, GalraTix.ViewModel.ENUM_STATUS_TYPE.STATUS_MANDATORYROLENANE_MISSING, i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Name, VM_Feature))
                End If
            Else
                ' Without a feature command, the feature still counts as present when all four
                ' labels exist, and is flagged HasStructureButNoFeatureCmd; otherwise both flags
                ' are cleared.
                If Not S1 Is Nothing AndAlso Not S2 Is Nothing AndAlso Not S3 Is Nothing AndAlso Not S4 Is Nothing Then

                    VM_Feature.IsAlreadyPresentInPP = True
                    VM_Feature.HasStructureButNoFeatureCmd = True

                Else
                    VM_Feature.IsAlreadyPresentInPP = False
                    VM_Feature.HasStructureButNoFeatureCmd = False
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_VerifyAll - Verify_FeatureStructure()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function


End Module
