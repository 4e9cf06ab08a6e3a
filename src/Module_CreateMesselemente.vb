' Imports a SOL measurement file into the workspace on a background worker.
' Create_Messelemente_FromBackgroundWorker resets the workspace lists, checks the licence, starts
' the worker and pumps messages until the import ends. The worker removes control characters from
' the file on disk, reads every line and hands the lines to Read_SOLDefinitions. That function
' keeps the first 21 lines as header text and passes each later line to Find_IXVIVANMessFeature,
' which chooses a branch by the line's prefix. Parser state (modals, tolerance record, comment
' blocks, header and history flags) lives in module fields, so earlier lines shape the next
' measurement element that is built. The progress handler drives the status bar, and the
' completion handler opens the feature and header documents, runs VerifyAll and restores the UI.
Imports System.ComponentModel
Imports System.Collections.Concurrent
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Threading
Imports System.Attribute
Imports System.Threading
Imports System.Threading.Thread
Imports PCDLRN
Imports GalraTix.IXVIVANMessData
Imports GalraTix.ViewModel
Imports Common.BasisKlassen
Imports Microsoft.WindowsAPICodePack.Shell
Imports GalraTix.IXVIVANMessProperties

''' <summary>
''' Parser state for the current SOL file lives in these module fields and is carried from one line
''' to the next by Find_IXVIVANMessFeature.
''' </summary>
Module Module_CreateMesselemente
    ''' <summary>
    ''' Start time, set just before the worker starts; the progress and completion handlers subtract
    ''' it from Now to show the elapsed time.
    ''' </summary>
    Private i_Date1 As DateTime
    ''' <summary>
    ''' A new worker is created for each import; the IsBusy check at the top of the entry function
    ''' refuses a second import while this one runs.
    ''' </summary>
    Private i_AsyncWorker As BackgroundWorker
    Private i_MainWindow As MainWindow
    ''' <summary>
    ''' Workspace of the current import. The handlers, the VM_StatusBar and VM_MainWindow properties
    ''' and parts of Read_SOLDefinitions read this field, so the entry function must set it before
    ''' any of them run.
    ''' </summary>
    Private i_VM_Workspace As ViewModel_Workspace

    ''' <summary>
    ''' Cleared at the start of each import; each entry becomes a "Feature exists more than once"
    ''' error when the import completes.
    ''' </summary>
    Private ReadOnly i_DuplicatesInSOL As New List(Of ViewModel_Feature)

    ''' <summary>
    ''' Header/history state machine: a "$$" line sets the first flag, a "/Aenderungsstand" comment
    ''' moves to history mode, and a "#M" line clears both. Nothing in this module resets them when
    ''' a new import starts.
    ''' </summary>
    Public IstErsterKommentarNachKopfdaten As Boolean = False
    Public IstAenderungsHistorie As Boolean = False
    ''' <summary>
    ''' Latest block of up to three consecutive "/" lines. It is replaced by an empty, not-present
    ''' instance on "%" and "H" lines and is handed to FillHauptRekord for the next element.
    ''' </summary>
    Dim SlashKommentare As New IXVIVANMessData.Kommentar
    ''' <summary>
    ''' Every "%" line other than "%FMK:" is appended here, and the collected lines are passed to
    ''' FillHauptRekord.
    ''' </summary>
    Dim ProzentKommentare As New IXVIVANMessData.Kommentar
    Dim curIxvivanSNR As New IXVIVANMessData.SNR
    Dim curIxvivanLNR As New IXVIVANMessData.IxvivanLNR
    ''' <summary>
    ''' Modal state taken from H, #M, #BS: and #SNR: lines. It persists from line to line and is
    ''' passed to every element builder.
    ''' </summary>
    Dim curIxvivanModals As New IXVIVANMessData.Modals
    ''' <summary>
    ''' ReadOnly fixes only the reference; each "%FMK:" line overwrites its Present and Zeile
    ''' values.
    ''' </summary>
    Private ReadOnly curFMKName As New IXVIVANMessData.FMKName
    ''' <summary>
    ''' Filled by lines numbered 701 to 799 and passed to FillHauptRekord, so a tolerance line
    ''' applies to the element built after it.
    ''' </summary>
    Dim curToleranzRekord As New IXVIVANMessData.ToleranzRekord
    ''' <summary>
    ''' Set True by a "#BS:" line with a value and False by one with a blank value; passed to the
    ''' SNR filler for "#SNR:" lines.
    ''' </summary>
    Dim HasAttributBlechstärke As Boolean = False
    Dim HasAttributEinzelteilKennung As Boolean = False
    ''' <summary>
    ''' Both properties reach through i_VM_Workspace, so they throw a null reference until the entry
    ''' function has stored a workspace.
    ''' </summary>
    Public ReadOnly Property VM_StatusBar As ViewModel_StatusBar
        Get
            Return VM_MainWindow.VM_StatusBar
        End Get
    End Property

    Public ReadOnly Property VM_MainWindow As ViewModel_MainWindow
        Get
            Return i_VM_Workspace.VM_MainWindow
        End Get
    End Property
    ''' <summary>
    ''' Runs the import synchronously from the caller's point of view: it blocks until the worker
    ''' and its completion handler have finished.
    ''' </summary>
    Public Function Create_Messelemente_FromBackgroundWorker(ByRef VM_Workspace As ViewModel_Workspace) As IXVIVANMessElements
        ' Never assigned, so this always returns Nothing; the worker leaves the result in
        ' VM_Workspace.IXVIVANMessElements.
        Dim retVal As IXVIVANMessElements = Nothing
        Try
            '-- Initialize the variables
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Function
            i_AsyncWorker = New BackgroundWorker
            i_MainWindow = VM_Workspace.MainWindow
            i_VM_Workspace = VM_Workspace

            ' Features, messages and documents are cleared before the licence check, so a refused
            ' import still leaves the workspace empty.
            i_VM_Workspace.VM_Features.Clear()
            i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Clear()
            i_VM_Workspace.VM_ErrorWarningMessages.VM_Warnings.Clear()
            i_VM_Workspace.VM_ErrorWarningMessages.VM_Messages.Clear()

            i_DuplicatesInSOL.Clear()


            i_VM_Workspace._Documents.Clear()

            If Not VM_Workspace.IsIXVIVANConverterLizensePresent() Then
                Dim msg As String = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "msgOperationNotAllowedWithoutIXVIVANLicense")
                Dim msgtitle As String = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "msgDongleOptionIXVIVANIsMissing")
                MessageBox.Show(msg, msgtitle, MessageBoxButton.OK, MessageBoxImage.Error)
                Exit Try
            End If

            ' PCD is hidden during the import unless the workspace asks to keep it visible. The
            ' completion handler's Finally shows it again, so it is hidden only after the licence
            ' check has passed.
            If Not VM_Workspace.IsPCDVisible Then
                If i_VM_Workspace.VM_PCD.PCD IsNot Nothing Then CType(i_VM_Workspace.VM_PCD.PCD, PCDLRN.IApplication).Visible = False
            End If
            ' A new map structure before the worker starts, so the SNR/Region/Bereich lists that
            ' Read_SOLDefinitions fills are the ones the workspace keeps.
            i_VM_Workspace.VM_MapStructure = New ViewModel_MapStructure(i_VM_Workspace)


            ' The worker is new on every call, so these handlers are never attached twice to the
            ' same instance.
            AddHandler i_AsyncWorker.ProgressChanged, AddressOf BwAsync_ProgressChanged_CreateMesselemente
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf BwAsync_RunWorkerCompleted_CreateMesselemente
            AddHandler i_AsyncWorker.DoWork, AddressOf BwAsync_DoWork_CreateMesselemente
            i_AsyncWorker.WorkerReportsProgress = True


            ' The worker was just created, so IsBusy is False here and the Else branch always
            ' starts it.
            If i_AsyncWorker.IsBusy Then
                i_AsyncWorker.CancelAsync()
            Else
                i_Date1 = Now
                VM_StatusBar.Timer.Visibility = Visibility.Visible
                VM_StatusBar.Progress.Visibility = Visibility.Visible
                VM_StatusBar.ProgressBar.Visibility = Visibility.Visible

                VM_MainWindow.Cursor = Cursors.Wait
                ' The workspace is passed as the argument, but DoWork reads the i_VM_Workspace
                ' field instead of e.Argument.
                i_AsyncWorker.RunWorkerAsync(VM_Workspace)
            End If


            ' IsBusy turns False only when the worker's completion callback runs on this thread,
            ' so the loop has to pump messages; the progress updates and the completion handler
            ' are also delivered through this pumping.
            While i_AsyncWorker.IsBusy
                Application.DoEvents()
            End While


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Create_Messelemente_FromBackgroundWorker()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return retVal
    End Function

    Public Sub BwAsync_DoWork_CreateMesselemente(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Every exception is caught and shown here, so RunWorkerCompleted never receives e.Error
        ' from this method and takes its success branch even after a failure.
        Try
            Dim EachLine As String, counts As Integer

            Dim bwAsync As BackgroundWorker = CType(sender, BackgroundWorker)

            Dim LineCount As Integer = 0
            Dim listOFMessElements As New List(Of OneSNR)
            Dim Kommentare As New Kommentar
            Dim Information As New Kommentar
            ' These locals shadow the module fields of the same names; Find_IXVIVANMessFeature
            ' works on the module fields.
            Dim curIxvivanSNR As New SNR
            Dim curIxvivanLNR As New IxvivanLNR
            Dim curIxvivanModals As New Modals
            Dim curFMKName As New FMKName
            Dim curToleranzRekord As New ToleranzRekord


            ' A new container is set before parsing, so elements from a previous import are
            ' dropped.
            i_VM_Workspace.IXVIVANMessElements = New IXVIVANMessElements

            Dim tempFilePath As String = i_VM_Workspace.VM_Settings.SOLFileName + "_tmp"
            Dim fs As New System.IO.FileStream(i_VM_Workspace.VM_Settings.SOLFileName, IO.FileMode.Open, IO.FileAccess.Read)
            Using sr As New System.IO.StreamReader(fs)
                ' A stale temp file is deleted first because FileMode.CreateNew fails if the file
                ' already exists.
                If System.IO.File.Exists(tempFilePath) Then System.IO.File.Delete(tempFilePath)
                Dim fs_Out As New System.IO.FileStream(tempFilePath, System.IO.FileMode.CreateNew, IO.FileAccess.Write)
                Using w As New System.IO.StreamWriter(fs_Out)
                    While Not sr.EndOfStream
                        Dim lineFromFile = sr.ReadLine()
                        Dim strTmp As String = String.Empty
                        ' ReadLine has already removed the line break, and WriteLine adds a new
                        ' one, so only control characters inside a line go; for example "A<TAB>B"
                        ' becomes "AB" and the line count stays the same.
                        For Each chr As Char In lineFromFile
                            If Not Char.IsControl(chr) Then
                                strTmp = strTmp & chr
                            End If
                        Next
                        w.WriteLine(strTmp)
                    End While
                End Using
            End Using
            ' The original SOL file is replaced in place, so the file on disk stays rewritten
            ' without control characters after the import.
            System.IO.File.Delete(i_VM_Workspace.VM_Settings.SOLFileName)
            System.IO.File.Move(tempFilePath, i_VM_Workspace.VM_Settings.SOLFileName)

            counts = 0
            fs = New System.IO.FileStream(i_VM_Workspace.VM_Settings.SOLFileName, IO.FileMode.Open, IO.FileAccess.Read)
            Using sr As New System.IO.StreamReader(fs)
                While Not IsNothing(sr.ReadLine())
                    counts += 1
                End While
            End Using


            Dim SOLFileLines As New List(Of String)
            fs = New System.IO.FileStream(i_VM_Workspace.VM_Settings.SOLFileName, IO.FileMode.Open, IO.FileAccess.Read)
            Dim i As Integer = 0
            Using sr As New System.IO.StreamReader(fs)
                ' Reads the cleaned file into memory so that Find_IXVIVANMessFeature can look
                ' ahead at following lines by index.
                While sr.Peek <> -1
                    i += 1
                    EachLine = sr.ReadLine
                    SOLFileLines.Add(EachLine)
                End While
            End Using

            Call Read_SOLDefinitions(SOLFileLines, bwAsync, i_VM_Workspace)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_DoWork_CreateMesselemente", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread after DoWork has returned; on success it builds the documents the user
    ''' sees.
    ''' </summary>
    Public Sub BwAsync_RunWorkerCompleted_CreateMesselemente(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            If e.[Error] IsNot Nothing Then
                MessageBox.Show(e.[Error].Message)
            ElseIf e.Cancelled Then
            Else

                ' The elapsed time uses only the Hours component, so 3725 seconds shows as
                ' "01:02:05" and any whole days are not shown.
                Dim Date1 As DateTime = Now
                Dim TimeNeeded As New TimeSpan(Date1.Ticks - i_Date1.Ticks)
                Dim msg As String = "Time for importing the SOL file"
                Dim TimeBoxMessage As String = String.Empty
                TimeBoxMessage = TimeBoxMessage & msg & vbCrLf
                TimeBoxMessage = TimeBoxMessage & vbCrLf
                TimeBoxMessage = TimeBoxMessage & "      " & TimeNeeded.Hours.ToString.PadLeft(2, "0") & ":" & TimeNeeded.Minutes.ToString.PadLeft(2, "0") & ":" & TimeNeeded.Seconds.ToString.PadLeft(2, "0")

                ' The feature list document goes to position 0 only if it is not already open;
                ' with no features it is not shown at all.
                If i_VM_Workspace.VM_Features.Count > 0 Then
                    i_VM_Workspace.VM_Features.IsVisible = True
                    If i_VM_Workspace._Documents.IndexOf(i_VM_Workspace.VM_Features) = -1 Then
                        i_VM_Workspace._Documents.Insert(0, i_VM_Workspace.VM_Features)
                    End If
                    i_VM_Workspace.VM_Features.UpdateFilterOnFeaturesCollection()
                End If
                ' Built from IXVIVANMessKopfdaten, which Find_IXVIVANMessFeature replaces on each
                ' "$$" line.
                Dim vm_Kopfdaten As New ViewModel_Kopfdaten(i_VM_Workspace.IXVIVANMessKopfdaten, i_VM_Workspace)
                i_VM_Workspace.KopfdatenPresenter = vm_Kopfdaten
                i_VM_Workspace._Documents.Add(vm_Kopfdaten)

                i_VM_Workspace.VM_Features.IsActive = True

                ' Each recorded duplicate is turned into an error entry that points at its feature
                ' and its index in the program.
                For Each vmFeature In i_DuplicatesInSOL
                    i_VM_Workspace.VM_ErrorWarningMessages.VM_Errors.Add(New ViewModel_Error(vmFeature.ID, vmFeature.IndexInPP, ENUM_STATUS.STATUS_ERROR, "Feature exists more than once in SOL file", ENUM_STATUS_TYPE.STATUS_FEATURE_EXISTS_MORE_THAN_ONCE, "", vmFeature))
                Next
                VM_StatusBar.Hauptaktivität.Text = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_Ready")

                ' Selects the first feature; an exception here or earlier in the Try is shown by
                ' the Catch and skips VerifyAll.
                i_VM_Workspace.VM_Features.SelectedItem = i_VM_Workspace.VM_Features.Item(0)

            End If
            ' Also runs after an error or a cancellation, since it sits outside the If.
            i_VM_Workspace.VM_Commands.VerifyAll.Execute(Nothing)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_CreateMesselemente", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            ' Always restores the status bar and cursor. PCD is made visible even if it was
            ' visible before the import started.
            VM_StatusBar.ProgressBar.Visibility = Visibility.Hidden
            VM_StatusBar.Progress.Visibility = Visibility.Hidden
            VM_StatusBar.Timer.Visibility = Visibility.Hidden
            VM_MainWindow.Cursor = Cursors.Arrow
            If i_VM_Workspace.VM_PCD.PCD IsNot Nothing Then CType(i_VM_Workspace.VM_PCD.PCD, PCDLRN.IApplication).Visible = True
        End Try


    End Sub
    ''' <summary>
    ''' Runs on the UI thread for each ReportProgress call made by Read_SOLDefinitions.
    ''' </summary>
    Public Sub BwAsync_ProgressChanged_CreateMesselemente(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try

            ' CType throws if UserState is some other type; a Nothing UserState skips the text
            ' updates but still moves the bar.
            Dim CustomClass As ClsStatusBarInfo = CType(e.UserState, ClsStatusBarInfo)
            If Not (CustomClass Is Nothing) Then
                If Not (i_MainWindow Is Nothing) Then
                    VM_StatusBar.Hauptaktivität.Text = CustomClass.Message
                    VM_StatusBar.Progress.Text = e.ProgressPercentage & "%"


                    Dim Date2 As DateTime = Now
                    ' Same HH:MM:SS format as the completion handler, counted from i_Date1.
                    Dim TimeNeeded As New TimeSpan(Date2.Ticks - i_Date1.Ticks)
                    Dim strTime2Display As String = TimeNeeded.Hours.ToString.PadLeft(2, "0") & ":" & TimeNeeded.Minutes.ToString.PadLeft(2, "0") & ":" & TimeNeeded.Seconds.ToString.PadLeft(2, "0")
                    VM_StatusBar.Timer.Text = strTime2Display
                End If

            End If


            ' The bar is fixed to a 0..100 range to match the percentage computed in
            ' Read_SOLDefinitions.
            If VM_StatusBar.ProgressBar IsNot Nothing Then
                With VM_StatusBar.ProgressBar
                    .Maximum = 100
                    .Value = e.ProgressPercentage
                    .Visibility = Visibility.Visible
                End With

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_CreateMesselemente", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the line list into measurement elements and feature view models, and also fills the
    ''' SNR, Region and Bereich lists of the map structure.
    ''' </summary>
    Public Function Read_SOLDefinitions(SOLFileLines As List(Of String), ByRef Loc_AsyncWorker As BackgroundWorker, ByRef VM_Workspace As ViewModel_Workspace) As Boolean
        ' No path sets this to True, so the function returns False whether or not parsing
        ' succeeded.
        Dim retVal As Boolean = False
        Try


            Dim LineCount As Integer = 0

            Dim ListOfLines As New List(Of String)
            Dim SOLLineCount As Integer = SOLFileLines.Count
            Dim iCnt As Integer
            ' Keyed by FinalNameShort; cleared here so keys from an earlier import do not show up
            ' as duplicates.
            VM_Workspace.VM_Features.Features_Dictionary.Clear()
            For iCnt = 0 To SOLFileLines.Count - 1
                Dim EachLine As String = SOLFileLines(iCnt)
                ' The Double quotient is rounded to Integer with banker's rounding: with 1000
                ' lines, index 5 gives 0.5 and so 0, index 15 gives 1.5 and so 2, and index 999
                ' gives 99.9 and so 100. An empty list never enters the loop, so there is no
                ' division by zero.
                Dim IValue As Integer = ((iCnt / SOLLineCount) * 100)

                Dim CustomClass As New ClsStatusBarInfo()
                CustomClass.Message = VM_Workspace.Localize.StatusBarMessages.EinlesenSOLDatei
                Loc_AsyncWorker.ReportProgress(IValue, CustomClass)

                Select Case iCnt
                    Case 0 To 20
                        VM_Workspace.IXVIVANMessElements.Header.Add(EachLine)
                    Case Else
                        ' iCnt is passed ByRef, and Find_IXVIVANMessFeature advances it past the
                        ' comment and follow lines it consumes, so the For loop skips them.
                        Dim new_IXVIVANMessElement As IxvivanMessElement = Find_IXVIVANMessFeature(EachLine, SOLFileLines, iCnt, VM_Workspace)

                        If Not (new_IXVIVANMessElement Is Nothing) Then


                            VM_Workspace.IXVIVANMessElements.Add(new_IXVIVANMessElement)

                            Dim vm_Feature As New ViewModel_Feature(new_IXVIVANMessElement, i_VM_Workspace)

                            Dim newKey As String = new_IXVIVANMessElement.Adresse.FinalNameShort
                            ' On a duplicate key the dictionary keeps the first feature and a
                            ' warning is shown.
                            If Not VM_Workspace.VM_Features.Features_Dictionary.TryAdd(newKey, vm_Feature) Then
                                MessageBox.Show(newKey, "This ID exists already", MessageBoxButton.OK, MessageBoxImage.Warning)
                            End If


                            ' The feature is added to the list even when its key was a duplicate,
                            ' so the list can hold more entries than the dictionary.
                            VM_Workspace.VM_Features.Add(vm_Feature)

                            ' The IndexOf checks keep each SNR, region and Bereich only once, in
                            ' order of first appearance.
                            If VM_Workspace.VM_MapStructure.SNRListSOL.IndexOf(vm_Feature.SNR) = -1 Then
                                VM_Workspace.VM_MapStructure.SNRListSOL.Add(vm_Feature.SNR)
                            End If

                            If VM_Workspace.VM_MapStructure.RegionListSOL.IndexOf(vm_Feature.Region) = -1 Then
                                VM_Workspace.VM_MapStructure.RegionListSOL.Add(vm_Feature.Region)
                            End If


                            If i_VM_Workspace.VM_MapStructure.BereichListSOL.IndexOf(vm_Feature.Bereich) = -1 Then
                                VM_Workspace.VM_MapStructure.BereichListSOL.Add(vm_Feature.Bereich)
                            End If
                        End If

                End Select

            Next


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_CreateMesselemente - Read_SOLDefinitions()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Takes one line and returns a new element only for L/R/N lines numbered 1 to 99 (except 41);
    ''' every other prefix only updates module state or the workspace and returns Nothing. The ByRef
    ''' index moves forward when following lines are consumed.
    ''' </summary>
    Public Function Find_IXVIVANMessFeature(
                                       strLine As String,
                                       SOLFileLines As List(Of String),
                                       ByRef intLineCnt As Integer,
                                       ByRef VM_Workspace As ViewModel_Workspace
                                       ) As IxvivanMessElement

        '------------------------------------------------------
        Dim retIxvivanMessElement As IxvivanMessElement = Nothing
        Dim HasAttributSNR As Boolean = False
        Dim HasAttributLNR As Boolean = False
        'Search for "$$"
        Try
            ' Every "$$" line rebuilds the header data from the Header list gathered so far and
            ' opens the general-info comment section.
            If (Mid(strLine, 1, 2) = "$$") Then
                ' Index 21 is the first line that Read_SOLDefinitions passes here, so only a "$$"
                ' line right after the 21 header lines is added to the header.
                If intLineCnt = 21 Then
                    VM_Workspace.IXVIVANMessElements.Header.Add(strLine)
                End If

                VM_Workspace.IXVIVANMessKopfdaten = New IXVIVANMessKopfdaten(VM_Workspace.IXVIVANMessElements.Header, VM_Workspace)
                IstErsterKommentarNachKopfdaten = True

            ElseIf Mid(strLine, 1, 1) = "/" Then    ' Found a "normal" comment
                ' Once "/Aenderungsstand" has been seen, every "/" line goes to the change history
                ' until a "#M" line ends it.
                If IstAenderungsHistorie = True Then
                    VM_Workspace.IXVIVANMessElements.AenderungsHistorie.Add(strLine)
                Else
                    If IstErsterKommentarNachKopfdaten = True Then
                        VM_Workspace.IXVIVANMessElements.AllgInfo.Add(strLine)
                        ' The "/Aenderungsstand" line itself is still stored in AllgInfo before
                        ' the mode switches.
                        If Mid(strLine, 1, 16) = "/Aenderungsstand" Then
                            IstErsterKommentarNachKopfdaten = False
                            IstAenderungsHistorie = True
                        End If
                    Else
                        ' Collects this line and up to two more consecutive "/" lines into a fresh
                        ' block that replaces the previous one.
                        SlashKommentare.Present = True
                        SlashKommentare.Item.Clear()
                        For I As Integer = 1 To 3
                            Dim lnzeile As New IXVIVANMessData.InLine
                            lnzeile.LfdNr = intLineCnt
                            lnzeile.Line = SOLFileLines(intLineCnt)
                            SlashKommentare.Item.Add(lnzeile)
                            intLineCnt = intLineCnt + 1
                            ' The file's last line is never collected here; the index steps back
                            ' so the caller's loop reaches that line on its own.
                            If intLineCnt = SOLFileLines.Count - 1 Then
                                intLineCnt = intLineCnt - 1
                                Exit For
                            End If

                            ' Stepping back leaves the index on the last comment line, so the
                            ' caller's Next lands on the non-comment line.
                            If Mid(SOLFileLines(intLineCnt), 1, 1) <> "/" Then
                                intLineCnt = intLineCnt - 1
                                Exit For
                            End If
                        Next
                    End If

                End If
            ElseIf (Mid(strLine, 1, 5) = "%FMK:") Then
                ' Checked before the general "%" branch so that "%FMK:" lines are stored as the
                ' FMK name and not as percent comments.
                curFMKName.Present = True
                curFMKName.Zeile = strLine
            ElseIf (Mid(strLine, 1, 1) = "%" And Mid(strLine, 1, 5) <> "%FMK:") Then
                SlashKommentare = New IXVIVANMessData.Kommentar
                SlashKommentare.Present = False
                Dim lnzeile As New IXVIVANMessData.InLine
                lnzeile.LfdNr = intLineCnt
                lnzeile.Line = strLine
                ProzentKommentare.Item.Add(lnzeile)
            ElseIf (Mid(strLine, 1, 1) = "H") Then
                ' A mode line (H) discards the pending slash comments, so those comments do not
                ' attach to the next element.
                SlashKommentare = New IXVIVANMessData.Kommentar
                SlashKommentare.Present = False
                Call IXVIVANMessShared.FillDatentypIxvivanH(strLine, curIxvivanModals)
            ElseIf (Mid(strLine, 1, 1) = "L" Or Mid(strLine, 1, 1) = "R" Or Mid(strLine, 1, 1) = "N") Then
                Dim LineNr As Long = Len(strLine)

                ' The record number is read from columns 60 to 62. A shorter line makes Mid return
                ' an empty string, CLng then throws, and the Catch shows the line, so no element
                ' is made.
                LineNr = CLng(Mid(strLine, 60, 3))
                ' Case 41 is matched first, so number 41 builds no element even though it lies
                ' within 1 To 99.
                Select Case LineNr
                    Case 41
                        ' STart einer Messtrecke
                        ' nach einer Messtecke erfolgt die Zuweisung zu einem
                        ' Handlingselement (Anwendung der Messstrecke)
                        '--------------------------------------------------------
                        ' 0.41 1.60 
                        ' 2 b 2 1.25
                        '--------------------------------------------------------
                    Case 1 To 99
                        ' Bearbeitung der handlingelemente
                        '--------------------------------------------------------
                        ' 0.20F 1.20 1
                        ' L 2 t 2 t  2 2.0  1.0  2.0  35.01  8.0  4
                        ' Handlingselement wird analysiert und klartext
                        ' jeweiiger Erläuteungen aufgefüllt
                        ' Tabelle, Sicken, Formeigenschaften
                        '--------------------------------------------------------
                        Dim curMessElement As New IxvivanMessElement(VM_Workspace.IXVIVANMessSettings)
                        curMessElement.IsSupported = False

                        Dim NewInline As New IXVIVANMessData.InLine
                        NewInline.LfdNr = intLineCnt
                        NewInline.Line = SOLFileLines(intLineCnt)
                        curMessElement.InLines.Add(NewInline)
                        curIxvivanLNR = New IxvivanLNR
                        curIxvivanLNR = IXVIVANMessShared.FillDatentypIxvivanLRN(strLine, curIxvivanModals)
                        curMessElement.NummerischeDaten.Add(curIxvivanLNR)
                        curMessElement.LineNrInSOL = intLineCnt
                        ' The main record is built from all the carried state: modals, H-mode
                        ' data, the last tolerance record, the comment blocks and the FMK name.
                        IXVIVANMessShared.FillHauptRekord(curMessElement, curIxvivanModals, curIxvivanModals.H, curIxvivanLNR, curToleranzRekord, SlashKommentare, ProzentKommentare, curFMKName)

                        curMessElement.Index = VM_Workspace.IXVIVANMessElements.IndexOf(curMessElement)
                        ' Looks ahead at up to eight following lines. It stops at the end of the
                        ' list or at the first line not starting with L, R or N.
                        For I As Integer = 2 To 9
                            If intLineCnt = SOLFileLines.Count - 1 Then Exit For
                            Dim strLine1 As String = SOLFileLines(intLineCnt + 1)


                            If Mid(strLine1, 1, 1) <> "L" And Mid(strLine1, 1, 1) <> "R" And Mid(strLine1, 1, 1) <> "N" Then
                                Exit For
                            Else
                                LineNr = CLng(Mid(strLine1, 60, 3))
                            End If

                            ' Only numbers 101 to 198 are consumed as follow records. Any other
                            ' L/R/N number leaves the index unchanged, so the following passes
                            ' only re-read that same line.
                            If LineNr > 100 And LineNr < 199 Then
                                intLineCnt = intLineCnt + 1
                                Dim NewInline1 As New IXVIVANMessData.InLine
                                NewInline1.LfdNr = intLineCnt
                                NewInline1.Line = strLine1
                                curMessElement.InLines.Add(NewInline1)
                                Dim curIxvivanLNR1 As New IxvivanLNR
                                curIxvivanLNR1 = IXVIVANMessShared.FillDatentypIxvivanLRN(strLine1, curIxvivanModals)
                                curMessElement.NummerischeDaten.Add(curIxvivanLNR1)
                                IXVIVANMessShared.FillFolgeRekord(curMessElement, I, curIxvivanLNR)

                            End If
                        Next
                        IXVIVANMessShared.PrüfeAufWechselInEinzelteilkennung(VM_Workspace.IXVIVANMessElements.SNRs, curIxvivanSNR)
                        ' This one-based position is the one the element will have once
                        ' Read_SOLDefinitions adds it: with 4 elements already stored, the new
                        ' element gets Index 5.
                        curMessElement.Index = VM_Workspace.IXVIVANMessElements.Count + 1
                        retIxvivanMessElement = curMessElement

                    Case 701 To 799
                        ' Handlingselemente: Parameterzeile 
                        '      Features toleranzen
                        ' L 1 t 7 s    40.00     .04     .02    1.00 100.00  7.02   -.05
                        If LineNr = 705 Then
                            Trace.WriteLine("")
                        End If
                        ' The tolerance line updates the shared tolerance record and returns no
                        ' element of its own.
                        curIxvivanLNR = IXVIVANMessShared.FillDatentypIxvivanLRN(strLine, curIxvivanModals)
                        Call IXVIVANMessShared.FillToleranzRekord(curToleranzRekord, curIxvivanLNR)
                End Select
            ElseIf (Mid(strLine, 1, 2) = "#M") Then
                ' A measurement-region line ends both the general-info and the change-history
                ' comment modes.
                IstErsterKommentarNachKopfdaten = False
                IstAenderungsHistorie = False
                curIxvivanModals.Messregion.Inline = strLine
                ' For "#M05 ABC" the region is "M05" (columns 2 to 4) and the name is taken from
                ' column 6 onward, up to 40 characters.
                curIxvivanModals.Messregion.Messregion = Mid(strLine, 2, 3)
                curIxvivanModals.Messregion.BenennungMessregion = Mid(strLine, 6, 40)

            ElseIf (Mid(strLine, 1, 1) = "&") Then

            ElseIf (Mid(strLine, 1, 5) = "#SNR:") Then  ' Found Modal for Typ H
                ' Modals über mehre SNR bis zum nächsten Messelement gültig 
                ' außer "BS"
                curIxvivanSNR = New SNR
                ' Only a line with at least seven blanks after "#SNR:" counts as empty. Such a
                ' line keeps the current modal sheet thickness and does not call the filler; a
                ' bare "#SNR:" goes to the filler.
                If Mid(strLine, 1, 12) = "#SNR:       " Then
                    HasAttributEinzelteilKennung = False
                    curIxvivanSNR = New SNR
                    curIxvivanSNR.dBlechstaerke = curIxvivanModals.dBS
                    curIxvivanSNR.Blechstaerke = curIxvivanModals.sBS
                Else
                    Call IXVIVANMessShared.FillbmwModalsForDatentypIxvivanSNR_New(strLine, intLineCnt, curIxvivanSNR, curIxvivanModals, HasAttributBlechstärke)
                End If

            ElseIf (Mid(strLine, 1, 4) = "#BS:") Then  ' Found Modal for Typ H
                ' Modals über mehre SNR bis zum nächsten Messelement gültig 
                ' außer "BS"
                curIxvivanModals.sBS = strLine.Substring(0, 8)
                ' Substring(0, 8) above throws on a line shorter than eight characters, and the
                ' catch skips the line. A blank value after "#BS:" sets the thickness to 0;
                ' otherwise it is parsed with the file's decimal point, whatever the culture.
                If Trim(strLine.Substring(4)) = "" Then
                    HasAttributBlechstärke = False
                    curIxvivanModals.dBS = 0
                Else
                    HasAttributBlechstärke = True
                    curIxvivanModals.dBS = Double.Parse(Trim(strLine.Substring(4)), System.Globalization.CultureInfo.InvariantCulture)
                End If

                ' The thickness is copied into both the current SNR and the modal SNR, so elements
                ' built after this line see it.
                curIxvivanSNR.Blechstaerke = curIxvivanModals.sBS
                curIxvivanSNR.dBlechstaerke = curIxvivanModals.dBS
                curIxvivanModals.SNR.dBlechstaerke = curIxvivanModals.dBS

            ElseIf (Mid(strLine, 1, 2) = "#K") Then

                ' The line is shown and skipped; no element is returned for it.
                MsgBox(strLine, MsgBoxStyle.Exclamation, "NOT YET supported '#K'")
                Return Nothing
            ElseIf (Mid(strLine, 1, 2) = "#S") Then  ' Found Modal for Typ 3
            ElseIf (Mid(strLine, 1, 1) = "#") Then 'Found Modal for Typ H oder qsdefb-Messtaster
            End If
        Catch ex As Exception
            ' Any parse failure (CLng on the columns, the BS number, the filler calls) ends up
            ' here: the line is reported and the function returns whatever element had been
            ' assigned before the failure.
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "Line : " & intLineCnt & vbCrLf & vbCrLf & strLine & vbCrLf & vbCrLf & "Length : " & strLine.Length, "Module_CreateMesselemente - Find_IXVIVANMessFeature()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return retIxvivanMessElement
    End Function


End Module
