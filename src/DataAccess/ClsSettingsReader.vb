' Reads the application settings from an XML file. The constructor asks
' IXVIVANMessProperties.GetFilename for the path and keeps it together with a ClsFileLoader for
' the same path. GetSettings deserializes the file when the path is set and the file exists, and
' writes the path and raw file text to Trace. Otherwise it returns a default-constructed settings
' object. Errors are shown in a warning box rather than thrown.
Imports System.Windows
Imports GalraTix.IXVIVANMessProperties
Imports System.IO

Namespace DataAccess
Public Class ClsSettingsReader
    Implements ISettingsReader

#Region "Properties"
    Private _FileLoader As ClsFileLoader
    Private _FilePath As String

#End Region

#Region "Properties"
    Public Property FileLoader As ClsFileLoader
        Get
            Return _FileLoader
        End Get
        Set(value As ClsFileLoader)
            _FileLoader = value
        End Set
    End Property

    Public Property FilePath As String
        Get
            Return _FilePath
        End Get
        Set(value As String)
            _FilePath = value
        End Set
    End Property

#End Region


#Region "Constructors"
    ''' <summary>
    ''' If GetFilename throws, FilePath stays Nothing, and GetSettings then falls back to default
    ''' settings.
    ''' </summary>
    Public Sub New()
        Dim methodName As String = $"{NameOf(ClsSettingsReader)} - Sub New()"
        Try
            FilePath = IXVIVANMessProperties.IXVIVANMessProperties.GetFilename()
            FileLoader = New ClsFileLoader(FilePath)
            Exit Sub
        Catch ex As Exception
            MessageBox.Show(
                ex.Message,
                methodName,
                MessageBoxButton.OK,
                MessageBoxImage.Warning
            )
        End Try
    End Sub

#End Region


#Region "Methods"
    Public Function GetSettings() As IXVIVANMessProperties.IXVIVANMessProperties Implements DataAccess.ISettingsReader.GetSettings
        Dim _IXVIVANMessProperties As IXVIVANMessProperties.IXVIVANMessProperties = Nothing
        Dim sMethodName As String = $"{NameOf(ClsSettingsReader)} - {NameOf(GetSettings)}"
        Try
            Trace.WriteLine(sMethodName)

            Trace.WriteLine($"FilePath - {FilePath}")

            If Not String.IsNullOrEmpty(FilePath) Then
                Dim SettingsFileInfo = New FileInfo(FilePath)
                If SettingsFileInfo.Exists Then
                    _IXVIVANMessProperties = IXVIVANMessProperties.IXVIVANMessProperties.XmlDeserialize(SettingsFileInfo.FullName)
                    ' The file is read a second time, after deserialization, only to write its
                    ' text to the trace output.
                    Trace.WriteLine(File.ReadAllText(SettingsFileInfo.FullName))
                End If
            End If
            ' An empty path or a missing file both end here with default settings.
            If _IXVIVANMessProperties Is Nothing Then
                _IXVIVANMessProperties = New IXVIVANMessProperties.IXVIVANMessProperties
            End If
        Catch ex As Exception
            MessageBox.Show(
                ex.Message,
                sMethodName,
                MessageBoxButton.OK,
                MessageBoxImage.Warning
            )
        End Try
        ' If deserialization throws, the fallback above is skipped and Nothing is returned. If
        ' only the trace read fails, the already deserialized object is returned.
        Return _IXVIVANMessProperties
    End Function

#End Region


End Class
End Namespace
