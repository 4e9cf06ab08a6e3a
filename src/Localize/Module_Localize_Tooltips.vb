Imports GalraTix.Localize
Namespace Localize
''' <summary>
''' Modul Localize Tooltips
''' </summary>
Friend Module Module_Localize_Tooltips

    ''' <summary>
    ''' Writes tooltip texts for one language. Only "de" and "gb" add entries, and any other value
    ''' leaves all tooltip keys out.
    ''' </summary>
    Public Sub Localize_Tooltips(ByVal w As Resources.NetStandard.ResXResourceWriter, ByVal sLang As String)

        ' The language code is matched against exactly two values, and there is no Case Else, so
        ' any other code writes no tooltips. Here the writer is passed ByVal, but it is a class
        ' instance, so only the reference is copied and AddResource still adds to the caller's
        ' writer.
        Select Case sLang
            Case "de"

                ' Two suffixes are in use, ".ToolTipText" and ".ToolTip". They are distinct keys,
                ' so each lookup must match the suffix written here.
                w.AddResource("Button_SOLDateiEinlesen.ToolTipText", "SOL Datei einlesen")

                ' The four group tooltips describe the same actions as the MenuItem_Gruppen
                ' entries in Localize_MenuItems. They use their own Button_ keys and longer texts.
                w.AddResource("Button_AddGroupCommands.ToolTipText", "Gruppen ins Messprogramm hinzufügen")
                w.AddResource("Button_DeleteAllGroupCommands.ToolTipText", "Alle vorhandenen Gruppen im Messprogramm löschen")
                w.AddResource("Button_ExpandAllGroupCommands.ToolTipText", "Alle Gruppen öffnen")
                w.AddResource("Button_CollapseAllGroupCommands.ToolTipText", "Alle Gruppen schließen")

                ' PC-DMIS is kept verbatim in both languages.
                w.AddResource("Button_AutomationImportToPCD.ToolTipText", "Elemente nach PC-DMIS importieren")

                w.AddResource("Button_SelectByLikeOperator.ToolTipText", "Selektieren mittels Like-Operator")

                w.AddResource("Button_VerifyTheSelectedFeatures.ToolTipText", "Überprüfen der Elemente")

                w.AddResource("Button_ChangeManagerVerify.ToolTipText", "Elemente mit Änderungsmanager überprüfen")

                w.AddResource("Button_ChangeManagerUpdate.ToolTipText", "Elemente mit Änderungsmanager aktualisieren")

                w.AddResource("Button_PCDVisible.ToolTipText", "Schaltet PC-DMIS sichtbar")
                w.AddResource("Button_ExportIST.ToolTipText", "IST-Datei schreiben")

                w.AddResource("Button_AuswahlISTDatei.ToolTipText", "IST-Datei auswählen")

                w.AddResource("Button_KopfdatenAusMessprogramm.ToolTipText", "Kopfdaten aus Messprogramm einlesen")

                ' The four mapping tooltips form one group. They cover mapping the structure by
                ' hand, mapping the structure by point number, mapping features by point number
                ' and coordinates, and updating the part program from the marked features.
                w.AddResource("Button_StrukturMappen.ToolTipText", "Struktur Mappen")
                w.AddResource("Button_AutoMappenPunktnummer.ToolTipText", "Struktur abgleichen über Punktnummer")
                w.AddResource("Button_AutoMappenFeatureByPunktNummer.ToolTipText", "Elemente abgleichen über Punktnummer und Koordintaten")
                w.AddResource("Button_UpdatePPWithMappedFeatures.ToolTipText", "Markierte Elemente im Messprogramm aktualisieren")

                ' The CheckBox keys use the same ".ToolTipText" suffix as the Button keys above.
                w.AddResource("CheckBox_MarkFeatureToWrite.ToolTipText", "Element zum Schreiben markieren")
                w.AddResource("CheckBox_MarkFeatureToMap.ToolTipText", "Element zum Mappen markieren")

                ' These four keys carry no control prefix. Their texts name a state of an element
                ' (deletion or mapping candidate, matched by coordinates or by point number)
                ' rather than a control.
                w.AddResource("DeletionCandidate.ToolTipText", "Löschen Kandidat")
                w.AddResource("MappingCandidate.ToolTipText", "Mappen Kandidat")
                w.AddResource("MappedByCoordinates.ToolTipText", "Über Koordinaten")
                w.AddResource("MappedByPunktnummer.ToolTipText", "Über Punktnummer")

                w.AddResource("CommentlineIsMissingInPartProgramm.ToolTipText", "Diese Kommentarzeile fehlt im Messprogramm")
                ' The single quotes around PO are part of the stored text in both languages.
                w.AddResource("WritePOVectorPoints.ToolTipText", "Schreibt die Elemente als 'PO' Vektorpunkte ins Messprogramm")

                ' ImportSOL.ToolTipText is a different key from
                ' Button_SOLDateiEinlesen.ToolTipText, although both texts describe reading SOL
                ' files.
                w.AddResource("ImportSOL.ToolTipText", "Import von SOL Dateien")
                ' ExportIST.ToolTipText and Button_ExportIST.ToolTipText are separate keys with
                ' different texts.
                w.AddResource("ExportIST.ToolTipText", "Export Messroutine in IST Datei")

                ' From here on the keys end in ".ToolTip". These seven entries are the only ones
                ' in this branch with that suffix.
                w.AddResource("Select_Language.ToolTip", "Sprache wählen")
                w.AddResource("Anwendung_Beenden.ToolTip", "Anwendung beenden")
                w.AddResource("IPD_Datei.ToolTip", "Technologiedatei auswählen")
                w.AddResource("ElementFilter.ToolTip", "Elemente filtern")
                w.AddResource("ButtonReset.ToolTip", "Mappen zurücknehmen")
                ' MenuItem_ImportRecent also has a ".Header" key in the menu texts. This
                ' ".ToolTip" key is separate and must be added on its own.
                w.AddResource("MenuItem_ImportRecent.ToolTip", "Letztes Einlesen wiederholen")
                ' Logfile.ToolTip has the same text as MenuItem_Logfile.Header in
                ' Localize_MenuItems ("Logdatei"), yet the two keys are independent.
                w.AddResource("Logfile.ToolTip", "Logdatei")

            Case "gb"

                ' Each key here has a partner in the "de" branch. A tooltip added to one branch
                ' only leaves the other language without it.
                w.AddResource("Button_SOLDateiEinlesen.ToolTipText", "Import SOL file")

                w.AddResource("Button_AddGroupCommands.ToolTipText", "Add group commands in the part programm")
                w.AddResource("Button_DeleteAllGroupCommands.ToolTipText", "Delete all group commands from the part programm")
                w.AddResource("Button_ExpandAllGroupCommands.ToolTipText", "Expand all group commands")
                w.AddResource("Button_CollapseAllGroupCommands.ToolTipText", "Collapse all group commands")

                w.AddResource("Button_AutomationImportToPCD.ToolTipText", "Import features to PC-DMIS")

                w.AddResource("Button_SelectByLikeOperator.ToolTipText", "Select using the Like-Operator")

                w.AddResource("Button_VerifyTheSelectedFeatures.ToolTipText", "Verify the selected features")

                w.AddResource("Button_ChangeManagerVerify.ToolTipText", "Verify features with change manager")

                w.AddResource("Button_ChangeManagerUpdate.ToolTipText", "Update features with change manager")

                w.AddResource("Button_PCDVisible.ToolTipText", "Toggle PC-DMIS to visible")

                w.AddResource("Button_ExportIST.ToolTipText", "Create IST file")

                w.AddResource("Button_AuswahlISTDatei.ToolTipText", "Select IST file")

                w.AddResource("Button_KopfdatenAusMessprogramm.ToolTipText", "Read header from part program")

                w.AddResource("Button_StrukturMappen.ToolTipText", "Map structure")
                w.AddResource("Button_AutoMappenPunktnummer.ToolTipText", "Auto map structure by point number")
                w.AddResource("Button_AutoMappenFeatureByPunktNummer.ToolTipText", "Auto map features by point number and coordinaten")
                w.AddResource("Button_UpdatePPWithMappedFeatures.ToolTipText", "Update selected features in part program")

                w.AddResource("CheckBox_MarkFeatureToWrite.ToolTipText", "Feature is marked to write")
                w.AddResource("CheckBox_MarkFeatureToMap.ToolTipText", "Feature is marked to map")

                ' The English state texts sit at the same place as in German, with the same keys
                ' and no control prefix.
                w.AddResource("DeletionCandidate.ToolTipText", "Deleting candidate")
                w.AddResource("MappingCandidate.ToolTipText", "Mapping candidate")
                w.AddResource("MappedByCoordinates.ToolTipText", "By coordinaten")
                w.AddResource("MappedByPunktnummer.ToolTipText", "By point number")

                w.AddResource("CommentlineIsMissingInPartProgramm.ToolTipText", "This comment line is missing in the part program")
                w.AddResource("WritePOVectorPoints.ToolTipText", "Writes the Features as 'PO' Vector Points to the part program")

                w.AddResource("ImportSOL.ToolTipText", "Import of SOL files")
                w.AddResource("ExportIST.ToolTipText", "Export measuring routine to IST file")

                ' The seven ".ToolTip" keys close the English branch in the same order as in
                ' German.
                w.AddResource("Select_Language.ToolTip", "Select language")
                w.AddResource("Anwendung_Beenden.ToolTip", "Exit application")
                w.AddResource("IPD_Datei.ToolTip", "Selection of a technology file")
                w.AddResource("ElementFilter.ToolTip", "Filter features")
                w.AddResource("ButtonReset.ToolTip", "Undo mapping")
                w.AddResource("MenuItem_ImportRecent.ToolTip", "Repeat the last import")
                ' This is the last English entry. Since only one Case runs per call, one call
                ' never writes the tooltips of both languages.
                w.AddResource("Logfile.ToolTip", "Logfile")

        End Select

    End Sub

End Module
End Namespace
