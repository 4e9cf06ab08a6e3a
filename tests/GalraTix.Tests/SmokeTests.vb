Public Class SmokeTests
    <Fact>
    Public Sub PointDataIsMadeByProgId()
        Dim pd As PCDLRN.PointData = CType(CreateObject("PCDLRN.PointData"), PCDLRN.PointData)
        Assert.NotNull(pd)
    End Sub
End Class
