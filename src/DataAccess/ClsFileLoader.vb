' Stores the path given at construction for the IFileLoader contract; LoadFile returns Nothing
' without using that path.
Imports System.Windows
Imports GalraTix.IXVIVANMessProperties
Imports GalraTix.DataAccess

Namespace DataAccess
Public Class ClsFileLoader
    Implements IFileLoader


#Region "Properties"
    Dim _filePath As String


#End Region

#Region "Constructors"
    Public Sub New(filePath As String)
        _filePath = filePath
    End Sub

#End Region


#Region "Methods"

    Public Function LoadFile() As String Implements IFileLoader.LoadFile
        Return Nothing
    End Function

#End Region

End Class
End Namespace
