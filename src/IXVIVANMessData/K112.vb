' Same layout as K111, with Richtungsvector2_U, _V and _W feeding I, J and K. Only the text
' setters fill the numbers. Setting I, J or K directly leaves the text unchanged, so the two can
' differ.
Namespace IXVIVANMessData

<Serializable> Public Class K112
    Private _InZeile As Integer
    Private _Exist As Boolean
    Private _Richtungsvector2_U As String
    Private _Richtungsvector2_V As String
    Private _Richtungsvector2_W As String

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

    Public Property Richtungsvector2_U As String
        Get
            Return _Richtungsvector2_U
        End Get
        Set(value As String)
            Dim stochar As String = value.Substring(1, 7)
            I = CDbl(stochar) * 10 ^ -5
            _Richtungsvector2_U = value
        End Set
    End Property

    Public Property Richtungsvector2_V As String
        Get
            Return _Richtungsvector2_V
        End Get
        Set(value As String)
            Dim stochar As String = value.Substring(1, 7)
            J = CDbl(stochar) * 10 ^ -5
            _Richtungsvector2_V = value
        End Set
    End Property

    Public Property Richtungsvector2_W As String
        Get
            Return _Richtungsvector2_W
        End Get
        Set(value As String)
            Dim stochar As String = value.Substring(1, 7)
            K = CDbl(stochar) * 10 ^ -5
            _Richtungsvector2_W = value
        End Set
    End Property
    ''' <summary>
    ''' Start at 0 rather than -1, so a component whose text was never set reads as zero and not as
    ''' a marker value.
    ''' </summary>
    Protected _I As Double
    Protected _J As Double
    Protected _K As Double

    Public Property I As Double
        Get
            Return _I
        End Get
        Set(value As Double)
            _I = value
        End Set
    End Property

    Public Property J As Double
        Get
            Return _J
        End Get
        Set(value As Double)
            _J = value
        End Set
    End Property

    Public Property K As Double
        Get
            Return _K
        End Get
        Set(value As Double)
            _K = value
        End Set
    End Property
End Class
End Namespace
