' Holds one unparsed text value, OT_ZYL; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K734
    Implements ICloneable
    Private _OT_ZYL As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_ZYL As String
        Get
            Return _OT_ZYL
        End Get
        Set(value As String)
            _OT_ZYL = value
        End Set
    End Property

End Class
End Namespace
