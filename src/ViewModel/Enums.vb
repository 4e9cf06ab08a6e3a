Namespace ViewModel
    ''' <summary>Same order as IXVIVANMessElement.ENUM_ARMASSIGNMENT; the code casts between them.</summary>
    Public Enum ENUM_ARMASSIGNMENT
        ARM1
        ARM2
        BOTHARMS
    End Enum

    Public Enum ENUM_FEATURE_STATUS
        IsUnkown
        IsAlreadyPresentInPP
        IsVectorPointAlreadyPresentInPP
        IsFoundInPPButNotPresentInSOL
    End Enum

    ''' <summary>Saved in the settings as a number, in the order of SelectedFilterSource.</summary>
    Public Enum ENUM_FILTER
        AUS
        BEREICH
        REGION
        TEIL
        TYP
    End Enum

    Public Enum ENUM_ID_TYP
        TYP_SHORT
        TYP_LONG
    End Enum

    Public Enum ENUM_MAPPEN
        UNDEFINED
        UNMAPPED
        MAP
        UNMAP
        REPLACE
        UNREPLACE
        UNIQUE_POINTID
        MULTIPLE_POINTID
        UNIQUE_COORDINATE
    End Enum

    Public Enum ENUM_STATUS
        STATUS_OK
        STATUS_ERROR
    End Enum

    Public Enum ENUM_STATUS_TYPE
        STATUS_MANDATORYROLENANE_MISSING
        STATUS_FEATURE_EXISTS_MORE_THAN_ONCE
        STATUS_TYPENOTYETSUPPORTED
        STATUS_UNSUPPORTED_DIMENSIONAXIS
        STATUS_STANDARTPART_MISSING
        STATUS_STANDARTPART_MISSES_PARAMETER
        STATUS_REFERENCEFEATURE_MISSING
        STATUS_MST_MISSINGPARAMETER
        STATUS_MARKEDFORMIRROR_BUTISINCSVLISTALREADY
    End Enum

    ''' <summary>In the order of the PC-DMIS workplane toggle it is read from.</summary>
    Public Enum ENUM_WORKPLANE
        ZPLUS
        XPLUS
        YPLUS
        XMINUS
        YMINUS
        ZMINUS
    End Enum
End Namespace
