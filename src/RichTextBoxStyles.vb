' Holds a bindable list of named rich-text styles and saves or loads it as XML or JSON files. Each
' style keeps WPF colour, font family, size and typeface objects. For XML, these objects are
' hidden with XmlIgnore and written instead through string mirror properties and a string-only
' typeface structure, whose setters rebuild the WPF objects on load. The JSON path serializes the
' public properties with System.Text.Json and reports failures in message boxes instead of
' throwing, while exceptions from the XML path reach the caller.
Imports System.Xml.Serialization
Imports System.Windows
Imports System.Windows.Media
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Text.Json

<Serializable()>
Public Class RichTextBoxStyles
    Inherits ObservableCollection(Of GalraTix.RichTextBoxStyle)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Starts with a copy of the given items, so later changes to the passed collection do not show
    ''' up here.
    ''' </summary>
    Public Sub New(ByVal collection As System.Collections.Generic.ICollection(Of RichTextBoxStyle))
        MyBase.New(collection)
    End Sub

    Public Function ItemFromName(ByVal ItemName As String) As GalraTix.RichTextBoxStyle
        ' Linear search by ID. Returns Nothing when no style matches, and the first one in list
        ' order when several share the ID.
        ItemFromName = Nothing
        For Each s As GalraTix.RichTextBoxStyle In Items
            If s.ID = ItemName Then
                Return (s)
            End If
        Next
    End Function

    Public Sub XMLSerialize(ByVal Dateiname As String)
        ' The serializer writes each style through its public members not marked XmlIgnore, so
        ' colours, font family and typeface travel as the string mirror properties.
        Dim aSerialzer As XmlSerializer = New XmlSerializer(GetType(RichTextBoxStyles))
        ' The StreamWriter creates the file or overwrites an existing one.
        Using aStreamWriter As StreamWriter = New StreamWriter(Dateiname)
            aSerialzer.Serialize(aStreamWriter, Me)
            aStreamWriter.Flush()
            aStreamWriter.Close()
        End Using
    End Sub

    Public Shared Function XmlDeserialize(ByVal Dateiname As String) As RichTextBoxStyles
        Dim aSerialzer As XmlSerializer = New XmlSerializer(GetType(RichTextBoxStyles))
        Using aStreamReader As StreamReader = New StreamReader(Dateiname)
            ' While the serializer fills each style, the mirror properties' setters rebuild the
            ' WPF Color, FontFamily and FamilyTypeface objects.
            XmlDeserialize = DirectCast(aSerialzer.Deserialize(aStreamReader), RichTextBoxStyles)
        End Using
    End Function

    ''' <summary>
    ''' Options must match JsonSerialize: IncludeFields lets the public fields of
    ''' StructFamilyTypeface round-trip. Returns Nothing when the file is missing or reading fails;
    ''' failures are shown in a message box.
    ''' </summary>
    Public Shared Function JsonDeserialize(ByVal Dateiname As String) As RichTextBoxStyles

        JsonDeserialize = Nothing
        ' A missing file returns Nothing silently, without a message box.
        If File.Exists(Dateiname) Then
            Try
                Dim jsonString As String = File.ReadAllText(Dateiname)
                Dim options As New JsonSerializerOptions() With {.IncludeFields = True}
                ' System.Text.Json does not honour the XmlIgnore or XmlAttribute markers, so the
                ' JSON carries both the WPF-typed properties and their string mirrors.
                Dim obj As RichTextBoxStyles = JsonSerializer.Deserialize(Of RichTextBoxStyles)(jsonString, options)

                Return obj

            Catch ex As ArgumentNullException
                ' The narrower ArgumentNullException clause must stay ahead of the general one or
                ' it could never be reached. In both cases the result stays Nothing.
                MsgBox("The inventory could not be accessed")
            Catch ex As Exception
                MsgBox("The application failed to retrieve the inventory")
            End Try
        Else
            Return Nothing
        End If


    End Function

    Public Sub JsonSerialize(ByVal Dateiname As String)

        Try
            Dim options As New JsonSerializerOptions() With {.IncludeFields = True}

            Dim jsonString As String = JsonSerializer.Serialize(Of RichTextBoxStyles)(Me, options)

            ' WriteAllText replaces any existing file. On failure the message box is the only
            ' signal, because the method does not rethrow.
            File.WriteAllText(Dateiname, jsonString)

        Catch ex As ArgumentNullException
            MsgBox("The inventory could not be accessed")
        Catch ex As Exception
            MsgBox("The inventory could not be saved")
        End Try

    End Sub

End Class


''' <summary>
''' A single named style. Only ForeColor and BackColor raise PropertyChanged, including when they
''' are set through ForeColorArgb or BackColorArgb. ID, FontFamily, FontSize and FamilyTypeface
''' change without notification.
''' </summary>
<Serializable()>
Public Class RichTextBoxStyle
    Implements System.ComponentModel.INotifyPropertyChanged
    Implements ICloneable

    Private _ID As String
    <NonSerialized()> Private _ForeColor As System.Windows.Media.Color
    <NonSerialized()> Private _BackColor As System.Windows.Media.Color

    <NonSerialized()> Private _FontFamily As System.Windows.Media.FontFamily
    Private _FontSize As Double
    <NonSerialized()> Private _FamilyTypeface As System.Windows.Media.FamilyTypeface

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ID As String,
                   ForeColor As Color,
                   BackColor As Color,
                   FontFamily As System.Windows.Media.FontFamily,
                   FontSize As Double,
                   FamilyTypeface As System.Windows.Media.FamilyTypeface)
        ' Fields are set directly, so construction raises no PropertyChanged.
        _ID = ID
        _ForeColor = ForeColor
        _BackColor = BackColor
        _FontFamily = FontFamily
        _FontSize = FontSize
        _FamilyTypeface = FamilyTypeface

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Shallow copy: colours are value types and are copied, but the clone shares the same
        ' FontFamily and FamilyTypeface objects as the original.
        Return New RichTextBoxStyle With {.ID = Me.ID, .ForeColor = Me.ForeColor, .BackColor = Me.BackColor, .FontFamily = Me.FontFamily, .FontSize = Me.FontSize, .FamilyTypeface = Me.FamilyTypeface}
    End Function

    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()>
    Public Property ForeColor() As System.Windows.Media.Color
        Get
            Return _ForeColor
        End Get
        Set(ByVal value As System.Windows.Media.Color)
            _ForeColor = value
            NotifyPropertyChanged("ForeColor")
        End Set
    End Property

    ''' <summary>
    ''' ForeColorArgb Property, XMLIgnoreSerialization der Property "Forecolor", es wird der Property Value ForeColorArgb zurück gegeben, dieser ist als String definiert
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlAttribute("ForeColor")>
    Public Property ForeColorArgb() As String
        Get
            Dim c As System.Windows.Media.BrushConverter
            c = New System.Windows.Media.BrushConverter()

            ' The setter parses the text with ColorConverter and assigns through ForeColor, so
            ' loading also raises PropertyChanged. For example, "#FF0000FF" parses to alpha 255,
            ' red 0, green 0, blue 255.
            Return c.ConvertToString(ForeColor)

        End Get
        Set(ByVal value As String)
            ForeColor = CType(System.Windows.Media.ColorConverter.ConvertFromString(value), System.Windows.Media.Color)
        End Set
    End Property

    ''' <summary>
    ''' Unlike ForeColor, which is written as an attribute, the background colour is written as a
    ''' child element.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("BackColor")>
    Public Property BackColorArgb() As String

        Get
            Dim c As System.Windows.Media.BrushConverter
            c = New System.Windows.Media.BrushConverter()

            Return c.ConvertToString(BackColor)

        End Get
        Set(ByVal value As String)
            BackColor = CType(System.Windows.Media.ColorConverter.ConvertFromString(value), System.Windows.Media.Color)

        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()>
    Public Property BackColor() As System.Windows.Media.Color

        Get
            Return _BackColor
        End Get

        Set(ByVal value As System.Windows.Media.Color)
            _BackColor = value
            NotifyPropertyChanged("BackColor")
        End Set

    End Property

    <System.Xml.Serialization.XmlIgnore()>
    Public Property FontFamily() As System.Windows.Media.FontFamily

        Get
            Return _FontFamily
        End Get

        Set(ByVal value As System.Windows.Media.FontFamily)
            _FontFamily = value
        End Set

    End Property

    <System.Xml.Serialization.XmlAttribute("FontFamily")>
    Public Property FontFamilyXML() As String

        Get
            ' Source is the family name the FontFamily was created from, and the setter below
            ' feeds that name back into a new FontFamily.
            Return FontFamily.Source
        End Get

        Set(ByVal value As String)
            FontFamily = New System.Windows.Media.FontFamily(value)
        End Set

    End Property


    Public Property FontSize() As Double
        Get
            Return _FontSize
        End Get
        Set(ByVal value As Double)
            _FontSize = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()>
    Public Property FamilyTypeface() As System.Windows.Media.FamilyTypeface

        Get
            Return _FamilyTypeface
        End Get

        Set(ByVal value As System.Windows.Media.FamilyTypeface)
            _FamilyTypeface = value
        End Set

    End Property

    <System.Xml.Serialization.XmlElement("FamilyTypeface")>
    Public Property XMLFamilyTypeface() As StructFamilyTypeface

        Get
            ' Builds a fresh structure on every read. Because it is a value type, editing the
            ' returned copy does not change this style.
            Return SerializeFamilyTypeface(FamilyTypeface)

        End Get

        Set(ByVal value As StructFamilyTypeface)
            ' A structure whose Style, Weight and Stretch are all Nothing clears the typeface.
            FamilyTypeface = DeserializeFamilyTypeface(value)
        End Set

    End Property

    Protected Shared Function SerializeFamilyTypeface(ByVal value As FamilyTypeface) As StructFamilyTypeface
        Return New StructFamilyTypeface(value)
    End Function

    Protected Shared Function DeserializeFamilyTypeface(ByVal F As StructFamilyTypeface) As FamilyTypeface
        Return F.ToFamilyTypeface
    End Function

    Public Structure StructFamilyTypeface

        Public FontFamily As String

        <System.Xml.Serialization.XmlAttribute("Style")>
        Public Style As String

        <System.Xml.Serialization.XmlAttribute("Weight")>
        Public Weight As String

        <System.Xml.Serialization.XmlAttribute("Stretch")>
        Public Stretch As String

        Public Sub New(ByVal f As FamilyTypeface)
            ' A Nothing typeface leaves all three strings Nothing, which ToFamilyTypeface maps
            ' back to Nothing, so an empty typeface round-trips.
            If Not (f Is Nothing) Then
                ' Stores the names that the converters in ToFamilyTypeface accept, e.g. "Italic",
                ' "Bold", "Normal".
                Style = f.Style.ToString
                Weight = f.Weight.ToString
                Stretch = f.Stretch.ToString
            End If
        End Sub

        ''' <summary>
        ''' Returns Nothing when Style, Weight and Stretch are all Nothing. Otherwise each converter
        ''' needs a name it recognises, so Style, Weight and Stretch must all be set.
        ''' </summary>
        Public Function ToFamilyTypeface() As FamilyTypeface
            If Style Is Nothing AndAlso Weight Is Nothing AndAlso Stretch Is Nothing Then
                Return Nothing
            End If
            Dim tf As New FamilyTypeface()
            Dim fsc As New FontStyleConverter
            ' Example: Style "Italic", Weight "Bold", Stretch "Normal" yields an italic, bold,
            ' normal-width typeface.
            tf.Style = CType(fsc.ConvertFromString(Style), FontStyle)

            Dim fwc As New FontWeightConverter
            tf.Weight = CType(fwc.ConvertFromString(Weight), FontWeight)

            Dim fscs As New FontStretchConverter
            tf.Stretch = CType(fscs.ConvertFromString(Stretch), FontStretch)
            Return tf
        End Function

    End Structure

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private Sub NotifyPropertyChanged(ByVal info As String)
        ' With no subscribers, RaiseEvent does nothing.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

End Class
