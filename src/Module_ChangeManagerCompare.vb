' Compares a measuring part program, read through the PCDLRN command model, against the features
' loaded from a SOL file, and records the differences it finds on each feature's status object.
' The entry function runs on the UI thread: it snapshots marked features, removes program-only
' features left from the previous run, loads the thresholds, starts a BackgroundWorker and pumps
' messages until the worker ends. The worker scans the program commands once to link program
' features and dimensions to SOL features, then compares the header and each feature with its
' program counterpart. The completion handler puts program-only features back into the list, opens
' the mapping view, and restores the status bar and the program window. Module-level fields carry
' the workspace, settings, start time and localized labels between these steps, so one comparison
' runs at a time.
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Input
Imports PCDLRN
Imports GalraTix.ViewModel
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports Common.BasisKlassen
Imports System.Reflection
Imports CommunityToolkit.Mvvm.Input
Imports System.Windows.Media.Media3D

''' <summary>
''' Members are module-wide state. The thresholds keep whatever VerifyThresholdsAndResetIfNeeded
''' last wrote into them across runs. The i_ fields are overwritten each time
''' ChangeManager_CompareFromBackgroundWorker starts a comparison.
''' </summary>
Module Module_ChangeManagerCompare
    ''' <summary>
    ''' Default coordinate threshold. The coordinate checks round the absolute difference to four
    ''' decimals and compare it against this value. With the default of 0.001, a center that moved
    ''' by 0.0012 is flagged and one that moved by 0.0004 is not. Diameter, width, length and
    ''' dimension nominals are compared against this value too.
    ''' </summary>
    Public Property TRESHCOORD As Double = 0.001       '1 µm
    Public Property TRESHVECTOR As Double = 0.00001
    ''' <summary>
    ''' Threshold for the Plus and Minus values of location dimensions against the SOL tolerances.
    ''' Those checks use strict greater-than on differences rounded to four decimals, so a
    ''' difference of exactly 0.001 is not flagged.
    ''' </summary>
    Public Property TRESHTOLERANZEN As Double = 0.001  'Schwellenwert für Toleranzen
    ''' <summary>
    ''' Pad width for the numbers in reason texts. The text "12.500" becomes "    12.500" (ten
    ''' characters), so that values in reason lists line up.
    ''' </summary>
    Public Property IDIGS As Integer = 10


#Region "Vergleich SOL mit Partprogramm"
    ''' <summary>
    ''' Set just before the worker starts. The progress and completion handlers subtract it from the
    ''' current time to show the elapsed time as hh:mm:ss.
    ''' </summary>
    Dim i_Date1 As System.DateTime
    ''' <summary>
    ''' A new worker is created for each run. Its IsBusy flag is the guard that makes a second call
    ''' return at once while a comparison is still running.
    ''' </summary>
    Dim i_AsyncWorker As BackgroundWorker
    ''' <summary>
    ''' The worker and both handlers read the workspace from this field, not from the sender or the
    ''' event arguments. VM_MainWindow and VM_StatusBar also go through it, so it must be assigned
    ''' before any of them run.
    ''' </summary>
    Dim i_VM_Workspace As ViewModel_Workspace
    ''' <summary>
    ''' The settings and the properties presenter taken from them are where
    ''' VerifyThresholdsAndResetIfNeeded reads the user's threshold strings from and writes the
    ''' normalized values back to.
    ''' </summary>
    Dim i_VM_Settings As ViewModel_Settings
    Dim i_VM_IXVIVANMessProperties As ViewModel_IXVIVANMessProperties
    ''' <summary>
    ''' A placeholder feature built for each run with the header image. Compare_HeaderPPvsSOL
    ''' attaches it as the owner of the error it raises when one header label is missing.
    ''' </summary>
    Dim i_VM_HeaderFeature As ViewModel_Feature
    ''' <summary>
    ''' Snapshot of the features marked to write, taken before any comparison runs. This matters
    ''' because Compare_Feature can clear IsMarkedToWrite. In marked-only mode the worker compares
    ''' this list instead of the whole feature list.
    ''' </summary>
    Dim i_VM_MarkedFeatures As List(Of ViewModel_Feature)

    ''' <summary>
    ''' Localized labels. Compare_Feature and Compare_DistanceDimension assign them from the feature
    ''' being compared, and the reason-building helpers further down read them. They hold the texts
    ''' of the most recently compared feature.
    ''' </summary>
    Dim sDimension As String = String.Empty
    Dim sDimensionIsMissing As String = String.Empty
    Dim sDimensionAxisIsMissing As String = String.Empty

    '''<summary>
    '''Async Verify ChangeManager
    '''</summary>
    Public Function ChangeManager_CompareFromBackgroundWorker(ByRef VM_Workspace As ViewModel_Workspace, Optional IsVerifyMarkedFeaturesOnlySelected As Boolean = False) As IXVIVANMessData.IXVIVANMessElements

        ' Prepares the run on the UI thread, starts the worker and waits for it while pumping
        ' messages. The function never assigns a return value, so callers get Nothing. The results
        ' are left on the workspace's feature view models, the error lists and the mapping view.
        Try
            ' Re-entry guard. Messages are pumped while waiting below, so a click that arrives
            ' during a run can call this function again. That call returns here without touching
            ' the running comparison.
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Function
            ' Because each run gets a fresh worker, the AddHandler calls further down attach to
            ' this instance only, and handlers do not pile up from one run to the next.
            i_AsyncWorker = New BackgroundWorker()
            i_VM_Workspace = VM_Workspace                             'die i_VM_Feature kann sich ändern
            i_VM_Settings = VM_Workspace.VM_Settings
            i_VM_IXVIVANMessProperties = i_VM_Settings.IXVIVANMessPropertiesPresenter
            i_VM_MarkedFeatures = New List(Of ViewModel_Feature)

            ' The header placeholder is rebuilt for every run, so header errors always point at a
            ' feature that belongs to the current workspace settings.
            i_VM_HeaderFeature = New ViewModel_Feature(New IXVIVANMessData.IXVIVANMessElement(i_VM_Workspace.IXVIVANMessSettings), i_VM_Workspace)
            i_VM_HeaderFeature.Image = m_Image_Header

            ' Without an open program there is nothing to compare. Exit Try leaves before the
            ' worker is created or started, and the status bar and cursor stay unchanged.
            If i_VM_Workspace.VM_PCD.PCD Is Nothing OrElse i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then
                Exit Try
            End If

            ' Copied into the module property because the worker and the removal loop below read
            ' IsVerifyMarkedFeaturesOnly, not the parameter.
            IsVerifyMarkedFeaturesOnly = IsVerifyMarkedFeaturesOnlySelected

            ' The program window is hidden only when the workspace asks for it. The Finally block
            ' of the completion handler sets it visible again.
            If VM_Workspace.IsPCDVisible = False Then
                If Not i_VM_Workspace.VM_PCD.PCD Is Nothing Then
                    i_VM_Workspace.VM_PCD.PCD.Visible = False          'Damit das PP nicht überall neu vermessen und gezeichnet wird
                End If
            End If

            ' Collected before the program-only features are removed and before Compare_Feature
            ' can reset IsMarkedToWrite, so the snapshot reflects what the user marked.
            For Each VM_Feature As ViewModel_Feature In i_VM_Workspace.VM_Features.CollectionView_Features
                If VM_Feature.IsMarkedToWrite Then
                    i_VM_MarkedFeatures.Add(VM_Feature)
                End If
            Next

            ' The program-only list is emptied here so that the scan in the worker refills it with
            ' this run's findings only.
            i_VM_Workspace.VM_FeaturesPPOnly.Clear()
            Dim temp = i_VM_Workspace.VM_MapStructure.CollectionView_FeaturesOnlyInPP

            ' Thresholds are taken from the settings before the worker starts. The comparison
            ' functions then read the module properties while they run.
            VerifyThresholdsAndResetIfNeeded()

            ' The cast requires the view to be a ListCollectionView. Any other type throws, the
            ' Catch below shows the message, and no worker is started.
            Dim cv = CType(i_VM_Workspace.VM_MapStructure.CollectionView_FeaturesOnlyInPP, ListCollectionView)

            ' Removal happens in two passes. The features are gathered first and removed
            ' afterwards, because removing from the source while enumerating its view would
            ' disturb the enumeration.
            Dim lsFeaturesToRemove As New List(Of ViewModel_Feature)

            For Each VM_Feature As ViewModel_Feature In cv
                ' In marked-only mode, only marked features that exist only in the program are
                ' removed; unmarked ones stay in the feature list for this run. In full mode,
                ' every item in the program-only view is removed.
                If IsVerifyMarkedFeaturesOnly Then
                    If VM_Feature.IsMarkedToWrite Then
                        'da liegen nur die markierten Merkmale in i_VM_Workspace.VM_MapStructure.VM_FeaturesPPOnly die nur im PP sind also noch nicht in der SOL
                        lsFeaturesToRemove.Add(VM_Feature)
                    End If
                Else
                    lsFeaturesToRemove.Add(VM_Feature)
                End If
            Next

            For Each VM_Feature As ViewModel_Feature In lsFeaturesToRemove
                ' These features were appended by the previous completion handler. Removing them
                ' means FindByID in the worker does not find them, so the scan recreates them as
                ' program-only features.
                i_VM_Workspace.VM_Features.Remove(VM_Feature)
            Next

            ' The mapped-and-marked counter starts from zero for each comparison.
            i_VM_Workspace.VM_MapStructure.Counter_MappedAndMarked = 0

            ' The three handlers are wired to this run's worker. ProgressChanged and
            ' RunWorkerCompleted are raised back on the UI thread that started the worker.
            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_ChangeManagerCompare
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_ChangeManagerCompare
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_ChangeManagerCompare
            ' Without this setting, BackgroundWorker.ReportProgress throws
            ' InvalidOperationException, which would end the scan at its first progress report.
            i_AsyncWorker.WorkerReportsProgress = True

            ' The worker was created just above and has not been started yet, so the Else branch
            ' starts it.
            If i_AsyncWorker.IsBusy Then
                i_AsyncWorker.CancelAsync()
            Else
                ' Records the start time before the status bar elements become visible, so the
                ' first progress report shows an elapsed time close to 00:00:00.
                i_Date1 = System.DateTime.Now

                ' Timer, percentage and bar are shown and the wait cursor is set. The Finally
                ' block of the completion handler collapses them again and restores the arrow
                ' cursor.
                VM_StatusBar.Timer.Visibility = Visibility.Visible
                VM_StatusBar.Progress.Visibility = Visibility.Visible
                VM_StatusBar.ProgressBar.Visibility = Visibility.Visible
                VM_MainWindow.Cursor = Cursors.Wait
                ' The workspace passed here is not read back from e.Argument; DoWork uses the
                ' module field set above.
                i_AsyncWorker.RunWorkerAsync(VM_Workspace) 'Start the time consuming operation
            End If

            ' Busy-wait that keeps the UI thread processing messages. This lets the worker's
            ' progress and completion callbacks run on this thread, and the function returns once
            ' the worker has finished.
            While i_AsyncWorker.IsBusy
                System.Windows.Forms.Application.DoEvents()
            End While

        Catch ex As Exception
            ' Shown for failures during preparation. Depending on where the failure happened,
            ' features may already have been removed without a worker being started.
            MessageBox.Show(ex.Message, "ChangeManagerVerify_FromBackgroundWorker", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function

#Region "Backgroundworker"

    ''' <summary>
    ''' Runs on the worker thread in two phases. First, one pass over all program commands links
    ''' program features and dimensions to SOL features. Then the header and each feature are
    ''' compared. Exceptions are caught here, so the completion handler sees no error and still
    ''' merges and displays the results.
    ''' </summary>
    Public Sub bwAsync_DoWork_ChangeManagerCompare(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' The program is checked again because it can be closed between the start request and
            ' the moment the worker actually runs.
            If i_VM_Workspace.VM_PCD.PCD Is Nothing OrElse i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then Exit Sub

            ' Clears the selection so that no feature stays selected while its data is being
            ' replaced by the comparison.
            i_VM_Workspace.VM_Features.SelectedItem = Nothing

            Dim PP_Cmds As PCDLRN.Commands = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands

            If PP_Cmds Is Nothing Then
                Exit Sub
            End If

            ' Sets the UI culture of the worker thread to German for the "de" setting and to
            ' English otherwise. Culture-dependent resource lookups made on this thread follow
            ' that choice.
            System.Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(If(i_VM_Workspace.IXVIVANMessSettings.SelectedLanguage = "de", "de-DE", "en-US"))

            ' Errors, warnings and messages are cleared so that the lists show only what this run
            ' reports.
            i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Clear()
            i_VM_Workspace.VM_ErrorWarningMessages.VM_Warnings.Clear()
            i_VM_Workspace.VM_ErrorWarningMessages.VM_Messages.Clear()

            ' A single status object is reused for every report, and its Message is changed later.
            ' Every report passes the same instance, so the handler shows whatever message is
            ' current at the moment it runs.
            Dim statusbar As ClsStatusBarInfo
            statusbar = New ClsStatusBarInfo
            statusbar.PGBMaximum = 100
            statusbar.Message = i_VM_Workspace.Localize.StatusBarMessages.VerifyingPPWithChangeManager
            ' Counts program features whose ID passes the pattern test below. The running count
            ' becomes each feature's 1-based IndexInPP.
            Dim cntSOLMerkmale As Integer = 0

            ' Accumulators for a block of consecutive dimension commands. They are handed to the
            ' Process_DimensionCommand methods and are cleared at the first command that is not a
            ' dimension.
            Dim i_LocationDimension As LocationDimensionClass = Nothing
            Dim i_DistanceDimension As DistanceDimensionClass = Nothing
            Dim DimensionAdded As Boolean = False

            ' Reassigned both by feature commands and by location dimension commands. Each branch
            ' uses the value it has just set.
            Dim VM_Feature As ViewModel_Feature = Nothing               'das i_VM_Feature kann sich ändern!
            ' The working plane defaults to ZPLUS. Once set by the command type checked below, it
            ' applies to every later distance dimension until that command type appears again.
            Dim ePlane As ENUM_WORKPLANE = ENUM_WORKPLANE.ZPLUS

            ' The PCDLRN command collection is indexed from 1, so the loop runs from 1 to Count
            ' inclusive.
            For Cmds_count = 1 To PP_Cmds.Count

                ' The percentage is a Double converted to Integer by VB rounding. With 200
                ' commands, command 50 reports 25 and the last command reports 100. With 3
                ' commands, the first reports 33.
                i_AsyncWorker.ReportProgress(((Cmds_count) / PP_Cmds.Count * 100), statusbar)        'in Percent

                Dim cmd As Command = PP_Cmds.Item(Cmds_count)

                If cmd.IsFeature Then
                    Dim Matches As MatchCollection = Nothing
                    ' The feature ID is tested against the module regex pattern.
                    Matches = m_regexNORDEVIKMessFeature.Matches(cmd.ID)

                    ' A command counts as a SOL-style feature only if the pattern matches exactly
                    ' once and the match starts at the first character. IDs where the pattern
                    ' appears later or twice are skipped.
                    If Matches.Count = 1 AndAlso Matches(0).Index = 0 Then
                        cntSOLMerkmale += 1
                        ' Each matching program feature gets a new FeatureData object, which is
                        ' attached as PPFeature below.
                        Dim FeatureData = New IXVIVANMessData.FeatureData

                        ' The search covers the workspace feature list. The previous run's
                        ' program-only features were removed from it before the worker started, so
                        ' they come back through the Nothing branch.
                        VM_Feature = i_VM_Workspace.VM_Features.FindByID(cmd.ID)        'findet nur Merkmale der SOL
                        If VM_Feature Is Nothing Then
                            'nur im PP vorhanden
                            VM_Feature = New ViewModel_Feature(cmd, i_VM_Workspace, -1)
                            i_VM_Workspace.VM_FeaturesPPOnly.Add(VM_Feature)
                            VM_Feature.IsFoundInPPButNotPresentInSOL = True

                            ' In full mode these features are not in the list the second phase
                            ' compares, so their structure is verified here during the scan.
                            Verify_FeatureStructure(PP_Cmds, VM_Feature, i_VM_Workspace, Nothing)
                        Else
                            'schon in der SOL vorhanden
                            VM_Feature.IsAlreadyPresentInPP = True
                        End If

                        ' These assignments link the feature to its program counterpart. IndexInPP
                        ' is the running count, so the third matching feature in the program gets
                        ' 3.
                        VM_Feature.PPFeature = FeatureData
                        VM_Feature.VM_FeatureInPP = New ViewModel_FeatureInPP(VM_Feature)
                        VM_Feature.IndexInPP = cntSOLMerkmale
                    End If
                End If

                ' This is the only command type that changes ePlane. Its toggle value replaces the
                ' plane for all later distance dimensions.
                If cmd.Type = 21 Then       'loadb
                    ePlane = cmd.GetToggleValue(154, 0)
                End If

                ' Dimension commands extend the current block; any other command resets the block
                ' in the Else branch below.
                If cmd.IsDimension Then
                    Dim DimCmd As PCDLRN.DimensionCmd = cmd.DimensionCommand

                    ' Both processors receive every dimension command together with their current
                    ' accumulator and the shared DimensionAdded flag. Each one builds up its own
                    ' dimension object from the commands that belong to it.
                    LocationDimensionClass.Process_DimensionCommand(cmd, i_LocationDimension, DimensionAdded)
                    DistanceDimensionClass.Process_DimensionCommand(cmd, i_DistanceDimension, DimensionAdded)

                    Select Case cmd.Type
                        Case PCDLRN.OBTYPE.DIMENSION_START_LOCATION
                            ' A start command whose first feature ID does not pass validation is
                            ' skipped. The accumulators are kept, because only a non-dimension
                            ' command resets them.
                            If VerifyIf.IsValidIXVIVANMessID(DimCmd.Feat1) = False Then
                                Continue For
                            End If

                            ' The location dimension is attached to the SOL feature named by
                            ' Feat1, through that feature's VM_FeatureInPP. That object is created
                            ' when the feature's own command is scanned, so the feature must come
                            ' before its dimension in the program.
                            VM_Feature = i_VM_Workspace.VM_Features.FindByID(DimCmd.Feat1)
                            If VM_Feature Is Nothing OrElse i_LocationDimension Is Nothing Then Continue For

                            Dim VM_LocDimClass = New ViewModel_LocationDimensionClass(i_LocationDimension, VM_Feature.VM_FeatureInPP)
                            VM_Feature.VM_FeatureInPP.VM_Dimensions.Add(VM_LocDimClass)

                        ' Both referenced features must have valid IDs and both must be SOL
                        ' features. The view model is built with the working plane that is current
                        ' at this command.
                        Case PCDLRN.OBTYPE.CMD_DIMENSION_2DDISTANCE, PCDLRN.OBTYPE.CMD_DIMENSION_DISTANCE
                            'für Distanzdimension und Step muss das i_VM_Feature 2X vorhanden sein
                            If VerifyIf.IsValidIXVIVANMessID(DimCmd.Feat1) = False OrElse VerifyIf.IsValidIXVIVANMessID(DimCmd.Feat2) = False Then
                                Continue For
                            End If

                            Dim FirstFeature = i_VM_Workspace.VM_Features.FindByID(DimCmd.Feat1)
                            Dim SecondFeature = i_VM_Workspace.VM_Features.FindByID(DimCmd.Feat2)

                            If FirstFeature Is Nothing OrElse SecondFeature Is Nothing OrElse i_DistanceDimension Is Nothing Then Continue For
                            Dim VM_DistanceDimClass = New ViewModel_DistanceDimensionClass(i_DistanceDimension, FirstFeature, SecondFeature, ePlane)


                        ' Other dimension types only feed the two processors above and are not
                        ' attached to any feature here.
                        Case Else

                    End Select


                Else
                    ' The first command that is not a dimension ends the block, so the next
                    ' dimension command starts fresh accumulators.
                    i_LocationDimension = Nothing
                    i_DistanceDimension = Nothing
                    DimensionAdded = False
                End If
            Next


            'Vergleich PP vs. SOL
            Compare_HeaderPPvsSOL(PP_Cmds, i_VM_Workspace.IXVIVANMessKopfdaten)

            ' A copy of the feature list is taken. In marked-only mode it is replaced by the
            ' snapshot made before the worker started.
            Dim lsFeatures = i_VM_Workspace.VM_Features.ToList
            If IsVerifyMarkedFeaturesOnly Then
                lsFeatures = i_VM_MarkedFeatures
            End If

            ' With an empty list the loop body never runs, so the progress division below is never
            ' reached with a zero count.
            Dim cntMerkmale = lsFeatures.Count

            For Each VM_Feature In lsFeatures
                statusbar.Message = i_VM_Workspace.Localize.StatusBarMessages.ComparingPPvsSOLWithChangeManager & " " & VM_Feature.ID & "..."
                ' The index is zero-based and taken from the compared list. With four
                ' features, the reports are 0, 25, 50 and 75 percent.
                Dim index = lsFeatures.IndexOf(VM_Feature)
                i_AsyncWorker.ReportProgress((index / cntMerkmale * 100), statusbar)        'in Percent
                ' Compares one feature with the program, using the links set up in the scan above.
                Compare_FeaturePPvsSOL(PP_Cmds, VM_Feature)
            Next

        Catch ex As Exception
            ' Any exception ends both phases for all remaining features. Because it is caught
            ' here, the completion handler still merges and displays the partial results.
            MessageBox.Show(ex.Message, "bwAsync_DoWork_ChangeManagerCompare", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork returns. On success it merges program-only features into
    ''' the list and opens the mapping view. The Finally block always restores the status bar, the
    ''' cursor and the program window.
    ''' </summary>
    Public Sub bwAsync_RunWorkerCompleted_ChangeManagerCompare(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try

            ' A worker error is shown and the merge is skipped. The Finally block still runs.
            If Not e.Error Is Nothing Then
                MessageBox.Show(e.[Error].Message)
                Exit Sub
            ElseIf e.Cancelled Then

            Else
                ' Elapsed time is formatted the same way as in the progress handler. A run of 3725
                ' seconds gives "01:02:05". Hours come from TimeSpan.Hours, which covers 0 to 23.
                Dim Date2 = System.DateTime.Now
                Dim ts = New System.TimeSpan(Date2.Ticks - i_Date1.Ticks)

                Dim Timer1 = "Time for importing the SOL file"
                Dim Summary As String = String.Empty
                Summary &= Timer1 & vbCrLf
                Summary &= vbCrLf
                Summary &= "      " & ts.Hours.ToString.PadLeft(2, "0"c) & ":" & ts.Minutes.ToString.PadLeft(2, "0"c) & ":" & ts.Seconds.ToString.PadLeft(2, "0"c)

                ' Program-only features are appended to the main list so the user sees them. The
                ' next run removes them again before scanning.
                For Each VM_Feature In i_VM_Workspace.VM_FeaturesPPOnly
                    i_VM_Workspace.VM_Features.Add(VM_Feature)
                Next

                ' Presenters are refreshed first, so the emptiness check below sees the features
                ' that were just merged.
                i_VM_Workspace.VM_MapStructure.UpdateViewPresenters()

                If Not i_VM_Workspace.VM_MapStructure.CollectionView_FeaturesOnlyInPP.IsEmpty Then
                    ' The IndexOf check keeps the mapping view from being added as a second
                    ' document when it is already open.
                    If i_VM_Workspace._Documents.IndexOf(i_VM_Workspace.VM_MapStructure) = -1 Then
                        i_VM_Workspace.VM_MapStructure.IsSelected = True                   'damit die Höhe verändert werden kann
                        i_VM_Workspace._Documents.Add(i_VM_Workspace.VM_MapStructure)      'Damit sich das Layout ändert
                    End If

                    Dim cv = CType(i_VM_Workspace.VM_MapStructure.CollectionView_FeaturesOnlyInPP, ListCollectionView)
                    ' The first program-only feature is selected, so the mapping view opens with
                    ' an item in focus.
                    If cv.Count > 0 Then
                        i_VM_Workspace.VM_MapStructure.SelectedItem = cv.GetItemAt(0)
                    End If
                End If

                ' The main activity text is set to the localized ready text for the selected
                ' language.
                VM_StatusBar.Hauptaktivität.Text = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_Ready")      'Ready

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_ChangeManagerCompare", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            ' Cleanup runs for success, error and exception alike. It undoes the visibility and
            ' cursor changes made when the worker was started.
            VM_StatusBar.ProgressBar.Visibility = Visibility.Collapsed
            VM_StatusBar.Progress.Visibility = Visibility.Collapsed
            VM_StatusBar.Timer.Visibility = Visibility.Collapsed
            VM_MainWindow.Cursor = Cursors.Arrow

            ' The program window is set visible even if it was visible before the run, which
            ' matches the state the user sees after the comparison.
            If Not i_VM_Workspace.VM_PCD.PCD Is Nothing Then
                i_VM_Workspace.VM_PCD.PCD.Visible = True
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread for each ReportProgress call. It shows the current message, the
    ''' percentage and the elapsed time, and moves the progress bar.
    ''' </summary>
    Public Sub bwAsync_ProgressChanged_ChangeManagerCompare(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
        Try
            ' CType on Nothing gives Nothing. A UserState of another type would throw and end up
            ' in the Catch below.
            Dim statusbar = CType(e.UserState, ClsStatusBarInfo)

            If Not statusbar Is Nothing Then
                VM_StatusBar.Hauptaktivität.Text = statusbar.Message
                VM_StatusBar.Progress.Text = CStr(e.ProgressPercentage) & "%"

                ' The elapsed time is recomputed for each report from the start time, formatted as
                ' hh:mm:ss with two-digit padding; 65 seconds shows as 00:01:05.
                Dim Date2 = System.DateTime.Now
                Dim ts = New System.TimeSpan(Date2.Ticks - i_Date1.Ticks)
                Dim current = ts.Hours.ToString.PadLeft(2, "0"c) & ":" & ts.Minutes.ToString.PadLeft(2, "0"c) & ":" & ts.Seconds.ToString.PadLeft(2, "0"c)
                VM_StatusBar.Timer.Text = current
            End If

            If Not VM_StatusBar.ProgressBar Is Nothing Then
                With VM_StatusBar.ProgressBar
                    ' The bar runs on the 0 to 100 scale of the reported percentage. It is made
                    ' visible again here in case it was collapsed by a previous run.
                    .Maximum = 100
                    .Value = e.ProgressPercentage
                    .Visibility = Visibility.Visible
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_ChangeManagerCompare", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Resolved through VM_MainWindow and therefore through i_VM_Workspace. It can only be used
    ''' after a run has assigned the workspace field.
    ''' </summary>
    Public ReadOnly Property VM_StatusBar As ViewModel_StatusBar
        Get
            Return VM_MainWindow.VM_StatusBar
        End Get
    End Property
    ''' <summary>
    ''' Goes through the module workspace field, not a parameter, so it reflects the workspace of
    ''' the most recent run.
    ''' </summary>
    Public ReadOnly Property VM_MainWindow As ViewModel_MainWindow
        Get
            Return i_VM_Workspace.VM_MainWindow
        End Get
    End Property

#Region "Verify PP vs SOL"

    ''' <summary>
    ''' Set by the entry function. It controls both which program-only features are removed and
    ''' which features the worker compares.
    ''' </summary>
    Public Property IsVerifyMarkedFeaturesOnly As Boolean = False

    ''' <summary>
    ''' Reads the header block between the start and end labels of the program and compares it field
    ''' by field with the SOL header. Each field that differs gets a change flag and, as its reason,
    ''' the value found in the program.
    ''' </summary>
    Public Sub Compare_HeaderPPvsSOL(cmds As PCDLRN.Commands, ByRef VM_Header As IXVIVANMessData.IXVIVANMessKopfdaten)
        Try
            'Kopfdaten lesen
            Dim startLabel As PCDLRN.Command = cmds.Item("BMWMESS_KOPFDATEN_S")
            Dim endLabel As PCDLRN.Command = cmds.Item("BMWMESS_KOPFDATEN_E")

            ' With no header labels, the header is marked to be added. With both labels present,
            ' it is marked to be replaced. The comparison below runs in both cases.
            If startLabel Is Nothing AndAlso endLabel Is Nothing Then
                VM_Header.VM_Workspace.VM_Features.Header = ViewModel_Features.ENUM_HEADER.ADD
            ElseIf Not startLabel Is Nothing AndAlso Not endLabel Is Nothing Then
                VM_Header.VM_Workspace.VM_Features.Header = ViewModel_Features.ENUM_HEADER.REPLACE
            Else
                ' Exactly one label is present. The missing label's name is recorded as an error
                ' owned by the header placeholder, and the field comparison is skipped.
                Dim MissingLabel As String = String.Empty
                If startLabel Is Nothing Then
                    MissingLabel = "BMWMESS_KOPFDATEN_S"
                ElseIf endLabel Is Nothing Then
                    MissingLabel = "BMWMESS_KOPFDATEN_E"
                End If

                Dim VM_Error = New ViewModel_Error(MissingLabel, -1, ENUM_STATUS.STATUS_ERROR, "Label is missing - Fehler in der Stukturierung der Kopfdaten", ENUM_STATUS_TYPE.STATUS_MANDATORYROLENANE_MISSING, VM_Header.VM_Workspace.VM_PCD.PCD.ActivePartProgram.Name, i_VM_HeaderFeature)

                VM_Header.VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Add(VM_Error)
                Exit Sub


            End If

            Dim ls_Section As New List(Of String)
            ' The lines from the start label onward are read and parsed into a temporary header
            ' object, which supplies the program-side values for the comparison.
            ls_Section = IXVIVANMessData.IXVIVANMessKopfdaten.Read_HeaderFromPP(startLabel)
            Dim i_VM_Header = New IXVIVANMessData.IXVIVANMessKopfdaten(ls_Section, i_VM_Workspace)

            ' Change flags from earlier runs are cleared first. The comparisons below only set
            ' flags, never clear them.
            VM_Header.Reset_IsChangeStatus()

            With VM_Header
                ' String.Equals compares ordinally and is case-sensitive. "abc" and "ABC" differ,
                ' and Nothing against an empty string also counts as a change.
                If Not String.Equals(.Typ, i_VM_Header.Typ) Then
                    .IsChangeOnTyp = True
                    .IsChangeOnTyp_Reason = i_VM_Header.Typ
                End If
                If Not String.Equals(.Stichwort, i_VM_Header.Stichwort) Then
                    .IsChangeOnStichwort = True
                    .IsChangeOnStichwort_Reason = i_VM_Header.Stichwort
                End If
                If Not String.Equals(.SachNrTeil, i_VM_Header.SachNrTeil) Then
                    .IsChangeOnSachNr = True
                    .IsChangeOnSachNr_Reason = i_VM_Header.SachNrTeil
                End If
                If Not String.Equals(.BenennungTeil, i_VM_Header.BenennungTeil) Then
                    .IsChangeOnBenennungTeil = True
                    .IsChangeOnBenennungTeil_Reason = i_VM_Header.BenennungTeil
                End If
                If Not String.Equals(.SachNrMAFM, i_VM_Header.SachNrMAFM) Then
                    .IsChangeOnSachNrMAFM = True
                    .IsChangeOnSachNrMAFM_Reason = i_VM_Header.SachNrMAFM
                End If
                If Not String.Equals(.BenennungFM, i_VM_Header.BenennungFM) Then
                    .IsChangeOnBenennungFM = True
                    .IsChangeOnBenennungFM_Reason = i_VM_Header.BenennungFM
                End If
                If Not String.Equals(.AenderungsNr, i_VM_Header.AenderungsNr) Then
                    .IsChangeOnAenderungsNr = True
                    .IsChangeOnAenderungsNr_Reason = i_VM_Header.AenderungsNr
                End If
                If Not String.Equals(.AenderungsIndex, i_VM_Header.AenderungsIndex) Then
                    .IsChangeOnAenderungsIndex = True
                    .IsChangeOnAenderungsIndex_Reason = i_VM_Header.AenderungsIndex
                End If
                If Not String.Equals(.VersionNr, i_VM_Header.VersionNr) Then
                    .IsChangeOnVersionNr = True
                    .IsChangeOnVersionNr_Reason = i_VM_Header.VersionNr
                End If
                If Not String.Equals(.Massart, i_VM_Header.Massart) Then
                    .IsChangeOnMassart = True
                    .IsChangeOnMassart_Reason = i_VM_Header.Massart
                End If
                If Not String.Equals(.ObjectCode, i_VM_Header.ObjectCode) Then
                    .IsChangeOnObjectCode = True
                    .IsChangeOnObjectCode_Reason = i_VM_Header.ObjectCode
                End If
                If Not String.Equals(.Lieferant, i_VM_Header.Lieferant) Then
                    .IsChangeOnLieferant = True
                    .IsChangeOnLieferant_Reason = i_VM_Header.Lieferant
                End If
                If Not String.Equals(.LieferantNr, i_VM_Header.LieferantNr) Then
                    .IsChangeOnLieferantNr = True
                    .IsChangeOnLieferantNr_Reason = i_VM_Header.LieferantNr
                End If
                If Not String.Equals(.WENr, i_VM_Header.WENr) Then
                    .IsChangeOnWENr = True
                    .IsChangeOnWENr_Reason = i_VM_Header.WENr
                End If
                If Not String.Equals(.TeileID, i_VM_Header.TeileID) Then
                    .IsChangeOnTeileID = True
                    .IsChangeOnTeileID_Reason = i_VM_Header.TeileID
                End If
                If Not String.Equals(.ProtokollNr, i_VM_Header.ProtokollNr) Then
                    .IsChangeOnProtokollNr = True
                    .IsChangeOnProtokollNr_Reason = i_VM_Header.ProtokollNr
                End If
                If Not String.Equals(.AuftragsNr, i_VM_Header.AuftragsNr) Then
                    .IsChangeOnAuftragsNr = True
                    .IsChangeOnAuftragsNr_Reason = i_VM_Header.AuftragsNr
                End If
                If Not String.Equals(.Baugruppe, i_VM_Header.Baugruppe) Then
                    .IsChangeOnBaugruppe = True
                    .IsChangeOnBaugruppe_Reason = i_VM_Header.Baugruppe
                End If
                If Not String.Equals(.Messgruppe, i_VM_Header.Messgruppe) Then
                    .IsChangeOnMessgruppe = True
                    .IsChangeOnMessgruppe_Reason = i_VM_Header.Messgruppe
                End If
                If Not String.Equals(.Fertigungszustand, i_VM_Header.Fertigungszustand) Then
                    .IsChangeOnFertigungszustand = True
                    .IsChangeOnFertigungszustand_Reason = i_VM_Header.Fertigungszustand
                End If
                If Not String.Equals(.Ausstattungsvariante, i_VM_Header.Ausstattungsvariante) Then
                    .IsChangeOnAusstattungsvariante = True
                    .IsChangeOnAusstattungsvariante_Reason = i_VM_Header.Ausstattungsvariante
                End If
                If Not String.Equals(.Fertigungsanlagen, i_VM_Header.Fertigungsanlagen) Then
                    .IsChangeOnFertigungsanlagen = True
                    .IsChangeOnFertigungsanlagen_Reason = i_VM_Header.Fertigungsanlagen
                End If
                If Not String.Equals(.NamePruefer, i_VM_Header.NamePruefer) Then
                    .IsChangeOnNamePruefer = True
                    .IsChangeOnNamePruefer_Reason = i_VM_Header.NamePruefer
                End If
                If Not String.Equals(.UserID, i_VM_Header.UserID) Then
                    .IsChangeOnUserID = True
                    .IsChangeOnUserID_Reason = i_VM_Header.UserID
                End If
                If Not String.Equals(.Telefon, i_VM_Header.Telefon) Then
                    .IsChangeOnTelefon = True
                    .IsChangeOnTelefon_Reason = i_VM_Header.Telefon
                End If
                If Not String.Equals(.Abteilung, i_VM_Header.Abteilung) Then
                    .IsChangeOnAbteilung = True
                    .IsChangeOnAbteilung_Reason = i_VM_Header.Abteilung
                End If
                ' Date and time are compared as plain text like the other fields, so a different
                ' formatting of the same value is also reported as a change.
                If Not String.Equals(.Datum, i_VM_Header.Datum) Then
                    .IsChangeOnDatum = True
                    .IsChangeOnDatum_Reason = i_VM_Header.Datum
                End If
                If Not String.Equals(.Uhrzeit, i_VM_Header.Uhrzeit) Then
                    .IsChangeOnUhrzeit = True
                    .IsChangeOnUhrzeit_Reason = i_VM_Header.Uhrzeit
                End If
            End With

        Catch ex As Exception
            ' A failure in parsing or comparison is shown and leaves the header flags set so far
            ' in place.
            MessageBox.Show(ex.Message, "Module_ChangeManagerVerify - Compare_HeaderPPvsSOL()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses how one feature is compared with the program, based on the code of its first numeric
    ''' record. Structure verification always runs first; then the branch decides whether to read
    ''' and compare the feature or only to mark it.
    ''' </summary>
    Public Sub Compare_FeaturePPvsSOL(cmds As PCDLRN.Commands, ByRef VM_Feature As ViewModel_Feature)
        Try
            ' The feature must have at least one numeric record. An empty or missing list throws
            ' here, and the Catch shows the message.
            Dim StartSymbole As String = VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).strK

            ' Runs before the branch below, which reads HasStructureButNoFeatureCmd.
            Verify_FeatureStructure(cmds, VM_Feature, i_VM_Workspace, Nothing)          'Features mit Structure (Ausrichtdaten)

            Select Case StartSymbole
                ' For this code, the feature is compared only when the scan found it in the
                ' program. Compare_DistanceDimension then runs after Compare_Feature and resets
                ' the status first, so the flags left on the feature come from that second pass.
                Case "K041" 'Standardlook
                    If VM_Feature.IsAlreadyPresentInPP Then                ' =Standardlook wird im PP gefunden dann liegt die Koordinate im Standardlook
                        VM_Feature.Read_Feature(cmds)
                        Compare_Feature(VM_Feature)
                        Compare_DistanceDimension(VM_Feature)
                    End If
                Case Else
                    'Denkt daran dass die Features ohne Messbefehle dürfen auch gemessene Merkmale sein. Z.B. K046 oder Abstandsdimensionen
                    If VM_Feature.HasStructureButNoFeatureCmd Then
                        VM_Feature.VM_Status.IsChangeFeature = True
                    ElseIf VM_Feature.IsAlreadyPresentInPP OrElse VM_Feature.VM_Status.IsChangeOn_ID Then
                        VM_Feature.Read_Feature(cmds)
                        Compare_Feature(VM_Feature)
                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerVerify - Compare_HeaderPPvsSOL()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Compares one feature's program data with its SOL data and sets change flags with reasons on
    ''' its status. It returns True only in the three early exits, where the comments say the
    ''' feature is to be written to the SOL. A full comparison returns False.
    ''' </summary>
    Public Function Compare_Feature(ByRef VM_Feature As ViewModel_Feature) As Boolean
        Dim IsError As Boolean = False

        Try
            ' Every check below only sets flags, so this reset is what removes results from an
            ' earlier comparison.
            VM_Feature.VM_Status.Reset_ChangeStatus()

            ' Without program data there is nothing to compare, and the feature is reported as
            ' unchanged.
            If VM_Feature.PPFeature Is Nothing Then      'PPFeature gibt es nicht
                VM_Feature.VM_Status.IsChangeFeature = False
                IsError = False
                Exit Try
            End If

            Dim PPFeature = VM_Feature.PPFeature
            Dim VM_FeatureInPP = VM_Feature.VM_FeatureInPP

            ' Labels for the reason texts are taken from the feature's localization. The module
            ' strings are updated here because the dimension helpers read them.
            Dim MessElement = VM_Feature.Localize.Messelement
            sDimensionIsMissing = VM_Feature.Localize.MerkmalFehlt
            sDimensionAxisIsMissing = VM_Feature.Localize.MerkmalachseFehlt
            Dim sAxis As String = VM_Feature.Localize.Achse
            sDimension = VM_Feature.Localize.Merkmal

            ' A feature that exists only in the program returns True without any field comparison.
            If VM_Feature.IsFoundInPPButNotPresentInSOL = True Then              'aber noch nicht in der SOL-Datei vorhanden ist
                'Keine Fehlermeldung für Desktophandler-Kopfdaten
                IsError = True                                                                                               'Merkmal markieren in die SOL-Datei schreiben                
                Exit Try
            ElseIf Not VM_Feature.IsAlreadyPresentInPP AndAlso VM_Feature.VM_Status.IsChangeOn_ID = False Then               'nicht in der KopfPartProgramm (also nur in der SOL Datei drin ist)
                'das Merkmal ist im PP nicht dabei und hat sich nicht geändert sonst muss das Merkmal nicht behandelt werden.
                IsError = True                                                                                               'Merkmal markieren in die SOL-Datei schreiben
                Exit Try

            ElseIf VM_Feature.IXVIVANMessFeature.NummerischeDaten Is Nothing Then                                               'Daten haben sich im Template geändert
                IsError = True
                Exit Try
            End If

            ' An ID mismatch is recorded with the program ID as the reason. Compare_FeaturePPvsSOL
            ' uses this flag to decide on later comparisons.
            If Not String.Equals(VM_Feature.ID, PPFeature.ID) Then
                VM_Feature.VM_Status.IsChangeOn_ID = True
                VM_Feature.VM_Status.IsChangeOn_ID_Reason = PPFeature.ID
            End If

            Dim Diff As Double
            If VM_Feature.IXVIVANMessFeature.NummerischeDaten.Count > 0 Then
                ' The difference is rounded before the threshold test. A THEO X of 100.00096
                ' against a SOL X of 100.0 gives 0.00096, which rounds to 0.001 and is flagged
                ' under the default threshold with >=.
                Diff = Math.Round(Math.Abs(PPFeature.CenterTheo.X - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblX), 4)     'Abgleich  X WorkSpace/NC-Code
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_X = True
                    VM_Feature.VM_Status.IsChangeOn_X_Reason = MessElement & " THEO = " & String.Format("{0:0.000}", PPFeature.CenterTheo.X)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.CenterTheo.Y - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblY), 4)     'Y
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_Y = True
                    VM_Feature.VM_Status.IsChangeOn_Y_Reason = MessElement & " THEO = " & String.Format("{0:0.000}", PPFeature.CenterTheo.Y)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.CenterTheo.Z - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblZ), 4)     'Z
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_Z = True
                    VM_Feature.VM_Status.IsChangeOn_Z_Reason = MessElement & " THEO = " & String.Format("{0:0.000}", PPFeature.CenterTheo.Z)
                End If

                ' TARG is checked after THEO against the same SOL value and sets the same flag.
                ' When both differ, the reason text ends up showing the TARG value.
                Diff = Math.Round(Math.Abs(PPFeature.CenterTarg.X - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblX), 4)     'Abgleich  X WorkSpace/NC-Code
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_X = True
                    VM_Feature.VM_Status.IsChangeOn_X_Reason = MessElement & " TARG = " & String.Format("{0:0.000}", PPFeature.CenterTarg.X)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.CenterTarg.Y - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblY), 4)     'Y
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_Y = True
                    VM_Feature.VM_Status.IsChangeOn_Y_Reason = MessElement & " TARG = " & String.Format("{0:0.000}", PPFeature.CenterTarg.Y)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.CenterTarg.Z - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblZ), 4)     'Z
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_Z = True
                    VM_Feature.VM_Status.IsChangeOn_Z_Reason = MessElement & " TARG = " & String.Format("{0:0.000}", PPFeature.CenterTarg.Z)
                End If

                Select Case VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).strK
                    ' Only for this code is the diameter compared, against the SOL's W value,
                    ' using the coordinate threshold.
                    Case "K004"
                        Diff = Math.Round(Math.Abs(PPFeature.Durchmesser - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblW), 4)     'Diameter in Folge
                        If Diff >= TRESHCOORD Then                                                                                     'für Fläche
                            VM_Feature.VM_Status.IsChangeOn_Durchmesser = True
                            VM_Feature.VM_Status.IsChangeOn_Durchmesser_Reason = MessElement & " = " & String.Format("{0:0.000}", PPFeature.Durchmesser)
                        End If
                End Select

            End If

            ' The surface vector is compared only when the SOL has that record. Each component
            ' uses six-decimal rounding and the vector threshold.
            If VM_Feature.IXVIVANMessFeature.FolgeRekord.K111.Exist Then
                Diff = Math.Round(Math.Abs(PPFeature.SurfVector.I - VM_Feature.IXVIVANMessFeature.FolgeRekord.K111.I), 6)
                If Diff >= TRESHVECTOR Then
                    VM_Feature.VM_Status.IsChangeOn_I = True
                    VM_Feature.VM_Status.IsChangeOn_I_Reason = MessElement & " = " & String.Format("{0:0.000000}", PPFeature.SurfVector.I)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.SurfVector.J - VM_Feature.IXVIVANMessFeature.FolgeRekord.K111.J), 6)
                If Diff >= TRESHVECTOR Then
                    VM_Feature.VM_Status.IsChangeOn_J = True
                    VM_Feature.VM_Status.IsChangeOn_J_Reason = MessElement & " = " & String.Format("{0:0.000000}", PPFeature.SurfVector.J)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.SurfVector.K - VM_Feature.IXVIVANMessFeature.FolgeRekord.K111.K), 6)
                If Diff >= TRESHVECTOR Then
                    VM_Feature.VM_Status.IsChangeOn_K = True
                    VM_Feature.VM_Status.IsChangeOn_K_Reason = MessElement & " = " & String.Format("{0:0.000000}", PPFeature.SurfVector.K)
                End If
            End If

            Select Case VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).strK
                ' For this code the direction vector check is skipped and only a trace line is
                ' written. All other codes compare it when the record exists.
                Case "K044"
                    Trace.WriteLine("K044")
                Case Else
                    If VM_Feature.IXVIVANMessFeature.FolgeRekord.K112.Exist Then
                        Diff = Math.Round(Math.Abs(PPFeature.RichtungsVektor.I - VM_Feature.IXVIVANMessFeature.FolgeRekord.K112.I), 6)
                        If Diff >= TRESHVECTOR Then
                            VM_Feature.VM_Status.IsChangeOn_I1 = True
                            VM_Feature.VM_Status.IsChangeOn_I1_Reason = MessElement & " = " & String.Format("{0:0.000000}", PPFeature.RichtungsVektor.I)
                        End If

                        Diff = Math.Round(Math.Abs(PPFeature.RichtungsVektor.J - VM_Feature.IXVIVANMessFeature.FolgeRekord.K112.J), 6)
                        If Diff >= TRESHVECTOR Then
                            VM_Feature.VM_Status.IsChangeOn_J1 = True
                            VM_Feature.VM_Status.IsChangeOn_J1_Reason = MessElement & " = " & String.Format("{0:0.000000}", PPFeature.RichtungsVektor.J)
                        End If

                        Diff = Math.Round(Math.Abs(PPFeature.RichtungsVektor.K - VM_Feature.IXVIVANMessFeature.FolgeRekord.K112.K), 6)
                        If Diff >= TRESHVECTOR Then
                            VM_Feature.VM_Status.IsChangeOn_K1 = True
                            VM_Feature.VM_Status.IsChangeOn_K1_Reason = MessElement & " = " & String.Format("{0:0.000000}", PPFeature.RichtungsVektor.K)
                        End If
                    End If
            End Select

            ' Width and length are rounded to six decimals but compared against the coordinate
            ' threshold. A width difference of 0.0009 is not flagged under the default, while
            ' 0.0011 is.
            If VM_Feature.IXVIVANMessFeature.FolgeRekord.K102.Exist Then
                Diff = Math.Round(Math.Abs(PPFeature.Breite - VM_Feature.IXVIVANMessFeature.FolgeRekord.K102.dBreite), 6)
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_Breite = True
                    VM_Feature.VM_Status.IsChangeOn_Breite_Reason = MessElement & " = " & String.Format("{0:0.000}", PPFeature.Breite)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.Länge - VM_Feature.IXVIVANMessFeature.FolgeRekord.K102.dLänge), 6)
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_Länge = True
                    VM_Feature.VM_Status.IsChangeOn_Länge_Reason = MessElement & " = " & String.Format("{0:0.000}", PPFeature.Länge)
                End If
            End If

            Dim index = 0
            Dim CommentLine = String.Empty
            ' SOL comment lines are compared by position with the definition lines found in the
            ' program. A mismatch flags both the comment and the whole feature.
            For Each SOLComment In VM_Feature.SOLComments
                Dim Reason = VM_Feature.VM_Workspace.Localize.ToolTip.CommentlineIsMissingInPartProgramm

                ' When the program has fewer lines, CommentLine keeps the last line that was read,
                ' or stays empty if none was read. The remaining SOL lines are then compared
                ' against that value.
                If index < VM_Feature.SOLDefinitionInPP.Count Then
                    CommentLine = VM_Feature.SOLDefinitionInPP(index)
                End If

                If Not String.Equals(SOLComment.SOLDefinitionLine, CommentLine) Then
                    SOLComment.IsChangeOn_SOLDefinitionLine = True
                    SOLComment.IsChangeOn_SOLDefinitionLine_Reason = Reason
                    VM_Feature.VM_Status.IsChangeFeature = True
                End If
                index += 1
            Next

            '######################'
            Select Case VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).strK
                Case "K044"
                    'Verknüpfte Merkmale hinzufügen
                    If Not VM_Feature.IXVIVANMessFeature.ReferencedFeatures Is Nothing AndAlso VM_Feature.IXVIVANMessFeature.ReferencedFeatures.Count > 0 Then
                        ' Referenced feature IDs are compared by position. IndexOf returns the
                        ' first occurrence, so a repeated ID is always compared with the program
                        ' entry at its first position. The program list needs at least as many
                        ' entries as the SOL list.
                        For Each FeatID In VM_Feature.IXVIVANMessFeature.ReferencedFeatures
                            Dim index1 = VM_Feature.IXVIVANMessFeature.ReferencedFeatures.IndexOf(FeatID)
                            Dim refFeatureID = PPFeature.ReferencedFeatures(index1)
                            If Not String.Equals(FeatID, refFeatureID) Then
                                ' Only the first and second positions set status flags, with the
                                ' SOL ID as the reason. Mismatches at later positions are not
                                ' recorded.
                                Select Case index1 + 1
                                    Case 1
                                        VM_Feature.VM_Status.IsChangeOn_RefFeat1 = True                             'Fehlermeldung nur beim 1. FeatID
                                        VM_Feature.VM_Status.IsChangeOn_RefFeat1_Reason = FeatID
                                    Case 2
                                        VM_Feature.VM_Status.IsChangeOn_RefFeat2 = True
                                        VM_Feature.VM_Status.IsChangeOn_RefFeat2_Reason = FeatID
                                    Case Else
                                        'die CHangeStatus muss im Merkmal geschrieben werden. Es wird vom Merkmal ausgelesen was geändert worden ist.
                                        ' Const ist bis 2 Merkmale vorgegeben
                                End Select
                            End If
                        Next
                    End If
            End Select

            '######################'
            Dim AttributZuMesselement = VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).strK
            ' Takes four characters starting at zero-based index 3; the Contains checks below look
            ' for the letters X, Y and Z in them. The attribute must be at least seven characters
            ' long, otherwise Substring throws and the rest of this feature's comparison is
            ' skipped.
            Dim Achsen = VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).AttributZuMesselement.Substring(3, 4)
            'Achsen sind die 4 letzten Symbole der Meßelement.z.B. K001XYZP
            Dim K701_ToleranzOben = VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701
            Dim K701_ToleranzUnten = VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702
            Dim strDimension As String = String.Empty

            Dim strNominalValue As String = String.Empty
            Dim strNominalValueAxis As String = String.Empty

            ' Each dimension that the scan attached to this feature is checked. Distance and
            ' location dimensions are told apart with TryCast.
            For Each VM_Dimension In VM_FeatureInPP.VM_Dimensions
                Dim VM_DistanceDimension = TryCast(VM_Dimension, ViewModel_DistanceDimensionClass)
                '###########################################################################################################
                If Not VM_DistanceDimension Is Nothing Then          'Abstandsdimension
                    If VM_Dimension.IsChangeOn_Dimension = False Then
                        VM_DistanceDimension.IsChangeOn_Dimension = False
                    End If
                    Dim DistanceDimension = VM_DistanceDimension.DistanceDimension
                    DistanceDimension.IsNeedsUpdate = False

                    ' The program nominal of the distance is compared with the nominal held by the
                    ' view model. Unlike the center checks, this test uses strict greater-than, so
                    ' a difference of exactly 0.001 is not flagged here.
                    Dim NominalInPP As Double = DistanceDimension.DIMENSION_2D3D_DISTANCE.NOMINAL
                    Dim nominalInFeature As Double = VM_DistanceDimension.Nominal
                    Diff = Math.Round(Math.Abs(NominalInPP - nominalInFeature), 4)

                    If VM_Dimension.IsChangeOn_Dimension = False Then
                        If Diff > TRESHCOORD Then
                            ' Produces text such as "Nennwert =     25.000 Diff =      0.002",
                            ' with each number padded to IDIGS characters.
                            VM_Dimension.IsChangeOn_Dimension_Reason = "Nennwert = " & String.Format("{0:0.000}", NominalInPP).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", Diff).PadLeft(IDIGS)
                            VM_Dimension.IsChangeOn_Dimension = True
                            DistanceDimension.IsNeedsUpdate = True
                        End If
                    End If

                Else
                    '###########################################################################################################
                    Dim VM_LocationDimension = TryCast(VM_Dimension, ViewModel_LocationDimensionClass)

                    If Not VM_LocationDimension Is Nothing Then
                        ' The dimension's own change flag and update flag are cleared before this
                        ' comparison, so they reflect this run only.
                        VM_LocationDimension.IsChangeOn_Dimension = False

                        Dim LocationDimension = VM_LocationDimension.LocationDimension
                        LocationDimension.IsNeedsUpdate = False

                        ' A location dimension whose ID matches the internal dimension of the
                        ' program feature is treated as written together with the feature. Only
                        ' such dimensions have their tolerances checked.
                        If (Not PPFeature.InternalDimension Is Nothing) AndAlso String.Equals(LocationDimension.ID, PPFeature.InternalDimension.ID) Then
                            LocationDimension.IsWrittenWithFeature = True
                        End If

                        ' The SOL coordinates are converted into the dimension's coordinates, so
                        ' that they can be compared directly with the NOMINAL of each axis
                        ' command.
                        Dim nomsInPartKS As Common.Math.WAI.Point = LocationDimension.Get_NominalsInDimensionCoordinates(VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblX, VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblY, VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblZ)

                        'X
                        If Achsen.Contains("X") Then

                            ' The X checks run only when the axis letters contain X. A missing
                            ' dimension flags both X tolerances as missing.
                            If LocationDimension Is Nothing Then
                                VM_Feature.VM_Status.IsChangeOn_XAxis_OTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_XAxis_OTol = True

                                VM_Feature.VM_Status.IsChangeOn_XAxis_UTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_XAxis_UTol = True
                            ElseIf LocationDimension.DIMENSION_X_LOCATION Is Nothing Then
                                ' A missing axis command is reported only for dimensions written
                                ' with the feature. The start command's ID is added to the reason.
                                If LocationDimension.IsWrittenWithFeature Then
                                    VM_Feature.VM_Status.IsChangeOn_XAxis_OTol_Reason = sDimensionAxisIsMissing & " (" & LocationDimension.DIMENSION_START_LOCATION.ID & ")"
                                    VM_Feature.VM_Status.IsChangeOn_XAxis_OTol = True

                                    VM_Feature.VM_Status.IsChangeOn_XAxis_UTol_Reason = sDimensionAxisIsMissing & " (" & LocationDimension.DIMENSION_START_LOCATION.ID & ")"
                                    VM_Feature.VM_Status.IsChangeOn_XAxis_UTol = True
                                End If
                            Else
                                With LocationDimension
                                    ' If the nominal differs by more than the threshold, the X
                                    ' flag of the feature is set and its reason is replaced with
                                    ' the dimension text. This overrides any earlier THEO or TARG
                                    ' reason, and the dimension itself is also marked as changed.
                                    Dim DiffNominal = Math.Round(Math.Abs(.DIMENSION_X_LOCATION.NOMINAL - nomsInPartKS.X), 4)             'Nennwert
                                    If DiffNominal > TRESHCOORD Then
                                        VM_Feature.VM_Status.IsChangeOn_X_Reason = sDimension & " = " & String.Format("{0:0.000}", .DIMENSION_X_LOCATION.NOMINAL).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffNominal).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                        VM_Feature.VM_Status.IsChangeOn_X = True
                                        VM_Dimension.IsChangeOn_Dimension_Reason = "X = " & String.Format("{0:0.000}", .DIMENSION_X_LOCATION.NOMINAL).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffNominal).PadLeft(IDIGS)
                                        VM_Dimension.IsChangeOn_Dimension = True
                                    End If

                                    If LocationDimension.IsWrittenWithFeature Then
                                        ' The upper tolerance is compared directly with the Plus
                                        ' value of the axis command, using the tolerance
                                        ' threshold.
                                        Dim DiffOTol = Math.Round(Math.Abs(.DIMENSION_X_LOCATION.Plus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701.OTol_X), 4)  'oberen Toleranzwert
                                        If DiffOTol > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_XAxis_OTol_Reason = sDimension & " = " & String.Format("{0:0.000}", .DIMENSION_X_LOCATION.Plus).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffOTol).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                            VM_Feature.VM_Status.IsChangeOn_XAxis_OTol = True
                                        End If
                                        ' The lower tolerance is compared with the negated Minus
                                        ' value. A Minus of 0.2 matches a SOL lower tolerance of
                                        ' -0.2 (difference 0), while a SOL value of -0.25 gives
                                        ' 0.05 and is flagged.
                                        Dim DiffUTol = Math.Round(Math.Abs(-.DIMENSION_X_LOCATION.Minus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702.UTol_X), 4)  'unteren Toleranzwert
                                        If DiffUTol > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_XAxis_UTol_Reason = sDimension & " = " & String.Format("{0:0.000}", -.DIMENSION_X_LOCATION.Minus).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffUTol).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                            VM_Feature.VM_Status.IsChangeOn_XAxis_UTol = True
                                        End If
                                    End If
                                End With
                            End If
                        End If
                        '###########################################################################################################
                        'Y
                        If Achsen.Contains("Y") Then
                            ' The Y checks follow the same rules as X: they run only when Y is
                            ' among the axis letters, and tolerances are checked only for
                            ' dimensions written with the feature.
                            If LocationDimension Is Nothing Then
                                VM_Feature.VM_Status.IsChangeOn_YAxis_OTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_YAxis_OTol = True

                                VM_Feature.VM_Status.IsChangeOn_YAxis_UTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_YAxis_UTol = True
                            ElseIf LocationDimension.DIMENSION_Y_LOCATION Is Nothing Then
                                If LocationDimension.IsWrittenWithFeature Then
                                    VM_Feature.VM_Status.IsChangeOn_YAxis_OTol_Reason = sDimensionAxisIsMissing & " (" & LocationDimension.DIMENSION_START_LOCATION.ID & ")"
                                    VM_Feature.VM_Status.IsChangeOn_YAxis_OTol = True

                                    VM_Feature.VM_Status.IsChangeOn_YAxis_UTol_Reason = sDimensionAxisIsMissing & " (" & LocationDimension.DIMENSION_START_LOCATION.ID & ")"
                                    VM_Feature.VM_Status.IsChangeOn_YAxis_UTol = True
                                End If
                            Else
                                With LocationDimension
                                    ' Y nominal check. A difference above the threshold replaces
                                    ' the Y reason of the feature and marks the dimension as
                                    ' changed.
                                    Dim DiffNominal = Math.Round(Math.Abs(.DIMENSION_Y_LOCATION.NOMINAL - nomsInPartKS.Y), 4)             'Nennwert
                                    If DiffNominal > TRESHCOORD Then
                                        VM_Feature.VM_Status.IsChangeOn_Y_Reason = sDimension & " = " & String.Format("{0:0.000}", .DIMENSION_Y_LOCATION.NOMINAL).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffNominal).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                        VM_Feature.VM_Status.IsChangeOn_Y = True
                                        VM_Dimension.IsChangeOn_Dimension_Reason = "Y = " & String.Format("{0:0.000}", .DIMENSION_Y_LOCATION.NOMINAL).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffNominal).PadLeft(IDIGS)
                                        VM_Dimension.IsChangeOn_Dimension = True
                                    End If

                                    If LocationDimension.IsWrittenWithFeature Then
                                        Dim DiffOTol = Math.Round(Math.Abs(.DIMENSION_Y_LOCATION.Plus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701.OTol_Y), 4)  'oberen Toleranzwert
                                        If DiffOTol > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_YAxis_OTol_Reason = sDimension & " = " & String.Format("{0:0.000}", .DIMENSION_Y_LOCATION.Plus).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffOTol).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                            VM_Feature.VM_Status.IsChangeOn_YAxis_OTol = True
                                        End If
                                        ' Y lower tolerance. As for X, the Minus value is negated
                                        ' before it is compared with the signed SOL value.
                                        Dim DiffUTol = Math.Round(Math.Abs(-.DIMENSION_Y_LOCATION.Minus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702.UTol_Y), 4)  'unteren Toleranzwert
                                        If DiffUTol > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_YAxis_UTol_Reason = sDimension & " = " & String.Format("{0:0.000}", -.DIMENSION_Y_LOCATION.Minus).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffUTol).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                            VM_Feature.VM_Status.IsChangeOn_YAxis_UTol = True
                                        End If
                                    End If
                                End With
                            End If
                        End If
                        '###########################################################################################################
                        'Z
                        If Achsen.Contains("Z") Then
                            ' The Z checks repeat the X rules for the Z axis command and the Z
                            ' tolerances.
                            If LocationDimension Is Nothing Then
                                VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol = True

                                VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol = True
                            ElseIf LocationDimension.DIMENSION_Z_LOCATION Is Nothing Then
                                If LocationDimension.IsWrittenWithFeature Then
                                    VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol_Reason = sDimensionAxisIsMissing & " (" & LocationDimension.DIMENSION_START_LOCATION.ID & ")"
                                    VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol = True

                                    VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol_Reason = sDimensionAxisIsMissing & " (" & LocationDimension.DIMENSION_START_LOCATION.ID & ")"
                                    VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol = True
                                End If

                            Else
                                With LocationDimension
                                    ' Z nominal check. A difference above the threshold replaces
                                    ' the Z reason of the feature and marks the dimension as
                                    ' changed.
                                    Dim DiffNominal = Math.Round(Math.Abs(.DIMENSION_Z_LOCATION.NOMINAL - nomsInPartKS.Z), 4)             'Nennwert
                                    If DiffNominal > TRESHCOORD Then
                                        VM_Feature.VM_Status.IsChangeOn_Z_Reason = sDimension & " = " & String.Format("{0:0.000}", .DIMENSION_Z_LOCATION.NOMINAL).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffNominal).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                        VM_Feature.VM_Status.IsChangeOn_Z = True
                                        VM_Dimension.IsChangeOn_Dimension_Reason = "Z = " & String.Format("{0:0.000}", .DIMENSION_Z_LOCATION.NOMINAL).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffNominal).PadLeft(IDIGS)
                                        VM_Dimension.IsChangeOn_Dimension = True
                                    End If

                                    If LocationDimension.IsWrittenWithFeature Then
                                        Dim DiffOTol = Math.Round(Math.Abs(.DIMENSION_Z_LOCATION.Plus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701.OTol_Z), 4)  'oberen Toleranzwert
                                        If DiffOTol > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol_Reason = sDimension & " = " & String.Format("{0:0.000}", .DIMENSION_Z_LOCATION.Plus).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffOTol).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                            VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol = True
                                        End If
                                        ' Z lower tolerance. As for X, the Minus value is negated
                                        ' before it is compared with the signed SOL value.
                                        Dim DiffUTol = Math.Round(Math.Abs(-.DIMENSION_Z_LOCATION.Minus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702.UTol_Z), 4)  'unteren Toleranzwert
                                        If DiffUTol > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol_Reason = sDimension & " = " & String.Format("{0:0.000}", -.DIMENSION_Z_LOCATION.Minus).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffUTol).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                            VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol = True
                                        End If
                                    End If
                                End With
                            End If
                        End If
                        If LocationDimension.IsNeedsUpdate Then
                            LocationDimension.IsNeedsUpdate = True
                            VM_Feature.VM_Status.IsChangeFeature = True
                        End If

                        With VM_Feature.VM_Status

                            ' The test includes the coordinate flags set by the center checks
                            ' above. A THEO or TARG mismatch alone is therefore enough to mark
                            ' this dimension for update.
                            If .IsChangeOn_X OrElse .IsChangeOn_XAxis_OTol OrElse .IsChangeOn_XAxis_UTol _
                                OrElse .IsChangeOn_Y OrElse .IsChangeOn_YAxis_OTol OrElse .IsChangeOn_YAxis_UTol _
                                OrElse .IsChangeOn_Z OrElse .IsChangeOn_ZAxis_OTol OrElse .IsChangeOn_ZAxis_UTol Then

                                LocationDimension.IsNeedsUpdate = True
                            End If
                        End With
                    End If
                End If
            Next

            '###########################################################################################################
            '########################################################
            Dim LocationDimensions = PPFeature.LocationDimensions        'die Location aus dem Merkmal-Commands holen. Was für eine Markierung ist rausgeschrieben worden
            For Each LocationDimension In LocationDimensions

            Next

            ' IsChangeFeature is read right after Update_ChangeStatus has run.
            VM_Feature.VM_Status.Update_ChangeStatus()

            ' Features without changes lose their write mark. Changed features keep whatever mark
            ' they already had.
            If VM_Feature.VM_Status.IsChangeFeature = False Then
                VM_Feature.IsMarkedToWrite = False
            End If

        Catch ex As Exception
            ' The feature ID is added to the message, so that the user can see which feature
            ' stopped the comparison.
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & VM_Feature.ID, "Module_ChangeManagerCompare - Compare_Feature()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return IsError
    End Function

    ''' <summary>
    ''' Runs the same sequence of checks as Compare_Feature on the same feature. In the
    ''' Compare_FeaturePPvsSOL path it runs second, and because it resets the status first, its own
    ''' flags replace those of the earlier pass.
    ''' </summary>
    Public Function Compare_DistanceDimension(ByRef VM_Feature As ViewModel_Feature) As Boolean
        Dim IsError As Boolean = False

        Try
            ' This reset also clears flags that Compare_Feature set moments earlier for the same
            ' feature.
            VM_Feature.VM_Status.Reset_ChangeStatus()

            ' As in Compare_Feature, missing program data means no change is reported and the
            ' function returns False.
            If VM_Feature.PPFeature Is Nothing Then      'PPFeature gibt es nicht
                VM_Feature.VM_Status.IsChangeFeature = False
                IsError = False
                Exit Try
            End If

            Dim PPFeature = VM_Feature.PPFeature
            Dim VM_FeatureInPP = VM_Feature.VM_FeatureInPP

            Dim MessElement = VM_Feature.Localize.Messelement
            sDimensionIsMissing = VM_Feature.Localize.MerkmalFehlt
            sDimensionAxisIsMissing = VM_Feature.Localize.MerkmalachseFehlt
            Dim sAxis As String = VM_Feature.Localize.Achse
            sDimension = VM_Feature.Localize.Merkmal

            ' The same three early exits as Compare_Feature. Program-only, SOL-only-unchanged and
            ' no-numeric-data features return True without any comparison.
            If VM_Feature.IsFoundInPPButNotPresentInSOL = True Then              'aber noch nicht in der SOL-Datei vorhanden ist
                'Keine Fehlermeldung für Desktophandler-Kopfdaten
                IsError = True                                                                                               'Merkmal markieren in die SOL-Datei schreiben                
                Exit Try
            ElseIf Not VM_Feature.IsAlreadyPresentInPP AndAlso VM_Feature.VM_Status.IsChangeOn_ID = False Then               'nicht in der KopfPartProgramm (also nur in der SOL Datei drin ist)
                'das Merkmal ist im PP nicht dabei und hat sich nicht geändert sonst muss das Merkmal nicht behandelt werden.
                IsError = True                                                                                               'Merkmal markieren in die SOL-Datei schreiben
                Exit Try

            ElseIf VM_Feature.IXVIVANMessFeature.NummerischeDaten Is Nothing Then                                               'Daten haben sich im Template geändert
                IsError = True
                Exit Try
            End If

            ' The ID is checked again here, because the reset above cleared the flag that
            ' Compare_Feature may have set.
            If Not String.Equals(VM_Feature.ID, PPFeature.ID) Then
                VM_Feature.VM_Status.IsChangeOn_ID = True
                VM_Feature.VM_Status.IsChangeOn_ID_Reason = PPFeature.ID
            End If

            Dim Diff As Double
            If VM_Feature.IXVIVANMessFeature.NummerischeDaten.Count > 0 Then
                ' Center checks against THEO and then TARG, with four-decimal rounding and >= the
                ' coordinate threshold. A difference of 0.0010 is flagged and 0.0009 is not.
                Diff = Math.Round(Math.Abs(PPFeature.CenterTheo.X - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblX), 4)     'Abgleich  X WorkSpace/NC-Code
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_X = True
                    VM_Feature.VM_Status.IsChangeOn_X_Reason = MessElement & " THEO = " & String.Format("{0:0.000}", PPFeature.CenterTheo.X)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.CenterTheo.Y - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblY), 4)     'Y
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_Y = True
                    VM_Feature.VM_Status.IsChangeOn_Y_Reason = MessElement & " THEO = " & String.Format("{0:0.000}", PPFeature.CenterTheo.Y)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.CenterTheo.Z - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblZ), 4)     'Z
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_Z = True
                    VM_Feature.VM_Status.IsChangeOn_Z_Reason = MessElement & " THEO = " & String.Format("{0:0.000}", PPFeature.CenterTheo.Z)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.CenterTarg.X - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblX), 4)     'Abgleich  X WorkSpace/NC-Code
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_X = True
                    VM_Feature.VM_Status.IsChangeOn_X_Reason = MessElement & " TARG = " & String.Format("{0:0.000}", PPFeature.CenterTarg.X)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.CenterTarg.Y - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblY), 4)     'Y
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_Y = True
                    VM_Feature.VM_Status.IsChangeOn_Y_Reason = MessElement & " TARG = " & String.Format("{0:0.000}", PPFeature.CenterTarg.Y)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.CenterTarg.Z - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblZ), 4)     'Z
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_Z = True
                    VM_Feature.VM_Status.IsChangeOn_Z_Reason = MessElement & " TARG = " & String.Format("{0:0.000}", PPFeature.CenterTarg.Z)
                End If

                Select Case VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).strK
                    Case "K004"
                        Diff = Math.Round(Math.Abs(PPFeature.Durchmesser - VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblW), 4)     'Diameter in Folge
                        If Diff >= TRESHCOORD Then                                                                                     'für Fläche
                            VM_Feature.VM_Status.IsChangeOn_Durchmesser = True
                            VM_Feature.VM_Status.IsChangeOn_Durchmesser_Reason = MessElement & " = " & String.Format("{0:0.000}", PPFeature.Durchmesser)
                        End If
                End Select

            End If

            ' Surface vector components are compared at six decimals against the vector threshold,
            ' as in Compare_Feature.
            If VM_Feature.IXVIVANMessFeature.FolgeRekord.K111.Exist Then
                Diff = Math.Round(Math.Abs(PPFeature.SurfVector.I - VM_Feature.IXVIVANMessFeature.FolgeRekord.K111.I), 6)
                If Diff >= TRESHVECTOR Then
                    VM_Feature.VM_Status.IsChangeOn_I = True
                    VM_Feature.VM_Status.IsChangeOn_I_Reason = MessElement & " = " & String.Format("{0:0.000000}", PPFeature.SurfVector.I)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.SurfVector.J - VM_Feature.IXVIVANMessFeature.FolgeRekord.K111.J), 6)
                If Diff >= TRESHVECTOR Then
                    VM_Feature.VM_Status.IsChangeOn_J = True
                    VM_Feature.VM_Status.IsChangeOn_J_Reason = MessElement & " = " & String.Format("{0:0.000000}", PPFeature.SurfVector.J)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.SurfVector.K - VM_Feature.IXVIVANMessFeature.FolgeRekord.K111.K), 6)
                If Diff >= TRESHVECTOR Then
                    VM_Feature.VM_Status.IsChangeOn_K = True
                    VM_Feature.VM_Status.IsChangeOn_K_Reason = MessElement & " = " & String.Format("{0:0.000000}", PPFeature.SurfVector.K)
                End If
            End If

            ' The direction vector is skipped for the same code as in Compare_Feature; all other
            ' codes compare it when the SOL record exists.
            Select Case VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).strK
                Case "K044"
                    Trace.WriteLine("K044")
                Case Else
                    If VM_Feature.IXVIVANMessFeature.FolgeRekord.K112.Exist Then
                        Diff = Math.Round(Math.Abs(PPFeature.RichtungsVektor.I - VM_Feature.IXVIVANMessFeature.FolgeRekord.K112.I), 6)
                        If Diff >= TRESHVECTOR Then
                            VM_Feature.VM_Status.IsChangeOn_I1 = True
                            VM_Feature.VM_Status.IsChangeOn_I1_Reason = MessElement & " = " & String.Format("{0:0.000000}", PPFeature.RichtungsVektor.I)
                        End If

                        Diff = Math.Round(Math.Abs(PPFeature.RichtungsVektor.J - VM_Feature.IXVIVANMessFeature.FolgeRekord.K112.J), 6)
                        If Diff >= TRESHVECTOR Then
                            VM_Feature.VM_Status.IsChangeOn_J1 = True
                            VM_Feature.VM_Status.IsChangeOn_J1_Reason = MessElement & " = " & String.Format("{0:0.000000}", PPFeature.RichtungsVektor.J)
                        End If

                        Diff = Math.Round(Math.Abs(PPFeature.RichtungsVektor.K - VM_Feature.IXVIVANMessFeature.FolgeRekord.K112.K), 6)
                        If Diff >= TRESHVECTOR Then
                            VM_Feature.VM_Status.IsChangeOn_K1 = True
                            VM_Feature.VM_Status.IsChangeOn_K1_Reason = MessElement & " = " & String.Format("{0:0.000000}", PPFeature.RichtungsVektor.K)
                        End If
                    End If
            End Select

            ' Width and length are compared at six decimals against the coordinate threshold.
            If VM_Feature.IXVIVANMessFeature.FolgeRekord.K102.Exist Then
                Diff = Math.Round(Math.Abs(PPFeature.Breite - VM_Feature.IXVIVANMessFeature.FolgeRekord.K102.dBreite), 6)
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_Breite = True
                    VM_Feature.VM_Status.IsChangeOn_Breite_Reason = MessElement & " = " & String.Format("{0:0.000}", PPFeature.Breite)
                End If

                Diff = Math.Round(Math.Abs(PPFeature.Länge - VM_Feature.IXVIVANMessFeature.FolgeRekord.K102.dLänge), 6)
                If Diff >= TRESHCOORD Then
                    VM_Feature.VM_Status.IsChangeOn_Länge = True
                    VM_Feature.VM_Status.IsChangeOn_Länge_Reason = MessElement & " = " & String.Format("{0:0.000}", PPFeature.Länge)
                End If
            End If

            Dim index = 0
            Dim CommentLine = String.Empty
            ' Comment lines are compared by position. Once the program's lines run out, the last
            ' line read is reused for the remaining comparisons.
            For Each SOLComment In VM_Feature.SOLComments
                Dim Reason = VM_Feature.VM_Workspace.Localize.ToolTip.CommentlineIsMissingInPartProgramm

                If index < VM_Feature.SOLDefinitionInPP.Count Then
                    CommentLine = VM_Feature.SOLDefinitionInPP(index)
                End If

                If Not String.Equals(SOLComment.SOLDefinitionLine, CommentLine) Then
                    SOLComment.IsChangeOn_SOLDefinitionLine = True
                    SOLComment.IsChangeOn_SOLDefinitionLine_Reason = Reason
                    VM_Feature.VM_Status.IsChangeFeature = True
                End If
                index += 1
            Next

            '######################'
            Select Case VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).strK
                Case "K044"
                    'Verknüpfte Merkmale hinzufügen
                    If Not VM_Feature.IXVIVANMessFeature.ReferencedFeatures Is Nothing AndAlso VM_Feature.IXVIVANMessFeature.ReferencedFeatures.Count > 0 Then
                        ' Referenced features are compared by position, and only the first two
                        ' positions set flags.
                        For Each FeatID In VM_Feature.IXVIVANMessFeature.ReferencedFeatures
                            Dim index1 = VM_Feature.IXVIVANMessFeature.ReferencedFeatures.IndexOf(FeatID)
                            Dim refFeatureID = PPFeature.ReferencedFeatures(index1)
                            If Not String.Equals(FeatID, refFeatureID) Then
                                Select Case index1 + 1
                                    Case 1
                                        VM_Feature.VM_Status.IsChangeOn_RefFeat1 = True                             'Fehlermeldung nur beim 1. FeatID
                                        VM_Feature.VM_Status.IsChangeOn_RefFeat1_Reason = FeatID
                                    Case 2
                                        VM_Feature.VM_Status.IsChangeOn_RefFeat2 = True
                                        VM_Feature.VM_Status.IsChangeOn_RefFeat2_Reason = FeatID
                                    Case Else
                                        'die CHangeStatus muss im Merkmal geschrieben werden. Es wird vom Merkmal ausgelesen was geändert worden ist.
                                        ' Const ist bis 2 Merkmale vorgegeben
                                End Select
                            End If
                        Next
                    End If
            End Select

            '######################'
            Dim AttributZuMesselement = VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).strK
            ' The same four-character axis string as in Compare_Feature. An attribute shorter than
            ' seven characters throws and skips the rest of the comparison.
            Dim Achsen = VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).AttributZuMesselement.Substring(3, 4)
            'Achsen sind die 4 letzten Symbole der Meßelement.z.B. K001XYZP
            Dim K701_ToleranzOben = VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701
            Dim K701_ToleranzUnten = VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702
            Dim strDimension As String = String.Empty

            Dim strNominalValue As String = String.Empty
            Dim strNominalValueAxis As String = String.Empty

            ' Dimensions are checked again with freshly reset flags. The results of this pass are
            ' the ones left on the dimensions and on the feature.
            For Each VM_Dimension In VM_FeatureInPP.VM_Dimensions
                Dim VM_DistanceDimension = TryCast(VM_Dimension, ViewModel_DistanceDimensionClass)
                '###########################################################################################################
                If Not VM_DistanceDimension Is Nothing Then          'Abstandsdimension
                    If VM_Dimension.IsChangeOn_Dimension = False Then
                        VM_DistanceDimension.IsChangeOn_Dimension = False
                    End If
                    Dim DistanceDimension = VM_DistanceDimension.DistanceDimension
                    DistanceDimension.IsNeedsUpdate = False

                    ' Distance nominal check with strict greater-than against the coordinate
                    ' threshold.
                    Dim NominalInPP As Double = DistanceDimension.DIMENSION_2D3D_DISTANCE.NOMINAL
                    Dim nominalInFeature As Double = VM_DistanceDimension.Nominal
                    Diff = Math.Round(Math.Abs(NominalInPP - nominalInFeature), 4)

                    If VM_Dimension.IsChangeOn_Dimension = False Then
                        If Diff > TRESHCOORD Then
                            VM_Dimension.IsChangeOn_Dimension_Reason = "Nennwert = " & String.Format("{0:0.000}", NominalInPP).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", Diff).PadLeft(IDIGS)
                            VM_Dimension.IsChangeOn_Dimension = True
                            DistanceDimension.IsNeedsUpdate = True
                        End If
                    End If

                Else
                    '###########################################################################################################
                    Dim VM_LocationDimension = TryCast(VM_Dimension, ViewModel_LocationDimensionClass)

                    If Not VM_LocationDimension Is Nothing Then
                        VM_LocationDimension.IsChangeOn_Dimension = False

                        Dim LocationDimension = VM_LocationDimension.LocationDimension
                        LocationDimension.IsNeedsUpdate = False

                        ' The written-with-feature test is the same as in Compare_Feature. It
                        ' decides whether tolerances are compared and whether a missing axis is
                        ' reported.
                        If (Not PPFeature.InternalDimension Is Nothing) AndAlso String.Equals(LocationDimension.ID, PPFeature.InternalDimension.ID) Then
                            LocationDimension.IsWrittenWithFeature = True
                        End If

                        Dim nomsInPartKS As Common.Math.WAI.Point = LocationDimension.Get_NominalsInDimensionCoordinates(VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblX, VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblY, VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).dblZ)

                        'X
                        If Achsen.Contains("X") Then

                            If LocationDimension Is Nothing Then
                                VM_Feature.VM_Status.IsChangeOn_XAxis_OTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_XAxis_OTol = True

                                VM_Feature.VM_Status.IsChangeOn_XAxis_UTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_XAxis_UTol = True
                            ElseIf LocationDimension.DIMENSION_X_LOCATION Is Nothing Then
                                If LocationDimension.IsWrittenWithFeature Then
                                    VM_Feature.VM_Status.IsChangeOn_XAxis_OTol_Reason = sDimensionAxisIsMissing & " (" & LocationDimension.DIMENSION_START_LOCATION.ID & ")"
                                    VM_Feature.VM_Status.IsChangeOn_XAxis_OTol = True

                                    VM_Feature.VM_Status.IsChangeOn_XAxis_UTol_Reason = sDimensionAxisIsMissing & " (" & LocationDimension.DIMENSION_START_LOCATION.ID & ")"
                                    VM_Feature.VM_Status.IsChangeOn_XAxis_UTol = True
                                End If
                            Else
                                With LocationDimension
                                    ' The X nominal of the dimension is compared with the
                                    ' converted SOL X. A difference of 0.0016 is flagged, and the
                                    ' X reason of the feature becomes the dimension text with the
                                    ' start command's ID.
                                    Dim DiffNominal = Math.Round(Math.Abs(.DIMENSION_X_LOCATION.NOMINAL - nomsInPartKS.X), 4)             'Nennwert
                                    If DiffNominal > TRESHCOORD Then
                                        VM_Feature.VM_Status.IsChangeOn_X_Reason = sDimension & " = " & String.Format("{0:0.000}", .DIMENSION_X_LOCATION.NOMINAL).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffNominal).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                        VM_Feature.VM_Status.IsChangeOn_X = True
                                        VM_Dimension.IsChangeOn_Dimension_Reason = "X = " & String.Format("{0:0.000}", .DIMENSION_X_LOCATION.NOMINAL).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffNominal).PadLeft(IDIGS)
                                        VM_Dimension.IsChangeOn_Dimension = True
                                    End If

                                    If LocationDimension.IsWrittenWithFeature Then
                                        Dim DiffOTol = Math.Round(Math.Abs(.DIMENSION_X_LOCATION.Plus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701.OTol_X), 4)  'oberen Toleranzwert
                                        If DiffOTol > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_XAxis_OTol_Reason = sDimension & " = " & String.Format("{0:0.000}", .DIMENSION_X_LOCATION.Plus).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffOTol).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                            VM_Feature.VM_Status.IsChangeOn_XAxis_OTol = True
                                        End If
                                        ' The sign rule is the same as before: the Minus of the
                                        ' axis command is negated before it is compared with the
                                        ' signed lower tolerance from the SOL.
                                        Dim DiffUTol = Math.Round(Math.Abs(-.DIMENSION_X_LOCATION.Minus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702.UTol_X), 4)  'unteren Toleranzwert
                                        If DiffUTol > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_XAxis_UTol_Reason = sDimension & " = " & String.Format("{0:0.000}", -.DIMENSION_X_LOCATION.Minus).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffUTol).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                            VM_Feature.VM_Status.IsChangeOn_XAxis_UTol = True
                                        End If
                                    End If
                                End With
                            End If
                        End If
                        '###########################################################################################################
                        'Y
                        If Achsen.Contains("Y") Then
                            If LocationDimension Is Nothing Then
                                VM_Feature.VM_Status.IsChangeOn_YAxis_OTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_YAxis_OTol = True

                                VM_Feature.VM_Status.IsChangeOn_YAxis_UTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_YAxis_UTol = True
                            ElseIf LocationDimension.DIMENSION_Y_LOCATION Is Nothing Then
                                If LocationDimension.IsWrittenWithFeature Then
                                    VM_Feature.VM_Status.IsChangeOn_YAxis_OTol_Reason = sDimensionAxisIsMissing & " (" & LocationDimension.DIMENSION_START_LOCATION.ID & ")"
                                    VM_Feature.VM_Status.IsChangeOn_YAxis_OTol = True

                                    VM_Feature.VM_Status.IsChangeOn_YAxis_UTol_Reason = sDimensionAxisIsMissing & " (" & LocationDimension.DIMENSION_START_LOCATION.ID & ")"
                                    VM_Feature.VM_Status.IsChangeOn_YAxis_UTol = True
                                End If
                            Else
                                With LocationDimension
                                    ' Y nominal check, following the same rules as the X check
                                    ' above.
                                    Dim DiffNominal = Math.Round(Math.Abs(.DIMENSION_Y_LOCATION.NOMINAL - nomsInPartKS.Y), 4)             'Nennwert
                                    If DiffNominal > TRESHCOORD Then
                                        VM_Feature.VM_Status.IsChangeOn_Y_Reason = sDimension & " = " & String.Format("{0:0.000}", .DIMENSION_Y_LOCATION.NOMINAL).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffNominal).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                        VM_Feature.VM_Status.IsChangeOn_Y = True
                                        VM_Dimension.IsChangeOn_Dimension_Reason = "Y = " & String.Format("{0:0.000}", .DIMENSION_Y_LOCATION.NOMINAL).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffNominal).PadLeft(IDIGS)
                                        VM_Dimension.IsChangeOn_Dimension = True
                                    End If

                                    If LocationDimension.IsWrittenWithFeature Then
                                        Dim DiffOTol = Math.Round(Math.Abs(.DIMENSION_Y_LOCATION.Plus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701.OTol_Y), 4)  'oberen Toleranzwert
                                        If DiffOTol > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_YAxis_OTol_Reason = sDimension & " = " & String.Format("{0:0.000}", .DIMENSION_Y_LOCATION.Plus).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffOTol).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                            VM_Feature.VM_Status.IsChangeOn_YAxis_OTol = True
                                        End If
                                        Dim DiffUTol = Math.Round(Math.Abs(-.DIMENSION_Y_LOCATION.Minus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702.UTol_Y), 4)  'unteren Toleranzwert
                                        If DiffUTol > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_YAxis_UTol_Reason = sDimension & " = " & String.Format("{0:0.000}", -.DIMENSION_Y_LOCATION.Minus).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffUTol).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                            VM_Feature.VM_Status.IsChangeOn_YAxis_UTol = True
                                        End If
                                    End If
                                End With
                            End If
                        End If
                        '###########################################################################################################
                        'Z
                        If Achsen.Contains("Z") Then
                            If LocationDimension Is Nothing Then
                                VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol = True

                                VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol = True
                            ElseIf LocationDimension.DIMENSION_Z_LOCATION Is Nothing Then
                                If LocationDimension.IsWrittenWithFeature Then
                                    VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol_Reason = sDimensionAxisIsMissing & " (" & LocationDimension.DIMENSION_START_LOCATION.ID & ")"
                                    VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol = True

                                    VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol_Reason = sDimensionAxisIsMissing & " (" & LocationDimension.DIMENSION_START_LOCATION.ID & ")"
                                    VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol = True
                                End If

                            Else
                                With LocationDimension
                                    ' Z nominal check, following the same rules as the X check
                                    ' above.
                                    Dim DiffNominal = Math.Round(Math.Abs(.DIMENSION_Z_LOCATION.NOMINAL - nomsInPartKS.Z), 4)             'Nennwert
                                    If DiffNominal > TRESHCOORD Then
                                        VM_Feature.VM_Status.IsChangeOn_Z_Reason = sDimension & " = " & String.Format("{0:0.000}", .DIMENSION_Z_LOCATION.NOMINAL).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffNominal).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                        VM_Feature.VM_Status.IsChangeOn_Z = True
                                        VM_Dimension.IsChangeOn_Dimension_Reason = "Z = " & String.Format("{0:0.000}", .DIMENSION_Z_LOCATION.NOMINAL).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffNominal).PadLeft(IDIGS)
                                        VM_Dimension.IsChangeOn_Dimension = True
                                    End If

                                    If LocationDimension.IsWrittenWithFeature Then
                                        Dim DiffOTol = Math.Round(Math.Abs(.DIMENSION_Z_LOCATION.Plus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701.OTol_Z), 4)  'oberen Toleranzwert
                                        If DiffOTol > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol_Reason = sDimension & " = " & String.Format("{0:0.000}", .DIMENSION_Z_LOCATION.Plus).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffOTol).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                            VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol = True
                                        End If
                                        Dim DiffUTol = Math.Round(Math.Abs(-.DIMENSION_Z_LOCATION.Minus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702.UTol_Z), 4)  'unteren Toleranzwert
                                        If DiffUTol > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol_Reason = sDimension & " = " & String.Format("{0:0.000}", -.DIMENSION_Z_LOCATION.Minus).PadLeft(IDIGS) & " Diff = " & String.Format("{0:0.000}", DiffUTol).PadLeft(IDIGS) & " (" & .DIMENSION_START_LOCATION.ID & ")"
                                            VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol = True
                                        End If
                                    End If
                                End With
                            End If
                        End If
                        If LocationDimension.IsNeedsUpdate Then
                            LocationDimension.IsNeedsUpdate = True
                            VM_Feature.VM_Status.IsChangeFeature = True
                        End If

                        With VM_Feature.VM_Status

                            ' Any X, Y or Z flag on the feature, including one from the center
                            ' checks, marks this location dimension for update.
                            If .IsChangeOn_X OrElse .IsChangeOn_XAxis_OTol OrElse .IsChangeOn_XAxis_UTol _
                                OrElse .IsChangeOn_Y OrElse .IsChangeOn_YAxis_OTol OrElse .IsChangeOn_YAxis_UTol _
                                OrElse .IsChangeOn_Z OrElse .IsChangeOn_ZAxis_OTol OrElse .IsChangeOn_ZAxis_UTol Then

                                LocationDimension.IsNeedsUpdate = True
                            End If
                        End With
                    End If
                End If
            Next

            '###########################################################################################################

            VM_Feature.VM_Status.Update_ChangeStatus()

            ' The write mark is removed when this final pass finds no change.
            If VM_Feature.VM_Status.IsChangeFeature = False Then
                VM_Feature.IsMarkedToWrite = False
            End If

        Catch ex As Exception
            ' The feature ID is included so that the user can see which feature stopped the
            ' comparison.
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & VM_Feature.ID, "Module_ChangeManagerCompare - Compare_DistanceDimension()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return IsError
    End Function

#End Region

    ''' <summary>
    ''' Module-wide scratch flag. Compare_DimensionAxis copies the chosen axis's coordinate flag
    ''' from the feature status into it.
    ''' </summary>
    Public Property IsChangeOn_Axis As Boolean = False               'Achse hat sich geändert


    ''' <summary>
    ''' Compares one axis of a location dimension with the SOL values. The axis command, the current
    ''' status flags, the tolerances and the converted nominal are chosen by the axis letter, and
    ''' the work is then handed to the nominal and tolerance helpers.
    ''' </summary>
    Private Function Compare_DimensionAxis(ByRef Dimension As LocationDimensionClass, AxisLetter As String, VM_Feature As ViewModel_Feature, NomsInPartKS As Common.Math.WAI.Point) As Boolean

        Dim IsError As Boolean = False

        Try
            Dim i_K701_ToleranzOben = VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701
            Dim i_K701_ToleranzUnten = VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702
            Dim IsChangeOn_Axis_Reason As String = String.Empty

            Dim IsChangeOn_Axis_OTol As Boolean = False
            Dim IsChangeOn_Axis_UTol As Boolean = False

            Dim IsChangeOn_Axis_OTol_Reason As String = String.Empty
            Dim IsChangeOn_Axis_UTol_Reason As String = String.Empty


            Dim OTol As Double
            Dim UTol As Double
            Dim Nominal As Double

            Dim DimensionComamnd As PCDLRN.DimensionCmd = Nothing
            'das Dimensionskommando im Merkmal braucht es für das Update
            ' x,y,z rausholen
            Select Case AxisLetter
                ' For X, the X axis command, the X status flags with their reasons, the X
                ' tolerances and the converted X nominal are selected.
                Case "X"
                    DimensionComamnd = Dimension.DIMENSION_X_LOCATION

                    IsChangeOn_Axis = VM_Feature.VM_Status.IsChangeOn_X
                    IsChangeOn_Axis_OTol = VM_Feature.VM_Status.IsChangeOn_XAxis_OTol
                    IsChangeOn_Axis_UTol = VM_Feature.VM_Status.IsChangeOn_XAxis_UTol
                    IsChangeOn_Axis_Reason = VM_Feature.VM_Status.IsChangeOn_X_Reason
                    IsChangeOn_Axis_OTol_Reason = VM_Feature.VM_Status.IsChangeOn_XAxis_OTol_Reason
                    IsChangeOn_Axis_UTol_Reason = VM_Feature.VM_Status.IsChangeOn_XAxis_UTol_Reason

                    OTol = i_K701_ToleranzOben.OTol_X
                    UTol = i_K701_ToleranzUnten.UTol_X
                    Nominal = NomsInPartKS.X

                ' For Y, the same selection is made with the Y members.
                Case "Y"
                    DimensionComamnd = Dimension.DIMENSION_Y_LOCATION

                    IsChangeOn_Axis = VM_Feature.VM_Status.IsChangeOn_Y
                    IsChangeOn_Axis_OTol = VM_Feature.VM_Status.IsChangeOn_YAxis_OTol
                    IsChangeOn_Axis_UTol = VM_Feature.VM_Status.IsChangeOn_YAxis_UTol
                    IsChangeOn_Axis_Reason = VM_Feature.VM_Status.IsChangeOn_Y_Reason
                    IsChangeOn_Axis_OTol_Reason = VM_Feature.VM_Status.IsChangeOn_YAxis_OTol_Reason
                    IsChangeOn_Axis_UTol_Reason = VM_Feature.VM_Status.IsChangeOn_YAxis_UTol_Reason

                    OTol = i_K701_ToleranzOben.OTol_Y
                    UTol = i_K701_ToleranzUnten.UTol_Y
                    Nominal = NomsInPartKS.Y

                ' For Z, the same selection is made with the Z members.
                Case "Z"
                    DimensionComamnd = Dimension.DIMENSION_Z_LOCATION

                    IsChangeOn_Axis = VM_Feature.VM_Status.IsChangeOn_Z
                    IsChangeOn_Axis_OTol = VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol
                    IsChangeOn_Axis_UTol = VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol
                    IsChangeOn_Axis_Reason = VM_Feature.VM_Status.IsChangeOn_Z_Reason
                    IsChangeOn_Axis_OTol_Reason = VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol_Reason
                    IsChangeOn_Axis_UTol_Reason = VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol_Reason

                    OTol = i_K701_ToleranzOben.OTol_Z
                    UTol = i_K701_ToleranzUnten.UTol_Z
                    Nominal = NomsInPartKS.Z

                ' Any other letter shows a message. DimensionComamnd stays Nothing and the numeric
                ' values stay 0.
                Case Else
                    MessageBox.Show("Not yet supported : " & AxisLetter, "Module_ChangeManagerCompare - Compare_DimensionAxis()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Select

            ' A missing dimension or axis command sets both tolerance flags with the matching
            ' missing-text label.
            If Dimension Is Nothing Then
                IsChangeOn_Axis_OTol_Reason = sDimensionIsMissing
                IsChangeOn_Axis_OTol = True

                IsChangeOn_Axis_UTol_Reason = sDimensionIsMissing
                IsChangeOn_Axis_UTol = True

            ElseIf DimensionComamnd Is Nothing Then
                IsChangeOn_Axis_OTol_Reason = sDimensionAxisIsMissing
                IsChangeOn_Axis_OTol = True

                IsChangeOn_Axis_UTol_Reason = sDimensionAxisIsMissing
                IsChangeOn_Axis_UTol = True
            End If

            ' The nominal is always compared. Tolerances are compared only when the dimension is
            ' written together with the feature.
            Compare_DimensionNominals(DimensionComamnd, Nominal, IsChangeOn_Axis_Reason, IsChangeOn_Axis, Dimension.ID)
            If Dimension.IsWrittenWithFeature Then
                Compare_DimensionTolerances(DimensionComamnd, OTol, UTol, IsChangeOn_Axis_OTol_Reason, IsChangeOn_Axis_OTol, IsChangeOn_Axis_UTol_Reason, IsChangeOn_Axis_UTol, Dimension.ID)
            End If

            With VM_Feature.VM_Status
                ' The update decision is based on the flags on the feature status, across all
                ' three axes.
                If .IsChangeOn_X OrElse .IsChangeOn_XAxis_OTol OrElse .IsChangeOn_XAxis_UTol _
                            OrElse .IsChangeOn_Y OrElse .IsChangeOn_YAxis_OTol OrElse .IsChangeOn_YAxis_UTol _
                            OrElse .IsChangeOn_Z OrElse .IsChangeOn_ZAxis_OTol OrElse .IsChangeOn_ZAxis_UTol Then

                    Dimension.IsNeedsUpdate = True
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerCompare - Compare_DimensionAxis()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return IsError
    End Function


    ''' <summary>
    ''' Compares the NOMINAL of an axis command with a SOL nominal, rounded to four decimals, using
    ''' strict greater-than against the coordinate threshold. NOMINAL 12.3456 against 12.3440 gives
    ''' 0.0016. That is flagged, and the reason reads "&lt;label&gt; = 12.346 (&lt;dimension
    ''' ID&gt;)".
    ''' </summary>
    Private Function Compare_DimensionNominals(DimensionComamnd As PCDLRN.DimensionCmd, Nominal As Double, IsChangeOn_Axis_Reason As String, IsChangeOn_Axis As Boolean, DimensionID As String) As Boolean

        Dim IsError As Boolean = False

        Try
            With DimensionComamnd
                Dim DiffNominal = Math.Round(Math.Abs(.NOMINAL - Nominal), 4)             'Nennwert
                If DiffNominal > TRESHCOORD Then
                    IsChangeOn_Axis_Reason = String.Concat(sDimension, " = ", String.Format("{0:0.000}", .NOMINAL), " (", DimensionID, ")")
                    IsChangeOn_Axis = True
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerCompare - Compare_DimensionNominals()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return IsError
    End Function
    ''' <summary>
    ''' Compares Plus with the upper tolerance and the negated Minus with the lower tolerance, each
    ''' rounded to four decimals, using strict greater-than against the tolerance threshold. Plus
    ''' 0.1 with OTol 0.1, and Minus 0.1 with UTol -0.1, both give 0 and are not flagged.
    ''' </summary>
    Private Function Compare_DimensionTolerances(DimensionComamnd As PCDLRN.DimensionCmd, OTol As Double, UTol As Double, IsChangeOn_Axis_OTol_Reason As String, IsChangeOn_Axis_OTol As Boolean, IsChangeOn_Axis_UTol_Reason As String, IsChangeOn_Axis_UTol As Boolean, DimensionID As String) As Boolean

        Dim IsError As Boolean = False

        Try
            With DimensionComamnd
                Dim DiffOTol = Math.Round(Math.Abs(.Plus - OTol), 4)  'oberen Toleranzwert
                If DiffOTol > TRESHTOLERANZEN Then
                    IsChangeOn_Axis_OTol_Reason = String.Concat(sDimension, " = ", String.Format("{0:0.000}", .Plus), " (", DimensionID, ")")
                    IsChangeOn_Axis_OTol = True
                End If
                ' The sign is flipped so that a Minus stored as a positive size lines up with a
                ' SOL lower tolerance stored as a negative value.
                Dim DiffUTol = Math.Round(Math.Abs(-.Minus - UTol), 4)  'unteren Toleranzwert
                If DiffUTol > TRESHTOLERANZEN Then
                    IsChangeOn_Axis_UTol_Reason = String.Concat(sDimension, " = ", String.Format("{0:0.000}", -DimensionComamnd.Minus), " (", DimensionID, ")")
                    IsChangeOn_Axis_UTol = True
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerCompare - Compare_DimensionTolerances()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return IsError
    End Function
#End Region


    ''' <summary>
    ''' Copies the user's three threshold strings into the module thresholds and writes each value
    ''' back in normalized form. The function returns True when it gets through, and False only if
    ''' something outside the three inner blocks fails.
    ''' </summary>
    Private Function VerifyThresholdsAndResetIfNeeded() As Boolean
        Dim IsError As Boolean = False
        Try
            If Not i_VM_Settings Is Nothing Then
                Try
                    ' CDbl parses with the current culture. A nonzero value is used as its
                    ' absolute value: "-0.002" becomes 0.002. A zero value keeps the previous
                    ' threshold.
                    If Math.Abs(CDbl(i_VM_IXVIVANMessProperties.Treshold_XYZ)) <> 0 Then
                        TRESHCOORD = Math.Abs(CDbl(i_VM_IXVIVANMessProperties.Treshold_XYZ))
                    End If
                    ' The setting is rewritten with up to ten decimals and no trailing zeros. The
                    ' value 0.002 is shown as "0.002", and 0.00001 as "0.00001".
                    i_VM_IXVIVANMessProperties.Treshold_XYZ = TRESHCOORD.ToString("0.##########")
                Catch ex As Exception
                    'fehler e1 aus v1 beim einlesen der Schwellenwerte -- XYZ
                    i_VM_IXVIVANMessProperties.Treshold_XYZ = TRESHCOORD.ToString("0.##########")
                End Try
                Try
                    ' The vector threshold follows the same rules: a nonzero absolute value
                    ' replaces it, and text that does not parse is overwritten with the current
                    ' value.
                    If Math.Abs(CDbl(i_VM_IXVIVANMessProperties.Treshold_IJK)) <> 0 Then
                        TRESHVECTOR = Math.Abs(CDbl(i_VM_IXVIVANMessProperties.Treshold_IJK))
                    End If
                    i_VM_IXVIVANMessProperties.Treshold_IJK = TRESHVECTOR.ToString("0.##########")
                Catch ex As Exception
                    'fehler e1 aus v1 beim einlesen der Schwellenwerte -- vektor
                    i_VM_IXVIVANMessProperties.Treshold_IJK = TRESHVECTOR.ToString("0.##########")
                End Try
                Try
                    ' The tolerance threshold follows the same rules. A zero value, or text that
                    ' does not parse, leaves TRESHTOLERANZEN as it was and writes it back into the
                    ' setting.
                    If Math.Abs(CDbl(i_VM_IXVIVANMessProperties.Treshold_TOL)) <> 0 Then
                        TRESHTOLERANZEN = Math.Abs(CDbl(i_VM_IXVIVANMessProperties.Treshold_TOL))
                    End If
                    i_VM_IXVIVANMessProperties.Treshold_TOL = TRESHTOLERANZEN.ToString("0.##########")
                Catch ex As Exception
                    'fehler e1 aus v1 beim einlesen der Schwellenwerte -- Toleranzen
                    i_VM_IXVIVANMessProperties.Treshold_TOL = TRESHTOLERANZEN.ToString("0.##########")
                End Try
            End If
            ' Reached even when the settings object is missing. In that case the thresholds keep
            ' their current values.
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerCompare - VerifyThresholdsAndResetIfNeeded()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return IsError
    End Function

End Module
