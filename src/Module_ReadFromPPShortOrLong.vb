' Finds part-program commands for an IXVIVANMessElement by ID in the Commands collection that
' holds the supplied command, trying short, long and old name variants. ENUM_READ_CASE adds
' fallbacks: IST matches the shared regex m_regexNORDEVIKMessFeatureOld against the long name, and
' MAPPEN uses the supplied command's own ID. GetLabels resolves the four bracketing labels,
' GetFeature and GetGroupCmd resolve the feature and its group, and GetDimension walks from the SK
' label toward the EK label. A lookup that returns Nothing counts as not found, and any exception
' is shown in a warning box while the function returns its default.
Imports GalraTix.IXVIVANMessData
Imports Common.BasisKlassen
Imports Common.PCDConnect
Imports Common.PCDInfo
Imports Common.ProcessIPDFile
Imports PCDLRN
Imports System.Text.RegularExpressions
Imports System.Windows

Module Module_ReadFromPPShortOrLong

    ''' <summary>
    ''' Enum which provides the currently errowd mode
    ''' </summary>
    Public Enum ENUM_READ_CASE

        ''' <summary>
        ''' undefined
        ''' </summary>
        UNDEFINED

        ''' <summary>
        ''' IST-Mode
        ''' </summary>
        IST

        ''' <summary>
        ''' MAPPEN-Mode
        ''' </summary>
        MAPPEN

        ''' <summary>
        ''' Update
        ''' </summary>
        UPDATE

        ''' <summary>
        ''' Remove
        ''' </summary>
        REMOVE

    End Enum

    ''' <summary>
    ''' Returns the Labels S, SK, EK and E according to IXVIVANMessFeature
    ''' </summary>
    ''' <param name="IXVIVANMessFeature">Provided IXVIVANMesselement</param>
    ''' <param name="cmd">Command to which the labels shall be retrieved</param>
    ''' <param name="Label_S">Label_S</param>
    ''' <param name="Label_SK">Label_SK</param>
    ''' <param name="Label_EK">Label_EK</param>
    ''' <param name="Label_E">Label_E</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLabels(ByVal IXVIVANMessFeature As IXVIVANMessElement,
                              ByVal cmd As PCDLRN.Command,
                              ByRef Label_S As PCDLRN.Command,
                              ByRef Label_SK As PCDLRN.Command,
                              ByRef Label_EK As PCDLRN.Command,
                              ByRef Label_E As PCDLRN.Command,
                              ByVal ReadCase As Module_ReadFromPPShortOrLong.ENUM_READ_CASE) As Boolean

        ' Ret becomes True only when all four ByRef outputs end up non-null. An output is assigned
        ' only when some candidate was found, so a non-null value the caller passed in survives
        ' for any label with no match and still counts toward success.
        Dim Ret As Boolean = False

        Try

            ' All label lookups are by ID in the collection that contains cmd, so cmd must already
            ' belong to a part program's command list.
            Dim KC As PCDLRN.Commands = cmd.Parent
            Dim Label_S_Short As PCDLRN.Command = Nothing
            Dim Label_SK_Short As PCDLRN.Command = Nothing
            Dim Label_EK_Short As PCDLRN.Command = Nothing
            Dim Label_E_Short As PCDLRN.Command = Nothing
            Dim Label_S_Long As PCDLRN.Command = Nothing
            Dim Label_SK_Long As PCDLRN.Command = Nothing
            Dim Label_EK_Long As PCDLRN.Command = Nothing
            Dim Label_E_Long As PCDLRN.Command = Nothing
            ' The old-name slots are filled from FinalNameOld when the status flag is set, or from
            ' cmd.ID in MAPPEN. Both sources write to the same variables, so the MAPPEN lookup
            ' takes their place.
            Dim Label_S_Old As PCDLRN.Command = Nothing
            Dim Label_SK_Old As PCDLRN.Command = Nothing
            Dim Label_EK_Old As PCDLRN.Command = Nothing
            Dim Label_E_Old As PCDLRN.Command = Nothing

            ' If the feature or its Adresse is null, no name-based lookup runs and only the MAPPEN
            ' branch can still supply labels.
            If IXVIVANMessFeature Is Nothing = False AndAlso
                IXVIVANMessFeature?.Adresse Is Nothing = False Then

                ' Each label ID is the fixed prefix, the name and a suffix. For example, short
                ' name X1 gives prefix + "X1_S", "_SK", "_EK" and "_E".
                Label_S_Short = KC.Item("BMWMESS_" & IXVIVANMessFeature?.Adresse.FinalNameShort & "_S")
                Label_SK_Short = KC.Item("BMWMESS_" & IXVIVANMessFeature?.Adresse.FinalNameShort & "_SK")
                Label_EK_Short = KC.Item("BMWMESS_" & IXVIVANMessFeature?.Adresse.FinalNameShort & "_EK")
                Label_E_Short = KC.Item("BMWMESS_" & IXVIVANMessFeature?.Adresse.FinalNameShort & "_E")

                Label_S_Long = KC.Item("BMWMESS_" & IXVIVANMessFeature?.Adresse.FinalNameLong & "_S")
                Label_SK_Long = KC.Item("BMWMESS_" & IXVIVANMessFeature?.Adresse.FinalNameLong & "_SK")
                Label_EK_Long = KC.Item("BMWMESS_" & IXVIVANMessFeature?.Adresse.FinalNameLong & "_EK")
                Label_E_Long = KC.Item("BMWMESS_" & IXVIVANMessFeature?.Adresse.FinalNameLong & "_E")

                ' Status is read without a null check. A null Status throws, and the catch below
                ' then returns False.
                If IXVIVANMessFeature?.Status.IsPresentInPPWithOldName = True Then
                    Label_S_Old = KC.Item("BMWMESS_" & IXVIVANMessFeature?.Adresse.FinalNameOld & "_S")
                    Label_SK_Old = KC.Item("BMWMESS_" & IXVIVANMessFeature?.Adresse.FinalNameOld & "_SK")
                    Label_EK_Old = KC.Item("BMWMESS_" & IXVIVANMessFeature?.Adresse.FinalNameOld & "_EK")
                    Label_E_Old = KC.Item("BMWMESS_" & IXVIVANMessFeature?.Adresse.FinalNameOld & "_E")
                End If
            End If

            Select Case ReadCase

                Case ENUM_READ_CASE.MAPPEN

                    ' In MAPPEN these lookups replace any old-name results found above. If no
                    ' label carries cmd.ID, the slot becomes Nothing again.
                    Label_S_Old = KC.Item("BMWMESS_" & cmd.ID & "_S")
                    Label_SK_Old = KC.Item("BMWMESS_" & cmd.ID & "_SK")
                    Label_EK_Old = KC.Item("BMWMESS_" & cmd.ID & "_EK")
                    Label_E_Old = KC.Item("BMWMESS_" & cmd.ID & "_E")

            End Select


            '05.03.2024
            If Label_S_Long Is Nothing = False Then Label_S = Label_S_Long
            If Label_SK_Long Is Nothing = False Then Label_SK = Label_SK_Long
            If Label_EK_Long Is Nothing = False Then Label_EK = Label_EK_Long
            If Label_E_Long Is Nothing = False Then Label_E = Label_E_Long

            ' Later assignments win, so each label takes its old/MAPPEN value first, then short,
            ' then long. For example, when labels exist for both the short and the long name, the
            ' short one is returned unless an old or MAPPEN label was also found.
            If Label_S_Short Is Nothing = False Then Label_S = Label_S_Short
            If Label_SK_Short Is Nothing = False Then Label_SK = Label_SK_Short
            If Label_EK_Short Is Nothing = False Then Label_EK = Label_EK_Short
            If Label_E_Short Is Nothing = False Then Label_E = Label_E_Short

            If Label_S_Old Is Nothing = False Then Label_S = Label_S_Old
            If Label_SK_Old Is Nothing = False Then Label_SK = Label_SK_Old
            If Label_EK_Old Is Nothing = False Then Label_EK = Label_EK_Old
            If Label_E_Old Is Nothing = False Then Label_E = Label_E_Old

            ' The test checks the ByRef values themselves, not only what was found in this call.
            If Label_S Is Nothing = False AndAlso
                Label_SK Is Nothing = False AndAlso
                Label_EK Is Nothing = False AndAlso
                Label_E Is Nothing = False Then
                Ret = True
            End If

        Catch ex As Exception
            ' The function then returns False, and any outputs already assigned before the failure
            ' keep their new values.
            MessageBox.Show(ex.Message, "Module_ReadFromPPShortOrLong - GetLabels()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return Ret

    End Function


    ''' <summary>
    ''' Returns a flag if the requested dimension for the requested reading case is marked and present in the PP
    ''' </summary>
    ''' <param name="IXVIVANMessFeature">IXVIVANMessFeature for which the informaiton shall be returned</param>
    ''' <param name="cmd">Command</param>
    ''' <param name="ReadCase">Read Case</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AreRequestedDimensionPresenntAndMarked(ByVal IXVIVANMessFeature As IXVIVANMessElement,
                                                           ByVal cmd As PCDLRN.Command,
                                                           ByVal ReadCase As ENUM_READ_CASE,
                                                           Optional ByVal VM_Feature As ViewModel.ViewModel_Feature = Nothing) As Boolean

        ' Its only lasting effect on the caller is the IsPresentInPPWithOldName flag on
        ' VM_Feature, when one is passed.
        Dim Ret As Boolean = False

        Try

            ' NummerischeDaten(0) is read before the null check below. A null feature or an empty
            ' list therefore throws here, is caught, and no flag is touched.
            Dim Axis() As Char = IXVIVANMessFeature.NummerischeDaten(0).AttributZuMesselement.Trim.ToCharArray
            For i As Integer = 0 To Axis.Length - 1
                Dim axe As Char = Axis(i)
            Next

            Dim KC As PCDLRN.Commands = cmd.Parent


            If IXVIVANMessFeature Is Nothing = False AndAlso
                IXVIVANMessFeature?.Adresse Is Nothing = False Then

                ' The flag is reset first, so it is True exactly when a command with the
                ' FinalNameOld ID exists in the collection.
                If VM_Feature Is Nothing = False Then
                    VM_Feature.IsPresentInPPWithOldName = False
                End If

                ' suche nach Short Version - dann nach Long Version - dann nach Old Version
                Dim Cmd_ShortVersion As PCDLRN.Command = KC.Item(IXVIVANMessFeature?.Adresse.FinalNameShort)
                Dim Cmd_LongVersion As PCDLRN.Command = KC.Item(IXVIVANMessFeature?.Adresse.FinalNameLong)

                If KC.Item(IXVIVANMessFeature?.Adresse.FinalNameOld) Is Nothing = False Then
                    If VM_Feature Is Nothing = False Then VM_Feature.IsPresentInPPWithOldName = True
                End If


            End If

            Select Case ReadCase

                Case ENUM_READ_CASE.IST


                    Dim RegExIXVIVANMessFeatureOld As MatchCollection = Nothing
                    RegExIXVIVANMessFeatureOld = m_regexNORDEVIKMessFeatureOld.Matches(IXVIVANMessFeature.Adresse.FinalNameLong)

                    If RegExIXVIVANMessFeatureOld.Count = 1 Then

                        Dim curMatch As System.Text.RegularExpressions.Match = RegExIXVIVANMessFeatureOld.Item(0)
                        If curMatch.Index = 0 Then

                            Dim ID As String = curMatch.Value
                            Dim Feature_old As Command = KC.Item(ID)

                        End If

                    End If

                Case ENUM_READ_CASE.MAPPEN

                    If String.IsNullOrEmpty(cmd.ID) = False Then
                    End If

            End Select

        Catch ex As Exception
            ' Exceptions from the element's data or the regex lookup end up here.
            MessageBox.Show(ex.Message, "Module_ReadFromPPShortOrLong - AreRequestedDimensionPresenntAndMarked()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return Ret

    End Function


    ''' <summary>
    ''' Returns a Feature for the submitted cmd
    ''' </summary>
    ''' <param name="IXVIVANMessFeature">IXVIVANMessFeature</param>
    ''' <param name="cmd">Command</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFeature(ByVal IXVIVANMessFeature As IXVIVANMessElement,
                               ByVal cmd As PCDLRN.Command,
                              ByVal ReadCase As ENUM_READ_CASE,
                              Optional ByVal VM_Feature As ViewModel.ViewModel_Feature = Nothing) As PCDLRN.Command

        ' Stays Nothing when no variant and no read-case fallback matches.
        Dim Ret As PCDLRN.Command = Nothing

        Try

            Dim KC As PCDLRN.Commands = cmd.Parent

            If IXVIVANMessFeature Is Nothing = False AndAlso
                IXVIVANMessFeature?.Adresse Is Nothing = False Then

                ' Reset here so the flag is True only when the old-name lookup is the one that
                ' supplied the result.
                If VM_Feature Is Nothing = False Then
                    VM_Feature.IsPresentInPPWithOldName = False
                End If

                ' suche nach Short Version - dann nach Long Version - dann nach Old Version
                Dim cmd_tmp As PCDLRN.Command = KC.Item(IXVIVANMessFeature?.Adresse.FinalNameShort)

                ' First hit wins, in the order short, long, old. GoTo OneDone skips the read-case
                ' fallbacks below.
                If cmd_tmp Is Nothing = False Then Ret = cmd_tmp : GoTo OneDone

                cmd_tmp = KC.Item(IXVIVANMessFeature?.Adresse.FinalNameLong)

                If cmd_tmp Is Nothing = False Then Ret = cmd_tmp : GoTo OneDone

                ' The old name is tried only after short and long both failed, which is what makes
                ' the flag mean "found only under the old name".
                cmd_tmp = KC.Item(IXVIVANMessFeature?.Adresse.FinalNameOld)

                If cmd_tmp Is Nothing = False Then
                    If VM_Feature Is Nothing = False Then
                        VM_Feature.IsPresentInPPWithOldName = True
                    End If
                    Ret = cmd_tmp
                    GoTo OneDone
                End If

            End If

            ' Reached only when no name variant matched, or when the feature or its Adresse is
            ' null.
            Select Case ReadCase

                Case ENUM_READ_CASE.IST

                    Dim RegExIXVIVANMessFeatureOld As MatchCollection = Nothing
                    ' In IST a null feature or Adresse throws here. The catch then returns
                    ' Nothing.
                    RegExIXVIVANMessFeatureOld = m_regexNORDEVIKMessFeatureOld.Matches(IXVIVANMessFeature.Adresse.FinalNameLong)

                    ' The matched text is used as a command ID only when there is exactly one
                    ' match and it starts at position 0. Two matches, or a single match later in
                    ' the name, give no fallback.
                    If RegExIXVIVANMessFeatureOld.Count = 1 Then

                        Dim curMatch As System.Text.RegularExpressions.Match = RegExIXVIVANMessFeatureOld.Item(0)
                        If curMatch.Index = 0 Then

                            Dim ID As String = curMatch.Value
                            Dim Feature_old As Command = KC.Item(ID)
                            If Feature_old Is Nothing = False Then
                                Ret = Feature_old
                            End If

                        End If

                    End If

                Case ENUM_READ_CASE.MAPPEN

                    ' MAPPEN returns cmd itself whenever it has a non-empty ID, without comparing
                    ' it to the feature's names.
                    If String.IsNullOrEmpty(cmd.ID) = False Then
                        Ret = cmd
                        GoTo OneDone
                    End If

            End Select


        Catch ex As Exception
            ' Ret keeps any value set before the exception, since control falls through to
            ' OneDone.
            MessageBox.Show(ex.Message, "Module_ReadFromPPShortOrLong - GetFeature()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

OneDone:

        Return Ret

    End Function


    ''' <summary>
    ''' Returns the correct groupcmd
    ''' </summary>
    ''' <param name="VM_Feature">ViewModel_Feature</param>
    ''' <param name="cmds">Commands</param>
    ''' <param name="ReadCase">ReadCase</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGroupCmd(ByVal VM_Feature As ViewModel.ViewModel_Feature,
                                ByVal cmds As PCDLRN.Commands,
                                ByVal ReadCase As ENUM_READ_CASE) As PCDLRN.Command

        Dim Ret As PCDLRN.Command = Nothing

        Try

            ' VM_Feature, its IXVIVANMessFeature and its Adresse must be non-null, otherwise the
            ' exception is caught and Nothing returned.
            Dim IXVIVANMessFeature As IXVIVANMessElement = VM_Feature.IXVIVANMessFeature

            ' Group IDs are the name plus "_GROUP", with no prefix, for example X1 gives X1_GROUP.
            ' The short name is tried before the long one, and there is no old-name variant here.
            Dim cmd As PCDLRN.Command = cmds.Item(IXVIVANMessFeature.Adresse.FinalNameShort & "_GROUP")

            If cmd Is Nothing = False Then Ret = cmd : GoTo OneDone

            cmd = cmds.Item(IXVIVANMessFeature.Adresse.FinalNameLong & "_GROUP")

            If cmd Is Nothing = False Then Ret = cmd : GoTo OneDone

            Select Case ReadCase

                Case ENUM_READ_CASE.MAPPEN

                    ' The MAPPEN fallback takes the ID of the command already bound to the view
                    ' model, for example PCDCmd.ID "PNT5" looks up "PNT5_GROUP".
                    If VM_Feature.PCDCmd Is Nothing = False AndAlso
                        String.IsNullOrEmpty(VM_Feature.PCDCmd.ID) = False Then
                        cmd = cmds.Item(VM_Feature.PCDCmd.ID & "_GROUP")
                        If cmd Is Nothing = False Then
                            Ret = cmd
                        End If
                    End If

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ReadFromPPShortOrLong - GetGroupCmd()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

OneDone:

        Return Ret

    End Function


    ''' <summary>
    ''' Returns the first command which is a valid PASSPOINT-Dimension
    ''' </summary>
    ''' <param name="IXVIVANMessFeature">IXVIVANMessElement</param>
    ''' <param name="cmd">Command</param>
    ''' <param name="Label_SK">Label_SK-Command</param>
    ''' <param name="Label_EK">Label_EK-Command</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDimension(ByVal IXVIVANMessFeature As IXVIVANMessElement,
                                 ByVal cmd As PCDLRN.Command,
                                 ByVal Label_SK As PCDLRN.Command,
                                 ByVal Label_EK As PCDLRN.Command) As PCDLRN.Command

        ' Stays Nothing if no start-location dimension lies after the SK label up to the EK label.
        Dim Ret As PCDLRN.Command = Nothing

        Try

            ' The walk starts at the command whose ID equals Label_SK.ID, whatever command was
            ' passed in. Both labels must be non-null, otherwise the exception is caught.
            cmd = cmd.Parent.Item(Label_SK.ID)

            ' Next is called before each test, so the SK label itself is never examined. When Next
            ' lands on the EK label, that label is tested once and then the loop condition ends
            ' the walk.
            Do While (String.Equals(cmd.ID, Label_EK.ID) = False)

                ' A False result from Next ends the walk, so the search also stops at the end of
                ' the list when the EK label is never reached.
                If cmd.Next() = False Then Exit Do

                If cmd.IsDimension = True Then

                    ' Only DIMENSION_START_LOCATION is returned, and every other dimension type is
                    ' skipped. For a sequence SK, end-location dimension, start-location
                    ' dimension, EK, the second dimension is returned.
                    Select Case cmd.Type

                        Case OBTYPE.DIMENSION_START_LOCATION

                            Ret = cmd
                            GoTo OneDone

                    End Select

                End If

            Loop


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_ReadFromPPShortOrLong - GetDimension()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

OneDone:

        Return Ret

    End Function

End Module
