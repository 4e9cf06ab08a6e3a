' Holds one unparsed text value, OT_EBE; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K726
    Implements ICloneable
    Private _OT_EBE As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_EBE As String
        Get
            Return _OT_EBE
        End Get
        Set(value As String)
            _OT_EBE = value
        End Set
    End Property

End Class
End Namespace
