' Holds three Hilfspunkt2 coordinates as text, with InZeile and Exist. Unlike the parsing K
' classes, the setters store the text exactly as given.
Namespace IXVIVANMessData

<Serializable> Public Class K122
    Private _InZeile As Integer
    Private _Exist As Boolean
    Private _Hilfspunkt2_X As String
    Private _Hilfspunkt2_Y As String
    Private _Hilfspunkt2_Z As String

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

    ''' <summary>
    ''' Stored unparsed, so Nothing or text of any length is accepted and no number is derived.
    ''' </summary>
    Public Property Hilfspunkt2_X As String
        Get
            Return _Hilfspunkt2_X
        End Get
        Set(value As String)
            _Hilfspunkt2_X = value
        End Set
    End Property

    Public Property Hilfspunkt2_Y As String
        Get
            Return _Hilfspunkt2_Y
        End Get
        Set(value As String)
            _Hilfspunkt2_Y = value
        End Set
    End Property

    Public Property Hilfspunkt2_Z As String
        Get
            Return _Hilfspunkt2_Z
        End Get
        Set(value As String)
            _Hilfspunkt2_Z = value
        End Set
    End Property
End Class
End Namespace
