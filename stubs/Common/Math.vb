' Stand-in for the maker's Common.Math.WAI: points and vectors with the arithmetic the
' program uses, and the conversions to and from PC-DMIS PointData.
Namespace Common.Math.WAI

    ''' <summary>Axis or plane; used as a PC-DMIS workplane toggle as 1 + value.</summary>
    Public Enum ENUM_AXIS_TYPE
        AXIS_X
        AXIS_Y
        AXIS_Z
        AXIS_XY
        AXIS_YZ
        AXIS_ZX
    End Enum

    Public Class Point
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            XYZ(x, y, z)
        End Sub

        Public Sub New(pd As PCDLRN.PointData)
            XYZ(pd.X, pd.Y, pd.Z)
        End Sub

        Public Sub XYZ(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Shared Operator -(a As Point, b As Point) As Vector
            Return New Vector(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator

        Public Shared Operator +(a As Point, b As Point) As Point
            Return New Point(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator

        Public Shared Operator *(f As Double, p As Point) As Point
            Return New Point(f * p.X, f * p.Y, f * p.Z)
        End Operator
    End Class

    ''' <summary>Difference of two points.</summary>
    Public Class Vector
        Inherits Point

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            MyBase.New(x, y, z)
        End Sub

        Public ReadOnly Property Lenght As Double
            Get
                Return System.Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property

        Public Shared Widening Operator CType(v As Vector) As Vektor3
            Return If(v Is Nothing, Nothing, New Vektor3(v.X, v.Y, v.Z))
        End Operator
    End Class

    Public Class Vektor3
        Public Property I As Double
        Public Property J As Double
        Public Property K As Double

        Public Sub New()
        End Sub

        Public Sub New(i As Double, j As Double, k As Double)
            IJK(i, j, k)
        End Sub

        Public Sub IJK(i As Double, j As Double, k As Double)
            Me.I = i
            Me.J = j
            Me.K = k
        End Sub

        Public ReadOnly Property Lenght As Double
            Get
                Return System.Math.Sqrt(I * I + J * J + K * K)
            End Get
        End Property

        Public Shared Operator -(v As Vektor3) As Vektor3
            Return New Vektor3(-v.I, -v.J, -v.K)
        End Operator
    End Class

    Public Class VectorPoint
        Public Property Point As Point
        Public Property Vector As Vektor3

        Public Sub New(p As Point, v As Vektor3)
            Point = p
            Vector = v
        End Sub
    End Class

End Namespace

Namespace Common.Math.WAI.Structures

    Public Class Vektor3
        Public Shared Function CreatePointData(v As WAI.Vektor3) As PCDLRN.PointData
            Dim pd As New PCDLRN.PointData
            pd.XYZ(v.I, v.J, v.K)
            Return pd
        End Function

        Public Shared Function ConvertPointData(pd As PCDLRN.PointData) As WAI.Vektor3
            Return New WAI.Vektor3(pd.X, pd.Y, pd.Z)
        End Function

        ''' <summary>
        ''' The axis of the largest component of v (the first on a tie); with asPlane the plane the
        ''' program pairs with that axis (X: ZX, Y: XY, Z: YZ).
        ''' </summary>
        Public Shared Function GetPCDLevelAxisForVW(v As WAI.Vektor3, asPlane As Boolean) As WAI.ENUM_AXIS_TYPE
            Dim ai = System.Math.Abs(v.I), aj = System.Math.Abs(v.J), ak = System.Math.Abs(v.K)
            If ai >= aj AndAlso ai >= ak Then Return If(asPlane, WAI.ENUM_AXIS_TYPE.AXIS_ZX, WAI.ENUM_AXIS_TYPE.AXIS_X)
            If aj >= ak Then Return If(asPlane, WAI.ENUM_AXIS_TYPE.AXIS_XY, WAI.ENUM_AXIS_TYPE.AXIS_Y)
            Return If(asPlane, WAI.ENUM_AXIS_TYPE.AXIS_YZ, WAI.ENUM_AXIS_TYPE.AXIS_Z)
        End Function
    End Class

    Public Class Point3
        Public Shared Function CreatePointData(p As WAI.Point) As PCDLRN.PointData
            Dim pd As New PCDLRN.PointData
            pd.XYZ(p.X, p.Y, p.Z)
            Return pd
        End Function

        Public Shared Function ConvertPointData(pd As PCDLRN.PointData) As WAI.Point
            Return New WAI.Point(pd)
        End Function
    End Class

End Namespace
