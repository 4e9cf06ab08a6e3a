''' <summary>
''' A K044/K041 element names its two reference points by the K131/K132 Y field: sign and six
''' digits. Writing the element finds the referenced features by the label built from it (L or R
''' and four digits), so a blank sign, as for any positive number, must give R as "+" does.
''' </summary>
Public Class ReferenceLabelTests

    <Fact>
    Public Sub ReferencePointLabelsTakeTheSideFromTheSign()
        Dim ref1 As New IXVIVANMessData.K131
        Dim ref2 As New IXVIVANMessData.K132

        ref1.ReferenzMesselement1_PunktNr = "Y-000114"
        ref2.ReferenzMesselement2_PunktNr = "Y+000501"
        Assert.Equal("L0114", ref1.ReferenzMesselement1_PunktNr)
        Assert.Equal("R0501", ref2.ReferenzMesselement2_PunktNr)

        ref1.ReferenzMesselement1_PunktNr = "Y 000114"
        ref2.ReferenzMesselement2_PunktNr = "Y 000501"
        Assert.Equal("R0114", ref1.ReferenzMesselement1_PunktNr)
        Assert.Equal("R0501", ref2.ReferenzMesselement2_PunktNr)
    End Sub

End Class
