' Writes the two button captions into the given resource writer, in German for "de" or English for
' "gb", and both branches use the same keys.
Imports GalraTix.Localize
Namespace Localize
''' <summary>
''' Modul Localize Buttons
''' </summary>
Friend Module Module_Localize_Buttons

    Public Sub Localize_Buttons(ByRef w As Resources.NetStandard.ResXResourceWriter, ByVal sLanguage As String)

        ' Any language code other than these two matches no case and adds nothing to the writer.
        Select Case sLanguage
            Case "de"

                w.AddResource("Button_AssignIPDFile.Text", "IPD Technologie-Datei zuweisen")
                w.AddResource("Button_ImportWithoutIPDFile.Text", "Einlesen ohne Technologie-Datei")

            Case "gb"

                w.AddResource("Button_AssignIPDFile.Text", "Assign a IPD technology file")
                w.AddResource("Button_ImportWithoutIPDFile.Text", "Import without IPD technology file")

        End Select

    End Sub

End Module
End Namespace
