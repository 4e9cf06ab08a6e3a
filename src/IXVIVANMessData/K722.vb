' Holds one unparsed text value, OT_PAR; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K722
    Implements ICloneable
    Private _OT_PAR As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_PAR As String
        Get
            Return _OT_PAR
        End Get
        Set(value As String)
            _OT_PAR = value
        End Set
    End Property

End Class
End Namespace
