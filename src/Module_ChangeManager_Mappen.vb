' Maps program features that are marked for mapping onto their matched features on a background
' worker, renaming the measurement program's commands to fit.
' ChangeManagerMappen_FromBackgroundWorker stores the workspace and window view models in module
' fields, wires the three worker handlers and starts the worker. DoWork reads those fields,
' reports progress per feature and gathers each fully mapped feature in i_VM_MappedFeatures.
' RunWorkerCompleted then takes the gathered features out of the workspace list and restores the
' status bar and the PCD window. All handlers share the fields, so a new run is refused while the
' previous worker is busy.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports PCDLRN

Module Module_ChangeManager_Mappen
    ''' <summary>
    ''' Start time of the current run, set just before the worker starts and read on completion to
    ''' work out the elapsed time.
    ''' </summary>
    Private i_Date1 As DateTime
    ''' <summary>
    ''' Kept across calls so the next call can see whether the previous worker is still running.
    ''' </summary>
    Private i_AsyncWorker As BackgroundWorker
    Private i_VM_Workspace As ViewModel.ViewModel_Workspace
    Private i_VM_MainWindow As ViewModel.ViewModel_MainWindow
    ''' <summary>
    ''' Created fresh on each start, so completion removes only the features mapped in this run.
    ''' </summary>
    Private i_VM_MappedFeatures As ViewModel.ViewModel_Features
    ''' <summary>
    ''' The return value stays Nothing in every path; results come back through the module fields
    ''' and the completion handler.
    ''' </summary>
    Public Function ChangeManagerMappen_FromBackgroundWorker(ByRef VM_Workspace As ViewModel.ViewModel_Workspace) As IXVIVANMessData.IXVIVANMessElements
        ChangeManagerMappen_FromBackgroundWorker = Nothing

        Try
            ' A running worker still owns the shared fields, so the call ends without replacing
            ' them.
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Function
            i_AsyncWorker = New BackgroundWorker
            i_VM_Workspace = VM_Workspace
            i_VM_MainWindow = VM_Workspace.VM_MainWindow
            i_VM_MappedFeatures = New ViewModel.ViewModel_Features(i_VM_Workspace)
            ' Without an active part program nothing is started, and the status bar is left
            ' untouched.
            If i_VM_Workspace.VM_PCD.PCD Is Nothing OrElse i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then Exit Function
            ' The PCD window is hidden for the run; the completion handler's Finally block makes
            ' it visible again.
            If VM_Workspace.VM_Settings.IsPCDVisible = False Then
                If i_VM_Workspace.VM_PCD.PCD IsNot Nothing Then i_VM_Workspace.VM_PCD.PCD.Visible = False
            End If
            AddHandler i_AsyncWorker.ProgressChanged, AddressOf BwAsync_ProgressChanged_ChangeManagerMappen
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf BwAsync_RunWorkerCompleted_ChangeManagerMappen
            AddHandler i_AsyncWorker.DoWork, AddressOf BwAsync_DoWork_ChangeManagerMappen
            i_AsyncWorker.WorkerReportsProgress = True
            If i_AsyncWorker.IsBusy Then
                i_AsyncWorker.CancelAsync()
            Else
                i_Date1 = DateTime.Now
                With i_VM_MainWindow.VM_StatusBar
                    .Timer.Visibility = Visibility.Visible
                    .ProgressBar.Visibility = Visibility.Visible
                    .Progress.Visibility = Visibility.Visible
                End With
                ' DoWork does not read this argument; it works from the module fields set above.
                i_AsyncWorker.RunWorkerAsync(VM_Workspace)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ChangeManagerMappen_FromBackgroundWorker()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function
    Public Sub BwAsync_DoWork_ChangeManagerMappen(ByVal sender As System.Object, ByVal e As DoWorkEventArgs)
        Try
            Dim bwAsync As BackgroundWorker = CType(sender, BackgroundWorker)
            If i_VM_Workspace.VM_PCD.PCD Is Nothing OrElse i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then Exit Sub
            Dim Commands As ICommands
            Commands = CType(i_VM_Workspace.VM_PCD.PCD.ActivePartProgram, IPartProgram).Commands
            If Commands Is Nothing Then Exit Sub
            i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Clear()
            With i_VM_Workspace.VM_MapStructure
                Dim CV = CType(.CollectionView_FeaturesOnlyInPP, ListCollectionView)
                Dim lstFeatures As New List(Of ViewModel.ViewModel_Feature)
                ' Marked features are first gathered into a list, so their count is known for the
                ' progress maximum before any work starts.
                For Each feat As ViewModel.ViewModel_Feature In CV
                    If feat.IsMarkedForMapping = True Then lstFeatures.Add(feat)
                Next
                Dim StatusBarInfo As New Common.BasisKlassen.ClsStatusBarInfo With {
                    .PGBMaximum = lstFeatures.Count
                }
                Dim i = 0
                For Each feat In lstFeatures
                    i += 1
                    StatusBarInfo.Message = i_VM_Workspace.Localize.StatusBarMessages.UpdatingPPWithMappedFeatures & " " & feat.ID & "..."
                    ' Progress carries the running count, not a percentage: with 3 marked features
                    ' the second reports 2, shown as "2 of 3" against a maximum of 3.
                    bwAsync.ReportProgress(i, StatusBarInfo)
                    i_VM_Workspace.VM_MapStructure.VM_SNRMappen.FindByID(feat.SNR_PP)
                    i_VM_Workspace.VM_MapStructure.VM_RegionMappen.FindByID(feat.Region_PP)
                    i_VM_Workspace.VM_MapStructure.VM_BereichMappen.FindByID(feat.Bereich_PP)
                    Dim Label_S As ICommand = Nothing
                    Dim Label_SK As ICommand = Nothing
                    Dim Label_EK As ICommand = Nothing
                    Dim Label_E As ICommand = Nothing
                    Dim cmd As ICommand = Commands.CurrentCommand
                    ' The feature's own command is the starting point when it has one; otherwise
                    ' the program's current command is used.
                    If feat.PCDCmd IsNot Nothing Then cmd = feat.PCDCmd
                    ' Each label that is still Nothing after this call is skipped in the renaming
                    ' below.
                    GetLabels(feat.IXVIVANMessFeature, cmd, Label_S, Label_SK, Label_EK, Label_E, ENUM_READ_CASE.MAPPEN)

                    Dim GroupCmd As ICommand = GetGroupCmd(feat, Commands, ENUM_READ_CASE.MAPPEN)
                    Dim Feat_Cmd As ICommand = GetFeature(feat.IXVIVANMessFeature, cmd, ENUM_READ_CASE.MAPPEN, Nothing)
                    Dim Dim_Cmd As ICommand = GetDimension(feat.IXVIVANMessFeature, cmd, Label_SK, Label_EK)
                    ' Lookups above run for every marked feature, but only fully mapped ones are
                    ' renamed and gathered; the rest stay in the workspace list after completion.
                    If feat.IsMappedFully = False Then Continue For
                    If feat.VM_MappedFeature IsNot Nothing Then
                        ' The identity is copied from the matched feature before any renaming,
                        ' because every new command ID below is built from feat.ID.
                        feat.IXVIVANMessFeature = feat.VM_MappedFeature.VM_Feature.IXVIVANMessFeature
                        feat.ID = feat.VM_MappedFeature.VM_Feature.ID
                        feat.SNR = feat.VM_MappedFeature.VM_Feature.SNR
                        feat.Region = feat.VM_MappedFeature.VM_Feature.Region
                        feat.Bereich = feat.VM_MappedFeature.VM_Feature.Bereich
                        feat.Messpunktnummer = feat.VM_MappedFeature.VM_Feature.Messpunktnummer
                        feat.KNr = feat.VM_MappedFeature.VM_Feature.KNr
                        feat.SOLComments = feat.VM_MappedFeature.VM_Feature.SOLComments
                        feat.Image = ViewModel.ViewModel_Feature.Get_ImageFromKnr(feat.VM_MappedFeature.VM_Feature.KNr)
                        feat.Center = feat.VM_MappedFeature.VM_Feature.Center
                        feat.SurfaceVektor = feat.VM_MappedFeature.VM_Feature.SurfaceVektor
                        feat.RichtungsVektor = feat.VM_MappedFeature.VM_Feature.RichtungsVektor
                    End If
                    Dim IsEnabledState As Integer
                    ' The group's enabled toggle is read, set to 2 while its commands are changed,
                    ' and set back to 1 further down only if it read 1 before.
                    If GroupCmd IsNot Nothing Then
                        GroupCmd.ID = feat.ID & "_GROUP"
                        IsEnabledState = GroupCmd.GetToggleValue(ENUM_FIELD_TYPES.FT_Enabled)
                        GroupCmd.SetToggleString(2, ENUM_FIELD_TYPES.FT_Enabled)
                        GroupCmd.ReDraw()
                    End If
                    ' Each label gets an ID made of a fixed prefix, the feature ID and a suffix
                    ' telling the label apart, then is stored on the feature.
                    If Label_S IsNot Nothing Then
                        Label_S.ID = "BMWMESS_" & feat.ID & "_S"
                        feat.Label_S = Label_S
                    End If
                    If Label_SK IsNot Nothing Then
                        Label_SK.ID = "BMWMESS_" & feat.ID & "_SK"
                        feat.Label_SK = Label_SK
                    End If
                    If Label_EK IsNot Nothing Then
                        Label_EK.ID = "BMWMESS_" & feat.ID & "_EK"
                        feat.Label_EK = Label_EK
                    End If
                    If Label_E IsNot Nothing Then
                        Label_E.ID = "BMWMESS_" & feat.ID & "_E"
                        feat.Label_E = Label_E
                    End If
                    If Feat_Cmd IsNot Nothing Then
                        Feat_Cmd.ID = feat.ID
                        ' The workspace feature with the new ID takes over the program index and
                        ' is flagged as already present in the program.
                        Dim videat = i_VM_Workspace.VM_Features.FindByID(feat.ID)
                        If videat IsNot Nothing Then
                            videat.IndexInPP = feat.IndexInPP
                            videat.IsAlreadyPresentInPP = True
                        End If
                    End If
                    If Dim_Cmd IsNot Nothing Then
                        ' Only an ID with exactly one underscore is rewritten: "D_OLD" becomes
                        ' "D_" plus the new feature ID, while "D_A_B" stays unchanged.
                        Dim id = Dim_Cmd.ID.Split("_"c)
                        If id.Length = 2 Then Dim_Cmd.ID = id(0) & "_" & feat.ID
                    End If
                    ' Old comment commands are removed from the program before the feature writes
                    ' its current ones.
                    feat.Remove_CommentCommands(Commands)
                    feat.Write_CommentCommands()
                    If GroupCmd IsNot Nothing AndAlso IsEnabledState = 1 Then GroupCmd.SetToggleString(1, ENUM_FIELD_TYPES.FT_Enabled)
                    ' Features gathered here are removed from the workspace list once the worker
                    ' completes.
                    i_VM_MappedFeatures.Add(feat)
                Next
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BwAsync_DoWork_ChangeManagerMappen", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub
    Public Sub BwAsync_RunWorkerCompleted_ChangeManagerMappen(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Try
            ' A cancelled run skips all updates; only the Finally block runs.
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)
            ElseIf e.Cancelled = True Then
            Else
                Dim Date2 As DateTime = DateTime.Now
                ' Elapsed time is taken from the tick difference, e.g. 75 seconds formats as
                ' 00:01:15.
                Dim ts As New TimeSpan(Date2.Ticks - i_Date1.Ticks)
                Dim PrefixStr As String = "Time for importing the SOL file"
                Dim s As String = String.Empty
                s &= PrefixStr & vbCrLf
                s &= vbCrLf
                s &= "      " & ts.Hours.ToString.PadLeft(2, "0"c) & ":" & ts.Minutes.ToString.PadLeft(2, "0"c) & ":" & ts.Seconds.ToString.PadLeft(2, "0"c)
                For Each elem In i_VM_MappedFeatures
                    i_VM_Workspace.VM_Features.Remove(elem)
                Next
                ' When no program-only features remain in the view, the map structure document is
                ' closed.
                If CType(i_VM_Workspace.VM_MapStructure.CollectionView_FeaturesOnlyInPP, ListCollectionView).Count = 0 Then i_VM_Workspace._Documents.Remove(i_VM_Workspace.VM_MapStructure)
                i_VM_MainWindow.VM_StatusBar.Hauptaktivität.Text = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_Ready")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BwAsync_RunWorkerCompleted_ChangeManagerMappen", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            ' Runs on every outcome, so the progress display is hidden and the PCD window shown
            ' again even after an error or cancellation.
            With i_VM_MainWindow
                .VM_StatusBar.ProgressBar.Visibility = Visibility.Collapsed
                .VM_StatusBar.Progress.Visibility = Visibility.Collapsed
                .VM_StatusBar.Timer.Visibility = Visibility.Collapsed
                .Cursor = System.Windows.Input.Cursors.Arrow
                If i_VM_Workspace.VM_PCD.PCD Is Nothing = False Then i_VM_Workspace.VM_PCD.PCD.Visible = True
            End With
        End Try
    End Sub
    Public Sub BwAsync_ProgressChanged_ChangeManagerMappen(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Try
            Dim StatusBarInfo As Common.BasisKlassen.ClsStatusBarInfo = CType(e.UserState, Common.BasisKlassen.ClsStatusBarInfo)
            If StatusBarInfo IsNot Nothing Then
                ' The maximum is set again on every report, because the feature count travels only
                ' inside the progress state.
                i_VM_MainWindow.VM_StatusBar.ProgressBar.Maximum = StatusBarInfo.PGBMaximum
                i_VM_MainWindow.VM_StatusBar.Hauptaktivität.Text = StatusBarInfo.Message
                i_VM_MainWindow.VM_StatusBar.Progress.Text = e.ProgressPercentage & " " & i_VM_Workspace.Localize.StatusBarMessages.Message_Of & " " & StatusBarInfo.PGBMaximum
            End If
            i_VM_MainWindow.VM_StatusBar.ProgressBar.Value = e.ProgressPercentage
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BwAsync_ProgressChanged_ChangeManagerMappen", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub
End Module
