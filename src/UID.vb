''' <summary>
''' Serializable pair of integers holding a PCDLRN command's unique ID; the command constructor
''' fills both fields directly through GetUniqueID, and the parameterless one leaves them at their
''' defaults.
''' </summary>
<Serializable()> Public Class UID
    Protected _Hi As Integer
    Property Hi As Integer
        Get
            Return _Hi
        End Get
        Set(ByVal value As Integer)
            _Hi = value
        End Set
    End Property
    Protected _Lo As Integer
    Property Lo As Integer
        Get
            Return _Lo
        End Get
        Set(ByVal value As Integer)
            _Lo = value
        End Set
    End Property

    Sub New()

    End Sub

    Sub New(ByVal Cmd As PCDLRN.Command)
        Cmd.GetUniqueID(_Hi, _Lo)
    End Sub
End Class
