' Stand-in for the maker's Common.BasisKlassen: status bar info, trace log file, XML
' serializer, saved property-grid expander states, window title and the message-box message.
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Xml.Serialization

Namespace Common.BasisKlassen

    ''' <summary>The UserState of a progress report.</summary>
    Public Class ClsStatusBarInfo
        Public Property Message As String
        Public Property PGBMaximum As Integer
    End Class

    ''' <summary>Sends the Trace output to a log file.</summary>
    Public Class LogfileWriter
        Public ReadOnly Property Listener As TextWriterTraceListener

        Public Sub New(ByRef listener As TextWriterTraceListener, folder As DirectoryInfo, fileFullName As String)
            ' Asks the file system, not folder.Exists, which would keep a stale False in the
            ' caller's DirectoryInfo; nothing happens when the folder is there.
            Directory.CreateDirectory(folder.FullName)
            listener = New TextWriterTraceListener(fileFullName)
            Me.Listener = listener
            Trace.AutoFlush = True
            Trace.Listeners.Add(listener)
        End Sub
    End Class

    Public Class ClsSerializer
        Public Function Serialize(Of T)(obj As T) As String
            Using w As New StringWriter
                Dim xs As New XmlSerializer(GetType(T))
                xs.Serialize(w, obj)
                Return w.ToString()
            End Using
        End Function

        Public Function Deserialize(Of T)(xml As String) As T
            Using r As New StringReader(xml)
                Dim xs As New XmlSerializer(GetType(T))
                Return CType(xs.Deserialize(r), T)
            End Using
        End Function
    End Class

    Public Class ClsExpanderItem
        Public Property Index As Integer
        Public Property IsExpanded As Boolean

        Public Sub New()
        End Sub

        Public Sub New(index As Integer, isExpanded As Boolean)
            Me.Index = index
            Me.IsExpanded = isExpanded
        End Sub
    End Class

    ''' <summary>
    ''' The expanded state of each category of a property grid, saved as XML in one file per type of
    ''' the shown object (the type last given to New).
    ''' </summary>
    Public Class PropertyGridExpanderSettings
        Private Shared _TypeName As String = "Default"

        <XmlIgnore>
        Public Property FileName As String
        Public Property IsExpandedStatusList As New List(Of ClsExpanderItem)

        Public Sub New()
        End Sub

        Public Sub New(t As Type)
            _TypeName = t.FullName
            FileName = GetFilename()
        End Sub

        Public Shared Function GetFilename() As String
            Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Common", "PropertyGridExpanderSettings")
            Directory.CreateDirectory(folder)
            Return Path.Combine(folder, _TypeName & ".xml")
        End Function

        ''' <summary>The saved settings, or empty settings for that file when it does not exist.</summary>
        Public Shared Function XmlDeserialize(file As String) As PropertyGridExpanderSettings
            Dim s As PropertyGridExpanderSettings
            If IO.File.Exists(file) Then
                s = New ClsSerializer().Deserialize(Of PropertyGridExpanderSettings)(IO.File.ReadAllText(file))
            Else
                s = New PropertyGridExpanderSettings
            End If
            s.FileName = file
            Return s
        End Function

        Public Sub XMLSerialize(file As String)
            IO.File.WriteAllText(file, New ClsSerializer().Serialize(Me))
        End Sub
    End Class

End Namespace

Namespace Common.BasisKlassen.SharedMethods

    Public Class WindowTitle
        ''' <summary>The title, with the program's version appended when withVersion is set.</summary>
        Public Shared Function GetWindowTitle(title As String, withVersion As Boolean) As String
            Dim asm = If(Assembly.GetEntryAssembly(), Assembly.GetExecutingAssembly())
            Return If(withVersion, $"{title} {asm.GetName().Version}", title)
        End Function
    End Class

End Namespace

Namespace Common.BasisKlassen.Messages

    ''' <summary>Asks the receiver to show a message box; the receiver sets MessageBoxResult.</summary>
    Public Class SentMessagboxMessage
        Public Property Message As String
        Public Property Caption As String
        Public Property MessageBoxButton As MessageBoxButton
        Public Property MessageBoxImage As MessageBoxImage
        Public Property MessageBoxResult As MessageBoxResult
    End Class

End Namespace
