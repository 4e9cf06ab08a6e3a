' Holds one unparsed text value, OT_POS; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K735
    Implements ICloneable
    Private _OT_POS As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_POS As String
        Get
            Return _OT_POS
        End Get
        Set(value As String)
            _OT_POS = value
        End Set
    End Property

End Class
End Namespace
