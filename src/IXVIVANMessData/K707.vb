' Holds three text values, OT_PWin, OT_PRad and OT_DUR, stored unparsed, and can be copied through
' Clone.
Namespace IXVIVANMessData


<Serializable> Public Class K707
    Implements ICloneable
    Private _OT_PWin As String
    Private _OT_PRad As String
    Private _OT_DUR As String

    ''' <summary>
    ''' Shallow copy. The strings are shared but immutable, so setting a property on the copy leaves
    ''' the original unchanged.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_PWin As String
        Get
            Return _OT_PWin
        End Get
        Set(value As String)
            _OT_PWin = value
        End Set
    End Property

    Public Property OT_PRad As String
        Get
            Return _OT_PRad
        End Get
        Set(value As String)
            _OT_PRad = value
        End Set
    End Property

    Public Property OT_DUR As String
        Get
            Return _OT_DUR
        End Get
        Set(value As String)
            _OT_DUR = value
        End Set
    End Property

End Class
End Namespace
