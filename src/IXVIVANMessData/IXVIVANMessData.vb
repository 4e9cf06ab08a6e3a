' Holds serializable data classes for measurement records and their results; they only store and
' convert values and run no work of their own. K131 and K132 turn raw reference fields into short
' padded codes as soon as a value is assigned, and K131 joins two of those codes into one
' identifier. FolgeRekord bundles eleven sub-records per sequence entry, and IxvivanLNR keeps each
' coordinate both as text and as a Double. Kommentar holds numbered text lines and can copy itself
' deeply through a JSON round trip. Einzelteil, Region, Bereich, MessPunkt and FeatureData form a
' part hierarchy, oUID stores a Lo/Hi integer pair, and IXVIVANMessFeatures is the collection of
' elements.
Imports System.Collections.Generic
Imports System.Text.Json
Imports System.Windows
Imports GalraTix.ViewModel.ViewModel_Feature
Imports Common.Math

Namespace IXVIVANMessData
#Region "Folgerekord"

    ''' <summary>
    ''' Beinhaltet Messelement1
    ''' </summary>
    <Serializable()>
    Public Class K131

        ''' <summary>
        ''' Starts at 0 and is only changed through the setter below; nothing in this class derives
        ''' it from the parsed values.
        ''' </summary>
        Protected _InZeile As Integer = 0
        Public Property InZeile() As Integer
            Get
                Return _InZeile
            End Get
            Set(ByVal value As Integer)
                _InZeile = value
            End Set
        End Property


        ''' <summary>
        ''' Defaults to False, so a fresh K131 counts as absent until a caller sets it.
        ''' </summary>
        Protected _Exist As Boolean = False
        Public Property Exist() As Boolean
            Get
                Return _Exist
            End Get
            Set(ByVal value As Boolean)
                _Exist = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the converted form, not the raw input; the getter returns the code the setter
        ''' built.
        ''' </summary>
        Protected _ReferenzMesselement1_NrMessR As String
        Public Property ReferenzMesselement1_NrMessR() As String
            Get
                Return _ReferenzMesselement1_NrMessR
            End Get
            Set(ByVal Value As String)
                ' The value needs at least 8 characters, or Substring throws. CInt then fails if
                ' characters 3 to 8 are not numeric. Leading zeros disappear in the integer step.
                Dim iZahl As Integer = CInt(Value.Substring(2, 6))
                ' For example, "000007" gives 7 and "M07", and "000012" gives "M12". PadLeft never
                ' shortens the text, so 123 gives "M123".
                Dim Ergebnis As String = "M" & iZahl.ToString.PadLeft(2, "0"c)
                _ReferenzMesselement1_NrMessR = Ergebnis
            End Set
        End Property


        Protected _ReferenzMesselement1_PunktNr As String
        Public Property ReferenzMesselement1_PunktNr() As String
            Get
                Return _ReferenzMesselement1_PunktNr
            End Get
            Set(ByVal Value As String)
                ' Characters 3 to 8 are the number and character 2 is the sign, so the value must
                ' again be at least 8 characters long.
                Dim Ergebnis As String = Value.Substring(2, 6)
                Dim iZahl As Integer = CInt(Ergebnis)
                Dim sPrefixSign As String = Value.Substring(1, 1)

                ' A "-" gives the prefix L; any other sign, such as "+" or a blank, gives R.
                Select Case sPrefixSign
                    Case "-"
                        Ergebnis = "L"
                    Case Else
                        Ergebnis = "R"
                End Select

                ' For example, a value whose second character is "-" and whose number part is
                ' "000015" becomes "L0015". The same number with "+" becomes "R0015". Numbers
                ' above 9999 keep all their digits.
                Ergebnis &= iZahl.ToString.PadLeft(4, "0"c)
                _ReferenzMesselement1_PunktNr = Ergebnis
            End Set
        End Property
        ''' <summary>
        ''' Stores the "K"-prefixed, three-digit-padded code built by the setter.
        ''' </summary>
        Protected _ReferenzMesselement1_KNummer As String
        Public Property ReferenzMesselement1_KNummer() As String
            Get
                Return _ReferenzMesselement1_KNummer
            End Get
            Set(ByVal Value As String)
                ' Uses the same 8-character and numeric rules as the other setters. For example,
                ' "000042" gives "K042".
                Dim iZahl As Integer = CInt(Value.Substring(2, 6))
                Dim Ergebnis As String = "K" & iZahl.ToString.PadLeft(3, "0"c)
                _ReferenzMesselement1_KNummer = Ergebnis
            End Set
        End Property

        ''' <summary>
        ''' Methode zur Stringbildung des Vergleichsstrings zu Scannergebnissen/Result Datei
        ''' </summary>
        ''' <returns>String in der Form M01_L0001</returns>
        Public Function Get_RefFeatureID() As String
            ' Starts as an empty string, so the method returns "" if building the identifier
            ' throws.
            Dim ResultString As String = String.Empty
            Try
                ' Depends on both properties having been set first. If they are Nothing, VB
                ' concatenation treats them as empty, and the result is just "_". For example,
                ' "M01" and "L0001" give "M01_L0001".
                ResultString = ReferenzMesselement1_NrMessR & "_" & ReferenzMesselement1_PunktNr
            Catch ex As Exception
                ' On any exception, shows a warning dialog and goes on to return the empty result
                ' instead of rethrowing.
                MessageBox.Show(ex.Message, " Class K131 - Get_RefFeatureID()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return ResultString
        End Function
    End Class

    ''' <summary>
    ''' Beinhaltet Messelement2
    ''' </summary>
    <Serializable()>
    Public Class K132

        ''' <summary>
        ''' Unlike K131, this class has no explicit initializers, but the Integer and Boolean
        ''' defaults are the same: 0 and False.
        ''' </summary>
        Protected _InZeile As Integer
        Public Property InZeile() As Integer
            Get
                Return _InZeile
            End Get
            Set(ByVal value As Integer)
                _InZeile = value
            End Set
        End Property

        Protected _Exist As Boolean
        Public Property Exist() As Boolean
            Get
                Return _Exist
            End Get
            Set(ByVal value As Boolean)
                _Exist = value
            End Set
        End Property

        Protected _ReferenzMesselement2_NrMessR As String
        Public Property ReferenzMesselement2_NrMessR() As String
            Get
                Return _ReferenzMesselement2_NrMessR
            End Get
            Set(ByVal Value As String)
                ' Applies the same conversion as K131's NrMessR setter: characters 3 to 8 become
                ' an integer, which gets an "M" prefix and is padded to two digits.
                Dim iZahl As Integer = CInt(Value.Substring(2, 6))
                Dim Ergebnis As String = "M" & iZahl.ToString.PadLeft(2, "0"c)
                _ReferenzMesselement2_NrMessR = Ergebnis
            End Set
        End Property

        Protected _ReferenzMesselement2_PunktNr As String
        Public Property ReferenzMesselement2_PunktNr() As String
            Get
                Return _ReferenzMesselement2_PunktNr
            End Get
            Set(ByVal Value As String)
                ' Ergebnis briefly holds the six-character number text and is then overwritten
                ' with the "L" or "R" prefix. A "-" in the second character gives "L"; any other
                ' character gives "R".
                Dim Ergebnis As String = Value.Substring(2, 6)
                Dim iZahl As Integer = CInt(Ergebnis)
                Dim sPrefixSign As String = Value.Substring(1, 1)

                Select Case sPrefixSign
                    Case "-"
                        Ergebnis = "L"
                    Case Else
                        Ergebnis = "R"
                End Select

                ' The number is padded to four digits. For example, "000003" with sign "-" gives
                ' "L0003".
                Ergebnis &= iZahl.ToString.PadLeft(4, "0"c)
                _ReferenzMesselement2_PunktNr = Ergebnis
            End Set
        End Property

        Protected _ReferenzMesselement2_KNummer As String
        Public Property ReferenzMesselement2_KNummer() As String
            Get
                Return _ReferenzMesselement2_KNummer
            End Get
            Set(ByVal Value As String)
                ' Gives a "K" prefix padded to three digits. For example, "000005" gives "K005".
                Dim iZahl As Integer = CInt(Value.Substring(2, 6))
                Dim Ergebnis As String = "K" & iZahl.ToString.PadLeft(3, "0"c)
                _ReferenzMesselement2_KNummer = Ergebnis
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Beinhaltet alle Daten, die durch eine Folge von Kxxx-Records definiert werden
    ''' </summary>
    ''' <remarks>
    ''' Zur Vereinfachung wäre die gesamte in PCM dargestellte Liste aller Messelemente und
    ''' Zusatzanweisungen eine Liste von "Folgerekorden"
    ''' </remarks>


    <Serializable()>
    Public Class FolgeRekord
        ''' <summary>
        ''' Each of the eleven sub-record properties is created with the record, so none is Nothing
        ''' unless a caller assigns Nothing.
        ''' </summary>
        Public Property K102() As K102 = New K102()
        Public Property K103() As K103 = New K103()
        Public Property K104() As K104 = New K104()
        Public Property K105() As K105 = New K105()
        Public Property K106() As K106 = New K106()
        Public Property K111() As K111 = New K111()
        Public Property K112() As K112 = New K112()
        Public Property K121() As K121 = New K121()
        Public Property K122() As K122 = New K122()
        Public Property K131() As K131 = New K131()
        Public Property K132() As K132 = New K132()


    End Class


    ''' <summary>
    ''' Beinhaltet alle Daten, die sich zu einem Messpunkt im Rohdatensatz finden
    ''' </summary>
    <Serializable()>
    Public Class IxvivanLNR

        ''' <summary>
        ''' IxvivanLNR fields start as Nothing unless they have an initializer.
        ''' </summary>
        Protected _LRN As String
        Public Property LRN() As String
            Get
                Return _LRN
            End Get
            Set(ByVal value As String)
                _LRN = value
            End Set
        End Property

        Protected _Messpunktnummer As String
        Public Property Messpunktnummer() As String
            Get
                Return _Messpunktnummer
            End Get
            Set(ByVal value As String)
                _Messpunktnummer = value
            End Set
        End Property

        Protected _MesspunktIndex As String
        Public Property MesspunktIndex() As String
            Get
                Return _MesspunktIndex
            End Get
            Set(ByVal value As String)
                _MesspunktIndex = value
            End Set
        End Property

        ''' <summary>
        ''' The text coordinates strX, strY, strZ and strW are separate from dblX to dblW. Setting
        ''' one form never updates the other, so callers must keep them in step.
        ''' </summary>
        Protected _strX As String
        Public Property strX() As String
            Get
                Return _strX
            End Get
            Set(ByVal value As String)
                _strX = value
            End Set
        End Property

        Protected _strY As String
        Public Property strY() As String
            Get
                Return _strY
            End Get
            Set(ByVal value As String)
                _strY = value
            End Set
        End Property

        Protected _strZ As String
        Public Property strZ() As String
            Get
                Return _strZ
            End Get
            Set(ByVal value As String)
                _strZ = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as a string of 15 blanks rather than Nothing, so reading it before assignment
        ''' gives those blanks.
        ''' </summary>
        Protected _AttributZuMesselement As String = String.Empty.PadRight(15, " "c)
        Public Property AttributZuMesselement() As String
            Get
                Return _AttributZuMesselement
            End Get
            Set(ByVal value As String)
                _AttributZuMesselement = value
            End Set
        End Property

        Protected _strW As String
        Public Property strW() As String
            Get
                Return _strW
            End Get
            Set(ByVal value As String)
                _strW = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as an empty string, unlike the other text coordinates, which start as Nothing.
        ''' </summary>
        Protected _strK As String = String.Empty
        Public Property strK() As String
            Get
                Return _strK
            End Get
            Set(ByVal value As String)
                _strK = value
            End Set
        End Property

        ''' <summary>
        ''' Starts at 0.0. It is not parsed from strX.
        ''' </summary>
        Protected _dblX As Double
        Public Property dblX() As Double
            Get
                Return _dblX
            End Get
            Set(ByVal value As Double)
                _dblX = value
            End Set
        End Property

        Protected _dblY As Double
        Public Property dblY() As Double
            Get
                Return _dblY
            End Get
            Set(ByVal value As Double)
                _dblY = value
            End Set
        End Property

        Protected _dblZ As Double
        Public Property dblZ() As Double
            Get
                Return _dblZ
            End Get
            Set(ByVal value As Double)
                _dblZ = value
            End Set
        End Property

        Protected _dblW As Double
        Public Property dblW() As Double
            Get
                Return _dblW
            End Get
            Set(ByVal value As Double)
                _dblW = value
            End Set
        End Property
    End Class

#End Region

#Region "Nur für Kommentare"
    ''' <summary>
    ''' Einzelne Zeile mit zugehöriger Zeilennummer
    ''' </summary>

    <Serializable()>
    Public Class InLine
        ''' <summary>
        ''' Line counter, stored as a Long. It stays 0 unless a caller sets it, even with the
        ''' one-argument constructor.
        ''' </summary>
        Private _LfdNr As Long
        Private _Line As String
        ''' <summary>
        ''' Change flag. It starts False, and nothing in this class sets it when Line changes.
        ''' </summary>
        Private _blGeändert As Boolean


        ''' <summary>
        ''' The parameterless constructor leaves Line as Nothing. JSON deserialization in
        ''' Kommentar.DeepCopy uses this constructor.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Sub New(ByVal sLine As String)
            ' Assigns through the property, which only stores the text.
            Line = sLine
        End Sub

        Public Property LfdNr() As Long
            Get
                Return _LfdNr
            End Get
            Set(ByVal value As Long)
                _LfdNr = value
            End Set
        End Property

        Public Property Line() As String
            Get
                Return _Line
            End Get
            Set(ByVal value As String)
                _Line = value
            End Set
        End Property

        Public Property blGeändert() As Boolean
            Get
                Return _blGeändert
            End Get
            Set(ByVal Value As Boolean)
                _blGeändert = Value

            End Set
        End Property
    End Class

#End Region

#Region "Struktur PCM"

    ''' <summary>
    ''' A name paired with its own UID instance. Each OneLabel creates a fresh UID object, so two
    ''' labels never share one by default.
    ''' </summary>
    <Serializable()>
    Public Class OneLabel
        Private _Name As String

        Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        ''' <summary>
        ''' This is a public field, not a property, so Kommentar-style JSON copies only include it
        ''' when fields are enabled.
        ''' </summary>
        Public UID As New UID
    End Class


    ''' <summary>
    ''' A named label with four OneLabel slots (S, E, SK, EK), an Ok flag and five text fields.
    ''' </summary>
    <Serializable()>
    Public Class StruktLabel

        Private _Name As String
        ''' <summary>
        ''' S, E, SK and EK each get their own new OneLabel, so they are not Nothing until a setter
        ''' replaces them.
        ''' </summary>
        Private _S As New OneLabel
        Private _E As New OneLabel
        Private _SK As New OneLabel
        Private _EK As New OneLabel
        ''' <summary>
        ''' Defaults to False. Nothing in this class sets it from the other fields.
        ''' </summary>
        Private _Ok As Boolean
        Private _sSNR As String
        Private _sRegion As String
        Private _sLRF As String
        Private _sBereich As String
        Private _sPNr As String

        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property

        Public Property S() As OneLabel
            Get
                Return _S
            End Get
            Set(ByVal Value As OneLabel)
                _S = Value
            End Set
        End Property

        Public Property E() As OneLabel
            Get
                Return _E
            End Get
            Set(ByVal Value As OneLabel)
                _E = Value
            End Set
        End Property

        Public Property SK() As OneLabel
            Get
                Return _SK
            End Get
            Set(ByVal Value As OneLabel)
                _SK = Value
            End Set
        End Property

        Public Property EK() As OneLabel
            Get
                Return _EK
            End Get
            Set(ByVal Value As OneLabel)
                _EK = Value
            End Set
        End Property

        Public Property Ok() As Boolean
            Get
                Return _Ok
            End Get
            Set(ByVal Value As Boolean)
                _Ok = Value
            End Set
        End Property

        Public Property sSNR() As String
            Get
                Return _sSNR
            End Get
            Set(ByVal value As String)
                _sSNR = value
            End Set
        End Property

        Public Property sRegion() As String
            Get
                Return _sRegion
            End Get
            Set(ByVal value As String)
                _sRegion = value
            End Set
        End Property

        Public Property sLRF() As String
            Get
                Return _sLRF
            End Get
            Set(ByVal value As String)
                _sLRF = value
            End Set
        End Property

        Public Property sBereich() As String
            Get
                Return _sBereich
            End Get
            Set(ByVal value As String)
                _sBereich = value
            End Set
        End Property

        Public Property sPNr() As String
            Get
                Return _sPNr
            End Get
            Set(ByVal value As String)
                _sPNr = value
            End Set
        End Property
    End Class


#End Region
#Region "Kern des IXVIVAN-Skriptes"
#Region "Alternativen zum IXVIVAN-Skript: XML"
    ''' <summary>
    ''' Listenform für mehrere Zeilen
    ''' </summary>

    <Serializable()>
    Public Class Kommentar
        Implements ICloneable
        ''' <summary>
        ''' The auto-property starts with an empty list, so Item is never Nothing after construction
        ''' unless it is replaced.
        ''' </summary>
        Public Property Item() As New List(Of InLine)
        Public Property Present() As Boolean


        Public Function DeepCopy() As Kommentar
            ' IncludeFields lets the serializer also pick up public fields, not just properties.
            Dim options = New JsonSerializerOptions() With {
                .IncludeFields = True
            }
            ' Serializes this object to JSON and reads it back, which builds a new list and new
            ' InLine objects. Changes to the copy then do not affect the original. Only members
            ' that the JSON serializer can read and write survive the copy.
            Return JsonSerializer.Deserialize(Of Kommentar)(JsonSerializer.Serialize(Me, options), options)
        End Function

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone is shallow: the clone shares the same Item list and InLine objects
            ' with the original. Use DeepCopy when the copy will be edited.
            Return Me.MemberwiseClone()
        End Function

    End Class
#End Region
#End Region

#Region "PMF-Daten als Ersatz"

    ''' <summary>
    ''' Hierarchisierung der Dreh-Fräsbearbeitung
    ''' </summary>
    ''' <remarks>
    ''' Jeder Einzelteil enthält eine Liste von Regionen,
    ''' zu jeder Region eine Liste von Bereichen (Innendurchmesser, Außendurchmesser,...),
    ''' zu jedem Bereich eine Liste von Messpunkten (K116) </remarks>

    <Serializable()>
    Public Class Einzelteil
        ''' <summary>
        ''' Part number text, exposed through TeilNr.
        ''' </summary>
        Private _TeilNr As String
        Public UID As New UID
        ''' <summary>
        ''' Public field that starts empty. It is the top level of the part, region, area and point
        ''' hierarchy.
        ''' </summary>
        Public Regionen As New List(Of Region)
#Region "Eigenschaften"
        Public Property TeilNr() As String
            Get
                Return _TeilNr
            End Get
            Set(ByVal value As String)
                _TeilNr = value
            End Set
        End Property
#End Region
    End Class
    ''' <summary>
    ''' One region, whose name is exposed through py; its area list and UID are private.
    ''' </summary>
    <Serializable()>
    Public Class Region
        Private _Region As String  ' In Regionen Innenglocke, Aussenglocke, ... werden unterteilt
        ''' <summary>
        ''' Private, and only initialized here; no member of Region exposes or fills it.
        ''' </summary>
        Private Bereiche As New List(Of Bereich)
        Private UID As New UID
        Public Property py() As String
            Get
                Return _Region
            End Get
            Set(ByVal value As String)
                _Region = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' One area, whose extent text is exposed through pz.
    ''' </summary>
    <Serializable()>
    Public Class Bereich

        Private _Bereich As String ' Bereich = Ausdehnung z. B. ID= -50.45 .. -40.33
        ''' <summary>
        ''' Private point list, created empty; Bereich has no member that reads or adds to it.
        ''' </summary>
        Private MessPunkte As New List(Of MessPunkt)

        Private UID As New UID
#Region "Eigenschaften"
        Public Property pz() As String
            Get
                Return _Bereich
            End Get
            Set(ByVal value As String)
                _Bereich = value
            End Set
        End Property
#End Region
    End Class
    ''' <summary>
    ''' One measured point with its text label (qa), an LRF value and a center point.
    ''' </summary>
    <Serializable()>
    Public Class MessPunkt

        Protected _MessPunkt As String
        Protected _LRF As String

        ''' <summary>
        ''' Created with the object, so Center is not Nothing by default.
        ''' </summary>
        Protected _Center As New WAI.Point
#Region "Eigenschaften"
        Public Property qa() As String
            Get
                Return _MessPunkt
            End Get
            Set(ByVal value As String)
                _MessPunkt = value
            End Set
        End Property

        Public Property LRF() As String
            Get
                Return _LRF
            End Get
            Set(ByVal value As String)
                _LRF = value
            End Set
        End Property

        Public Property Center() As WAI.Point
            Get
                Return _Center
            End Get
            Set(ByVal value As WAI.Point)
                _Center = value
            End Set
        End Property
#End Region
        Private UID As New UID
    End Class

    ''' <summary>
    ''' Gathers one feature's geometry, its two measured points and its dimension collections,
    ''' identified by the ID auto-property.
    ''' </summary>
    <Serializable()>
    Public Class FeatureData

        Public Property ID() As String

        ''' <summary>
        ''' Protected Friend fields can be set directly within the assembly, which bypasses the
        ''' property setters below.
        ''' </summary>
        Protected Friend _CenterTheo As New WAI.Point
        Protected Friend _CenterTarg As New WAI.Point
        Protected Friend _SurfVector As New WAI.Vektor3
        Protected Friend _RichtungsVektor As New WAI.Vektor3
        Protected Friend _Länge As Double

        Protected Friend _Breite As Double
        Protected Friend _Durchmesser As Double

        ''' <summary>
        ''' Two separate MessPunkt instances are created per feature, so Messpunkt_121 and
        ''' Messpunkt_122 never share an object by default.
        ''' </summary>
        Protected Friend _Messpunkt_121 As New MessPunkt
        Protected Friend _Messpunkt_122 As New MessPunkt

        Protected _InternalMoves As New List(Of InternalMove)
        ''' <summary>
        ''' This is the only reference field here with no initializer, so InternalDimension is
        ''' Nothing until assigned, while the other collections start empty.
        ''' </summary>
        Protected _InternalDimension As LocationDimensionClass
        Protected _LocationDimensions As New LocationDimensionsClass
        Protected _DistanceDimensions As New DistanceDimensionsClass
        ''' <summary>
        ''' Starts as an empty list of strings.
        ''' </summary>
        Protected _ReferencedFeatures As New List(Of String)

#Region "Eigenschaften"

        Public Property CenterTheo() As WAI.Point
            Get
                Return _CenterTheo
            End Get
            Set(ByVal value As WAI.Point)
                _CenterTheo = value
            End Set
        End Property

        Public Property CenterTarg() As WAI.Point
            Get
                Return _CenterTarg
            End Get
            Set(ByVal value As WAI.Point)
                _CenterTarg = value
            End Set
        End Property

        Public Property SurfVector() As WAI.Vektor3
            Get
                Return _SurfVector
            End Get
            Set(ByVal value As WAI.Vektor3)
                _SurfVector = value
            End Set
        End Property

        Public Property RichtungsVektor() As WAI.Vektor3
            Get
                Return _RichtungsVektor
            End Get
            Set(ByVal value As WAI.Vektor3)
                _RichtungsVektor = value
            End Set
        End Property

        Public Property Länge() As Double
            Get
                Return _Länge
            End Get
            Set(ByVal value As Double)
                _Länge = value
            End Set
        End Property

        Public Property Breite() As Double
            Get
                Return _Breite
            End Get
            Set(ByVal value As Double)
                _Breite = value
            End Set
        End Property

        Public Property Durchmesser() As Double
            Get
                Return _Durchmesser
            End Get
            Set(ByVal value As Double)
                _Durchmesser = value
            End Set
        End Property

        Public Property Messpunkt_121() As MessPunkt
            Get
                Return _Messpunkt_121
            End Get
            Set(ByVal value As MessPunkt)
                _Messpunkt_121 = value
            End Set
        End Property

        Public Property Messpunkt_122() As MessPunkt
            Get
                Return _Messpunkt_122
            End Get
            Set(ByVal value As MessPunkt)
                _Messpunkt_122 = value
            End Set
        End Property

        Public Property InternalMoves() As List(Of InternalMove)
            Get
                Return _InternalMoves
            End Get
            Set(ByVal value As List(Of InternalMove))
                _InternalMoves = value
            End Set
        End Property

        Public Property InternalDimension() As LocationDimensionClass
            Get
                Return _InternalDimension
            End Get
            Set(ByVal value As LocationDimensionClass)
                _InternalDimension = value
            End Set
        End Property

        Public Property LocationDimensions() As LocationDimensionsClass
            Get
                Return _LocationDimensions
            End Get
            Set(ByVal value As LocationDimensionsClass)
                _LocationDimensions = value
            End Set
        End Property

        Public Property DistanceDimensions() As DistanceDimensionsClass
            Get
                Return _DistanceDimensions
            End Get
            Set(ByVal value As DistanceDimensionsClass)
                _DistanceDimensions = value
            End Set
        End Property

        Public Property ReferencedFeatures() As List(Of String)
            Get
                Return _ReferencedFeatures
            End Get
            Set(ByVal value As List(Of String))
                _ReferencedFeatures = value
            End Set
        End Property
#End Region

    End Class


#End Region
    ''' <summary>
    ''' Dient als Ersatz für die L*C-Unique ID
    ''' </summary>

    <Serializable()>
    Public Class oUID
        ''' <summary>
        ''' Lo and Hi together form the stored identifier pair.
        ''' </summary>
        Protected _Lo As Integer
        Public Property Lo() As Integer
            Get
                Return _Lo
            End Get
            Set(ByVal value As Integer)
                _Lo = value
            End Set
        End Property

        Protected _Hi As Integer
        Public Property Hi() As Integer
            Get
                Return _Hi
            End Get
            Set(ByVal value As Integer)
                _Hi = value
            End Set
        End Property

        ''' <summary>
        ''' The parameterless constructor leaves both Lo and Hi at 0.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Sub New(ByRef cmd As PCDLRN.Command)
            ' Passes the Hi and Lo properties ByRef. VB copies the values the command writes back
            ' through the setters after the call returns. Here Hi comes first, but the two-integer
            ' constructor below takes Lo first.
            cmd.GetUniqueID(Hi, Lo)
        End Sub
        ''' <summary>
        ''' The argument order is (Lo, Hi). For example, New oUID(5, 9) gives Lo = 5 and Hi = 9.
        ''' </summary>
        Public Sub New(ByVal iLo As Integer, ByVal iHi As Integer)
            _Lo = iLo
            _Hi = iHi
        End Sub
    End Class
End Namespace

Namespace IXVIVANMessData
    ''' <summary>
    ''' Adds no members. It is the base collection type fixed to IXVIVANMessElement items.
    ''' </summary>
    Public Class IXVIVANMessFeatures
        Inherits Common.MTObservableCollection.MTObservableCollection(Of IXVIVANMessElement)
    End Class
End Namespace
