' Holds one unparsed text value, OT_REC; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K723
    Implements ICloneable
    Private _OT_REC As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_REC As String
        Get
            Return _OT_REC
        End Get
        Set(value As String)
            _OT_REC = value
        End Set
    End Property

End Class
End Namespace
