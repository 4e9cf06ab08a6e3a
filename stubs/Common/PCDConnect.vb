' Stand-in for the maker's Common.PCDConnect: connects to PC-DMIS, here the one in-memory
' PCDLRN stand-in Application of this process, and holds the connection state the timers poll.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace Common.PCDConnect

    Public Class PCDConnect
        Private Shared ReadOnly _PCD As New PCDLRN.Application

        ''' <summary>Set when a change of the part program is reported; the stand-in reports none.</summary>
        Public Shared Property IsChangeOnPPDetected As Boolean

        ''' <summary>The PC-DMIS application (the stand-in, which opens with an active part program).</summary>
        Public Shared Function Get_PCDMISInstanceIfPossibleAndMangeAllErrors() As PCDLRN.Application
            Return _PCD
        End Function
    End Class

    Public Class UserControl_BlinkLed
        Public Enum ENUM_BLINK_STATUS
            BLINK_OFF
            BLINK_GREEN
            BLINK_YELLOW
        End Enum
    End Class

End Namespace

Namespace Common.PCDConnect.ViewModel

    Public Class ViewModel_PCDConnect
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private _PCD As PCDLRN.Application
        Private _PCDInfo As PCDInfo.ClsPCDInfo
        Private _IsPCDVisible, _IsPPAccessible, _IsChangeOnPPDetected, _IsTurnOnPCDVisibilityRequested,
                _IsPCDAvailabilityHasChangedTheFirstTime, _IsPCDConnectFromSwitch As Boolean

        ''' <summary>Not connected.</summary>
        Public Sub New()
        End Sub

        ''' <summary>Connects when connect is set, and then shows PC-DMIS when makeVisible is set.</summary>
        Public Sub New(connect As Boolean, makeVisible As Boolean)
            If Not connect Then Return
            PCD = Global.Common.PCDConnect.PCDConnect.Get_PCDMISInstanceIfPossibleAndMangeAllErrors()
            If PCD Is Nothing Then Return
            Dim info As New PCDInfo.ClsPCDInfo
            info.Licensing = New PCDInfo.ClsLizensing(info)
            PCDInfo = info
            If makeVisible Then PCD.Visible = True
            IsPCDVisible = PCD.Visible
            IsPPAccessible = PCD.ActivePartProgram IsNot Nothing
            IsPCDAvailabilityHasChangedTheFirstTime = True
        End Sub

        Public Property PCD As PCDLRN.Application
            Get
                Return _PCD
            End Get
            Set(value As PCDLRN.Application)
                SetField(_PCD, value)
            End Set
        End Property

        Public Property PCDInfo As PCDInfo.ClsPCDInfo
            Get
                Return _PCDInfo
            End Get
            Set(value As PCDInfo.ClsPCDInfo)
                SetField(_PCDInfo, value)
            End Set
        End Property

        Public Property IsPCDVisible As Boolean
            Get
                Return _IsPCDVisible
            End Get
            Set(value As Boolean)
                SetField(_IsPCDVisible, value)
            End Set
        End Property

        Public Property IsPPAccessible As Boolean
            Get
                Return _IsPPAccessible
            End Get
            Set(value As Boolean)
                SetField(_IsPPAccessible, value)
            End Set
        End Property

        Public Property IsChangeOnPPDetected As Boolean
            Get
                Return _IsChangeOnPPDetected
            End Get
            Set(value As Boolean)
                SetField(_IsChangeOnPPDetected, value)
            End Set
        End Property

        Public Property IsTurnOnPCDVisibilityRequested As Boolean
            Get
                Return _IsTurnOnPCDVisibilityRequested
            End Get
            Set(value As Boolean)
                SetField(_IsTurnOnPCDVisibilityRequested, value)
            End Set
        End Property

        Public Property IsPCDAvailabilityHasChangedTheFirstTime As Boolean
            Get
                Return _IsPCDAvailabilityHasChangedTheFirstTime
            End Get
            Set(value As Boolean)
                SetField(_IsPCDAvailabilityHasChangedTheFirstTime, value)
            End Set
        End Property

        Public Property IsPCDConnectFromSwitch As Boolean
            Get
                Return _IsPCDConnectFromSwitch
            End Get
            Set(value As Boolean)
                SetField(_IsPCDConnectFromSwitch, value)
            End Set
        End Property

        Private Sub SetField(Of T)(ByRef field As T, value As T, <CallerMemberName> Optional name As String = Nothing)
            If Equals(field, value) Then Return
            field = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
        End Sub
    End Class

End Namespace
