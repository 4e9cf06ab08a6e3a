' Holds the converter's user settings and loads and saves them as XML under the roaming
' ApplicationData folder. Each setting pairs a protected backing field, whose initializer is its
' default, with a public property. XmlSerializer writes only public read/write properties, so
' read-only ones such as SelectedLanguage and IPDFileNameShort are derived on demand rather than
' stored. The usual round trip is GetFilename for the path, XmlDeserialize to read it with
' fallback to defaults, and XMLSerialize on the instance to write it back. OuputCaseSource
' supplies localized choices for the output-case setting in an Xceed property grid.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows

Namespace IXVIVANMessProperties

    <Serializable> Public Class IXVIVANMessProperties

        Private Const ConstClassName As String = "IXVIVANMessProperties"

        Private DI As New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
                                        & "\" & Application.AssemblyInfo.CompanyName _
                                        & "\" & Application.AssemblyInfo.ProductName)
        Private FISettings As FileInfo
        ''' <summary>
        ''' Link to the live workspace view model; its property is XmlIgnore, so XMLSerialize never
        ''' writes it and it has to be assigned again after every load.
        ''' </summary>
        Private _VM_Workspace As ViewModel.ViewModel_Workspace

        ''' <summary>
        ''' Das Workspace-ViewModel enthält alle aktuellen Daten wie die Items gefundener Punkte, gemessener Punkte usw.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> Public Property VM_Workspace As ViewModel.ViewModel_Workspace
            Get
                Return _VM_Workspace
            End Get
            Set(value As ViewModel.ViewModel_Workspace)
                _VM_Workspace = value
            End Set
        End Property

        ''' <summary>
        ''' Returns a new instance holding only the field-initializer defaults; it does not read the
        ''' settings file, which is what XmlDeserialize does.
        ''' </summary>
        Public Shared Function GetIXVIVANMessProperties() As IXVIVANMessProperties
            Return New IXVIVANMessProperties()
        End Function

        ''' <summary>
        ''' XmlSerializer, as constructed in XMLSerialize, requires a public parameterless
        ''' constructor on this type.
        ''' </summary>
        Public Sub New()
        End Sub

        Protected _bUserWantsXYZForEdgepoints As Boolean = True
        Public Overridable Property UserWantsXYZForEdgepoints As Boolean
            Get
                Return _bUserWantsXYZForEdgepoints
            End Get
            Set(ByVal Value As Boolean)
                _bUserWantsXYZForEdgepoints = Value
            End Set
        End Property

        Protected _bUserWantsXYZForSurfacepoints As Boolean = True
        Public Overridable Property UserWantsXYZForSurfacepoints As Boolean
            Get
                Return _bUserWantsXYZForSurfacepoints
            End Get
            Set(ByVal Value As Boolean)
                _bUserWantsXYZForSurfacepoints = Value
            End Set
        End Property

        Protected _bUserWantsXYZForAllPoints As Boolean = True
        ''' <summary>
        ''' Assigning this overwrites both UserWantsXYZForSurfacepoints and
        ''' UserWantsXYZForEdgepoints with the same value, going through their Overridable setters.
        ''' Setting either of those later does not update this flag, so the three can disagree.
        ''' </summary>
        Public Overridable Property UserWantsXYZForAllPoints As Boolean
            Get
                Return _bUserWantsXYZForAllPoints
            End Get
            Set(ByVal Value As Boolean)
                _bUserWantsXYZForAllPoints = Value
                UserWantsXYZForSurfacepoints = Value
                UserWantsXYZForEdgepoints = Value
            End Set
        End Property

        ''' <summary>
        ''' Default BOTH; OuputCaseSource offers NONE, BOTH, REPORT and STATISTICS as the choices
        ''' for this property.
        ''' </summary>
        Protected _OuputCase As ENUM_OUTPUT = ENUM_OUTPUT.BOTH
        Public Overridable Property OuputCase As ENUM_OUTPUT
            Get
                Return _OuputCase
            End Get
            Set(ByVal Value As ENUM_OUTPUT)
                _OuputCase = Value
            End Set
        End Property

        ''' <summary>
        ''' Default 0; SelectedLanguage maps 1 to "de" and every other value, this default included,
        ''' to "gb".
        ''' </summary>
        Protected _iSelectedLanguage As Integer = 0
        Public Overridable Property iSelectedLanguage As Integer
            Get
                Return _iSelectedLanguage
            End Get
            Set(ByVal Value As Integer)
                _iSelectedLanguage = Value
            End Set
        End Property

        Protected _bProzentKommentarInIstDatei As Boolean = False
        Public Overridable Property ProzentKommentarInIstDatei As Boolean
            Get
                Return _bProzentKommentarInIstDatei
            End Get
            Set(ByVal Value As Boolean)
                _bProzentKommentarInIstDatei = Value
            End Set
        End Property

        Protected _bSlashKommentarInIstDatei As Boolean = False
        Public Overridable Property SlashKommentarInIstDatei As Boolean
            Get
                Return _bSlashKommentarInIstDatei
            End Get
            Set(ByVal Value As Boolean)
                _bSlashKommentarInIstDatei = Value
            End Set
        End Property

        Protected _bLöschenProtokollieren As Boolean = False
        Public Overridable Property LöschenProtokollieren As Boolean
            Get
                Return _bLöschenProtokollieren
            End Get
            Set(ByVal Value As Boolean)
                _bLöschenProtokollieren = Value
            End Set
        End Property

        Protected _bLöschenProtokollierenDatumUndUhrzeit As Boolean = False
        Public Overridable Property LöschenProtokollierenDatumUndUhrzeit As Boolean
            Get
                Return _bLöschenProtokollierenDatumUndUhrzeit
            End Get
            Set(ByVal Value As Boolean)
                _bLöschenProtokollierenDatumUndUhrzeit = Value
            End Set
        End Property

        Protected _bLöschenProtokollierenNameSOLDatei As Boolean = False
        Public Overridable Property LöschenProtokollierenNameSOLDatei As Boolean
            Get
                Return _bLöschenProtokollierenNameSOLDatei
            End Get
            Set(ByVal Value As Boolean)
                _bLöschenProtokollierenNameSOLDatei = Value
            End Set
        End Property

        Protected _bLöschenProtokollierenPrüferAusProtokollkopf As Boolean = False
        Public Overridable Property LöschenProtokollierenPrüferAusProtokollkopf As Boolean
            Get
                Return _bLöschenProtokollierenPrüferAusProtokollkopf
            End Get
            Set(ByVal Value As Boolean)
                _bLöschenProtokollierenPrüferAusProtokollkopf = Value
            End Set
        End Property

        Protected _bÄndernProtokollieren As Boolean = False
        Public Overridable Property ÄndernProtokollieren As Boolean
            Get
                Return _bÄndernProtokollieren
            End Get
            Set(ByVal Value As Boolean)
                _bÄndernProtokollieren = Value
            End Set
        End Property

        Protected _bÄndernProtokollierenDatumUndUhrzeit As Boolean = False
        Public Overridable Property ÄndernProtokollierenDatumUndUhrzeit As Boolean
            Get
                Return _bÄndernProtokollierenDatumUndUhrzeit
            End Get
            Set(ByVal Value As Boolean)
                _bÄndernProtokollierenDatumUndUhrzeit = Value
            End Set
        End Property

        Protected _bÄndernProtokollierenNameSOLDatei As Boolean = False
        Public Overridable Property ÄndernProtokollierenNameSOLDatei As Boolean
            Get
                Return _bÄndernProtokollierenNameSOLDatei
            End Get
            Set(ByVal Value As Boolean)
                _bÄndernProtokollierenNameSOLDatei = Value
            End Set
        End Property

        Protected _bÄndernProtokollierenPrüferAusProtokollkopf As Boolean = False
        Public Overridable Property ÄndernProtokollierenPrüferAusProtokollkopf As Boolean
            Get
                Return _bÄndernProtokollierenPrüferAusProtokollkopf
            End Get
            Set(ByVal Value As Boolean)
                _bÄndernProtokollierenPrüferAusProtokollkopf = Value
            End Set
        End Property

        Protected _PCDVisibleJaNein As Boolean = False
        Public Overridable Property PCDVisibleJaNein As Boolean
            Get
                Return _PCDVisibleJaNein
            End Get
            Set(ByVal Value As Boolean)
                _PCDVisibleJaNein = Value
            End Set
        End Property

        Protected _IsAutoLoadSOL As Boolean
        ''' <summary>
        ''' Wird beim letzen Progamm-Neustart ein SOL geladen?
        ''' </summary>
        Public Property IsAutoLoadSOL As Boolean
            Get
                Return _IsAutoLoadSOL
            End Get
            Set(value As Boolean)
                _IsAutoLoadSOL = value
            End Set
        End Property

        Protected _bGroupFeatures As Boolean = False
        Public Overridable Property GroupFeatures As Boolean
            Get
                Return _bGroupFeatures
            End Get
            Set(ByVal Value As Boolean)
                _bGroupFeatures = Value
            End Set
        End Property

        ''' <summary>
        ''' Full path as stored; IPDFileNameShort derives the display name from it.
        ''' </summary>
        Protected _IPDFileName As String = String.Empty
        Public Overridable Property IPDFileName As String
            Get
                Return _IPDFileName
            End Get
            Set(ByVal Value As String)
                _IPDFileName = Value
            End Set
        End Property

        ''' <summary>
        ''' Gibt Shortname zurück
        ''' </summary>
        Public Overridable ReadOnly Property IPDFileNameShort As String
            Get
                ' A null or empty path is returned as stored; otherwise FileInfo.Name gives the
                ' last path segment, e.g. "C:\Data\part.ipd" yields "part.ipd".
                If Not String.IsNullOrEmpty(_IPDFileName) Then
                    Dim fi As New FileInfo(_IPDFileName)
                    If fi IsNot Nothing Then
                        Return fi.Name
                    Else
                        Return _IPDFileName
                    End If
                Else
                    Return _IPDFileName
                End If
            End Get
        End Property

        Protected _IsWriteTip As Boolean
        Public Property IsWriteTip As Boolean
            Get
                Return _IsWriteTip
            End Get
            Set(value As Boolean)
                _IsWriteTip = value
            End Set
        End Property




        Protected _InsertAtLabel As String
        Public Property InsertAtLabel As String
            Get
                Return _InsertAtLabel
            End Get
            Set(value As String)
                _InsertAtLabel = value
            End Set
        End Property

        Protected _PointCloudID As String
        Public Property PointCloudID As String
            Get
                Return _PointCloudID
            End Get
            Set(value As String)
                _PointCloudID = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as ENUM_FILTER but exposed as Integer, so the XML holds the number; the default
        ''' is AUS.
        ''' </summary>
        Protected _SeletetedFilterIndex As ViewModel.ENUM_FILTER = ViewModel.ENUM_FILTER.AUS
        Public Property SeletetedFilterIndex As Integer
            Get
                Return _SeletetedFilterIndex
            End Get
            Set(value As Integer)
                ' CType does not check that the number is a defined ENUM_FILTER member, so any
                ' integer read from the file is kept as is.
                _SeletetedFilterIndex = CType(value, ViewModel.ENUM_FILTER)
            End Set
        End Property

        Protected _IsAutoAssignArmEnvironment As Boolean
        Public Property IsAutoAssignArmEnvironment As Boolean
            Get
                Return _IsAutoAssignArmEnvironment
            End Get
            Set(value As Boolean)
                _IsAutoAssignArmEnvironment = value
            End Set
        End Property



        Protected _IDTyp As ViewModel.ENUM_ID_TYP = ViewModel.ENUM_ID_TYP.TYP_LONG
        Public Property IDTyp() As ViewModel.ENUM_ID_TYP
            Get
                Return _IDTyp
            End Get
            Set(value As ViewModel.ENUM_ID_TYP)
                _IDTyp = value
            End Set
        End Property

        ''' <summary>
        ''' The XYZ, TOL and IJK thresholds are kept as text, each with its own default string.
        ''' Treshold_Mappen is the only numeric threshold, so code that uses the others must convert
        ''' them itself.
        ''' </summary>
        Protected _Treshold_XYZ As String = "0.001"
        Public Property Treshold_XYZ As String
            Get
                Return _Treshold_XYZ
            End Get
            Set(value As String)
                _Treshold_XYZ = value
            End Set
        End Property

        Protected _Treshold_TOL As String = "0.001"

        Public Property Treshold_TOL As String
            Get
                Return _Treshold_TOL
            End Get
            Set(value As String)
                _Treshold_TOL = value
            End Set
        End Property

        Protected _Treshold_Mappen As Double = 10
        Public Property Treshold_Mappen As Double
            Get
                Return _Treshold_Mappen
            End Get
            Set(value As Double)
                _Treshold_Mappen = value
            End Set
        End Property

        Protected _Treshold_IJK As String = "0.00001"
        Public Property Treshold_IJK As String
            Get
                Return _Treshold_IJK
            End Get
            Set(value As String)
                _Treshold_IJK = value
            End Set
        End Property

        ''' <summary>
        ''' A private backing field, unlike most of the others, but the public property is still
        ''' what gets written to the XML.
        ''' </summary>
        Private _LastImportedSOLFile As String = String.Empty

        Public Property LastImportedSOLFile() As String
            Get
                Return Me._LastImportedSOLFile
            End Get
            Set(ByVal value As String)
                Me._LastImportedSOLFile = value
            End Set
        End Property

        Private _LastExportedISTFile As String = String.Empty

        Public Property LastExportedISTFile() As String
            Get
                Return Me._LastExportedISTFile
            End Get
            Set(ByVal value As String)
                Me._LastExportedISTFile = value
            End Set
        End Property

        ''' <summary>
        ''' Derived from iSelectedLanguage on each read and, being read-only, never written to the
        ''' settings file.
        ''' </summary>
        Public ReadOnly Property SelectedLanguage As String
            Get
                Dim sReturn As String = "gb"
                Select Case Me.iSelectedLanguage
                    Case 1
                        sReturn = "de"
                End Select
                Return sReturn
            End Get
        End Property

        ''' <summary>
        ''' Holt die XML-Datei aus dem AppData-Verzeichnis
        ''' </summary>
        Public Shared Function GetFilename() As String
            ' Stays Nothing only when an exception is raised, after a warning is shown;
            ' XmlDeserialize then treats the Nothing as a missing file and hands back defaults.
            Dim returnValue As String = Nothing
            Dim sM = String.Format("{0} - {1}", ConstClassName, "GetFilename")
            Try
                ' The folder is built from fixed names under the roaming ApplicationData path.
                ' Creating it on first use lets XMLSerialize write into it without checking.
                Dim DILocalApplicationData As New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Fabrikam Systems" & "\" & "IXVIVANMess Converter")
                Trace.WriteLine(String.Format("LocalApplicationDataDirectoryInfo - {0}, Exists = {1}", DILocalApplicationData.FullName, DILocalApplicationData.Exists))
                If DILocalApplicationData.Exists = False Then
                    DILocalApplicationData.Create()
                    Trace.WriteLine(String.Format("LocalApplicationDataDirectoryInfo.Exists - {0}", DILocalApplicationData.Exists))
                End If
                Dim sNewFilenane As String = DILocalApplicationData.FullName & "\" & "DefaultIXVIVANMessSettings.xml"
                Dim FI As New FileInfo(sNewFilenane)
                ' Both branches yield the same path, so the caller gets a usable file name whether
                ' or not the file exists yet.
                If FI.Exists Then
                    Trace.WriteLine(String.Format("FI.FullName - {0}", FI.FullName))
                    returnValue = FI.FullName
                Else
                    Trace.WriteLine(String.Format("sNewFilenane - {0}", sNewFilenane))
                    returnValue = sNewFilenane
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, sM, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Liest die Config-Datei ein.
        ''' </summary>
        Public Shared Function XmlDeserialize(Dateiname As String) As IXVIVANMessProperties
            ' Starts as a default instance so every early exit and every failure still returns
            ' usable settings rather than Nothing.
            Dim _Returnvalue As New IXVIVANMessProperties
            Dim sM = String.Format("{0} - {1}", ConstClassName, "XmlDeserialize")
            Try
                ' A null or empty name, as from a failed GetFilename, and a missing file both
                ' return defaults silently, without a message.
                If String.IsNullOrEmpty(Dateiname) Then Return _Returnvalue
                Dim FI As New FileInfo(Dateiname)
                If FI.Exists = False Then Return _Returnvalue

                Dim cls As New Common.BasisKlassen.ClsSerializer
                Dim SerializedText As String = File.ReadAllText(Dateiname)
                ' Deserialization is delegated to ClsSerializer on the whole file text; if that
                ' throws, _Returnvalue keeps the defaults and a warning is shown.
                _Returnvalue = cls.Deserialize(Of IXVIVANMessProperties)(SerializedText)
            Catch ex As Exception
                Trace.WriteLine(ex.Message)
                MessageBox.Show(ex.Message, sM, MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return _Returnvalue
        End Function

        ''' <summary>
        ''' Schreibt die Config-Datei weg.
        ''' </summary>
        Public Sub XMLSerialize(Dateiname As String)
            ' Failures here are only traced, never shown to the user, unlike in XmlDeserialize.
            Dim bw As StreamWriter = Nothing
            Try
                Dim XmlS As New Xml.Serialization.XmlSerializer(GetType(IXVIVANMessProperties))
                Dim ms As New MemoryStream()
                ' The writer targets memory first, so the target file is only touched once
                ' Serialize has finished. A failure therefore leaves an existing settings file
                ' unchanged.
                bw = New IO.StreamWriter(ms)
                XmlS.Serialize(bw, Me)
                ' Without this flush, the writer's buffered tail would be missing from
                ' ms.ToArray(), giving a truncated XML file.
                bw.Flush()
                ' WriteAllBytes creates or replaces the whole file; its folder must already exist,
                ' which GetFilename ensures for the default path.
                File.WriteAllBytes(Dateiname, ms.ToArray())
            Catch ex As Exception
                Trace.WriteLine(ex.Message)
            Finally
                ' Runs even when Serialize threw, so the writer is closed.
                If bw IsNot Nothing Then
                    bw.Flush()
                    bw.Close()
                End If
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' Supplies the OuputCase choices for the Xceed property grid. The labels use
    ''' My.Settings.SelectedLanguage, not the iSelectedLanguage property of IXVIVANMessProperties.
    ''' </summary>
    <Serializable()>
    Public Class OuputCaseSource
        Implements Xceed.Wpf.Toolkit.PropertyGrid.Attributes.IItemsSource

        ''' <summary>
        ''' Called by the property grid to fill the choice list. Each entry pairs the ENUM_OUTPUT
        ''' value stored in OuputCase with its display label.
        ''' </summary>
        Public Function GetValues() As Xceed.Wpf.Toolkit.PropertyGrid.Attributes.ItemCollection Implements Xceed.Wpf.Toolkit.PropertyGrid.Attributes.IItemsSource.GetValues
            Dim itemcollection As New Xceed.Wpf.Toolkit.PropertyGrid.Attributes.ItemCollection
            Try
                ' Labels are looked up on every call, so a changed language appears the next time
                ' the grid asks for the values.
                Dim str_OutputNone As String = StringRes.Read_ResX(My.Settings.SelectedLanguage, "ENUM_OUTPUT.NONE")
                Dim str_OutputBoth As String = StringRes.Read_ResX(My.Settings.SelectedLanguage, "ENUM_OUTPUT.BOTH")
                Dim str_OutputReport As String = StringRes.Read_ResX(My.Settings.SelectedLanguage, "ENUM_OUTPUT.REPORT")
                Dim str_OutputStatistics As String = StringRes.Read_ResX(My.Settings.SelectedLanguage, "ENUM_OUTPUT.STATISTICS")
                ' Entries are added in this order: NONE, BOTH, REPORT, STATISTICS.
                itemcollection = New Xceed.Wpf.Toolkit.PropertyGrid.Attributes.ItemCollection From {
                    {ENUM_OUTPUT.NONE, str_OutputNone},
                    {ENUM_OUTPUT.BOTH, str_OutputBoth},
                    {ENUM_OUTPUT.REPORT, str_OutputReport},
                    {ENUM_OUTPUT.STATISTICS, str_OutputStatistics}
                }
            Catch ex As Exception
                MessageBox.Show(ex.Message, "OuputCase - GetValues()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            ' If a label lookup throws, the warning is shown and the empty collection created at
            ' the start is returned, leaving the grid with no choices.
            Return itemcollection
        End Function
    End Class

End Namespace
