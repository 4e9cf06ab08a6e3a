' Collects the parts of one PCDLRN location dimension: the start command, the per-axis commands
' that follow it, and their plus and minus tolerances. The shared Process_DimensionCommand is fed
' commands in program order. The start command creates a new instance through its ByRef argument,
' and each later axis command stores itself and its tolerances into that instance. Only the
' tolerance doubles are serialized; every command reference, the UID, Feat1 and the flags are
' NonSerialized and come back empty after deserialization. Get_NominalsInDimensionCoordinates uses
' the stored UID to find the live command again and transforms a point with the current alignment.
Imports System.Windows

<Serializable()> Public Class LocationDimensionClass
    ''' <summary>
    ''' Leaves Cmd and Uid as Nothing, so Get_NominalsInDimensionCoordinates fails and returns
    ''' Nothing until both are set.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Builds an instance from a stored UID without a live command; Cmd must be assigned before
    ''' Get_NominalsInDimensionCoordinates can find the command again.
    ''' </summary>
    Sub New(ByVal Uid As UID, ByVal RefID As String)
        _Uid = Uid
        _Feat1 = RefID
    End Sub

    Sub New(ByVal _Command As PCDLRN.Command, ByVal RefID As String)
        Dim LocUID As New UID
        ' _Cmd must be set before the next line, which reads the command back through the Cmd
        ' property.
        _Cmd = _Command
        ' Copies the command's unique ID into LocUID so the command can later be located again
        ' with FindByUniqueID.
        Cmd.GetUniqueID(LocUID.Hi, LocUID.Lo)
        _Uid = LocUID
        _Feat1 = RefID
    End Sub
    ' Local variable(s) to hold property value(s)
    <NonSerialized()>
    Private _Cmd As PCDLRN.Command

    Public Property Cmd() As PCDLRN.Command
        Get
            Return _Cmd
        End Get
        Set(ByVal Value As PCDLRN.Command)
            _Cmd = Value
        End Set
    End Property
    <NonSerialized()>
    Private _ID As String

    ''' <summary>
    ''' Returns the ID of the start command, or an empty string when no start command is attached,
    ''' as after deserialization or with the UID constructor.
    ''' </summary>
    Public ReadOnly Property ID() As String
        Get
            If DIMENSION_START_LOCATION Is Nothing = False Then
                Return DIMENSION_START_LOCATION.ID
            End If
            Return String.Empty
        End Get
    End Property

    <NonSerialized()>
    Private _IsNeedsUpdate As Boolean
    ''' <summary>
    ''' Caller-owned flag that nothing else in this class reads or writes; being NonSerialized, it
    ''' comes back False after deserialization.
    ''' </summary>
    Public Property IsNeedsUpdate() As Boolean
        Get
            Return _IsNeedsUpdate
        End Get
        Set(ByVal Value As Boolean)
            _IsNeedsUpdate = Value
        End Set
    End Property

    <NonSerialized()>
    Private _IsWrittenWithFeature As Boolean
    Public Property IsWrittenWithFeature() As Boolean
        Get
            Return _IsWrittenWithFeature
        End Get
        Set(ByVal Value As Boolean)
            _IsWrittenWithFeature = Value
        End Set
    End Property

    <NonSerialized()>
    Private _FeatCommand1 As PCDLRN.Command
    Public Property FeatCommand1() As PCDLRN.Command
        Get
            Return _FeatCommand1
        End Get
        Set(ByVal Value As PCDLRN.Command)
            _FeatCommand1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Identity used to find the command again; it is NonSerialized, so a deserialized instance has
    ''' Uid Nothing and needs a new one before lookups.
    ''' </summary>
    <NonSerialized()>
    Private _Uid As UID
    Public Property Uid() As UID
        Get
            Return _Uid
        End Get
        Set(ByVal Value As UID)
            _Uid = Value
        End Set
    End Property

    ''' <summary>
    ''' Per-axis command references, each set by the matching case of Process_DimensionCommand.
    ''' </summary>
    <NonSerialized()>
    Protected _DIMENSION_X_LOCATION As PCDLRN.DimensionCmd

    Public Property DIMENSION_X_LOCATION() As PCDLRN.DimensionCmd
        Get
            Return _DIMENSION_X_LOCATION
        End Get
        Set(ByVal Value As PCDLRN.DimensionCmd)
            _DIMENSION_X_LOCATION = Value
        End Set
    End Property
    <NonSerialized()>
    Protected _DIMENSION_Y_LOCATION As PCDLRN.DimensionCmd

    Public Property DIMENSION_Y_LOCATION() As PCDLRN.DimensionCmd
        Get
            Return _DIMENSION_Y_LOCATION
        End Get
        Set(ByVal Value As PCDLRN.DimensionCmd)
            _DIMENSION_Y_LOCATION = Value
        End Set
    End Property
    <NonSerialized()>
    Protected _DIMENSION_Z_LOCATION As PCDLRN.DimensionCmd

    Public Property DIMENSION_Z_LOCATION() As PCDLRN.DimensionCmd
        Get
            Return _DIMENSION_Z_LOCATION
        End Get
        Set(ByVal Value As PCDLRN.DimensionCmd)
            _DIMENSION_Z_LOCATION = Value
        End Set
    End Property
    <NonSerialized()>
    Protected _DIMENSION_T_LOCATION As PCDLRN.DimensionCmd

    Public Property DIMENSION_T_LOCATION() As PCDLRN.DimensionCmd
        Get
            Return _DIMENSION_T_LOCATION
        End Get
        Set(ByVal Value As PCDLRN.DimensionCmd)
            _DIMENSION_T_LOCATION = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled by RT commands; T commands are kept in DIMENSION_T_LOCATION but write the same RT
    ''' tolerance fields.
    ''' </summary>
    <NonSerialized()>
    Protected _DIMENSION_RT_LOCATION As PCDLRN.DimensionCmd

    Public Property DIMENSION_RT_LOCATION() As PCDLRN.DimensionCmd
        Get
            Return _DIMENSION_RT_LOCATION
        End Get
        Set(ByVal Value As PCDLRN.DimensionCmd)
            _DIMENSION_RT_LOCATION = Value
        End Set
    End Property
    <NonSerialized()>
    Protected _DIMENSION_D_LOCATION As PCDLRN.DimensionCmd

    Public Property DIMENSION_D_LOCATION() As PCDLRN.DimensionCmd
        Get
            Return _DIMENSION_D_LOCATION
        End Get
        Set(ByVal Value As PCDLRN.DimensionCmd)
            _DIMENSION_D_LOCATION = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled by DIMENSION_PD_LOCATION commands, together with the L tolerances.
    ''' </summary>
    <NonSerialized()>
    Protected _DIMENSION_L_LOCATION As PCDLRN.DimensionCmd

    Public Property DIMENSION_L_LOCATION() As PCDLRN.DimensionCmd
        Get
            Return _DIMENSION_L_LOCATION
        End Get
        Set(ByVal Value As PCDLRN.DimensionCmd)
            _DIMENSION_L_LOCATION = Value
        End Set
    End Property
    <NonSerialized()>
    Protected _DIMENSION_A_LOCATION As PCDLRN.DimensionCmd

    Public Property DIMENSION_A_LOCATION() As PCDLRN.DimensionCmd
        Get
            Return _DIMENSION_A_LOCATION
        End Get
        Set(ByVal Value As PCDLRN.DimensionCmd)
            _DIMENSION_A_LOCATION = Value
        End Set
    End Property
    <NonSerialized()>
    Protected _DIMENSION_START_LOCATION As PCDLRN.DimensionCmd

    Public Property DIMENSION_START_LOCATION() As PCDLRN.DimensionCmd
        Get
            Return _DIMENSION_START_LOCATION
        End Get
        Set(ByVal Value As PCDLRN.DimensionCmd)
            _DIMENSION_START_LOCATION = Value
        End Set
    End Property

    ''' <summary>
    ''' Reference feature name taken from the start command; LocationDimensionsClass.FindBy_Feat1
    ''' looks dimensions up by this value.
    ''' </summary>
    <NonSerialized()>
    Private _Feat1 As String

    Public Property Feat1() As String
        Get
            Return _Feat1
        End Get
        Set(ByVal Value As String)
            _Feat1 = Value
        End Set
    End Property

    ''' <summary>
    ''' The tolerance doubles are the only serialized fields of the class. Each *_UpTol holds the
    ''' command's Plus value and each *_LoTol the negated Minus value, so Plus 0.05 and Minus 0.02
    ''' give UpTol 0.05 and LoTol -0.02.
    ''' </summary>
    Private _X_UpTol As Double

    Public Property X_UpTol() As Double
        Get
            Return _X_UpTol
        End Get
        Set(ByVal Value As Double)
            _X_UpTol = Value
        End Set
    End Property

    Private _X_LoTol As Double

    Public Property X_LoTol() As Double
        Get
            Return _X_LoTol
        End Get
        Set(ByVal Value As Double)
            _X_LoTol = Value
        End Set
    End Property

    Private _Y_UpTol As Double

    Public Property Y_UpTol() As Double
        Get
            Return _Y_UpTol
        End Get
        Set(ByVal Value As Double)
            _Y_UpTol = Value
        End Set
    End Property

    Private _Y_LoTol As Double

    Public Property Y_LoTol() As Double
        Get
            Return _Y_LoTol
        End Get
        Set(ByVal Value As Double)
            _Y_LoTol = Value
        End Set
    End Property

    Private _Z_UpTol As Double

    Public Property Z_UpTol() As Double
        Get
            Return _Z_UpTol
        End Get
        Set(ByVal Value As Double)
            _Z_UpTol = Value
        End Set
    End Property

    Private _Z_LoTol As Double

    Public Property Z_LoTol() As Double
        Get
            Return _Z_LoTol
        End Get
        Set(ByVal Value As Double)
            _Z_LoTol = Value
        End Set
    End Property

    Private _RT_UpTol As Double

    Public Property RT_UpTol() As Double
        Get
            Return _RT_UpTol
        End Get
        Set(ByVal Value As Double)
            _RT_UpTol = Value
        End Set
    End Property

    Private _RT_LoTol As Double

    Public Property RT_LoTol() As Double
        Get
            Return _RT_LoTol
        End Get
        Set(ByVal Value As Double)
            _RT_LoTol = Value
        End Set
    End Property

    Private _D_UpTol As Double

    Public Property D_UpTol() As Double
        Get
            Return _D_UpTol
        End Get
        Set(ByVal Value As Double)
            _D_UpTol = Value
        End Set
    End Property

    Private _D_LoTol As Double

    Public Property D_LoTol() As Double
        Get
            Return _D_LoTol
        End Get
        Set(ByVal Value As Double)
            _D_LoTol = Value
        End Set
    End Property

    Private _L_UpTol As Double

    Public Property L_UpTol() As Double
        Get
            Return _L_UpTol
        End Get
        Set(ByVal Value As Double)
            _L_UpTol = Value
        End Set
    End Property

    Private _L_LoTol As Double

    Public Property L_LoTol() As Double
        Get
            Return _L_LoTol
        End Get
        Set(ByVal Value As Double)
            _L_LoTol = Value
        End Set
    End Property
    ''' <summary>
    ''' Routes one command into a dimension being assembled. A start command replaces
    ''' CM_DimensionCmd with a new instance, and each later axis command writes into whatever
    ''' instance the caller passes back in. Callers must therefore keep the ByRef variable between
    ''' calls and feed commands in program order. The result is False on every path.
    ''' </summary>
    Overloads Shared Function Process_DimensionCommand(ByVal cmd As PCDLRN.Command, ByRef CM_DimensionCmd As LocationDimensionClass, ByRef IsDimensionInProcess As Boolean) As Boolean
        Process_DimensionCommand = False
        Try
            ' Command types not listed here fall through and change nothing.
            Select Case cmd.Type
                Case PCDLRN.OBTYPE.DIMENSION_START_LOCATION

                    ' IsDimensionInProcess is only ever set to True in this method; clearing it is
                    ' left to the caller.
                    IsDimensionInProcess = True
                    Dim dimcmd As PCDLRN.DimensionCmd = cmd.DimensionCommand
                    ' The ByRef assignment hands the new instance back to the caller, dropping any
                    ' previous one.
                    CM_DimensionCmd = New LocationDimensionClass(cmd, dimcmd.Feat1)
                    CM_DimensionCmd.DIMENSION_START_LOCATION = dimcmd
                Case PCDLRN.OBTYPE.DIMENSION_X_LOCATION
                    ' Axis cases expect CM_DimensionCmd to exist already. If no start command came
                    ' first, it is Nothing, the access throws, and the Catch below reports it.
                    Dim dimcmd As PCDLRN.DimensionCmd = cmd.DimensionCommand
                    CM_DimensionCmd.X_UpTol = dimcmd.Plus
                    CM_DimensionCmd.X_LoTol = -dimcmd.Minus
                    CM_DimensionCmd.DIMENSION_X_LOCATION = dimcmd

                Case PCDLRN.OBTYPE.DIMENSION_Y_LOCATION
                    Dim dimcmd As PCDLRN.DimensionCmd = cmd.DimensionCommand
                    CM_DimensionCmd.Y_UpTol = dimcmd.Plus
                    CM_DimensionCmd.Y_LoTol = -dimcmd.Minus
                    CM_DimensionCmd.DIMENSION_Y_LOCATION = dimcmd

                Case PCDLRN.OBTYPE.DIMENSION_Z_LOCATION
                    Dim dimcmd As PCDLRN.DimensionCmd = cmd.DimensionCommand
                    CM_DimensionCmd.Z_UpTol = dimcmd.Plus
                    CM_DimensionCmd.Z_LoTol = -dimcmd.Minus
                    CM_DimensionCmd.DIMENSION_Z_LOCATION = dimcmd

                Case PCDLRN.OBTYPE.DIMENSION_T_LOCATION
                    Dim dimcmd As PCDLRN.DimensionCmd = cmd.DimensionCommand
                    ' T and RT both write RT_UpTol and RT_LoTol, so when both appear the
                    ' tolerances of the later one remain.
                    CM_DimensionCmd.RT_UpTol = dimcmd.Plus
                    CM_DimensionCmd.RT_LoTol = -dimcmd.Minus
                    CM_DimensionCmd.DIMENSION_T_LOCATION = dimcmd

                Case PCDLRN.OBTYPE.DIMENSION_RT_LOCATION
                    Dim dimcmd As PCDLRN.DimensionCmd = cmd.DimensionCommand
                    CM_DimensionCmd.RT_UpTol = dimcmd.Plus
                    CM_DimensionCmd.RT_LoTol = -dimcmd.Minus
                    CM_DimensionCmd.DIMENSION_RT_LOCATION = dimcmd

                Case PCDLRN.OBTYPE.DIMENSION_D_LOCATION
                    Dim dimcmd As PCDLRN.DimensionCmd = cmd.DimensionCommand
                    CM_DimensionCmd.D_UpTol = dimcmd.Plus
                    CM_DimensionCmd.D_LoTol = -dimcmd.Minus
                    CM_DimensionCmd.DIMENSION_D_LOCATION = dimcmd
                Case PCDLRN.OBTYPE.DIMENSION_PD_LOCATION
                    Dim dimcmd As PCDLRN.DimensionCmd = cmd.DimensionCommand
                    CM_DimensionCmd.L_UpTol = dimcmd.Plus
                    CM_DimensionCmd.L_LoTol = -dimcmd.Minus
                    CM_DimensionCmd.DIMENSION_L_LOCATION = dimcmd

            End Select
        Catch ex As Exception
            ' Errors are shown in a WPF message box and not rethrown; fields set before the
            ' failure stay set.
            Dim strMsg As String = ex.Message
            MessageBox.Show(strMsg, "LocationDimensionClass - Process_DimensionCommand()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return Process_DimensionCommand
    End Function 'Process_DimensionCommand

    ''' <summary>
    ''' Transforms X, Y, Z with the CAD-to-part matrix of the alignment that PCDLRN reports as
    ''' current once the insertion point sits after this dimension's command. Cmd must be set
    ''' beforehand to reach the command list. Any failure shows a message box and returns Nothing.
    ''' The insertion point is left after the command when the method returns.
    ''' </summary>
    Public Function Get_NominalsInDimensionCoordinates(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Common.Math.WAI.Point
        Dim Point As Common.Math.WAI.Point = Nothing
        Try
            Dim CMMcom As PCDLRN.Commands
            CMMcom = Cmd.Parent
            ' Replaces Cmd with the command found by the stored UID, so an outdated reference is
            ' refreshed from the live program.
            Me.Cmd = CMMcom.FindByUniqueID(Me.Uid.Hi, Me.Uid.Lo)
            ' Keep this before CurrentAlignment is read on the next lines, so the alignment is
            ' queried only after the insertion point has moved.
            CMMcom.InsertionPointAfter(Me.Cmd)
            Dim alignCmm As PCDLRN.Command
            alignCmm = CMMcom.CurrentAlignment

            Dim DmisMatrix As PCDLRN.DmisMatrix
            DmisMatrix = alignCmm.AlignmentCommand.CadToPartMatrix

            Dim Ptdata As PCDLRN.PointData
            ' Creates the point object through COM by its ProgID, since the matrix transform takes
            ' a PCDLRN.PointData instance.
            Ptdata = CreateObject("PCDLRN.PointData")
            Ptdata.x = X : Ptdata.y = Y : Ptdata.z = Z
            ' TransformDataForward works on Ptdata itself; the returned point is then built from
            ' the transformed object.
            DmisMatrix.TransformDataForward(Ptdata)
            Point = New Common.Math.WAI.Point(Ptdata)
        Catch ex As Exception
            Dim strMsg As String = ex.Message
            MessageBox.Show(strMsg, "LocationDimensionClass - Get_NominalsInDimensionCoordinates()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

        Return Point
    End Function


End Class
