' Adds four general words to a resource writer, in German for "de" or English for "gb", under the
' same keys in both.
Imports GalraTix.Localize
Namespace Localize
''' <summary>
''' Modul Localize Text
''' </summary>
Friend Module Module_Localize_Text

    ''' <summary>
    ''' Unlike the other routines, the writer comes ByVal, but since it is an object reference the
    ''' entries still go into the caller's writer.
    ''' </summary>
    Public Sub Localize_Text(ByVal w As Resources.NetStandard.ResXResourceWriter, ByVal sLang As String)

        Select Case sLang
            Case "de"

                w.AddResource("Suchen.Text", "Suchen")
                w.AddResource("Laden.Text", "Laden")
                w.AddResource("UnDefiniert.Text", "Nicht definiert")
                w.AddResource("Wahr.Text", "Wahr")

            Case "gb"

                w.AddResource("Suchen.Text", "Search")
                w.AddResource("Laden.Text", "Loading")
                w.AddResource("UnDefiniert.Text", "Undefined")
                w.AddResource("Wahr.Text", "True")

        End Select

    End Sub

End Module
End Namespace
