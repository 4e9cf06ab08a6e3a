Namespace IXVIVANMessProperties
    ''' <summary>
    ''' NONE comes first, so an unset field of this type holds NONE.
    ''' </summary>
    Public Enum ENUM_OUTPUT
        NONE
        BOTH
        REPORT
        STATISTICS
    End Enum
End Namespace
