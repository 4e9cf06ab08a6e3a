Imports AvalonDock

Imports System.Resources.NetStandard
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports Common.BasisKlassen
Imports System.Text.Json
Imports AvalonDock.Layout.Serialization

Namespace Localize
''' <summary>
''' Generates the German and English .resx files when constructed and answers text and image lookups
''' from them. Each lookup opens the file and parses it again, so no value is cached in memory
''' between calls.
''' </summary>
Public Class StringRes
    ''' <summary>
    ''' Full path of the German file that Make_ResX("de") passes to the ResXResourceWriter. The
    ''' constructor assigns it before its own Make_ResX calls, so the first write on a new instance
    ''' already has a target.
    ''' </summary>
    Private MakeRESX_de As String
    ''' <summary>
    ''' The English counterpart of MakeRESX_de. Its path is also copied into ReadRESX_gb, which is
    ''' the file every lookup opens for any language other than "de".
    ''' </summary>
    Private MakeRESX_gb As String
    ''' <summary>
    ''' The read paths are set equal to the write paths in the constructor, so lookups see exactly
    ''' the files this instance has just written.
    ''' </summary>
    Private ReadRESX_de As String
    ''' <summary>
    ''' Both lookup methods read this path for "gb", for "cn" and for any language they do not
    ''' recognise. Read_ResX also reads it for "en". The English file is therefore the fallback for
    ''' every language except "de".
    ''' </summary>
    Private ReadRESX_gb As String

    ''' <summary>
    ''' Both files are rewritten on every construction. Whatever was on disk before is replaced by
    ''' the strings hard-coded in the Localize_ methods, so edits made to the .resx files outside
    ''' this class do not survive a restart.
    ''' </summary>
    Public Sub New()
        ' GetExecutingAssembly returns the assembly that contains this class, which is not
        ' necessarily the program's entry assembly. When StringRes is compiled into a library, the
        ' folder name comes from that library's Company and Product attributes.
        Dim oAssemblyInfo As Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        oAssemblyInfo = New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        ' The folder is built from the executing assembly's Company and Product attributes.
        ' Changing either attribute moves the files to a new folder, and the old files are then
        ' ignored.
        Dim dirUserInfo As New System.IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & oAssemblyInfo.CompanyName & "\" & oAssemblyInfo.ProductName)
        ' DirectoryInfo.Create also creates any missing parent folders, and the ResXResourceWriter
        ' needs the folder to exist before it can create the file.
        If Not dirUserInfo.Exists Then
            ' The constructor does not catch a failure here, such as a denied write permission.
            ' Such an exception leaves New, so no instance is created and neither file is written.
            dirUserInfo.Create()
        End If

        'Write ResX
        MakeRESX_de = dirUserInfo.FullName & "\IXVIVANMess.de-DE.resx"
        ' Both names share the base IXVIVANMess and differ only in the culture suffix. For
        ' example, with Company "C" and Product "P" the English file is
        ' <ApplicationData>\C\P\IXVIVANMess.en-GB.resx. The lookups here open these paths directly
        ' and do not go through a ResourceManager's culture fallback.
        MakeRESX_gb = dirUserInfo.FullName & "\IXVIVANMess.en-GB.resx"
        'Read ResX
        ReadRESX_de = MakeRESX_de
        ReadRESX_gb = MakeRESX_gb

        ' German is written before English, and both are written before any lookup can run on this
        ' instance. Make_ResX catches its own exceptions, so a failed write only shows a message
        ' box and construction still completes; later reads then get whatever file is on disk.
        Make_ResX("de")
        ' Each Make_ResX call creates and closes its own writer. An exception while writing the
        ' German file is reported inside that call and does not stop the English file from being
        ' written here.
        Make_ResX("gb")


    End Sub
    ''' <summary>
    ''' Returns the value stored under key in the file for the given language, or Nothing when no
    ''' entry has that key. "cn" and every unknown language read the English file.
    ''' </summary>
    Public Function Read_ResX_Image(ByVal language As String, ByVal key As String) As System.Windows.Controls.Image
        ' Every branch of the Select Case below assigns a reader, including Case Else, so the
        ' variable is set before the loop uses it.
        Dim resxReader As ResXResourceReader
        ' Only "de" selects the German file. "gb", "cn" and anything else, including "en", end up
        ' on the English file.
        Select Case language
            ' The match is on the exact text. Unless Option Compare Text is in effect, "DE" or
            ' "de-DE" does not select German and falls through to Case Else, which reads the
            ' English file.
            Case Is = "de"
                resxReader = New ResXResourceReader(ReadRESX_de)
            Case Is = "gb"
                resxReader = New ResXResourceReader(ReadRESX_gb)
            Case Is = "cn"
                resxReader = New ResXResourceReader(ReadRESX_gb)
            Case Else
                resxReader = New ResXResourceReader(ReadRESX_gb)
        End Select
        resxReader.GetEnumerator()

        ' For Each asks the reader for an enumerator and walks every resource entry as a
        ' DictionaryEntry. Its Key is the resource name and its Value is the stored object. A
        ' missing or unreadable file raises an exception from the reader, and this method has no
        ' handler, so the exception reaches the caller.
        For Each de As DictionaryEntry In resxReader
            ' Entries are scanned in file order and the first matching key is returned. The key is
            ' compared with the VB = operator, so case sensitivity follows the project's Option
            ' Compare setting.
            If de.Key.ToString() = key Then
                ' Closing here matters because returning from inside the loop skips the Close
                ' further down. Closing releases the file, so the next construction can write it
                ' again.
                resxReader.Close()
                ' The first match ends the scan, so an entry later in the file is never reached
                ' for the same key.
                Return de.Value
            End If
        Next

        ' This is reached only after every entry has been compared without a match, which includes
        ' a file that holds no entries at all.
        resxReader.Close()

        ' Nothing signals a key that was not found. Read_ResX reports the same case as an empty
        ' string instead.
        Return Nothing

    End Function
    ''' <summary>
    ''' Returns the text stored under key for the given language. There is no fallback to the other
    ''' language: a key that was written only in the German branch returns "" when asked for in
    ''' English, and the reverse.
    ''' </summary>
    Public Function Read_ResX(ByVal language As String, ByVal key As String) As String
        Dim resxReader As ResXResourceReader
        Select Case language
            Case Is = "de"
                resxReader = New ResXResourceReader(ReadRESX_de)
            ' "en" is accepted here as a synonym for "gb". The Else branch also reads English, so
            ' every language other than "de" resolves to the English file.
            Case Is = "gb", "en"
                resxReader = New ResXResourceReader(ReadRESX_gb)
            ' The constructor writes only a German and an English file, so "cn" has its own Case
            ' here but opens the English one.
            Case Is = "cn"
                resxReader = New ResXResourceReader(ReadRESX_gb)
            Case Else
                resxReader = New ResXResourceReader(ReadRESX_gb)
        End Select
        resxReader.GetEnumerator()

        ' Each call enumerates the whole file from the start, so the cost grows with the number of
        ' entries for every single lookup.
        For Each de As DictionaryEntry In resxReader
            ' The comparison uses the resource name as stored. For example, Read_ResX("gb",
            ' "FrmMain.Text") stops at that entry and returns "IXVIVANMess to PC-DMIS Converter".
            ' "frmmain.text" matches only under Option Compare Text.
            If de.Key.ToString() = key Then
                resxReader.Close()
                ' ToString turns the stored object into text, so an entry that is not a string
                ' comes back as its type's ToString result rather than as an error. The reader is
                ' closed just before this because Return skips the Close after the loop.
                Return de.Value.ToString
            End If
        Next

        ' This is reached after a full scan of the file without a match.
        resxReader.Close()

        ' A missing key and a key stored with an empty value both come back as "", so callers
        ' cannot tell the two cases apart.
        Return ""

    End Function

    ''' <summary>
    ''' Writes every localized section for one language into that language's .resx file. Only "de"
    ''' and "gb" get a writer; any other value shows the message box and leaves resxWrt as Nothing.
    ''' </summary>
    Public Sub Make_ResX(ByVal language As String)
        ' Starting from Nothing lets the Close guard after the section calls recognise the
        ' unsupported-language case, where no Case assigns a writer.
        Dim resxWrt As ResXResourceWriter = Nothing

        ' Creating the writer and all section writes share this one Try, so the Catch reports the
        ' first failure that any section does not handle itself.
        Try

            ' The comparison rules are the same as in the lookups: "de" and "gb" must match
            ' exactly. "en" is not accepted here, although Read_ResX accepts it as English.
            Select Case language
                Case Is = "de"
                    resxWrt = New ResXResourceWriter(MakeRESX_de)
                Case Is = "gb"
                    ' Only this Case opens the English writer. Calling Make_ResX("en") reaches the
                    ' Case Else message instead and writes no file.
                    resxWrt = New ResXResourceWriter(MakeRESX_gb)
                Case Else
                    ' After this message the section calls still run with a Nothing writer.
                    ' Sections with no branch for the language write nothing. A section that does
                    ' have a branch for it, such as "cn" in Localize_ThePropertyGrid, throws when
                    ' it calls AddResource, and that exception goes to the Catch below.
                    MessageBox.Show("Not yet supported language: " & language, "StringRes - Make_ResX()", MessageBoxButton.OK, MessageBoxImage.Information)
            End Select

            'Localize the MainWindow
            Localize_MainWindow(resxWrt, language)

            'Localize the  ThePropertyGrid
            Localize_ThePropertyGrid(resxWrt, language)
            'Localize the FrmIXVIVANMessSettingsDockContent
            Localize_FrmIXVIVANMessSettingsDockContent(resxWrt, language)

            'Localize FrmIXVIVANHeader
            Localize_HeaderForm(resxWrt, language)

            'Localize the StatusBar for PC-DMIS Events
            Localize_PCDStatusBarMessages(resxWrt, language)

            'Localize the Form ListTheNotMarkedElements
            Localize_FormListTheNotMarkedElements(resxWrt, language)

            'Localize the Form LicenseIsMissing
            Localize_FrmLicenseIsMissing(resxWrt, language)

            ' All sections write into the same file, so every key must be unique across all
            ' Localize_ methods, not only within one method.
            Localize_FrmIXVIVANMessDockContent(resxWrt, language)

            ' Each section appends its keys to the same open writer. The order of the calls in
            ' this list is therefore the order of the entries in the file.
            Localize_FrmSOLDocument(resxWrt, language)

            ' These calls run in the same order for every language, and each section chooses its
            ' own branch from the language argument. Adding a language therefore means adding a
            ' branch in each section as well as a Case in the Select above.
            Localize_MenuItems(resxWrt, language)
            Localize_Tooltips(resxWrt, language)
            Localize_DocumentTitle(resxWrt, language)
            Localize_UserControl_Feature(resxWrt, language)
            Localize_UserControl_Features(resxWrt, language)
            Localize_ErrorMessages(resxWrt, language)
            Localize_Buttons(resxWrt, language)
            Localize_StatusBarMessages(resxWrt, language)
            Localize_Enumerations(resxWrt, language)
            ' This is the last section called. After it returns, the writer is closed below and
            ' the file for this language is complete.
            Localize_Text(resxWrt, language)

            ' resxWrt is Nothing when the language was not "de" or "gb".
            If Not (resxWrt Is Nothing) Then
                ' Closing the writer completes the XML document and flushes it to disk. A reader
                ' opened on the file before this point would not see a complete .resx.
                resxWrt.Close()
            End If

        Catch ex As Exception
            ' Localize_MainWindow has its own handler, but the other sections do not. An exception
            ' in any of them ends up here and the remaining sections are not written for this
            ' language.
            MessageBox.Show(ex.Message, "StringRes - Make_ResX()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the other sections, this one catches its own exceptions and reports them under its
    ''' own caption, so Make_ResX carries on with the next section.
    ''' </summary>
    Public Sub Localize_MainWindow(ByVal w As ResXResourceWriter, ByVal sLang As String)
        ' An exception from any AddResource call below is caught here. Keys added before the
        ' failing call stay in the writer, the rest of this section is skipped, and Make_ResX
        ' still goes on to the following sections.
        Try
            ' Only "de" and "gb" have branches. For any other language this section adds no keys,
            ' so it never calls AddResource on the Nothing writer that Make_ResX passes for such
            ' languages.
            Select Case sLang
                Case Is = "de"
                    ' The key strings are the lookup names passed to Read_ResX, and they must be
                    ' spelled the same in the "de" and "gb" branches. A key present in only one
                    ' branch exists in only one file.
                    w.AddResource("FrmMain.Text", "IXVIVANMess nach PC-DMIS Konverter")
                    ' Each file names both languages in that file's own language. The German file
                    ' holds Deutsch and Englisch for these two menu keys, and the English file
                    ' holds German and English.
                    w.AddResource("Deutsch_ToolStripMenuItem.Text", "Deutsch")
                    w.AddResource("Englisch_ToolStripMenuItem.Text", "Englisch")
                    ' Keys may contain non-ASCII letters such as Ö. A lookup matches only if it
                    ' passes exactly the same characters.
                    w.AddResource("ToolStripButton_ÖffnenSOL.ToolTipText", "Öffne SOL")
                    w.AddResource("ToolStripButton_BMWMESSElementeEinlesen.ToolTipText", "IXVIVANMess Elemente aus SOL-Datei einlesen")
                    w.AddResource("ToolStripButton_CreateIST.ToolTipText", "IXVIVANMess Elemente in IST-Datei schreiben")
                    w.AddResource("ToolStripButton_Einstellungen.ToolTipText", "Einstellungen")
                    w.AddResource("Sprache_ToolStripDropDownButton.ToolTipText", "Sprache auswähen")

                    ' This uses the file dialog filter format: alternating display text and
                    ' pattern, separated by "|". A translation may change the display parts but
                    ' must keep the pairing and the patterns *.sol and *.* unchanged.
                    w.AddResource("odlgImportSOL_Filter", "SOL Dateien (*.sol)|*.sol|Alle Dateien (*.*)|*.*")
                    ' Each dialog gets a filter key and a title key that share the same odlg or
                    ' sdlg prefix. This one is the title for the SOL import dialog.
                    w.AddResource("odlgImportSOL_Title", "Auswahl der SOL Datei")
                    ' The IST pair comes first in this filter. A file dialog that uses it with the
                    ' default FilterIndex of 1 therefore starts on *.ist.
                    w.AddResource("sdlgExportIST_Filter", "IST Dateien (*.ist)|*.ist|Alle Dateien (*.*)|*.*")
                    w.AddResource("sdlgExportIST_Title", "Auswahl der IST Datei")

                    ' These are progress texts for the reading steps. The English branch writes
                    ' the same German-named keys with English values.
                    w.AddResource("msgModEinlesenImportSOL", "Einlesen der SOL Datei")
                    w.AddResource("msgModEinlesenMessprogramm", "Einlesen des Messprogramms")
                    w.AddResource("msgEinlesenDerIXVIVANMessRekords", "Einlesen der IXVIVANMess Rekords")

                    ' AusDatei and AusMessprogramm hold phrase fragments that begin in lower case
                    ' rather than full sentences, and the English values keep that form.
                    w.AddResource("msgVergleicheDateiMitPP", "Vergleiche Messprogramm mit SOL Datei")
                    w.AddResource("AusDatei", "aus der SOL Datei")
                    w.AddResource("AusMessprogramm", "aus dem Messprogramm")

                    w.AddResource("msgSchreibenDerIXVIVANMessElemente", "Schreiben der IXVIVANMess Elemente")
                    ' The msgSchreiben group covers writing the IST file. msgSchreibenAchtung
                    ' holds only the one-word heading, and the longer warning about unmeasured
                    ' features has its own key below it.
                    w.AddResource("msgSchreibenDerISTDatei", "Schreiben der IST Datei")
                    w.AddResource("msgSchreibenKeinIXVIVANMessElementImMessprogramm", "Das aktuelle Messprogramm hat keine IXVIVANMess Elemente")
                    w.AddResource("msgSchreibenAchtung", "Achtung")
                    w.AddResource("msgSchreibenElementeOhneDasSieGemessenWurden", "Die IST-Datei wird geschreiben, ohne das die gelisteten Elemente gemessen wurden.")
                    ' ChrW(13) & ChrW(10) is a CR LF line break. Two pairs in a row produce an
                    ' empty line between paragraphs of the message.
                    w.AddResource("msgFehlerStrukturMessprogamm", "Fehler in der Labelstruktur im Messprogramm" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                            "Ein Messelement soll ersetzt werden, aber es ist kein zugehörendes" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                            "strukturiertes Label im Messprogramm dafür vorhanden.")
                    w.AddResource("msgFehlerBeimSchreibenDesMessprogamm", "Fehler beim Schreiben des Messprogramm")

                    w.AddResource("msgPCDMISCaption", "IXVIVANMess Konverter")
                    ' The message is laid out as one headline, a blank line, a two-line
                    ' explanation, another blank line and the closing request.
                    w.AddResource("msgPCDMISIsNotRunning", "PC-DMIS läuft nicht auf diesem Rechner." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  "Der IXVIVANMess Konverter benutzt die PC-DMIS Automation" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  "und kann nicht ausgeführt werden ohne das PC-DMIS läuft." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  "Bitte starten Sie PC-DMIS.")
                    ' This follows the same layout as msgPCDMISIsNotRunning, but the explanation
                    ' runs over three lines instead of two.
                    w.AddResource("msgPCDMISNoActivePP", "Kein aktives Messprogramm geöffnet." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  "Der IXVIVANMess Konverter benutzt die PC-DMIS Automation" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  "und setzt voraus, dass ein Messprogramm geöffnet ist in das" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  "geschrieben werden kann." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  "Öffnen Sie ein Messprogramm.")

                    ' Here the explanation is a single line, so the text has three paragraphs
                    ' separated by blank lines.
                    w.AddResource("msgPCDMISLicensIsMissing", "Keine Lizens vorhanden." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                      Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                      "Der IXVIVANMess Konverter benötigt eine Lizens." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                      Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                      "Bitte kontaktieren sie ihren Lieferanten.")

                    ' This message has no line breaks, so any wrapping is left to the control that
                    ' shows it.
                    w.AddResource("msgOperationNotAllowedWithoutIXVIVANLicense", "Auf diesem Dongle fehlt die Option 'IXVIVAN Translator'. Ohne diese Option kann der Vorgang nicht ausgeführt werden.")
                    ' This is a shorter form of the dongle message above, with the option name in
                    ' single quotes as in the longer text.
                    w.AddResource("msgDongleOptionIXVIVANIsMissing", "Dongle Option 'IXVIVAN Translator' fehlt")

                    ' The value is literal sample text about the VB Like operator: * matches any
                    ' run of characters, ? matches one character, # matches one digit, [A-Z]
                    ' matches a range and [!c-e] matches anything outside a range. For example,
                    ' "aM5b" Like "a[L-P]#[!c-e]" is True because M lies in L-P, 5 is a digit and
                    ' b lies outside c-e. The text begins with two line breaks.
                    w.AddResource("Description_Elementerkennung_LIKE", Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"Dim testCheck As Boolean" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns True (does ""F"" satisfy ""F""?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""F"" Like ""F""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns False for Option Compare Binary" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    and True for Option Compare Text (does ""F"" satisfy ""f""?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""F"" Like ""f""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns False (does ""F"" satisfy ""FFF""?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""F"" Like ""FFF""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns True (does ""aBBBa"" have an ""a"" at the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    beginning, an ""a"" at the end, and any number of characters in " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    between?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""aBBBa"" Like ""a*a""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns True (does ""F"" occur in the set of" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    characters from ""A"" through ""Z""?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""F"" Like ""[A-Z]""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns False (does ""F"" NOT occur in the " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    set of characters from ""A"" through ""Z""?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""F"" Like ""[!A-Z]""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns True (does ""a2a"" begin and end with" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    an ""a"" and have any single-digit number in between?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""a2a"" Like ""a#a""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns True (does ""aM5b"" begin with an ""a""," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    followed by any character from the set ""L"" through ""P"", followed" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    by any single-digit number, and end with any character NOT in" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    the character set ""c"" through ""e""?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""aM5b"" Like ""a[L-P]#[!c-e]""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns True (does ""BAT123khg"" begin with a" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    ""B"", followed by any single character, followed by a ""T"", and end" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    with zero or more characters of any type?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""BAT123khg"" Like ""B?T*""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns False (does ""CAT123khg""?) begin with" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    a ""B"", followed by any single character, followed by a ""T"", and" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    end with zero or more characters of any type?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""CAT123khg"" Like ""B?T*""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"")

                    ' Activity_Ready and msgPCDStatus.Fertig both hold "Fertig" in the German
                    ' file, but they are separate keys. Changing one value does not change the
                    ' other.
                    w.AddResource("Activity_Ready", "Fertig")
                    w.AddResource("Activity_SearchingForGroups", "Messprogramm wird nach Gruppenbefehlen durchsucht")
                    w.AddResource("Activity_WritingGroupCommandsFor", "Schreibe Gruppenbefehl")
                    w.AddResource("Activity_DeletingGroupCommandsFor", "Entferne Gruppenbefehl")
                    ' These key names mix German and English words and include Ö and ß. The
                    ' English branch must repeat them character for character.
                    w.AddResource("Activity_ÖffneGruppe", "Öffne Gruppe")
                    w.AddResource("Activity_SchließeGruppe", "Schließe Gruppe")

                    ' The dot in MessageBox.Caption_ApplicationWillRestart is part of the key and
                    ' does not refer to an object. The caption and the text are two independent
                    ' keys.
                    w.AddResource("MessageBox.Caption_ApplicationWillRestart", "Anwendung wird neu gestartet")
                    w.AddResource("MessageBox.Text_ApplicationWillRestart", "Die Anwendung wird jetzt neu gestartet.")
                ' Apart from msgSchreibenDesIXVIVANMessHeaders, this branch writes the same keys
                ' as the German one in the same order. The two files therefore list their
                ' MainWindow entries in matching sequence, and the English file has one entry
                ' more.
                Case Is = "gb"
                    w.AddResource("FrmMain.Text", "IXVIVANMess to PC-DMIS Converter")
                    w.AddResource("Deutsch_ToolStripMenuItem.Text", "German")
                    w.AddResource("Englisch_ToolStripMenuItem.Text", "English")
                    w.AddResource("ToolStripButton_ÖffnenSOL.ToolTipText", "Open SOL")
                    w.AddResource("ToolStripButton_BMWMESSElementeEinlesen.ToolTipText", "Read IXVIVANMess features from SOL file")
                    w.AddResource("ToolStripButton_CreateIST.ToolTipText", "Write IXVIVANMess features to IST file")
                    'ToolTips Localization
                    w.AddResource("ToolStripButton_Einstellungen.ToolTipText", "IXVIVANMessSettings")
                    w.AddResource("Sprache_ToolStripDropDownButton.ToolTipText", "Select Language")


                    w.AddResource("odlgImportSOL_Filter", "SOL files (*.sol)|*.sol|All files (*.*)|*.*")
                    w.AddResource("odlgImportSOL_Title", "Selection SOL file")
                    w.AddResource("sdlgExportIST_Filter", "IST files (*.ist)|*.ist|All files (*.*)|*.*")
                    w.AddResource("sdlgExportIST_Title", "Selection IST file")

                    w.AddResource("msgModEinlesenImportSOL", "Reading the SOL file")
                    w.AddResource("msgModEinlesenMessprogramm", "Reading the Part Programm")
                    w.AddResource("msgEinlesenDerIXVIVANMessRekords", "Creating the IXVIVANMess Rekords")

                    w.AddResource("msgVergleicheDateiMitPP", "Comparing part program with SOL file")
                    w.AddResource("AusDatei", "from SOL file")
                    w.AddResource("AusMessprogramm", "from part program")

                    ' Only the English branch writes this key. Read_ResX("gb",
                    ' "msgSchreibenDesIXVIVANMessHeaders") returns "Writing the IXVIVANMess
                    ' Header", while Read_ResX("de", ...) scans the whole German file and returns
                    ' "".
                    w.AddResource("msgSchreibenDesIXVIVANMessHeaders", "Writing the IXVIVANMess Header")
                    w.AddResource("msgSchreibenDerIXVIVANMessElemente", "Writing the IXVIVANMess features")
                    w.AddResource("msgSchreibenDerISTDatei", "Writing the IST File")
                    w.AddResource("msgSchreibenKeinIXVIVANMessElementImMessprogramm", "The active  part program doens't contain IXVIVANMess features")
                    w.AddResource("msgSchreibenAchtung", "Attention")
                    w.AddResource("msgSchreibenElementeOhneDasSieGemessenWurden", "The IST file get written, without having the listed features measured.")
                    ' The English messages use the same CR LF layout as the German ones, so both
                    ' versions of a message break at the same places.
                    w.AddResource("msgFehlerStrukturMessprogamm", "Error in the Label structure of the part program" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                      Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                      "A feature should get replace but the corresponding " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                      "structured Label in the part program is missing.")
                    w.AddResource("msgFehlerBeimSchreibenDesMessprogamm", "Error when writing the part program")

                    w.AddResource("msgPCDMISCaption", "IXVIVANMess Converter")
                    ' Like the German text, this one has three paragraphs, and its middle
                    ' paragraph also spans two lines.
                    w.AddResource("msgPCDMISIsNotRunning", "PC-DMIS is not running on this machine." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  "The IXVIVANMess converter is using PC-DMIS automation" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  "and can not execute without having PC-DMIS running." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  "Start PC-DMIS first and try again.")
                    w.AddResource("msgPCDMISNoActivePP", "No active part program found." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  "The IXVIVANMess converter is using PC-DMIS automation" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  "and expects that a part program is active to write to." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  "Open a part program and try again.")
                    w.AddResource("msgPCDMISLicensIsMissing", "No Lizens found." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                      Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                      "The IXVIVANMess converter needs a lizens." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                      Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                      "Please contact your supplier.")

                    ' The keys match, but the wording is not a literal translation. The English
                    ' value ends by asking the user to contact the vendor, while the German value
                    ' states that the operation cannot run without the option.
                    w.AddResource("msgOperationNotAllowedWithoutIXVIVANLicense", "The option 'IXVIVAN Translator' is missing on this port lock. Please contact your vendor.")
                    w.AddResource("msgDongleOptionIXVIVANIsMissing", "Dongle option 'IXVIVAN Translator' is missing")


                    ' The same English sample text is stored in both the German and the English
                    ' file.
                    w.AddResource("Description_Elementerkennung_LIKE", Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"Dim testCheck As Boolean" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns True (does ""F"" satisfy ""F""?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""F"" Like ""F""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns False for Option Compare Binary" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    and True for Option Compare Text (does ""F"" satisfy ""f""?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""F"" Like ""f""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns False (does ""F"" satisfy ""FFF""?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""F"" Like ""FFF""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns True (does ""aBBBa"" have an ""a"" at the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    beginning, an ""a"" at the end, and any number of characters in " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    between?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""aBBBa"" Like ""a*a""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns True (does ""F"" occur in the set of" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    characters from ""A"" through ""Z""?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""F"" Like ""[A-Z]""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns False (does ""F"" NOT occur in the " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    set of characters from ""A"" through ""Z""?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""F"" Like ""[!A-Z]""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns True (does ""a2a"" begin and end with" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    an ""a"" and have any single-digit number in between?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""a2a"" Like ""a#a""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns True (does ""aM5b"" begin with an ""a""," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    followed by any character from the set ""L"" through ""P"", followed" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    by any single-digit number, and end with any character NOT in" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    the character set ""c"" through ""e""?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""aM5b"" Like ""a[L-P]#[!c-e]""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns True (does ""BAT123khg"" begin with a" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    ""B"", followed by any single character, followed by a ""T"", and end" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    with zero or more characters of any type?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""BAT123khg"" Like ""B?T*""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"' The following statement returns False (does ""CAT123khg""?) begin with" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    a ""B"", followed by any single character, followed by a ""T"", and" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"'    end with zero or more characters of any type?)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"testCheck = ""CAT123khg"" Like ""B?T*""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
"")


                    ' These are the English status texts for the same Activity_ keys. The keys
                    ' named ÖffneGruppe and SchließeGruppe hold Expand group and Collapse group
                    ' here.
                    w.AddResource("Activity_Ready", "Ready")
                    w.AddResource("Activity_SearchingForGroups", "Searching part program for group commands")
                    w.AddResource("Activity_WritingGroupCommandsFor", "Writing group command")
                    w.AddResource("Activity_DeletingGroupCommandsFor", "Deleting group command")
                    w.AddResource("Activity_ÖffneGruppe", "Expand group")
                    w.AddResource("Activity_SchließeGruppe", "Collapse group")

                    w.AddResource("MessageBox.Caption_ApplicationWillRestart", "Application will restart")
                    w.AddResource("MessageBox.Text_ApplicationWillRestart", "The application will restart now.")
            End Select
        Catch ex As Exception
            ' The caption names this section, so the message box shows where the failure happened.
            ' Only ex.Message is shown; the key that was being written when the failure happened
            ' is not named.
            MessageBox.Show(ex.Message, "StringRes - Localize_MainWindow()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' This section has no exception handler, so errors from AddResource propagate to the caller.
    ''' Only "de" and "gb" write anything; every other language adds no keys.
    ''' </summary>
    Public Sub Localize_AutomationAccessToPowerPoint(ByVal w As ResXResourceWriter, ByVal sLang As String)
        ' Each of the two branches writes the same five keys: one caption and four connection
        ' messages.
        Select Case sLang
            Case Is = "de"
                ' msgPowerpointCaption is a short heading, kept under its own key apart from the
                ' longer message texts below.
                w.AddResource("msgPowerpointCaption", "PowerPoint Verbindungsfehler")
                ' This text has a blank line after its first sentence, followed by two lines with
                ' no blank line between them.
                w.AddResource("msgPowerpointIsRunningButHandleNotAccessible", "Powerpoint läuft zwar auf diesem Rechner," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  "aber die Prozess-Handle ist nicht zugänglich." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  "Bitte Starten Sie Powerpoint und den CSV-Konverter unter dem gleichen Benutzer.")

                ' This is the general connection failure. The two keys after it repeat its first
                ' two paragraphs and add a third paragraph that names the bitness of each process.
                w.AddResource("msgPowerpointCannotConnect", "Fehler bei Verbinden." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     "Die Verbindung zu Powerpoint kann nicht hergestellt werden.")
                ' The two bitness messages are separate keys. Each one names the opposite
                ' combination of 64-bit and 32-bit processes, so swapping the keys swaps the
                ' meaning.
                w.AddResource("msgPowerpointCannotConnect_PowerpointIs64Bit_CSVIs32Bit", "Fehler beim Verbinden." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
              Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
              "Die Verbindung zu Powerpoint kann nicht hergestellt werden." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
              Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
              "Powerpoint läuft als 64-Bit Prozess während der CSV-Konverter als 32-Bit Prozess läuft.")
                ' This key mirrors the previous one, with the converter on the 64-bit side. Its
                ' text describes a 32-bit PowerPoint combined with a 64-bit converter.
                w.AddResource("msgPowerpointCannotConnect_PowerpointIs32Bit_CSVIs64Bit", "Fehler beim Verbinden." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                  "Die Verbindung zu Powerpoint kann nicht hergestellt werden." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                  "Powerpoint läuft als 32-Bit Prozess während der CSV-Konverter als 64-Bit Prozess läuft.")

            ' The English branch writes the same five keys in the same order as the German one.
            Case Is = "gb"
                w.AddResource("msgPowerpointCaption", "Powerpoint Connect Error")
                w.AddResource("msgPowerpointIsRunningButHandleNotAccessible", "Powerpoint is running on this machine," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  "but its process handle is not accessible." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                  "Please start Powerpoint and this application from the same user.")
                w.AddResource("msgPowerpointCannotConnect", "Cannot connect." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
              Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
              "Cannot get the connection to Powerpoint.")
                w.AddResource("msgPowerpointCannotConnect_PowerpointIs64Bit_CSVIs32Bit", "Cannot connect." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                              Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                              "Cannot get the connection to Powerpoint." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                              Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                              "Powerpoint runs as 64-bit process while the CSV converter is a 32-bit process.")

                w.AddResource("msgPowerpointCannotConnect_PowerpointIs32Bit_CSVIs64Bit", "Cannot connect." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                              Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                              "Cannot get the connection to PC-DMIS." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                              Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                              "Powerpoint runs as 32-bit process while the CSV converter is a 64-bit process.")

        End Select
    End Sub

    ''' <summary>
    ''' The ENUM_FILTER_ keys join their parts with an underscore, while the ENUM_OUTPUT and
    ''' ENUM_ID_TYP keys use a dot. A lookup has to use the exact form written here.
    ''' </summary>
    Public Sub Localize_Enumerations(ByVal w As ResXResourceWriter, ByVal sLang As String)
        ' Each branch writes eleven keys: five filter values, four output values and two ID types.
        ' Any other language gets none of them.
        Select Case sLang
            Case Is = "de"
                ' The German and English values differ only in text. The keys are identical in
                ' both branches so that one lookup works for either language.
                w.AddResource("ENUM_FILTER_AUS", "AUS")
                w.AddResource("ENUM_FILTER_TEIL", "TEIL")
                w.AddResource("ENUM_FILTER_BEREICH", "BEREICH")
                w.AddResource("ENUM_FILTER_REGION", "REGION")
                w.AddResource("ENUM_FILTER_TYP", "TYP")

                ' ENUM_OUTPUT.REPORT holds "Report" in both files, while the other three output
                ' values differ between the languages.
                w.AddResource("ENUM_OUTPUT.NONE", "Keine")
                w.AddResource("ENUM_OUTPUT.BOTH", "Beide")
                w.AddResource("ENUM_OUTPUT.REPORT", "Report")
                w.AddResource("ENUM_OUTPUT.STATISTICS", "Statistik")

                ' The two ID type values are upper case in both languages: KURZ and LANG here,
                ' SHORT and LONG in the English branch.
                w.AddResource("ENUM_ID_TYP.SHORT", "KURZ")
                w.AddResource("ENUM_ID_TYP.LONG", "LANG")

            Case Is = "gb"
                ' In the English values, AUS becomes OFF, TEIL becomes PART, BEREICH becomes AREA
                ' and TYP becomes TYPE. REGION stays REGION.
                w.AddResource("ENUM_FILTER_AUS", "OFF")
                w.AddResource("ENUM_FILTER_TEIL", "PART")
                w.AddResource("ENUM_FILTER_BEREICH", "AREA")
                w.AddResource("ENUM_FILTER_REGION", "REGION")
                w.AddResource("ENUM_FILTER_TYP", "TYPE")

                w.AddResource("ENUM_OUTPUT.NONE", "None")
                w.AddResource("ENUM_OUTPUT.BOTH", "Both")
                w.AddResource("ENUM_OUTPUT.REPORT", "Report")
                w.AddResource("ENUM_OUTPUT.STATISTICS", "Statistics")

                w.AddResource("ENUM_ID_TYP.SHORT", "SHORT")
                w.AddResource("ENUM_ID_TYP.LONG", "LONG")

        End Select
    End Sub


    ''' <summary>
    ''' Declared Friend, unlike the other section writers. The "cn" branch writes the English texts,
    ''' but it is only reached when Make_ResX is called with "cn".
    ''' </summary>
    Friend Sub Localize_FrmIXVIVANMessSettingsDockContent(ByVal w As ResXResourceWriter, ByVal sLang As String)
        ' Seven keys are written for each of "de", "gb" and "cn", and nothing is written for any
        ' other language.
        Select Case sLang
            Case Is = "de"

                ' Text and TabText are separate keys even though they hold the same value, so each
                ' one has to be written.
                w.AddResource("FrmIXVIVANMessSettingsDockContent.Text", "Einstellungen")
                w.AddResource("FrmIXVIVANMessSettingsDockContent.TabText", "Einstellungen")

                ' The five dock-state menu texts use the Name.Text key form, the same form used
                ' for the window keys above.
                w.AddResource("FloatingToolStripMenuItem.Text", "Unverankert")
                w.AddResource("DockableToolStripMenuItem.Text", "Andockbar")
                w.AddResource("TabbedDocumentToolStripMenuItem.Text", "Dokument im Registerkartenformat")
                w.AddResource("AutoHideToolStripMenuItem.Text", "Automatisch im Hintergrund")
                w.AddResource("HideToolStripMenuItem.Text", "Ausblenden")

            Case Is = "gb"

                ' The English texts say Properties where the German ones say Einstellungen.
                w.AddResource("FrmIXVIVANMessSettingsDockContent.Text", "Properties")
                w.AddResource("FrmIXVIVANMessSettingsDockContent.TabText", "Properties")

                w.AddResource("FloatingToolStripMenuItem.Text", "Floating")
                w.AddResource("DockableToolStripMenuItem.Text", "Dockable")
                w.AddResource("TabbedDocumentToolStripMenuItem.Text", "Tabbed Document")
                w.AddResource("AutoHideToolStripMenuItem.Text", "Auto Hide")
                w.AddResource("HideToolStripMenuItem.Text", "Hide")

            Case Is = "cn"
                w.AddResource("FrmIXVIVANMessSettingsDockContent.Text", "Properties")
                w.AddResource("FrmIXVIVANMessSettingsDockContent.TabText", "Properties")

                w.AddResource("FloatingToolStripMenuItem.Text", "Floating")
                w.AddResource("DockableToolStripMenuItem.Text", "Dockable")
                w.AddResource("TabbedDocumentToolStripMenuItem.Text", "Tabbed Document")
                w.AddResource("AutoHideToolStripMenuItem.Text", "Auto Hide")
                w.AddResource("HideToolStripMenuItem.Text", "Hide")

        End Select

    End Sub

    ''' <summary>
    ''' Property grid labels come in pairs of keys, Displayname_ or DisplayName_ for the label and
    ''' Description_ for the help text. The casing of that prefix differs between keys, and a lookup
    ''' must use each key's exact spelling.
    ''' </summary>
    Public Sub Localize_ThePropertyGrid(ByVal w As ResXResourceWriter, ByVal sLang As String)
        Select Case sLang
            Case Is = "de"
                ' These are the tooltips for the grid's three toolbar buttons. They use the
                ' Name.ToolTipText key form that the main window section also uses.
                w.AddResource("PropertyGrid_NachKategorien.ToolTipText", "Nach Kategorien")
                w.AddResource("PropertyGrid_Alphabetisch.ToolTipText", "Alphabetisch")
                w.AddResource("PropertyGrid_Eigenschaftenseiten.ToolTipText", "Eigenschaftenseiten")

                ' Category_ keys hold the group headings under which the grid groups its
                ' properties.
                w.AddResource("Category_Merkmale", "Merkmale")
                ' Each setting is written as a display-name key immediately followed by its
                ' description key. The pairs that belong to one Category_ key come right after
                ' that heading.
                w.AddResource("Displayname_UserWantsXYZForEdgepointsJaNein", "XYZ für Kantenpunkte")
                w.AddResource("Description_UserWantsXYZForEdgepointsJaNein", "Ausgabe der X, Y und Z Koordinaten für alle Kantenpunkte")
                w.AddResource("Displayname_UserWantsXYZForAllPointsJaNein", "XYZ für Punkte")
                w.AddResource("Description_UserWantsXYZForAllPointsJaNein", "Ausgabe der X, Y und Z Koordinaten für alle Punkte")
                w.AddResource("Displayname_UserWantsXYZForSurfacepointsJaNein", "XYZ für Flächenpunkte")
                w.AddResource("Description_UserWantsXYZForSurfacepointsJaNein", "Ausgabe der X, Y und Z Koordinaten für alle Flächenpunkte")
                w.AddResource("Displayname_OutputCase", "Ausgabe nach")
                w.AddResource("Description_OutputCase", "Steuert die Ausgabe der Merkmale")

                w.AddResource("Category_Import", "Import")
                ' The numbers 7 and 62 are part of the displayed text. Changing the limit they
                ' describe means editing this text in both language branches.
                w.AddResource("Displayname_MehrAlsSiebenSlashzeichenProSNRZeileJaNein", "Mehr als 7 '/' pro SNR ")
                w.AddResource("Description_MehrAlsSiebenSlashzeichenProSNRZeileJaNein", "Die eingelesenen SNR Zeilen dürfen mehr als 7 '/' Zeichen enthalten")
                ' This key writes the number as digits (62), while the slash key above spells it
                ' as a word (Sieben). A lookup must use each key exactly as written.
                w.AddResource("Displayname_MehrAls62ZeichenProZeile", "Mehr als 62 Zeichen pro Zeile")
                w.AddResource("Description_MehrAls62ZeichenProZeile", "Legen Sie fest ob auch Zeilen mit mehr als 62 Zeichen eingelesen werden")
                w.AddResource("Displayname_GroupFeatures", "Elemente gruppieren")
                w.AddResource("Description_GroupFeatures", "Legt für jedes IXVIVANMess-Element eine Gruppe an")

                w.AddResource("Category_Kommentare", "Kommentare IST Datei")
                w.AddResource("Displayname_ProzentKommentareAusblenden", "% Kommentare ausblenden ")
                w.AddResource("Description_ProzentKommentareAusblenden", "Die % Kommentare werden in der IST Datei ausgeblenden")
                w.AddResource("Displayname_SlashKommentareAusblenden", "/ Kommentare ausblenden ")
                w.AddResource("Description_SlashKommentareAusblenden", "Die / Kommentare werden in der IST Datei ausgeblenden")

                ' The deletion group has four settings, each with a Displayname_ and a
                ' Description_ key: the main switch, date and time, SOL file name, and inspector
                ' name.
                w.AddResource("Category_LöschenProtokollieren", "Protokolliere Löschen")
                w.AddResource("Displayname_LöschenProtokollierenJaNein", "Löschen Protokollieren")
                w.AddResource("Description_LöschenProtokollierenJaNein", "Protokolliert das Löschen von Elementen im Messprogramm")
                w.AddResource("Displayname_LöschenProtokollierenDatumUndUhrzeit", "Datum und Uhrzeit")
                w.AddResource("Description_LöschenProtokollierenDatumUndUhrzeit", "Protokolliert das Datum und die Uhrzeit beim Löschen von Elementen im Messprogramm")
                w.AddResource("Displayname_LöschenProtokollierenNameSOLDatei", "Name der SOL Datei")
                w.AddResource("Description_LöschenProtokollierenNameSOLDatei", "Protokolliert den Namen der SOL Datei beim Löschen von Elementen im Messprogramm")
                w.AddResource("Displayname_LöschenProtokollierenPrüferAusProtokollkopf", "Prüfername")
                w.AddResource("Description_LöschenProtokollierenPrüferAusProtokollkopf", "Protokolliert den Prüfernamen beim Löschen von Elementen im Messprogramm")

                ' This group has the same four settings as the deletion group, with Löschen
                ' replaced by Ändern in every key. Both groups have to be edited together to stay
                ' parallel.
                w.AddResource("Category_ÄndernProtokollieren", "Protokolliere Ändern")
                w.AddResource("Displayname_ÄndernProtokollierenJaNein", "Ändern Protokollieren")
                w.AddResource("Description_ÄndernProtokollierenJaNein", "Protokolliert das Ändern von Elementen im Messprogramm")
                w.AddResource("Displayname_ÄndernProtokollierenDatumUndUhrzeit", "Datum und Uhrzeit")
                w.AddResource("Description_ÄndernProtokollierenDatumUndUhrzeit", "Protokolliert das Datum und die Uhrzeit beim Ändern von Elementen im Messprogramm")
                w.AddResource("Displayname_ÄndernProtokollierenNameSOLDatei", "Name der SOL Datei")
                w.AddResource("Description_ÄndernProtokollierenNameSOLDatei", "Protokolliert den Namen der SOL Datei beim Ändern von Elementen im Messprogramm")
                w.AddResource("Displayname_ÄndernProtokollierenPrüferAusProtokollkopf", "Prüfername")
                w.AddResource("Description_ÄndernProtokollierenPrüferAusProtokollkopf", "Protokolliert den Prüfernamen beim Ändern von Elementen im Messprogramm")


                ' In this pair the Description_ key is written before its Displayname_ key, unlike
                ' the other pairs in this branch. The order does not affect lookups, which match
                ' by name.
                w.AddResource("Category_Others", "Sonstige")
                ' The single line break splits this description over two lines in the grid's help
                ' area.
                w.AddResource("Description_IsAutoLoadSOL", "Letzte SOL-Datei beim Start" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     "automatisch einlesen")
                w.AddResource("Displayname_IsAutoLoadSOL", "SOL Auto Import")
                ' In this group, InsertAtLabel and PointCloudID use DisplayName_ with a capital N,
                ' while AddTips and IPDFile use Displayname_.
                w.AddResource("Category_WriteOptions", "Messprogramm schreiben")
                w.AddResource("DisplayName_InsertAtLabel", "Einfügen bei")
                w.AddResource("Description_InsertAtLabel", "Sprungmarke im Messprogramm zum Einfügen auswählen")
                w.AddResource("DisplayName_PointCloudID", "Punktewolke")
                w.AddResource("Description_PointCloudID", "Punktewolke im Messprogramm zur Berechnung der Laser Elemente auswählen")
                w.AddResource("Displayname_AddTips", "Schreibe Taster")
                w.AddResource("Description_AddTips", "Schreibe Taster aus Elementvektor")
                w.AddResource("Displayname_IPDFile", "IPD Datei")
                w.AddResource("Description_IPDFile", "Die Technologiedatei mit den Standard-Elementeigenschaften")

                ' DisplayName_IDTyp also uses the capital-N form, while its description key uses
                ' the usual Description_ prefix.
                w.AddResource("DisplayName_IDTyp", "ID Typ")
                ' The ID samples after "Lang" and "Kurz" are literal display text and are shown
                ' exactly as written.
                w.AddResource("Description_IDTyp", "Typ der ID auswählen (Lang oder Kurz)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     "  Lang : 7285029_Mxx_H0011_Lnnn " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     "  Kurz : Lxxnnnn ")
                ' The PC-DMIS category holds a single setting, PCDVisibleJaNein.
                w.AddResource("Category_PCDMIS", "Einstellungen PC-DMIS")
                w.AddResource("Displayname_PCDVisibleJaNein", "PC-DMIS sichtbar")
                ' The True and False lines describe the two values of the PCDVisibleJaNein
                ' setting, one line for each value.
                w.AddResource("Description_PCDVisibleJaNein", "Hier wird festgelegt ob PC-DMIS beim Einlesen sichtbar ist oder nicht" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     "  -  True    der Import erfolgt langsam (aber sichtbar) " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     "  -  False    der Import erfolgt schnell (und nicht sichtbar)")
                ' The change manager group has two on/off settings followed by four thresholds.
                ' The Treshold spelling in these keys has to be used as written.
                w.AddResource("Category_Änderungsmanager", "Änderungsmanager")
                w.AddResource("Displayname_IsChangemanagerSupportEnabledFor_Comments", "Kommentare")
                w.AddResource("Description_IsChangemanagerSupportEnabledFor_Comments", "Aktiviert/deaktiviert das Änderungsmanagement für Kommentare")
                w.AddResource("Displayname_IsChangemanagerSupportEnabledFor_Alignments", "Ausrichtungen")
                w.AddResource("Description_IsChangemanagerSupportEnabledFor_Alignments", "Aktiviert/deaktiviert das Änderungsmanagement für Ausrichtungen")
                w.AddResource("Displayname_Treshold_XYZ", "Grenzwert XYZ")
                w.AddResource("Description_Treshold_XYZ", "Festlegen des Grenzwerts für die XYZ Werte")
                w.AddResource("Displayname_Treshold_IJK", "Grenzwert IJK")
                w.AddResource("Description_Treshold_IJK", "Festlegen des Grenzwerts für die IJK Werte")
                w.AddResource("Displayname_Treshold_TOL", "Grenzwert Toleranzen")
                w.AddResource("Description_Treshold_TOL", "Festlegen des Grenzwerts für die Toleranzwerte")
                w.AddResource("Displayname_Treshold_Mappen", "Grenzwert Abgleich")
                w.AddResource("Description_Treshold_Mappen", "Festlegen des Grenzwerts für den Elementabgleich")

            ' "gb" and "cn" share the English texts in this branch.
            Case Is = "gb", "cn"
                ' The English values mirror the German branch key for key and in the same order. A
                ' key added to the German branch needs the same key here to exist for "gb" and
                ' "cn".
                w.AddResource("PropertyGrid_NachKategorien.ToolTipText", "For Categories")
                w.AddResource("PropertyGrid_Alphabetisch.ToolTipText", "Alphabetic")
                w.AddResource("PropertyGrid_Eigenschaftenseiten.ToolTipText", "Property Pages")

                ' Category_Merkmale is translated as Dimensions, and the setting texts under it
                ' speak of dimensions and points.
                w.AddResource("Category_Merkmale", "Dimensions")
                w.AddResource("Displayname_UserWantsXYZForEdgepointsJaNein", "XYZ for edge points")
                w.AddResource("Description_UserWantsXYZForEdgepointsJaNein", "Output of X, Y and Z coordinates for all edge points")
                w.AddResource("Displayname_UserWantsXYZForAllPointsJaNein", "XYZ for points")
                w.AddResource("Description_UserWantsXYZForAllPointsJaNein", "Output of X, Y and Z coordinates for all points")
                w.AddResource("Displayname_UserWantsXYZForSurfacepointsJaNein", "XYZ for surface points")
                w.AddResource("Description_UserWantsXYZForSurfacepointsJaNein", "Output of X, Y and Z coordinates for all surface points")
                w.AddResource("Displayname_OutputCase", "Output to")
                w.AddResource("Description_OutputCase", "Controls the output of the dimensions")

                w.AddResource("Category_Import", "Import")
                ' The English display name shows the slash without the quotes that surround it in
                ' the German text.
                w.AddResource("Displayname_MehrAlsSiebenSlashzeichenProSNRZeileJaNein", "More than 7 / per SNR ")
                w.AddResource("Description_MehrAlsSiebenSlashzeichenProSNRZeileJaNein", "Support for more than 7 / per SNR line")
                w.AddResource("Displayname_MehrAls62ZeichenProZeile", "More than 62 chars per line")
                w.AddResource("Description_MehrAls62ZeichenProZeile", "Defines whether lines with more than 62 characters will be imported")
                w.AddResource("Displayname_GroupFeatures", "Group features")
                w.AddResource("Description_GroupFeatures", "Defines if a group is created for each IXVIVANMess feature")

                w.AddResource("Category_Kommentare", "Comments IST file")
                w.AddResource("Displayname_ProzentKommentareAusblenden", "Hide % comments")
                w.AddResource("Description_ProzentKommentareAusblenden", "'%' comments will not be written to the IST file")
                w.AddResource("Displayname_SlashKommentareAusblenden", "Hide '/' comments ")
                w.AddResource("Description_SlashKommentareAusblenden", "'/' comments will not be written to the IST file")

                w.AddResource("Category_LöschenProtokollieren", "Record Delete operations")
                w.AddResource("Displayname_LöschenProtokollierenJaNein", "Record deletions")
                w.AddResource("Description_LöschenProtokollierenJaNein", "Records when a feature get deleted in the part program")
                w.AddResource("Displayname_LöschenProtokollierenDatumUndUhrzeit", "Date and time")
                w.AddResource("Description_LöschenProtokollierenDatumUndUhrzeit", "Records the date and time when a feature get deleted in the part program")
                w.AddResource("Displayname_LöschenProtokollierenNameSOLDatei", "Name of SOL file")
                w.AddResource("Description_LöschenProtokollierenNameSOLDatei", "Records the name of SOL file when a feature get deleted in the part program")
                w.AddResource("Displayname_LöschenProtokollierenPrüferAusProtokollkopf", "User name")
                w.AddResource("Description_LöschenProtokollierenPrüferAusProtokollkopf", "Records the user name when a feature get deleted in the part program")

                w.AddResource("Category_ÄndernProtokollieren", "Record Change operations")
                w.AddResource("Displayname_ÄndernProtokollierenJaNein", "Record changes")
                w.AddResource("Description_ÄndernProtokollierenJaNein", "Records when a feature get changed in the part program")
                w.AddResource("Displayname_ÄndernProtokollierenDatumUndUhrzeit", "Date and time")
                w.AddResource("Description_ÄndernProtokollierenDatumUndUhrzeit", "Records the date and time when a feature get changed in the part program")
                w.AddResource("Displayname_ÄndernProtokollierenNameSOLDatei", "Name of SOL file")
                w.AddResource("Description_ÄndernProtokollierenNameSOLDatei", "Records the name of SOL file when a feature get changed in the part program")
                w.AddResource("Displayname_ÄndernProtokollierenPrüferAusProtokollkopf", "User name")
                w.AddResource("Description_ÄndernProtokollierenPrüferAusProtokollkopf", "Records the user name when a feature get changed in the part program")


                w.AddResource("Category_Others", "Others")
                ' This has the same single line break as the German description, splitting the
                ' text after the word imports.
                w.AddResource("Description_IsAutoLoadSOL", "Last SOL file imports" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     "at launch")
                w.AddResource("Displayname_IsAutoLoadSOL", "SOL Auto Import")
                w.AddResource("Category_WriteOptions", "Write Options")
                w.AddResource("DisplayName_InsertAtLabel", "Insert at")
                w.AddResource("Description_InsertAtLabel", "Select part program Label to insert at")
                w.AddResource("DisplayName_PointCloudID", "Point cloud")
                w.AddResource("Description_PointCloudID", "Select as point cloud to extract the laser features")
                w.AddResource("Displayname_AddTips", "Write Tip commands")
                w.AddResource("Description_AddTips", "Write tips commands from feature vector")
                w.AddResource("Displayname_IPDFile", "IPD file")
                w.AddResource("Description_IPDFile", "The IPD technology file with the default feature properties")

                w.AddResource("DisplayName_IDTyp", "ID typ")
                ' The English description keeps the same sample IDs as the German one. Only the
                ' labels "Long" and "Short" are translated.
                w.AddResource("Description_IDTyp", "Select the ID type (long oder short)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     "  Long : 7285029_Mxx_H0011_Lnnn " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     " Short : Lxxnnnn ")
                ' The English PC-DMIS category heading is IXVIVANMessSettings PC-DMIS, whereas the
                ' German heading is Einstellungen PC-DMIS.
                w.AddResource("Category_PCDMIS", "IXVIVANMessSettings PC-DMIS")
                w.AddResource("Displayname_PCDVisibleJaNein", "PC-DMIS visible")
                ' This uses the same two-line True/False layout as the German description, with
                ' the same leading "  -  " marker on each value line.
                w.AddResource("Description_PCDVisibleJaNein", "This defines whether or not PC-DMIS is visible during the import" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     "  -  True    the import is slow (but visible) " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                                     "  -  False    the import is fast (and invisible)")

                w.AddResource("Category_Änderungsmanager", "Changemanager")
                w.AddResource("Displayname_IsChangemanagerSupportEnabledFor_Comments", "Comments")
                w.AddResource("Description_IsChangemanagerSupportEnabledFor_Comments", "Enables/disables the change management for comments")
                w.AddResource("Displayname_IsChangemanagerSupportEnabledFor_Alignments", "Alignments")
                w.AddResource("Description_IsChangemanagerSupportEnabledFor_Alignments", "Enables/disables the change management for alignments")
                ' The Treshold spelling appears in the English values as well as in the keys.
                w.AddResource("Displayname_Treshold_XYZ", "Treshold XYZ")
                w.AddResource("Description_Treshold_XYZ", "Definition of the treshold for the XYZ values")
                w.AddResource("Displayname_Treshold_IJK", "Treshold IJK")
                w.AddResource("Description_Treshold_IJK", "Definition of the treshold for the IJK values")
                w.AddResource("Displayname_Treshold_TOL", "Treshold tolerances")
                w.AddResource("Description_Treshold_TOL", "Definition of the treshold for the tolerance values")
                w.AddResource("Displayname_Treshold_Mappen", "Treshold mapping")
                w.AddResource("Description_Treshold_Mappen", "Definition of the treshold for the mapping of the features")

            ' Any other language writes none of the property grid keys, so lookups for them return
            ' "".
            Case Else
                'Not yet localized
        End Select
    End Sub

    ''' <summary>
    ''' Case Else writes nothing, so only "de" and "gb" get these keys.
    ''' </summary>
    Public Sub Localize_HeaderForm(ByVal w As ResXResourceWriter, ByVal sLang As String)
        ' Each of the two branches writes three keys: the form title, the cancel button and the
        ' UserID tooltip.
        Select Case sLang
            Case Is = "de"
                ' FrmIXVIVANHeader.Text follows the FormName.Text form that other form titles in
                ' this file also use, such as FrmMain.Text and FrmLicenseIsMissing.Text.
                w.AddResource("FrmIXVIVANHeader.Text", "IXVIVANMess Kopfdaten")
                ' The key keeps the control's German name in both branches. Only the value changes
                ' between Abbruch and Cancel.
                w.AddResource("btn_Abbruch.Text", "Abbruch")

                ' The UserID tooltip reads the same in both languages, but it has to be written in
                ' each branch to exist in each file.
                w.AddResource("Header_UserID.ToolTipText", "UserID")
            Case Is = "gb"
                w.AddResource("FrmIXVIVANHeader.Text", "IXVIVANMess Headerdata")
                w.AddResource("btn_Abbruch.Text", "Cancel")

                w.AddResource("Header_UserID.ToolTipText", "UserID")
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' The dot in these keys is simply part of the key name. The values start with "% " in every
    ''' language branch.
    ''' </summary>
    Public Sub Localize_PCDStatusBarMessages(ByVal w As ResXResourceWriter, ByVal sLang As String)
        ' Six status keys are written for each of "de", "gb" and "cn".
        Select Case sLang
            Case Is = "de"
                ' msgPCDStatus.Fertig is the one value in each branch without the "% " prefix.
                w.AddResource("msgPCDStatus.Fertig", "Fertig")
                ' The other five values share the form "% VERB - object" with the verb in
                ' capitals. The English branch keeps that form with OUTPUT, WRITE, ANALYZE and
                ' READ.
                w.AddResource("msgPCDStatus.OUTPUTSchreibeMesselement", "% AUSGABE - IXVIVANMess Element")
                w.AddResource("msgPCDStatus.WRITEAktuelleZeile", "% SCHREIBE - Aktuelle Zeile")
                w.AddResource("msgPCDStatus.ANALYZEAktuelleZeile", "% ANALYSE - Aktuelle Zeile")
                w.AddResource("msgPCDStatus.READAktuelleZeile", "% LESE - Aktuelle Zeile")
                w.AddResource("msgPCDStatus.WRITEMesselement", "% SCHREIBE - IXVIVANMess Element")

            Case Is = "gb"
                ' The English values keep the German-based key names. For example, the key
                ' msgPCDStatus.Fertig returns "Done" from the English file.
                w.AddResource("msgPCDStatus.Fertig", "Done")

                w.AddResource("msgPCDStatus.OUTPUTSchreibeMesselement", "% OUTPUT - IXVIVANMess Feature")
                w.AddResource("msgPCDStatus.WRITEAktuelleZeile", "% WRITE - Current Line")
                w.AddResource("msgPCDStatus.ANALYZEAktuelleZeile", "% ANALYZE - Current Line")
                w.AddResource("msgPCDStatus.READAktuelleZeile", "% READ - Current Line")
                w.AddResource("msgPCDStatus.WRITEMesselement", "% WRITE - IXVIVANMess Feature")

            ' This branch repeats the English texts for "cn" and is reached only when Make_ResX is
            ' called with "cn".
            Case Is = "cn"
                w.AddResource("msgPCDStatus.Fertig", "Done")

                w.AddResource("msgPCDStatus.OUTPUTSchreibeMesselement", "% OUTPUT - IXVIVANMess Feature")
                w.AddResource("msgPCDStatus.WRITEAktuelleZeile", "% WRITE - Current Line")
                w.AddResource("msgPCDStatus.ANALYZEAktuelleZeile", "% ANALYZE - Current Line")
                w.AddResource("msgPCDStatus.READAktuelleZeile", "% READ - Current Line")
                w.AddResource("msgPCDStatus.WRITEMesselement", "% WRITE - IXVIVANMess Feature")

        End Select
    End Sub

    ''' <summary>
    ''' Texts for the form that lists features which are not yet measured or have no defined
    ''' measuring sequence.
    ''' </summary>
    Public Sub Localize_FormListTheNotMarkedElements(ByVal w As ResXResourceWriter, ByVal sLang As String)
        ' The German branch writes five distinct keys: the form title, two labels and two tab page
        ' captions.
        Select Case sLang
            Case Is = "de"
                w.AddResource("lbl_NotMeasuredFeatures.Text", "Folgende IXVIVANMess Elemente im Messprogramm wurden nicht gemessen oder der Messablauf wurde noch nicht definiert:")
                w.AddResource("FormListTheNotMarkedElements.Text", "Nicht gemessene Elemente")
                w.AddResource("lbl_CreateIST.Text", "OK erstellt die IST Datei, ohne das die Elemente gemessen wurden!")
                w.AddResource("TabPageMessablaufNichtDefiniert.Text", "Messablauf nicht definiert")
                w.AddResource("TabPageElementNichtMarkiert.Text", "Nicht markierte Elemente")

            Case Is = "gb"
                w.AddResource("lbl_NotMeasuredFeatures.Text", "The listed IXVIVANMess features in the part program have not yet been measured or the feature execution has not yet been defined:")
                w.AddResource("FormListTheNotMarkedElements.Text", "Not Measured Features")
                w.AddResource("lbl_CreateIST.Text", "OK create the IST file, without having these features measured!")
                w.AddResource("TabPageMessablaufNichtDefiniert.Text", "Measure sequence not defined")
                w.AddResource("TabPageElementNichtMarkiert.Text", "Messablauf nicht definiert")
                w.AddResource("TabPageElementNichtMarkiert.Text", "Not marked Features")
            Case Is = "cn"
                w.AddResource("lbl_NotMeasuredFeatures.Text", "The listed IXVIVANMess features in the part program have not yet been measured or the feature execution has not yet been defined:")
                w.AddResource("FormListTheNotMarkedElements.Text", "Not Measured Features")
                w.AddResource("lbl_CreateIST.Text", "OK create the IST file, without having these features measured!")
                w.AddResource("TabPageMessablaufNichtDefiniert.Text", "Measure sequence not defined")
                w.AddResource("TabPageElementNichtMarkiert.Text", "Messablauf nicht definiert")
                w.AddResource("TabPageElementNichtMarkiert.Text", "Not marked Features")

        End Select
    End Sub

    ''' <summary>
    ''' The license message is split across two paragraphs with a blank line between them. German,
    ''' English and "cn" each get their own copy of the text.
    ''' </summary>
    Public Sub Localize_FrmLicenseIsMissing(ByVal w As ResXResourceWriter, ByVal sLang As String)
        ' Each of the three branches writes two keys, the form title and the text of the label on
        ' the form.
        Select Case sLang
            Case Is = "de"
                ' FrmLicenseIsMissing.Text is the form title, and lbl_LicenseIsMissing.Text is the
                ' label text on that form.
                w.AddResource("FrmLicenseIsMissing.Text", "Lizenz nicht gefunden")
                w.AddResource("lbl_LicenseIsMissing.Text", "Auf diesem Dongle fehlt die Option IXVIVANMess. Ohne diese Option kann der BMMess-Konverter nicht benutzt werden." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  "Der Programmstart wird abgebrochen.")

            ' The English and "cn" texts are identical. Both say portlock where the German text
            ' says Dongle.
            Case Is = "gb"
                w.AddResource("FrmLicenseIsMissing.Text", "License not found")
                w.AddResource("lbl_LicenseIsMissing.Text", "The option IXVIVANMess is missing on this portlock. Without this option the BMMess Converter cannot get used." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  "The program will not launch.")

            Case Is = "cn"
                w.AddResource("FrmLicenseIsMissing.Text", "License not found")
                w.AddResource("lbl_LicenseIsMissing.Text", "The option IXVIVANMess is missing on this portlock. Without this option the BMMess Converter cannot get used." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                                  "The program will not launch.")

        End Select
    End Sub

    ''' <summary>
    ''' Texts for the dock content's buttons and group boxes. The "gb" and "cn" branches carry
    ''' identical English texts.
    ''' </summary>
    Public Sub Localize_FrmIXVIVANMessDockContent(ByVal w As ResXResourceWriter, ByVal sLang As String)
        ' The button keys come in two sets of three. The RightToLeft buttons move features into
        ' the part program list, and the LeftToRight buttons remove them from it.
        Select Case sLang
            Case Is = "de"
                ' The group-box keys use the gbx_ prefix and the main button uses Btn_ with a
                ' capital B, unlike the btn keys below. Lookups must match that casing unless
                ' Option Compare Text is in effect.
                w.AddResource("Btn_MessprogrammSchreiben.Text", "Messprogram schreiben")
                w.AddResource("gbx_Messprogramm.Text", "Messprogram")
                w.AddResource("gbx_SOLDatei.Text", "SOL Datei")

                w.AddResource("btnMoveSelectedRightToLeft.Text", "Move Selected Features to the part programm list")
                w.AddResource("btnMoveSelectedRightToLeft.Text", "Übernehme ausgewählte Elemente in the Messprogramm Liste")
                ' According to their texts, the AllOnAllSNR keys act on the whole SOL file, while
                ' the plain All keys act on the current list or single part.
                w.AddResource("btnMoveAllFromRightToLeft.Text", "Übernehme alle Elemente aus dieser SOL Liste in the Messprogramm Liste")
                w.AddResource("btnMoveAllOnAllSNRFromRightToLeft.Text", "Übernehme alle Elemente aus der SOL Datei in the Messprogramm Liste")

                w.AddResource("btnMoveSelectedLeftToRight.Text", "Entferne ausgewählte Elmente aus der Messprogramm Liste")
                w.AddResource("btnMoveAllFromLeftToRight.Text", "Entferne alle Elmente für dieses Einzelteil aus der Messprogramm Liste")
                w.AddResource("btnMoveAllOnAllSNRFromLeftToRight.Text", "Entferne alle Elmente aus der Messprogramm Liste")
            Case Is = "gb"
                w.AddResource("Btn_MessprogrammSchreiben.Text", "Create Part Program")
                w.AddResource("gbx_Messprogramm.Text", "Part Programm")
                w.AddResource("gbx_SOLDatei.Text", "SOL File")

                w.AddResource("btnMoveSelectedRightToLeft.Text", "Move selected features to the part programm list")
                w.AddResource("btnMoveAllFromRightToLeft.Text", "Move all features from this SOL list to the part programm list")
                w.AddResource("btnMoveAllOnAllSNRFromRightToLeft.Text", "Move all features from all SOL file to the part programm list")

                w.AddResource("btnMoveSelectedLeftToRight.Text", "Remove selected features from the part programm list")
                w.AddResource("btnMoveAllFromLeftToRight.Text", "Remove all features for this single part from the part programm list")
                w.AddResource("btnMoveAllOnAllSNRFromLeftToRight.Text", "Remove all features from the part programm list")
            Case Is = "cn"
                w.AddResource("Btn_MessprogrammSchreiben.Text", "Create Part Program")
                w.AddResource("gbx_Messprogramm.Text", "Part Programm")
                w.AddResource("gbx_SOLDatei.Text", "SOL File")

                w.AddResource("btnMoveSelectedRightToLeft.Text", "Move selected features to the part programm list")
                w.AddResource("btnMoveAllFromRightToLeft.Text", "Move all features from this SOL list to the part programm list")
                w.AddResource("btnMoveAllOnAllSNRFromRightToLeft.Text", "Move all features from all SOL file to the part programm list")

                w.AddResource("btnMoveSelectedLeftToRight.Text", "Remove selected features from the part programm list")
                w.AddResource("btnMoveAllFromLeftToRight.Text", "Remove all features for this single part from the part programm list")
                w.AddResource("btnMoveAllOnAllSNRFromLeftToRight.Text", "Remove all features from the part programm list")
        End Select
    End Sub

    ''' <summary>
    ''' Messages about the SOL document and about forms that are already open. "gb" and "cn" write
    ''' the same English values.
    ''' </summary>
    Public Sub Localize_FrmSOLDocument(ByVal w As ResXResourceWriter, ByVal sLang As String)
        ' All three branches write the same five key names. Only the values change from German to
        ' English.
        Select Case sLang
            Case Is = "de"
                w.AddResource("msgNoSOLDocument", "Keine SOL Dokument")
                w.AddResource("msgActiveFormIsNoSOLDocument", "Die aktive Form ist kein SOL Dokument")
                w.AddResource("msgFormAlreadyOpened", "Form bereits geöffnet")
                ' The form name is kept untranslated in all languages, and the sentence is split
                ' across this key and msgIsAlreadyOpened.
                w.AddResource("msgTheFrmIXVIVANMessDockContentForm", "Die FrmIXVIVANMessDockContent Form")
                ' The value starts in lower case because it continues the sentence that
                ' msgTheFrmIXVIVANMessDockContentForm begins.
                w.AddResource("msgIsAlreadyOpened", "ist bereits geöffnet.")
            Case Is = "gb"
                w.AddResource("msgNoSOLDocument", "No SOL Document")
                w.AddResource("msgActiveFormIsNoSOLDocument", "The active Form is no SOL document")
                w.AddResource("msgFormAlreadyOpened", "Form alreads opened")
                w.AddResource("msgTheFrmIXVIVANMessDockContentForm", "The FrmIXVIVANMessDockContent Form")
                w.AddResource("msgIsAlreadyOpened", "is already opened.")
            Case Is = "cn"
                w.AddResource("msgNoSOLDocument", "No SOL Document")
                w.AddResource("msgActiveFormIsNoSOLDocument", "The active Form is no SOL document")
                w.AddResource("msgFormAlreadyOpened", "Form alreads opened")
                w.AddResource("msgTheFrmIXVIVANMessDockContentForm", "The FrmIXVIVANMessDockContent Form")
                w.AddResource("msgIsAlreadyOpened", "is already opened.")
        End Select

    End Sub
End Class
End Namespace
