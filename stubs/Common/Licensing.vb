' Stand-in for the maker's licensing parts (Common.PCDInfo, Common.HexagonLicensing,
' Common.HexagonLicensingPresenter, Common.ReadLicense). The licence server stand-in always
' refuses: a read runs and never finds a licence.
Namespace Common.PCDInfo

    Public Class ClsPCDInfo
        Public Property Licensing As ClsLizensing
    End Class

    ''' <summary>Licence settings of the PC-DMIS installation: no licence server, no Hull licensing.</summary>
    Public Class ClsLizensing
        Public Property LmsLicenseServers As String = String.Empty
        Public Property UseHullLicensing As Boolean

        Public Sub New(info As ClsPCDInfo)
        End Sub
    End Class

End Namespace

Namespace Common.HexagonLicensing.Enums

    Public Enum ENUM_READ_LICENSE
        READ_SYNCHRON
    End Enum

End Namespace

Namespace Common.HexagonLicensing

    ''' <summary>Reads one product's licence; the stand-in server refuses every product.</summary>
    Public Class HexagonLicensingClass
        Public ReadOnly Property ProductId As Integer
        Public ReadOnly Property ReadOk As Boolean
        Public ReadOnly Property IsLicensePresent As Boolean

        Public Sub New(productId As Integer, licenseServers As String, readLicenseExe As String, mode As Enums.ENUM_READ_LICENSE)
            Me.ProductId = productId
            ReadOk = True
            IsLicensePresent = False
        End Sub
    End Class

    Public Class HullLicenseHelper
        Public Shared ReadOnly Property HullBaseProductFeature As String = "HullBaseProduct"
        Public Shared ReadOnly Property HullAutoMessFeature As Object = "HullAutoMess"

        ''' <summary>The stand-in server refuses: never licensed.</summary>
        Public Shared Function CheckHullLicense(baseFeature As String, feature As String) As Boolean
            Return False
        End Function
    End Class

End Namespace

Namespace Common.HexagonLicensingPresenter.ViewModel

    Public Class HullLicenseViewModel
        Public ReadOnly Property BaseProductFeature As String
        Public ReadOnly Property Feature As String
        Public ReadOnly Property IsLicensePresent As Boolean

        Public Sub New(baseProductFeature As String, feature As String, isLicensePresent As Boolean)
            Me.BaseProductFeature = baseProductFeature
            Me.Feature = feature
            Me.IsLicensePresent = isLicensePresent
        End Sub
    End Class

    ''' <summary>The licence information document.</summary>
    Public Class ClsLicenceInformationView
        Public ReadOnly Property LicenseCSV As HexagonLicensing.HexagonLicensingClass
        Public ReadOnly Property LicenseIXVIVAN As HexagonLicensing.HexagonLicensingClass
        Public ReadOnly Property HullLicense As HullLicenseViewModel
        Public ReadOnly Property Title As String
        Public ReadOnly Property PCD As PCDLRN.Application

        ''' <summary>Closes the document: sends ClosePaneMessage, on which the program drops it from its documents.</summary>
        Public ReadOnly Property CloseCommand As System.Windows.Input.ICommand = New Global.CommunityToolkit.Mvvm.Input.RelayCommand(
            Sub() Global.CommunityToolkit.Mvvm.Messaging.IMessengerExtensions.Send(Global.CommunityToolkit.Mvvm.Messaging.WeakReferenceMessenger.Default,
                      New Global.AvalonDock.Presentation.Messages.ClosePaneMessage(GetType(ClsLicenceInformationView))))

        Public Sub New(csv As HexagonLicensing.HexagonLicensingClass, ixv As HexagonLicensing.HexagonLicensingClass, hull As HullLicenseViewModel, title As String, pcd As PCDLRN.Application)
            LicenseCSV = csv
            LicenseIXVIVAN = ixv
            HullLicense = hull
            Me.Title = title
            Me.PCD = pcd
        End Sub
    End Class

End Namespace

Namespace Common.ReadLicense

    ''' <summary>Log of the licence reader; the stand-in reader writes none.</summary>
    Public Class LogfileWriter
        Public Shared Property LogfileFullName As String
    End Class

End Namespace
