Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports Common.BasisKlassen
Imports GalraTix.ViewModel

''' <summary>
''' The module keeps all of its state in module-level fields, so one comparison run owns them from
''' Compare_BackgroundWorker until the completion handler has finished.
''' </summary>
Module Module_Compare

#Region "Declaration of properties"

    ' Declaration of local VARIABLES 
    Private sDimension As String = String.Empty
    ''' <summary>
    ''' Localized reason text used when a whole dimension command is absent. It stays empty until
    ''' DoWork has run at least once, so helpers that use it before that would write empty reasons.
    ''' </summary>
    Private sDimensionIsMissing As String = String.Empty
    ''' <summary>
    ''' Localized reason text used when a dimension exists but has no command for the requested X, Y
    ''' or Z axis. Both the OTol and the UTol reasons of that axis receive it.
    ''' </summary>
    Private sDimensionAxisIsMissing As String = String.Empty

    ''' <summary>
    ''' Coordinate threshold, 0.001 by default. It also applies to the diameter and to the K102
    ''' width and length. The centre checks flag a change when the rounded difference is &gt;= this
    ''' value, and the dimension checks only when it is strictly &gt;. A difference of exactly 0.001
    ''' therefore flags the centre but not the dimension.
    ''' </summary>
    Public Property TRESHCOORD As Double = 0.001   ' zur Abgrenzung maßgeblicher Differenzen in [mm]
    ''' <summary>
    ''' Vector threshold for the I, J and K components of the K111 and K112 direction records.
    ''' Differences are rounded to 6 decimals before the &gt;= test, so 0.0000049 becomes 0.000005
    ''' and does not flag against 0.00001.
    ''' </summary>
    Public Property TRESHVECTOR As Double = 0.00001  ' zr Abgrenzung maßgeblicher Differenzen von I, J und K-Komponenten des Richtungsvektors
    ''' <summary>
    ''' Tolerance threshold for the Plus/OTol and Minus/UTol comparisons. Differences are rounded to
    ''' 4 decimals and must be strictly greater than this value to flag a change.
    ''' </summary>
    Public Property TRESHTOLERANZEN As Double = 0.001

    ' Declaration of local IVARIABLES 
    Private i_Date1 As Date                                                     ' Starttime of routine
    ''' <summary>
    ''' Worker of the current run. It is replaced on every accepted call of
    ''' Compare_BackgroundWorker, and the IsBusy check on it is what blocks a second concurrent run.
    ''' </summary>
    Private i_AsyncWorker As BackgroundWorker
    ''' <summary>
    ''' Workspace of the current run, read by DoWork, by the completion handler and by the
    ''' VM_MainWindow property. Until the first call it is Nothing, and the status-bar properties
    ''' then throw.
    ''' </summary>
    Private i_VM_Workspace As ViewModel_Workspace
    ''' <summary>
    ''' Settings of the current run. They provide the threshold property presenter and the language
    ''' used for the ready text.
    ''' </summary>
    Private i_VM_Settings As ViewModel_Settings
    ''' <summary>
    ''' Property presenter whose Treshold_XYZ, Treshold_IJK and Treshold_TOL strings
    ''' VerifyThresholdsAndResetIfNeeded parses and writes back.
    ''' </summary>
    Private i_VM_IXVIVANMessProperties As ViewModel_IXVIVANMessProperties
    ''' <summary>
    ''' PCDLRN command collection handed to Verify_FeatureStructure and Read_Feature inside DoWork.
    ''' </summary>
    Private i_Cmds As PCDLRN.Commands

#End Region

#Region "Teildaten für Ktreisfläche"

    ''' <summary>
    ''' Starts an asynchronous comparison of _ViewModel_Feature against the part program. Every path
    ''' returns the Nothing set at the start; the outcome of a run can only be read from
    ''' VM_Feature.VM_Status after the worker has completed.
    ''' </summary>
    Public Function Compare_BackgroundWorker(ByRef VM_Workspace As ViewModel_Workspace, _Cmds As PCDLRN.Commands, Optional _ViewModel_Feature As ViewModel_Feature = Nothing) As IXVIVANMessData.IXVIVANMessElements

        Dim oResult As IXVIVANMessData.IXVIVANMessElements = Nothing
        Try

            ' A busy worker means a run is still using the shared fields, so the call returns at
            ' once without touching them.
            If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Return oResult
            ' A fresh worker is created for each run, and the three handlers below are attached to
            ' this new instance only.
            i_AsyncWorker = New BackgroundWorker
            i_VM_Workspace = VM_Workspace
            i_VM_Settings = VM_Workspace.VM_Settings
            i_VM_IXVIVANMessProperties = i_VM_Settings.IXVIVANMessPropertiesPresenter
            i_Cmds = _Cmds
            ' The feature goes into the module field VM_Feature, which DoWork reads. It must be
            ' set before RunWorkerAsync, and an omitted optional argument leaves it Nothing.
            VM_Feature = _ViewModel_Feature

            AddHandler i_AsyncWorker.ProgressChanged, AddressOf bwAsync_ProgressChanged_Compare
            AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf bwAsync_RunWorkerCompleted_Compare
            AddHandler i_AsyncWorker.DoWork, AddressOf bwAsync_DoWork_Compare
            ' Progress reporting has to be enabled before the worker starts, otherwise
            ' ReportProgress calls would throw.
            i_AsyncWorker.WorkerReportsProgress = True

            If i_AsyncWorker.IsBusy = True Then
                i_AsyncWorker.CancelAsync()
            Else
                ' Start time of the run. The progress handler and the completion handler both
                ' measure elapsed time from this value.
                i_Date1 = Date.Now
                VM_StatusBar.Timer.Visibility = Visibility.Visible
                VM_StatusBar.Progress.Visibility = Visibility.Visible
                VM_StatusBar.ProgressBar.Visibility = Visibility.Visible
                ' The wait cursor and the visible progress items are undone in the Finally block
                ' of the completion handler, which runs whether the work succeeded, failed or was
                ' cancelled.
                VM_MainWindow.Cursor = System.Windows.Input.Cursors.Wait
                ' The workspace is passed as the worker argument, but DoWork works from the module
                ' fields set above.
                i_AsyncWorker.RunWorkerAsync(VM_Workspace)
            End If

        Catch ex As Exception
            ' Only exceptions raised while preparing or starting the worker end up here. Errors
            ' inside the comparison are handled in DoWork itself.
            MessageBox.Show(ex.Message, "Compare_BackgroundWorker", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return oResult

    End Function

    ''' <summary>
    ''' Runs on the worker thread and writes its results into VM_Feature.VM_Status. The ID check and
    ''' the centre, diameter, vector, size and comment checks come first; the per-dimension loop
    ''' comes last and reads the centre flags they have set.
    ''' </summary>
    Public Sub bwAsync_DoWork_Compare(sender As Object, e As DoWorkEventArgs)

        Try

            ' The structure check runs first because the flags HasStructureButNoFeatureCmd and
            ' IsAlreadyPresentInPP tested next are read right after it.
            Verify_FeatureStructure(i_Cmds, VM_Feature, i_VM_Workspace, Nothing)

            ' A feature that has structure but no feature command is simply marked as changed, and
            ' no value comparison is done.
            If VM_Feature.HasStructureButNoFeatureCmd Then
                VM_Feature.VM_Status.IsChangeFeature = True
            ElseIf VM_Feature.IsAlreadyPresentInPP OrElse VM_Feature.VM_Status.IsChangeOn_ID = True Then

                ' Read_Feature is called before PPFeature and VM_FeatureInPP are read on the next
                ' lines, which take the part-program side of the comparison from the feature.
                VM_Feature.Read_Feature(i_Cmds)

                Dim oFeatureInPP As IXVIVANMessData.FeatureData = VM_Feature.PPFeature
                Dim oViewModel_FeatureInPP As ViewModel_FeatureInPP = VM_Feature.VM_FeatureInPP

                Dim sMesselement As String = VM_Feature.Localize.Messelement
                sDimensionIsMissing = VM_Feature.Localize.MerkmalFehlt
                sDimensionAxisIsMissing = VM_Feature.Localize.MerkmalachseFehlt
                Dim toleranzenNicht As String = VM_Feature.Localize.Achse
                ' These localized texts go into module fields because the reason strings built
                ' further down, and the private helpers, prefix their messages with them.
                sDimension = VM_Feature.Localize.Merkmal

                ' All change flags are cleared here, before any early exit. A feature that leaves
                ' at the next checks therefore ends with no change flags set.
                VM_Feature.VM_Status.Reset_ChangeStatus()

                ' The exit covers a feature found in the part program but not in the SOL, and a
                ' feature that is neither present in the part program nor flagged for an ID
                ' change.
                If VM_Feature.IsFoundInPPButNotPresentInSOL = True OrElse (Not VM_Feature.IsAlreadyPresentInPP AndAlso Not VM_Feature.VM_Status.IsChangeOn_ID) Then
                    Exit Sub   ' Wenn in PP aber nicht im SOL, dann kann auch nichts verändert sein, und wenn nicht in PP vorhanden, muß es erst einmal neu angelegt werden
                End If

                ' Without numeric data, or with an empty list, there is nothing to compare against.
                If VM_Feature.IXVIVANMessFeature.NummerischeDaten Is Nothing OrElse VM_Feature.IXVIVANMessFeature.NummerischeDaten.Count = 0 Then Exit Sub

                ' Prüfungen auf Meldung neues Merkmal
                Dim dblDifferenz As Double

                ' Check on changed ID
                If Not String.Equals(VM_Feature.ID, oFeatureInPP.ID) Then
                    ' IDs are compared with String.Equals, which is ordinal and case-sensitive, so
                    ' "C1" and "c1" count as a change. The reason stores the ID found in the part
                    ' program.
                    VM_Feature.VM_Status.IsChangeOn_ID = True
                    VM_Feature.VM_Status.IsChangeOn_ID_Reason = oFeatureInPP.ID
                End If

                ' Check on changed nominals
                If VM_Feature.IXVIVANMessFeature.NummerischeDaten.Count > 0 Then


                    ' Prüfungen auf Meldung Änderungen am Merkmal/Merkmalachse
                    ' X-Koordinate-Soll im Fahrzeugkoordinatensystem
                    dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.CenterTheo.X - VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).dblX), 4)
                    ' Example: CenterTheo.X = 100.0012 and dblX = 100.0 give 0.0012, which is >=
                    ' 0.001 and flags X. With 100.0004 the rounded 0.0004 stays below the
                    ' threshold. With 100.00096 the value rounds to 0.001 and is flagged.
                    If dblDifferenz >= TRESHCOORD Then
                        VM_Feature.VM_Status.IsChangeOn_X = True
                        VM_Feature.VM_Status.IsChangeOn_X_Reason = sMesselement + " THEO = " + String.Format("{0:0.000}", oFeatureInPP.CenterTheo.X)
                    End If
                    ' Y-Koordinate-Soll im Fahrzeugkoordinatensystem
                    dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.CenterTheo.Y - VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).dblY), 4)
                    If dblDifferenz >= TRESHCOORD Then
                        VM_Feature.VM_Status.IsChangeOn_Y = True
                        VM_Feature.VM_Status.IsChangeOn_Y_Reason = sMesselement + " THEO = " + String.Format("{0:0.000}", oFeatureInPP.CenterTheo.Y)
                    End If
                    ' Z-Koordinate-Soll im Fahrzeugkoordinatensystem
                    dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.CenterTheo.Z - VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).dblZ), 4)
                    If dblDifferenz >= TRESHCOORD Then
                        VM_Feature.VM_Status.IsChangeOn_Z = True
                        VM_Feature.VM_Status.IsChangeOn_Z_Reason = sMesselement + " THEO = " + String.Format("{0:0.000}", oFeatureInPP.CenterTheo.Z)
                    End If

                    ' X-Koordinate-Soll in Soll-Koordinatensystem
                    dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.CenterTarg.X - VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).dblX), 4)
                    ' The TARG checks run after the THEO checks against the same SOL value. When
                    ' both differ, the flag stays True and the reason ends up as the TARG text,
                    ' because it is written last.
                    If dblDifferenz >= TRESHCOORD Then
                        VM_Feature.VM_Status.IsChangeOn_X = True
                        VM_Feature.VM_Status.IsChangeOn_X_Reason = sMesselement + " TARG = " + String.Format("{0:0.000}", oFeatureInPP.CenterTarg.X)
                    End If
                    ' Y-Koordinate-Soll in Soll-Koordinatensystem
                    dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.CenterTarg.Y - VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).dblY), 4)
                    If dblDifferenz >= TRESHCOORD Then
                        VM_Feature.VM_Status.IsChangeOn_Y = True
                        VM_Feature.VM_Status.IsChangeOn_Y_Reason = sMesselement + " TARG = " + String.Format("{0:0.000}", oFeatureInPP.CenterTarg.Y)
                    End If
                    ' Z-Koordinate-Soll in Soll-Koordinatensystem
                    dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.CenterTarg.Z - VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).dblZ), 4)
                    If dblDifferenz >= TRESHCOORD Then
                        VM_Feature.VM_Status.IsChangeOn_Z = True
                        VM_Feature.VM_Status.IsChangeOn_Z_Reason = sMesselement + " TARG = " + String.Format("{0:0.000}", oFeatureInPP.CenterTarg.Z)
                    End If

                    '  Durchmesser cirlce
                    Select Case VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).strK
                        ' Only numeric records with strK "K004" compare the part-program diameter
                        ' with dblW. Every other record type leaves the diameter flag unchanged.
                        Case "K004" ' cirlce
                            dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.Durchmesser - VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).dblW), 4)
                            If dblDifferenz >= TRESHCOORD Then
                                VM_Feature.VM_Status.IsChangeOn_Durchmesser = True
                                VM_Feature.VM_Status.IsChangeOn_Durchmesser_Reason = sMesselement + " = " + String.Format("{0:0.000}", oFeatureInPP.Durchmesser)
                            End If
                    End Select

                End If

                ' Prüfungen auf Meldung Änderungen am Richtungsvektor 
                If VM_Feature.IXVIVANMessFeature.FolgeRekord.K111.Exist = True Then
                    ' X-Komponente Vektor
                    dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.SurfVector.I - VM_Feature.IXVIVANMessFeature.FolgeRekord.K111.I), 6)
                    ' The K111 vector is compared with SurfVector only when the SOL record exists.
                    ' A missing K111 leaves the I, J and K flags cleared.
                    If dblDifferenz >= TRESHVECTOR Then
                        VM_Feature.VM_Status.IsChangeOn_I = True
                        VM_Feature.VM_Status.IsChangeOn_I_Reason = sMesselement + " = " + String.Format("{0:0.000000}", oFeatureInPP.SurfVector.I)
                    End If
                    ' Y-Komponente Vektor
                    dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.SurfVector.J - VM_Feature.IXVIVANMessFeature.FolgeRekord.K111.J), 6)
                    If dblDifferenz >= TRESHVECTOR Then
                        VM_Feature.VM_Status.IsChangeOn_J = True
                        VM_Feature.VM_Status.IsChangeOn_J_Reason = sMesselement + " = " + String.Format("{0:0.000000}", oFeatureInPP.SurfVector.J)
                    End If
                    ' Z-Komponente Vektor
                    dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.SurfVector.K - VM_Feature.IXVIVANMessFeature.FolgeRekord.K111.K), 6)
                    If dblDifferenz >= TRESHVECTOR Then
                        VM_Feature.VM_Status.IsChangeOn_K = True
                        VM_Feature.VM_Status.IsChangeOn_K_Reason = sMesselement + " = " + String.Format("{0:0.000000}", oFeatureInPP.SurfVector.K)
                    End If
                End If

                ' Item(0) is read here outside the Count check; an empty list has already exited
                ' above. K044 records skip the K112 direction check.
                If VM_Feature.IXVIVANMessFeature.NummerischeDaten(0).strK <> "K044" Then
                    ' For records other than K044, the K112 vector is compared with
                    ' RichtungsVektor, and the results go into the separate I1, J1 and K1 flags.
                    If VM_Feature.IXVIVANMessFeature.FolgeRekord.K112.Exist = True Then
                        ' i-Komponente des richtungsvektors der Fläche im S-KS
                        dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.RichtungsVektor.I - VM_Feature.IXVIVANMessFeature.FolgeRekord.K112.I), 6)
                        If dblDifferenz >= TRESHVECTOR Then
                            VM_Feature.VM_Status.IsChangeOn_I1 = True
                            VM_Feature.VM_Status.IsChangeOn_I1_Reason = sMesselement + " = " + String.Format("{0:0.000000}", oFeatureInPP.RichtungsVektor.I)
                        End If
                        ' j-Komponente des richtungsvektors der Fläche im S-KS
                        dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.RichtungsVektor.J - VM_Feature.IXVIVANMessFeature.FolgeRekord.K112.J), 6)
                        If dblDifferenz >= TRESHVECTOR Then
                            VM_Feature.VM_Status.IsChangeOn_J1 = True
                            VM_Feature.VM_Status.IsChangeOn_J1_Reason = sMesselement + " = " + String.Format("{0:0.000000}", oFeatureInPP.RichtungsVektor.J)
                        End If
                        ' k-Komponente des richtungsvektors der Fläche im S-KS
                        dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.RichtungsVektor.K - VM_Feature.IXVIVANMessFeature.FolgeRekord.K112.K), 6)
                        If dblDifferenz >= TRESHVECTOR Then
                            VM_Feature.VM_Status.IsChangeOn_K1 = True
                            VM_Feature.VM_Status.IsChangeOn_K1_Reason = sMesselement + " = " + String.Format("{0:0.000000}", oFeatureInPP.RichtungsVektor.K)
                        End If
                    End If

                End If

                ' ### Kein Koordinatenset eingelesen (Meldung 102 noch nicht) #########################################################################################
                If VM_Feature.IXVIVANMessFeature.FolgeRekord.K102.Exist = True Then
                    ' Check on changed size Ellipse
                    dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.Breite - VM_Feature.IXVIVANMessFeature.FolgeRekord.K102.dBreite), 6)
                    ' The K102 width and length are rounded to 6 decimals but tested against the
                    ' coordinate threshold. A difference of 0.0005 therefore does not flag with
                    ' the default of 0.001.
                    If dblDifferenz >= TRESHCOORD Then
                        VM_Feature.VM_Status.IsChangeOn_Breite = True
                        VM_Feature.VM_Status.IsChangeOn_Breite_Reason = sMesselement + " = " + String.Format("{0:0.000}", oFeatureInPP.Breite)
                    End If
                    dblDifferenz = Math.Round(Math.Abs(oFeatureInPP.Länge - VM_Feature.IXVIVANMessFeature.FolgeRekord.K102.dLänge), 6)
                    If dblDifferenz >= TRESHCOORD Then
                        VM_Feature.VM_Status.IsChangeOn_Länge = True
                        VM_Feature.VM_Status.IsChangeOn_Länge_Reason = sMesselement + " = " + String.Format("{0:0.000}", oFeatureInPP.Länge)
                    End If
                End If

                ' Check on changed comments
                Dim iCnt As Integer = 0
                ' Comment lines are matched by position: SOL comment n is compared with
                ' part-program line n. Part-program lines beyond the number of SOL comments are
                ' never checked.
                For Each oCommentSOL As IXVIVANMessData.SOLDefintion In VM_Feature.SOLComments
                    ' When the part program has fewer lines, the localized "line missing" tooltip
                    ' is used as the comparison value, so that SOL line always differs and its
                    ' reason shows the placeholder.
                    Dim CommentPP As String = VM_Feature.VM_Workspace.Localize.ToolTip.CommentlineIsMissingInPartProgramm
                    If iCnt < VM_Feature.SOLDefinitionInPP.Count Then
                        CommentPP = VM_Feature.SOLDefinitionInPP.Item(iCnt)
                    End If

                    If Not String.Equals(oCommentSOL.SOLDefinitionLine, CommentPP) Then

                        oCommentSOL.IsChangeOn_SOLDefinitionLine = True
                        oCommentSOL.IsChangeOn_SOLDefinitionLine_Reason = CommentPP

                        ' A changed comment sets IsChangeFeature directly, besides flagging the
                        ' comment entry itself.
                        VM_Feature.VM_Status.IsChangeFeature = True
                    End If

                    iCnt += 1
                Next

                ' Prüfungen, ob Maßgebende Feldeinträge unterschiedlich bewertet werden
                Dim strK As String = VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).strK
                ' This takes the four characters starting at index 3 of the attribute string; the
                ' axes X, Y and Z are detected in them. A string shorter than 7 characters throws,
                ' and the Catch below then shows the message and cancels the run.
                Dim Merkmalachsen As String = VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).AttributZuMesselement.Substring(3, 4)
                Dim MinusToleranz As IXVIVANMessData.oK701 = VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701
                Dim PlusToleranz As IXVIVANMessData.oK702 = VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702
                Dim XYZ As String = String.Empty
                Dim OTolStr As String = String.Empty
                Dim UTolStr As String = String.Empty

                ' Verifying dimension details
                For Each oVM_Dimension As ViewModel_DimensionClass In oViewModel_FeatureInPP.VM_Dimensions

                    ' From here on oFeatureInPP refers to the part-program feature of the current
                    ' dimension, not to the feature used in the centre checks above.
                    oFeatureInPP = oVM_Dimension.VM_FeatureInPP.PPFeature


                    ' Verifying IsChangeOn_Dimension 
                    ' ------------------------------
                    ' Get an instance of the ViewModel_LocationDimensionClass, containing this dimension
                    Dim oVM_LocationDimensionClass As ViewModel_LocationDimensionClass = TryCast(oVM_Dimension, ViewModel_LocationDimensionClass)

                    ' Only location dimensions are checked. Dimensions of any other class are
                    ' skipped by the TryCast test.
                    If oVM_LocationDimensionClass IsNot Nothing Then

                        ' Reset IsChangeOn_Dimension that MsgBox_is_Neues_Dimensionsmerkmal is just shown once for the first dimension in case we deal with more dimensions!
                        oVM_LocationDimensionClass.IsChangeOn_Dimension = False

                        Dim oDimension As LocationDimensionClass = oVM_LocationDimensionClass.LocationDimension
                        ' The update mark is cleared first and set again below only when a change
                        ' flag is found, so each run decides it from scratch.
                        oDimension.IsNeedsUpdate = False

                        ' Normally this classes venture from dimension data of the PartProgram, but since we sometimes reme files over, this
                        ' seems not to be the cases, and sometimes the old version of the part is read alone for remeasureing, therefore
                        ' this little line adds consistency

                        If oFeatureInPP.InternalDimension IsNot Nothing Then
                            ' A dimension counts as written with the feature when its ID equals
                            ' the ID of the feature's internal dimension. Only such dimensions get
                            ' the tolerance comparison below; this line never sets the mark back
                            ' to False.
                            If String.Equals(oDimension.ID, oFeatureInPP.InternalDimension.ID) Then
                                oDimension.IsWrittenWithFeature = True
                            End If
                        End If

                        '# this nominals does already have the importent transformation chain in it #####################################################
                        '#     theo pp-ks to theo ss-ks        and                                  #####################################################
                        '#     theo ss-ks   to targ sl-ks                                           #####################################################
                        '####################################################################################################################################
                        Dim NomsInPartKS As Common.Math.WAI.Point = oDimension.Get_NominalsInDimensionCoordinates(VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).dblX, VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).dblY, VM_Feature.IXVIVANMessFeature.NummerischeDaten.Item(0).dblZ)
                        '#########################################################################################################################

                        If Merkmalachsen.Contains("X") Then
                            If oDimension Is Nothing Then
                                VM_Feature.VM_Status.IsChangeOn_XAxis_OTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_XAxis_OTol = True
                                VM_Feature.VM_Status.IsChangeOn_XAxis_UTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_XAxis_UTol = True
                            Else
                                ' A dimension without an X location command marks both X
                                ' tolerances as changed, with the "axis missing" reason, and the
                                ' nominal is not compared.
                                If oDimension.DIMENSION_X_LOCATION Is Nothing Then
                                    VM_Feature.VM_Status.IsChangeOn_XAxis_OTol_Reason = sDimensionAxisIsMissing
                                    VM_Feature.VM_Status.IsChangeOn_XAxis_OTol = True
                                    VM_Feature.VM_Status.IsChangeOn_XAxis_UTol_Reason = sDimensionAxisIsMissing
                                    VM_Feature.VM_Status.IsChangeOn_XAxis_UTol = True
                                Else
                                    '### a textual comparison of XYZ numbers does not work, because they should not reflect therir exact original value ######
                                    '###     #### we must rather control if the difference of the both numbers us major to the treshold             ######
                                    dblDifferenz = Math.Round(Math.Abs(oDimension.DIMENSION_X_LOCATION.NOMINAL - NomsInPartKS.X), 4)
                                    ' Strictly greater is used here. Example: NOMINAL 50.0015
                                    ' against 50.0 gives 0.0015 > 0.001 and flags X, with a reason
                                    ' that shows the nominal, the difference and the
                                    ' start-location ID.
                                    If dblDifferenz > TRESHCOORD Then
                                        VM_Feature.VM_Status.IsChangeOn_X_Reason = sDimension + " = " + String.Format("{0:0.000}", oDimension.DIMENSION_X_LOCATION.NOMINAL) + " Diff = " + String.Format("{0:0.000}", dblDifferenz) + " (" + oDimension.DIMENSION_START_LOCATION.ID + ")"
                                        VM_Feature.VM_Status.IsChangeOn_X = True

                                        ' This per-dimension reason is overwritten by the Y and Z
                                        ' checks when they also differ, so it keeps the last axis
                                        ' that changed.
                                        oVM_Dimension.IsChangeOn_Dimension_Reason = "X = " + String.Format("{0:0.000}", oDimension.DIMENSION_X_LOCATION.NOMINAL) + " Diff = " + String.Format("{0:0.000}", dblDifferenz)
                                    End If

                                    If oDimension.IsWrittenWithFeature Then  ' Tolerances are assigned to the measuring taks, not to the procedures

                                        ' The upper tolerance: Plus from the part program against
                                        ' OTol_X from K701. Example: Plus 0.5 against OTol_X 0.3
                                        ' gives 0.2 > 0.001, so the change is flagged.
                                        dblDifferenz = Math.Round(Math.Abs(oDimension.DIMENSION_X_LOCATION.Plus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701.OTol_X), 4)
                                        If dblDifferenz > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_XAxis_OTol_Reason = sDimension + " = " + String.Format("{0:0.000}", oDimension.DIMENSION_X_LOCATION.Plus) + " Diff = " + String.Format("{0:0.000}", dblDifferenz) + " (" + oDimension.DIMENSION_START_LOCATION.ID + ")"
                                            VM_Feature.VM_Status.IsChangeOn_XAxis_OTol = True
                                        End If
                                        ' Minus is negated before the comparison with UTol_X from
                                        ' K702. A part-program Minus of 0.5 therefore matches a
                                        ' SOL UTol_X of -0.5, giving a difference of 0.
                                        dblDifferenz = Math.Round(Math.Abs(-oDimension.DIMENSION_X_LOCATION.Minus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702.UTol_X), 4)
                                        If dblDifferenz > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_XAxis_UTol_Reason = sDimension + " = " + String.Format("{0:0.000}", -oDimension.DIMENSION_X_LOCATION.Minus) + " Diff = " + String.Format("{0:0.000}", dblDifferenz) + " (" + oDimension.DIMENSION_START_LOCATION.ID + ")"
                                            VM_Feature.VM_Status.IsChangeOn_XAxis_UTol = True
                                        End If

                                    End If
                                End If
                            End If

                        End If

                        If Merkmalachsen.Contains("Y") Then
                            If oDimension Is Nothing Then
                                VM_Feature.VM_Status.IsChangeOn_YAxis_OTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_YAxis_OTol = True
                                VM_Feature.VM_Status.IsChangeOn_YAxis_UTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_YAxis_UTol = True
                            Else
                                If oDimension.DIMENSION_Y_LOCATION Is Nothing Then
                                    VM_Feature.VM_Status.IsChangeOn_YAxis_OTol_Reason = sDimensionAxisIsMissing
                                    VM_Feature.VM_Status.IsChangeOn_YAxis_OTol = True
                                    VM_Feature.VM_Status.IsChangeOn_YAxis_UTol_Reason = sDimensionAxisIsMissing
                                    VM_Feature.VM_Status.IsChangeOn_YAxis_UTol = True
                                Else
                                    '### a textual comparison of XYZ numbers does not work, because they should not reflect therir exact original value ######
                                    '###     #### we must rather control if the difference of the both numbers us major to the treshold             ######
                                    dblDifferenz = Math.Round(Math.Abs(oDimension.DIMENSION_Y_LOCATION.NOMINAL - NomsInPartKS.Y), 4)
                                    ' The Y branch works like the X branch: a missing dimension or
                                    ' Y command flags both Y tolerances, and otherwise the nominal
                                    ' and, for dimensions written with the feature, the tolerances
                                    ' are compared.
                                    If dblDifferenz > TRESHCOORD Then
                                        VM_Feature.VM_Status.IsChangeOn_Y_Reason = sDimension + " = " + String.Format("{0:0.000}", oDimension.DIMENSION_Y_LOCATION.NOMINAL) + " Diff = " + String.Format("{0:0.000}", dblDifferenz) + " (" + oDimension.DIMENSION_START_LOCATION.ID + ")"
                                        VM_Feature.VM_Status.IsChangeOn_Y = True

                                        oVM_Dimension.IsChangeOn_Dimension_Reason = "Y = " + String.Format("{0:0.000}", oDimension.DIMENSION_Y_LOCATION.NOMINAL) + " Diff = " + String.Format("{0:0.000}", dblDifferenz)
                                    End If

                                    If oDimension.IsWrittenWithFeature Then  ' Tolerances are assigned to the measuring taks, not to the procedures

                                        dblDifferenz = Math.Round(Math.Abs(oDimension.DIMENSION_Y_LOCATION.Plus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701.OTol_Y), 4)
                                        If dblDifferenz > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_YAxis_OTol_Reason = sDimension + " = " + String.Format("{0:0.000}", oDimension.DIMENSION_Y_LOCATION.Plus) + " Diff = " + String.Format("{0:0.000}", dblDifferenz) + " (" + oDimension.DIMENSION_START_LOCATION.ID + ")"
                                            VM_Feature.VM_Status.IsChangeOn_YAxis_OTol = True
                                        End If
                                        dblDifferenz = Math.Round(Math.Abs(-oDimension.DIMENSION_Y_LOCATION.Minus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702.UTol_Y), 4)
                                        If dblDifferenz > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_YAxis_UTol_Reason = sDimension + " = " + String.Format("{0:0.000}", -oDimension.DIMENSION_Y_LOCATION.Minus) + " Diff = " + String.Format("{0:0.000}", dblDifferenz) + " (" + oDimension.DIMENSION_START_LOCATION.ID + ")"
                                            VM_Feature.VM_Status.IsChangeOn_YAxis_UTol = True
                                        End If

                                    End If
                                End If
                            End If

                        End If

                        ' The Z branch follows the same rules as X and Y, using K701.OTol_Z and
                        ' the negated Minus against K702.UTol_Z.
                        If Merkmalachsen.Contains("Z") Then
                            If oDimension Is Nothing Then
                                VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol = True
                                VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol_Reason = sDimensionIsMissing
                                VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol = True
                            Else
                                If oDimension.DIMENSION_Z_LOCATION Is Nothing Then
                                    VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol_Reason = sDimensionAxisIsMissing
                                    VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol = True
                                    VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol_Reason = sDimensionAxisIsMissing
                                    VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol = True
                                Else
                                    '### a textual comparison of XYZ numbers does not work, because they should not reflect therir exact original value ######
                                    '###     #### we must rather control if the difference of the both numbers us major to the treshold             ######
                                    dblDifferenz = Math.Round(Math.Abs(oDimension.DIMENSION_Z_LOCATION.NOMINAL - NomsInPartKS.Z), 4)
                                    If dblDifferenz > TRESHCOORD Then
                                        VM_Feature.VM_Status.IsChangeOn_Z_Reason = sDimension + " = " + String.Format("{0:0.000}", oDimension.DIMENSION_Z_LOCATION.NOMINAL) + " Diff = " + String.Format("{0:0.000}", dblDifferenz) + " (" + oDimension.DIMENSION_START_LOCATION.ID + ")"
                                        VM_Feature.VM_Status.IsChangeOn_Z = True

                                        oVM_Dimension.IsChangeOn_Dimension_Reason = "Z = " + String.Format("{0:0.000}", oDimension.DIMENSION_Z_LOCATION.NOMINAL) + " Diff = " + String.Format("{0:0.000}", dblDifferenz)
                                    End If

                                    If oDimension.IsWrittenWithFeature Then  ' Tolerances are assigned to the measuring taks, not to the procedures

                                        dblDifferenz = Math.Round(Math.Abs(oDimension.DIMENSION_Z_LOCATION.Plus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701.OTol_Z), 4)
                                        If dblDifferenz > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol_Reason = sDimension + " = " + String.Format("{0:0.000}", oDimension.DIMENSION_Z_LOCATION.Plus) + " Diff = " + String.Format("{0:0.000}", dblDifferenz) + " (" + oDimension.DIMENSION_START_LOCATION.ID + ")"
                                            VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol = True
                                        End If
                                        dblDifferenz = Math.Round(Math.Abs(-oDimension.DIMENSION_Z_LOCATION.Minus - VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702.UTol_Z), 4)
                                        If dblDifferenz > TRESHTOLERANZEN Then
                                            VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol_Reason = sDimension + " = " + String.Format("{0:0.000}", -oDimension.DIMENSION_Z_LOCATION.Minus) + " Diff = " + String.Format("{0:0.000}", dblDifferenz) + " (" + oDimension.DIMENSION_START_LOCATION.ID + ")"
                                            VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol = True

                                        End If
                                    End If
                                End If
                            End If
                        End If

                        With VM_Feature.VM_Status
                            ' These are feature-wide flags. They also hold the results of the
                            ' centre checks above and of dimensions earlier in this loop, so once
                            ' a change is found, every dimension handled after it is marked too.
                            If .IsChangeOn_X OrElse .IsChangeOn_Y OrElse .IsChangeOn_Z Then
                                oVM_Dimension.IsChangeOn_Dimension = True
                            End If
                            If .IsChangeOn_X OrElse .IsChangeOn_XAxis_OTol OrElse .IsChangeOn_XAxis_UTol OrElse
                               .IsChangeOn_Y OrElse .IsChangeOn_YAxis_OTol OrElse .IsChangeOn_YAxis_UTol OrElse
                               .IsChangeOn_Z OrElse .IsChangeOn_ZAxis_OTol OrElse .IsChangeOn_ZAxis_UTol Then
                                ' Any nominal or tolerance flag on any axis marks the location
                                ' dimension as needing an update.
                                oDimension.IsNeedsUpdate = True
                            End If
                        End With

                    End If

                Next

                ' This runs only after every per-field flag has been set. IsChangeFeature is read
                ' right after it.
                VM_Feature.VM_Status.Update_ChangeStatus()

                ' Reset MarkedToWrite if there are no changes in this feature
                If Not VM_Feature.VM_Status.IsChangeFeature Then
                    ' A feature without changes is unmarked for writing. A feature with changes
                    ' keeps its current mark and is not set here.
                    VM_Feature.IsMarkedToWrite = False
                End If

            End If

        Catch ex As Exception

            ' Any exception in the comparison shows its message and ends the run, and the status
            ' flags keep whatever was set before the failure.
            MessageBox.Show(ex.Message, "bwAsync_DoWork_ChangeManagerCompare", MessageBoxButton.OK, MessageBoxImage.Warning)
            ' The run is reported as cancelled so the completion handler skips the success path.
            e.Cancel = True

        End Try

    End Sub
    ''' <summary>
    ''' Runworkcompleted. Starts after the backgroundprozess is finished
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub bwAsync_RunWorkerCompleted_Compare(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)

        ' Runs after DoWork ends, on the thread that started the worker. The Finally block always
        ' hides the progress items and restores the cursor.
        Try

            ' An exception that escaped DoWork arrives here in e.Error. A cancelled run shows
            ' nothing more, and only the Finally cleanup runs.
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)
            ElseIf e.Cancelled = True Then
            Else

                ' Calculate and return the processing time ######################################################
                Dim Date2 As Date = Date.Now
                ' The elapsed time comes from the start stamp of the run. Example: 75 seconds is
                ' formatted as "00:01:15".
                Dim TimeSpanForProcess As System.TimeSpan = New TimeSpan(Date2.Ticks - i_Date1.Ticks)
                Dim sProcessTime As String = "Time for importing the SOL file"
                Dim StatusText As String = String.Empty
                StatusText += sProcessTime + vbNewLine + vbNewLine + "      " + TimeSpanForProcess.Hours.ToString().PadLeft(2, "0"c) + ":" + TimeSpanForProcess.Minutes.ToString().PadLeft(2, "0"c) + ":" + TimeSpanForProcess.Seconds.ToString().PadLeft(2, "0"c)

                ' Every feature that exists only in the part program is appended to the main
                ' feature list.
                For Each Viewmodel_FeatureOnlyInPP As ViewModel_Feature In i_VM_Workspace.VM_FeaturesPPOnly
                    i_VM_Workspace.VM_Features.Add(Viewmodel_FeatureOnlyInPP)
                Next

                ' open the Features-Materialnummer-Related-Inspector 
                If Not i_VM_Workspace.VM_MapStructure.CollectionView_FeaturesOnlyInPP.IsEmpty Then

                    ' The map-structure document is added and selected only if it is not already
                    ' among the open documents. IndexOf returns -1 when it is absent.
                    If i_VM_Workspace._Documents.IndexOf(i_VM_Workspace.VM_MapStructure) = -1 Then
                        i_VM_Workspace.VM_MapStructure.IsSelected = True
                        i_VM_Workspace._Documents.Add(i_VM_Workspace.VM_MapStructure)
                    End If

                    Dim MSCollectionViewFeaturesOnlyInPP As ListCollectionView = i_VM_Workspace.VM_MapStructure.CollectionView_FeaturesOnlyInPP
                    ' The first part-program-only feature is preselected in the map structure, but
                    ' only when the filtered view actually holds items.
                    If MSCollectionViewFeaturesOnlyInPP.Count > 0 Then i_VM_Workspace.VM_MapStructure.SelectedItem = MSCollectionViewFeaturesOnlyInPP.GetItemAt(0)

                End If

                ' After a successful run the status text shows the localized ready message in the
                ' selected language.
                VM_StatusBar.Hauptaktivität.Text = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "Activity_Ready")

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_ChangeManagerCompare", MessageBoxButton.OK, MessageBoxImage.Error)

        Finally
            ' This undoes the visibility changes and the wait cursor set in
            ' Compare_BackgroundWorker, on every path, including errors.
            VM_StatusBar.ProgressBar.Visibility = System.Windows.Visibility.Collapsed
            VM_StatusBar.Progress.Visibility = System.Windows.Visibility.Collapsed
            VM_StatusBar.Timer.Visibility = System.Windows.Visibility.Collapsed
            VM_MainWindow.Cursor = System.Windows.Input.Cursors.Arrow
            ' Makes the PCD application window visible again whenever a PCD object is present.
            If Not i_VM_Workspace.VM_PCD.PCD Is Nothing Then i_VM_Workspace.VM_PCD.PCD.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Handles ReportProgress calls of the worker. It updates the message, the percentage and the
    ''' elapsed time shown in the status bar.
    ''' </summary>
    Public Sub bwAsync_ProgressChanged_Compare(sender As Object, e As ProgressChangedEventArgs)

        Dim oStatusBarInfo As ClsStatusBarInfo

        Try

            ' A null UserState skips the text updates, while the progress bar value below is still
            ' set. A UserState of another type throws and is reported by the Catch.
            oStatusBarInfo = CType(e.UserState, ClsStatusBarInfo)
            If oStatusBarInfo IsNot Nothing Then
                VM_StatusBar.Hauptaktivität.Text = oStatusBarInfo.Message
                ' The percentage text is built from e.ProgressPercentage, so 42 becomes "42%".
                VM_StatusBar.Progress.Text = e.ProgressPercentage & "%"

                ' Calculate and return the processing time ######################################################
                Dim Date2 As Date = Date.Now
                Dim TimeSpanForProcess As System.TimeSpan = New TimeSpan(Date2.Ticks - i_Date1.Ticks)
                ' The elapsed time since the start of the run is shown as hh:mm:ss, in the same
                ' way as in the completion handler.
                Dim sProcessTime As String = TimeSpanForProcess.Hours.ToString().PadLeft(2, "0"c) + ":" + TimeSpanForProcess.Minutes.ToString().PadLeft(2, "0"c) + ":" + TimeSpanForProcess.Seconds.ToString().PadLeft(2, "0"c)
                VM_StatusBar.Timer.Text = sProcessTime
            End If

            If VM_StatusBar.ProgressBar IsNot Nothing Then
                With VM_StatusBar.ProgressBar
                    ' The bar's range is fixed at 0 to 100 on each call, so it matches
                    ' ProgressPercentage directly.
                    .Maximum = 100
                    .Value = e.ProgressPercentage
                    .Visibility = Visibility.Visible
                End With
            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "bwAsync_ProgressChanged_ChangeManagerCompare", MessageBoxButton.OK, MessageBoxImage.Error)

        End Try

    End Sub


    ''' <summary>
    ''' Goes through VM_MainWindow, so it needs i_VM_Workspace to be set by Compare_BackgroundWorker
    ''' first.
    ''' </summary>
    Public ReadOnly Property VM_StatusBar() As ViewModel_StatusBar
        Get
            Return VM_MainWindow.VM_StatusBar
        End Get
    End Property
    Public ReadOnly Property VM_MainWindow() As ViewModel_MainWindow
        Get
            ' Throws a NullReferenceException while i_VM_Workspace is still Nothing, that is,
            ' before the first run has started.
            Return i_VM_Workspace.VM_MainWindow
        End Get
    End Property

#End Region

    ' Public variableS
    Public Property IsVerifyMarkedFeaturesOnly As Boolean
    ''' <summary>
    ''' Written by Compare_DimensionAxis from the feature's X, Y or Z change flag of the selected
    ''' axis.
    ''' </summary>
    Public Property IsChangeOn_Axis As Boolean

    ''' <summary>
    ''' Feature under comparison, shared between the starter and the worker thread. It is assigned
    ''' before RunWorkerAsync and read throughout DoWork.
    ''' </summary>
    Dim VM_Feature As ViewModel_Feature
    ' Private Functions ############################################################################################################
    Private Function Compare_DimensionAxis(ByRef Dimension As LocationDimensionClass, AxisLetter As String, VM_Feature As ViewModel_Feature, NomsInPartKS As Common.Math.WAI.Point) As Boolean

        Dim r_Result As Boolean = False

        Try

            ' K701 supplies the upper tolerances and K702 the lower ones for all three axes.
            Dim pToleranceDims As IXVIVANMessData.oK701 = VM_Feature.IXVIVANMessFeature.ToleranzRekord.K701
            Dim mToleranceDims As IXVIVANMessData.oK702 = VM_Feature.IXVIVANMessFeature.ToleranzRekord.K702
            Dim IsChangeOn_Axis_Reason As String = String.Empty
            Dim IsChangeOn_Axis_OTol_Reason As String = String.Empty
            Dim IsChangeOn_Axis_UTol_Reason As String = String.Empty
            Dim DimensionAxis As PCDLRN.DimensionCmd = Nothing

            Dim IsChangeOn_Axis_OTol As Boolean
            Dim IsChangeOn_Axis_UTol As Boolean
            Dim PlusTol_Axis As Double
            Dim MinusTol_Axis As Double
            Dim Norminal_Axis As Double

            ' Only "X", "Y" and "Z" are mapped. Any other letter shows a warning and leaves
            ' DimensionAxis Nothing and all values zero.
            Select Case AxisLetter
                Case "X"
                    DimensionAxis = Dimension.DIMENSION_X_LOCATION
                    IsChangeOn_Axis = VM_Feature.VM_Status.IsChangeOn_X
                    IsChangeOn_Axis_OTol = VM_Feature.VM_Status.IsChangeOn_XAxis_OTol
                    IsChangeOn_Axis_UTol = VM_Feature.VM_Status.IsChangeOn_XAxis_UTol
                    IsChangeOn_Axis_Reason = VM_Feature.VM_Status.IsChangeOn_X_Reason
                    IsChangeOn_Axis_OTol_Reason = VM_Feature.VM_Status.IsChangeOn_XAxis_OTol_Reason
                    IsChangeOn_Axis_UTol_Reason = VM_Feature.VM_Status.IsChangeOn_XAxis_UTol_Reason
                    PlusTol_Axis = pToleranceDims.OTol_X
                    MinusTol_Axis = mToleranceDims.UTol_X
                    Norminal_Axis = NomsInPartKS.X
                Case "Y"
                    DimensionAxis = Dimension.DIMENSION_Y_LOCATION
                    IsChangeOn_Axis = VM_Feature.VM_Status.IsChangeOn_Y
                    IsChangeOn_Axis_OTol = VM_Feature.VM_Status.IsChangeOn_YAxis_OTol
                    IsChangeOn_Axis_UTol = VM_Feature.VM_Status.IsChangeOn_YAxis_UTol
                    IsChangeOn_Axis_Reason = VM_Feature.VM_Status.IsChangeOn_Y_Reason
                    IsChangeOn_Axis_OTol_Reason = VM_Feature.VM_Status.IsChangeOn_YAxis_OTol_Reason
                    IsChangeOn_Axis_UTol_Reason = VM_Feature.VM_Status.IsChangeOn_YAxis_UTol_Reason
                    PlusTol_Axis = pToleranceDims.OTol_Y
                    MinusTol_Axis = mToleranceDims.UTol_Y
                    Norminal_Axis = NomsInPartKS.Y
                Case "Z"
                    DimensionAxis = Dimension.DIMENSION_Z_LOCATION
                    IsChangeOn_Axis = VM_Feature.VM_Status.IsChangeOn_Z
                    IsChangeOn_Axis_OTol = VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol
                    IsChangeOn_Axis_UTol = VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol
                    IsChangeOn_Axis_Reason = VM_Feature.VM_Status.IsChangeOn_Z_Reason
                    IsChangeOn_Axis_OTol_Reason = VM_Feature.VM_Status.IsChangeOn_ZAxis_OTol_Reason
                    IsChangeOn_Axis_UTol_Reason = VM_Feature.VM_Status.IsChangeOn_ZAxis_UTol_Reason
                    PlusTol_Axis = pToleranceDims.OTol_Z
                    MinusTol_Axis = mToleranceDims.UTol_Z
                    Norminal_Axis = NomsInPartKS.Z
                Case Else
                    MessageBox.Show("Not yet supported : " + AxisLetter, "Module_ChangeManagerCompare - Compare_DimensionAxis()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Select

            ' A missing dimension or a missing axis command sets both tolerance flags locally with
            ' the matching localized reason, in the same way as the inline checks in DoWork.
            If Dimension Is Nothing Then
                IsChangeOn_Axis_OTol_Reason = sDimensionIsMissing
                IsChangeOn_Axis_OTol = True
                IsChangeOn_Axis_UTol_Reason = sDimensionIsMissing
                IsChangeOn_Axis_UTol = True
            ElseIf DimensionAxis Is Nothing Then
                IsChangeOn_Axis_OTol_Reason = sDimensionAxisIsMissing
                IsChangeOn_Axis_OTol = True
                IsChangeOn_Axis_UTol_Reason = sDimensionAxisIsMissing
                IsChangeOn_Axis_UTol = True
            End If

            Compare_DimensionNominals(DimensionAxis, Norminal_Axis, IsChangeOn_Axis_Reason, IsChangeOn_Axis, Dimension.ID)
            ' Tolerances are compared only for dimensions marked as written with the feature,
            ' which is the same rule as in DoWork.
            If Dimension.IsWrittenWithFeature Then
                ' Tolerances are assigned to the measuring taks, not to the procedures
                Compare_DimensionTolerances(DimensionAxis, PlusTol_Axis, MinusTol_Axis, IsChangeOn_Axis_OTol_Reason, IsChangeOn_Axis_OTol, IsChangeOn_Axis_UTol_Reason, IsChangeOn_Axis_UTol, Dimension.ID)
            End If

            With VM_Feature.VM_Status
                ' The update mark depends on the feature-wide flags of all three axes, not only on
                ' the axis passed in.
                If .IsChangeOn_X OrElse .IsChangeOn_XAxis_OTol OrElse .IsChangeOn_XAxis_UTol OrElse
                               .IsChangeOn_Y OrElse .IsChangeOn_YAxis_OTol OrElse .IsChangeOn_YAxis_UTol OrElse
                               .IsChangeOn_Z OrElse .IsChangeOn_ZAxis_OTol OrElse .IsChangeOn_ZAxis_UTol Then
                    Dimension.IsNeedsUpdate = True
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerCompare - Compare_DimensionAxis()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return r_Result

    End Function
    ''' <summary>
    ''' Compares the NOMINAL of the command with the given value after rounding to 4 decimals, using
    ''' a strict &gt; against TRESHCOORD. Example: 10.0013 against 10.0 gives 0.0013 and builds a
    ''' reason from sDimension, the nominal and the dimension ID.
    ''' </summary>
    Private Function Compare_DimensionNominals(DimensionComamnd As PCDLRN.DimensionCmd, Nominal As Double, IsChangeOn_Axis_Reason As String, IsChangeOn_Axis As Boolean, DimensionID As String) As Boolean

        Dim r_Result As Boolean = False

        Try

            With DimensionComamnd

                Dim dblDifferenz As Double = Math.Round(Math.Abs(.NOMINAL - Nominal), 4)

                ' Because the test is strictly greater, a rounded difference of exactly 0.001 does
                ' not count as a change here.
                If dblDifferenz > TRESHCOORD Then
                    IsChangeOn_Axis_Reason = sDimension + " = " + String.Format("{0:0.000}", .NOMINAL) + " (" + DimensionID + ")"
                    IsChangeOn_Axis = True
                End If

            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerCompare - Compare_DimensionNominals()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return r_Result

    End Function
    ''' <summary>
    ''' Compares Plus with OTol, and the negated Minus with UTol, each rounded to 4 decimals and
    ''' tested with &gt; TRESHTOLERANZEN. It builds reasons from sDimension, the part-program value
    ''' and the dimension ID.
    ''' </summary>
    Private Function Compare_DimensionTolerances(DimensionComamnd As PCDLRN.DimensionCmd, OTol As Double, UTol As Double, IsChangeOn_Axis_OTol_Reason As String, IsChangeOn_Axis_OTol As Boolean, IsChangeOn_Axis_UTol_Reason As String, IsChangeOn_Axis_UTol As Boolean, DimensionID As String) As Boolean

        Dim r_Result As Boolean = False

        Try

            With DimensionComamnd


                '# we store the measured values directly in the number of the solel #################
                '# for the nominal                                           and for the tolerance #
                '# but in the Partprogram, we store nominals allways in the dircetion (+) and    #
                '# (-) only, when positions have tolerances, which are not symmetrical            #
                '####################################################################################

                ' Differenz der oberen Toleranzen (SOL-PP)
                Dim Differenz = Math.Round(Math.Abs(.Plus - OTol), 4)
                ' Example: Plus 0.2 against OTol 0.2005 gives 0.0005, which rounds to 0.0005 and
                ' is not greater than 0.001, so it does not flag.
                If Differenz > TRESHTOLERANZEN Then
                    IsChangeOn_Axis_OTol_Reason = sDimension + " = " + String.Format("{0:0.000}", .Plus) + " (" + DimensionID + ")"
                    IsChangeOn_Axis_OTol = True
                End If

                ' Differenz der unteren Toleranzen (SOL-PP)
                Differenz = Math.Round(Math.Abs(-.Minus - UTol), 4)
                ' Example: Minus 0.3 against UTol -0.3 gives -0.3 - (-0.3) = 0, so no change.
                ' Against UTol -0.2 the difference is 0.1, and the change is flagged.
                If Differenz > TRESHTOLERANZEN Then
                    IsChangeOn_Axis_UTol_Reason = sDimension + " = " + String.Format("{0:0.000}", -DimensionComamnd.Minus) + " (" + DimensionID + ")"
                    IsChangeOn_Axis_UTol = True
                End If

            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerCompare - Compare_DimensionTolerances()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return r_Result

    End Function
    ''' <summary>
    ''' Keeps the three thresholds and the settings strings consistent. A setting with a non-zero
    ''' value replaces the threshold with its absolute value, and the threshold is always written
    ''' back as text. It returns True unless an unexpected exception reaches the outer Catch,
    ''' including when no settings are loaded.
    ''' </summary>
    Private Function VerifyThresholdsAndResetIfNeeded() As Boolean
        Dim r_Result As Boolean = False
        Try
            If i_VM_Settings Is Nothing = False Then

                ' Reset Treshold_XYZ to default value
                Try
                    ' CDbl parses the string with the current culture. Example: "-0.002" sets
                    ' TRESHCOORD to 0.002 and writes back "0.002". "0" keeps the current value,
                    ' and text that cannot be parsed throws into the inner Catch.
                    If Math.Abs(CDbl(i_VM_IXVIVANMessProperties.Treshold_XYZ)) <> 0 Then TRESHCOORD = Math.Abs(CDbl(i_VM_IXVIVANMessProperties.Treshold_XYZ))
                    i_VM_IXVIVANMessProperties.Treshold_XYZ = TRESHCOORD.ToString("0.##########")
                Catch ex As Exception
                    ' When the setting cannot be parsed, the current threshold is written back, so
                    ' the setting again shows a valid number.
                    i_VM_IXVIVANMessProperties.Treshold_XYZ = TRESHCOORD.ToString("0.##########")
                End Try
                ' Reset Treshold_IJK to default value
                Try
                    ' The same rule for the vector threshold: a non-zero setting replaces it by
                    ' its absolute value, and the "0.##########" format writes back up to ten
                    ' decimals, so 0.00001 stays "0.00001".
                    If Math.Abs(CDbl(i_VM_IXVIVANMessProperties.Treshold_IJK)) <> 0 Then TRESHVECTOR = Math.Abs(CDbl(i_VM_IXVIVANMessProperties.Treshold_IJK))
                    i_VM_IXVIVANMessProperties.Treshold_IJK = TRESHVECTOR.ToString("0.##########")
                Catch ex As Exception
                    i_VM_IXVIVANMessProperties.Treshold_IJK = TRESHVECTOR.ToString("0.##########")
                End Try
                ' Reset Treshold_TOL to default value
                Try
                    ' The same rule for the tolerance threshold. A zero or unparsable setting
                    ' leaves TRESHTOLERANZEN unchanged and restores its text.
                    If Math.Abs(CDbl(i_VM_IXVIVANMessProperties.Treshold_TOL)) <> 0 Then TRESHTOLERANZEN = Math.Abs(CDbl(i_VM_IXVIVANMessProperties.Treshold_TOL))
                    i_VM_IXVIVANMessProperties.Treshold_TOL = TRESHTOLERANZEN.ToString("0.##########")
                Catch ex As Exception
                    i_VM_IXVIVANMessProperties.Treshold_TOL = TRESHTOLERANZEN.ToString("0.##########")
                End Try

            End If

            ' Only reached when no unexpected exception occurred. The inner Try blocks absorb
            ' parse failures, so they do not change this result.
            r_Result = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ChangeManagerCompare - VerifyThresholdsAndResetIfNeeded()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return r_Result

    End Function

End Module
