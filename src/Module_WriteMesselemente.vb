' Inserts the marked measurement features, and a header block when the program has none, into the
' active part program through a BackgroundWorker, and shows progress in the status bar. The public
' entry function checks its preconditions, hides the measurement application, starts the worker
' and then waits for it to finish. The DoWork handler sets the insertion point, writes the header,
' orders the features and calls Write_Feature for each one. The progress and completion handlers
' update the status bar and show the application again. The handlers share state through the
' module fields, which the entry function sets before the worker starts, so they are only
' meaningful after that call.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports GalraTix.ViewModel

Module Module_WriteMesselemente

    ''' <summary>
    ''' Set just before RunWorkerAsync; the completion handler subtracts its ticks from the current
    ''' time to get the elapsed run time.
    ''' </summary>
    Private i_Date1 As Date '  to keep  the start of execution
    ''' <summary>
    ''' A new worker is made for each run, but only when the previous one is not busy, so a second
    ''' call during a run returns without starting another.
    ''' </summary>
    Private i_AsyncWorker As BackgroundWorker

    ''' <summary>
    ''' Workspace shared by the worker handlers and by the two status bar properties below; it is
    ''' Nothing until the entry function has run, so those properties would fail before that.
    ''' </summary>
    Private i_VM_Workspace As ViewModel_Workspace
    ReadOnly Property VM_StatusBar As ViewModel_StatusBar
        Get
            Return VM_MainWindow.VM_StatusBar
        End Get
    End Property
    ReadOnly Property VM_MainWindow As ViewModel_MainWindow
        Get
            Return i_VM_Workspace.VM_MainWindow
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when the user picks the second command button (import without the IPD
    ''' file). The first button, any other dialog result, or an exception shown in a message box all
    ''' leave the result False.
    ''' </summary>
    Private Function IsImportWithoutIPDFile() As Boolean
        IsImportWithoutIPDFile = False
        Try
            Dim tdO As New TaskDialogInterop.TaskDialogOptions()
            With tdO
                .Owner = i_VM_Workspace.MainWindow
                .Title = i_VM_Workspace.MainWindow.Title
                .MainInstruction = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Message_IPDFileIsMissing.Caption")
                .Content = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Message_IPDFileIsMissing.Message")
                .ExpandedInfo = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Message_IPDFileIsMissing.ExpandedInfo")
                .CommandButtons = New String() {StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Button_AssignIPDFile.Text"),
                                          StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Button_ImportWithoutIPDFile.Text")}
                .MainIcon = TaskDialogInterop.VistaTaskDialogIcon.Warning
                .CommonButtons = TaskDialogInterop.TaskDialogCommonButtons.None
            End With
            Dim tdR As TaskDialogInterop.TaskDialogResult = TaskDialogInterop.TaskDialog.Show(tdO)
            ' CommandButtonResult is the zero-based index into CommandButtons, so 0 is the
            ' assign-file button and 1 is the import-without-file button.
            Select Case tdR.CommandButtonResult
                Case 0
                    Exit Function   ' exit the sub without importing the SOL file
                Case 1
                    IsImportWithoutIPDFile = True
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_WriteMessMesselemente - IsImportWithoutIPDFile()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function
    ''' <summary>
    ''' Writes nothing unless a part program is open, the error list is empty and the IPD import
    ''' does not report NO_IPDFILE. It then blocks until the worker completes. The ByRef
    ''' LocMainWindow parameter is not read here.
    ''' </summary>
    Public Function Write_Messelemente_FromBackgroundWorker(ByRef LocMainWindow As MainWindow, ByRef VM_Workspace As ViewModel_Workspace) As Boolean
        Write_Messelemente_FromBackgroundWorker = False
        Try
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Function
            i_AsyncWorker = New BackgroundWorker
            ' Stored before the worker starts because the DoWork, progress and completion handlers
            ' all read the workspace from this field, not from their arguments.
            i_VM_Workspace = VM_Workspace

            If i_VM_Workspace.VM_PCD.PCD Is Nothing OrElse i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then Exit Function

            ' Any entry in the error list stops the write before the IPD file is read or the
            ' application is hidden.
            If i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Count > 0 Then
                Exit Function
            End If

            ' As first read the IPD file 
            Dim RetIPD As Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults.ENUM_IPDFILE
            Dim i_IPD_Path As String = i_VM_Workspace.VM_Settings.IXVIVANMessSettings.IPDFileName
            ' Reading the IPD defaults here fills VM_Features.IPDDefaults, which Write_Feature
            ' later passes to Write_FeatureCommand.
            RetIPD = Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults.ImportIPDFileAndManageAllConditions(i_VM_Workspace.VM_Features.IPDDefaults, i_IPD_Path, i_VM_Workspace.MainWindow.Title)
            If RetIPD = Common.ProcessIPDFile.ProcessIPDFile.IPDDefaults.ENUM_IPDFILE.NO_IPDFILE Then Exit Function

            ' Once both checks have passed, PC-DMIS stays hidden while commands are inserted. It
            ' is shown again only in the completion handler.
            i_VM_Workspace.VM_PCD.PCD.Visible = False

            ' The bar range 0..100 matches the percentages that DoWork reports, so
            ' ProgressBar.Value can take e.ProgressPercentage directly.
            VM_StatusBar.Hauptaktivität.Text = ""
            With VM_StatusBar.ProgressBar
                .Maximum = 100
                .Value = 0
                .Visibility = Visibility.Visible
            End With
            ' The handlers are attached to the new worker object on every call, so they do not
            ' pile up on one instance across runs.
            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_WriteMesselemente
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_WriteMesselemente
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_WriteMesselemente

            i_AsyncWorker.WorkerReportsProgress = True
            If Not i_AsyncWorker.IsBusy Then
                i_Date1 = Date.Now

                'StatusBar
                VM_StatusBar.Timer.Visibility = System.Windows.Visibility.Visible
                VM_StatusBar.Progress.Visibility = System.Windows.Visibility.Visible
                VM_StatusBar.ProgressBar.Visibility = System.Windows.Visibility.Visible

                i_AsyncWorker.RunWorkerAsync(VM_Workspace)
            Else
                i_AsyncWorker.CancelAsync()
            End If
            ' Keeps the calling thread pumping events until the worker finishes. The function
            ' therefore returns only after the completion handler has run, while the status bar
            ' updates stay visible.
            While i_AsyncWorker.IsBusy
                Application.DoEvents()
            End While
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Write_Messelemente_FromBackgroundWorker", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function
    ''' <summary>
    ''' Runs on the worker thread. It places the insertion point, adds the header if none exists,
    ''' then writes each sorted feature, and writes the K044/K041 reference features first.
    ''' Exceptions are caught here and shown, so they do not reach the completion handler as
    ''' e.Error.
    ''' </summary>
    Public Sub bwAsync_DoWork_WriteMesselemente(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Dim LocWorker As BackgroundWorker = CType(sender, BackgroundWorker)
        Try
            ' Checked again because this runs on its own and the program may have been closed
            ' after the entry function's check.
            If i_VM_Workspace.VM_PCD.PCD Is Nothing OrElse i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then Exit Sub

            Dim commands As PCDLRN.Commands = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands

            If commands Is Nothing Then Exit Sub


            Dim LastCommand As PCDLRN.Command = commands.LastCommand

            ' When an insertion label is set and found, Prev is called on that command before the
            ' insertion point is set. An unknown label falls back to the last command of the
            ' program, as it does when no label is set.
            Dim InsertAtLabel As String = i_VM_Workspace.IXVIVANMessSettings.InsertAtLabel
            If Not String.IsNullOrEmpty(InsertAtLabel) Then
                LastCommand = commands.Item(InsertAtLabel)
                If LastCommand IsNot Nothing Then
                    LastCommand.Prev()
                Else
                    LastCommand = commands.LastCommand
                End If
            End If

            commands.InsertionPointAfter(LastCommand)

            ' Toggle index passed to SetToggleString on the group commands to switch on their
            ' detail display.
            Dim iSHOW_DETAILS_Toggle As Integer = 1

            ' add header if nothing is existig
            If commands.Item("BMWMESS_KOPFDATEN_S") Is Nothing AndAlso commands.Item("BMWMESS_KOPFDATEN_E") Is Nothing Then
                i_VM_Workspace.VM_Features.Header = ViewModel_Features.ENUM_HEADER.ADD
                Write_Header(LastCommand, i_VM_Workspace.IXVIVANMessKopfdaten.Header, i_VM_Workspace,
                                                  i_AsyncWorker, iSHOW_DETAILS_Toggle, Nothing)
            ElseIf commands.Item("BMWMESS_KOPFDATEN_S") Is Nothing = False _
                            AndAlso commands.Item("BMWMESS_KOPFDATEN_E") Is Nothing = False Then
                ' Header already exists: just replace it (it is not changed if the InsertionLine is above the header
                i_VM_Workspace.VM_Features.Header = ViewModel_Features.ENUM_HEADER.REPLACE
            Else
                i_VM_Workspace.VM_Features.Header = ViewModel_Features.ENUM_HEADER.UNKOWN
            End If


            ' Write_Header takes LastCommand ByRef and moves it, so with a label the insertion
            ' point is set again from that label. Without a label LastCommand stays where
            ' Write_Header left it, after the header.
            If Not String.IsNullOrEmpty(InsertAtLabel) Then
                LastCommand = commands.Item(InsertAtLabel)
                If LastCommand IsNot Nothing Then
                    LastCommand.Prev()
                Else
                    LastCommand = commands.LastCommand
                End If
            End If

            commands.InsertionPointAfter(LastCommand)

            Dim MesselementProcessed As Common.BasisKlassen.ClsStatusBarInfo = New Common.BasisKlassen.ClsStatusBarInfo
            Dim SortedFeatures As Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature) = New Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature)
            ' Replaces the empty collection made on the line above with the ordered list of marked
            ' features, which includes any K044 references pulled in by the sort.
            SortedFeatures = Sort_MarkedFeatureInExecutionOrder()

            MesselementProcessed.PGBMaximum = 100
            Dim VM_Features = i_VM_Workspace.VM_Features
            For Each Feature As ViewModel_Feature In SortedFeatures
                ' Special Treatement for K044 now
                'K044: die referenzierten Messelemente = EbenheitPunkt einbinden (sollten weiter ausgegeben werden in der PP)

                Dim K_NUM As String = Feature.IXVIVANMessFeature.NummerischeDaten(0).strK
                ' K044 and K041 features have their two references looked up from the K131 and
                ' K132 records by region and point number. Each reference is written before the
                ' feature itself, unless it is already in the program or its ID resolves to no
                ' feature.
                If K_NUM = "K044" OrElse K_NUM = "K041" Then  ' referenced features
                    Feature.IXVIVANMessFeature.ReferencedFeatures.Clear()
                    Dim Ref1ID = VM_Features.FindReferenceFeatureIDByRegionAndPointNr(Feature.IXVIVANMessFeature.FolgeRekord.K131.ReferenzMesselement1_NrMessR, Feature.IXVIVANMessFeature.FolgeRekord.K131.ReferenzMesselement1_PunktNr)
                    If Not VerifyIf.IsFeatureAlreadyPresentInPP(Ref1ID, commands) Then
                        Dim RefFeature1 = VM_Features.FindByID(Ref1ID)
                        If RefFeature1 IsNot Nothing Then
                            Write_Feature(LastCommand, RefFeature1, i_VM_Workspace, i_AsyncWorker, iSHOW_DETAILS_Toggle)
                        End If
                    End If
                    Dim Ref2ID = VM_Features.FindReferenceFeatureIDByRegionAndPointNr(Feature.IXVIVANMessFeature.FolgeRekord.K132.ReferenzMesselement2_NrMessR, Feature.IXVIVANMessFeature.FolgeRekord.K132.ReferenzMesselement2_PunktNr)
                    If Not VerifyIf.IsFeatureAlreadyPresentInPP(Ref2ID, commands) Then
                        Dim RefFeature2 = VM_Features.FindByID(Ref2ID)
                        If RefFeature2 IsNot Nothing Then
                            Write_Feature(LastCommand, RefFeature2, i_VM_Workspace, i_AsyncWorker, iSHOW_DETAILS_Toggle)
                        End If
                    End If
                End If
                MesselementProcessed.Message = i_VM_Workspace.Localize.StatusBarMessages.AddingFeatures & " " & Feature.ID & "..."

                ' Percentage of the list handled so far; with 3 features the index 0, 1 and 2 give
                ' CInt(33.3)=33, CInt(66.7)=67 and 100. Reference features written above do not
                ' add to the count.
                Dim progr As Integer = CInt((SortedFeatures.IndexOf(Feature) + 1) / SortedFeatures.Count * 100)
                i_AsyncWorker.ReportProgress(progr, MesselementProcessed)

                ' A feature that is already in the program is not written again, but its write
                ' mark is still cleared.
                If Feature.IsAlreadyPresentInPP = False Then
                    Write_Feature(LastCommand, Feature, i_VM_Workspace, i_AsyncWorker, iSHOW_DETAILS_Toggle)
                Else
                    Feature.IsMarkedToWrite = False 'delete the flag
                End If

            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_DoWork_WriteMesselemente", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Runs after DoWork ends. The Finally block always hides the progress controls, resets the
    ''' cursor and shows the application again if it still exists, whatever happened before.
    ''' </summary>
    Public Sub bwAsync_RunWorkerCompleted_WriteMesselemente(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)
            Else
                If e.Cancelled = False Then
                    Dim DateNow As Date = Date.Now
                    ' Elapsed time since i_Date1, formatted as zero-padded hh:mm:ss; for example
                    ' 3725 seconds gives 01:02:05.
                    Dim diff As New TimeSpan(DateNow.Ticks - i_Date1.Ticks)
                    Dim title As String = "Time for importing the SOL file"
                    Dim NewString As String = String.Empty
                    NewString &= title & ControlChars.CrLf
                    NewString &= ControlChars.CrLf
                    NewString &= "      " & diff.Hours.ToString.PadLeft(2, "0"c) & ":" & diff.Minutes.ToString.PadLeft(2, "0"c) & ":" & diff.Seconds.ToString.PadLeft(2, "0"c)
                    VM_StatusBar.Hauptaktivität.Text = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_Ready")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_WriteMesselemente", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            With VM_StatusBar
                .ProgressBar.Visibility = Visibility.Collapsed
                .Progress.Visibility = Visibility.Collapsed
                .Timer.Visibility = Visibility.Collapsed
                VM_MainWindow.Cursor = Cursors.Arrow
            End With
            If i_VM_Workspace.VM_PCD.PCD IsNot Nothing Then i_VM_Workspace.VM_PCD.PCD.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' Updates the text fields only when UserState holds a status bar info object. With a Nothing
    ''' UserState only the bar value and visibility are updated.
    ''' </summary>
    Public Sub bwAsync_ProgressChanged_WriteMesselemente(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)

        Try
            Dim MesselementProcessed As Common.BasisKlassen.ClsStatusBarInfo = CType(e.UserState, Common.BasisKlassen.ClsStatusBarInfo)
            If MesselementProcessed IsNot Nothing Then
                VM_StatusBar.Hauptaktivität.Text = MesselementProcessed.Message
                VM_StatusBar.Progress.Text = e.ProgressPercentage & "%"
            End If

            With VM_StatusBar.ProgressBar
                .Value = e.ProgressPercentage
                .Visibility = Visibility.Visible
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_WriteMesselemente", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Writes the start label, one comment per header line and the end label after cmd, which is
    ''' ByRef so the caller receives the moved command. When groups are enabled and no
    ''' StartGroupCommand is given, the header is put inside a new group command. Returns True only
    ''' if no exception occurs.
    ''' </summary>
    Function Write_Header(ByRef cmd As PCDLRN.Command, IXVIVANHeaderLines As List(Of String), VM_Workspace As ViewModel_Workspace,
                          ByRef AsyncWorker As BackgroundWorker, iSHOW_DETAILS_Toggle As Integer, StartGroupCommand As PCDLRN.Command) As Boolean
        Write_Header = False
        Try
            Trace.WriteLine("Write_Header Entry")
            Dim commands As PCDLRN.Commands = cmd.Parent
            Dim KopfDaten As List(Of String) = IXVIVANHeaderLines

            Dim GroupCmd_ID As UID = Nothing

            Dim MesselementProcessed As Common.BasisKlassen.ClsStatusBarInfo = New Common.BasisKlassen.ClsStatusBarInfo
            MesselementProcessed.Message = VM_Workspace.Localize.StatusBarMessages.AddingHeader
            ' Progress value 1 is reported with the header message so the status bar shows the
            ' step before any feature percentage arrives.
            If AsyncWorker IsNot Nothing Then AsyncWorker.ReportProgress(1, MesselementProcessed)

            Dim group_Command As PCDLRN.Command = Nothing

            ' Write the header at the first position of the programm
            ' Rücksprung zur Startposition

            If VM_Workspace.VM_Settings.IsWriteGroups AndAlso StartGroupCommand Is Nothing Then
                'Write the GROUP command
                'INSERT THE GROUP BEFORE THE INSERTIONLINE - COMMAND
                commands.InsertionPointAfter(cmd)
                ' The group is added at the insertion point, and a comment command follows it. The
                ' comment's unique ID is kept so it can be found again after more commands have
                ' been inserted.
                group_Command = commands.Add(PCDLRN.OBTYPE.OBGROUP, True)
                group_Command.ID = "BMWMESS_KOPFDATEN_GROUP"

                cmd = commands.Add(PCDLRN.OBTYPE.OBCOMMENT, True)
                GroupCmd_ID = New UID(cmd)

                ' Prev is called on cmd before the label display toggles 1 and 2 are set.
                cmd.Prev()
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_LABEL, 1)
                cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_LABEL, 1)    ' show the label 
            End If

            ' Write the header at the first position of the programm
            IXVIVANMessWrite.Write_CmdLabel("BMWMESS_KOPFDATEN_S", cmd)
            For Each KopfZeile In KopfDaten
                ' Each header line gets the "IXVIVAN-MESS  : " prefix, which has two spaces
                ' before the colon. An empty header list still writes both labels.
                IXVIVANMessWrite.Write_CmdComment("IXVIVAN-MESS  : " & KopfZeile, cmd)
            Next
            IXVIVANMessWrite.Write_CmdLabel("BMWMESS_KOPFDATEN_E", cmd)
            'Show Details
            If group_Command IsNot Nothing Then
                ' After the header commands exist, the group's detail display is switched on. cmd
                ' is then moved back to the saved comment by its unique ID and the insertion point
                ' is set after it.
                group_Command.SetToggleString(iSHOW_DETAILS_Toggle, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_LABEL, 1)
                cmd = commands.FindByUniqueID(GroupCmd_ID.Hi, GroupCmd_ID.Lo)
                commands.InsertionPointAfter(cmd)
            End If

            Write_Header = True
            Trace.WriteLine("Write_Header Exit")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_WriteMessMesselemente - Write_Header() ", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function
    ''' <summary>
    ''' Writes one feature block after cmd, optionally wrapped in a group: start label, optional tip
    ''' command, start-comment label, the SOL comment lines, the feature command, its dimension,
    ''' then the end-comment and end labels built from the feature ID. On success it marks the
    ''' feature as present and gives it the next program index.
    ''' </summary>
    Function Write_Feature(ByRef cmd As PCDLRN.Command, ByRef VM_Feature As ViewModel_Feature, VM_Workspace As ViewModel_Workspace,
                           ByRef AsyncWorker As BackgroundWorker, iSHOW_DETAILS_Toggle As Integer) As Boolean
        Write_Feature = False
        Try
            Dim commands As PCDLRN.Commands = cmd.Parent
            Dim GroupCmd_ID As UID = Nothing
            Dim group As PCDLRN.Command = Nothing
            If VM_Workspace.VM_Settings.IsWriteGroups Then
                'Write the GROUP command
                'INSERT THE GROUP BEFORE THE INSERTIONLINE - COMMAND
                commands.InsertionPointAfter(cmd)
                ' Write the MEasuringfeature
                group = commands.Add(PCDLRN.OBTYPE.OBGROUP, True)
                ' The group ID comes from the feature ID with a "_GROUP" suffix, so feature IDs
                ' determine the group names.
                group.ID = VM_Feature.ID & "_GROUP"

                cmd = commands.Add(PCDLRN.OBTYPE.OBCOMMENT, True)
                GroupCmd_ID = New UID(cmd)

                cmd.Prev()
                cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_LABEL, 1)
                cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_LABEL, 1)     ' show the label
            End If

            IXVIVANMessWrite.Write_CmdLabel("BMWMESS_" & VM_Feature.ID & "_S", cmd)
            If VM_Workspace.VM_Settings.IXVIVANMessSettings.IsWriteTip Then
                IXVIVANMessWrite.Write_TipCommand(VM_Feature, cmd)
            End If

            IXVIVANMessWrite.Write_CmdLabel("BMWMESS_" & VM_Feature.ID & "_SK", cmd)

            Dim KommentareListe As New List(Of String)
            For Each KommentarZeile In VM_Feature.SOLComments
                KommentareListe.Add("IXVIVAN-MESS  : " & KommentarZeile.SOLDefinitionLine)
            Next

            ' The comment and feature writers return the command they end on, and cmd is
            ' reassigned so each later command goes after the one before it.
            cmd = IXVIVANMessWrite.Write_CmdComment(KommentareListe, cmd)
            cmd = IXVIVANMessWrite.Write_FeatureCommand(VM_Feature, cmd, VM_Workspace.VM_Features.IPDDefaults)

            ' A new FeatureData with no internal dimension is set before the dimension command is
            ' written, so data from an earlier write of this feature is not carried over.
            VM_Feature.PPFeature = New IXVIVANMessData.FeatureData
            VM_Feature.PPFeature.InternalDimension = Nothing
            IXVIVANMessWrite.Write_DimensionCommand(VM_Feature, cmd, VM_Workspace.VM_Settings)

            IXVIVANMessWrite.Write_CmdLabel("BMWMESS_" & VM_Feature.ID & "_EK", cmd)
            IXVIVANMessWrite.Write_CmdLabel("BMWMESS_" & VM_Feature.ID & "_E", cmd)

            'Show Details
            If group IsNot Nothing Then
                group.SetToggleString(iSHOW_DETAILS_Toggle, PCDLRN.ENUM_FIELD_TYPES.ENUM_FIELD_LABEL, 1)
                cmd = commands.FindByUniqueID(GroupCmd_ID.Hi, GroupCmd_ID.Lo)
                commands.InsertionPointAfter(cmd)
            End If
            VM_Feature.IsAlreadyPresentInPP = True
            VM_Feature.IsMarkedToWrite = False 'delete the flag
            ' The counter is raised before it is assigned, so the first feature written when the
            ' count is 0 gets IndexInPP 1.
            i_VM_Workspace.VM_Features.PPFeaturesCnt += 1
            VM_Feature.IndexInPP = i_VM_Workspace.VM_Features.PPFeaturesCnt
            Write_Feature = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_WriteMessMesselemente - Write_Feature() ", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Function
    ''' <summary>
    ''' Builds the write order from the marked features in the collection view's order. For a K044
    ''' feature, each referenced feature ID not yet in the list is looked up by ID, marked to write
    ''' and added before it. For example, marked A (K044, refs R1, R2) then B gives R1, R2, A, B. On
    ''' an exception, the list built so far is returned.
    ''' </summary>
    Private Function Sort_MarkedFeatureInExecutionOrder() As Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature)
        Dim SortedFeatures As New Common.MTObservableCollection.MTObservableCollection(Of ViewModel_Feature)
        Try
            For Each ExcelFeature As ViewModel.ViewModel_Feature In i_VM_Workspace.VM_Features.CollectionView_Features
                If ExcelFeature.IsMarkedToWrite Then
                    Dim K_NUM As String = ExcelFeature.IXVIVANMessFeature.NummerischeDaten(0).strK
                    If K_NUM = "K044" Then  ' referenced features
                        For Each ReferenceFeatureID In ExcelFeature.IXVIVANMessFeature.ReferencedFeatures
                            Dim IsFeaturePresent As Boolean = False
                            For Each SortedFeature As ViewModel.ViewModel_Feature In SortedFeatures
                                If String.Equals(SortedFeature.ID, ReferenceFeatureID) Then
                                    IsFeaturePresent = True
                                    Trace.WriteLine("")
                                    Exit For
                                End If
                            Next
                            If Not IsFeaturePresent Then
                                ' A reference ID with no matching feature adds nothing, and the
                                ' K044 feature is still added after the loop.
                                For Each Ref_Feature As ViewModel.ViewModel_Feature In i_VM_Workspace.VM_Features
                                    If String.Equals(Ref_Feature.ID, ReferenceFeatureID) Then
                                        Ref_Feature.IsMarkedToWrite = True
                                        SortedFeatures.Add(Ref_Feature)
                                        Exit For
                                    End If
                                Next
                                Trace.WriteLine("")
                            End If
                        Next
                        ' The IndexOf check keeps a feature from being listed twice when it was
                        ' already added as another feature's reference.
                        If SortedFeatures.IndexOf(ExcelFeature) = -1 Then
                            SortedFeatures.Add(ExcelFeature)
                        End If
                    Else
                        If SortedFeatures.IndexOf(ExcelFeature) = -1 Then
                            SortedFeatures.Add(ExcelFeature)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_WriteMessMesselemente- Sort_MarkedFeatureInExecutionOrder()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return SortedFeatures
    End Function
End Module
