' Bundles six parts, oK701 to oK706, in one serializable record. The constructor fills every slot,
' so a fresh record has no Nothing parts. Clone copies only the references, so the clone and the
' original share the parts. DeepCopy gives the copy its own clone of each part.
Namespace IXVIVANMessData

<Serializable>
Public Class ToleranzRekord
    Implements ICloneable
    Private _K701 As oK701
    Private _K702 As oK702
    Private _K703 As oK703
    Private _K704 As oK704
    Private _K705 As oK705
    Private _K706 As oK706

    ''' <summary>
    ''' Every slot is filled here. DeepCopy calls Clone on each part, so it throws if any slot is
    ''' later set to Nothing.
    ''' </summary>
    Public Sub New()
        K701 = New oK701
        K702 = New oK702
        K703 = New oK703
        K704 = New oK704
        K705 = New oK705
        K706 = New oK706
    End Sub

    Public Property K701 As oK701
        Get
            Return _K701
        End Get
        Set(value As oK701)
            _K701 = value
        End Set
    End Property

    Public Property K702 As oK702
        Get
            Return _K702
        End Get
        Set(value As oK702)
            _K702 = value
        End Set
    End Property
    Public Property K703 As oK703
        Get
            Return _K703
        End Get
        Set(value As oK703)
            _K703 = value
        End Set
    End Property
    Public Property K704 As oK704
        Get
            Return _K704
        End Get
        Set(value As oK704)
            _K704 = value
        End Set
    End Property
    Public Property K705 As oK705
        Get
            Return _K705
        End Get
        Set(value As oK705)
            _K705 = value
        End Set
    End Property
    Public Property K706 As oK706
        Get
            Return _K706
        End Get
        Set(value As oK706)
            _K706 = value
        End Set
    End Property
    ''' <summary>
    ''' Shallow: the new record points at the same six part objects, so a value changed inside a
    ''' part through either record shows in both.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MyBase.MemberwiseClone
    End Function

    ''' <summary>
    ''' Starts from MemberwiseClone and then replaces each slot with the result of that part's own
    ''' Clone, so the copy holds separate part objects. Changing a value inside a part of the copy
    ''' leaves the original's part as it was.
    ''' </summary>
    Public Function DeepCopy() As ToleranzRekord
        Dim ToleranzRec As ToleranzRekord = CType(MemberwiseClone(), ToleranzRekord)
        ToleranzRec.K701 = New oK701
        ToleranzRec.K701 = CType(Me.K701.Clone(), oK701)

        ToleranzRec.K702 = New oK702
        ToleranzRec.K702 = CType(Me.K702.Clone(), oK702)

        ToleranzRec.K703 = New oK703
        ToleranzRec.K703 = CType(Me.K703.Clone(), oK703)

        ToleranzRec.K704 = New oK704
        ToleranzRec.K704 = CType(Me.K704.Clone(), oK704)

        ToleranzRec.K705 = New oK705
        ToleranzRec.K705 = CType(Me.K705.Clone(), oK705)

        ToleranzRec.K706 = New oK706
        ToleranzRec.K706 = CType(Me.K706.Clone(), oK706)
        Return ToleranzRec
    End Function

End Class
End Namespace
