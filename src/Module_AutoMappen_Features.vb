' Maps features that exist only in the part program to SOL features on a BackgroundWorker. It
' matches first by Messpunkt number and, when no number matches, by coordinate distance against a
' threshold from the settings. FeaturesMappen_FromBackgroundWorker stores the workspace and main
' window view models in module fields, wires the three worker handlers and starts the run, and the
' handlers then read those fields rather than their arguments. DoWork clears the map selection and
' reports one progress step per feature, and ProgressChanged mirrors each step into the status
' bar. RunWorkerCompleted hides the progress elements, shows PCD again and restores the saved
' selection.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Input
Imports PCDLRN
Imports Xceed.Wpf.Toolkit

Module Module_AutoMappen_Features

    ''' <summary>
    ''' Start time of the current run, set just before the worker starts.
    ''' </summary>
    Private i_Date1 As DateTime
    ''' <summary>
    ''' Worker of the latest run, kept so a new call can see whether it is still busy; DoWork also
    ''' reports progress through it.
    ''' </summary>
    Private i_AsyncWorker As BackgroundWorker
    ''' <summary>
    ''' Set by FeaturesMappen_FromBackgroundWorker on each start; all three handlers depend on these
    ''' being set before the worker runs.
    ''' </summary>
    Private i_VM_Workspace As GalraTix.ViewModel.ViewModel_Workspace
    Private i_VM_MainWindow As GalraTix.ViewModel.ViewModel_MainWindow
    ''' <summary>
    ''' Map-structure selection saved by DoWork before clearing it and written back in
    ''' RunWorkerCompleted; -1 means no selection.
    ''' </summary>
    Private i_SelectedIndex As Integer = -1

    ''' <summary>
    ''' Starts a mapping run and returns without waiting. Nothing starts when PCD or its active part
    ''' program is missing, and any exception during setup is shown in a message box.
    ''' </summary>
    Public Function FeaturesMappen_FromBackgroundWorker(ByRef VM_Workspace As GalraTix.ViewModel.ViewModel_Workspace) As GalraTix.IXVIVANMessData.IXVIVANMessElements


        Try

            ' A call while a run is still going does nothing, so that run's module fields are not
            ' overwritten.
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then
                Exit Function
            End If

            ' A fresh worker per run, so the handlers attached to the previous worker do not fire
            ' for this one.
            i_AsyncWorker = New BackgroundWorker
            i_VM_Workspace = VM_Workspace
            i_VM_MainWindow = VM_Workspace.VM_MainWindow

            If i_VM_Workspace.VM_PCD.PCD IsNot Nothing AndAlso i_VM_Workspace.VM_PCD.PCD.ActivePartProgram IsNot Nothing Then

                ' When the settings say PCD should stay hidden, it is hidden for the run;
                ' RunWorkerCompleted makes it visible again in every case.
                If Not VM_Workspace.VM_Settings.IsPCDVisible Then
                    If i_VM_Workspace.VM_PCD.PCD IsNot Nothing Then
                        i_VM_Workspace.VM_PCD.PCD.Visible = False
                    End If
                End If

                ' Handlers are attached before RunWorkerAsync, so no event of the run is missed.
                AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_FeaturesMappenByPunktnummer
                AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_FeaturesMappenByPunktnummer
                AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_FeaturesMappenByPunktnummer

                ' Needed for ReportProgress in DoWork; without it that call throws
                ' InvalidOperationException.
                i_AsyncWorker.WorkerReportsProgress = True

                If i_AsyncWorker.IsBusy = True Then
                    i_AsyncWorker.CancelAsync()
                    Exit Function
                End If

                i_Date1 = DateTime.Now

                ' These status bar elements are collapsed again in the Finally block of
                ' RunWorkerCompleted.
                With i_VM_MainWindow.VM_StatusBar
                    .Timer.Visibility = Visibility.Visible
                    .ProgressBar.Visibility = Visibility.Visible
                    .Progress.Visibility = Visibility.Visible
                End With

                ' The workspace is passed as the argument, but DoWork reads the module fields
                ' instead of e.Argument.
                i_AsyncWorker.RunWorkerAsync(VM_Workspace)

            End If

        Catch ex As Exception

            System.Windows.MessageBox.Show(ex.Message, "FeaturesMappen_FromBackgroundWorker()", MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

    End Function

    ''' <summary>
    ''' Runs on the worker thread. For each PP-only feature it resets the mapping state and chooses
    ''' one of three cases by how many SOL features share its Messpunkt number. Exceptions are
    ''' caught and shown here, so RunWorkerCompleted does not receive them in e.Error.
    ''' </summary>
    Public Sub bwAsync_DoWork_FeaturesMappenByPunktnummer(sender As Object, e As System.ComponentModel.DoWorkEventArgs)

        Try

            ' Selection is saved and cleared for the run; RunWorkerCompleted restores it.
            i_SelectedIndex = i_VM_Workspace.VM_MapStructure.SelectedIndex
            i_VM_Workspace.VM_MapStructure.SelectedIndex = -1

            Dim CV_FeaturesOnlyInPP As ListCollectionView = i_VM_Workspace.VM_MapStructure.CollectionView_FeaturesOnlyInPP
            Dim CV_MarkedMappedFeatures As ListCollectionView = i_VM_Workspace.VM_MapStructure.CollectionView_MarkedMappedFeatures

            Dim StatusBarInfo As New Common.BasisKlassen.ClsStatusBarInfo
            ' Progress runs from 1 up to the number of features, so the bar maximum is that count,
            ' not 100.
            StatusBarInfo.PGBMaximum = CV_FeaturesOnlyInPP.Count

            Dim d_counter As Integer = 0

            For Each VM_Feature As GalraTix.ViewModel.ViewModel_Feature In CV_FeaturesOnlyInPP

                d_counter += 1
                StatusBarInfo.Message = "Map feature by Messpunkt number for " & VM_Feature.ID & "..."

                ' The counter is reported, not a percentage: with 10 features the third one
                ' reports 3.
                i_AsyncWorker.ReportProgress(d_counter, StatusBarInfo)

                ' The flags are reset so that a repeated run does not keep marks from a previous
                ' run. The mark goes first, while IsMappedFully still lets it leave the counter.
                VM_Feature.IsMarkedForMapping = False
                VM_Feature.IsMappedFully = False
                VM_Feature.IsMappedByKoordinaten = False
                VM_Feature.IsMappedByPunktnummer = False

                'Selektiere mappbare Features mit Reset und Abgleich der SOL-Infos

                VM_Feature.MappenCase = GalraTix.ViewModel.ENUM_MAPPEN.UNMAPPED
                ' Each feature is given the workspace's current SOL number, region and area lists.
                VM_Feature.SNRListToMap = i_VM_Workspace.VM_MapStructure.SNRListSOL
                VM_Feature.RegionListToMap = i_VM_Workspace.VM_MapStructure.RegionListSOL
                VM_Feature.BereichListToMap = i_VM_Workspace.VM_MapStructure.BereichListSOL

                ' The same threshold serves the multiple-number and coordinate cases; a single
                ' number match is never compared against it.
                Dim treshold As Double = i_VM_Workspace.VM_Settings.IXVIVANMessPropertiesPresenter.Treshold_Mappen

                'Finde SOL-Elemente nach Punktnummer
                VM_Feature.VM_FeaturesToMap = i_VM_Workspace.VM_MapStructure.Find_FeatureInSOL_ByPunktnummer(VM_Feature, VM_Feature.Messpunkt_PP)


                ' Several SOL features share the number, so the closest one is taken only within
                ' the threshold. With a threshold of 0.5, a closest candidate at 0.4 is mapped,
                ' while one at 0.6 leaves the feature unmapped but still MULTIPLE_POINTID.
                If VM_Feature.VM_FeaturesToMap.Count > 1 Then

                    VM_Feature.MappenCase = GalraTix.ViewModel.ENUM_MAPPEN.MULTIPLE_POINTID
                    VM_Feature.IsMappedFully = False
                    VM_Feature.VM_MappedFeature = Nothing

                    If VM_Feature.VM_FeaturesToMap.VM_ClosestFeature.Distance <= treshold Then

                        VM_Feature.VM_MappedFeature = VM_Feature.VM_FeaturesToMap.VM_ClosestFeature 'Needs to be designated first ...
                        VM_Feature.IsMappedFully = True
                        VM_Feature.IsMarkedForMapping = True
                        ' The distance is shown with one decimal, for example 0.437 becomes 0.4.
                        VM_Feature.MappedBy = i_VM_Workspace.Localize.ToolTip.MappedByCoordinates & " " & String.Format("{0:0.0}", VM_Feature.VM_MappedFeature.Distance)

                    End If

                ElseIf VM_Feature.VM_FeaturesToMap.Count = 0 Then
                    'Suche das am nächsten liegende Element in der SOL-Liste

                    VM_Feature.VM_MappedFeature = i_VM_Workspace.VM_MapStructure.Find_ClosestFeatureInSOL_ByKoordinaten(VM_Feature)

                    ' With no number match, the closest SOL feature by coordinates is accepted
                    ' only within the threshold. When accepted, it is added to the empty candidate
                    ' list and set as its closest entry, so VM_FeaturesToMap then holds exactly
                    ' that feature.
                    If VM_Feature.VM_MappedFeature.Distance <= treshold Then

                        VM_Feature.IsMappedByKoordinaten = True
                        VM_Feature.MappenCase = GalraTix.ViewModel.ENUM_MAPPEN.UNIQUE_COORDINATE
                        VM_Feature.VM_MappedFeature.IsUseForMappingAlready = True
                        VM_Feature.IsMappedFully = True
                        VM_Feature.IsMarkedForMapping = True
                        VM_Feature.MappedBy = i_VM_Workspace.Localize.ToolTip.MappedByCoordinates & " " & String.Format("{0:0.0}", VM_Feature.VM_MappedFeature.Distance)
                        VM_Feature.VM_FeaturesToMap.Add(VM_Feature.VM_MappedFeature)
                        VM_Feature.VM_FeaturesToMap.VM_ClosestFeature = VM_Feature.VM_MappedFeature

                    Else
                        ' Outside the threshold the feature keeps MappenCase UNMAPPED and has no
                        ' mapped feature.
                        VM_Feature.VM_MappedFeature = Nothing

                    End If

                ElseIf VM_Feature.VM_FeaturesToMap.Count = 1 Then

                    'Einmaliger Treffer wird automatisch als passend angesehen!
                    VM_Feature.VM_MappedFeature = New GalraTix.ViewModel.ViewModel_FeatureToMap(VM_Feature, VM_Feature.VM_FeaturesToMap.VM_ClosestFeature.VM_Feature, VM_Feature.VM_FeaturesToMap.VM_ClosestFeature.Distance)
                    ' A single number match is mapped regardless of distance. The new
                    ' ViewModel_FeatureToMap is built from the candidate's feature and distance,
                    ' and that new object, not the candidate, is flagged as used.
                    VM_Feature.VM_MappedFeature.IsUseForMappingAlready = True
                    VM_Feature.MappenCase = GalraTix.ViewModel.ENUM_MAPPEN.UNIQUE_POINTID
                    VM_Feature.IsMappedByPunktnummer = True
                    VM_Feature.IsMappedFully = True
                    VM_Feature.IsMarkedForMapping = True
                    VM_Feature.MappedBy = i_VM_Workspace.Localize.ToolTip.MappedByPunktnummer & " " & String.Format("{0:0.0}", VM_Feature.VM_MappedFeature.Distance)

                End If

            Next

            ' Second pass, run only after every feature has its final mapping, refreshing each
            ' feature's view of available features.
            For Each VM_Feature As GalraTix.ViewModel.ViewModel_Feature In CV_FeaturesOnlyInPP

                CType(VM_Feature.VM_FeaturesToMap.CollectionView_AvailableFeaturesForMapping, CollectionView).Refresh()

            Next

        Catch ex As Exception

            System.Windows.MessageBox.Show(ex.Message, "bwAsync_DoWork_FeaturesMappenByPunktnummer", MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

    End Sub

    ''' <summary>
    ''' Runs after DoWork ends. Only the success branch sets the ready text; the Finally block
    ''' restores the status bar, cursor, PCD visibility and selection even after an error, because
    ''' Exit Sub still runs Finally.
    ''' </summary>
    Public Sub bwAsync_RunWorkerCompleted_FeaturesMappenByPunktnummer(sender As Object, e As RunWorkerCompletedEventArgs)

        Try
            If e.Error IsNot Nothing Then

                System.Windows.MessageBox.Show(e.Error.Message)
                Exit Sub

            ElseIf e.Cancelled = True Then


            Else

                Dim Date2 As DateTime = DateTime.Now
                Dim resultTimeSpan As TimeSpan = New TimeSpan(Date2.Ticks - i_Date1.Ticks)

                Dim lb1 As String = "Time for importing the SOL file"
                Dim lb2 As String = String.Empty

                lb2 += lb1 & vbCrLf
                lb2 += vbCrLf
                lb2 += "      " & resultTimeSpan.Hours.ToString.PadLeft(2, Chr(48)) & ":" & resultTimeSpan.Minutes.ToString.PadLeft(2, Chr(48)) & ":" & resultTimeSpan.Seconds.ToString.PadLeft(2, Chr(48))

                ' Activity text is reset to the localized ready message for the selected language.
                i_VM_MainWindow.VM_StatusBar.Hauptaktivität.Text = Module_GlobalDeclarations.StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_Ready")

            End If

        Catch ex As Exception

            System.Windows.MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_FeaturesMappenByPunktnummer", MessageBoxButton.OK, MessageBoxImage.Error)

        Finally


            With i_VM_MainWindow
                .VM_StatusBar.ProgressBar.Visibility = Visibility.Collapsed
                .VM_StatusBar.Progress.Visibility = Visibility.Collapsed
                .VM_StatusBar.Timer.Visibility = Visibility.Collapsed
                .Cursor = Cursors.Arrow
            End With

            ' PCD is made visible here whether or not it was hidden at the start.
            If i_VM_Workspace.VM_PCD.PCD IsNot Nothing Then
                i_VM_Workspace.VM_PCD.PCD.Visible = True
            End If

            ' Puts back the selection that DoWork saved.
            i_VM_Workspace.VM_MapStructure.SelectedIndex = i_SelectedIndex

        End Try


    End Sub

    ''' <summary>
    ''' Raised through the synchronization context captured when the worker started, which is the UI
    ''' thread when the run was started from it.
    ''' </summary>
    Public Sub bwAsync_ProgressChanged_FeaturesMappenByPunktnummer(sender As Object, e As ProgressChangedEventArgs)

        Try
            ' UserState is converted implicitly to the info type; when it is Nothing, only the bar
            ' value is updated.
            Dim StatusBarInfo As Common.BasisKlassen.ClsStatusBarInfo = e.UserState

            If StatusBarInfo IsNot Nothing Then

                i_VM_MainWindow.VM_StatusBar.ProgressBar.Maximum = StatusBarInfo.PGBMaximum
                i_VM_MainWindow.VM_StatusBar.Hauptaktivität.Text = StatusBarInfo.Message
                ' Text reads the counter, the localized word for "of", then the maximum, for
                ' example 3, then that word, then 10.
                i_VM_MainWindow.VM_StatusBar.Progress.Text = CStr(e.ProgressPercentage) & " " & i_VM_Workspace.Localize.StatusBarMessages.Message_Of & " " & StatusBarInfo.PGBMaximum

            End If

            i_VM_MainWindow.VM_StatusBar.ProgressBar.Value = e.ProgressPercentage

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_FeaturesMappenByPunktnummer", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

    End Sub

End Module
