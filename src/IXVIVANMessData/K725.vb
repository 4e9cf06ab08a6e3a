' Holds one unparsed text value, OT_GER; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K725
    Implements ICloneable
    Private _OT_GER As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_GER As String
        Get
            Return _OT_GER
        End Get
        Set(value As String)
            _OT_GER = value
        End Set
    End Property

End Class
End Namespace
