' Holds one unparsed text value, OT_KON; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K736
    Implements ICloneable
    Private _OT_KON As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_KON As String
        Get
            Return _OT_KON
        End Get
        Set(value As String)
            _OT_KON = value
        End Set
    End Property

End Class
End Namespace
