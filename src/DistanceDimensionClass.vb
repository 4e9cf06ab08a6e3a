' Wraps one PCDLRN distance dimension, 2D or 3D, for the program. Process_DimensionCommand filters
' commands by type and builds an instance from a matching command. The instance copies the
' command's three feature names and records its unique ID. Get_NominalsInDimensionCoordinates
' later uses that ID to find the command again in its parent list and maps a point through the
' current alignment's CAD-to-part matrix. Only the tolerance pairs survive serialization; the
' command handles, UID and feature names must be set again after loading.
Imports System.Windows
Imports Common.Math.WAI
Imports PCDLRN
<Serializable()> Public Class DistanceDimensionClass
    ''' <summary>
    ''' Dimension interface of the wrapped command, set only by the command-based constructor or the
    ''' property; ID returns an empty string while it is Nothing.
    ''' </summary>
    <NonSerialized()> Protected _DIMENSION_2D3D_DISTANCE As DimensionCmd

    <NonSerialized()> Private _FeatCommand1 As PCDLRN.Command
    <NonSerialized()> Private _FeatCommand2 As PCDLRN.Command
    <NonSerialized()> Private _FeatCommand3 As PCDLRN.Command

    ''' <summary>
    ''' Feature names as reported by the dimension command; DistanceDimensionsClass.FindBy_Feat1
    ''' matches on the first one.
    ''' </summary>
    <NonSerialized()> Private _Feat1 As String
    <NonSerialized()> Private _Feat2 As String
    <NonSerialized()> Private _Feat3 As String

    ''' <summary>
    ''' The upper and lower tolerance pairs are the only instance fields without NonSerialized, so
    ''' binary serialization keeps just these; command handles, UID and names have to be assigned
    ''' again afterwards.
    ''' </summary>
    Private _X_UpTol As Double
    Private _X_LoTol As Double
    Private _Y_UpTol As Double
    Private _Y_LoTol As Double
    Private _Z_UpTol As Double
    Private _Z_LoTol As Double
    Private _RT_UpTol As Double
    Private _RT_LoTol As Double
    Private _D_UpTol As Double
    Private _D_LoTol As Double
    Private _L_UpTol As Double
    Private _L_LoTol As Double


    Public Sub New()

    End Sub
    ''' <summary>
    ''' Parameters come as Feat1, Feat3, Feat2, so positional callers must pass the third feature
    ''' before the second. Cmd and DIMENSION_2D3D_DISTANCE stay Nothing here, so ID is empty and
    ''' Get_NominalsInDimensionCoordinates returns Nothing until Cmd is set.
    ''' </summary>
    Public Sub New(Uid As UID, sFeat1 As String, sFeat3 As String, sFeat2 As String)
        Try
            _Uid = Uid
            Me._Feat1 = sFeat1
            Me._Feat2 = sFeat2
            Me._Feat3 = sFeat3
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DistanceDimensionClass - Sub New()", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Any exception is shown in a message box and swallowed, which can leave a partly filled
    ''' object, such as a UID without a dimension command.
    ''' </summary>
    Public Sub New(_Command As PCDLRN.Command, sFeat1 As String, sFeat3 As String, sFeat2 As String)
        Try
            Dim Uid As UID = New UID
            _Cmd = _Command
            ' The command writes its ID into Hi and Lo; Get_NominalsInDimensionCoordinates later
            ' hands this pair to FindByUniqueID.
            _Cmd.GetUniqueID(Uid.Hi, Uid.Lo)
            _Uid = Uid

            Me._Feat1 = sFeat1
            Me._Feat2 = sFeat2
            Me._Feat3 = sFeat3
            _DIMENSION_2D3D_DISTANCE = _Command.DimensionCommand
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DistanceDimensionClass - Sub New()", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only CMD_DIMENSION_2DDISTANCE and CMD_DIMENSION_DISTANCE are handled; for any other type
    ''' both ByRef arguments are left untouched. The Boolean result is not changed from False here,
    ''' so callers read the outcome from IsDimensionInProcess and CM_DistanceDimension.
    ''' </summary>
    Public Overloads Shared Function Process_DimensionCommand(cmd As PCDLRN.Command, ByRef CM_DistanceDimension As DistanceDimensionClass, ByRef IsDimensionInProcess As Boolean) As Boolean
        Dim boelReturn As Boolean = False
        Try
            Select Case cmd.Type
                Case PCDLRN.OBTYPE.CMD_DIMENSION_2DDISTANCE, PCDLRN.OBTYPE.CMD_DIMENSION_DISTANCE
                    ' Set before the wrapper is built, so it stays True even if reading the
                    ' feature names or constructing the instance throws.
                    IsDimensionInProcess = True

                    With cmd.DimensionCommand
                        ' Named arguments keep each feature in its slot despite the constructor's
                        ' Feat1, Feat3, Feat2 parameter order.
                        CM_DistanceDimension = New DistanceDimensionClass(cmd, sFeat1:=.Feat1, sFeat2:=.Feat2, sFeat3:=.Feat3)
                    End With
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "LocationDimensionClass - Process_DimensionCommand()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return boelReturn
    End Function

#Region "##################################################################### Properties ##########################################################################"
    <NonSerialized()> Private _Cmd As PCDLRN.Command

    Public Property Cmd As PCDLRN.Command
        Get
            Return _Cmd
        End Get
        Set(value As PCDLRN.Command)
            _Cmd = value
        End Set
    End Property


    <NonSerialized()> Private _ID As String
    Public ReadOnly Property ID As String
        Get
            If DIMENSION_2D3D_DISTANCE IsNot Nothing Then
                Return DIMENSION_2D3D_DISTANCE.ID
            End If
            Return String.Empty
        End Get
    End Property

    <NonSerialized()> Private _IsNeedsUpdate As Boolean
    ''' <summary>
    ''' Oberfläche muss aktualisiert werden, z.B. nach SOL-Import
    ''' </summary>
    Public Property IsNeedsUpdate As Boolean
        Get
            Return _IsNeedsUpdate
        End Get
        Set(value As Boolean)
            _IsNeedsUpdate = value
        End Set
    End Property

    <NonSerialized()> Private _Uid As UID

    Public Property Uid As UID
        Get
            Return _Uid
        End Get
        Set(value As UID)
            _Uid = value
        End Set
    End Property

    Public Property DIMENSION_2D3D_DISTANCE As DimensionCmd
        Get
            Return _DIMENSION_2D3D_DISTANCE
        End Get
        Set(value As DimensionCmd)
            _DIMENSION_2D3D_DISTANCE = value
        End Set
    End Property

    Public Property FeatCommand1 As PCDLRN.Command
        Get
            Return Me._FeatCommand1
        End Get
        Set(value As PCDLRN.Command)
            Me._FeatCommand1 = value
        End Set
    End Property
    Public Property FeatCommand2 As PCDLRN.Command
        Get
            Return Me._FeatCommand2
        End Get
        Set(value As PCDLRN.Command)
            Me._FeatCommand2 = value
        End Set
    End Property
    Public Property FeatCommand3 As PCDLRN.Command
        Get
            Return Me._FeatCommand3
        End Get
        Set(value As PCDLRN.Command)
            Me._FeatCommand3 = value
        End Set
    End Property

    Public Property Feat1 As String
        Get
            Return _Feat1
        End Get
        Set(value As String)
            _Feat1 = value
        End Set
    End Property

    Public Property Feat2 As String
        Get
            Return _Feat2
        End Get
        Set(value As String)
            _Feat2 = value
        End Set
    End Property

    Public Property Feat3 As String
        Get
            Return _Feat3
        End Get
        Set(value As String)
            _Feat3 = value
        End Set
    End Property

    Public Property X_UpTol As Double
        Get
            Return _X_UpTol
        End Get
        Set(value As Double)
            _X_UpTol = value
        End Set
    End Property

    Public Property X_LoTol As Double
        Get
            Return _X_LoTol
        End Get
        Set(value As Double)
            _X_LoTol = value
        End Set
    End Property

    Public Property Y_UpTol As Double
        Get
            Return _Y_UpTol
        End Get
        Set(value As Double)
            _Y_UpTol = value
        End Set
    End Property

    Public Property Y_LoTol As Double
        Get
            Return _Y_LoTol
        End Get
        Set(value As Double)
            _Y_LoTol = value
        End Set
    End Property

    Public Property Z_UpTol As Double
        Get
            Return _Z_UpTol
        End Get
        Set(value As Double)
            _Z_UpTol = value
        End Set
    End Property

    Public Property Z_LoTol As Double
        Get
            Return _Z_LoTol
        End Get
        Set(value As Double)
            _Z_LoTol = value
        End Set
    End Property

    Public Property RT_UpTol As Double
        Get
            Return _RT_UpTol
        End Get
        Set(value As Double)
            _RT_UpTol = value
        End Set
    End Property

    Public Property RT_LoTol As Double
        Get
            Return _RT_LoTol
        End Get
        Set(value As Double)
            _RT_LoTol = value
        End Set
    End Property

    Public Property D_UpTol As Double
        Get
            Return _D_UpTol
        End Get
        Set(value As Double)
            _D_UpTol = value
        End Set
    End Property

    Public Property D_LoTol As Double
        Get
            Return _D_LoTol
        End Get
        Set(value As Double)
            _D_LoTol = value
        End Set
    End Property

    Public Property L_UpTol As Double
        Get
            Return _L_UpTol
        End Get
        Set(value As Double)
            _L_UpTol = value
        End Set
    End Property


    Public Property L_LoTol As Double
        Get
            Return _L_LoTol
        End Get
        Set(value As Double)
            _L_LoTol = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Takes a point in CAD coordinates and returns it mapped through the current alignment's
    ''' CAD-to-part matrix. Returns Nothing when any step throws, for instance while Cmd is still
    ''' Nothing. Requires Cmd to sit in a command list that holds a command with the stored Uid.
    ''' </summary>
    Public Function Get_NominalsInDimensionCoordinates(X As Double, Y As Double, Z As Double) As Common.Math.WAI.Point
        Dim ReturnPt As Common.Math.WAI.Point = Nothing
        Try
            Dim Commands = CType(Cmd.Parent, PCDLRN.Commands)
            ' Re-resolves the command from the stored UID so a stale handle is replaced; the
            ' parent list is taken from the old Cmd first, so that handle must still answer
            ' Parent.
            Cmd = Commands.FindByUniqueID(Uid.Hi, Uid.Lo)
            ' Moves the insertion point to just after the dimension before CurrentAlignment is
            ' read; as a side effect, commands inserted later land there.
            Commands.InsertionPointAfter(Cmd)
            Dim km As PCDLRN.DmisMatrix = CType(Cmd.Parent, PCDLRN.Commands).CurrentAlignment.AlignmentCommand.CadToPartMatrix
            Dim ptCAD As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
            ptCAD.X = X
            ptCAD.Y = Y
            ptCAD.Z = Z
            ' The forward transform overwrites ptCAD's X, Y and Z in place, so the Point built
            ' next receives the transformed values, not the inputs.
            km.TransformDataForward(ptCAD, PCDLRN.ENUM_TRANSFORMATION_TYPES.VECTOR)
            ReturnPt = New Common.Math.WAI.Point(ptCAD)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "LocationDimensionClass - Get_NominalsInDimensionCoordinates()", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Return ReturnPt
    End Function

End Class
