''' <summary>
''' The K701/K702 tolerance fields come from the SOL line as axis letter, sign and six digits in
''' hundredths ("X-000050"). Writing the elements puts them as Plus/Minus, the change comparison
''' compares Minus against the signed lower tolerance and the update writes Minus = -UTol, so the
''' records must keep scale and sign.
''' </summary>
Public Class ToleranceRecordTests

    <Fact>
    Public Sub UpperAndLowerTolerancesKeepScaleAndSign()
        Dim rec As New IXVIVANMessData.ToleranzRekord
        rec.K701.OT_X = "X+000050"
        rec.K701.OT_Y = "Y+000125"
        rec.K701.OT_Z = "Z-000020"
        rec.K701.OT_DUR_ABF_ABS = "W+000150"
        rec.K702.UT_X = "X-000050"
        rec.K702.UT_Y = "Y-000125"
        rec.K702.UT_Z = "Z+000020"
        rec.K702.UT_DUR_ABF_ABS = "W-000150"

        Assert.Equal(0.5, rec.K701.OTol_X, 6)
        Assert.Equal(1.25, rec.K701.OTol_Y, 6)
        Assert.Equal(-0.2, rec.K701.OTol_Z, 6)
        Assert.Equal(1.5, rec.K701.OTol_D, 6)
        Assert.Equal(-0.5, rec.K702.UTol_X, 6)
        Assert.Equal(-1.25, rec.K702.UTol_Y, 6)
        Assert.Equal(0.2, rec.K702.UTol_Z, 6)
        Assert.Equal(-1.5, rec.K702.UTol_D, 6)
    End Sub

End Class
