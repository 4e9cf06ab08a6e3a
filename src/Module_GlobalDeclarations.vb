' Holds program-wide shared state: lists of parsed data, a shared scale transform, unit constants,
' placeholder images, regexes built once from stored patterns, and one helper that shows an
' exception in a message box. Module members are shared, so every caller sees the same instances
' for the whole run. All field initializers run together when the module is first touched, so an
' invalid pattern at 76 to 87 makes that first access throw.
Imports System
Imports System.IO
Imports System.Windows
Imports System.Windows.Media
Imports System.Reflection
Imports System.Windows.Media.Imaging
Imports GalraTix.ViewModel
Imports System.Diagnostics
Imports System.Text.RegularExpressions

Module Module_GlobalDeclarations

    ''' <summary>
    ''' Starts empty and keeps its contents across calls until some caller clears it.
    ''' </summary>
    Public m_ixvivanStruktPP As New List(Of IXVIVANMessData.Einzelteil)

    ''' <summary>
    ''' A single instance, so changing its ScaleX or ScaleY affects every element that uses it.
    ''' </summary>
    Friend m_ScaleValue As New ScaleTransform
    Public Const MAXINDEX As Integer = 99999
    ''' <summary>
    ''' UNIT_MM is ten times UNIT_WIN and a thousand times UNIT_VEC.
    ''' </summary>
    Public Const UNIT_MM As Double = 0.01
    Public Const UNIT_WIN As Double = 0.001
    Public Const UNIT_VEC As Double = 0.00001

    Public m_ppLabels As New List(Of IXVIVANMessData.OneLabel)

    Public m_SNRListAusSOLDatei As New List(Of IXVIVANMessData.OneSNR)
    Public m_SNRListAusPP As New List(Of IXVIVANMessData.OneSNR)
    ''' <summary>
    ''' Starts False and is never set in this module.
    ''' </summary>
    Public m_IsHeaderWrittenAlready As Boolean = False

    ''' <summary>
    ''' Nothing until assigned, so using it first raises a NullReferenceException.
    ''' </summary>
    Public m_FS As FileStream

    Friend m_FlowDoc As New System.Windows.Documents.FlowDocument

    ''' <summary>
    ''' Also Nothing until assigned.
    ''' </summary>
    Public m_TL As TextWriterTraceListener
    Public ixvivanK121 As New Common.Math.WAI.Vektor3
    Public ixvivanK122 As New Common.Math.WAI.Vektor3
    Public ixvivanK111 As New Common.Math.WAI.Vektor3
    Public ixvivanK112 As New Common.Math.WAI.Vektor3

    ''' <summary>
    ''' Each image is created empty with no source set. It shows nothing until it is loaded inside
    ''' BeginInit/EndInit. As a WPF object, it is tied to the thread that first touches this module
    ''' unless frozen.
    ''' </summary>
    Public m_Image_Auto_Surface As New BitmapImage()
    Public m_Image_Auto_Line As New BitmapImage()
    Public m_Image_Auto_Plane As New BitmapImage()
    Public m_Image_Auto_Circle As New BitmapImage()
    Public m_Image_Auto_Sphere As New BitmapImage()
    Public m_Image_Auto_Cylinder As New BitmapImage()
    Public m_Image_Auto_Cone As New BitmapImage()
    Public m_Image_Auto_RoundSlot As New BitmapImage()
    Public m_Image_Auto_SquareSlot As New BitmapImage()
    Public m_Image_Auto_Edge As New BitmapImage()
    Public m_Image_DimensionDistance As New BitmapImage()
    Public m_Image_DimensionLocation As New BitmapImage()
    Public m_Image_Angle As New BitmapImage()
    Public m_Image_Symmetry As New BitmapImage()
    Public m_Image_Parallelism As New BitmapImage()
    Public m_Image_Perpendicularity As New BitmapImage()
    Public m_Image_Angularity As New BitmapImage()
    Public m_Image_Straightness As New BitmapImage()
    Public m_Image_Flatness As New BitmapImage()
    Public m_Image_Coaxiality As New BitmapImage()
    Public m_Image_Runout As New BitmapImage()
    Public m_Image_TotalRunout As New BitmapImage()
    Public m_Image_ProfileLine As New BitmapImage()
    Public m_Image_ProfileSurface As New BitmapImage()
    Public m_Image_Unknown As New BitmapImage()
    Public m_Image_Header As New BitmapImage()

    ''' <summary>
    ''' Nothing until assigned; callers must set it before reading strings.
    ''' </summary>
    Friend StringRes As Localize.StringRes
    Friend m_DefaultIXVIVANMessSettings As String

    Friend Const CONST_BMWMESS As String = "BMWMESS_"

    Friend m_ixvivanHeader As IXVIVANMessData.IXVIVANMessKopfdaten
    ''' <summary>
    ''' Differs from CONST_BMWMESS above in both text and access level.
    ''' </summary>
    Public Const CONSTBMWMESS As String = "IXVIVAN-MESS  : "

    Public m_VM_Workspace As ViewModel_Workspace


    ''' <summary>
    ''' Each Regex is built once here and then reused, so the pattern is parsed only once per run.
    ''' </summary>
    Public m_regexNORDEVIKMessFeatureOld As New Regex(RegexPattern.m_PatternIXVIVANMessFeatureOld)
    Public m_regexNORDEVIKMessFeature As New Regex(RegexPattern.m_PatternIXVIVANMessFeature)
    Public m_regexNORDEVIKMessFeatureNewAndOld As New Regex(RegexPattern.m_PatternIXVIVANMessFeatureNewAndOld)
    Public m_regexNORDEVIKMessLabel_S As New Regex(RegexPattern.m_PatternIXVIVANMessLabel_S)
    Public m_regexNORDEVIKMessLabel_SK As New Regex(RegexPattern.m_PatternIXVIVANMessLabel_SK)
    Public m_regexNORDEVIKMessLabel_EK As New Regex(RegexPattern.m_PatternIXVIVANMessLabel_EK)
    Public m_regexNORDEVIKMessLabel_E As New Regex(RegexPattern.m_PatternIXVIVANMessLabel_E)
    Public m_regexNORDEVIKMessKopfdatenLabel_E As New Regex(RegexPattern.m_PatternIXVIVANMessKopfdatenLabel_E)
    Public m_regexNORDEVIKMessKopfdatenLabel_S As New Regex(RegexPattern.m_PatternIXVIVANMessKopfdatenLabel_S)
    Public m_regexNORDEVIKMessGruppen As New Regex(RegexPattern.m_PatternIXVIVANMessGruppen)
    Public m_regexNORDEVIKMessGruppen_S As New Regex(RegexPattern.m_PatternIXVIVANMessStartLabelFeatureHeader)
    Public m_regexNORDEVIKMessGruppen_E As New Regex(RegexPattern.m_PatternIXVIVANMessEndLabelFeatureHeader)

    ''' <summary>
    ''' Shows the exception text, then a blank line, then the caller-given name, with the assembly
    ''' name as caption. For example, passing "LoadFile" ends the message with "LoadFile".
    ''' </summary>
    Public Sub GenericExeptionMessage(ByVal locEx As Exception, ByVal sSubOrFunctionName As String)
        Try
            MessageBox.Show(locEx.Message & vbCrLf & vbCrLf & sSubOrFunctionName, Assembly.GetExecutingAssembly.GetName.Name, MessageBoxButton.OK, MessageBoxImage.Warning)
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "GenericExeptionMessage", Assembly.GetExecutingAssembly.GetName.Name, MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

    End Sub


End Module
