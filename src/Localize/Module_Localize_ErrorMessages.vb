' Adds error, warning and result message texts to a resource writer for one language. "de" and
' "gb" each add the same eleven keys, so every message written here has a counterpart in both
' languages, while other codes add nothing. Suffixes after the dot group the parts of one message,
' such as the text, caption and expanded info of the missing IPD file notice.
Imports GalraTix.Localize
Namespace Localize
''' <summary>
''' Modul Localize Error Messages
''' </summary>
Friend Module Module_Localize_ErrorMessages

    Public Sub Localize_ErrorMessages(ByRef w As Resources.NetStandard.ResXResourceWriter, ByVal sLanguage As String)

        ' Only the strings "de" and "gb" select a branch.
        Select Case sLanguage
            Case "de"

                ' The value ends in a hyphen and a space, so text joined directly after it stays
                ' apart from the dash.
                w.AddResource("Message_LabelFehlt.String", "Label fehlt - ")
                w.AddResource("Message_FehlerStrukturierungMesselement.String", "Fehler in der Strukturierung des Messelements")
                w.AddResource("Message_FehlerStrukturierungKopfdaten.String", "Fehler in der Strukturierung des Protollkopfs")
                w.AddResource("Message_IPDFileIsMissing.Message", "Die IPD Technologiedatei fehlt. Bitte eine Technologiedatei zuweisen.")
                w.AddResource("Message_IPDFileIsMissing.Caption", "IPD Technologiedatei fehlt")
                ' Chr(13) & Chr(10) is a carriage return plus line feed; three of them split this
                ' text into four lines, so the second line starts with "der einzelnen Elemente".
                w.AddResource("Message_IPDFileIsMissing.ExpandedInfo", "Die IPD Datei liefert die Standardparameter" & Chr(13) & Chr(10) & "der einzelnen Elemente. Wenn die Standardparameter" & Chr(13) & Chr(10) & "nicht explizit zugewiesen sind, werden die Messelemente" & Chr(13) & Chr(10) & "mit den zuletzt benutzten Parametern geschrieben.")
                w.AddResource("Message_ISTDateiWurdeGeschrieben.Message", "Die IST-Datei wurde geschrieben.")
                w.AddResource("Message_NumberOfFeaturesThatWereWritten.Message", "Anzahl der geschrieben Messelemente")
                w.AddResource("Message_KeinBMWNMessElementVorhanden.Message", "Die Messroutine enthält keine IXVIVANMess Elemente")
                ' These two keys have no suffix after the name, unlike the others, so they must be
                ' read by the bare name.
                w.AddResource("Message_UnsupportedFeatureType", "Dieser Elementtyp ist wird nicht unterstützt")
                w.AddResource("Message_FeatureExistsMoreThanOnceInSOLFile", "Das Element existiert mehrfach in der SOL Datei")

            Case "gb"

                w.AddResource("Message_LabelFehlt.String", "Label is missing - ")
                w.AddResource("Message_FehlerStrukturierungMesselement.String", "Error in the structure of the feature")
                w.AddResource("Message_FehlerStrukturierungKopfdaten.String", "Error in the structure of the header")
                w.AddResource("Message_IPDFileIsMissing.Message", "IPD technology file is missing. Please assign a technology file.")
                w.AddResource("Message_IPDFileIsMissing.Caption", "IPD technology file is missing")
                ' Same four-line layout as the German text, so both languages break the
                ' explanation at three points.
                w.AddResource("Message_IPDFileIsMissing.ExpandedInfo", "The IPD file contains the standard parameters" & Chr(13) & Chr(10) & "of the single features. If the standard parameters" & Chr(13) & Chr(10) & "are not explicitly assigned, the features will" & Chr(13) & Chr(10) & "be written with the last parameters that were in use.")
                w.AddResource("Message_ISTDateiWurdeGeschrieben.Message", "The IST file was written.")
                w.AddResource("Message_NumberOfFeaturesThatWereWritten.Message", "Number of written features")
                w.AddResource("Message_KeinBMWNMessElementVorhanden.Message", "The measurement routine doesn't contain IXVIVANMess features")
                w.AddResource("Message_UnsupportedFeatureType", "This feature type is not supported")
                w.AddResource("Message_FeatureExistsMoreThanOnceInSOLFile", "The feature exists more than one in the SOL file")

        End Select

    End Sub

End Module
End Namespace
