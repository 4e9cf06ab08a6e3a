' Adds the translated captions and tooltip of the features view to a resource writer for one
' language code. Only "de" and "gb" add entries, and both use the same four keys, so each language
' file holds a matching set. Any other code adds nothing and leaves the writer unchanged.
Imports System.Resources.NetStandard

Namespace Localize

Module Module_Localize_UserControl_Features
    Public Sub Localize_UserControl_Features(ByRef w As ResXResourceWriter, ByVal sLanguage As String)

        Dim _Lang As String
        _Lang = sLanguage
        Select Case _Lang
            Case "de"
                'UserControl_ElementView_Features  (Features.xaml)
                w.AddResource("OpenSKLabelDialog.ToolTipText", "Öffnet den SK Sprungmarke Dialog in PC-DMIS")
                w.AddResource("Label_ElementInMessprogramm.Content", "Element in Messprogramm")
                w.AddResource("Label_ElementInSOLDatei.Content", "Element in SOL-Datei")
                w.AddResource("Label_Abstand_Content.Content", "Abstand")

            ' The English strings are chosen by the code "gb", not "en".
            Case "gb"
                'UserControl_ElementView_Features  (Features.xaml)
                w.AddResource("OpenSKLabelDialog.ToolTipText", "Opens the SK label dialog in PC-DMIS")
                w.AddResource("Label_ElementInMessprogramm.Content", "Feature in measurement routine")
                w.AddResource("Label_ElementInSOLDatei.Content", "Feature in SOL file")
                w.AddResource("Label_Abstand_Content.Content", "Distance")


        End Select
    End Sub
End Module


End Namespace
