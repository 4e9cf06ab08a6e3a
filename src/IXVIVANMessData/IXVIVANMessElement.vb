' IXVIVANMessElement collects everything known about one measurement element: settings, status
' flags, address names, part, area and region records, inline and numeric lists, tolerance and
' follow-up records, comments, FMK name and modal data. Create_ReferencedFeatures takes
' SNR.TeilNr, SNR.FeatureIndex and Bereich.Bereichsnummer, plus the region and point numbers from
' FolgeRekord.K131 and K132. It passes them to Get_FinalName, and IXVIVANMessSettings.IDTyp
' selects the short or long name format. Both methods report failures in a WPF message box and do
' not raise them. The Image field is excluded from serialization.
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports GalraTix.ViewModel

Namespace IXVIVANMessData
#Region "IXVIVANMessElement"


    <Serializable()>
    Public Class IXVIVANMessElement

        ''' <summary>
        ''' Every field that has a New initializer is created here, including default settings, so
        ''' IXVIVANMessSettings is not Nothing for Get_FinalName.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' This constructor swaps the default settings for the ones passed in, and their IDTyp then
        ''' decides the name format in Get_FinalName.
        ''' </summary>
        Public Sub New(ByRef _IXVIVANMessProperties As IXVIVANMessProperties.IXVIVANMessProperties)
            Try
                _IXVIVANMessSettings = _IXVIVANMessProperties
            Catch ex As Exception
                MessageBox.Show(ex.Message, "IXVIVANMessElement - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub

        ''' <summary>
        ''' Only the image is taken from the argument; every other field keeps its initializer
        ''' value.
        ''' </summary>
        Public Sub New(ByRef Image As BitmapImage)
            _Image = Image
        End Sub

        ''' <summary>
        ''' The argument is stored as it is; none of its properties are copied into this element.
        ''' </summary>
        Public Sub New(ByRef IXVIVANMessElement As IXVIVANMessElement)
            _IXVIVANMessElement = IXVIVANMessElement
        End Sub

#Region "Properties"

        Protected _Status As New ElementStatus
        Public Property Feature As FeatureData = New FeatureData
        ''' <summary>
        ''' Default settings exist from construction, so IDTyp can be read even when the settings
        ''' constructor is not used.
        ''' </summary>
        Protected _IXVIVANMessSettings As GalraTix.IXVIVANMessProperties.IXVIVANMessProperties = New GalraTix.IXVIVANMessProperties.IXVIVANMessProperties

        ''' <summary>
        ''' The arm assignment stays NOTDEFINED until a caller sets ARM1, ARM2 or BOTHARMS.
        ''' </summary>
        Protected _ArmAssignment As ENUM_ARMASSIGNMENT = ENUM_ARMASSIGNMENT.NOTDEFINED
        Public Enum ENUM_ARMASSIGNMENT
            ARM1
            ARM2
            BOTHARMS
            NOTDEFINED
        End Enum

        Protected _IsNotMeasured As Boolean
        ''' <summary>
        ''' LineNrInSOL is 0 until it is assigned, and 0 cannot be told apart from a line number
        ''' that was never set.
        ''' </summary>
        Protected _LineNrInSOL As Integer
        Public Property IXVIVANMessSettings() As GalraTix.IXVIVANMessProperties.IXVIVANMessProperties
            Get
                Return _IXVIVANMessSettings
            End Get
            Set(ByVal value As GalraTix.IXVIVANMessProperties.IXVIVANMessProperties)
                _IXVIVANMessSettings = value
            End Set
        End Property
        Public Property ArmAssignment() As ENUM_ARMASSIGNMENT
            Get
                Return _ArmAssignment
            End Get
            Set(ByVal value As ENUM_ARMASSIGNMENT)
                _ArmAssignment = value
            End Set
        End Property
        Public Property IsNotMeasured() As Boolean
            Get
                Return _IsNotMeasured
            End Get
            Set(ByVal value As Boolean)
                _IsNotMeasured = value
            End Set
        End Property
        Public Property LineNrInSOL() As Integer
            Get
                Return _LineNrInSOL
            End Get
            Set(ByVal value As Integer)
                _LineNrInSOL = value
            End Set
        End Property


        ''' <summary>
        ''' Binary serialization skips this field and does not run field initializers when it
        ''' restores an object. After deserialization Image is therefore Nothing, not an empty
        ''' bitmap.
        ''' </summary>
        <NonSerialized()>
        Protected _Image As New BitmapImage
        Public Property Image() As BitmapImage
            Get
                Return _Image
            End Get
            Set(ByVal Value As BitmapImage)
                _Image = Value
            End Set
        End Property
        Protected _IXVIVANMessElement As IXVIVANMessElement
        Public Property Status() As ElementStatus
            Get
                Return _Status
            End Get
            Set(ByVal value As ElementStatus)
                _Status = value
            End Set
        End Property
        ''' <summary>
        ''' Index is a Long that defaults to 0, and nothing in this class assigns it.
        ''' </summary>
        Protected _Index As Long
        Public Property Index() As Long
            Get
                Return _Index
            End Get
            Set(ByVal Value As Long)
                _Index = Value
            End Set
        End Property
        Protected _IsSupported As Boolean
        Public Property IsSupported() As Boolean
            Get
                Return _IsSupported
            End Get
            Set(ByVal Value As Boolean)
                _IsSupported = Value
            End Set
        End Property
        Protected _Label As New StruktLabel
        Public Property Label() As StruktLabel
            Get
                Return _Label
            End Get
            Set(ByVal value As StruktLabel)
                _Label = value
            End Set
        End Property
        ''' <summary>
        ''' InLines and InLinesAusPP are separate lists, both created empty; adding to one does not
        ''' affect the other.
        ''' </summary>
        Protected _InLines As New List(Of InLine)
        Public Property InLines() As List(Of InLine)
            Get
                Return _InLines
            End Get
            Set(ByVal value As List(Of InLine))
                _InLines = value
            End Set
        End Property
        Protected _InLinesAusPP As New List(Of InLine)
        Public Property InLinesAusPP() As List(Of InLine)
            Get
                Return _InLinesAusPP
            End Get
            Set(ByVal value As List(Of InLine))
                _InLinesAusPP = value
            End Set
        End Property
        Protected _Adresse As New Adresse
        Public Property Adresse() As Adresse
            Get
                Return _Adresse
            End Get
            Set(ByVal value As Adresse)
                _Adresse = value
            End Set
        End Property
        Protected _SNR As New SNR
        Public Property SNR() As SNR
            Get
                Return _SNR
            End Get
            Set(ByVal value As SNR)
                _SNR = value
            End Set
        End Property

        Protected _Bereich As New IxvivanH
        Public Property Bereich() As IxvivanH
            Get
                Return _Bereich
            End Get
            Set(ByVal value As IxvivanH)
                _Bereich = value
            End Set
        End Property

        Protected _Region As New MessregionsKennung
        Public Property Region() As MessregionsKennung
            Get
                Return _Region
            End Get
            Set(ByVal value As MessregionsKennung)
                _Region = value
            End Set
        End Property
        ''' <summary>
        ''' NummerischeDaten and NummerischeDatenAusPP are separate lists of IxvivanLNR, both
        ''' created empty at construction.
        ''' </summary>
        Protected _NummerischeDaten As New List(Of IxvivanLNR)
        Public Property NummerischeDaten() As List(Of IxvivanLNR)
            Get
                Return _NummerischeDaten
            End Get
            Set(ByVal value As List(Of IxvivanLNR))
                _NummerischeDaten = value
            End Set
        End Property
        Protected _NummerischeDatenAusPP As New List(Of IxvivanLNR)
        Public Property NummerischeDatenAusPP() As List(Of IxvivanLNR)
            Get
                Return _NummerischeDatenAusPP
            End Get
            Set(ByVal value As List(Of IxvivanLNR))
                _NummerischeDatenAusPP = value
            End Set
        End Property
        Protected _ToleranzRekord As New ToleranzRekord
        Public Property ToleranzRekord() As ToleranzRekord
            Get
                Return _ToleranzRekord
            End Get
            Set(ByVal value As ToleranzRekord)
                _ToleranzRekord = value
            End Set
        End Property

        ''' <summary>
        ''' Create_ReferencedFeatures reads its two reference region and point numbers from K131 and
        ''' K132 of this record.
        ''' </summary>
        Private _FolgeRekord As New FolgeRekord
        Public Property FolgeRekord() As FolgeRekord
            Get
                Return _FolgeRekord
            End Get
            Set(ByVal value As FolgeRekord)
                _FolgeRekord = value
            End Set
        End Property
        ''' <summary>
        ''' Prozentkommentar and Slashkommentar have no initializer and stay Nothing until assigned.
        ''' </summary>
        Protected _Prozentkommentar As Kommentar
        Public Property Prozentkommentar() As Kommentar
            Get
                Return _Prozentkommentar
            End Get
            Set(ByVal value As Kommentar)
                _Prozentkommentar = value
            End Set
        End Property
        Protected _Slashkommentar As Kommentar
        Public Property Slashkommentar() As Kommentar
            Get
                Return _Slashkommentar
            End Get
            Set(ByVal value As Kommentar)
                _Slashkommentar = value
            End Set
        End Property
        Protected _FMKName As New FMKName
        Public Property FMKName() As FMKName
            Get
                Return _FMKName
            End Get
            Set(ByVal value As FMKName)
                _FMKName = value
            End Set
        End Property
        Protected _Modals As New Modals
        Public Property Modals() As Modals
            Get
                Return _Modals
            End Get
            Set(ByVal value As Modals)
                _Modals = value
            End Set
        End Property
        ''' <summary>
        ''' ReferencedFeatures is Nothing until Create_ReferencedFeatures succeeds or a caller
        ''' assigns a list.
        ''' </summary>
        Protected _ReferencedFeatures As List(Of String)
        Public Property ReferencedFeatures() As List(Of String)
            Get
                Return _ReferencedFeatures
            End Get
            Set(ByVal value As List(Of String))
                _ReferencedFeatures = value
            End Set
        End Property

#End Region
        ''' <summary>
        ''' Get_FinalName catches its own exceptions, so a bad format still returns True with empty
        ''' names. The method returns False only when something fails here, for example when SNR,
        ''' FolgeRekord or K131 is Nothing, and the existing list then stays untouched.
        ''' </summary>
        Public Function Create_ReferencedFeatures() As Boolean
            Create_ReferencedFeatures = False
            Try
                Dim FinalName1 As String = Get_FinalName(SNR.TeilNr, FolgeRekord.K131.ReferenzMesselement1_NrMessR, Bereich.Bereichsnummer, FolgeRekord.K131.ReferenzMesselement1_PunktNr, SNR.FeatureIndex)
                Dim FinalName2 As String = Get_FinalName(SNR.TeilNr, FolgeRekord.K132.ReferenzMesselement2_NrMessR, Bereich.Bereichsnummer, FolgeRekord.K132.ReferenzMesselement2_PunktNr, SNR.FeatureIndex)

                ' A new list is made on each call, so an old list held elsewhere keeps its old
                ' names. Index 0 always comes from K131 and index 1 from K132.
                ReferencedFeatures = New List(Of String)
                ReferencedFeatures.Add(FinalName1)
                ReferencedFeatures.Add(FinalName2)
                Create_ReferencedFeatures = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "IXVIVANMessElement - Create_ReferencedFeatures()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Function
        ''' <summary>
        ''' Builds a feature name in the scheme chosen by IXVIVANMessSettings.IDTyp. An IDTyp other
        ''' than short or long gives an empty string. Any exception also gives an empty string and
        ''' is shown in a message box instead of being raised.
        ''' </summary>
        Function Get_FinalName(ByVal TeilNr As String, ByVal Messregion As String, ByVal Bereich As String, ByVal Messpunktnummer As String, ByVal FeatureIndex As String) As String
            ' The empty default is what callers get when IDTyp matches no case or when an
            ' exception is caught.
            Get_FinalName = String.Empty
            Try
                Dim FinalName As String = String.Empty
                ' The Select has no Case Else, so any other IDTyp leaves FinalName empty.
                Select Case IXVIVANMessSettings.IDTyp
                    Case ENUM_ID_TYP.TYP_SHORT
                        ' Messpunktnummer needs at least 5 characters and Messregion at least 3,
                        ' or Substring throws and the name comes back empty. For example, point
                        ' "P0010" and region "M03" give "P" & "03" & "0010" = "P030010", and any
                        ' characters after those are dropped.
                        FinalName = Messpunktnummer.Substring(0, 1) & Messregion.Substring(1, 2) & Messpunktnummer.Substring(1, 4)
                        ' In the short form the index is appended with no separator, so
                        ' FeatureIndex "X" turns "P030010" into "P030010X".
                        If Not String.IsNullOrEmpty(FeatureIndex) Then
                            FinalName &= FeatureIndex
                        End If

                    Case ENUM_ID_TYP.TYP_LONG
                        ' The parts are joined with "_". For example, "A1", "M03", "B2" and
                        ' "P0010" give "A1_M03_B2_P0010". A Nothing part joins as an empty string,
                        ' so a missing region gives "A1__B2_P0010".
                        FinalName = TeilNr & "_" & Messregion & "_" & Bereich & "_" & Messpunktnummer
                        If Not String.IsNullOrEmpty(FeatureIndex) Then
                            FinalName &= "_" & FeatureIndex
                        End If
                End Select

                ' The built name is returned only when no exception occurred; otherwise the empty
                ' default from the start of the method stands.
                Get_FinalName = FinalName
            Catch ex As Exception
                MessageBox.Show(ex.Message, "IXVIVANMessElement - Get_FinalName()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Function
    End Class
#End Region

End Namespace
