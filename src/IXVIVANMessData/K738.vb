' Holds one unparsed text value, OT_FLF; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K738
    Implements ICloneable
    Private _OT_FLF As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_FLF As String
        Get
            Return _OT_FLF
        End Get
        Set(value As String)
            _OT_FLF = value
        End Set
    End Property

End Class
End Namespace
