' Holds one unparsed text value, OT_GPL; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K732
    Implements ICloneable
    Private _OT_GPL As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_GPL As String
        Get
            Return _OT_GPL
        End Get
        Set(value As String)
            _OT_GPL = value
        End Set
    End Property

End Class
End Namespace
