' Holds one unparsed text value, OT_GRL; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K731
    Implements ICloneable
    Private _OT_GRL As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_GRL As String
        Get
            Return _OT_GRL
        End Get
        Set(value As String)
            _OT_GRL = value
        End Set
    End Property

End Class
End Namespace
