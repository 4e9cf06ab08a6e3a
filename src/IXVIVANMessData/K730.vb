' Holds one unparsed text value, OT_PLL; Clone returns a shallow copy that can be changed without
' touching the original.
Namespace IXVIVANMessData


<Serializable> Public Class K730
    Implements ICloneable
    Private _OT_PLL As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property OT_PLL As String
        Get
            Return _OT_PLL
        End Get
        Set(value As String)
            _OT_PLL = value
        End Set
    End Property

End Class
End Namespace
