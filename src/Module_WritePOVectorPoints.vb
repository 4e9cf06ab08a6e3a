' Writes vector points into the active part program through PCDLRN automation, one for each
' feature the user has marked. Write_ThePOFeatures_FromBackgroundWorker stores the workspace view
' models and the part program's Commands collection in module fields. It then runs a
' BackgroundWorker and pumps messages until the worker finishes. DoWork skips any feature whose
' ID, or whose ID plus "_PO", is already in the program, and calls Write_TipAndVectorPoint for the
' others. That method can insert a tip command and then calls
' Write_AutoVectorFeature_WithACTLThickness to add the auto vector command. The module fields must
' be set by the entry method before any handler or property runs.
Option Explicit On

Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Windows
Imports GalraTix.IXVIVANMessData
Imports GalraTix.IXVIVANMessProperties
Imports GalraTix.Module_IXVIVANMessMsg
Imports Common.BasisKlassen.ClsMeasureReport
Imports GalraTix.ViewModel


Imports Common.BasisKlassen.ClsPCDMathFunctions
Imports Common.BasisKlassen
Imports Common.Math.WAI
Imports PCDLRN


Module Module_WritePOVectorPoints

    ''' <summary>
    ''' Root view model that every public property below reads through, so those properties fail
    ''' until the entry method has assigned it.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private i_VM_Workspace As ViewModel_Workspace
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private i_VM_Features As ViewModel_Features
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private i_VM_CSVFeaturesToBeWritten As ViewModel_Features
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private i_Cmds As PCDLRN.Commands               ' collection of ALL objects in the partprogramm
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private i_Cmd As PCDLRN.Command
    ''' <summary>
    ''' These PointData objects are created once when the module is initialised and overwritten on
    ''' every call to Write_AutoVectorFeature_WithACTLThickness, so calls to it must not overlap.
    ''' </summary>
    Private i_TheoPoint As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
    Private i_TargPoint As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
    Private i_TheoVector As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
    Private i_ReportVector As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
    Private i_AsyncWorker As BackgroundWorker
    Private i_Date1 As DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private i_IsInsertAtLabel As ENUM_INSERT_AT_LABEL
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private i_IsNebenRPS As Boolean = False

    ''' <summary>
    ''' When True, the completion handler makes the application visible again, even if it was hidden
    ''' at the start because IsPCDVisible is off.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private IsTurnOnVisibilityWhenFinished As Boolean = True

    Public Enum ENUM_INSERT_AT_LABEL
        YES = 0
        NO = 1
    End Enum

    ''' <summary>
    ''' Blocks the caller until the worker has finished. Returns at once if an earlier run is still
    ''' busy, or if there is no application or no active part program, in which case nothing is
    ''' written and no status-bar reset runs.
    ''' </summary>
    Public Sub Write_ThePOFeatures_FromBackgroundWorker(ByRef VM_Workspace As ViewModel_Workspace)
        Try
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Sub
            i_AsyncWorker = New BackgroundWorker()

            i_VM_Workspace = VM_Workspace ' IMMER ZUERST, bevor VM übergeben wird
            i_VM_Features = VM_Workspace.VM_Features
            i_IsInsertAtLabel = ENUM_INSERT_AT_LABEL.YES
            If VM_Workspace.VM_PCD.PCD Is Nothing OrElse VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then
                Exit Sub
            Else
                VM_Workspace.VM_PCD.PCD.Maximize()
            End If
            i_Cmds = VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands

            ' The application window stays hidden while writing, and the completion handler shows
            ' it again.
            If Not i_VM_Features.VM_Workspace.VM_Settings.IsPCDVisible Then
                VM_Workspace.VM_PCD.PCD.Visible = False
            End If

            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_WritePOFeatures
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_WritePOFeatures
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_WritePOFeatures
            i_AsyncWorker.WorkerReportsProgress = True

            ' For the newly created worker IsBusy is False, so the RunWorkerAsync branch is taken.
            If i_AsyncWorker.IsBusy Then
                i_AsyncWorker.CancelAsync()
            Else
                i_AsyncWorker.RunWorkerAsync()
            End If

            ' Because this loop pumps the message queue, the ProgressChanged and
            ' RunWorkerCompleted handlers still run on the calling thread while it waits.
            While i_AsyncWorker.IsBusy
                ' Keep UI messages moving, so the form remains 
                ' responsive during the asynchronous operation.
                Application.DoEvents()
            End While
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Write_ThePOFeatures_FromBackgroundWorker", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub


    ''' <summary>
    ''' Reads the workspace's current feature collection, not the i_VM_Features field captured by
    ''' the entry method.
    ''' </summary>
    Public ReadOnly Property VM_Features As ViewModel_Features
        Get
            Return i_VM_Workspace.VM_Features
        End Get
    End Property

    Public ReadOnly Property VM_MainWindow As ViewModel_MainWindow
        Get
            Return i_VM_Workspace.VM_MainWindow
        End Get
    End Property

    Public ReadOnly Property VM_StatusBar As ViewModel_StatusBar
        Get
            Return VM_MainWindow.VM_StatusBar
        End Get
    End Property

    Public ReadOnly Property VM_Settings As ViewModel_Settings
        Get
            Return i_VM_Workspace.VM_Settings
        End Get
    End Property

    Public ReadOnly Property Localize() As ViewModel.Localize
        Get
            Return i_VM_Workspace.Localize
        End Get
    End Property

    ''' <summary>
    ''' Collects the marked features into a list first, so FeatureCount is known before any
    ''' percentage is computed. Each feature is then checked against the part program and written,
    ''' and its flags are updated so it is not written again.
    ''' </summary>
    Private Sub bwAsync_DoWork_WritePOFeatures(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Try
            ' Local element that only carries the possibly flipped surface vector, which is then
            ' used as the tip shank vector.
            Dim IXVIVANMessElement = New IXVIVANMessElement(i_VM_Workspace.IXVIVANMessSettings)
            Dim StatusBarInfo = New ClsStatusBarInfo With {.Message = Localize.StatusBarMessages.WritingVectorPointFor}

            VM_StatusBar.ProgressBar.Visibility = Visibility.Visible

            Dim List_FeaturesToBeWritten As New List(Of ViewModel_Feature)
            Dim FeatureCount As Integer
            For Each VM_Feature As ViewModel_Feature In VM_Features
                If VM_Feature.IsMarkedToWrite Then
                    FeatureCount += 1
                    List_FeaturesToBeWritten.Add(VM_Feature)
                End If
            Next

            VM_StatusBar.ProgressBar.Maximum = 100

            Dim PlaneVectorStrg As Common.Math.WAI.Vektor3 = Nothing
            Dim FeatureWrittenCount As Integer = 0
            For Each VM_FeatureToBeWritten In List_FeaturesToBeWritten
                ' Commands.Item returns Nothing when no command with that ID exists. A found
                ' command means the feature is already in the program, so it is unmarked and
                ' skipped before the progress counter moves.
                If i_Cmds.Item(VM_FeatureToBeWritten.ID) Is Nothing Then
                    VM_FeatureToBeWritten.IsAlreadyPresentInPP = False
                Else
                    'Nachschauen, ob Merkmal schon in PProgr. vorhanden ist
                    VM_FeatureToBeWritten.IsAlreadyPresentInPP = True
                End If

                ' falls in Partillüsung, dann nicht schreiben
                If VM_FeatureToBeWritten.IsAlreadyPresentInPP = True Then
                    VM_FeatureToBeWritten.IsMarkedToWrite = False
                    Continue For
                End If

                ' Flippen
                If VM_FeatureToBeWritten.IsMarkedForFlipVector Then
                    ' The negated vector goes into the local IXVIVANMessElement, not into the
                    ' feature. The point written later still takes its surface vector from the
                    ' feature itself.
                    IXVIVANMessElement.Feature.SurfVector = -VM_FeatureToBeWritten.IXVIVANMessFeature.Feature.SurfVector
                Else
                    IXVIVANMessElement.Feature.SurfVector = VM_FeatureToBeWritten.IXVIVANMessFeature.Feature.SurfVector
                End If

                ' The possibly flipped vector reaches only the shank vector argument of
                ' Write_TipAndVectorPoint.
                PlaneVectorStrg = IXVIVANMessElement.Feature.SurfVector

                ' Progress
                FeatureWrittenCount += 1

                StatusBarInfo.Message = Localize.StatusBarMessages.WritingVectorPointFor & " " & VM_FeatureToBeWritten.ID & "... " & FeatureWrittenCount & " " & Localize.StatusBarMessages.Message_Of & "  " & FeatureCount
                ' For example, with 4 features counted, the third one reported gives CInt(3 / 4 *
                ' 100) = 75 percent.
                i_AsyncWorker.ReportProgress(CInt((FeatureWrittenCount / FeatureCount) * 100), StatusBarInfo)

                ' A vector point is named feature ID plus "_PO". If such a command exists, or the
                ' feature is no longer marked, it is flagged as present and skipped.
                If i_Cmds.Item(VM_FeatureToBeWritten.ID & "_PO") IsNot Nothing OrElse Not VM_FeatureToBeWritten.IsMarkedToWrite = True Then
                    VM_FeatureToBeWritten.IsMarkedToWrite = False
                    VM_FeatureToBeWritten.IsVectorPointAlreadyPresentInPP = True
                    Continue For
                End If

                If i_IsInsertAtLabel = ENUM_INSERT_AT_LABEL.YES Then
                    ' The label is looked up again for every feature, and CurrentCommand then
                    ' becomes the anchor after which the new commands go.
                    Move_InsertionPointToPPLabel(VM_Settings.InsertAtLabel, i_Cmds)
                End If
                i_Cmd = i_Cmds.CurrentCommand

                ' i_Cmd is passed ByRef and moved to the last inserted command, but the next
                ' feature reads CurrentCommand afresh.
                Write_TipAndVectorPoint(VM_FeatureToBeWritten, PlaneVectorStrg, i_Cmd)
                VM_FeatureToBeWritten.IsMarkedToWrite = False
                VM_FeatureToBeWritten.IsVectorPointAlreadyPresentInPP = True
            Next


            i_Cmd = i_Cmds.CurrentCommand

        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_DoWork_WritePOFeatures", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' If DoWork raised an error outside its own Catch, its message is shown; on success the main
    ''' activity text is set to Ready. In every case Finally hides the progress bar, clears the
    ''' percent text, resets the cursor and may show the application again.
    ''' </summary>
    Private Sub bwAsync_RunWorkerCompleted_WritePOFeatures(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Try
            If Not e.Error Is Nothing Then
                MessageBox.Show(e.Error.Message)
            ElseIf e.Cancelled Then
            Else
                Dim Datum2 = Date.Now()
                Dim Diff = New TimeSpan(Datum2.Ticks - i_Date1.Ticks)
                Dim Titel = "Time for analysing the possibility to add groups:"
                Dim Message = String.Empty
                Message = Message & Titel & vbCrLf
                Message = Message & vbCrLf
                ' Formats the span as zero-padded hh:mm:ss, for example 65 seconds gives
                ' "00:01:05"; Diff.Hours leaves out whole days.
                Message = Message & "      " & Diff.Hours.ToString.PadLeft(2, "0"c) & ":" & Diff.Minutes.ToString.PadLeft(2, "0"c) & ":" & Diff.Seconds.ToString.PadLeft(2, "0"c)
                VM_StatusBar.Hauptaktivität.Text = Localize.StatusBarMessages.Ready
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_WritePOFeatures", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            VM_StatusBar.ProgressBar.Visibility = Visibility.Collapsed
            VM_StatusBar.Progress.Text = String.Empty
            VM_MainWindow.Cursor = System.Windows.Input.Cursors.Arrow
            If Not i_VM_Workspace.VM_PCD.PCD Is Nothing Then
                If IsTurnOnVisibilityWhenFinished Then
                    i_VM_Workspace.VM_PCD.PCD.Visible = True
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' UserState carries the ClsStatusBarInfo sent by ReportProgress. Without it the texts stay
    ''' unchanged, but the bar value is still updated.
    ''' </summary>
    Private Sub bwAsync_ProgressChanged_WritePOFeatures(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Try
            Dim StatusBarInfo = CType(e.UserState, ClsStatusBarInfo)
            If Not StatusBarInfo Is Nothing Then
                VM_StatusBar.Hauptaktivität.Text = StatusBarInfo.Message
                VM_StatusBar.Progress.Text = e.ProgressPercentage & "%"
            End If
            VM_StatusBar.ProgressBar.Value = e.ProgressPercentage
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_WritePOFeatures", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reaches the Commands collection and the PartProgram through the Parent chain of Cmd. Because
    ''' Cmd is ByRef, it ends up pointing at the last command this method inserted.
    ''' </summary>
    Public Sub Write_TipAndVectorPoint(ByVal VM_IXVIVANMessFeature As GalraTix.ViewModel.ViewModel_Feature,
                                       ByVal LocTipShankVector As Common.Math.WAI.Vektor3,
                                       ByRef Cmd As PCDLRN.Command)
        Try
            Dim Cmds = Cmd.Parent ' PCDLRN.Commands        ' collection of ALL objects in the partprogramm
            Dim PP = Cmds.Parent ' PCDLRN.PartProgram
            Dim IXVIVANMessFeature = VM_IXVIVANMessFeature.IXVIVANMessFeature ' GalraTix.IXVIVANMessData.IXVIVANMessElement
            Dim Feature = IXVIVANMessFeature.Feature ' GalraTix.IXVIVANMessData.FeatureData

            Dim AssignArm As GalraTix.ViewModel.ENUM_ARMASSIGNMENT
            Dim aVectorPoint = New VectorPoint(Feature.CenterTheo, LocTipShankVector)

            ' Starts from the part program's current arm. Any value other than 1 or 2 leaves
            ' AssignArm at its default value.
            Dim PPArm = PP.CurrentArm
            Select Case PPArm
                Case 1
                    AssignArm = ENUM_ARMASSIGNMENT.ARM1
                Case 2
                    AssignArm = ENUM_ARMASSIGNMENT.ARM2
            End Select

            'Armzuordnung
            If VM_Settings.IsAutoAssignArmEnvironment AndAlso PP.ConnectedToSlave Then
                ' The result is stored on the feature because
                ' Write_AutoVectorFeature_WithACTLThickness reads the arm from
                ' IXVIVANMessFeature.ArmAssignment. This step must stay before that call.
                AssignArm = Get_ArmAssignment(Feature.CenterTheo)
                IXVIVANMessFeature.ArmAssignment = CType(AssignArm, IXVIVANMessElement.ENUM_ARMASSIGNMENT)
            End If

            'TippID wird nur geschrieben, wenn wirklich gegeben
            If VM_Settings.IsWriteTip = True Then
                Select Case AssignArm
                    Case ENUM_ARMASSIGNMENT.ARM2
                        ' Switches the program's current arm before the tip command is added, so
                        ' that command is created for the chosen arm.
                        PP.CurrentArm = 2
                    Case ENUM_ARMASSIGNMENT.ARM1, ENUM_ARMASSIGNMENT.BOTHARMS
                        PP.CurrentArm = 1
                End Select

                Cmds.InsertionPointAfter(Cmd)

                ' Kopie des bisherigen Tips schreiben
                Dim LastTipID = String.Empty
                If Cmd.IsActiveTip Then
                    LastTipID = CType(Cmd.ActiveTipCommand, PCDLRN.ActiveTip).TipID
                End If

                Cmd = Cmds.Add(PCDLRN.OBTYPE.SET_ACTIVE_TIP, True)

                '''' Modifizierung ab 2018-01-20
                '''' Jetzt neuen ShankVektor zuweisen
                Dim ActiveTip = CType(Cmd.ActiveTipCommand, PCDLRN.ActiveTip)
                ActiveTip.SetShankVector(LocTipShankVector.I, LocTipShankVector.J, LocTipShankVector.K)

                Sub_AssignArm(Cmd, AssignArm, False)

                ' falls Tip gleich blieb, zurücksetzen, damit keine unnötige Tip-Umschaltung
                If String.Equals(ActiveTip.TipID, LastTipID) Then
                    Cmd.Remove()
                End If
            End If


            ' Cmd is the new tip command when a tip was written, otherwise it is the anchor passed
            ' in.
            Cmds.InsertionPointAfter(Cmd)

            ' The ID feature ID plus "_PO" is the same name DoWork looks up to decide whether a
            ' vector point already exists.
            Write_AutoVectorFeature_WithACTLThickness(VM_IXVIVANMessFeature, Cmd, "<Current Alignment>", VM_IXVIVANMessFeature.ID & "_PO")

            Cmd.ReDraw()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_WritePOVectorPoints - Write_TipAndVectorPoint()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one auto vector command right after cmd and fills it from the feature's nominal centre
    ''' and surface vector. Returns the command's ID, or an empty string if an exception was caught.
    ''' cmd is replaced by the new command.
    ''' </summary>
    Public Function Write_AutoVectorFeature_WithACTLThickness(ByVal VM_IXVIVANMessFeature As ViewModel_Feature,
                                                                ByRef cmd As PCDLRN.Command,
                                                                Optional RMeasFeature As String = "<Current Alignment>",
                                                                Optional FeatureID As String = Nothing) As String
        Dim Rückgabe = String.Empty
        Try
            Dim UseRPS As Boolean = Not String.Equals(RMeasFeature, "<Current Alignment>")
            Dim VerwendeteSichten(2) As String
            VerwendeteSichten(0) = RMeasFeature
            VerwendeteSichten(1) = RMeasFeature
            VerwendeteSichten(2) = RMeasFeature

            Dim VectorPoint As VectorPoint = New VectorPoint(VM_IXVIVANMessFeature.IXVIVANMessFeature.Feature.CenterTheo, VM_IXVIVANMessFeature.IXVIVANMessFeature.Feature.SurfVector)

            ' Theo and target point both get the nominal centre, and the theo and report vectors
            ' both get the surface vector.
            i_TheoPoint.XYZ(VectorPoint.Point.X, VectorPoint.Point.Y, VectorPoint.Point.Z)

            i_TheoVector.XYZ(VectorPoint.Vector.I, VectorPoint.Vector.J, VectorPoint.Vector.K)
            i_TargPoint.XYZ(VectorPoint.Point.X, VectorPoint.Point.Y, VectorPoint.Point.Z)
            i_ReportVector.XYZ(VectorPoint.Vector.I, VectorPoint.Vector.J, VectorPoint.Vector.K)

            Dim Cmds As PCDLRN.Commands = cmd.Parent
            Cmds.InsertionPointAfter(cmd)
            ' cmd now refers to the new command, so the caller's reference moves forward to it.
            cmd = Cmds.Add(OBTYPE.cmAUTOVEC, True)

            ' Assign arm
            Sub_AssignArm(cmd, CType(VM_IXVIVANMessFeature.IXVIVANMessFeature.ArmAssignment, GalraTix.ViewModel.ENUM_ARMASSIGNMENT), False)

            cmd.PutText("0", FLDTYP.ftMAXPTS, 0)

            Dim FeatCmd = cmd.FeatureCommand
            ' The surface vector is written three times: as plane vector, as work plane vector and
            ' into the actual linear thickness data.
            FeatCmd.PutData(i_TheoVector, FDATA_TYPES.iPlaneVector, 100, COORD_SYS.NOMINAL, "", 0)
            FeatCmd.PutData(i_ReportVector, FDATA_TYPES.iWorkPlaneVector, 100, COORD_SYS.NOMINAL, "", 0)
            FeatCmd.PutData(i_ReportVector, FDATA_TYPES.iActLinThick, 100, COORD_SYS.NOMINAL, "", 0)
            FeatCmd.PutData(i_TheoPoint, FDATA_TYPES.iTheoPoint, 2, COORD_SYS.NOMINAL, "", 0)
            FeatCmd.PutData(i_TheoPoint, FDATA_TYPES.iTheoPoint, 3, COORD_SYS.NOMINAL, "", 0)
            FeatCmd.PutData(i_TargPoint, FDATA_TYPES.iTheoPoint, 27, COORD_SYS.NOMINAL, "", 0)

            cmd.Marked = True
            cmd.SetToggleString(1, FLDTYP.ftOUT_FORMAT, 0)
            ' The same reference expression goes into three fields. With the default argument all
            ' three read "<Current Alignment>".
            cmd.SetExpression(RMeasFeature, FLDTYP.ftLPSPC, 0)
            cmd.SetExpression(RMeasFeature, FLDTYP.ftLPALN, 0)
            cmd.SetExpression(RMeasFeature, FLDTYP.ftSV, 0)
            cmd.SetToggleString(3, FLDTYP.ftABS_IND, 0)
            cmd.SetToggleString(1, FLDTYP.ftFD_ABTRG, 0)
            cmd.PutText("NO", FLDTYP.ftCALC_OPP, 0)

            cmd.SetToggleString(1, FLDTYP.ftPRB_DIST, 0)
            cmd.SetToggleString(1, FLDTYP.ftPRB_DIST_PTS, 0)
            cmd.SetToggleString(1, FLDTYP.ftPLN_FIT, 0)

            cmd.PutText("", FLDTYP.ftFILTER, 0)
            cmd.PutText("0", FLDTYP.ftMIN, 0)
            cmd.PutText("2", FLDTYP.ftSLOPE, 0)
            cmd.SetToggleString(1, FLDTYP.ftFFT, 0)
            cmd.PutText("0", FLDTYP.ftNOISE, 0)

            cmd.PutText("NO", FLDTYP.ftUSER_SPECCOEFS, 0)

            cmd.PutText("1", FLDTYP.ftSPCTOL_APPLIESTO, 0)
            cmd.SetToggleString(1, FLDTYP.ftTOL_CDS, 0)


            'PCD-Command-ID festlegen
            If FeatureID IsNot Nothing Then
                cmd.ID = FeatureID
            End If

            Rückgabe = cmd.ID

        Catch ex As Exception
            ' The generic message helper reports the failure and the empty result is returned. If
            ' the failure came after Add, cmd already points to the new command.
            GenericExeptionMessage(ex, "Module_WritePOVectorPoints - Write_AutoVectorFeature_WithACTLThickness()")
        End Try

        Return Rückgabe
    End Function


End Module
