' Holds one unparsed text value, OT_SYM; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K721
    Implements ICloneable
    Private _OT_SYM As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_SYM As String
        Get
            Return _OT_SYM
        End Get
        Set(value As String)
            _OT_SYM = value
        End Set
    End Property

End Class
End Namespace
