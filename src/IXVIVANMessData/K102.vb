' Holds two text values, Länge and Breite, and the numbers dLänge and dBreite parsed from them.
' Each text setter also fills its number, but setting a number directly leaves the text as it was.
Namespace IXVIVANMessData

<Serializable> Public Class K102
    Public Property InZeile As Integer
    Public Property Exist As Boolean
    Private _Länge As String
    Public Property Länge As String
        Get
            Return _Länge
        End Get
        Set(value As String)
            ' Reads the seven characters after the first and divides by 100, so "L0012345" gives
            ' 12345 / 100 = 123.45. Text shorter than eight characters, Nothing, or non-numeric
            ' text throws before either field changes.
            Dim stochar As String = value.Substring(1, 7)
            dLänge = CDbl(stochar) / 100.0
            _Länge = value
        End Set
    End Property
    ''' <summary>
    ''' Stays -1 until Länge or dLänge is assigned.
    ''' </summary>
    Protected _dLänge As Double = -1
    Public Property dLänge As Double
        Get
            Return _dLänge
        End Get
        Set(value As Double)
            _dLänge = value
        End Set
    End Property

    Private _Breite As String
    Public Property Breite As String
        Get
            Return _Breite
        End Get
        Set(value As String)
            Dim stochar As String = value.Substring(1, 7)
            dBreite = CDbl(stochar) / 100.0
            _Breite = value
        End Set
    End Property
    Protected _dBreite As Double = -1
    Public Property dBreite As Double
        Get
            Return _dBreite
        End Get
        Set(value As Double)
            _dBreite = value
        End Set
    End Property
End Class
End Namespace
