' Holds the text Rundheit and the number dRundheit parsed from it. Only the text setter fills the
' number, and setting dRundheit directly leaves the text unchanged; InZeile and Exist are plain
' values.
Namespace IXVIVANMessData

<Serializable> Public Class K103

    Protected _InZeile As Integer
    Protected _Exist As Boolean
    Protected _Rundheit As String
    Protected _dRundheit As Double = -1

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

    Public Property Rundheit As String
        Get
            Return _Rundheit
        End Get
        Set(value As String)
            ' Divides by 1000 rather than 100, so "R0001250" gives 1250 / 1000 = 1.25. Text
            ' shorter than eight characters, Nothing, or non-numeric text throws, and then neither
            ' field changes.
            Dim stochar As String = value.Substring(1, 7)
            dRundheit = CDbl(stochar) / 1000.0
            _Rundheit = value
        End Set
    End Property

    Public Property dRundheit As Double
        Get
            Return _dRundheit
        End Get
        Set(value As Double)
            _dRundheit = value
        End Set
    End Property


End Class
End Namespace
