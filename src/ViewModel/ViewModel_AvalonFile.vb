Namespace ViewModel
    ''' <summary>
    ''' Docked text document backed by a file.
    ''' </summary>
    Public Class ViewModel_AvalonFile
        Inherits ViewModel_AvalonPane

        Private _filePath As String
        Public Property FilePath As String
            Get
                Return _filePath
            End Get
            Set(value As String)
                _filePath = value
                Title = FileName
                OnPropertyChanged("FilePath")
                OnPropertyChanged("FileName")
            End Set
        End Property

        Public ReadOnly Property FileName As String
            Get
                Return If(FilePath Is Nothing, "Noname", System.IO.Path.GetFileName(FilePath))
            End Get
        End Property

        Private _isDirty As Boolean
        Public Property IsDirty As Boolean
            Get
                Return _isDirty
            End Get
            Set(value As Boolean)
                _isDirty = value
                OnPropertyChanged("IsDirty")
            End Set
        End Property

        Private _textContent As String = String.Empty
        Public Property TextContent As String
            Get
                Return _textContent
            End Get
            Set(value As String)
                _textContent = value
                IsDirty = True
                OnPropertyChanged("TextContent")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Docked tool pane.
    ''' </summary>
    Public Class ViewModel_AvalonTool
        Inherits ViewModel_AvalonPane
    End Class
End Namespace
