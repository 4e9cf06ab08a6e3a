' Contract for supplying the application's IXVIVANMessProperties settings.
Namespace DataAccess
Public Interface ISettingsReader
    Function GetSettings() As IXVIVANMessProperties.IXVIVANMessProperties
End Interface
End Namespace
