' Holds the text OT_WIN and the number OTol_A parsed from it. Setting the text also sets the
' number, but setting OTol_A directly leaves the text unchanged.
Namespace IXVIVANMessData

<Serializable>
Public Class oK703
    Implements ICloneable
    Protected _OT_WIN As String
    Protected _OTol_A As Double

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_WIN As String
        Get
            Return _OT_WIN
        End Get
        Set(value As String)
            ' Characters 2 to 8 times 0.001, so "W0001500" gives 1500 * 0.001 = 1.5. Short text,
            ' Nothing, or non-numeric text throws before either field is written.
            Dim stochar As String = value.Substring(1, 7)
            OTol_A = CDbl(stochar) * 0.001
            _OT_WIN = value
        End Set
    End Property
    Public Property OTol_A As Double
        Get
            Return _OTol_A
        End Get
        Set(value As Double)
            _OTol_A = value
        End Set
    End Property


End Class
End Namespace
