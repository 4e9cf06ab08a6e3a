' Both style factories return Nothing: each declares a local variable set to Nothing and returns
' it without creating a style object.
Imports GalraTix.IXVIVANMessData
Imports System.Windows

Namespace IXVIVANMessDataProvider
  Public Class DataProviderForStyles
    ''' <summary>
    ''' Änderungstexte aus allen Messprozeduren
    ''' </summary>
    Public Shared Function GetStyle_Aenderungsstand() As RichTextBoxStyle
      Dim objAendFileHd As RichTextBoxStyle = Nothing
      Return objAendFileHd

    End Function

    Public Shared Function CreateRichTextboxStyles() As RichTextBoxStyles
      Dim objFileHd As RichTextBoxStyles = Nothing

      Return objFileHd

    End Function
  End Class
End Namespace
