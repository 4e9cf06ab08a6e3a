' Holds one unparsed text value, OT_NEI; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K724
    Implements ICloneable
    Private _OT_NEI As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_NEI As String
        Get
            Return _OT_NEI
        End Get
        Set(value As String)
            _OT_NEI = value
        End Set
    End Property

End Class
End Namespace
