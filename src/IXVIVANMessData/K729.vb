' Holds one unparsed text value, OT_RUL; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K729
    Implements ICloneable
    Private _OT_RUL As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_RUL As String
        Get
            Return _OT_RUL
        End Get
        Set(value As String)
            _OT_RUL = value
        End Set
    End Property

End Class
End Namespace
