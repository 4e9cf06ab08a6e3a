Namespace ViewModel
    ''' <summary>
    ''' Docked text document backed by a file.
    ''' </summary>
    Public Class ViewModel_AvalonFile
        Inherits ViewModel_AvalonPane

        Public Property FilePath As String

        Public ReadOnly Property FileName As String
            Get
                Return System.IO.Path.GetFileName(FilePath)
            End Get
        End Property

        Public Property IsDirty As Boolean

        Public Property TextContent As String
    End Class

    ''' <summary>
    ''' Docked tool pane.
    ''' </summary>
    Public Class ViewModel_AvalonTool
        Inherits ViewModel_AvalonPane
    End Class
End Namespace
