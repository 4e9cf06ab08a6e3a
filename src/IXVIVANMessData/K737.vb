' Holds one unparsed text value, OT_LIF; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K737
    Implements ICloneable
    Private _OT_LIF As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_LIF As String
        Get
            Return _OT_LIF
        End Get
        Set(value As String)
            _OT_LIF = value
        End Set
    End Property

End Class
End Namespace
