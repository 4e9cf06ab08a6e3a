' Holds one unparsed text value, OT_RUN; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K733
    Implements ICloneable
    Private _OT_RUN As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_RUN As String
        Get
            Return _OT_RUN
        End Get
        Set(value As String)
            _OT_RUN = value
        End Set
    End Property

End Class
End Namespace
