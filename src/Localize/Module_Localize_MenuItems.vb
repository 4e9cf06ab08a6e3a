Imports GalraTix.Localize
Namespace Localize
''' <summary>
''' Modul Localize MenuItems
''' </summary>
Friend Module Module_Localize_MenuItems

    ''' <summary>
    ''' Writes menu, context menu, column, expander and label texts for one language. Only "de" and
    ''' "gb" add entries, and any other value leaves every key below out of that language's
    ''' resources.
    ''' </summary>
    Public Sub Localize_MenuItems(ByRef w As Resources.NetStandard.ResXResourceWriter, ByVal sLanguage As String)

        ' The language code selects exactly one branch, and there is no Case Else, so a code such
        ' as "en" returns at once with nothing written. The writer is neither generated nor closed
        ' here, so the caller can add more entries to the same resource file before finishing it.
        Select Case sLanguage
            Case "de"

                ' The suffix after the dot is part of the key string. A lookup must name ".Text"
                ' or ".Header" exactly as written here.
                w.AddResource("CheckAll_ToolStripMenuItem.Text", "Alle markieren")
                ' These first six keys end in ".Text", the caption property of a WinForms
                ' ToolStripMenuItem, while most keys further down end in ".Header". Each key must
                ' stay identical to its partner in the "gb" branch so that both languages fill the
                ' same entry.
                w.AddResource("UncheckAll_ToolStripMenuItem.Text", "Alle Markierungen aufheben")
                w.AddResource("CheckSelected_ToolStripMenuItem.Text", "Auswahl markieren")
                w.AddResource("UncheckSelected_ToolStripMenuItem.Text", "Markierung für Auswahl aufheben")
                w.AddResource("CheckOnlyAlignmentFeatures_ToolStripMenuItem.Text", "Nur Ausrichtung markieren")
                ' This entry and CheckOnlyAlignmentFeatures above form a pair of opposites. The
                ' first marks only the alignment features and this one marks all features except
                ' them.
                w.AddResource("CheckAllExecptTheAlignmentFeatuers_ToolStripMenuItem.Text", "Alle außer Ausrichtung markieren")

                ' The suffix follows the property of the control named in the key: Header for the
                ' WPF MenuItem, GridViewColumn and Expander, and Content for Label.
                w.AddResource("MenuItem_MarkSet.Header", "Set markieren")
                ' MarkSet, UnmarkSet and UseSetForAlignment act on a set. The Mark/Unmark pairs
                ' that follow act on all items or on the selection.
                w.AddResource("MenuItem_UnmarkSet.Header", "Markierung für Set aufheben")
                w.AddResource("MenuItem_UseSetForAlignment.Header", "Benutze Set für Ausrichtung")
                w.AddResource("MenuItem_MarkAll.Header", "Alle markieren")
                w.AddResource("MenuItem_UnmarkAll.Header", "Alle Markierungen aufheben")
                w.AddResource("MenuItem_MarkSelected.Header", "Auswahl markieren")
                w.AddResource("MenuItem_UnmarkSelected.Header", "Markierung für Auswahl aufheben")
                w.AddResource("MenuItem_SelectMarked.Header", "Markierung auswählen")
                w.AddResource("MenuItem_UseMarkedForAlignment.Header", "Benutze Markierung für Ausrichtung")
                w.AddResource("MenuItem_MarkByColor.Header", "Über Farbe markieren")
                ' The five *Candidates keys form one group whose German texts start with "Elemente
                ' zum" or "Elemente ohne". The English texts start with "Features for" or
                ' "Features without", so a new category would follow the same pattern in both
                ' branches.
                w.AddResource("MenuItem_UpdateCandidates.Header", "Elemente zum Aktualisierung")
                w.AddResource("MenuItem_ConvertionCandidates.Header", "Elemente zum Konvertieren")
                w.AddResource("MenuItem_DeletionCandidates.Header", "Elemente zum Löschen")
                w.AddResource("MenuItem_AdditionCandidates.Header", "Elemente zum Hinzufügen")
                w.AddResource("MenuItem_EqualCandidates.Header", "Elemente ohne Änderung")
                w.AddResource("MenuItem_VectorPoints.Header", "Vektorpunkte")
                w.AddResource("MenuItem_FlipSelected.Header", "Auswahl umkehren")
                w.AddResource("MenuItem_UnflipSelected.Header", "Umkehrung für Auswahl aufheben")
                ' The trailing "..." is part of the stored value, and the English text keeps it as
                ' well.
                w.AddResource("MenuItem_StandartPart.Header", "Normteil zuweisen...")
                w.AddResource("MenuItem_MarkByType.Header", "Über Typ markieren")
                w.AddResource("MenuItem_MarkAllMarkedTKFeatures.Header", "Alle markierten TK Elemente markieren")
                w.AddResource("MenuItem_VerifyMarkedFeatures.Header", "Überprüfe markierte Elemente")

                'Menu
                w.AddResource("MenuItem_Datei.Header", "Datei")
                ' SOL and IST are file kind names used verbatim, so these two texts are the same
                ' in both languages.
                w.AddResource("MenuItem_ImportSOL.Header", "Import SOL")
                w.AddResource("MenuItem_ExportIST.Header", "Export IST")
                ' The keys Datei, Beenden, Ansicht and Einstellungen stay German in the "gb"
                ' branch too, where they carry File, Exit, View and the settings text. The key,
                ' not the displayed word, links a control to its caption.
                w.AddResource("MenuItem_Beenden.Header", "Beenden")
                w.AddResource("MenuItem_Ansicht.Header", "Ansicht")
                w.AddResource("MenuItem_Einstellungen.Header", "Einstellungen")
                w.AddResource("MenuItem_IPD_Datei.Header", "IPD Datei")

                'Gridview
                w.AddResource("GridViewColumn_SNR.Header", "Einzelteil")
                ' Region keeps the same text in both languages.
                w.AddResource("GridViewColumn_Region.Header", "Region")
                ' Column keys such as SNR and Bereich keep their German names, while their English
                ' values are "Single Part" and "Area".
                w.AddResource("GridViewColumn_Bereich.Header", "Bereich")

                'Expander
                w.AddResource("Expander_Merkmal.Header", "Merkmal")
                ' CAQMess appears unchanged in both languages.
                w.AddResource("Expander_SOLDefinition.Header", "Definition in CAQMess")
                ' Merkmal is rendered as "Dimension" in English, which matches the pair
                ' "Referenzierte Merkmale" and "Referenced Dimensions" on this line.
                w.AddResource("Expander_ReferencedDimensions.Header", "Referenzierte Merkmale")

                'Gridview
                w.AddResource("GridViewColumn_File.Header", "Datei")
                ' GridViewColumn_File has the same text "Datei" as MenuItem_Datei. They are
                ' separate keys, so changing one caption leaves the other as it is.
                w.AddResource("GridViewColumn_VWMP.Header", "Messprinzip")

                'Label
                w.AddResource("Label_Pitch.Content", "Steigung")

                'Contextmenu
                w.AddResource("MenuItem_GruppenErstellen.Text", "Erstelle Gruppen")
                ' The context menu uses both suffixes. The four group entries end in ".Text", and
                ' the file, folder and import entries below end in ".Header".
                w.AddResource("MenuItem_GruppenEntfernen.Text", "Entferne Gruppen")
                ' The key contains "Ö". The file encoding and every lookup must keep that
                ' character.
                w.AddResource("MenuItem_GruppenÖffnen.Text", "Öffne Gruppen")
                ' Schliesse is spelled with "ss" in both key and value, while the tooltip texts
                ' write "schließen". Each string is stored exactly as given.
                w.AddResource("MenuItem_GruppenSchliessen.Text", "Schliesse Gruppen")
                w.AddResource("MenuItem_OpenFile.Header", "Datei öffnen")
                ' In English, this entry and MenuItem_OpenFolder both read "Open folder", so only
                ' the key tells them apart there.
                w.AddResource("MenuItem_OpenFileFolder.Header", "Ordnerpfad öffnen")
                w.AddResource("MenuItem_ImportRecent.Header", "Wiederhole letzten Import")
                w.AddResource("MenuItem_OpenFile.Header", "Datei öffnen")
                w.AddResource("MenuItem_OpenFolder.Header", "Ordner öffnen")

                'Logfile
                w.AddResource("MenuItem_Logfile.Header", "Logdatei")
                ' The log file and settings folder entries are grouped here. The "Logfile.ToolTip"
                ' key in the tooltip texts is a separate key.
                w.AddResource("MenuItem_OpenLogfile.Header", "Logdatei öffnen")
                w.AddResource("MenuItem_OpenLogfileFolder.Header", "Logdatei Ordner öffnen")
                w.AddResource("MenuItem_OpenSettingsFolder.Header", "Einstellungen Ordner öffnen")

                ' The license entry stands outside the groups above and is the last German key.
                ' Its English partner ends the "gb" branch.
                w.AddResource("MenuItem_LicenseInfo.Header", "Zeige Informationen zur Lizenz")

            ' This branch writes the same keys to the same writer. One call yields a single
            ' language, chosen only by the code the caller passes.
            Case "gb"

                ' English texts. The keys run in the same order as the "de" branch above, so a new
                ' key goes into both branches at the matching place.
                w.AddResource("CheckAll_ToolStripMenuItem.Text", "Check all")
                w.AddResource("UncheckAll_ToolStripMenuItem.Text", "Uncheck all")
                w.AddResource("CheckSelected_ToolStripMenuItem.Text", "Check selected")
                w.AddResource("UncheckSelected_ToolStripMenuItem.Text", "Uncheck selected")
                w.AddResource("CheckOnlyAlignmentFeatures_ToolStripMenuItem.Text", "Check only the alignment")
                w.AddResource("CheckAllExecptTheAlignmentFeatuers_ToolStripMenuItem.Text", "Check all execpt the alignment")

                ' Some English texts here use capitals inside the phrase ("Mark Set", "Mark By
                ' Color") and others use sentence case. They are stored and shown exactly as
                ' written.
                w.AddResource("MenuItem_MarkSet.Header", "Mark Set")
                w.AddResource("MenuItem_UnmarkSet.Header", "Unmark Set")
                w.AddResource("MenuItem_UseSetForAlignment.Header", "Use Set for Alignment")
                w.AddResource("MenuItem_MarkAll.Header", "Mark all")
                w.AddResource("MenuItem_UnmarkAll.Header", "Unmark all")
                w.AddResource("MenuItem_MarkSelected.Header", "Mark selected")
                w.AddResource("MenuItem_UnmarkSelected.Header", "Unmark selected")
                w.AddResource("MenuItem_SelectMarked.Header", "Select marked")
                w.AddResource("MenuItem_UseMarkedForAlignment.Header", "Use marked for Alignment")
                w.AddResource("MenuItem_MarkByColor.Header", "Mark By Color")
                w.AddResource("MenuItem_UpdateCandidates.Header", "Features for Update")
                w.AddResource("MenuItem_ConvertionCandidates.Header", "Features for Convertion")
                w.AddResource("MenuItem_DeletionCandidates.Header", "Features for Deletion")
                w.AddResource("MenuItem_AdditionCandidates.Header", "Features for Addition")
                w.AddResource("MenuItem_EqualCandidates.Header", "Features without Change")
                w.AddResource("MenuItem_VectorPoints.Header", "Vector Points")
                w.AddResource("MenuItem_FlipSelected.Header", "Flip selected")
                w.AddResource("MenuItem_UnflipSelected.Header", "Unflip selected")
                w.AddResource("MenuItem_StandartPart.Header", "Assign standardpart...")
                w.AddResource("MenuItem_MarkByType.Header", "Mark By Type")
                ' TK stays as written in both languages, and only the words around it are
                ' translated.
                w.AddResource("MenuItem_MarkAllMarkedTKFeatures.Header", "Mark all marked TK Features")
                w.AddResource("MenuItem_VerifyMarkedFeatures.Header", "Verify marked features")

                'Menu
                w.AddResource("MenuItem_Datei.Header", "File")
                w.AddResource("MenuItem_ImportSOL.Header", "Import SOL")
                w.AddResource("MenuItem_ExportIST.Header", "Export IST")
                w.AddResource("MenuItem_Beenden.Header", "Exit")
                w.AddResource("MenuItem_Ansicht.Header", "View")
                ' This value differs in form from the German "Einstellungen". The key is still the
                ' same.
                w.AddResource("MenuItem_Einstellungen.Header", "IXVIVANMessSettings")
                w.AddResource("MenuItem_IPD_Datei.Header", "IPD file")

                'Gridview
                w.AddResource("GridViewColumn_SNR.Header", "Single Part")
                ' Region has the same value as in German. A caption shared by both languages still
                ' needs its own line in each branch, because each call runs only one branch.
                w.AddResource("GridViewColumn_Region.Header", "Region")
                w.AddResource("GridViewColumn_Bereich.Header", "Area")

                'Expander
                w.AddResource("Expander_Merkmal.Header", "Dimension")
                w.AddResource("Expander_SOLDefinition.Header", "Definition in CAQMess")
                w.AddResource("Expander_ReferencedDimensions.Header", "Referenced Dimensions")

                'Gridview
                w.AddResource("GridViewColumn_File.Header", "File")
                w.AddResource("GridViewColumn_VWMP.Header", "Measuring Principle")


                'Label
                w.AddResource("Label_Pitch.Content", "Pitch")

                'Contextmenu
                w.AddResource("MenuItem_GruppenErstellen.Text", "Add groups")
                ' Add, Remove, Expand and Collapse groups stand for the German Erstelle, Entferne,
                ' Öffne and Schliesse. The key containing "Ö" is written exactly as in the German
                ' branch.
                w.AddResource("MenuItem_GruppenEntfernen.Text", "Remove groups")
                w.AddResource("MenuItem_GruppenÖffnen.Text", "Expand groups")
                w.AddResource("MenuItem_GruppenSchliessen.Text", "Collapse groups")
                w.AddResource("MenuItem_OpenFile.Header", "Open file")
                w.AddResource("MenuItem_OpenFileFolder.Header", "Open folder")
                ' This is the menu caption. The tooltip for the same item comes from the separate
                ' MenuItem_ImportRecent.ToolTip key written by Localize_Tooltips.
                w.AddResource("MenuItem_ImportRecent.Header", "Repeat recent Import")
                w.AddResource("MenuItem_OpenFile.Header", "Open file")
                w.AddResource("MenuItem_OpenFolder.Header", "Open folder")

                'Logfile
                w.AddResource("MenuItem_Logfile.Header", "Logfile")
                w.AddResource("MenuItem_OpenLogfile.Header", "Open logfile")
                w.AddResource("MenuItem_OpenLogfileFolder.Header", "Open logfile folder")
                w.AddResource("MenuItem_OpenSettingsFolder.Header", "Open settings folder")

                ' After this line the Select Case ends, so the entries written are exactly the
                ' AddResource calls of the chosen branch.
                w.AddResource("MenuItem_LicenseInfo.Header", "Show license related information")

        End Select

    End Sub

End Module
End Namespace
