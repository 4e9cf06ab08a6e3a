''' <summary>
''' Regular-expression strings for recognising feature names, labels and group names, built mostly
''' from two base forms. The long form is seven digits, _M plus two digits, _H plus four digits, and
''' _L or _R plus four digits. The short form is L or R plus six digits. Each takes an optional
''' suffix of up to two capital letters. Composite patterns are alternations whose branches each
''' carry their own prefix and end anchor, since | binds loosest; none anchors the start. Shared
''' property initializers run once in declaration order, so reassigning a base property later does
''' not change the composites.
''' </summary>
Public Class RegexPattern
    Public Shared Property m_PatternIXVIVANMessKopfdaten As String = "BMWMESS_KOPFDATEN"
    Public Shared Property m_PatternIXVIVANMessKopfdatenGroup As String = m_PatternIXVIVANMessKopfdaten + "_GROUP"
    Public Shared Property m_PatternIXVIVANMessKopfdatenLabel_S As String = m_PatternIXVIVANMessKopfdaten + "_S$"
    Public Shared Property m_PatternIXVIVANMessKopfdatenLabel_E As String = m_PatternIXVIVANMessKopfdaten + "_E$"
    Public Shared Property m_PatternIXVIVANMessFeatureOld As String = "\d\d\d\d\d\d\d[_][M]\d\d[_][H]\d\d\d\d[_][LR]\d\d\d\d"
    Public Shared Property m_PatternIXVIVANMessBaseLong As String = "\d\d\d\d\d\d\d[_][M]\d\d[_][H]\d\d\d\d[_][LR]\d\d\d\d[_]?[A-Z]?[A-Z]?" '_AT
    Public Shared Property m_PatternIXVIVANMessBaseShort As String = "[LR]\d\d\d\d\d\d[A-Z]?[A-Z]?" 'L249953AT
    Public Shared Property m_PatternIXVIVANMessFeatureLong As String = m_PatternIXVIVANMessBaseLong + "$"
    Public Shared Property m_PatternIXVIVANMessFeatureShort As String = m_PatternIXVIVANMessBaseShort + "$"
    Public Shared Property m_PatternIXVIVANMessFeature As String = m_PatternIXVIVANMessFeatureLong + "|" + m_PatternIXVIVANMessFeatureShort
    Public Shared Property m_PatternIXVIVANMessFeatureNewAndOld As String = m_PatternIXVIVANMessFeatureLong + "|" + m_PatternIXVIVANMessFeatureShort + "|" + m_PatternIXVIVANMessFeatureOld
    Public Shared Property m_PatternIXVIVANMessFeature_PO As String = m_PatternIXVIVANMessBaseLong + "_PO$|" + m_PatternIXVIVANMessBaseShort + "_PO$"
    Public Shared Property m_PatternIXVIVANMessLabel_S As String = "BMWMESS_" + m_PatternIXVIVANMessBaseLong + "_S$|BMWMESS_" + m_PatternIXVIVANMessBaseShort + "_S$"
    Public Shared Property m_PatternIXVIVANMessLabel_SK As String = "BMWMESS_" + m_PatternIXVIVANMessBaseLong + "_SK$|BMWMESS_" + m_PatternIXVIVANMessBaseShort + "_SK$"
    Public Shared Property m_PatternIXVIVANMessLabel_EK As String = "BMWMESS_" + m_PatternIXVIVANMessBaseLong + "_EK$|BMWMESS_" + m_PatternIXVIVANMessBaseShort + "_EK$"
    Public Shared Property m_PatternIXVIVANMessLabel_E As String = "BMWMESS_" + m_PatternIXVIVANMessBaseLong + "_E$|BMWMESS_" + m_PatternIXVIVANMessBaseShort + "_E$"
    Public Shared Property m_PatternIXVIVANMessGruppen As String = m_PatternIXVIVANMessBaseLong + "_GROUP$|" + m_PatternIXVIVANMessBaseShort + "_GROUP$|" + "BMWMESS_KOPFDATEN_GROUP$"
    Public Shared Property m_PatternIXVIVANMessStartLabelFeatureHeader As String = m_PatternIXVIVANMessLabel_S + "|" + m_PatternIXVIVANMessKopfdatenLabel_S
    Public Shared Property m_PatternIXVIVANMessEndLabelFeatureHeader As String = m_PatternIXVIVANMessLabel_E + "|" + m_PatternIXVIVANMessKopfdatenLabel_E

End Class
