Namespace IXVIVANMessData

<Serializable> Public Class oK704
    Implements ICloneable
    Protected _UT_WIN As String
    Protected _dUTol_A As Double


    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, which is enough here because the only fields are a
    ''' String and a Double.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    Public Property UT_WIN As String
        Get
            Return _UT_WIN
        End Get
        Set(value As String)
            ' The first character is skipped and anything after the eighth is ignored. A null
            ' value also throws here.
            Dim stochar As String = value.Substring(1, 7)
            ' The scale is 0.001, so "x0001250" gives 1.25. Text under eight characters throws
            ' before either field changes.
            UTol_A = CDbl(stochar) * 0.001
            _UT_WIN = value
        End Set
    End Property

    Public Property UTol_A As Double
        Get
            Return _dUTol_A
        End Get
        Set(value As Double)
            ' Setting this directly leaves _UT_WIN unchanged, so the two can disagree.
            _dUTol_A = value
        End Set
    End Property
End Class
End Namespace
