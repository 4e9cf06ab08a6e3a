Imports System.Text.RegularExpressions

''' <summary>
''' The label and group names the writers put into a part program are found again by these
''' patterns (grouping, verify, change manager).
''' </summary>
Public Class RegexPatternTests

    ''' <summary>
    ''' Short and long feature start labels, with or without _AT, and the header label all end in
    ''' _S; the last case expects a label with more text after _S to be rejected.
    ''' </summary>
    <Theory>
    <InlineData("BMWMESS_L011234_S", True)>
    <InlineData("BMWMESS_1234567_M01_H0001_L0001_S", True)>
    <InlineData("BMWMESS_1234567_M01_H0001_L0001_AT_S", True)>
    <InlineData("BMWMESS_KOPFDATEN_S", True)>
    <InlineData("BMWMESS_L011234_SK", False)>
    Public Sub StartLabelsOfFeaturesAndHeaderAreFound(label As String, expected As Boolean)
        Assert.Equal(expected, New Regex(RegexPattern.m_PatternIXVIVANMessStartLabelFeatureHeader).IsMatch(label))
    End Sub

    ''' <summary>
    ''' Names ending in _GROUP are expected to match, while the same feature id with _PO is not.
    ''' </summary>
    <Theory>
    <InlineData("L011234_GROUP", True)>
    <InlineData("BMWMESS_KOPFDATEN_GROUP", True)>
    <InlineData("L011234_PO", False)>
    Public Sub GroupsAreFoundByName(id As String, expected As Boolean)
        Assert.Equal(expected, New Regex(RegexPattern.m_PatternIXVIVANMessGruppen).IsMatch(id))
    End Sub

    ''' <summary>
    ''' Both the short form and the long form with part, M, H and side parts are accepted; a _PO
    ''' suffix or an X prefix are expected to fail.
    ''' </summary>
    <Theory>
    <InlineData("L011234", True)>
    <InlineData("1234567_M01_H0001_R0001", True)>
    <InlineData("L011234_PO", False)>
    <InlineData("X011234", False)>
    Public Sub FeatureIdsShortAndLong(id As String, expected As Boolean)
        Assert.Equal(expected, New Regex(RegexPattern.m_PatternIXVIVANMessFeature).IsMatch(id))
    End Sub

End Class
