' Holds the texts OT_LAN and OT_BRE and the numbers OTol_L and OTol_B parsed from them. Each text
' setter fills its own number only. Setting a number directly leaves its text unchanged, so the
' two can disagree. Clone gives a shallow copy whose fields can be reassigned without affecting
' the original.
Namespace IXVIVANMessData


<Serializable> Public Class oK705
    Implements ICloneable
    Protected _OT_LAN As String
    Protected _OT_BRE As String
    Protected _OTol_L As Double
    Protected _OTol_B As Double

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_LAN As String
        Get
            Return _OT_LAN
        End Get
        Set(value As String)
            ' Characters 2 to 8 times 0.01, so "L0002500" gives 2500 * 0.01 = 25.0. Text shorter
            ' than eight characters, Nothing, or non-numeric text throws, and then neither field
            ' changes.
            Dim stochar As String = value.Substring(1, 7)
            OTol_L = CDbl(stochar) * 0.01
            _OT_LAN = value
        End Set
    End Property

    Public Property OT_BRE As String
        Get
            Return _OT_BRE
        End Get
        Set(value As String)
            Dim stochar As String = value.Substring(1, 7)
            OTol_B = CDbl(stochar) * 0.01
            _OT_BRE = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0 when OT_LAN has never been set, because no initial value is given here.
    ''' </summary>
    Public Property OTol_L As Double
        Get
            Return _OTol_L
        End Get
        Set(value As Double)
            _OTol_L = value
        End Set
    End Property
    Public Property OTol_B As Double
        Get
            Return _OTol_B
        End Get
        Set(value As Double)
            _OTol_B = value
        End Set
    End Property
End Class
End Namespace
