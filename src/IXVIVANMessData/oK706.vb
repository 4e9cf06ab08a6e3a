' Holds the texts UT_LAN and UT_BRE and the numbers UTol_L and UTol_B parsed from them. Each text
' setter fills its own number only. Setting a number directly leaves its text unchanged, so the
' two can disagree. Clone gives a shallow copy whose fields can be reassigned independently.
Namespace IXVIVANMessData

<Serializable>
Public Class oK706
    Implements ICloneable
    Protected _UT_LAN As String
    Protected _UT_BRE As String
    Protected _UTol_L As Double
    Protected _UTol_B As Double

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property UT_LAN As String
        Get
            Return _UT_LAN
        End Get
        Set(value As String)
            ' Characters 2 to 8 times 0.01, sign included, so "L-000300" gives -300 * 0.01 = -3.0.
            ' Text shorter than eight characters, Nothing, or non-numeric text throws before
            ' anything is stored.
            Dim stochar As String = value.Substring(1, 7)
            UTol_L = CDbl(stochar) * 0.01
            _UT_LAN = value
        End Set
    End Property

    Public Property UT_BRE As String
        Get
            Return _UT_BRE
        End Get
        Set(value As String)
            Dim stochar As String = value.Substring(1, 7)
            UTol_B = CDbl(stochar) * 0.01
            _UT_BRE = value
        End Set
    End Property

    ''' <summary>
    ''' Reads 0 until UT_LAN or UTol_L is assigned, because no initial value is given here.
    ''' </summary>
    Public Property UTol_L As Double
        Get
            Return _UTol_L
        End Get
        Set(value As Double)
            _UTol_L = value
        End Set
    End Property
    Public Property UTol_B As Double
        Get
            Return _UTol_B
        End Get
        Set(value As Double)
            _UTol_B = value
        End Set
    End Property

End Class
End Namespace
