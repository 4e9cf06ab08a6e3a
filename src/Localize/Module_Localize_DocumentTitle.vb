' Adds window, panel and file dialog texts to a resource writer for one language. The language
' code picks one branch: "de" and "gb" each add the same fifteen keys with different values, so
' code reading the resources can use one key name whatever language was written. Any other code
' adds no entry.
Imports GalraTix.Localize
Namespace Localize
''' <summary>
''' Document Title
''' </summary>
Friend Module Module_Localize_DocumentTitle

    ''' <summary>
    ''' The writer is passed ByRef but only has entries added, and the reference itself is never
    ''' replaced here.
    ''' </summary>
    Public Sub Localize_DocumentTitle(ByRef w As Resources.NetStandard.ResXResourceWriter, ByVal sLanguage As String)

        Select Case sLanguage
            Case "de"

                w.AddResource("LayoutAnchorable_ErrorWarningMessages.Title", "Fehler und Warnungen")
                w.AddResource("LayoutAnchorable_Properties.Title", "Eigenschaften")
                w.AddResource("LayoutDocument_OrderedByGroupedLists.Title", "Sortiert nach gruppierten Listen")
                w.AddResource("LayoutDocument_Features.Title", "Elemente")

                w.AddResource("DockableContent_Kopfdaten.Title", "Kopfdaten")
                ' The part after the dot is not always Title: under this prefix it also carries
                ' the caption for writing the IST file.
                w.AddResource("DockableContent_Kopfdaten.ISTDateiSchreiben", "IST Datei schreiben")

                w.AddResource("DockableContent_Properties.Title", "Einstellungen")

                w.AddResource("DockableContent_StrukturMappen.Title", "Abgleich Messprogramm")

                w.AddResource("MainWindow.Title", "IXVIVANMess Konverter")
                ' These key names contain the letter ä, so lookups must spell them with that exact
                ' character; the .Filter values hold only a description, with no file pattern.
                w.AddResource("SOLDateiAuswählen.Title", "SOL Datei auswählen")
                w.AddResource("SOLDateiAuswählen.Filter", "SOL Datei")
                w.AddResource("ISTDateiAuswählen.Title", "IST Datei auswählen")
                w.AddResource("ISTDateiAuswählen.Filter", "IST Datei")
                w.AddResource("IPDDateiAuswählen.Title", "IPD Datei auswählen")
                w.AddResource("IPDDateiAuswählen.Filter", "IPD Datei")

            ' English branch, whose values line up key for key with the German ones above.
            Case "gb"

                w.AddResource("LayoutAnchorable_ErrorWarningMessages.Title", "Errors and Warnings")
                w.AddResource("LayoutAnchorable_Properties.Title", "Properties")
                w.AddResource("LayoutDocument_OrderedByGroupedLists.Title", "Ordered by Grouped Lists")
                w.AddResource("LayoutDocument_Features.Title", "Features")

                w.AddResource("DockableContent_Kopfdaten.Title", "Header")
                w.AddResource("DockableContent_Kopfdaten.ISTDateiSchreiben", "Write IST file")

                w.AddResource("DockableContent_Properties.Title", "Properties")

                w.AddResource("DockableContent_StrukturMappen.Title", "Map part program")

                w.AddResource("MainWindow.Title", "IXVIVANMess Converter")
                w.AddResource("SOLDateiAuswählen.Title", "Select SOL file")
                w.AddResource("SOLDateiAuswählen.Filter", "SOL file")
                w.AddResource("ISTDateiAuswählen.Title", "Select IST file")
                w.AddResource("ISTDateiAuswählen.Filter", "IST file")
                w.AddResource("IPDDateiAuswählen.Title", "Select IPD file")
                w.AddResource("IPDDateiAuswählen.Filter", "IPD file")

        End Select

    End Sub

End Module
End Namespace
