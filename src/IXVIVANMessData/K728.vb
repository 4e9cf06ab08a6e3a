' Holds one unparsed text value, OT_KOA; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K728
    Implements ICloneable
    Private _OT_KOA As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_KOA As String
        Get
            Return _OT_KOA
        End Get
        Set(value As String)
            _OT_KOA = value
        End Set
    End Property

End Class
End Namespace
