Imports System.IO
Imports System.Resources.NetStandard
Imports GalraTix.Localize

''' <summary>
''' The language switch reads every text by the same key from the German or the English file, so
''' each section writes the same keys for "de" and "gb".
''' </summary>
Public Class LocalizeTests

    ''' <summary>
    ''' Runs one section's writer for a language into a temporary resx file, then reads the file
    ''' back and returns only its key names, sorted, so the two languages can be compared as plain
    ''' key lists.
    ''' </summary>
    Private Shared Function KeysWritten(section As Action(Of ResXResourceWriter, String), language As String) As List(Of String)
        Dim file As String = Path.GetTempFileName()
        Dim w As New ResXResourceWriter(file)
        section(w, language)
        ' The writer is closed before the reader opens the file, because the resx content is only
        ' written out on close; reading earlier would find an incomplete file.
        w.Close()
        Dim keys As New List(Of String)
        Dim r As New ResXResourceReader(file)
        For Each de As DictionaryEntry In r
            keys.Add(CStr(de.Key))
        Next
        r.Close()
        IO.File.Delete(file)
        ' Sorting makes the comparison ignore the order in which a section adds its keys.
        keys.Sort()
        Return keys
    End Function

    <Fact>
    Public Sub GermanAndEnglishHoldTheSameKeys()
        ' Each entry maps a section name, used as the assertion message, to a call into that
        ' section's writer.
        Dim sections As New Dictionary(Of String, Action(Of ResXResourceWriter, String)) From {
            {"Buttons", Sub(w, l) Module_Localize_Buttons.Localize_Buttons(w, l)},
            {"DocumentTitle", Sub(w, l) Module_Localize_DocumentTitle.Localize_DocumentTitle(w, l)},
            {"ErrorMessages", Sub(w, l) Module_Localize_ErrorMessages.Localize_ErrorMessages(w, l)},
            {"MenuItems", Sub(w, l) Module_Localize_MenuItems.Localize_MenuItems(w, l)},
            {"StatusBarMessages", Sub(w, l) Module_Localize_StatusBarMessages.Localize_StatusBarMessages(w, l)},
            {"Text", Sub(w, l) Module_Localize_Text.Localize_Text(w, l)},
            {"Tooltips", Sub(w, l) Module_Localize_Tooltips.Localize_Tooltips(w, l)},
            {"UserControl_Feature", Sub(w, l) Module_Localize_UserControl_Feature.Localize_UserControl_Feature(w, l)},
            {"UserControl_Features", Sub(w, l) Module_Localize_UserControl_Features.Localize_UserControl_Features(w, l)}
        }
        For Each section In sections
            Dim de = KeysWritten(section.Value, "de")
            Dim gb = KeysWritten(section.Value, "gb")
            ' An empty German section would pass the equality check below against an empty English
            ' one, so at least one key is required.
            Assert.True(de.Count > 0, section.Key)
            ' On failure, the message lists the keys found in only one language. For example, if
            ' German writes "Ok" and English does not, the message is "Buttons: Ok".
            Assert.True(de.SequenceEqual(gb), section.Key & ": " & String.Join(", ", de.Except(gb).Concat(gb.Except(de))))
        Next
    End Sub

End Class
