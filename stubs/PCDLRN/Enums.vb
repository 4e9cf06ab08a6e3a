' Stand-in for the PC-DMIS automation interface (PCDLRN): the enumerations the project uses.
' Numbers the project compares as literals keep those numbers; a name that is written and later read
' back under a number shares that number. All other members only need to be distinct.
Namespace PCDLRN

    Public Enum OBTYPE
        CMD_ALIGNMENT = 21
        CMD_COMMENT = 40
        CMD_ACTIVE_TIP = 41
        SET_ACTIVE_TIP = 41
        pcdTypeTip = 41
        CMD_LABEL = 42
        pcdTypeComment = 42 ' the group scan reads labels back under this name
        PCD_LOCATE_PLANE = 70
        PCD_LOCATE_COORDINATE_SYSTEM = 71
        CONST_MID_POINT = 513
        cmAUTOVEC = 601
        CONST_SURFACEPOINT = 602
        CONST_SURFACE_POINT_2PLANES = 603
        CONST_2DEDGEPOINT = 604
        CONST_EDGEPOINT_2STEEL = 605
        CONST_CIRCLE = 612
        CONST_SPHERE = 613
        CONST_CONE = 615
        CONST_ROUNDSLOT = 618
        CONST_SQUARESLOT = 619
        CONST_CIRCLE_3D = 620
        CONST_GENERIC_POINT = 621
        CONST_CIRCLE_LASER_4STEEL = 630
        CONST_ROUND_SLOT_LASER_4STEEL = 631
        CONST_SQUARE_SLOT_LASER_4STEEL = 632
        CONST_SURFACE_POINT_LASER_2PLANES = 633
        CONST_EDGEPOINT_LASER_2STEEL = 634
        OBGROUP = 752
        pcdTypeGroupLang = 752
        OBCOMMENT = 753
        pcdTypeGroupEndLang = 753
        CMD_DIMENSION = 1000
        DIMENSION_START_LOCATION = 1000
        CMD_DIMENSION_R = 1001
        CMD_DIMENSION_X = 1002
        DIMENSION_X_LOCATION = 1002
        CMD_DIMENSION_Y = 1003
        DIMENSION_Y_LOCATION = 1003
        CMD_DIMENSION_Z = 1004
        DIMENSION_Z_LOCATION = 1004
        CMD_DIMENSION_D = 1005
        DIMENSION_D_LOCATION = 1005
        CMD_DIMENSION_T = 1008
        DIMENSION_T_LOCATION = 1008
        CMD_DIMENSION_A = 1009
        CMD_DIMENSION_L = 1012
        DIMENSION_PD_LOCATION = 1012
        DIMENSION_RT_LOCATION = 1014
        CMD_DIMENSION_2DDISTANCE = 1106
        CMD_DIMENSION_DISTANCE = 1107
        PCD_DIM_CROSSDIMENSION = 1120
        PCD_DIM_DEFINED_CROSS_SECTION_AREA = 1121
        PCD_DIM_DIAMETER = 1122
        PCD_DIM_DISTANCE = 1123
        PCD_DIM_DISTANCE_TRUE_POSITION = 1124
        PCD_DIM_FREE_DISTANCE = 1125
        PCD_DIM_HEIGHT = 1126
        PCD_DIM_PROFILE_DIMENSION = 1127
        PCD_DIM_RADIUS = 1128
        PCD_DIM_REL_POS = 1129
        PCD_DIM_WALL_THICKNESS = 1130
    End Enum

    Public Enum ENUM_FIELD_TYPES
        FIELD_ENT1 = 3
        FLD_TYPE_TF_VISIBLE = 136
        FIELD_PARAM_ACTIVE_SYSTEM = 154
        FIELD_ID = 500
        ENUM_FIELD_LABEL
        FEAT_3_TYPE
        FIELD_COMMENT
        FIELD_CUR_DS_POSITION_INDEP
        FIELD_ENT2
        FIELD_ENT2_X
        FIELD_ENT2_Y
        FIELD_ENT2_Y_1
        FIELD_ENT2_Z
        FIELD_ENT2_Z_2
        FIELD_FEAT_LAT_O_CENTER
        FIELD_NOM_ANGLE
        FIELD_NOM_DISTANCE_BASE
        FIELD_NOM_VECTOR
        FIELD_OTOL_LIMIT
        FIELD_UTOL_LIMIT
        FIELD_SAVED_DS_POSITION_INDEP
        FIELD_SAVED_DS_SURF_ABSTAND_HINT
        FIELD_SAVED_DS_SURF_ABSTAND_VOR
        FIELD_SAVED_DS_SURF_ABWEICHUNG
        FIELD_SNOM_MEASUREMENT_TYPE
        FIELD_SNOM_REFERENCE_TYPE
        FIELD_TOL_CLASS
        FT_Enabled
        USELINECMD_TYPE
    End Enum

    ' Field types of the vector point command; kept apart from ENUM_FIELD_TYPES, which they are passed as.
    Public Enum FLDTYP
        ftMAXPTS = 800
        ftABS_IND
        ftCALC_OPP
        ftFD_ABTRG
        ftFFT
        ftFILTER
        ftLPALN
        ftLPSPC
        ftMIN
        ftNOISE
        ftOUT_FORMAT
        ftPLN_FIT
        ftPRB_DIST
        ftPRB_DIST_PTS
        ftSLOPE
        ftSPCTOL_APPLIESTO
        ftSV
        ftTOL_CDS
        ftUSER_SPECCOEFS
    End Enum

    Public Enum FDATA_TYPES
        FDATA_CENTROID = 0
        GEODATA_COORDINATE = 0 ' the distance dimensions read their features' centroids under this name
        FDATA_DIR_1 = 1
        ' Writing the elements puts a circle's diameter (W) or a slot's width under FDATA_DEPTH and a
        ' slot's length under FDATA_POS_1; they are the diameter (6) and length (14) that the update
        ' puts and TheoDiam/TheoLength read, and that the IST export reads under FDATA_X_POSITION (W,
        ' K102's Y) and FDATA_BESTFIT_DIA (K102's X).
        FDATA_DEPTH = 6
        FDATA_X_POSITION = 6
        FDATA_POS_1 = 14
        FDATA_BESTFIT_DIA = 14
        FDATA_NORMAL = 19
        FDATA_APPROACH_1 = 200
        FDATA_DEPART_1
        FDATA_POS_XYZ
        FDATA_SAFE_AXIS
        FDATA_ZAXIS
        iActLinThick
        iPlaneVector
        iTheoPoint
        iWorkPlaneVector
    End Enum

    ' GetVector reads the data put under the data type with the same number.
    Public Enum FVECTOR_TYPES
        FVECTOR_BEST_FIT_VECTOR = 1
        FVECTOR_ANGLE_DEGREES = 2002
    End Enum

    Public Enum FDATA_DATASET
        FDATA_CURRENT = 2
        FDATA_MFT_DATASET = 3
        FDATA_TEMP1 = 4
    End Enum

    Public Enum FDATA_COORDSYS
        FDATA_ACTIVE
        FDATA_PRT_COORDSYS
        COORDSYS_PART
    End Enum

    Public Enum COORD_SYS
        NOMINAL
    End Enum

    Public Enum ENUM_PLANE_TYPE
        MASTER_PLANE
        PLANE_XY
    End Enum

    Public Enum ENUM_TRANSFORMATION_TYPES
        VECTOR = 1
        CMMTYPE_VECTOR
    End Enum

    Public Enum ENUM_DIM_AXISTYPE
        DIM_AXIS_NONE
        DIM_AXIS_X
        DIM_AXIS_Y
        DIM_AXIS_Z
    End Enum

    Public Enum ENUM_DIM_PERP_PARALLEL
        PARALLEL_DIM = 1
        PERPENDICULAR_DIM
    End Enum

    Public Enum ENUM_PCD_COMMENT_TYPES
        PCD_COMMENT_TEXT = 1
        PCD_COMMENT_OPERATOR
    End Enum

    Public Enum UNITTYPE
        UNIT_MILLIMETER
    End Enum

End Namespace
