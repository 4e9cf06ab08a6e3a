' Stand-in for ResXResourceReader.NetStandard (System.Resources.NetStandard): .resx files read and written through System.Windows.Forms' ResX classes.
Imports System.Collections

Namespace System.Resources.NetStandard

    Public Class ResXResourceWriter
        Private ReadOnly _writer As Global.System.Resources.ResXResourceWriter

        Public Sub New(fileName As String)
            _writer = New Global.System.Resources.ResXResourceWriter(fileName)
        End Sub

        ''' <summary>
        ''' Only string values can be added in this stub; the library's writer also has AddResource
        ''' overloads for objects and byte arrays.
        ''' </summary>
        Public Sub AddResource(name As String, value As String)
            _writer.AddResource(name, value)
        End Sub

        Public Sub Close()
            _writer.Close()
        End Sub
    End Class

    Public Class ResXResourceReader
        Implements IEnumerable

        Private ReadOnly _reader As Global.System.Resources.ResXResourceReader

        Public Sub New(fileName As String)
            _reader = New Global.System.Resources.ResXResourceReader(fileName)
        End Sub

        ' Enumerates DictionaryEntry items (name, value) in file order.
        Public Function GetEnumerator() As IDictionaryEnumerator
            Return _reader.GetEnumerator()
        End Function

        Private Function GetEnumeratorCore() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Public Sub Close()
            _reader.Close()
        End Sub
    End Class

End Namespace
