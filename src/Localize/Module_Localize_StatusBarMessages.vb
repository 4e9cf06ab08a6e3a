' Adds progress texts for the status bar to a resource writer for one language. "de" and "gb" each
' add the same thirteen keys, and any other language code adds none. Many values stop mid-phrase,
' ending in "für" or "for", and Message_Of holds a single connecting word, so these texts read as
' the front part of a longer line rather than as whole sentences.
Imports GalraTix.Localize
Namespace Localize
''' <summary>
''' Modul Localize Statusbar messages
''' </summary>
Friend Module Module_Localize_StatusBarMessages

    ''' <summary>
    ''' The writer is passed ByRef yet is only added to, and no new writer is assigned here.
    ''' </summary>
    Public Sub Localize_StatusBarMessages(ByRef w As Resources.NetStandard.ResXResourceWriter, ByVal sLanguage As String)

        Select Case sLanguage
            Case "de"

                w.AddResource("StatusBarMessage_ErstelleIXVIVANMessElemente", "Erstellen der IXVIVANMess-Elemente")
                w.AddResource("StatusBarMessage_SchreibeISTDatei", "Schreiben der IST-Datei")
                w.AddResource("StatusBarMessage_EinlesenSOLDatei", "Einlesen der SOL-Datei")
                w.AddResource("StatusBarMessage_EinlesenMessProgramm", "Einlesen des Messprogrammes")
                ' Message_Of shares its prefix with the error message keys but is written here, so
                ' finding it means searching by key, not by module.
                w.AddResource("Message_Of", "von")
                ' Values ending in "für" carry no trailing space, so whatever is appended must
                ' bring its own separator.
                w.AddResource("StatusBarMessage_UpdatingPPWithMappedFeatures", "Messprogramm mit gemappten Elementen aktualisieren für")
                w.AddResource("StatusBarMessage_VerifyingPPWithChangeManager", "Messprogramm mit Änderungsmanager einlesen")
                w.AddResource("StatusBarMessage_UpdatingPPWithChangeManager", "Messprogramm mit Änderungsmanager aktualisieren für")
                w.AddResource("StatusBarMessage_ComparingPPvsSOLWithChangeManager", "Messprogramm gegen SOL mit Änderungsmanager vergleichen für")
                w.AddResource("StatusBarMessage_AddingFeatures", "Elemente zum Messprogramm hinzufügen für")
                ' The abbreviation PO is kept as it is in both languages.
                w.AddResource("StatusBarMessage_WritingVectorPointFor", "Schreibe PO Vektorpunkte für")
                w.AddResource("StatusBarMessage_AddingHeader", "Protokollkopf zum Messprogram hinzufügen")
                w.AddResource("StatusBarMessage_VerifyingSOLFeatures", "Überprüfung der SOL Elemente für")

            Case "gb"

                w.AddResource("StatusBarMessage_ErstelleIXVIVANMessElemente", "Creating the IXVIVANMess features")
                w.AddResource("StatusBarMessage_SchreibeISTDatei", "Writing the IST file")
                w.AddResource("StatusBarMessage_EinlesenSOLDatei", "Reading the SOL file")
                w.AddResource("StatusBarMessage_EinlesenMessProgramm", "Reading the part program")
                w.AddResource("Message_Of", "of")
                ' The English values end in "for" at the same keys where the German ones end in
                ' "für".
                w.AddResource("StatusBarMessage_UpdatingPPWithMappedFeatures", "Updating part program with mapped features for")
                w.AddResource("StatusBarMessage_VerifyingPPWithChangeManager", "Reading part program with change manager")
                w.AddResource("StatusBarMessage_UpdatingPPWithChangeManager", "Updating in part program with change manager for")
                w.AddResource("StatusBarMessage_ComparingPPvsSOLWithChangeManager", "Comparing part program vs SOL with change manager for")
                w.AddResource("StatusBarMessage_AddingFeatures", "Adding features to part program for")
                w.AddResource("StatusBarMessage_WritingVectorPointFor", "Writing PO vector points for")
                w.AddResource("StatusBarMessage_AddingHeader", "Adding protocol header to part program")
                w.AddResource("StatusBarMessage_VerifyingSOLFeatures", "Verifying of SOL features for")

        End Select

    End Sub

End Module
End Namespace
