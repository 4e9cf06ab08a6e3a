' Holds the text Konzentrizität and the number dKonzentrizität parsed from it. Setting the text
' also fills the number, while setting the number directly leaves the text as it was; InZeile and
' Exist are plain values.
Namespace IXVIVANMessData

<Serializable> Public Class K106

    Protected _InZeile As Integer
    Protected _Exist As Boolean
    Protected _Konzentrizität As String
    Protected _dKonzentrizität As Double = -1

    Public Property InZeile As Integer
        Get
            Return _InZeile
        End Get
        Set(value As Integer)
            _InZeile = value
        End Set
    End Property

    Public Property Exist As Boolean
        Get
            Return _Exist
        End Get
        Set(value As Boolean)
            _Exist = value
        End Set
    End Property

    Public Property Konzentrizität As String
        Get
            Return _Konzentrizität
        End Get
        Set(value As String)
            ' Characters 2 to 8, divided by 1000, so "K0002000" gives 2000 / 1000 = 2.0. Short
            ' text, Nothing, or non-numeric text throws, and then neither field changes.
            Dim stochar As String = value.Substring(1, 7)
            dKonzentrizität = CDbl(stochar) / 1000.0
            _Konzentrizität = value
        End Set
    End Property
    Public Property dKonzentrizität As Double
        Get
            Return _dKonzentrizität
        End Get
        Set(value As Double)
            _dKonzentrizität = value
        End Set
    End Property
End Class
End Namespace
