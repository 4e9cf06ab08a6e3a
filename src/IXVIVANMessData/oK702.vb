Namespace IXVIVANMessData

''' <summary>
''' Lower tolerances for X, Y, Z and D. Each text setter parses its field and also sets the matching
''' number. Setting a number directly leaves the text unchanged, so the two can differ.
''' </summary>
<Serializable>
Public Class oK702
    Implements ICloneable
    Protected _UT_X As String
    Protected _UT_Y As String
    Protected _UT_Z As String
    Protected _UT_DUR_ABF_ABS As String
    Protected _UTol_X As Double
    Protected _UTol_Y As Double
    Protected _UTol_Z As Double
    Protected _UTol_D As Double


    ''' <summary>
    ''' A shallow copy is independent here, because the fields are immutable strings and Doubles.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property UT_X As String
        Get
            Return _UT_X
        End Get
        Set(value As String)
            ' Skips the first character (the axis letter) and reads the next seven, sign
            ' included. Text shorter than eight characters throws, and so does Nothing. Example:
            ' "X-000050" gives -50 * 0.01 = -0.5.
            Dim stochar As String = value.Substring(1, 7)
            ' CDbl follows the current culture and throws on non-numeric text. Because it runs
            ' before either field is stored, a failed parse leaves both the text and the number
            ' unchanged.
            UTol_X = CDbl(stochar) * 0.01
            _UT_X = value
        End Set
    End Property

    Public Property UT_Y As String
        Get
            Return _UT_Y
        End Get
        Set(value As String)
            Dim stochar As String = value.Substring(1, 7)
            UTol_Y = CDbl(stochar) * 0.01
            _UT_Y = value
        End Set
    End Property

    Public Property UT_Z As String
        Get
            Return _UT_Z
        End Get
        Set(value As String)
            Dim stochar As String = value.Substring(1, 7)
            UTol_Z = CDbl(stochar) * 0.01
            _UT_Z = value
        End Set
    End Property

    Public Property UT_DUR_ABF_ABS As String
        Get
            Return _UT_DUR_ABF_ABS
        End Get
        Set(value As String)
            Dim stochar As String = value.Substring(1, 7)
            UTol_D = CDbl(stochar) * 0.01
            _UT_DUR_ABF_ABS = value
        End Set
    End Property

    Public Property UTol_X As Double
        Get
            Return _UTol_X
        End Get
        Set(value As Double)
            _UTol_X = value
        End Set
    End Property

    Public Property UTol_Y As Double
        Get
            Return _UTol_Y
        End Get
        Set(value As Double)
            _UTol_Y = value
        End Set
    End Property

    Public Property UTol_Z As Double
        Get
            Return _UTol_Z
        End Get
        Set(value As Double)
            _UTol_Z = value
        End Set
    End Property

    Public Property UTol_D As Double
        Get
            Return _UTol_D
        End Get
        Set(value As Double)
            _UTol_D = value
        End Set
    End Property
End Class
End Namespace
