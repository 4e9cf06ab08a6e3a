' Writes commands into a PCDLRN part program from one parsed measurement element: comments,
' labels, an active tip, alignments, auto features and their dimensions. Most writers take the
' current Command ByRef, set the insertion point after it, add their command and hand the new
' command back through that parameter, so callers chain calls by passing the same variable along.
' Write_FeatureCommand picks a laser or tactile feature type from the probe tip diameter in effect
' before the current command and the element's K code, and Write_AutoFeature fills that feature
' from the numeric records. Write_DimensionCommand must run after it, because it reads the
' HasStructureButNoFeatureCmd flag set there and names the feature by the element's FinalName.
' Every method catches its own errors and reports them, so a failure shows up as a Nothing, False
' or empty result rather than an exception.
Imports System.Reflection
Imports System.Windows
Imports PCDLRN
Imports GalraTix.ViewModel
Imports GalraTix.IXVIVANMessProperties
Imports Common.Math.WAI
Imports Common.ProcessIPDFile

Public Class IXVIVANMessWrite

#Region "Methoden"

    ''' <summary>
    ''' Adds a single-line text comment right after cmd and replaces cmd with the new comment
    ''' command, so the caller's next insert follows the comment. If an error occurs after the Add,
    ''' the warning is shown and cmd may already point to the new, partly filled command.
    ''' </summary>
    Public Shared Sub Write_CmdComment(ByVal strComment As String, ByRef cmd As Command)
        Try
            Dim cmds As Commands = cmd.Parent
            cmds.InsertionPointAfter(cmd)
            cmd = cmds.Add(OBTYPE.CMD_COMMENT, True)

            'comment command information
            Dim CmtCmd As Comment = cmd.CommentCommand
            CmtCmd.CommentType = ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_TEXT

            'toggle first field to display comment as text
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_COMMENT, 0) 'display flag

            'add comments
            CmtCmd.SetLine(1, strComment)

            'update the GUI
            cmd.ReDraw()

            ' Moving the insertion point after the new comment keeps later additions from landing
            ' in front of it.
            cmds.InsertionPointAfter(cmd)
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "Write_CmdComment", Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Multi-line variant: comment line n takes sCommentLines(n - 1), because SetLine counts from
    ''' 1. An empty list adds a comment with no lines set. Returns the new command, or Nothing if
    ''' any step fails; cmd is updated ByRef as in the single-line overload.
    ''' </summary>
    Public Shared Function Write_CmdComment(ByVal sCommentLines As List(Of String), ByRef cmd As Command) As PCDLRN.Command
        Dim returnCmd As PCDLRN.Command = Nothing

        Try
            Dim cmds As Commands = cmd.Parent
            cmds.InsertionPointAfter(cmd)
            cmd = cmds.Add(OBTYPE.CMD_COMMENT, True)

            'comment command information
            Dim CmtCmd As Comment = cmd.CommentCommand
            CmtCmd.CommentType = ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_TEXT

            'toggle first field to display comment as text
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_COMMENT, 0) 'display flag

            'add comments
            For index As Integer = 1 To sCommentLines.Count
                Dim sCommentLine As String = sCommentLines(index - 1)
                CmtCmd.SetLine(index, sCommentLine)
            Next

            'update the GUI
            cmd.ReDraw()

            cmds.InsertionPointAfter(cmd)

            ' Only reached when every step succeeded; otherwise returnCmd stays Nothing.
            returnCmd = cmd
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "Write_CmdComment", Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return returnCmd
    End Function

    ''' <summary>
    ''' Adds an active-tip command after cmd whose shank vector is the feature's SurfaceVektor, and
    ''' returns it (also through cmd). Returns Nothing on error.
    ''' </summary>
    Public Shared Function Write_TipCommand(ByRef VM_Feature As ViewModel_Feature, ByRef cmd As Command) As Command
        Dim s As Command = Nothing

        Try

            Dim cmds As Commands = cmd.Parent
            cmds.InsertionPointAfter(cmd)

            Dim sv As Vektor3 = VM_Feature.SurfaceVektor

            cmds.InsertionPointAfter(cmd)
            cmd = cmds.Add(OBTYPE.CMD_ACTIVE_TIP, True)
            ' The I, J and K of SurfaceVektor go into SetShankVector as they are, with no
            ' normalising here.
            CType(cmd.ActiveTipCommand, ActiveTip).SetShankVector(sv.I, sv.J, sv.K)

            cmds.InsertionPointAfter(cmd)

            s = cmd
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "Write_FeatureCommand", Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return s

    End Function

    ''' <summary>
    ''' Writes the measurement command for one element and returns the command the program now ends
    ''' at. The K code of the first numeric record chooses the feature, and
    ''' IsCreatedAsLaserFeature(cmd) chooses between the laser and tactile types. Codes with no
    ''' mapping get an open comment and set HasStructureButNoFeatureCmd, which
    ''' Write_DimensionCommand reads to skip dimensions.
    ''' </summary>
    Public Shared Function Write_FeatureCommand(ByRef VM_Feature As ViewModel_Feature, ByRef cmd As Command, IPDDefaults As ProcessIPDFile.IPDDefaults) As Command
        Dim returnCmd As PCDLRN.Command = Nothing

        Try

            Dim cmds As Commands = cmd.Parent
            cmds.InsertionPointAfter(cmd)

            Dim VM_Features As ViewModel_Features = VM_Feature.VM_Features
            ' PointCloudID is used only in the laser branch, where it goes into the first entity
            ' field of the new feature.
            Dim PointCloudID As String = VM_Feature.VM_Features.VM_Settings.IXVIVANMessPropertiesPresenter.PointCloudID

            Dim PPFeature As IXVIVANMessData.IXVIVANMessElement = VM_Feature.IXVIVANMessFeature

            Dim Point As PointData = CreateObject("PCDLRN.PointData")

            Select Case PPFeature.NummerischeDaten(0).strK
                Case "K041", "K044" 'KONST_MID_POINT
                    ' For mid points the references are rebuilt on each call. The list is cleared,
                    ' then each of the two IDs found from the K131 and K132 follow records (region
                    ' number and point number) is added only when
                    ' VerifyIf.IsFeatureAlreadyPresentInPP finds it in cmds. Count therefore
                    ' reaches 2 only when both referenced features already exist in the program.
                    PPFeature.ReferencedFeatures.Clear()
                    Dim refFeature1 As String = VM_Features.FindReferenceFeatureIDByRegionAndPointNr(PPFeature.FolgeRekord.K131.ReferenzMesselement1_NrMessR, PPFeature.FolgeRekord.K131.ReferenzMesselement1_PunktNr)

                    If VerifyIf.IsFeatureAlreadyPresentInPP(refFeature1, cmds) Then
                        PPFeature.ReferencedFeatures.Add(refFeature1)
                    End If

                    Dim refFeature2 As String = VM_Features.FindReferenceFeatureIDByRegionAndPointNr(PPFeature.FolgeRekord.K132.ReferenzMesselement2_NrMessR, PPFeature.FolgeRekord.K132.ReferenzMesselement2_PunktNr)

                    If VerifyIf.IsFeatureAlreadyPresentInPP(refFeature2, cmds) Then
                        PPFeature.ReferencedFeatures.Add(refFeature2)
                    End If

            End Select

            ' Laser or tactile is decided once, from the probe state before cmd, and both branches
            ' map the same K codes to their own types. Example: with a tip diameter of 0, K004
            ' becomes CONST_CIRCLE_LASER_4STEEL; otherwise it becomes CONST_CIRCLE.
            If IsCreatedAsLaserFeature(cmd) Then
                Select Case PPFeature.NummerischeDaten(0).strK
                    Case "K001" 'Surfacepoint edge
                        ' Write_AutoFeature replaces cmd with the new feature, which is why the
                        ' later PutText and ReDraw act on the feature and not on the incoming
                        ' command.
                        Write_AutoFeature(PPFeature, OBTYPE.CONST_SURFACE_POINT_LASER_2PLANES, cmd, IPDDefaults)
                    Case "K004" 'Circel
                        Write_AutoFeature(PPFeature, OBTYPE.CONST_CIRCLE_LASER_4STEEL, cmd, IPDDefaults)
                    Case "K008" 'Round slot
                        Write_AutoFeature(PPFeature, OBTYPE.CONST_ROUND_SLOT_LASER_4STEEL, cmd, IPDDefaults)
                    Case "K009" 'Square slot
                        Write_AutoFeature(PPFeature, OBTYPE.CONST_SQUARE_SLOT_LASER_4STEEL, cmd, IPDDefaults)
                    Case "K010" 'Edge point
                        Write_AutoFeature(PPFeature, OBTYPE.CONST_EDGEPOINT_LASER_2STEEL, cmd, IPDDefaults)
                    ' In this branch K044 is only written when two references were found. K041 is
                    ' not listed here, so it falls to the open-comment case.
                    Case "K044" 'Konst mid point
                        If (PPFeature.ReferencedFeatures.Count = 2) Then
                            Write_AutoFeature(PPFeature, OBTYPE.CONST_MID_POINT, cmd, IPDDefaults)
                        Else
                            MessageBox.Show("Could not write CONST_MID_POINT" & vbCrLf & vbCrLf & VM_Feature.ID, "Write_FeatureCommand", MessageBoxButton.OK, MessageBoxImage.Warning)
                            VM_Feature.HasStructureButNoFeatureCmd = True
                        End If
                    Case Else
                        ' The comment is added after cmd and becomes cmd. The element's first
                        ' input line is appended, so the open element can be found in the program.
                        Write_CmdComment("Folgender Messablauf ist noch offen :" & PPFeature.InLines(0).Line, cmd)
                        VM_Feature.HasStructureButNoFeatureCmd = True
                End Select
                ' Skipped for the open comment, so the point cloud ID goes only into the first
                ' entity field of the new feature.
                If Not VM_Feature.HasStructureButNoFeatureCmd Then
                    cmd.PutText(PointCloudID, ENUM_FIELD_TYPES.FIELD_ENT1, 0)
                End If
            Else
                Select Case PPFeature.NummerischeDaten(0).strK
                    Case "K001" 'Surfacepoint edge
                        Write_AutoFeature(PPFeature, OBTYPE.CONST_SURFACEPOINT, cmd, IPDDefaults)
                    Case "K004" 'Circel
                        Write_AutoFeature(PPFeature, OBTYPE.CONST_CIRCLE, cmd, IPDDefaults)
                    Case "K008" 'Round slot
                        Write_AutoFeature(PPFeature, OBTYPE.CONST_ROUNDSLOT, cmd, IPDDefaults)
                    Case "K009" 'Square slot
                        Write_AutoFeature(PPFeature, OBTYPE.CONST_SQUARESLOT, cmd, IPDDefaults)
                    Case "K010" 'Edge point
                        Write_AutoFeature(PPFeature, OBTYPE.CONST_2DEDGEPOINT, cmd, IPDDefaults)
                    ' In the tactile branch K041 writes no feature. The early return skips ReDraw
                    ' and leaves the insertion point after the incoming cmd. Its distance
                    ' dimensions are written later by Write_DimensionCommand from the two
                    ' references.
                    Case "K041" 'Konst mid point
                        returnCmd = cmd
                        Return returnCmd
                    Case "K044" 'Konst mid point
                        ' A mid point needs both references. Otherwise it is reported, cmd
                        ' stays where it was and the flag keeps its dimensions out.
                        If (PPFeature.ReferencedFeatures.Count = 2) Then
                            Write_AutoFeature(PPFeature, OBTYPE.CONST_MID_POINT, cmd, IPDDefaults)
                        Else
                            MessageBox.Show("Could not write CONST_MID_POINT" & vbCrLf & vbCrLf & VM_Feature.ID, "Write_FeatureCommand", MessageBoxButton.OK, MessageBoxImage.Warning)
                            VM_Feature.HasStructureButNoFeatureCmd = True
                        End If
                    Case Else
                        Write_CmdComment("Folgender Messablauf ist noch offen :" & PPFeature.InLines(0).Line, cmd)
                        VM_Feature.HasStructureButNoFeatureCmd = True
                End Select
            End If

            ' Whether cmd is now a new feature, an open comment or the unchanged input after a
            ' failed mid point, it is redrawn, the insertion point moves after it, and it is
            ' returned.
            cmd.ReDraw()
            cmds.InsertionPointAfter(cmd)
            returnCmd = cmd
        Catch ex As Exception
            ' On error returnCmd stays Nothing, while cmd may already be the new feature.
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "Write_FeatureCommand", Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return returnCmd
    End Function

    ''' <summary>
    ''' Writes the dimensions for an element whose feature Write_FeatureCommand has written.
    ''' Elements flagged HasStructureButNoFeatureCmd return Nothing at once. For K041 with two
    ''' references, it writes distance dimensions and returns the last one. On the
    ''' location-dimension path the result stays Nothing, and the caller finds the end of the block
    ''' through cmd.
    ''' </summary>
    Public Shared Function Write_DimensionCommand(ByRef VM_Feature As ViewModel_Feature, ByRef cmd As Command, ByVal VM_Settings As ViewModel_Settings) As Command
        Dim returnCmd As PCDLRN.Command = Nothing

        Try
            Dim cmds As Commands = cmd.Parent

            If VM_Feature.HasStructureButNoFeatureCmd Then
                returnCmd = Nothing
                Return returnCmd
            End If

            Dim PPFeature As IXVIVANMessData.IXVIVANMessElement = VM_Feature.IXVIVANMessFeature
            ' odd and even are the user's switches that force all four tolerance flags on for K001
            ' and K010 elements, whatever the input line holds.
            Dim odd As Boolean = VM_Settings.IXVIVANMessSettings.UserWantsXYZForSurfacepoints
            Dim even As Boolean = VM_Settings.IXVIVANMessSettings.UserWantsXYZForEdgepoints

            ' Characters 37 to 40 of the first input line (Mid counts from 1) hold one flag each
            ' for X, Y, Z and W. A letter turns that axis on, "-" turns it off, and "----" means
            ' no dimensions. Example: "X-Z-" gives X and Z location axes and no W. A line shorter
            ' than 37 characters gives empty strings, which also means no dimensions.
            Dim sTol As String = Mid(PPFeature.InLines(0).Line, 37, 4)
            Dim sX_axis As String = Mid(PPFeature.InLines(0).Line, 37, 1)
            Dim sY_Axis As String = Mid(PPFeature.InLines(0).Line, 38, 1)
            Dim sZ_Axis As String = Mid(PPFeature.InLines(0).Line, 39, 1)
            Dim sW_Axis As String = Mid(PPFeature.InLines(0).Line, 40, 1)

            Select Case PPFeature.NummerischeDaten(0).strK
                Case "K001" 'Surfacepoint edge
                    If odd = True Then
                        sTol = "XYZW"
                        sX_axis = "X"
                        sY_Axis = "Y"
                        sZ_Axis = "Z"
                        sW_Axis = "W"
                    End If
                Case "K010" 'Edge point
                    If even = True Then
                        sTol = "XYZW"
                        sX_axis = "X"
                        sY_Axis = "Y"
                        sZ_Axis = "Z"
                        sW_Axis = "W"
                    End If
                Case "K041" 'Konst mid point 2D
                    ' Each Schreibe_Abstand call inserts after cmd and hands the new command back,
                    ' so the dimensions follow one another. Schreibe_Abstand adds nothing for a
                    ' "NONE" axis with "2D", so the XY, YZ and ZX calls add no command. X, Y and Z
                    ' are added when their flag letters are set, and 3D is added unless the W flag
                    ' is "-".
                    If PPFeature.ReferencedFeatures.Count = 2 Then
                        Dim RefFeat1 As String = PPFeature.ReferencedFeatures(0)
                        Dim RefFeat2 As String = PPFeature.ReferencedFeatures(1)
                        ' Each ID is an axis prefix followed by FinalName; with a FinalName of
                        ' "P1", the X dimension is named "X_P1".
                        Dim DimID_X As String = "X_" & PPFeature.Adresse.FinalName
                        Dim DimID_Y As String = "Y_" & PPFeature.Adresse.FinalName
                        Dim DimID_Z As String = "Z_" & PPFeature.Adresse.FinalName
                        Dim DimID_XY As String = "XY_" & PPFeature.Adresse.FinalName
                        Dim DimID_YZ As String = "YZ_" & PPFeature.Adresse.FinalName
                        Dim DimID_ZX As String = "ZX_" & PPFeature.Adresse.FinalName
                        Dim DimID_3D As String = "3D_" & PPFeature.Adresse.FinalName
                        DimID_X = Schreibe_Abstand(cmd, DimID_X, RefFeat1, RefFeat2, "2D", PPFeature, "XAXIS")
                        DimID_Y = Schreibe_Abstand(cmd, DimID_Y, RefFeat1, RefFeat2, "2D", PPFeature, "YAXIS")
                        DimID_Z = Schreibe_Abstand(cmd, DimID_Z, RefFeat1, RefFeat2, "2D", PPFeature, "ZAXIS")
                        DimID_XY = Schreibe_Abstand(cmd, DimID_XY, RefFeat1, RefFeat2, "2D", PPFeature, "NONE")
                        DimID_YZ = Schreibe_Abstand(cmd, DimID_YZ, RefFeat1, RefFeat2, "2D", PPFeature, "NONE")
                        DimID_ZX = Schreibe_Abstand(cmd, DimID_ZX, RefFeat1, RefFeat2, "2D", PPFeature, "NONE")
                        DimID_3D = Schreibe_Abstand(cmd, DimID_3D, RefFeat1, RefFeat2, "3D", PPFeature, "NONE")
                        cmds.InsertionPointAfter(cmd)
                        returnCmd = cmd
                        Return returnCmd
                    End If
            End Select

            ' K041 with other than two references also reaches this point. A location dimension is
            ' built only when the tolerance field is neither "----" nor empty.
            If Not sTol = "----" Then   '20240223
                If Not String.IsNullOrEmpty(sTol) Then  '20240223
                    ' A start command is added only when the feature has no InternalDimension yet;
                    ' otherwise the current cmd is recorded as the start. InternalDimension is
                    ' then replaced by a new LocationDimensionClass. Each axis command below is
                    ' added only while its *_LOCATION field is Nothing, and that field is filled
                    ' right after the command is added.
                    If VM_Feature.PPFeature.InternalDimension Is Nothing Then
                        cmd = cmds.Add(OBTYPE.CMD_DIMENSION, True)
                    End If
                    VM_Feature.PPFeature.InternalDimension = New LocationDimensionClass
                    VM_Feature.PPFeature.InternalDimension.DIMENSION_START_LOCATION = cmd.DimensionCommand

                    Dim tmpFeatureID As String = ""
                    ' Digits are dropped from the command's ID, then "_" and the measuring-point
                    ' number are appended. An ID of "LOC12" with a Messpunktnummer of 7 gives
                    ' "LOC_7".
                    For Each c In cmd.ID
                        If Not Char.IsDigit(c) Then
                            tmpFeatureID &= c
                        End If
                    Next
                    Dim dimCmd As DimensionCmd = cmd.DimensionCommand
                    ' Feat1 names the feature by FinalName, the same ID that Write_AutoFeature
                    ' gave the feature command.
                    dimCmd.Feat1 = PPFeature.Adresse.FinalName
                    dimCmd.ID = tmpFeatureID & "_" & PPFeature.Adresse.Messpunktnummer

                    dimCmd.GraphicalAnalysis = False
                    dimCmd.TextualAnalysis = False
                    dimCmd.ArrowMultiplier = 0
                    ' The output setting picks toggle 1 (statistics), 2 (report), 3 (both) or 4
                    ' (none) on the comment field. Any other value leaves the field as it was
                    ' created.
                    Dim Ausgabe = VM_Settings.IXVIVANMessSettings.OuputCase
                    Select Case Ausgabe
                        Case ENUM_OUTPUT.BOTH
                            cmd.SetToggleString(3, ENUM_FIELD_TYPES.FIELD_COMMENT, 0) 'statistics and report mode
                        Case ENUM_OUTPUT.NONE
                            cmd.SetToggleString(4, ENUM_FIELD_TYPES.FIELD_COMMENT, 0) 'none
                        Case ENUM_OUTPUT.REPORT
                            cmd.SetToggleString(2, ENUM_FIELD_TYPES.FIELD_COMMENT, 0) 'report mode
                        Case ENUM_OUTPUT.STATISTICS
                            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_COMMENT, 0) 'statistics mode
                    End Select
                    dimCmd.Units = UNITTYPE.UNIT_MILLIMETER


                    ' Each enabled axis is added as its own command after the previous one.
                    ' Write_DimensionAxis fills its tolerances from the matching X, Y or Z fields
                    ' of K701 and K702.
                    If sX_axis = "X" Then
                        If VM_Feature.PPFeature.InternalDimension.DIMENSION_X_LOCATION Is Nothing Then
                            cmd = cmds.Add(OBTYPE.CMD_DIMENSION_X, True)
                            Write_DimensionAxis(PPFeature, cmd, sX_axis)
                            VM_Feature.PPFeature.InternalDimension.DIMENSION_X_LOCATION = cmd.DimensionCommand
                        End If
                    End If
                    If sY_Axis = "Y" Then
                        If VM_Feature.PPFeature.InternalDimension.DIMENSION_Y_LOCATION Is Nothing Then
                            cmd = cmds.Add(OBTYPE.CMD_DIMENSION_Y, True)
                            Write_DimensionAxis(PPFeature, cmd, sY_Axis)
                            VM_Feature.PPFeature.InternalDimension.DIMENSION_Y_LOCATION = cmd.DimensionCommand
                        End If
                    End If
                    If sZ_Axis = "Z" Then
                        If VM_Feature.PPFeature.InternalDimension.DIMENSION_Z_LOCATION Is Nothing Then
                            cmd = cmds.Add(OBTYPE.CMD_DIMENSION_Z, True)
                            Write_DimensionAxis(PPFeature, cmd, sZ_Axis)
                            VM_Feature.PPFeature.InternalDimension.DIMENSION_Z_LOCATION = cmd.DimensionCommand
                        End If
                    End If
                    If sW_Axis = "W" Then

                        ' The W dimension kind follows the element's own K code in the first
                        ' numeric record. K002 and K003 add no W dimension.
                        Select Case PPFeature.NummerischeDaten(0).strK
                            '********************************************************
                            '2D-Sollmaße
                            '********************************************************
                            Case "K001" 'Oberflächenpunkt
                                ' Surface points and edge points get a T dimension, which takes
                                ' the W tolerance fields at the 0.01 scale.
                                If VM_Feature.PPFeature.InternalDimension.DIMENSION_T_LOCATION Is Nothing Then
                                    cmd = cmds.Add(OBTYPE.CMD_DIMENSION_T, True)
                                    Write_DimensionAxis(PPFeature, cmd, "T")
                                    VM_Feature.PPFeature.InternalDimension.DIMENSION_T_LOCATION = cmd.DimensionCommand
                                End If
                            Case "K002"
                            Case "K003"
                            Case "K004" 'Kreis
                                ' Circles and slots get a D dimension with the W tolerances, since
                                ' sW_Axis is always "W" inside this branch.
                                If VM_Feature.PPFeature.InternalDimension.DIMENSION_D_LOCATION Is Nothing Then
                                    cmd = cmds.Add(OBTYPE.CMD_DIMENSION_D, True)
                                    Write_DimensionAxis(PPFeature, cmd, sW_Axis)
                                    VM_Feature.PPFeature.InternalDimension.DIMENSION_D_LOCATION = cmd.DimensionCommand
                                End If
                            Case "K005"  'runder Schlitz
                                If VM_Feature.PPFeature.InternalDimension.DIMENSION_D_LOCATION Is Nothing Then
                                    cmd = cmds.Add(OBTYPE.CMD_DIMENSION_D, True)
                                    Write_DimensionAxis(PPFeature, cmd, sW_Axis)
                                    VM_Feature.PPFeature.InternalDimension.DIMENSION_D_LOCATION = cmd.DimensionCommand
                                End If
                            Case "K006" 'gerader Schlitz
                                If VM_Feature.PPFeature.InternalDimension.DIMENSION_D_LOCATION Is Nothing Then
                                    cmd = cmds.Add(OBTYPE.CMD_DIMENSION_D, True)
                                    Write_DimensionAxis(PPFeature, cmd, sW_Axis)
                                    VM_Feature.PPFeature.InternalDimension.DIMENSION_D_LOCATION = cmd.DimensionCommand
                                End If
                            Case "K007" 'Winkel 
                                ' Angles use the A case of Write_DimensionAxis, which scales the W
                                ' fields by 0.001 instead of 0.01.
                                If VM_Feature.PPFeature.InternalDimension.DIMENSION_A_LOCATION Is Nothing Then
                                    cmd = cmds.Add(OBTYPE.CMD_DIMENSION_A, True)
                                    Write_DimensionAxis(PPFeature, cmd, "A")
                                    VM_Feature.PPFeature.InternalDimension.DIMENSION_A_LOCATION = cmd.DimensionCommand
                                End If
                            Case "K010" 'Kantenpunkt
                                If VM_Feature.PPFeature.InternalDimension.DIMENSION_T_LOCATION Is Nothing Then
                                    cmd = cmds.Add(OBTYPE.CMD_DIMENSION_T, True)
                                    Write_DimensionAxis(PPFeature, cmd, "T")
                                    VM_Feature.PPFeature.InternalDimension.DIMENSION_T_LOCATION = cmd.DimensionCommand
                                End If
                        End Select
                    End If

                    'Breite und Länge ergänzen
                    If PPFeature.FolgeRekord.K102.Exist Then 'Lageachse A (Breite und Lage in Bezug auf Länge)
                        ' With a K102 follow record, width (D, "BRE") and length (L, "LAN") are
                        ' added from K705 and K706. D is skipped when the W branch has already
                        ' added it for K004, K005 or K006, so those elements keep the W tolerance
                        ' on D.
                        If VM_Feature.PPFeature.InternalDimension.DIMENSION_D_LOCATION Is Nothing Then
                            cmd = cmds.Add(OBTYPE.CMD_DIMENSION_D, True)
                            Write_DimensionAxis(PPFeature, cmd, "BRE")
                            VM_Feature.PPFeature.InternalDimension.DIMENSION_D_LOCATION = cmd.DimensionCommand
                        End If
                        If VM_Feature.PPFeature.InternalDimension.DIMENSION_L_LOCATION Is Nothing Then
                            cmd = cmds.Add(OBTYPE.CMD_DIMENSION_L, True)
                            Write_DimensionAxis(PPFeature, cmd, "LAN")
                            VM_Feature.PPFeature.InternalDimension.DIMENSION_L_LOCATION = cmd.DimensionCommand
                        End If
                    End If

                    ' The R command closes the location dimension block. The insertion point moves
                    ' after it so the next element's commands follow the block, and cmd is left on
                    ' the R command.
                    cmd = cmds.Add(OBTYPE.CMD_DIMENSION_R, True)
                    cmds.InsertionPointAfter(cmd)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "Write_DimensionCommand", Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return returnCmd
    End Function

    ''' <summary>
    ''' Sets Plus and Minus on the dimension in PCDCmd from the element's tolerance records, as
    ''' selected by XYZW. A field that is Nothing leaves the command's own value unchanged. The
    ''' method ends with the insertion point after PCDCmd.
    ''' </summary>
    Public Shared Sub Write_DimensionAxis(ByRef OneMessElement As IXVIVANMessData.IXVIVANMessElement, ByRef PCDCmd As Command, Optional ByVal XYZW As String = "")
        Try
            Dim cmds As Commands = PCDCmd.Parent
            Dim routine As DimensionCmd = PCDCmd.DimensionCommand
            'angle value deviations
            Select Case XYZW
                Case "X"
                    If OneMessElement.ToleranzRekord.K701.OT_X IsNot Nothing Then
                        ' Characters 2 to 8 of the tolerance field (sign and six digits) are read
                        ' as hundredths: "X+000050" gives 0.5. Minus is the negated lower tolerance.
                        routine.Plus = CDbl(Mid(OneMessElement.ToleranzRekord.K701.OT_X, 2, 7)) * 0.01
                    End If
                    If OneMessElement.ToleranzRekord.K702.UT_X IsNot Nothing Then
                        ' Minus is stored negated. Example: "X-000030" reads as -30, scales to
                        ' -0.3 and is stored as 0.3.
                        routine.Minus = -CDbl(Mid(OneMessElement.ToleranzRekord.K702.UT_X, 2, 7)) * 0.01
                    End If
                Case "Y"
                    If OneMessElement.ToleranzRekord.K701.OT_Y IsNot Nothing Then
                        routine.Plus = CDbl(Mid(OneMessElement.ToleranzRekord.K701.OT_Y, 2, 7)) * 0.01
                    End If
                    If OneMessElement.ToleranzRekord.K702.UT_Y IsNot Nothing Then
                        routine.Minus = -CDbl(Mid(OneMessElement.ToleranzRekord.K702.UT_Y, 2, 7)) * 0.01
                    End If
                Case "Z"
                    If OneMessElement.ToleranzRekord.K701.OT_Z IsNot Nothing Then
                        routine.Plus = CDbl(Mid(OneMessElement.ToleranzRekord.K701.OT_Z, 2, 7)) * 0.01
                    End If
                    If OneMessElement.ToleranzRekord.K702.UT_Z IsNot Nothing Then
                        routine.Minus = -CDbl(Mid(OneMessElement.ToleranzRekord.K702.UT_Z, 2, 7)) * 0.01
                    End If
                Case "W"
                    If OneMessElement.ToleranzRekord.K701.OT_DUR_ABF_ABS IsNot Nothing Then
                        routine.Plus = CDbl(Mid(OneMessElement.ToleranzRekord.K701.OT_DUR_ABF_ABS, 2, 7)) * 0.01
                    End If
                    If OneMessElement.ToleranzRekord.K702.UT_DUR_ABF_ABS IsNot Nothing Then
                        routine.Minus = -CDbl(Mid(OneMessElement.ToleranzRekord.K702.UT_DUR_ABF_ABS, 2, 7)) * 0.01
                    End If
                Case "LAN"
                    ' LAN and BRE take the numeric values from K705 and K706 directly, without
                    ' scaling, and only when both records exist. Minus is the negated lower value.
                    If OneMessElement.ToleranzRekord.K705 IsNot Nothing AndAlso OneMessElement.ToleranzRekord.K706 IsNot Nothing Then
                        routine.Plus = OneMessElement.ToleranzRekord.K705.OTol_L
                        routine.Minus = -OneMessElement.ToleranzRekord.K706.UTol_L
                    End If
                Case "BRE"
                    If OneMessElement.ToleranzRekord.K705 IsNot Nothing AndAlso OneMessElement.ToleranzRekord.K706 IsNot Nothing Then
                        routine.Plus = OneMessElement.ToleranzRekord.K705.OTol_B
                        routine.Minus = -OneMessElement.ToleranzRekord.K706.UTol_B
                    End If
                Case "A"
                    ' Angles read the same field positions as W but as thousandths: "+000050" gives
                    ' 0.05.
                    routine.Plus = CDbl(Mid(OneMessElement.ToleranzRekord.K701.OT_DUR_ABF_ABS, 2, 7)) * 0.001
                    routine.Minus = -CDbl(Mid(OneMessElement.ToleranzRekord.K702.UT_DUR_ABF_ABS, 2, 7)) * 0.001
                ' T reads the W fields at the 0.01 scale. Unlike X, Y, Z and W, the A and T cases
                ' do not check for Nothing. An absent field gives an empty string, so CDbl fails,
                ' the catch shows the warning, and the remaining limits stay as they were.
                Case "T"
                    routine.Plus = CDbl(Mid(OneMessElement.ToleranzRekord.K701.OT_DUR_ABF_ABS, 2, 7)) * 0.01
                    routine.Minus = -CDbl(Mid(OneMessElement.ToleranzRekord.K702.UT_DUR_ABF_ABS, 2, 7)) * 0.01
                Case Else
                    ' Any other value, including the default "", sets both Plus and Minus to 0.05.
                    routine.Plus = 0.05  'Default
                    routine.Minus = 0.05  'default
            End Select
            cmds.InsertionPointAfter(PCDCmd)

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "Write_DimensionAxis", Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' An instance method, unlike the shared writers. It adds an operator comment of three lines:
    ''' strComment1, an empty line and strComment2. It sets no insertion point before or after, so
    ''' the comment's position depends on where the caller left the insertion point.
    ''' </summary>
    Public Sub addCmdOperComment(ByVal strComment1 As String, ByVal strComment2 As String, ByRef cmd As Command)

        Try
            Dim cmds As Commands = cmd.Parent
            cmd = cmds.Add(OBTYPE.CMD_COMMENT, True)

            'comment command information
            Dim CmtCmd As Comment = cmd.CommentCommand
            CmtCmd.CommentType = ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_OPERATOR

            'toggle first field to display comment as text
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_COMMENT, 0) 'display flag

            'add comments
            CmtCmd.SetLine(1, strComment1)
            CmtCmd.AddLine("")
            CmtCmd.AddLine(strComment2)

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "addCmdOperComment", Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a label with the text strLabel after cmd and returns it, or Nothing on error. The label
    ''' is assigned to the arm the program reports as current: 1 gives master, 2 gives slave, and
    ''' any other value leaves the label as created.
    ''' </summary>
    Public Shared Function Write_CmdLabel(ByVal strLabel As String, ByRef cmd As Command) As Command
        Dim returnCmd As Command = Nothing
        Try
            Dim cmds As Commands = cmd.Parent
            Dim iCurrentArm As Integer = cmds.Parent.CurrentArm
            cmds.InsertionPointAfter(cmd)

            cmd = cmds.Add(OBTYPE.CMD_LABEL, True)

            Select Case iCurrentArm
                Case 1
                    cmd.SetMasterArm()
                Case 2
                    cmd.SetSlaveArm()
            End Select

            Dim lab As FlowControlCmd = cmd.FlowControlCommand
            lab.Label = strLabel

            'Finish off with you don't need more index or other info so move the insertion point after Command
            cmds.InsertionPointAfter(cmd)

            returnCmd = cmd
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "Write_CmdLabel", Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return returnCmd
    End Function

    Public Sub AddKernLabel(ByVal strLabel As String, ByRef actMeEl As IXVIVANMessData.IXVIVANMessElement, ByRef cmd As Command)

        Try
            Dim cmds As Commands = cmd.Parent
            cmd = cmds.Add(OBTYPE.CMD_LABEL, True)
            Dim lab As FlowControlCmd = cmd.FlowControlCommand
            ' The label name is the fixed prefix, the element's FinalName and strLabel. Like
            ' addCmdOperComment, this method sets no insertion point.
            lab.Label = "BMWMESS_" + actMeEl.Adresse.FinalName + strLabel

            ' Only "_S", "_SK", "_E" and "_EK" record the label name and unique ID in the
            ' element's matching Label slot. Any other suffix adds the label without recording
            ' anything.
            Select Case strLabel
                Case "_S"
                    actMeEl.Label.S.Name = lab.Label

                    ' GetUniqueID returns the label command's unique ID into the slot's Hi and Lo
                    ' fields.
                    cmd.GetUniqueID(actMeEl.Label.S.UID.Hi, actMeEl.Label.S.UID.Lo)
                Case "_SK"
                    actMeEl.Label.SK.Name = lab.Label
                    cmd.GetUniqueID(actMeEl.Label.SK.UID.Hi, actMeEl.Label.SK.UID.Lo)
                Case "_E"
                    actMeEl.Label.E.Name = lab.Label
                    cmd.GetUniqueID(actMeEl.Label.E.UID.Hi, actMeEl.Label.E.UID.Lo)
                Case "_EK"
                    actMeEl.Label.EK.Name = lab.Label
                    cmd.GetUniqueID(actMeEl.Label.EK.UID.Hi, actMeEl.Label.EK.UID.Lo)
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "AddKernLabel", Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Applies numeric record i of the element to autoFeat; for K121 and K122 it only stores the
    ''' values. It returns without change when i is past the end of NummerischeDaten or the record
    ''' is Nothing, so callers can pass any index.
    ''' </summary>
    Public Shared Sub subAddFeatureProperties(ByRef OneMessElement As IXVIVANMessData.IXVIVANMessElement, i As Integer, ByRef autoFeat As FeatCmd)
        Try

            If OneMessElement.NummerischeDaten.Count < i + 1 Then Exit Sub
            If OneMessElement.NummerischeDaten(i) Is Nothing Then Exit Sub
            Dim Point As PointData = CreateObject("PCDLRN.PointData")

            Dim LNR As IXVIVANMessData.IxvivanLNR = OneMessElement.NummerischeDaten(i)

            Select Case LNR.strK
                Case "K102"

                    ' K102 values are hundredths. A dblX of 1250 gives 12.5 for POS_1, and dblY
                    ' goes to DEPTH in the same way; both are carried in Point.X.
                    Point.X = LNR.dblX * 0.01
                    autoFeat.PutData(Point, FDATA_TYPES.FDATA_POS_1, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)
                    Point.X = LNR.dblY * 0.01
                    autoFeat.PutData(Point, FDATA_TYPES.FDATA_DEPTH, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)

                Case "K111" 'center point
                    ' K111 and K112 are scaled by 0.00001, so 12345 gives 0.12345. The scaled
                    ' values are also copied to ixvivanK111 and ixvivanK112.
                    Point.XYZ(LNR.dblX * 0.00001, LNR.dblY * 0.00001, LNR.dblZ * 0.00001)
                    autoFeat.PutData(Point, FDATA_TYPES.FDATA_POS_XYZ, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)
                    ixvivanK111.I = Point.X
                    ixvivanK111.J = Point.Y
                    ixvivanK111.K = Point.Z

                Case "K112"
                    Point.XYZ(LNR.dblX * 0.00001, LNR.dblY * 0.00001, LNR.dblZ * 0.00001)
                    autoFeat.PutData(Point, FDATA_TYPES.FDATA_ZAXIS, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)
                    ' The scaled axis vector is written twice, once as FDATA_ZAXIS and once under
                    ' data type 2002.
                    autoFeat.PutData(Point, 2002, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)
                    ixvivanK112.I = Point.X
                    ixvivanK112.J = Point.Y
                    ixvivanK112.K = Point.Z

                Case "K121"
                    'start value: Adjusting angle between the arm axis of the measuring device and the laser plane in the sensor's own coord. system
                    ixvivanK121.I = LNR.dblX * 0.01
                    ixvivanK121.J = LNR.dblY * 0.01
                    ixvivanK121.K = LNR.dblZ * 0.01

                Case "K122"
                    'start value: Actual angle of the sensor's own coord. system to the KKS of the measuring device
                    ixvivanK122.I = LNR.dblX * 0.01
                    ixvivanK122.J = LNR.dblY * 0.01
                    ixvivanK122.K = LNR.dblZ * 0.01
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "subAddFeatureProperties", Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an auto feature of intFeatType after cmd, sets its ID to FinalName, applies defaults
    ''' and fills its geometry from the element's numeric records. cmd becomes the new feature. This
    ''' method does not move the insertion point past the new feature; Write_FeatureCommand does
    ''' that afterwards.
    ''' </summary>
    Public Shared Sub Write_AutoFeature(ByRef OneMessElement As IXVIVANMessData.IXVIVANMessElement, intFeatType As OBTYPE, ByRef cmd As Command, ByVal IPDDefaults As ProcessIPDFile.IPDDefaults)

        Try
            Dim Point As PointData = CreateObject("PCDLRN.PointData")
            Dim PointDir As PointData = CreateObject("PCDLRN.PointData")
            Dim PointFeature As PointData = CreateObject("PCDLRN.PointData")
            Dim cmds As Commands = cmd.Parent

            cmds.InsertionPointAfter(cmd)
            Select Case intFeatType
                ' Distance dimension types return here, before any command is added, so cmd stays
                ' unchanged.
                Case OBTYPE.CMD_DIMENSION_DISTANCE, OBTYPE.CMD_DIMENSION_2DDISTANCE
                    Exit Sub
            End Select

            cmd = cmds.Add(intFeatType, True)
            Dim autoFeat As FeatCmd = cmd.FeatureCommand
            autoFeat.UsePin = False
            cmd.ID = OneMessElement.Adresse.FinalName

            ' Without IPDDefaults, no defaults are written. The tactile circle also takes the
            ' first record's dblW as its depth here; only the laser circle and the 3D circle get
            ' it again below.
            If Not IPDDefaults Is Nothing Then
                Select Case intFeatType
                    Case OBTYPE.CONST_SURFACE_POINT_2PLANES, OBTYPE.CONST_SURFACEPOINT 'surface point
                        IPDDefaults.DefAutoSurfacePoint.Write_Defaults(cmd)
                    Case OBTYPE.CONST_CIRCLE_3D, OBTYPE.CONST_CIRCLE
                        IPDDefaults.DefAutoCircle.Write_Defaults(cmd)
                        PointFeature.X = OneMessElement.NummerischeDaten(0).dblW
                        autoFeat.PutData(PointFeature, FDATA_TYPES.FDATA_DEPTH, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY) 'Depth of circle thread
                    Case OBTYPE.CONST_CONE, OBTYPE.CONST_ROUNDSLOT 'round slot
                        IPDDefaults.DefAutoRoundSlot.Write_Defaults(cmd)
                    Case OBTYPE.CONST_SPHERE, OBTYPE.CONST_SQUARESLOT 'square slot
                        IPDDefaults.DefAutoSquareSlot.Write_Defaults(cmd)
                    Case OBTYPE.CONST_EDGEPOINT_2STEEL, OBTYPE.CONST_2DEDGEPOINT
                        IPDDefaults.DefAutoEdge.Write_Defaults(cmd)
                    Case OBTYPE.CONST_CIRCLE_LASER_4STEEL
                        IPDDefaults.DefLaserCircle.Write_Defaults(cmd)
                    Case OBTYPE.CONST_ROUND_SLOT_LASER_4STEEL
                        IPDDefaults.DefLaserRoundSlot.Write_Defaults(cmd)
                    Case OBTYPE.CONST_SQUARE_SLOT_LASER_4STEEL
                        IPDDefaults.DefLaserSquareSlot.Write_Defaults(cmd)
                    Case OBTYPE.CONST_SURFACE_POINT_LASER_2PLANES
                        IPDDefaults.DefLaserSurfacePoint.Write_Defaults(cmd)
                    Case OBTYPE.CONST_EDGEPOINT_LASER_2STEEL
                        IPDDefaults.DefLaserEdgePoint.Write_Defaults(cmd)
                End Select
            End If

            cmd.SetToggleString(3, ENUM_FIELD_TYPES.FIELD_CUR_DS_POSITION_INDEP, 0) '"N/A"
            cmd.SetToggleString(3, ENUM_FIELD_TYPES.FIELD_SAVED_DS_POSITION_INDEP, 0) '"N/A"
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_FEAT_LAT_O_CENTER, 0) '"circle through center"

            'Mittelpunkt der Disc als Direction für SK111
            For Each LNR In OneMessElement.NummerischeDaten
                If String.Equals(LNR.strK, "K111") Then
                    PointDir.XYZ(LNR.dblX, LNR.dblY, LNR.dblZ)
                    autoFeat.PutData(PointDir, FDATA_TYPES.FDATA_POS_XYZ, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)
                    autoFeat.PutData(PointDir, FDATA_TYPES.FDATA_DIR_1, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)
                    Select Case cmd.Type
                        Case OBTYPE.CONST_CIRCLE_3D, OBTYPE.CONST_CONE, OBTYPE.CONST_SPHERE, OBTYPE.CONST_CIRCLE, OBTYPE.CONST_ROUNDSLOT, OBTYPE.CONST_SQUARESLOT
                            autoFeat.PutData(PointDir, FDATA_TYPES.FDATA_APPROACH_1, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY) 'SK112
                            autoFeat.PutData(PointDir, FDATA_TYPES.FDATA_DEPART_1, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY) 'EK111
                    End Select
                    Exit For
                End If
            Next

            'Schreibe Punkt in y-z Ebene
            Select Case Common.Math.WAI.Structures.Vektor3.GetPCDLevelAxisForVW(New Vektor3(PointDir.I, PointDir.J, PointDir.K), False)
                Case ENUM_AXIS_TYPE.AXIS_Y, ENUM_AXIS_TYPE.AXIS_XY
                    PointDir.XYZ(0.0, 1.0, 0.0)
                Case ENUM_AXIS_TYPE.AXIS_Z, ENUM_AXIS_TYPE.AXIS_YZ
                    PointDir.XYZ(0.0, 0.0, 1.0)
                Case ENUM_AXIS_TYPE.AXIS_X, ENUM_AXIS_TYPE.AXIS_ZX
                    PointDir.XYZ(1.0, 0.0, 0.0)
            End Select
            autoFeat.PutData(PointDir, FDATA_TYPES.FDATA_SAFE_AXIS, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)

            'Mittelpunkt als Location
            Point.XYZ(OneMessElement.NummerischeDaten(0).dblX, OneMessElement.NummerischeDaten(0).dblY, OneMessElement.NummerischeDaten(0).dblZ)
            autoFeat.PutData(Point, FDATA_TYPES.FDATA_CENTROID, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)

            For Each LNR In OneMessElement.NummerischeDaten
                ' The first K112 record sets the Z axis, the normal and data type 2002, using its
                ' raw values.
                If String.Equals(LNR.strK, "K112") Then
                    PointFeature.XYZ(LNR.dblX, LNR.dblY, LNR.dblZ)
                    autoFeat.PutData(PointFeature, FDATA_TYPES.FDATA_ZAXIS, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)
                    autoFeat.PutData(PointFeature, FDATA_TYPES.FDATA_NORMAL, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)
                    autoFeat.PutData(PointFeature, 2002, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)
                    Exit For
                End If
            Next

            Select Case intFeatType
                Case OBTYPE.CONST_CIRCLE_LASER_4STEEL, OBTYPE.CONST_CIRCLE_3D
                    PointFeature.XYZ(OneMessElement.NummerischeDaten(0).dblW, 0, 0)
                    autoFeat.PutData(PointFeature, FDATA_TYPES.FDATA_DEPTH, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY) 'Depth of circle thread

                ' Laser slots, tactile slots, cones and spheres take the first K102 record's X as
                ' POS_1 and its Y as depth, unscaled here.
                Case OBTYPE.CONST_ROUND_SLOT_LASER_4STEEL, OBTYPE.CONST_SQUARE_SLOT_LASER_4STEEL, OBTYPE.CONST_CONE, OBTYPE.CONST_SPHERE, OBTYPE.CONST_ROUNDSLOT, OBTYPE.CONST_SQUARESLOT
                    For Each LNR In OneMessElement.NummerischeDaten
                        If String.Equals(LNR.strK, "K102") Then
                            PointFeature.XYZ(LNR.dblX, 0, 0)
                            autoFeat.PutData(PointFeature, FDATA_TYPES.FDATA_POS_1, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)
                            PointFeature.XYZ(LNR.dblY, 0, 0)
                            autoFeat.PutData(PointFeature, FDATA_TYPES.FDATA_DEPTH, FDATA_DATASET.FDATA_CURRENT, FDATA_COORDSYS.FDATA_ACTIVE, "", ENUM_PLANE_TYPE.PLANE_XY)
                            Exit For
                        End If
                    Next

                Case OBTYPE.CONST_MID_POINT
                    ' Each reference goes into entity field index IndexOf + 1, so the first goes
                    ' to 1 and the second to 2. A duplicate ID would land on the index of its
                    ' first occurrence again. Compute then evaluates the mid point from these
                    ' references.
                    For Each Feature In OneMessElement.ReferencedFeatures
                        cmd.PutText(Feature, ENUM_FIELD_TYPES.FIELD_ENT1, OneMessElement.ReferencedFeatures.IndexOf(Feature) + 1)
                    Next Feature
                    cmd.ReDraw()
                    cmd.Compute()
                Case OBTYPE.CONST_GENERIC_POINT
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_SAVED_DS_SURF_ABSTAND_VOR, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_SAVED_DS_SURF_ABSTAND_HINT, 0)
                    cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_SAVED_DS_SURF_ABWEICHUNG, 0)
                    ' With two references, the generic point's fields hold the absolute
                    ' differences of the two features' T-prefixed and plain X, Y and Z values, for
                    ' example ABS(A.TX-B.TX).
                    If OneMessElement.ReferencedFeatures.Count = 2 Then
                        Dim reef1 As String = OneMessElement.ReferencedFeatures(0)
                        Dim reef2 As String = OneMessElement.ReferencedFeatures(1)
                        cmd.SetExpression("ABS(" + reef1 + ".TX-" + reef2 + ".TX)", ENUM_FIELD_TYPES.FIELD_ENT2, 0)
                        cmd.SetExpression("ABS(" + reef1 + ".X-" + reef2 + ".X)", ENUM_FIELD_TYPES.FIELD_ENT2_X, 0)
                        cmd.SetExpression("ABS(" + reef1 + ".TY-" + reef2 + ".TY)", ENUM_FIELD_TYPES.FIELD_ENT2_Y, 0)
                        cmd.SetExpression("ABS(" + reef1 + ".Y-" + reef2 + ".Y)", ENUM_FIELD_TYPES.FIELD_ENT2_Y_1, 0)
                        cmd.SetExpression("ABS(" + reef1 + ".TZ-" + reef2 + ".TZ)", ENUM_FIELD_TYPES.FIELD_ENT2_Z, 0)
                        cmd.SetExpression("ABS(" + reef1 + ".Z-" + reef2 + ".Z)", ENUM_FIELD_TYPES.FIELD_ENT2_Z_2, 0)
                    End If
            End Select

            autoFeat.StartAngle = 0
            autoFeat.DCCFindNomsMode = False

            ' A non-zero dBlechstaerke becomes Thickness and caps Depth at half its value. A
            ' dBlechstaerke of 2.0 with a depth of 1.5 gives a depth of 1.0, while a depth of 0.8
            ' stays as it is.
            If OneMessElement.SNR.dBlechstaerke <> 0 Then
                autoFeat.Thickness = OneMessElement.SNR.dBlechstaerke
                If autoFeat.Depth > OneMessElement.SNR.dBlechstaerke / 2 Then
                    autoFeat.Depth = OneMessElement.SNR.dBlechstaerke / 2
                End If
            End If

            autoFeat.Inner = True

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "Write_AutoFeature", Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an alignment command after cmd that sets the active workplane, assigns the command to
    ''' the element's arm and marks it. The toggle index is the numeric value of ActiveWorkplane
    ''' plus one. cmd becomes the alignment command. The function returns True only when every step
    ''' finished; otherwise the error goes to GenericExeptionMessage and it returns False.
    ''' </summary>
    Public Shared Function Schreibe_ActiveWorkplane(ByRef cmd As Command, ByVal ActiveWorkplane As ENUM_AXIS_TYPE, ByRef OneMessElement As IXVIVANMessData.IXVIVANMessElement) As Boolean
        Schreibe_ActiveWorkplane = False
        Try
            Dim cmds As Commands = cmd.Parent

            cmds.InsertionPointAfter(cmd)
            cmd = cmds.Add(OBTYPE.CMD_ALIGNMENT, True)
            Sub_AssignArm(cmd, OneMessElement.ArmAssignment, False)
            cmd.Marked = True
            cmd.SetToggleString(1 + ActiveWorkplane, ENUM_FIELD_TYPES.FIELD_PARAM_ACTIVE_SYSTEM, 0)
            cmd.ReDraw()
            Schreibe_ActiveWorkplane = True
        Catch ex As Exception
            GenericExeptionMessage(ex, "Schreibe_ActiveWorkplane")
        End Try

    End Function

    ''' <summary>
    ''' Adds one 2D or 3D distance dimension named sDimID between sRefFeat1 and sRefFeat2. An
    ''' active-workplane alignment comes first when an axis is requested. Returns the command's ID,
    ''' or empty when the tolerance flags rule the dimension out or an error occurs.
    ''' </summary>
    Public Shared Function Schreibe_Abstand(ByRef cmd As Command, ByVal sDimID As String, ByVal sRefFeat1 As String, ByVal sRefFeat2 As String,
                                     ByVal sType2D3D As String, ByRef OneMessElement As IXVIVANMessData.IXVIVANMessElement, Optional ByVal sAxis As String = "NONE") As String
        Schreibe_Abstand = String.Empty

        Try
            Dim sTol As String = Mid(OneMessElement.InLines(0).Line, 37, 4)
            Dim sX_axis As String = Mid(OneMessElement.InLines(0).Line, 37, 1)
            Dim sY_Axis As String = Mid(OneMessElement.InLines(0).Line, 38, 1)
            Dim sZ_Axis As String = Mid(OneMessElement.InLines(0).Line, 39, 1)
            Dim sW_Axis As String = Mid(OneMessElement.InLines(0).Line, 40, 1)

            ' Uses the same column rule as Write_DimensionCommand: "----", or a line too short to
            ' reach column 37, adds nothing.
            If sTol = "----" OrElse String.IsNullOrEmpty(sTol) Then    '20240223
                Schreibe_Abstand = String.Empty
                Exit Function
            End If

            ' Example with the flags "X-Z-": "XAXIS" goes on, "YAXIS" stops, "ZAXIS" goes on, and
            ' the 3D call stops because W is "-". Any "NONE" axis with "2D" stops, whatever the
            ' flags.
            If (String.Equals(sAxis, "XAXIS") AndAlso String.Equals(sX_axis, "-")) OrElse
               (String.Equals(sAxis, "YAXIS") AndAlso String.Equals(sY_Axis, "-")) OrElse
               (String.Equals(sAxis, "ZAXIS") AndAlso String.Equals(sZ_Axis, "-")) OrElse
               (String.Equals(sAxis, "NONE") AndAlso String.Equals(sType2D3D, "2D")) OrElse
               (String.Equals(sType2D3D, "3D") AndAlso String.Equals(sW_Axis, "-")) Then
                Schreibe_Abstand = String.Empty
                Exit Function
            End If

            ' Only the requested axis adds its alignment command before the distance, when its
            ' flag is set.
            If sX_axis = "X" AndAlso String.Equals(sAxis, "XAXIS") Then
                ' The alignment becomes cmd, so the distance added below follows it.
                Schreibe_ActiveWorkplane(cmd, ENUM_AXIS_TYPE.AXIS_X, OneMessElement)
            End If
            If sY_Axis = "Y" AndAlso String.Equals(sAxis, "YAXIS") Then
                Schreibe_ActiveWorkplane(cmd, ENUM_AXIS_TYPE.AXIS_Y, OneMessElement)
            End If
            If sZ_Axis = "Z" AndAlso String.Equals(sAxis, "ZAXIS") Then
                Schreibe_ActiveWorkplane(cmd, ENUM_AXIS_TYPE.AXIS_Z, OneMessElement)
            End If

            Dim cmds As Commands = cmd.Parent
            ' The limits are fixed: "1.0" goes to the UTOL field and "-1.0" to the OTOL field,
            ' with tolerance class "M". They are not read from the element's tolerance records.
            Dim sOTOL As String = "-1.0"
            Dim sUTOL As String = "1.0"
            Select Case sType2D3D
                Case "2D"
                    cmd = cmds.Add(OBTYPE.CMD_DIMENSION_2DDISTANCE, True)
                    Sub_AssignArm(cmd, OneMessElement.ArmAssignment, False)
                Case "3D"
                    cmd = cmds.Add(OBTYPE.CMD_DIMENSION_DISTANCE, True)
                    Sub_AssignArm(cmd, OneMessElement.ArmAssignment, False)
                Case Else
                    ' Any other type throws before a command is added. The catch shows the
                    ' message, and the function returns empty.
                    Throw New Exception("Unknown sType2D3D: " & sType2D3D)
            End Select
            cmd.Marked = True
            Dim dimCmd As DimensionCmd = cmd.DimensionCommand

            Select Case sAxis
                Case "XAXIS"
                    dimCmd.AXIS = ENUM_DIM_AXISTYPE.DIM_AXIS_X
                Case "YAXIS"
                    dimCmd.AXIS = ENUM_DIM_AXISTYPE.DIM_AXIS_Y
                Case "ZAXIS"
                    dimCmd.AXIS = ENUM_DIM_AXISTYPE.DIM_AXIS_Z
                Case "NONE"
                    dimCmd.AXIS = ENUM_DIM_AXISTYPE.DIM_AXIS_NONE
            End Select

            Dim d = cmds.Item(sDimID)

            cmd.PutText(sDimID, ENUM_FIELD_TYPES.FIELD_ID, 0)
            ' The references go into entity field positions 1 and 2 as expressions.
            cmd.SetExpression(sRefFeat1, ENUM_FIELD_TYPES.FIELD_ENT1, 1)
            cmd.SetExpression(sRefFeat2, ENUM_FIELD_TYPES.FIELD_ENT1, 2)
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.FIELD_NOM_VECTOR, 0)   ' Vorzeichen Berücksichtigung
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_NOM_ANGLE, 0)    '0°/180°
            cmd.SetToggleString(2, ENUM_FIELD_TYPES.FIELD_NOM_DISTANCE_BASE, 0)   'center of mass
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_SNOM_MEASUREMENT_TYPE, 0)  'Abstand
            cmd.SetToggleString(1, ENUM_FIELD_TYPES.FIELD_SNOM_REFERENCE_TYPE, 0) 'minimal distance across all features
            cmd.SetToggleString(4, ENUM_FIELD_TYPES.FIELD_COMMENT, 0) 'none
            cmd.PutText("M", ENUM_FIELD_TYPES.FIELD_TOL_CLASS, 0)
            cmd.PutText(sUTOL, ENUM_FIELD_TYPES.FIELD_UTOL_LIMIT, 0)
            cmd.PutText(sOTOL, ENUM_FIELD_TYPES.FIELD_OTOL_LIMIT, 0)
            ' The result is the ID read back from the command after the PutText, and callers
            ' assign it to their ID variables.
            Schreibe_Abstand = cmd.ID
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Schreibe_Abstand", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Function

    ''' <summary>
    ''' Returns the feature's SurfaceVektor, or (0, 0, 1) when reading it throws.
    ''' </summary>
    Public Shared Function Get_TheTipShankVector(VM_feature As ViewModel_Feature) As Vektor3
        Dim s As New Vektor3(0.0, 0.0, 1.0)
        Try
            s = VM_feature.SurfaceVektor
        Catch ex As Exception
            MessageBox.Show(ex.Message, "IXVIVANMessWrite - Get_TheTipShankVector()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return s
    End Function

    ''' <summary>
    ''' Returns True when the probe tip diameter, solved as PROBEDATA("TDIAM") just before Cmd, is
    ''' 0; Write_FeatureCommand takes this as laser. Prev steps Cmd back one command and the
    ''' insertion point follows it, so the expression sees the probe state in effect before Cmd.
    ''' Next and the second InsertionPointAfter restore both. A Nothing Cmd or an error gives False.
    ''' </summary>
    Public Shared Function IsCreatedAsLaserFeature(Cmd As Command) As Boolean
        Dim s As Boolean = False
        Try
            If Cmd IsNot Nothing Then
                Cmd.Prev()
                Cmd.Parent.InsertionPointAfter(Cmd)
                Dim var As Variable = Cmd.SolveExpression("PROBEDATA(""TDIAM"")")
                Cmd.Next()
                Cmd.Parent.InsertionPointAfter(Cmd)
                If var.DoubleValue = 0 Then
                    s = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "IXVIVANMessWrite - IsCreatedAsLaserFeature()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return s
    End Function

#End Region

End Class
