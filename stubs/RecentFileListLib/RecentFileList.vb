' Stand-in for RecentFileListLib (RecentFileList): a recent-files menu whose list is kept in a text file under %AppData%.
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls

Namespace RecentFileListLib_NS.Common

    Public Class RecentFileList
        Inherits Separator

        Public Class MenuClickEventArgs
            Inherits EventArgs

            Public ReadOnly Property Filepath As String

            Public Sub New(filepath As String)
                Me.Filepath = filepath
            End Sub
        End Class

        Public Event dMenuClick As EventHandler(Of MenuClickEventArgs)

        ''' <summary>
        ''' The limit is a fixed constant in this stub, while the library exposes it as a settable
        ''' MaxNumberOfFiles property.
        ''' </summary>
        Private Const MaxFiles As Integer = 10
        Private Shared ReadOnly StoreLock As New Object
        Private Shared _files As List(Of String)
        Private Shared Event ListChanged As EventHandler
        Private ReadOnly _items As New List(Of MenuItem)

        Public Sub New()
            AddHandler Loaded, AddressOf OnLoaded
            AddHandler Unloaded, AddressOf OnUnloaded
        End Sub

        ' The most recent file first; a file already listed moves to the top.
        Public Sub InsertFile(filepath As String)
            If String.IsNullOrEmpty(filepath) Then Return
            Change(Sub(list)
                       list.RemoveAll(Function(f) SamePath(f, filepath))
                       list.Insert(0, filepath)
                       If list.Count > MaxFiles Then list.RemoveRange(MaxFiles, list.Count - MaxFiles)
                   End Sub)
        End Sub

        Public Sub RemoveFile(filepath As String)
            Change(Sub(list) list.RemoveAll(Function(f) SamePath(f, filepath)))
        End Sub

        Private Shared Function SamePath(a As String, b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared ReadOnly Property StorePath As String
            Get
                Dim name As String = If(Assembly.GetEntryAssembly()?.GetName().Name, "RecentFileList")
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "RecentFileListLib", name & ".txt")
            End Get
        End Property

        ' Callers hold StoreLock.
        Private Shared Function Files() As List(Of String)
            If _files Is Nothing Then
                _files = New List(Of String)
                If File.Exists(StorePath) Then _files.AddRange(File.ReadAllLines(StorePath).Where(Function(l) l.Length > 0).Take(MaxFiles))
            End If
            Return _files
        End Function

        Private Shared Sub Change(edit As Action(Of List(Of String)))
            SyncLock StoreLock
                edit(Files())
                Directory.CreateDirectory(Path.GetDirectoryName(StorePath))
                File.WriteAllLines(StorePath, _files)
            End SyncLock
            RaiseEvent ListChanged(Nothing, EventArgs.Empty)
        End Sub

        Private Sub OnLoaded(sender As Object, e As RoutedEventArgs)
            RemoveHandler ListChanged, AddressOf OnListChanged
            AddHandler ListChanged, AddressOf OnListChanged
            Dispatcher.BeginInvoke(New Action(AddressOf ShowFiles))
        End Sub

        Private Sub OnUnloaded(sender As Object, e As RoutedEventArgs)
            RemoveHandler ListChanged, AddressOf OnListChanged
        End Sub

        Private Sub OnListChanged(sender As Object, e As EventArgs)
            Dispatcher.BeginInvoke(New Action(AddressOf ShowFiles))
        End Sub

        ' One menu item per file, inserted after this separator when its parent is a menu.
        Private Sub ShowFiles()
            Dim owner = TryCast(Parent, ItemsControl)
            If owner Is Nothing Then Return
            For Each item In _items
                owner.Items.Remove(item)
            Next
            _items.Clear()
            Dim list As String()
            SyncLock StoreLock
                list = Files().ToArray()
            End SyncLock
            Dim index As Integer = owner.Items.IndexOf(Me)
            For i = 0 To list.Length - 1
                ' Each header shows the full path here, whereas the library shortens long paths to
                ' a maximum display length.
                Dim item As New MenuItem With {.Header = String.Format("_{0} {1}", i + 1, list(i).Replace("_", "__")), .Tag = list(i)}
                AddHandler item.Click, AddressOf OnItemClick
                owner.Items.Insert(index + 1 + i, item)
                _items.Add(item)
            Next
        End Sub

        Private Sub OnItemClick(sender As Object, e As RoutedEventArgs)
            RaiseEvent dMenuClick(Me, New MenuClickEventArgs(CStr(CType(sender, MenuItem).Tag)))
        End Sub

    End Class

End Namespace
