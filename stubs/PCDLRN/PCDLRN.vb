' Stand-in for the PC-DMIS automation interface (PCDLRN): an in-memory part program. A Command is a
' cursor over the program's command list; what the caller puts into a command is kept and read back.
' There is no display and no machine: measured values are what was put in, else the nominal.
Imports System.Globalization
Imports System.Runtime.InteropServices

Namespace PCDLRN

    Public Interface IApplication
        Property Visible As Boolean
    End Interface

    Public Interface IPartProgram
        ReadOnly Property Commands As Commands
    End Interface

    Public Interface ICommands
        ReadOnly Property CurrentCommand As Command
    End Interface

    Public Interface ICommand
        Property ID As String
        ReadOnly Property IsComment As Boolean
        ReadOnly Property CommentCommand As Comment
        Function [Next]() As Boolean
        Sub ReDraw()
        Function GetToggleValue(f As ENUM_FIELD_TYPES, Optional i As Integer = 0) As Integer
        Sub SetToggleString(v As Integer, f As ENUM_FIELD_TYPES, Optional i As Integer = 0)
    End Interface

    Public Interface IComment
        Function GetLine(i As Integer) As String
    End Interface

    Public Interface IFeatCmd
        Function GetData(pd As PointData, t As FDATA_TYPES, ds As FDATA_DATASET, cs As FDATA_COORDSYS, alignId As String, plane As ENUM_PLANE_TYPE) As Boolean
        Sub PutData(pd As PointData, t As FDATA_TYPES, ds As FDATA_DATASET, cs As FDATA_COORDSYS, alignId As String, plane As ENUM_PLANE_TYPE)
    End Interface

    Public Class Application
        Implements IApplication
        Public Property ActivePartProgram As New PartProgram
        Public Property Visible As Boolean Implements IApplication.Visible
        Public Property StatusBar As String = ""

        Public Sub Maximize()
        End Sub
    End Class

    Public Class PartProgram
        Implements IPartProgram
        Public ReadOnly Property Commands As Commands Implements IPartProgram.Commands
        Public ReadOnly Property Name As String
        Public ReadOnly Property FullName As String
        Public Property CurrentArm As Integer = 1
        Public ReadOnly Property ConnectedToSlave As Boolean
        Public ReadOnly Property EditWindow As New EditWindow
        ' The active probe tip is a tactile tip; its diameter is PROBEDATA("TDIAM") (0 would be an
        ' optical (laser) sensor).
        Friend ReadOnly Property TipID As String = "T1A0B0"
        Public Property TipDiameter As Double = 2

        ' A new program has a name and a full path (a .PRG file in the temp folder) and starts with its
        ' start alignment, as the host's programs do.
        Public Sub New()
            Name = "PART1.PRG"
            FullName = IO.Path.Combine(IO.Path.GetTempPath(), Name)
            Commands = New Commands(Me)
            Commands.Add(OBTYPE.CMD_ALIGNMENT, True).ID = "STARTUP"
        End Sub

        Public Sub ToggleMasterSlaveMode()
            _ConnectedToSlave = Not _ConnectedToSlave
        End Sub

        Public Sub RefreshPart()
        End Sub
    End Class

    Public Class EditWindow
        Public Sub SelectCommand()
        End Sub
    End Class

    ' What one command of the program holds; Command objects point at it.
    Friend Class CommandData
        Public Type As OBTYPE
        Public ID As String = ""
        Public Uid As Integer
        Public Pos As Integer ' index it had when removed
        Public Arm As Integer ' 1 master, 2 slave, 3 both
        Public Marked As Boolean
        Public Owner As List(Of CommandData) ' the program's commands
        Public ReadOnly Texts As New Dictionary(Of String, String)
        Public ReadOnly Toggles As New Dictionary(Of String, Integer)
        Public ReadOnly Parts As New Dictionary(Of Type, Object)

        Public Function Text(f As Integer, i As Integer) As String
            Dim s As String = Nothing
            Return If(Texts.TryGetValue(f & "/" & i, s), s, "")
        End Function

        Public Sub SetText(f As Integer, i As Integer, s As String)
            Texts(f & "/" & i) = s
        End Sub

        ' The host carries a changed ID into the FIELD_ENT1 references of the program's commands.
        Public Sub SetID(value As String)
            Dim old = ID
            ID = If(value, "")
            If old = "" OrElse old = ID OrElse Owner Is Nothing Then Return
            For Each c In Owner
                For Each k In New List(Of String)(c.Texts.Keys)
                    If k.StartsWith(CInt(ENUM_FIELD_TYPES.FIELD_ENT1) & "/") AndAlso String.Equals(c.Texts(k), old, StringComparison.OrdinalIgnoreCase) Then c.Texts(k) = ID
                Next
            Next
        End Sub
    End Class

    Public Class Commands
        Implements ICommands
        Private Shared LastUid As Integer
        Private ReadOnly List As New List(Of CommandData)
        Private Ins As Integer ' index the next Add inserts at

        Public ReadOnly Property Parent As PartProgram

        Friend Sub New(p As PartProgram)
            Parent = p
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ' index: a command ID (case-insensitive) or a 1-based position.
        Default Public ReadOnly Property Item(index As Object) As Command
            Get
                If TypeOf index Is String Then
                    Dim s = CStr(index)
                    If s = "" Then Return Nothing
                    Return Wrap(List.Find(Function(d) String.Equals(d.ID, s, StringComparison.OrdinalIgnoreCase)))
                End If
                If index Is Nothing Then Return Nothing
                Dim n = CInt(index)
                Return If(n >= 1 AndAlso n <= List.Count, Wrap(List(n - 1)), Nothing)
            End Get
        End Property

        ' The host marks a command it adds for execution.
        Public Function Add(type As OBTYPE, autoPosition As Boolean) As Command
            Dim d As New CommandData With {.Type = type, .Uid = Threading.Interlocked.Increment(LastUid), .Marked = True, .Owner = List}
            Ins = Math.Min(Ins, List.Count)
            List.Insert(Ins, d)
            Ins += 1
            Return Wrap(d)
        End Function

        ' New commands go right after cmd; Nothing puts them at the start.
        Public Sub InsertionPointAfter(cmd As Command)
            Ins = If(cmd Is Nothing, 0, Place(cmd.D) + 1)
        End Sub

        Public ReadOnly Property CurrentCommand As Command Implements ICommands.CurrentCommand
            Get
                If List.Count = 0 Then Return Nothing
                Return Wrap(List(Math.Max(Math.Min(Ins, List.Count) - 1, 0)))
            End Get
        End Property

        Public ReadOnly Property LastCommand As Command
            Get
                Return If(List.Count = 0, Nothing, Wrap(List(List.Count - 1)))
            End Get
        End Property

        ' The last alignment before the insertion point.
        Public ReadOnly Property CurrentAlignment As Command
            Get
                For i = Math.Min(Ins, List.Count) - 1 To 0 Step -1
                    If List(i).Type = OBTYPE.CMD_ALIGNMENT Then Return Wrap(List(i))
                Next
                Return Nothing
            End Get
        End Property

        ' The last command of type t at or before d.
        Friend Function LastOf(t As OBTYPE, d As CommandData) As CommandData
            For i = Place(d) To 0 Step -1
                If List(i).Type = t Then Return List(i)
            Next
            Return Nothing
        End Function

        Public Function FindByUniqueID(hi As Integer, lo As Integer) As Command
            If hi <> 0 Then Return Nothing
            Return Wrap(List.Find(Function(d) d.Uid = lo))
        End Function

        Public Sub RemoveCommandRange(first As Command, last As Command)
            Dim a = List.IndexOf(first.D), b = List.IndexOf(last.D)
            If a < 0 OrElse b < a Then Return
            For n = a To b
                Remove(List(a))
            Next
        End Sub

        Friend Sub Remove(d As CommandData)
            Dim i = List.IndexOf(d)
            If i < 0 Then Return
            List.RemoveAt(i)
            d.Pos = i
            If i < Ins Then Ins -= 1
        End Sub

        ' Index of d; a removed command counts as standing just before the gap it left.
        Private Function Place(d As CommandData) As Integer
            Dim i = List.IndexOf(d)
            Return If(i < 0, d.Pos - 1, i)
        End Function

        Friend Function Neighbour(d As CommandData, forward As Boolean) As CommandData
            Dim i = If(forward, Place(d) + 1, If(List.Contains(d), Place(d), d.Pos) - 1)
            Return If(i < 0 OrElse i >= List.Count, d, List(i))
        End Function

        Private Function Wrap(d As CommandData) As Command
            Return If(d Is Nothing, Nothing, New Command(Me, d))
        End Function
    End Class

    Public Class Command
        Implements ICommand
        Friend D As CommandData

        Friend Sub New(p As Commands, d As CommandData)
            Parent = p
            Me.D = d
        End Sub

        Public ReadOnly Property Parent As Commands

        Public ReadOnly Property Type As OBTYPE
            Get
                Return D.Type
            End Get
        End Property

        Public Property ID As String Implements ICommand.ID
            Get
                Return D.ID
            End Get
            Set(value As String)
                D.SetID(value)
            End Set
        End Property

        Public Sub GetUniqueID(ByRef hi As Integer, ByRef lo As Integer)
            hi = 0
            lo = D.Uid
        End Sub

        ' Next and Prev move this object to the neighbouring command; past either end it stays where it
        ' is, as the host's does, and Next answers False.
        Public Function [Next]() As Boolean Implements ICommand.Next
            Dim old = D
            D = Parent.Neighbour(D, True)
            Return D IsNot old
        End Function

        Public Sub Prev()
            D = Parent.Neighbour(D, False)
        End Sub

        Public ReadOnly Property IsFeature As Boolean
            Get
                Return Type = OBTYPE.CONST_MID_POINT OrElse IsDCCFeature
            End Get
        End Property

        Public ReadOnly Property IsDCCFeature As Boolean
            Get
                Return Type >= 600 AndAlso Type < 700
            End Get
        End Property

        Public ReadOnly Property IsDimension As Boolean
            Get
                Return Type >= 1000 AndAlso Type < 1200
            End Get
        End Property

        Public ReadOnly Property IsComment As Boolean Implements ICommand.IsComment
            Get
                Return Type = OBTYPE.CMD_COMMENT
            End Get
        End Property

        Public ReadOnly Property IsMove As Boolean
            Get
                Return Type = 150 ' a move command
            End Get
        End Property

        Public ReadOnly Property IsActiveTip As Boolean
            Get
                Return Type = OBTYPE.SET_ACTIVE_TIP
            End Get
        End Property

        Public ReadOnly Property MasterArm As Boolean
            Get
                Return D.Arm = 1
            End Get
        End Property

        Public ReadOnly Property SlaveArm As Boolean
            Get
                Return D.Arm = 2
            End Get
        End Property

        Public ReadOnly Property BothArms As Boolean
            Get
                Return D.Arm = 3
            End Get
        End Property

        Public Sub SetMasterArm()
            D.Arm = 1
        End Sub

        Public Sub SetSlaveArm()
            D.Arm = 2
        End Sub

        Public Sub SetBothArms()
            D.Arm = 3
        End Sub

        Public Property Marked As Boolean
            Get
                Return D.Marked
            End Get
            Set(value As Boolean)
                D.Marked = value
            End Set
        End Property

        Private Function Part(Of T)(make As Func(Of T)) As T
            Dim o As Object = Nothing
            If Not D.Parts.TryGetValue(GetType(T), o) Then
                o = make()
                D.Parts(GetType(T)) = o
            End If
            Return DirectCast(o, T)
        End Function

        Public ReadOnly Property FeatureCommand As FeatCmd
            Get
                Return Part(Function() New FeatCmd(D))
            End Get
        End Property

        Public ReadOnly Property DimensionCommand As DimensionCmd
            Get
                Return Part(Function() New DimensionCmd(Parent, D))
            End Get
        End Property

        Public ReadOnly Property CommentCommand As Comment Implements ICommand.CommentCommand
            Get
                Return Part(Function() New Comment)
            End Get
        End Property

        Public ReadOnly Property FlowControlCommand As FlowControlCmd
            Get
                Return Part(Function() New FlowControlCmd(D))
            End Get
        End Property

        Public ReadOnly Property ActiveTipCommand As ActiveTip
            Get
                Return Part(Function() New ActiveTip(Parent.Parent.TipID))
            End Get
        End Property

        Public ReadOnly Property AlignmentCommand As AlignCmd
            Get
                Return Part(Function() New AlignCmd)
            End Get
        End Property

        Public ReadOnly Property MoveCommand As MoveCmd
            Get
                Return Part(Function() New MoveCmd(D))
            End Get
        End Property

        ' Field texts are kept by field type and index; the ID field is the command's ID.
        Public Function GetText(f As ENUM_FIELD_TYPES, i As Integer) As String
            If f = ENUM_FIELD_TYPES.FIELD_ID OrElse f = ENUM_FIELD_TYPES.ENUM_FIELD_LABEL Then Return D.ID
            Return D.Text(f, i)
        End Function

        Public Sub PutText(s As String, f As ENUM_FIELD_TYPES, i As Integer)
            If f = ENUM_FIELD_TYPES.FIELD_ID OrElse f = ENUM_FIELD_TYPES.ENUM_FIELD_LABEL Then
                ID = s
            Else
                D.SetText(f, i, If(s, ""))
            End If
        End Sub

        Public Sub SetExpression(expr As String, f As ENUM_FIELD_TYPES, i As Integer)
            PutText(expr, f, i)
        End Sub

        Public Sub SetToggleString(v As Integer, f As ENUM_FIELD_TYPES, Optional i As Integer = 0) Implements ICommand.SetToggleString
            D.Toggles(CInt(f) & "/" & i) = v
        End Sub

        Public Function GetToggleValue(f As ENUM_FIELD_TYPES, Optional i As Integer = 0) As Integer Implements ICommand.GetToggleValue
            Dim v As Integer
            D.Toggles.TryGetValue(CInt(f) & "/" & i, v)
            Return v
        End Function

        ' Only a plain number can be solved here; the stand-in has no probe or variable data.
        Public Function SolveExpression(expr As String) As Variable
            Dim v As Double
            If Double.TryParse(expr, NumberStyles.Float, CultureInfo.InvariantCulture, v) Then Return New Variable With {.DoubleValue = v}
            If expr = "PROBEDATA(""TDIAM"")" Then Return New Variable With {.DoubleValue = Parent.Parent.TipDiameter}
            Throw New NotSupportedException("The stand-in cannot solve " & expr)
        End Function

        Public Sub Remove()
            Parent.Remove(D)
        End Sub

        ' Display and execution happen in the host program; nothing to do in memory.
        Public Sub ReDraw() Implements ICommand.ReDraw
        End Sub

        Public Sub Dialog()
        End Sub

        Public Sub Execute()
        End Sub

        Public Sub Compute()
        End Sub
    End Class

    Public Class FeatCmd
        Implements IFeatCmd
        Private ReadOnly D As CommandData
        Private ReadOnly Data As New Dictionary(Of String, Double())

        Friend Sub New(d As CommandData)
            Me.D = d
        End Sub

        Public Property ID As String
            Get
                Return D.ID
            End Get
            Set(value As String)
                D.SetID(value)
            End Set
        End Property

        Public Property UsePin As Boolean
        Public Property Inner As Boolean
        Public Property DCCFindNomsMode As Boolean
        Public Property Thickness As Double
        Public Property StartAngle As Double
        Public Property Depth As Double
        ' The nominal diameter (a slot's width) and length are the data put under types 6 and 14.
        Public ReadOnly Property TheoDiam As Double
            Get
                Return Nominal(6)(0)
            End Get
        End Property

        Public ReadOnly Property TheoLength As Double
            Get
                Return Nominal(14)(0)
            End Get
        End Property

        Public Property AutoMoveDistance As Double

        ' Data are kept by data type and dataset, dataset 100 as the nominal (2); coordinate system,
        ' alignment and plane are not used.
        Public Sub PutData(pd As PointData, t As FDATA_TYPES, ds As FDATA_DATASET, cs As FDATA_COORDSYS, alignId As String, plane As ENUM_PLANE_TYPE) Implements IFeatCmd.PutData
            Data(Key(t, ds)) = {pd.X, pd.Y, pd.Z}
        End Sub

        Private Shared Function Key(t As Integer, ds As Integer) As String
            Return t & "/" & If(ds = 100, 2, ds)
        End Function

        Public Function GetData(pd As PointData, t As FDATA_TYPES, ds As FDATA_DATASET, cs As FDATA_COORDSYS, alignId As String, plane As ENUM_PLANE_TYPE) As Boolean Implements IFeatCmd.GetData
            Dim v = Kept(t, ds)
            If v Is Nothing Then Return False
            pd.XYZ(v(0), v(1), v(2))
            Return True
        End Function

        ' Data never put in a dataset follow the nominal (dataset 2): the target (27) as the host's TARG
        ' follows THEO, the measured data (3) as a machine that measures exactly the nominal, and the
        ' coordinates the distance dimensions read (dataset 4).
        Private Function Kept(t As Integer, ds As Integer) As Double()
            Dim v As Double() = Nothing
            If Data.TryGetValue(Key(t, ds), v) OrElse Data.TryGetValue(Key(t, 2), v) Then Return v
            Return Nothing
        End Function

        ' The nominal data of type t; 0 when none was put.
        Friend Function Nominal(t As Integer) As Double()
            Return If(Kept(t, 2), {0.0, 0.0, 0.0})
        End Function

        ' Reads the data put under data type a and dataset b.
        Public Sub GetPoint(a As Integer, b As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double)
            Dim v = Kept(a, b)
            If v IsNot Nothing Then
                x = v(0) : y = v(1) : z = v(2)
            End If
        End Sub

        ' Reads the data put under the data type numbered like t, in dataset ds.
        Public Sub GetVector(t As FVECTOR_TYPES, ds As FDATA_DATASET, ByRef i As Double, ByRef j As Double, ByRef k As Double)
            GetPoint(t, ds, i, j, k)
        End Sub
    End Class

    Public Class DimensionCmd
        Private ReadOnly P As Commands
        Private ReadOnly D As CommandData

        Friend Sub New(p As Commands, d As CommandData)
            Me.P = p
            Me.D = d
        End Sub

        Public ReadOnly Property Parent As Command
            Get
                Return New Command(P, D)
            End Get
        End Property

        Public Property ID As String
            Get
                Return D.ID
            End Get
            Set(value As String)
                D.SetID(value)
            End Set
        End Property

        ' The referenced features are the command's FIELD_ENT1 texts 1 to 3.
        Public Property Feat1 As String
            Get
                Return D.Text(ENUM_FIELD_TYPES.FIELD_ENT1, 1)
            End Get
            Set(value As String)
                D.SetText(ENUM_FIELD_TYPES.FIELD_ENT1, 1, If(value, ""))
            End Set
        End Property

        Public Property Feat2 As String
            Get
                Return D.Text(ENUM_FIELD_TYPES.FIELD_ENT1, 2)
            End Get
            Set(value As String)
                D.SetText(ENUM_FIELD_TYPES.FIELD_ENT1, 2, If(value, ""))
            End Set
        End Property

        Public Property Feat3 As String
            Get
                Return D.Text(ENUM_FIELD_TYPES.FIELD_ENT1, 3)
            End Get
            Set(value As String)
                D.SetText(ENUM_FIELD_TYPES.FIELD_ENT1, 3, If(value, ""))
            End Set
        End Property

        ' Until put, a location axis follows its feature's nominal (the feature of the location's start
        ' before it: X, Y, Z of the centroid, the diameter for D, the length for PD) and a distance is
        ' the distance between its two features' nominal centroids, along AXIS when set, else in space.
        Public Property NOMINAL As Double
            Get
                Return If(Nom.HasValue, Nom.Value, Follow())
            End Get
            Set(value As Double)
                Nom = value
            End Set
        End Property
        Private Nom As Double?

        Private Function Follow() As Double
            If D.Type = OBTYPE.CMD_DIMENSION_2DDISTANCE OrElse D.Type = OBTYPE.CMD_DIMENSION_DISTANCE Then
                Dim a = GetReferencedFeature(1), b = GetReferencedFeature(2)
                If a Is Nothing OrElse b Is Nothing Then Return 0
                Dim p1 = a.FeatureCommand.Nominal(0), p2 = b.FeatureCommand.Nominal(0)
                If AXIS <> ENUM_DIM_AXISTYPE.DIM_AXIS_NONE Then Return Math.Abs(p1(AXIS - 1) - p2(AXIS - 1))
                Return Math.Sqrt((p1(0) - p2(0)) ^ 2 + (p1(1) - p2(1)) ^ 2 + (p1(2) - p2(2)) ^ 2)
            End If
            Dim s = P.LastOf(OBTYPE.DIMENSION_START_LOCATION, D)
            Dim f = If(s Is Nothing, Nothing, P.Item(s.Text(ENUM_FIELD_TYPES.FIELD_ENT1, 1)))
            If f Is Nothing Then Return 0
            Select Case D.Type
                Case OBTYPE.DIMENSION_X_LOCATION, OBTYPE.DIMENSION_Y_LOCATION, OBTYPE.DIMENSION_Z_LOCATION
                    Return f.FeatureCommand.Nominal(0)(D.Type - OBTYPE.DIMENSION_X_LOCATION)
                Case OBTYPE.DIMENSION_D_LOCATION
                    Return f.FeatureCommand.TheoDiam
                Case OBTYPE.DIMENSION_PD_LOCATION
                    Return f.FeatureCommand.TheoLength
            End Select
            Return 0
        End Function

        Public Property Plus As Double
        Public Property Minus As Double
        ' A machine that measures exactly the nominal.
        Public ReadOnly Property Measured As Double
            Get
                Return NOMINAL
            End Get
        End Property
        Public Property AXIS As ENUM_DIM_AXISTYPE
        Public Property Units As UNITTYPE
        Public Property ArrowMultiplier As Double
        Public Property GraphicalAnalysis As Boolean
        Public Property TextualAnalysis As Boolean
        Public Property ParallelPerpendicular As ENUM_DIM_PERP_PARALLEL

        Public Function GetReferencedFeature(i As Integer) As Command
            Return P.Item(D.Text(ENUM_FIELD_TYPES.FIELD_ENT1, i))
        End Function
    End Class

    Public Class Comment
        Implements IComment
        Private ReadOnly Lines As New List(Of String)

        Public Property CommentType As ENUM_PCD_COMMENT_TYPES

        Public Sub SetLine(i As Integer, s As String)
            While Lines.Count < i
                Lines.Add("")
            End While
            Lines(i - 1) = If(s, "")
        End Sub

        Public Sub AddLine(s As String)
            Lines.Add(If(s, ""))
        End Sub

        ' Lines are 1-based; a line past the last is "".
        Public Function GetLine(i As Integer) As String Implements IComment.GetLine
            Return If(i >= 1 AndAlso i <= Lines.Count, Lines(i - 1), "")
        End Function
    End Class

    Public Class FlowControlCmd
        Private ReadOnly D As CommandData

        Friend Sub New(d As CommandData)
            Me.D = d
        End Sub

        ' A label's name is its command ID.
        Public Property Label As String
            Get
                Return D.ID
            End Get
            Set(value As String)
                D.SetID(value)
            End Set
        End Property
    End Class

    Public Class ActiveTip
        Private ReadOnly Shank(2) As Double

        ' A new tip command starts with the part program's active tip.
        Friend Sub New(id As String)
            TipID = id
        End Sub

        Public ReadOnly Property TipID As String

        Public Sub SetShankVector(i As Double, j As Double, k As Double)
            Shank(0) = i : Shank(1) = j : Shank(2) = k
        End Sub
    End Class

    Public Class AlignCmd
        Public ReadOnly Property CadToPartMatrix As New DmisMatrix
    End Class

    ' The stand-in has one coordinate system, so both transformations leave the data as they are.
    Public Class DmisMatrix
        Public Sub TransformDataForward(pd As PointData, Optional t As ENUM_TRANSFORMATION_TYPES = 0)
        End Sub

        Public Sub TransformDataBack(pd As PointData, t As ENUM_TRANSFORMATION_TYPES, plane As ENUM_PLANE_TYPE)
        End Sub
    End Class

    ' A move's position is the command's fields 7, 8 and 9 (index 1), the ones callers edit as text.
    Public Class MoveCmd
        Private ReadOnly D As CommandData

        Friend Sub New(d As CommandData)
            Me.D = d
        End Sub

        Public Property XYZ As PointData
            Get
                Dim p As New PointData
                p.XYZ(Num(7), Num(8), Num(9))
                Return p
            End Get
            Set(value As PointData)
                D.SetText(7, 1, value.X.ToString("R"))
                D.SetText(8, 1, value.Y.ToString("R"))
                D.SetText(9, 1, value.Z.ToString("R"))
            End Set
        End Property

        Private Function Num(f As Integer) As Double
            Dim v As Double
            Double.TryParse(D.Text(f, 1), v)
            Return v
        End Function
    End Class

    Public Class Variable
        Public Property DoubleValue As Double
    End Class

    ' I, J and K are the same values as X, Y and Z: callers put vectors in with XYZ and read I, J, K.
    <ProgId("PCDLRN.PointData")>
    Public Class PointData
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double

        Public Property I As Double
            Get
                Return X
            End Get
            Set(value As Double)
                X = value
            End Set
        End Property

        Public Property J As Double
            Get
                Return Y
            End Get
            Set(value As Double)
                Y = value
            End Set
        End Property

        Public Property K As Double
            Get
                Return Z
            End Get
            Set(value As Double)
                Z = value
            End Set
        End Property

        Public Sub XYZ(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Class

End Namespace
