Namespace DataAccess
''' <summary>
''' Loads the content of a file.
''' </summary>
Public Interface IFileLoader
    Function LoadFile() As String
End Interface
End Namespace
