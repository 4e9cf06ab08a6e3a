Imports System.Resources.NetStandard

Namespace Localize

''' <summary>
''' The caller owns the writer: this method only adds entries, so generating and closing the resx
''' output stays with the caller, and w is never reassigned despite ByRef.
''' </summary>
Module Module_Localize_UserControl_Feature
    ''' <summary>
    ''' Writes resource keys only for "de" and "gb"; any other language string writes nothing. Both
    ''' branches must use the same keys, since the keys must match the names used in Feature.xaml,
    ''' umlauts included.
    ''' </summary>
    Public Sub Localize_UserControl_Feature(ByRef w As ResXResourceWriter, ByVal sLanguage As String)

        ' The language code is copied to a local only to be matched; sLanguage itself is not
        ' changed.
        Dim _Lang As String
        _Lang = sLanguage
        ' A code such as "en" matches neither case, so w receives no entries and no error is
        ' raised.
        Select Case _Lang
            Case "de"
                'UserControl_ElementView_Dimension (Feature.xaml)
                w.AddResource("TextBlock_Kommentar.Text", "Kommentar")
                w.AddResource("TextBlock_Länge.Text", "Länge")
                w.AddResource("TextBlock_Breite.Text", "Breite")
                w.AddResource("TextBlock_Rundheit.Text", "Rundheit")
                w.AddResource("TextBlock_Zylinderform.Text", "Zylinderform")
                ' The key ends in Toleranz, but the text shown is just "Position", and the gb
                ' branch writes the same text for it.
                w.AddResource("TextBlock_PositionToleranz.Text", "Position")
                w.AddResource("TextBlock_Konzentrizität.Text", "Konzentrizität")
                w.AddResource("TextBlock_Messpunkt.Text", "Messpunkt")
                ' Tooltip entries end in .String instead of .Text; the suffix is part of the key
                ' and must stay as written.
                w.AddResource("Tooltip_Messelement.String", "Messelement")
                w.AddResource("Tooltip_Merkmal.String", "Merkmal")
                w.AddResource("Tooltip_MerkmalFehlt.String", "Merkmal fehlt")
                w.AddResource("Tooltip_MerkmalachseFehlt.String", "Merkmalachse fehlt")
                ' This is the only key here that starts with neither TextBlock_ nor Tooltip_, and
                ' it ends in .ToolTip.
                w.AddResource("ChangeManager_Axis.ToolTip", "Achse")

            ' Uses "gb" as the code for English.
            Case "gb"
                'UserControl_ElementView_Dimension (Feature.xaml)
                w.AddResource("TextBlock_Kommentar.Text", "Comment")
                w.AddResource("TextBlock_Länge.Text", "Lenght")
                w.AddResource("TextBlock_Breite.Text", "Width")
                w.AddResource("TextBlock_Rundheit.Text", "Roundness")
                w.AddResource("TextBlock_Zylinderform.Text", "Cylindricity")
                w.AddResource("TextBlock_PositionToleranz.Text", "Position")
                w.AddResource("TextBlock_Konzentrizität.Text", "Concentricity")
                w.AddResource("TextBlock_Messpunkt.Text", "Point")
                ' "Feature" translates Messelement, while "Dimension" at the next key translates
                ' Merkmal, so the English words do not follow the key names.
                w.AddResource("Tooltip_Messelement.String", "Feature")
                w.AddResource("Tooltip_Merkmal.String", "Dimension")
                w.AddResource("Tooltip_MerkmalFehlt.String", "Dimension is missing")
                w.AddResource("Tooltip_MerkmalachseFehlt.String", "Dimension axis is missing")
                ' Each branch writes thirteen entries, so a key added to only one branch would be
                ' missing for the other language.
                w.AddResource("ChangeManager_Axis.ToolTip", "Axis")

        End Select
    End Sub
End Module
End Namespace
