' Holds three text values, UT_PWin, UT_PRad and UT_DUR, stored unparsed, and can be copied through
' Clone.
Namespace IXVIVANMessData


<Serializable> Public Class K708
    Implements ICloneable
    Private _UT_PWin As String
    Private _UT_PRad As String
    Private _UT_DUR As String

    ''' <summary>
    ''' Shallow copy. Strings are immutable, so later assignments on the copy do not reach the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property UT_PWin As String
        Get
            Return _UT_PWin
        End Get
        Set(value As String)
            _UT_PWin = value
        End Set
    End Property

    Public Property UT_PRad As String
        Get
            Return _UT_PRad
        End Get
        Set(value As String)
            _UT_PRad = value
        End Set
    End Property

    Public Property UT_DUR As String
        Get
            Return _UT_DUR
        End Get
        Set(value As String)
            _UT_DUR = value
        End Set
    End Property

End Class
End Namespace
