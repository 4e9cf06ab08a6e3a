Imports GalraTix.IXVIVANMessData
Imports GalraTix.ViewModel
Imports Common.BasisKlassen
Imports Common.Math
Imports Common.PCDConnect
Imports Common.PCDInfo
Imports Common.ProcessIPDFile
Imports PCDLRN
Imports System.Windows

''' <summary>
''' Helpers that place the insertion point in the part program and assign a measuring arm to a
''' command. Every method catches its own exceptions and shows them in a message box instead of
''' passing them to the caller.
''' </summary>
Module Module_PublicMethods

#Region "PP-Handling"

    ''' <summary>
    ''' Dient dazu, dass man den InsertationPoint nach einen PP-Label bringt 
    ''' </summary>
    ''' <param name="sInsertAt"></param>
    ''' <param name="Cmds"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Move_InsertionPointToPPLabel(ByVal sInsertAt As String, ByRef Cmds As PCDLRN.Commands) As Boolean

        Dim gefunden As Boolean = False
        Try


            Dim cmd As PCDLRN.Command = Cmds.Item(sInsertAt)
            If Not cmd Is Nothing Then
                ' Stepping back one command makes the insertion point land directly before the
                ' label rather than after it.
                cmd.Prev()
                Cmds.InsertionPointAfter(cmd)
                gefunden = True
            Else
                ' dadurch können auch Dateine bearbeitet werden, die von anderen geschrieben wurden
                cmd = Cmds.LastCommand
                Cmds.InsertionPointAfter(cmd)
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_PublicMethods - Move_InsertionPointToPPLabel()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return gefunden

    End Function

#End Region

    ''' <summary>
    ''' The function get the arms assignement according to the x-Vector
    ''' </summary>
    ''' <param name="Vekt">Vector which points into the direction of the measuring arm</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Get_ArmAssignment(ByVal Vekt As Common.Math.WAI.Point) As ENUM_ARMASSIGNMENT

        ' ARM1 is the default result, and it is also returned if an exception occurs.
        Dim Ret As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.ARM1
        Try

            ' Only the Y component decides the arm; X and Z are ignored. Y = 0.0 gives ARM1, and
            ' any positive Y, such as 0.001, gives ARM2.
            If Vekt.Y <= 0.0R Then
                Ret = ENUM_ARMASSIGNMENT.ARM1
            Else
                Ret = ENUM_ARMASSIGNMENT.ARM2
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_PublicMethods - Get_ArmAssignment()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return Ret

    End Function


    ''' <summary>
    ''' Assigns the Arm for the provided command according to the provided data
    ''' </summary>
    ''' <param name="curCmd">Provided command</param>
    ''' <param name="ArmAssignment">Enum which declares the assignment of the arm</param>
    ''' <param name="IsArmAssignmentUnconditioned">ctrue, if the assiginemnet shall be done without condtions</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Sub_AssignArm(ByRef curCmd As Command,
                                  ByVal ArmAssignment As ENUM_ARMASSIGNMENT,
                                  Optional ByVal IsArmAssignmentUnconditioned As Boolean = False) As Boolean

        Dim Ret As Boolean = False

        Try

            ' Both part program variables below come from curCmd.Parent.Parent, so setting
            ' CurrentArm acts on the program that owns curCmd.
            Dim master_pp As PartProgram = curCmd.Parent.Parent
            Dim curArm As Integer = master_pp.CurrentArm       ' curarm

            Dim slave_pp As PartProgram = curCmd.Parent.Parent

            Dim isInConsistent As Boolean = False
            ' The integer CurrentArm is compared with the enum's numeric value, so this check only
            ' holds when ARM1 and ARM2 equal the arm numbers 1 and 2.
            If curArm <> ArmAssignment Then
                isInConsistent = True
            End If

            Select Case ArmAssignment

                Case ViewModel.ENUM_ARMASSIGNMENT.ARM1

                    If isInConsistent = True Then slave_pp.CurrentArm = 1
                    curCmd.SetMasterArm()


                Case ViewModel.ENUM_ARMASSIGNMENT.ARM2

                    ' ToggleMasterSlaveMode flips the mode, so it is only called while not
                    ' connected. Calling it while connected would switch the second arm off again.
                    If master_pp.ConnectedToSlave = False Then master_pp.ToggleMasterSlaveMode()
                    If isInConsistent = True Then slave_pp.CurrentArm = 2
                    curCmd.SetSlaveArm()


                Case ViewModel.ENUM_ARMASSIGNMENT.BOTHARMS

                    If master_pp.ConnectedToSlave = False Then master_pp.ToggleMasterSlaveMode()
                    curCmd.SetBothArms()

            End Select

            ' The command is redrawn so the edit window shows the new arm assignment.
            curCmd.ReDraw()
            ' This is True whenever no exception occurred. An enum value not handled above still
            ' reaches this line.
            Ret = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Module_PublicMethods - Sub_AssignArm()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return Ret

    End Function

End Module
