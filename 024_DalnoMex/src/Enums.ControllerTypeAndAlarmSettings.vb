''' <summary>
''' Collect Db Resolution in which we collect all the eggs data loggers
''' </summary>
Public Enum COLLECT_RESULOTION As Byte
    ''' <summary>
    ''' Numbering starts at 1, so 0, the value of a variable never assigned, names no resolution.
    ''' One_Minute through OnceADay run 1–12 in rising duration. The COLLECT_ names that count on
    ''' after OnceADay take 13–21 in an order unrelated to their length: COLLECT_10SECONDS is 13 and
    ''' COLLECT_5SECONDS is 20. Past 12, numeric order is therefore not duration order, and only
    ''' equality tests are meaningful.
    ''' </summary>
    One_Minute = 1
    Five_Minutes = 2
    Ten_Minutes = 3
    Fifteen_Minutes = 4
    Thirty_Minutes = 5
    One_Hour = 6
    Two_Hours = 7
    Four_Hours = 8
    Eight_Hours = 9
    Ten_Hours = 10
    Twelve_Hours = 11
    OnceADay = 12
    COLLECT_10SECONDS
    COLLECT_12MINUTES
    COLLECT_15SECONDS
    COLLECT_24MINUTES
    COLLECT_2MINUTES
    COLLECT_30SECONDS
    COLLECT_4MINUTES
    COLLECT_5SECONDS
    COLLECT_8MINUTES
    ''' <summary>
    ''' Aliases such as this add a name, not a value: COLLECT_1MINUTE and One_Minute are both 1 and
    ''' compare equal. ToString on a shared value may return any of the names that hold it, so text
    ''' produced from this enum is not guaranteed to be a particular alias.
    ''' </summary>
    COLLECT_1MINUTE = One_Minute
    ONE_EVENT_PER_MINUTE = One_Minute
    E5Minutes = Five_Minutes
    COLLECT_10MINUTES = Ten_Minutes
    HOUR_1_OM = One_Hour
    OnceHour = One_Hour
    RESULOTION_1_HOUR = One_Hour
    EHours = One_Hour
    E1Day = OnceADay
End Enum

''' <summary>
''' InMiliSecoconds is 0, so an unset format means milliseconds. The hour-style aliases equal InHour
''' (2), and the date and time aliases equal InTime (3).
''' </summary>
Public Enum COLLECT_RESULOTION_TIME_FORMAT
    InMiliSecoconds
    InSecoconds
    InHour
    InTime
    AS_HOURS_NUMBER = InHour
    HOURS = InHour
    AS_DATE = InTime
    TIME = InTime
    DATE_ONLY = InTime
End Enum

''' <summary>
''' This scale is numbered from 0 and has Three_Hours and Six_Hours instead of Ten_Hours, so it
''' differs from COLLECT_RESULOTION even where the names match. One_Hour is 5 here and 6 there, and
''' Eight_Hours is 10 here and 9 there, while Four_Hours, Twelve_Hours and OnceADay agree. Casting
''' by number mismaps: Three_Hours (7) read as COLLECT_RESULOTION is Two_Hours.
''' </summary>
Public Enum CONTROLLER_HISTORY_RESULOTION As Byte
    One_Minute = 0
    Five_Minutes
    Ten_Minutes
    Fifteen_Minutes
    Thirty_Minutes
    One_Hour
    Two_Hours
    Three_Hours
    Four_Hours
    Six_Hours
    Eight_Hours
    Twelve_Hours
    OnceADay
End Enum

''' <summary>
''' Each value is fixed explicitly, so reordering the names keeps each breed's number.
''' </summary>
Public Enum BREED_TYPE As Integer
    Cobb500 = 0
    Ross308 = 1
    Ross708 = 2
    Cobb700 = 3
End Enum

''' <summary>
''' Collect_Errors is 0, the value of an unassigned variable, and Collect_Errors_None comes last at
''' 16. Error and info names are not separated by number: Collect_Info_Messages is 10, but
''' Collect_Err_Update_Indexes after it is 12. A numeric range cannot pick out one kind.
''' </summary>
Public Enum CollectErrorsType
    Collect_Errors
    Collect_Err_General
    Collect_Err_Create_Database
    Collect_Err_General_Table
    Collect_Err_Read_Table
    Collect_Err_Save_Exception
    Collect_Err_Save_Files
    Collect_Err_GrowthDay
    Collect_Err_CopyData
    Collect_Err_Update_Database
    Collect_Info_Messages
    Collect_Info_No_Table_Selected_For_Files
    Collect_Err_Update_Indexes
    Collect_Err_Load_DB_To_Table
    Collect_Err_LoadDataToFastDataTable
    Collect_Err_LoadCollectDataToDatabase
    Collect_Errors_None
End Enum


''' <summary>
''' Control Types to support
''' </summary>
''' <remarks></remarks>
Public Enum ControllerType As Integer
    ''' <summary>
    ''' Most values here are explicit and scattered: 0–5, 8, 10, 11, 20, 23, 28, 30–32, 46, 61, 127,
    ''' then 401–403 and larger blocks. Several names, such as AC2000HP and Classic_Platinum_23,
    ''' refer to members declared further down. Those forward references resolve to the referenced
    ''' member's value, so moving a declaration does not change an explicit or aliased value. It
    ''' does change any unvalued name that counts on from it.
    ''' </summary>
    NONE = 0
    AC2000_PIG = 1
    AC2000_BROILER = 2
    AC2000_BREEDER = 3
    AC2000HP = AC2000_HP_BROILER
    AC2000_PLUS_BREEDER = 30
    CONTROLLER_AC2000_SE_Broiler = AC2000_PLUS_BROILER
    AC2000_PLUS_PIG = 32

    PLATINUM_PRO = 20
    Classic_Platinum_23 = PLATINUM_PLUS
    Platinum = PLATINUM_2_82
    Pigs_Platinum = PLATINUM_PIGS

    ''' <summary>
    ''' RSW2 (4) and RFS6 (5) sit among the small explicit numbers, and RSC2_BRO and RSC2_BRE are 10
    ''' and 11. ValidControllerRSW2, ValidControllerRFS6 and RFS6Controller further down are aliases
    ''' of these.
    ''' </summary>
    RSW2 = 4

    ''' <summary>
    ''' The VIRTUAL_RSW2 values 401–403 lie outside the 1000–1126 span bounded by
    ''' VIRTUAL_CONTROLS_TYPES_START and VIRTUAL_CONTROLS_TYPES_END, so a range test on that span
    ''' would not include them.
    ''' </summary>
    VIRTUAL_RSW2_GP = 401
    VIRTUAL_RSW2_BRO = 402
    VIRTUAL_RSW2_BRE = 403
    SMART = 61
    RFS6 = 5
    RSC2_BRO = 10
    RSC2_BRE = 11

    COMMUNICATOR_TYPE = 127


    '///////////////////////////////////////////////////////////
    ' VIRTUAL CONTROLS RANGE
    '///////////////////////////////////////////////////////////
    VIRTUAL_CONTROLS_TYPES_START = 1000

    '///////////////////////////////////////////////////////////
    ' VIRTUAL PLATINUM CONTROLS RANGE
    '///////////////////////////////////////////////////////////
    VIRTUAL_PLATINUM_CONTROLS_START = 1100
    ''' <summary>
    ''' These count on from VIRTUAL_PLATINUM_CONTROLS_START (1100) and take 1101–1104. The explicit
    ''' 1105 and 1106 below equal what counting would give, and PLATINUM_PLUS_LAYERS_PRECISION
    ''' follows as 1107.
    ''' </summary>
    PLATINUM_PLUS_BROILER_PRECISION
    PLATINUM_PLUS_BREEDER_PRECISION
    PLATINUM_PLUS_AC2000_3G_PRECISION
    PLATINUM_PLUS_PRO_PRECISION
    PLATINUM_PLUS_PRO_TOUCH_PRECISION = 1105
    PLATINUM_PLUS_PIGS_PRECISION = 1106
    PLATINUM_PLUS_LAYERS_PRECISION


    ''' <summary>
    ''' These three count on from 1107 and take 1108, 1109 and 1110. The next numbers, 1111 and
    ''' 1112, are set explicitly below.
    ''' </summary>
    PLATINUM_PLUS_BROILER_STANDARD
    PLATINUM_PLUS_BREEDER_STANDARD
    PLATINUM_PLUS_AC2000_3G_STANDARD
    ''' <summary>
    ''' These are declared in the order 1112, then 1111. Both values are explicit, so nothing counts
    ''' on from them. An unvalued name inserted right after PLATINUM_PLUS_PRO_STANDARD, however,
    ''' would take 1112 and share PLATINUM_PLUS_PRO_TOUCH_STANDARD's number, and the compiler
    ''' accepts duplicate enum values without a warning.
    ''' </summary>
    PLATINUM_PLUS_PRO_TOUCH_STANDARD = 1112
    PLATINUM_PLUS_PRO_STANDARD = 1111
    ''' <summary>
    ''' Members after this count on from PlatinumPIG_14 (1114, PIGS_STANDARD's value): PRO_PIGS_STANDARD
    ''' is 1120 and VIRTUAL_PLATINUM_CONTROLS_END 1121.
    ''' </summary>
    PLATINUM_PLUS_PRO_BREEDER_STANDARD = 1113
    PlatinumPIG_14 = 1114

    ''' <summary>
    ''' These two count on from PlatinumPIG_14 and take 1115 and 1116. The same numbers carry
    ''' aliases further down: PLTN_1115, PlatinumPIG_15 and _1115 for the first; PlatinumPIG_16 and
    ''' Platinum_1116 for the second.
    ''' </summary>
    PLATINUM_PLUS_PRO_LAYER_PRECISION
    PLATINUM_PLUS_PRO_BREEDER_PRECISION
    ''' <summary>
    ''' PlatinumPIG_17 fixes 1117, which PLATINUM_PLUS_PRO_PIGS_PRECISION also takes below. The
    ''' three names after it count on to 1118, 1119 and 1120.
    ''' </summary>
    PlatinumPIG_17 = 1117

    PLATINUM_PLUS_LAYERS_STANDARD
    PLATINUM_PLUS_PRO_LAYERS_STANDARD
    PLATINUM_PLUS_PRO_PIGS_STANDARD


    VIRTUAL_PLATINUM_CONTROLS_END

    '///////////////////////////////////////////////////////////
    ' VIRTUAL RFS6 CONTROLS RANGE
    '///////////////////////////////////////////////////////////

    VIRTUAL_RFS6_CONTROLS_START
    RFS6_SINGLE_LINE
    RFS6_MULTI_LINE
    VIRTUAL_RFS6_CONTROLS_END

    '///////////////////////////////////////////////////////////
    ' VIRTUAL CONTROLS RANGE
    '///////////////////////////////////////////////////////////

    VIRTUAL_CONTROLS_TYPES_END


    ''' <summary>
    ''' VIRTUAL_CONTROLS_TYPES_END counts on to 1126 and ALL to 1127, so ALL sits just past the
    ''' virtual span. Like the RFS6 block, both move up if an unvalued name is added anywhere after
    ''' PlatinumPIG_17 (1117).
    ''' </summary>
    ALL
    ''' <summary>
    ''' CHK32 restarts the count at 500, and every name after it up to
    ''' PLATINUM_PIGS_PRO_ADVANCED_SCALE takes the next number, ending at 698. For example,
    ''' PLATINUM_ALONE_2 is 680, unrelated to PLATINUM_ALONE_2_1100 (1100). Inserting one name
    ''' shifts every later name in this run. Inserting two pushes the last one to 700,
    ''' PLATINUM_PLUS_BROOD's value.
    ''' </summary>
    CHK32 = 500
    LC31
    GILA_BEND
    WILCOX
    RLB_A
    RLB_E
    _1000Jr
    _1000SR
    _1500Jr
    _1500Sr
    _2000Jr
    _2000PC
    _2000Sr
    _2000SrCT
    _2000SrCT1
    _2000SrPT
    AC2000_ETH
    AC2000_Layer_LT
    AC30
    AC3000
    AC_Breeder_6000
    AC_Breeder_TH
    AC_Pigs_2
    AC_Pro_2
    AC_Pro_2_Plus
    AC_Pro_4_Plus_HP
    AccuFarm
    ACPROPLUSHP
    AIR_LOC_PRO
    AllDevicePackageForPro
    Alpha
    ANTONELLI
    APOLLO
    APOLLO_V1
    Aquatemp_LT
    BlueLineTunnel
    Boiler_Plus
    Breeder
    BREEDER_140_BROILER_PRO
    Breeder_AC2000_3G
    Breeder_AC2000_New
    Breeder_With_Limit
    Breeder_without_Rain
    Broiler3_2_5_Working
    Broiler_CV
    Broiler_CV_Tunnel
    BroilerBreeder_L_550_New_Plat
    BroilerBreeder_Layers_new
    BroilerBreeder_Layers_new200
    BroilerBreeder_R_Controller_new
    BroilerControllerPro
    BroilerGeneralInstallation
    BROODER
    BUMBLEBEE
    C1106_PP
    c223
    c283
    CATERPILLAR
    Classic
    Control32
    Control32R2
    Control32R2Wifi
    Control32Wifi
    ControlID
    ControlID_2_23
    CONTROLLER_AC2000_VG_Pig
    CONTROLLER_VALVE
    CROPUS_32
    CROPUS_6
    CropX
    CRV1117_PP
    DairyControllerv2_150
    DairyControllerv2_3G
    DAPHNE_PIG1
    DialFN
    DigitalShaklaiController
    DR_TABBY
    EDGE_EGG_BROILER_BREEDER
    EDGE_FARM_EASY_AP
    EDGE_FARM_EASY_BP
    EDGE_MIX_BROILER
    EDGE_VENT_CHICKENS
    em_PlatinumPlus_HK_TS
    em_PlatinumPro_BD_HK_TS
    em_PlatinumPro_BD_TS
    em_PlatinumPro_HK_BD_TS
    em_PlatinumPro_HK_RGF_TS
    em_PlatinumPro_HK_TS
    em_PlatinumPro_HK_TS_Bakery
    em_PlatinumPro_HK_TS_BD_Bakery
    em_PlatinumPro_HK_TS_RGF_Bakery
    em_PlatinumPro_TS_HK
    Empty_Controller
    ENVICHECK_PRO
    eRSW2_Open
    eRSW2_Tunnel
    EVS2_24
    EVS2_32
    EVS2_8
    EXPRESSHP4
    EXPRESSHP5
    FarmNet_Pro
    FarmNet_Pro2
    FarmNet_Pro3
    FarmNet_ProE
    FL2000
    FREESENSE_FCX_1106
    FREESENSE_FCX_1117
    G3
    G3E
    G3H
    G4_TABLET
    G5COMMBOX
    Gen2
    HTS2fans
    IcePro
    ID_2002
    ID_3002
    IM_3100
    IrrigationX
    LANCO_Generic_32
    LayerController
    Leopard
    LM_2000
    LT_2000
    LUNA_10S
    M
    MARS_HC
    MARS_HC_GL
    Mercury_D610_PLUS_Single
    Mercury_D610_STD_Single
    MINI_PRO
    N4
    Nano_PRO
    NET_16
    NET_32
    NET_32_TUNNEL
    NovaS
    OptiCool
    OptiOrganic
    OviTouch_Broiler
    OviTouch_Layer
    Panther
    Pasha
    PG_PLUS_17
    PG_PLUS_5
    PH
    PIG_WITH_SENSOR
    PIG_WITH_SENSOR_500
    PIGLET
    PIGLET_AS_DAPNE
    Piglets_Platinum
    Pigs200
    Pigs500PP
    PIGS_PRO_ENVIROLOGGER
    PIGS_PRO_FULL
    Platinum960
    Platinum9602
    Platinum9606
    Platinum9606_DAN
    Platinum9606_STD
    Platinum9607
    Platinum9608
    Platinum9608_DAN
    Platinum9610
    Platinum_10_8_INCH_VERS_1_0_0
    Platinum_10_VERS_3_0
    Platinum_10_VERS_5_0_0
    Platinum_10_VERS_5_0_1
    Platinum_10_VERS_5_0_2
    Platinum_10_VERS_6_0_0
    Platinum_120ai_24ao_8aux1_sil
    PLATINUM_301Classic
    PLATINUM_301MB
    Platinum_40ai_24ao_8aux1_sil
    Platinum_55_PLUS
    Platinum_80ai_24ao_8aux1_sil
    Platinum_80ai_40ao_8aux1_sil
    Platinum_8_VERS_1_1_1
    Platinum_8_VERS_3_0
    PLATINUM_ALONE_2
    PLATINUM_ALONE_ETHERNET_TAP10
    Platinum_Breeder
    Platinum_Breeders
    Platinum_Breeders_HD
    Platinum_Breeders_HD_R5
    Platinum_Breeders_R5
    PLATINUM_DAIRY_MASTER
    Platinum_Fridge
    Platinum_Fridge_1600
    Platinum_Fridge_64
    Platinum_Layers
    Platinum_Layers_HD
    Platinum_Lite
    Platinum_Lite_5
    Platinum_Pig
    Platinum_Pigs_HD_Double
    PLATINUM_PIGS_PRO_ADVANCED
    PLATINUM_PIGS_PRO_ADVANCED_SCALE
    ''' <summary>
    ''' Another name of the 2.23 family's type, as IsNewPPFamily and the history browser read it. The
    ''' names of a value stand where Mono's Enum.ToString (a binary search of the sorted values) finds
    ''' the name each value had before this alias: base names and their aliases traded places.
    ''' </summary>
    PLATINUM_PLUS_2_23 = PLATINUM_PLUS
    ''' <summary>
    ''' PLATINUM_PLUS_BROOD restarts at 700 after the alias above, leaving 699 unnamed. The names
    ''' after it count on from 701 (Platinum_Plus_Pro) to 875 (UnitgPLmkV), and adding a name
    ''' anywhere in this run shifts all the names that follow it.
    ''' </summary>
    PLATINUM_PLUS_BROOD = 700
    Platinum_Plus_Pro
    Platinum_Plus_Pro_LT
    Platinum_Plus_Pro_ST
    Platinum_Pro_Gen
    Platinum_Pro_Lite
    Platinum_Pro_One
    Platinum_Pro_Prime
    Platinum_Pro_Single
    Platinum_Pro_Three
    PLATINUM_R32
    Platinum_RFS
    Platinum_T1
    Platinum_TEM
    Platinum_Ver_25
    Platinum_Ver_25_R5
    Platinum_working
    PlatinumAqua
    PlatinumAtlas
    PlatinumBreeder
    PlatinumElite224
    PlatinumElite422
    PlatinumFor
    PlatinumHSE_VERS_1_0_0
    PlatinumIndvDecision16P
    PlatinumIndvDecision8P
    PlatinumIndvDecisionDig
    PlatinumIndvDecisionDig100
    PlatinumJunior
    PlatinumNobo
    PlatinumPigServer
    PlatinumPigsHV
    PlatinumPrefill
    PlatinumPro_Breeder
    PlatinumPro_Breeder_Plus
    PlatinumPro_Layers
    PlatinumPro_MV
    PlatinumPro_NX
    PlatinumServer
    PlatinumSolar
    PlatinumTouch
    PlatinumTouch_Breeder
    PlatinumUltimate82
    PlatinumUltimate820
    PlatinumWind
    PlatRiv
    Polltry
    POULTRY_ONYX2
    PP2_83
    PP4_4
    PP4_4I
    PP4_4S
    PP5_4
    PP5_4I
    PP5_4S
    PP5_5
    PP5_5_Quest
    PP5_5I
    PP5_5I_Quest
    PP5_5S
    PP5_5S_Quest
    PP_3
    PP_3AC
    PP_3AC_18
    PP_3ACC
    PP_3G
    PP_3V_FLAT
    PP_6
    PP_C
    PP_MID_EAST_400A
    PP_MID_EAST_400B
    PP_Online
    PP_PigsLarge
    PP_PigsWeaner
    PP_UK_4000
    PP_UK_4000B
    PP_UK_4000C
    PP_UK_4000D
    PP_USA_400
    PP_USA_4000B_4_2
    PP_USA_400A
    PP_USA_400B
    Preformance
    Pro
    Pro5
    PRO_CBC
    PRO_CBF
    PRO_CBF1A
    PRO_CBFCF
    PRO_CBFLT
    Pro_Farm
    PRO_Farm_320
    PRO_G5
    PRO_G6
    Pro_Shaklai_1
    Pro_Xpress
    Pro_Xpress_AC2000
    PROClassic
    ProE
    ProEL
    ProL
    ProM
    ProMS
    ProMSE
    ProS
    ProSL
    PuppyRoom
    PX3
    PX3_Lite
    PX3_Plus
    Rawabi_Classic_Breeder
    Reliable
    RFS2
    RFS6LGController
    RIGHT_VERSION
    Rotem2200E_Breeder
    Rotem2200E_Breeder_32_Heaters
    Rotem2200E_Layer
    Rotem2200E_Layer_262_144_Color_LCD
    Rotem2200E_Layer_6_Fans
    Rotem2216E_Layer
    Rotem2216E_Layer_262_144_Color_LCD
    Rotem2216E_Layer_6_Fans
    ROTEMGEM
    ROTEMGEMP
    S20
    SATURN_HC10
    Sera_PRO
    SetPoint
    SFControl
    [Step]
    Super_PRO
    Suprima
    SYTANIX_ICOMFORT
    T300
    T500
    TC2000
    TC2000FL_MultiFan
    TC2000HG2H
    TC2000HG4
    TC2000HGAH
    TC2000InlineHG
    TC3000
    Tiger1
    ValidController22
    ValidController222
    ValidController23
    ValidController32
    VENUS_HC_VM
    W
    WaterX
    AC_10_Plus_Table
    ePlatinumTypeAqMultiTopSoil
    ePlatinumTypeGD_Confirm
    Feed_And_Light_PlugIn
    FI_1107_2_2_1
    FIF_1107
    INLINE
    KILO_BULLS
    nuwave_ac10_plus_table_id
    NVENT
    Platinum2021_Ver3_11
    Platinum_Pro_HF
    Platinum_Pro_Solar_Fan_Energy_HF
    Platinum_Pro_Solar_Vent_Energy_HF
    TWINVIEW
    Type1G_Roma
    Type3G
    VG
    Auto5
    Auto8
    ELTunnelSBType
    ELTunnelType
    ptpprof2cHEN
    ptpprofcTom
    UnitgPLmkV
    ''' <summary>
    ''' PLTN_ and the PlatinumPIG_, Platinum_ and underscore names that follow fix numbers in the
    ''' 1101–1120 block. Each is therefore an alias of whichever member above holds that number.
    ''' PlatinumPIG_n is 1100 + n: PlatinumPIG_6 is 1106, PLATINUM_PLUS_PIGS_PRECISION, and
    ''' PLTN_1107 is PLATINUM_PLUS_LAYERS_PRECISION.
    ''' </summary>
    PLTN_1107 = 1107
    PLTN_1115 = 1115
    PlatinumPIG_1 = 1101
    PlatinumPIG_2 = 1102
    PlatinumPIG_3 = 1103
    PlatinumPIG_4 = 1104
    PlatinumPIG_6 = 1106
    PlatinumPIG_7 = 1107
    PlatinumPIG_8 = 1108
    PlatinumPIG_9 = 1109
    PlatinumPIG_10 = 1110
    PlatinumPIG_11 = 1111
    PlatinumPIG_12 = 1112
    PlatinumPIG_13 = 1113
    ''' <summary>
    ''' PLATINUM_PLUS_PIGS_STANDARD shares 1114 with PlatinumPIG_14, and
    ''' PLATINUM_PLUS_PRO_PIGS_PRECISION below shares 1117 with PlatinumPIG_17, so each pair
    ''' compares equal.
    ''' </summary>
    PLATINUM_PLUS_PIGS_STANDARD = 1114
    PlatinumPIG_15 = 1115
    PlatinumPIG_16 = 1116
    PLATINUM_PLUS_PRO_PIGS_PRECISION = 1117
    PlatinumPIG_18 = 1118
    PlatinumPIG_19 = 1119
    PlatinumPIG_20 = 1120
    Platinum_1101 = 1101
    Platinum_1102 = 1102
    Platinum_1103 = 1103
    Platinum_1104 = 1104
    Platinum_1110 = 1110
    Platinum_1116 = 1116
    _1115 = 1115
    _1119 = 1119
    ''' <summary>
    ''' These aliases point at the first members, whose order is pig 1, broiler 2, breeder 3.
    ''' AC2000Type orders them differently (BROILER 0, BREEDER 1, PIGS 2), so AC2000Type.PIGS cast
    ''' to this enum is AC2000_BROILER.
    ''' </summary>
    AC2000 = AC2000_BROILER
    CONTROLLER_AC2000_Broiler = AC2000_BROILER
    AC2000Broiler = AC2000_BROILER
    AC2000Breeder = AC2000_BREEDER
    CONTROLLER_AC2000_Breeder = AC2000_BREEDER
    AC_Breeder = AC2000_BREEDER
    AC2000PG = AC2000_PIG
    CONTROLLER_AC2000_Pigs = AC2000_PIG
    AC_Pigs = AC2000_PIG
    ''' <summary>
    ''' AC2000_HP_BROILER (8) and AC2000_PLUS_BROILER (31) are set here but used by AC2000HP and
    ''' CONTROLLER_AC2000_SE_Broiler near the top. Changing either number changes those aliases with
    ''' it.
    ''' </summary>
    AC2000_HP_BROILER = 8
    AC2000_PLUS_BROILER = 31
    CONTROLLER_AC2000_SE_Breeder = AC2000_PLUS_BREEDER
    CONTROLLER_AC2000_SE_Pigs = AC2000_PLUS_PIG
    ''' <summary>
    ''' Alias chains resolve to one number: ControlRHFSE goes through HighLayerPlatinum4_03, and
    ''' ControlRH5M through HighLayerPlatinum, to PLATINUM_PRO. All of them are 20.
    ''' </summary>
    HighLayerPlatinum4_03 = PLATINUM_PRO
    PlatinumPlus = PLATINUM_PLUS
    PlatinumPigs = PLATINUM_PIGS
    ''' <summary>
    ''' PLATINUM_PIGS is 46, so PlatinumPigs, Pigs_Platinum and Platinum3_23_AC2000Pigs all compare
    ''' equal to it.
    ''' </summary>
    PLATINUM_PIGS = 46
    RFS6Controller = RFS6
    SmartFamily = SMART
    ControlRH5M = HighLayerPlatinum
    ControlRHFSE = HighLayerPlatinum4_03
    NoController = NONE
    NONE_SELECT = NONE
    ''' <summary>
    ''' These four track the virtual Platinum block's bounds. PLATINUM_ALONE_2_1100 and
    ''' PlatinumProFirst are 1100; PLATINUM_ALONE_2_1121 and PlatinumProLast are 1121 and move with
    ''' VIRTUAL_PLATINUM_CONTROLS_END if names are added inside the block.
    ''' </summary>
    PLATINUM_ALONE_2_1100 = VIRTUAL_PLATINUM_CONTROLS_START
    PlatinumProFirst = VIRTUAL_PLATINUM_CONTROLS_START
    PLATINUM_ALONE_2_1121 = VIRTUAL_PLATINUM_CONTROLS_END
    PlatinumProLast = VIRTUAL_PLATINUM_CONTROLS_END
    CONTOLLER_SMART = SMART
    ValidControllerRFS6 = RFS6
    ValidControllerRSW2 = RSW2
    ''' <summary>
    ''' PLATINUM_PLUS (23) and PLATINUM_2_82 (28) below are the values behind the earlier aliases
    ''' Classic_Platinum_23, PLATINUM_PLUS_2_23, PlatinumPlus, Platinum and Platinum3_082_AC2000CO2.
    ''' </summary>
    PLATINUM_PLUS = 23
    HighLayerPlatinum = PLATINUM_PRO
    PlatinumPro = PLATINUM_PRO
    Platinum3_23_AC2000Pigs = PLATINUM_PIGS
    Platinum3_082_AC2000CO2 = PLATINUM_2_82
    PLATINUM_2_82 = 28
End Enum
''' <summary>
''' Value 1 has no name. NONE is 0, the curve points start at CURVEPOINT_2 = 2, and Cycle_4 counts
''' on to 4. NumOf3 and kp3Speed are 3, and Two is 2.
''' </summary>
Public Enum CurvePoint As Byte
    NONE = 0
    CURVEPOINT_2 = 2
    CURVEPOINT_3 = 3
    Cycle_4
    NumOf3 = CURVEPOINT_3
    kp3Speed = CURVEPOINT_3
    Two = CURVEPOINT_2
End Enum


''' <summary>
''' Numbered 0–2 with BROILER first, so an unset selector reads as BROILER.
''' </summary>
Public Enum CurveSelector As Byte
    BROILER = 0
    TURKEY
    BREEDER
End Enum
''' <summary>
''' The first four names (0–3) pair a female mode with a male mode, and Auto through MaleAuto count
''' on as 4–9. An unset value is 0, ViewOnlyFemaleViewOnlyMale.
''' </summary>
Public Enum CurveSelectorBre As Byte
    ViewOnlyFemaleViewOnlyMale
    ViewOnlyFemaleEditNale
    EditFemaleViewOnlyMale
    EditFemaleEditMale
    Auto
    Female
    Female_Male_ADGain
    FemaleAuto
    Male
    MaleAuto
End Enum


''' <summary>
''' None is -1, so Controller_Ver_Mismatch gets 0, the value of an unassigned variable; a value left
''' unset reads as a version mismatch rather than None. The values -1 to 5 match
''' DOWNLOAD_UPLOAD_ERRORS name for name. From 6 on the two enums part: Load_Controller_Setting
''' pushes File_Not_Found to 7 here, against 6 there.
''' </summary>
Public Enum DOWNLOAD_UPLOAD_SETTING_MESSAGES
    None = -1
    Controller_Ver_Mismatch
    Table_Ver_Mismatch
    TempDefinition_Table
    Failed_To_Read_Table_Settings
    Failed_To_Transmit_Table_Settings
    Uplaod_Failed
    Load_Controller_Setting
    File_Not_Found
    Create_Target_Tables_List
    Controller_Type_Mismatch
    General_Error
    Table_Not_Found
    Create_SettingFile
    Add_Data_To_SettingFile
    Failed_To_Copy_Table_Data
    Failed_To_Read_Table_Data
    Downloading
    Uploading
    Finish_Download
    Finish_Upload
    DownloadDataFromTable
    DownloadAbortByUser
    UploadAbortByUser
    ReadHouseSettingFromFile
    ReadTableDataFromSettingsFile
    Uplaod_Table
End Enum

''' <summary>
''' Casting a number from DOWNLOAD_UPLOAD_SETTING_MESSAGES into this enum is only right for -1 to 5.
''' For example, General_Error is 8 here, while 8 in the messages enum is Create_Target_Tables_List.
''' Messages 12 to 25 have no name here at all.
''' </summary>
Public Enum DOWNLOAD_UPLOAD_ERRORS
    None = -1
    Controller_Ver_Mismatch
    Table_Ver_Mismatch
    TempDefinition_Table
    Failed_To_Read_Table_Settings
    Failed_To_Transmit_Table_Settings
    Uplaod_Failed
    File_Not_Found
    Controller_Type_Mismatch
    General_Error
    Table_Not_Found
    Failed_To_Copy_Table_Data
    Failed_To_Read_Table_Data
End Enum

''' <summary>
''' M3H is 0 and CFM is 1. Every metric volume alias maps to 0 and every English one to 1, so an
''' unset unit reads as M3H.
''' </summary>
Public Enum CapcityUnits As Byte
    M3H
    CFM
    Gpl
    L
    lb
    Liter
    Piglets
    Pigs
    Q
    CUBICMT = M3H
    M3 = M3H
    CapacityCBM = M3H
    Metric = M3H
    CUBICFT = CFM
    Cf = CFM
    English = CFM
End Enum
''' <summary>
''' Time_Only is 0, so a Date_Part left unset asks for the time alone. Every alias maps to
''' Time_Only, Date_only or Day_Time.
''' </summary>
Public Enum Date_Part
    Time_Only
    Time_Without_Seconds
    Date_only
    Day_Only
    Day_Time
    Day_Time_Without_Seconds
    Year
    Year_Month
    Month
    Day
    All
    DATE_AND_TIME = Day_Time
    DateAndTime = Day_Time
    DateOnly = Date_only
    DatePartDate = Date_only
    DatePrt = Date_only
    DatePartTime = Time_Only
    Time = Time_Only
    TimeOnly = Time_Only
End Enum
''' <summary>
''' InRange is 0, so an unset result means in range; BelowMin is 1 and OverMax is 2.
''' </summary>
Public Enum BelowMinOrOverMax
    InRange
    BelowMin
    OverMax
End Enum

''' <summary>
''' Headers and their settings share one count: NONE is 0 and GLOBAL_DELAY 1, on to
''' WOD_ALARM_SHUTDOWN 52 and ENDLIST 53. The names after ENDLIST continue from 54. Inserting a name
''' anywhere shifts every later number, and the TableVer enums below already disagree for the same
''' name: SHORTAGE_DELAY is 37 here, 38 in Ver3 and 41 in Ver4, Ver5 and Ver5_Layers.
''' </summary>
Public Enum EnumAlarmSetting
    NONE '- Not in use and May not use for Alarm settings
    '- Global Alarm Variable
    GLOBAL_DELAY
    ALARM_REMINDER
    '------------------------------------------
    '-Sensor Limit
    HEADEAR_SENSOR_ALARM
    SENS_LOW_TEMP_LIMIT
    SENS_HIGH_TEMP_LIMIT
    '-Sensor Different (average vs Sensor)
    SENS_LOW_ALARM_DIFF
    SENS_HIGH_ALARM_DIFF
    '-------------------------------------------
    '-Auger
    HEADER_ALARM
    ALARM_TEST_BEGIN
    ALARM_TEST_DAY
    ALARM_TEST_SEC

    'Auger Overtime
    HEADER_AUGER_OVERTIME_ALARM
    FEED_OVERFLOW_DELAY_MIN
    FEED_OVERFLOW_RELAY

    '-------------------------------------------
    'Auger Empty
    HEADER_AUGER_EMPTY_ALARM
    AUGER_EMPTY_COND_DETECTION_DELAY
    AUGER_EMPTY_ALARM_THRESHOLD
    '-------------------------------------------
    'Feed-------------------------------------- (Live Collect "SHORTAGE_DELAY" name can not be changed
    HEADER_FEED_ALARMS
    LOW_FEED_BEGIN
    LOW_FEED_END
    LOW_FEED

    'Water
    'Overflow-----------------------------------------
    HEADER_WATER_OVERFLOW_ALARM
    OVERFLOW_LIGHT
    FIRST_DAY_CURVE
    OVERFLOW_AT_FIRST
    LAST_DAY_CURVE
    OVERFLOW_AT_LAST
    OVERFLOW_AT_NIGHT
    OVERFLOW_DELAY
    OVERFLOW_EX_DELAY
    FOGGER_OVERFLOW
    'Shortage--------------------------------------
    HEADER_WATER_SHORTAGE_ALARM
    SHORTAGE_BEGIN
    SHORTAGE_END
    SHORTAGE_LIGHT_OFF
    SHORTAGE
    SHORTAGE_DELAY
    '-------------------------------------------
    'Scale Alarm
    HEADER_BIRD_SCALE_ALARM
    SCALES_ALARM_FROM
    SCALES_ALARM_TO
    '-------------------------------------------
    'Aux Alarms
    HEADER_AUX_ALARMS
    DRY_ALARM_RELAY
    DRY_ALARM_DELAY
    'Circuit-Breaker
    HEADER_CIRCUIT_BREAKER_ALARM
    CIRCUIT_TEMP
    'CO2 Sensor
    HEADER_CO2_SENSOR_ALARM
    CO2_SENSOR_ALARM
    HEADER_HUMIDITY_SENSOR_ALARM
    HUM_SENSOR_ALARM
    'WOD
    HEADER_WOD_ALARM
    WOD_ALARM_LIMIT
    WOD_ALARM_SHUTDOWN
    ENDLIST
    Adapt__feeding_Group_Activated
    Air_Cooling_Humidity_Diff_Group_Alarm
    Air_Cooling_Temperature_Diff_Group_Alarm
    Alarm_Feeding_System_20_Time
    Alarm_Feeding_System_20_Time_2
    Alarm_Feeding_System_52_Alarm
    Alarm_Feeding_System_52_Header
    Alarm_Feeding_System_59_Header
    Alarm_Feeding_System_59_Time
    Alarm_Feeding_System_59_Time_2
    Alarm_Feeding_System_Sensor_change_replace_duration_Percent
    Alarm_Feeding_System_Silo_Number_Cell
    Breed_Day_Alarm
    Breed_Day_Counting_Mode
    Feed_Distributer_3_Motor_Speed_Manual_Percent
    Feeding_System_Number
    Mixing_Fan_Pressure
    Pig_Scale_Usage_Setting_Header
    Stage_2_Feeding_System_Activated
    Tower_Pressure_Alarm
    Tower_Temperature_Diff_Alarm
    Work_Overtime_in_Minutes_Alarm
End Enum

''' <summary>
''' Ver3 adds SHORTAGE_PERIOD after SHORTAGE. SHORTAGE keeps 36, SHORTAGE_PERIOD is 37, and every
''' name after it is one higher than in EnumAlarmSetting, up to ENDLIST at 54.
''' </summary>
Public Enum EnumAlarmSettingTableVer3
    NONE '- Not in use and May not use for Alarm settings
    '- Global Alarm Variable
    GLOBAL_DELAY
    ALARM_REMINDER
    '------------------------------------------
    '-Sensor Limit
    HEADEAR_SENSOR_ALARM
    SENS_LOW_TEMP_LIMIT
    SENS_HIGH_TEMP_LIMIT
    '-Sensor Different (average vs Sensor)
    SENS_LOW_ALARM_DIFF
    SENS_HIGH_ALARM_DIFF
    '-------------------------------------------
    '-Auger
    HEADER_ALARM
    ALARM_TEST_BEGIN
    ALARM_TEST_DAY
    ALARM_TEST_SEC

    'Auger Overtime
    HEADER_AUGER_OVERTIME_ALARM
    FEED_OVERFLOW_DELAY_MIN
    FEED_OVERFLOW_RELAY

    '-------------------------------------------
    'Auger Empty
    HEADER_AUGER_EMPTY_ALARM
    AUGER_EMPTY_COND_DETECTION_DELAY
    AUGER_EMPTY_ALARM_THRESHOLD
    '-------------------------------------------
    'Feed-------------------------------------- (Live Collect "SHORTAGE_DELAY" name can not be changed
    HEADER_FEED_ALARMS
    LOW_FEED_BEGIN
    LOW_FEED_END
    LOW_FEED

    'Water
    'Overflow-----------------------------------------
    HEADER_WATER_OVERFLOW_ALARM
    OVERFLOW_LIGHT
    FIRST_DAY_CURVE
    OVERFLOW_AT_FIRST
    LAST_DAY_CURVE
    OVERFLOW_AT_LAST
    OVERFLOW_AT_NIGHT
    OVERFLOW_DELAY
    OVERFLOW_EX_DELAY
    FOGGER_OVERFLOW
    'Shortage--------------------------------------
    HEADER_WATER_SHORTAGE_ALARM
    SHORTAGE_BEGIN
    SHORTAGE_END
    SHORTAGE_LIGHT_OFF
    SHORTAGE
    SHORTAGE_PERIOD
    SHORTAGE_DELAY
    '-------------------------------------------
    'Scale Alarm
    HEADER_BIRD_SCALE_ALARM
    SCALES_ALARM_FROM
    SCALES_ALARM_TO
    '-------------------------------------------
    'Aux Alarms
    HEADER_AUX_ALARMS
    DRY_ALARM_RELAY
    DRY_ALARM_DELAY
    'Circuit-Breaker
    HEADER_CIRCUIT_BREAKER_ALARM
    CIRCUIT_TEMP
    'CO2 Sensor
    HEADER_CO2_SENSOR_ALARM
    CO2_SENSOR_ALARM
    HEADER_HUMIDITY_SENSOR_ALARM
    HUM_SENSOR_ALARM
    'WOD
    HEADER_WOD_ALARM
    WOD_ALARM_LIMIT
    WOD_ALARM_SHUTDOWN
    ENDLIST
    Dosing_Type
    Feed_Meter_Alarm
    Feed_Run_Time_Limit
    Feeder_Duration_Verificatio_Min
    Hopper1_Level_Empty
    Hopper1_Min_Temp
    Hopper2_Level_Empty
    Hopper2_Min_Temp
    Hopper_Change_Limit
    Low_Pressure
    Max_Pressure
    Max_Pressure_Diff
    Min_Temp_For_Heat
    More_Water_Regardless_Feeding
    NOF_Of_Alarms_Per_Parameter
    Num_Of_Minutes_To_Overrun_Alarm
    Rejection_Valve
    Right_Ventilation
    Rotatic_Hob_Days
    Second_Phase_Rotation_Fail_Alarm
    Sick_Bay_Temparature_Max
    Sprinkler_Setting
    Stop_Feeding_On_Blackout
    Third_Phase_Rotation_Fail_Alarm
    Time_Limit_for_reach_Max_Temp_Alarm
    Water_Stop_After_Feed
End Enum
''' <summary>
''' Ver4 also inserts the feeder overtime header and its two settings (15–17) after
''' FEED_OVERFLOW_RELAY (14), which moves HEADER_AUGER_EMPTY_ALARM from 15 to 18. Together with
''' SHORTAGE_PERIOD, the names after it sit four above EnumAlarmSetting, ending at
''' WOD_ALARM_SHUTDOWN 56 and ENDLIST 57.
''' </summary>
Public Enum EnumAlarmSettingTableVer4
    NONE '- Not in use and May not use for Alarm settings
    '- Global Alarm Variable
    GLOBAL_DELAY
    ALARM_REMINDER
    '------------------------------------------
    '-Sensor Limit
    HEADEAR_SENSOR_ALARM
    SENS_LOW_TEMP_LIMIT
    SENS_HIGH_TEMP_LIMIT
    '-Sensor Different (average vs Sensor)
    SENS_LOW_ALARM_DIFF
    SENS_HIGH_ALARM_DIFF
    '-------------------------------------------
    '-Auger
    HEADER_ALARM
    ALARM_TEST_BEGIN
    ALARM_TEST_DAY
    ALARM_TEST_SEC

    'Auger Overtime
    HEADER_AUGER_OVERTIME_ALARM
    FEED_OVERFLOW_DELAY_MIN
    FEED_OVERFLOW_RELAY

    'Feeder Overtime
    HEADER_FEEDER_OVERTIME_ALARM
    FEEDER_OVERTIME_DELAY
    FEEDER_OF_DURING_OVERTIME

    '-------------------------------------------
    'Auger Empty
    HEADER_AUGER_EMPTY_ALARM
    AUGER_EMPTY_COND_DETECTION_DELAY
    AUGER_EMPTY_ALARM_THRESHOLD
    '-------------------------------------------
    'Feed-------------------------------------- (Live Collect "SHORTAGE_DELAY" name can not be changed
    HEADER_FEED_ALARMS
    LOW_FEED_BEGIN
    LOW_FEED_END
    LOW_FEED

    'Water
    'Overflow-----------------------------------------
    HEADER_WATER_OVERFLOW_ALARM
    OVERFLOW_LIGHT
    FIRST_DAY_CURVE
    OVERFLOW_AT_FIRST
    LAST_DAY_CURVE
    OVERFLOW_AT_LAST
    OVERFLOW_AT_NIGHT
    OVERFLOW_DELAY
    OVERFLOW_EX_DELAY
    FOGGER_OVERFLOW
    'Shortage--------------------------------------
    HEADER_WATER_SHORTAGE_ALARM
    SHORTAGE_BEGIN
    SHORTAGE_END
    SHORTAGE_LIGHT_OFF
    SHORTAGE
    SHORTAGE_PERIOD
    SHORTAGE_DELAY
    '-------------------------------------------
    'Scale Alarm
    HEADER_BIRD_SCALE_ALARM
    SCALES_ALARM_FROM
    SCALES_ALARM_TO
    '-------------------------------------------
    'Aux Alarms
    HEADER_AUX_ALARMS
    DRY_ALARM_RELAY
    DRY_ALARM_DELAY
    'Circuit-Breaker
    HEADER_CIRCUIT_BREAKER_ALARM
    CIRCUIT_TEMP
    'CO2 Sensor
    HEADER_CO2_SENSOR_ALARM
    CO2_SENSOR_ALARM
    HEADER_HUMIDITY_SENSOR_ALARM
    HUM_SENSOR_ALARM
    'WOD
    HEADER_WOD_ALARM
    WOD_ALARM_LIMIT
    WOD_ALARM_SHUTDOWN
    ENDLIST
    BoilerDifferences
    BypassEndTime
    BypassGreaterThanXHours
    BypassStartTime
    BypassTimer
    DeviceCalibrationTemp
    DeviceCalibrationTime
    FeederOverFeeding
    FeederOverWeighing
    FlixibleTunnelDuration
    FrostTemp
    HeatingSetPoint
    HighTemperature
    HumiditySetPoint
    OutsidePressureHighAlarm
    OutsidePressureLowAlarm
    OverloadAdjustmentAndTransferWeightAlarm
    OverTime_3
    Overtime_4
    RoomModulateUnitDifferences
    SlickExtension_2
    SourceUnitDifferences
    StartingDayOfExtension
    TempChangeRate
    TempCoolingSetPoint
    WeightDifferentBetweenScales
    WeightsAlarm
End Enum
''' <summary>
''' Ver5 keeps Ver4's numbers through WOD_ALARM_SHUTDOWN (56) and then jumps: the ammonia header is
''' set to 62, leaving 57–61 unnamed.
''' </summary>
Public Enum EnumAlarmSettingTableVer5
    NONE '- Not in use and May not use for Alarm settings
    '- Global Alarm Variable
    GLOBAL_DELAY
    ALARM_REMINDER
    '------------------------------------------
    '-Sensor Limit
    HEADEAR_SENSOR_ALARM
    SENS_LOW_TEMP_LIMIT
    SENS_HIGH_TEMP_LIMIT
    '-Sensor Different (average vs Sensor)
    SENS_LOW_ALARM_DIFF
    SENS_HIGH_ALARM_DIFF
    '-------------------------------------------
    '-Auger
    HEADER_ALARM
    ALARM_TEST_BEGIN
    ALARM_TEST_DAY
    ALARM_TEST_SEC

    'Auger Overtime
    HEADER_AUGER_OVERTIME_ALARM
    FEED_OVERFLOW_DELAY_MIN
    FEED_OVERFLOW_RELAY

    'Feeder Overtime
    HEADER_FEEDER_OVERTIME_ALARM
    FEEDER_OVERTIME_DELAY
    FEEDER_OF_DURING_OVERTIME

    '-------------------------------------------
    'Auger Empty
    HEADER_AUGER_EMPTY_ALARM
    AUGER_EMPTY_COND_DETECTION_DELAY
    AUGER_EMPTY_ALARM_THRESHOLD
    '-------------------------------------------
    'Feed-------------------------------------- (Live Collect "SHORTAGE_DELAY" name can not be changed
    HEADER_FEED_ALARMS
    LOW_FEED_BEGIN
    LOW_FEED_END
    LOW_FEED

    'Water
    'Overflow-----------------------------------------
    HEADER_WATER_OVERFLOW_ALARM
    OVERFLOW_LIGHT
    FIRST_DAY_CURVE
    OVERFLOW_AT_FIRST
    LAST_DAY_CURVE
    OVERFLOW_AT_LAST
    OVERFLOW_AT_NIGHT
    OVERFLOW_DELAY
    OVERFLOW_EX_DELAY
    FOGGER_OVERFLOW
    'Shortage--------------------------------------
    HEADER_WATER_SHORTAGE_ALARM
    SHORTAGE_BEGIN
    SHORTAGE_END
    SHORTAGE_LIGHT_OFF
    SHORTAGE
    SHORTAGE_PERIOD
    SHORTAGE_DELAY
    '-------------------------------------------
    'Scale Alarm
    HEADER_BIRD_SCALE_ALARM
    SCALES_ALARM_FROM
    SCALES_ALARM_TO
    '-------------------------------------------
    'Aux Alarms
    HEADER_AUX_ALARMS
    DRY_ALARM_RELAY
    DRY_ALARM_DELAY
    'Circuit-Breaker
    HEADER_CIRCUIT_BREAKER_ALARM
    CIRCUIT_TEMP
    'CO2 Sensor
    HEADER_CO2_SENSOR_ALARM
    CO2_SENSOR_ALARM
    HEADER_HUMIDITY_SENSOR_ALARM
    HUM_SENSOR_ALARM
    'WOD
    HEADER_WOD_ALARM
    WOD_ALARM_LIMIT
    WOD_ALARM_SHUTDOWN
    'Ammonia
    HEADER_AMONIA_SENSOR_ALARM = 62
    ''' <summary>
    ''' AMMONIA_SENSOR_HIGH is 63 and ENDLIST 64. With the header fixed at 62, these equal the same
    ''' names in EnumAlarmSettingTableVer5_Layers, and the AlarmSetParameters_ names count on from
    ''' 65.
    ''' </summary>
    AMMONIA_SENSOR_HIGH

    ENDLIST
    AlarmSetParameters_BootBatteryCheckHour
    AlarmSetParameters_BootBatteryLow
    AlarmSetParameters_BootEndDay
    AlarmSetParameters_BootIsRelated
    AlarmSetParameters_BootStarterTime
    AlarmSetParameters_BoxTemp
    AlarmSetParameters_BTUGroup
    AlarmSetParameters_CoolantHI
    AlarmSetParameters_CPUTempHI
    AlarmSetParameters_EvacTime
    AlarmSetParameters_ExhTempHI
    AlarmSetParameters_ExhTempLo
    AlarmSetParameters_FreqDelayTime
    AlarmSetParameters_FreqIsUse
    AlarmSetParameters_FreqLearnTimer
    AlarmSetParameters_FreqMinHI
    AlarmSetParameters_FreqMinOrPress
    AlarmSetParameters_Groups
    AlarmSetParameters_HourMeters
    AlarmSetParameters_Humidity
    AlarmSetParameters_MAXPress
    AlarmSetParameters_MaxSpeed
    AlarmSetParameters_MINPress
    AlarmSetParameters_OilTempHI
    AlarmSetParameters_PressDropTime
    AlarmSetParameters_RPM_Ignition
    AlarmSetParameters_RTC_SRV_CopySpare
    AlarmSetParameters_RunBatteryCheckHour
    AlarmSetParameters_RunBatteryLow
    AlarmSetParameters_RunIsRelated
    AlarmSetParameters_RunStarterTime
    AlarmSetParameters_SkipHar
    AlarmSetParameters_SkipOil
    AlarmSetParameters_SkipSensorPass
    AlarmSetParameters_SpecificFuelConsumption
    AlarmSetParameters_TurbAxialSpeed
    AlarmSetParameters_WaterTempHI
End Enum

''' <summary>
''' This enum's numbering equals Ver4's through WOD_ALARM_SHUTDOWN (56). HEADER_EGG_COUNTER_ALARM
''' then counts on to 57 and COUNTER_START to COUNTER_DELAY take 58–61, so the ammonia header
''' reaches 62 without an explicit value. Adding an unvalued name before it would move it off Ver5's
''' fixed 62.
''' </summary>
Public Enum EnumAlarmSettingTableVer5_Layers 'Special For Layers (Egg Counter Alarms)
    NONE '- Not in use and May not use for Alarm settings
    '- Global Alarm Variable
    GLOBAL_DELAY
    ALARM_REMINDER
    '------------------------------------------
    '-Sensor Limit
    HEADEAR_SENSOR_ALARM
    SENS_LOW_TEMP_LIMIT
    SENS_HIGH_TEMP_LIMIT
    '-Sensor Different (average vs Sensor)
    SENS_LOW_ALARM_DIFF
    SENS_HIGH_ALARM_DIFF
    '-------------------------------------------
    '-Auger
    HEADER_ALARM
    ALARM_TEST_BEGIN
    ALARM_TEST_DAY
    ALARM_TEST_SEC

    'Auger Overtime
    HEADER_AUGER_OVERTIME_ALARM
    FEED_OVERFLOW_DELAY_MIN
    FEED_OVERFLOW_RELAY

    'Feeder Overtime
    HEADER_FEEDER_OVERTIME_ALARM
    FEEDER_OVERTIME_DELAY
    FEEDER_OF_DURING_OVERTIME

    '-------------------------------------------
    'Auger Empty
    HEADER_AUGER_EMPTY_ALARM
    AUGER_EMPTY_COND_DETECTION_DELAY
    AUGER_EMPTY_ALARM_THRESHOLD
    '-------------------------------------------
    'Feed-------------------------------------- (Live Collect "SHORTAGE_DELAY" name can not be changed
    HEADER_FEED_ALARMS
    LOW_FEED_BEGIN
    LOW_FEED_END
    LOW_FEED

    'Water
    'Overflow-----------------------------------------
    HEADER_WATER_OVERFLOW_ALARM
    OVERFLOW_LIGHT
    FIRST_DAY_CURVE
    OVERFLOW_AT_FIRST
    LAST_DAY_CURVE
    OVERFLOW_AT_LAST
    OVERFLOW_AT_NIGHT
    OVERFLOW_DELAY
    OVERFLOW_EX_DELAY
    FOGGER_OVERFLOW
    'Shortage--------------------------------------
    HEADER_WATER_SHORTAGE_ALARM
    SHORTAGE_BEGIN
    SHORTAGE_END
    SHORTAGE_LIGHT_OFF
    SHORTAGE
    SHORTAGE_PERIOD
    SHORTAGE_DELAY
    '-------------------------------------------
    'Scale Alarm
    HEADER_BIRD_SCALE_ALARM
    SCALES_ALARM_FROM
    SCALES_ALARM_TO
    '-------------------------------------------
    'Aux Alarms
    HEADER_AUX_ALARMS
    DRY_ALARM_RELAY
    DRY_ALARM_DELAY
    'Circuit-Breaker
    HEADER_CIRCUIT_BREAKER_ALARM
    CIRCUIT_TEMP
    'CO2 Sensor
    HEADER_CO2_SENSOR_ALARM
    CO2_SENSOR_ALARM
    HEADER_HUMIDITY_SENSOR_ALARM
    HUM_SENSOR_ALARM
    'WOD
    HEADER_WOD_ALARM
    WOD_ALARM_LIMIT
    WOD_ALARM_SHUTDOWN
    'Egg Counter Alarms
    HEADER_EGG_COUNTER_ALARM
    COUNTER_START
    COUNTER_END
    COUNTER_MIN_EGGS
    COUNTER_DELAY
    'Ammonia
    HEADER_AMONIA_SENSOR_ALARM
    AMMONIA_SENSOR_HIGH

    ENDLIST
    AlarmLayerAlarmTemperatureParameter
    AlarmLayerCOInputParameter
    AlarmLayerCoolingParameter
    AlarmLayerCOsensorParameter
    AlarmLayerCOsensorZeroForZeroDPParameter
    AlarmLayerDisableOrEnableLinkPtoSpParameter
    AlarmLayerHeatingParameter
    AlarmLayerHotWaterParemeter
    AlarmLayerMemorizeInputAirVaccumParameter
    AlarmLayerMemorizeOutputAirVaccumParameter
    AlarmLayerOutputVaccumParameter
    AlarmLayerOutputVaccumZeroForZeroDPParameter
    AlarmLayerPDifferentialParameter
    AlarmLayerPpOrErlStillOpenParameter
    AlarmLayerSpeedLimitationParameter
    AlarmLayerSpeedParameter
    AlarmLayerSuctionValveExParameter
    AlarmLayerTimeInPpOrErlParameter
    AlarmLayerTimeInPpOrErlTypeParemeter
    AlarmLayerWeekDayParemeter
    AlarmLayerWorkOrStopInLowpressureParemeter
End Enum

Public Enum AC2000Type As Byte
    ''' <summary>
    ''' Value = 0
    ''' </summary>
    ''' <remarks></remarks>
    BROILER
    ''' <summary>
    ''' Value = 1
    ''' </summary>
    ''' <remarks></remarks>
    BREEDER
    ''' <summary>
    ''' Value = 2
    ''' </summary>
    ''' <remarks></remarks>
    PIGS
    ''' <summary>
    ''' AC2000_PITCH counts on from PIGS to 3, followed by AC2000PLUS 4, AC2500 5, AC2_COMMON 6 and
    ''' BR2000 7. PIG and AC2_Breeder are aliases of 2 and 1.
    ''' </summary>
    AC2000_PITCH
    AC2000PLUS
    AC2500
    AC2_COMMON
    BR2000
    PIG = PIGS
    AC2_Breeder = BREEDER
End Enum

Public Enum CheckValidErrorCodes As Integer
    EC_Start = -10000
    EC_EmptyCell '-9999
    EC_NotNumeric '-9998
    EC_NotInRange '-9997
    EC_Negative '-9996
    EC_NotInteger '-9995
    EC_DeviceAssigned '-9994
    EC_NotDefined '-9993
    ''' <summary>
    ''' EC_NoError is set to 0 explicitly rather than counting on from -9993, so every other member
    ''' is negative. A new code placed after EC_NotDefined without a value would take -9992; one
    ''' placed after EC_NoError would take 1, the only positive number.
    ''' </summary>
    EC_NoError = 0
End Enum


''' <summary>
''' NONE is last, at 3, so an unset value is Calibration_Table, not NONE.
''' </summary>
Public Enum ControllerTableFunctionalityType
    Calibration_Table
    Setting_Table
    Calibration_And_Setting
    NONE
End Enum

Public Enum CONFIG_SET
    Save_And_Load
    Main_Screen
    Main_Screen_Field
    Tables_Colors
    Sms
    Control
    Collect
    Collect_Tables
    Font
    Globals
    Columns_width
End Enum



''' <summary>
''' These screen types are numbered 0–8 on their own and are not ControllerType values: PLATINUM_PRO
''' is 2 here but 20 there, and SMART is 5 here but 61 there.
''' </summary>
Public Enum CONTROLLERS_MAIN_SCREEN_TYPES
    AC2000
    PLATINUM_2_23
    PLATINUM_PRO
    PLATINUM_2_82
    PLATINUM_PIGS
    SMART
    RFS6
    RSC2BRE
    RSC2BRO
End Enum
''' <summary>
''' The base kinds run 0–11, with END_OF_CARDS at 11. The kinds after it count on 12–14, then 16–57
''' after the explicit ALL = 16. Values 15, 36 and 39 have no name, and every value fits the Byte
''' base type.
''' </summary>
Public Enum CARD_KIND As Byte
    NONE_CARD = 0
    ANALOG_IN_CARD
    DIGITAL_IN_CARD
    ANALOG_OUT_CARD
    SCALE_CARD
    PRESSURE_CARD
    ALARM_CARD
    RELAY_CARD
    VIRTUAL_CARD
    RDT5_CARD
    RLED_CARD 'Velvono Lighting Driver
    END_OF_CARDS
    ABS_FEED_CARD
    ABS_SILO_CARD
    AC_1_PANEL
    ''' <summary>
    ''' An unvalued name placed right after an alias counts on from the alias, not from the line
    ''' before it: a new kind directly after AIO would be 3, ANALOG_OUT_CARD. The explicit ALL = 16,
    ''' MatafLP = 37 and OUTDOOR_RELAY_12 = 40, placed after the aliases AIO, LIGHT_INTENSITY and
    ''' MUNTERES_DRIVE, keep the count from repeating smaller numbers.
    ''' </summary>
    AIO = DIGITAL_IN_CARD
    ALL = 16
    AugerCard
    CARD_CNTR
    CARD_KIND_INVERTER
    CONVERTER
    CORN_RELAY_6
    CORN_RELAY_CO2
    CURTAIN_MODULE
    DigitalFourteen
    DigitalFourteenWithAddress
    DO_VELVONO
    DoubleEight_V2
    DX
    EIC
    EMERGENCY
    FENMEVIO_DRIVERS
    ID
    JALBERA
    JalberaDrive
    K262_CARD
    LIGHT_INTENSITY = RLED_CARD
    MatafLP = 37
    MULTI_RELAY
    MUNTERES_DRIVE = JalberaDrive
    OUTDOOR_RELAY_12 = 40
    PLATINUM_PRO_VELVONO_OUT_HF
    PWM
    RELAY_DRIVE
    RELAY_KIND_COOLING
    RELAY_KIND_INVERTER
    RO12
    RO16_8A_8B
    RTD_INPUT_CARD
    RULMAN_XIO
    SiloCard
    Simple_Card
    SUB_CARD
    THREE_D_TUNNEL_FAN
    UNVERSAL_POWER_RELAY_IO
    VALVES_CARD
    VFC
    WATER_ON_DEMAND
    Win_FCU = ANALOG_IN_CARD
    NONE = NONE_CARD
    NO_CARD = NONE_CARD
    ABS_NO_CARD = NONE_CARD
    UNDEFINED_CARD = NONE_CARD
    AI = ANALOG_IN_CARD
    Analog_Input = ANALOG_IN_CARD
    CARD_AI = ANALOG_IN_CARD
    ANALOG_SENSOR_CARD = ANALOG_IN_CARD
    AnalogSensor = ANALOG_IN_CARD
    DC03_AnalogInput_Card_ID = ANALOG_IN_CARD
    CARD_DI = DIGITAL_IN_CARD
    ' The Pro's Scale Calibration counts its channels by this name, on the scale card's sub types
    ' (1, 104, 105) as Scale Test and the device tables count them; with ANALOG_OUT after AO08,
    ' Mono names every kind as before.
    DIGITAL_INPUT = SCALE_CARD
    DIGITAL_SENSOR_CARD = DIGITAL_IN_CARD
    DIGITAL_INPUT_CONTROL_BOARD = DIGITAL_IN_CARD
    ANALOG_OUTPUT_CARD = ANALOG_OUT_CARD
    ANALOG_OUTPUT_CONTROL_BOARD = ANALOG_OUT_CARD
    AnalogOutputModule = ANALOG_OUT_CARD
    AO08 = ANALOG_OUT_CARD
    ANALOG_OUT = ANALOG_OUT_CARD
    SCALE = SCALE_CARD
    SCALES = SCALE_CARD
    SCL = SCALE_CARD
    PressureCard = PRESSURE_CARD
    RELAY = RELAY_CARD
    CARD_RELAY = RELAY_CARD
    DIGITAL_OUTPUT = RELAY_CARD
    DigitalOut = RELAY_CARD
    DIGITAL_OUTPUT_CONTROL_BOARD = RELAY_CARD
    DO8 = RELAY_CARD
    DC07_Relays_Card_ID = RELAY_CARD
    RLED = RLED_CARD
End Enum
''' <summary>
''' Sixteen presentations numbered 0–15 in declaration order. DateColumn is 0, so an unset value
''' reads as a date column, and NONE is 9.
''' </summary>
Public Enum Column_Special_Presentation
    DateColumn
    TextColumn
    _Decimal
    BAD_VALUE_MISSING
    column_normal
    DATA_TO_ZERO
    HeaderText
    HidePlusMember
    MaxValue
    NONE
    NotEditable
    Numeric
    OnOffSecondsCell
    [ReadOnly]
    SetMin
    Temperature
End Enum
Public Enum EXIST_STATUS As Byte
    NOT_EXIST = 0
    EXIST = 1
End Enum


''' <summary>
''' Only eight distinct numbers exist: CellClick 0, CellEnter 1, CellEndEdit 2, and the explicit 6,
''' 10, 14, 17 and 19. Every alias is 0, 1 or 2, so a test for CellDoubleClick or CellPainting is
''' also true for a plain CellClick, and CellValueChanged equals CellEndEdit.
''' </summary>
Public Enum DataGridViewEvents
    CellClick
    CellEnter
    CellEndEdit
    CELL_PRESSED = 6
    CellLeave = 10
    CurrentCellDirtyStateChanged = 14
    DataGridLeave = 17
    OnPaint = 19
    CELL_END_EDIT = CellEndEdit
    Down_CellEndEdit = CellEndEdit
    ' The tables' names for the three events the screens raise (mfrmMain, frmSet); with values of
    ' their own their handlers never ran. The lower grid edited (ValidateDownGrid takes its table),
    ' a relay or sensor selected by click or key (the lower grid shows its card), a fan's mode cell
    ' clicked. Their order keeps Mono's names of 0, 1 and 2 (Click, CellEnter, CellEndEdit).
    EndGridEdit = CellEndEdit
    CellValueChanged = CellEndEdit
    CELL_VALUE_CHANGED = CellEndEdit
    CellValidating = CellEndEdit
    CausesValidation = CellEndEdit
    DataError = CellEndEdit
    ValueValidated = CellEndEdit
    BeginGridEdit = CellEnter
    SelectionChanged = CellEnter
    OnSelectionChanged = CellEnter
    DataGridEnter = CellEnter
    Click = CellClick
    OnMouseClick = CellClick
    CellMouseClick = CellClick
    ' The 2.23 family's Levels Of Ventilation changes a fan's mode on a click in its cell.
    DataCellChanged = CellClick
    CellDoubleClick = CellClick
    CellDblClicked = CellClick
    CELL_CONTENT_DOUBLE_CLICK = CellClick
    CellPainting = CellClick
End Enum
''' <summary>
''' The base events count 0–25, from NONE to AutoCollectInterval, and the aliases after them reuse
''' those numbers: LoadForm and OpenCommunicationForm are both 16, OpenConnectionForm. A new base
''' event must go before the alias list, because an unvalued name after the last alias (19) would
''' become 20, CloseAlarmBotton.
''' </summary>
Public Enum CountdownEventsID
    NONE
    AutoCollectStart
    AutoCollectTurnOffFinishedMessage
    ApplicationShutdown
    ShowAlarms
    ShowReminder
    LoadMainScreen
    UpdateMainScreenGrid
    ShowUserMessage
    HideUserMessage
    UpdateMainScreenAlarm
    UpdateStatusBar
    UpdateCOMStatus
    EnterLostConnectionToSiteMode
    HouseLost
    LeaveLostConnectionToSiteMode
    OpenConnectionForm
    MainScreenBlinker
    UpdateMainScreenUIControls
    CollectSiloEvents
    CloseAlarmBotton
    DoFunctionFinished
    DoProtectedFunction
    UPDATE_MESSAGE_BOARD
    UpdateAfterReceiveConfig
    ' The pause after an auto collect, a countdown of its own: as START_COLLECT's name, its end
    ' started the next auto collect at once, collect after collect.
    AutoCollectInterval
    AUTO_COLLECT = AutoCollectStart
    START_COLLECT = AutoCollectStart
    ApplicationClose = ApplicationShutdown
    SHOW_ALARM = ShowAlarms
    VelvonoShowAlarm = ShowAlarms
    START_REMINDER = ShowReminder
    VelvonoShowReminder = ShowReminder
    LOAD_MANIN_SCREEN = LoadMainScreen
    UPDATE_MAIN_SCREEN_GRID = UpdateMainScreenGrid
    Show_MainScreen_UserMessage = ShowUserMessage
    Hide_MainScreen_UserMessage = HideUserMessage
    UPDATE_STATUS_BAR = UpdateStatusBar
    ShowCommStatus = UpdateCOMStatus
    LostSiteConnection = EnterLostConnectionToSiteMode
    RECONNECT_TO_CONTROLLER2 = LeaveLostConnectionToSiteMode
    VelvonoErrorLostConnectionToSite = EnterLostConnectionToSiteMode
    OpenCommunicationForm = OpenConnectionForm
    MainUIFieldControls = UpdateMainScreenUIControls
    ALARM_OFF = CloseAlarmBotton
    NETWORK_ALARM = UpdateMainScreenAlarm
    LoadForm = OpenConnectionForm
    SycClock = UpdateStatusBar
    COLLECT_ALARMS_AT_THE_SAME_LUCKBOX_WITH_POWER_PROBLEM = CollectSiloEvents
End Enum
''' <summary>
''' Only four values exist: DATA_TO_CONTROLLER 0, DATA_TO_PC 1, Transfer 2 and REAL_BYTERON_VALUE 3.
''' Every other name is an alias of 0, 1 or 2, and its value alone sets the direction, whatever the
''' name suggests. PCToController and WindowsToController are 1, DATA_TO_PC, while FromCardToPC and
''' To_Struct are 0.
''' </summary>
Public Enum DataDirection
    DATA_TO_CONTROLLER
    DATA_TO_PC
    Transfer
    REAL_BYTERON_VALUE
    ' The Pro's Analog Output fills its send buffer by this name (clsAnalogOutput.CopyDataForTransmit);
    ' it and FromControllerToObject stand where Mono still names 0 and 1 as before.
    fromBufferToData = DATA_TO_CONTROLLER
    BUFFER_TO_VARIABLE = DATA_TO_PC
    BufferToStruct = DATA_TO_PC
    BufferToStructure = DATA_TO_PC
    ByteArrayToDataType = DATA_TO_PC
    ByteArrayToVariable = DATA_TO_PC
    C_TO_VB = DATA_TO_PC
    CHAR_TO_OBJECT = DATA_TO_PC
    CONTROLLER_TO_OBJ = DATA_TO_PC
    CONTROLLER_TO_PC = DATA_TO_PC
    ControllerFromPlatinumPro = DATA_TO_PC
    ControllerToVariables = DATA_TO_PC
    Convertion = DATA_TO_PC
    ConvertToStruct = DATA_TO_PC
    data_direction = DATA_TO_PC
    DataFromFileToTable = DATA_TO_CONTROLLER
    DataFromStructToWindow = DATA_TO_PC
    DataIn = DATA_TO_PC
    DataToDataTable = DATA_TO_PC
    down = DATA_TO_PC
    For_Get_Tables = DATA_TO_PC
    From_Bord_Data = DATA_TO_PC
    FROM_PC_TO_VARIABLE = DATA_TO_PC
    FROM_RAW_DATA_TO_TABLE = DATA_TO_PC
    FromArrayToMem = DATA_TO_PC
    FromBufferToStruct = DATA_TO_PC
    FromBufferToTable = DATA_TO_PC
    FromBufferToVariable = DATA_TO_PC
    FromBufToData = DATA_TO_PC
    FromByteArray = DATA_TO_PC
    FromByteArrayToElement = DATA_TO_PC
    FromByteArrayToRecord = DATA_TO_PC
    FromByteArrayToStruct = DATA_TO_PC
    FromByteArrayToStructure = DATA_TO_PC
    FromBytesToElement = DATA_TO_PC
    FromByteToElement = DATA_TO_PC
    FromByteToProperty = DATA_TO_PC
    FromCardToMatrix = DATA_TO_PC
    FromCardToPC = DATA_TO_CONTROLLER
    FromController = DATA_TO_PC
    FromControllerToGrid = DATA_TO_PC
    FromControllerToPC = DATA_TO_PC
    FromControllerToScreen = DATA_TO_PC
    FromConvBufferToInternalVar = DATA_TO_PC
    FromConvertBuffer_To_Struct = DATA_TO_PC
    FromConverterToElement = DATA_TO_PC
    FromDDBToObject = DATA_TO_PC
    FromDevice = DATA_TO_PC
    FromDeviceToTable = DATA_TO_PC
    FromIncomingBuffer = DATA_TO_PC
    FromMaster = DATA_TO_PC
    FromPCtoCard = DATA_TO_PC
    FromPlatinumToPrg = DATA_TO_PC
    FromSetClassToControl = DATA_TO_PC
    FromStructToTable = DATA_TO_PC
    FromStructureToTable = DATA_TO_CONTROLLER
    FromTableToForm = DATA_TO_PC
    FromVelvonoToWin = DATA_TO_PC
    GetData = DATA_TO_PC
    GUI_To_DB = DATA_TO_PC
    Host_In = DATA_TO_PC
    HostWrite = DATA_TO_PC
    [In] = DATA_TO_PC
    Incoming = DATA_TO_PC
    Inp = DATA_TO_PC
    INPUT = DATA_TO_PC
    Input_Value = DATA_TO_PC
    IntoStruct = DATA_TO_PC
    Read = DATA_TO_PC
    READ_DATA = DATA_TO_PC
    READ_DATA_TO_OBJECT = DATA_TO_PC
    read_from_array = DATA_TO_PC
    ReadFromController = DATA_TO_PC
    Receive = DATA_TO_PC
    ReceiveCopy = DATA_TO_PC
    ReceiveDataFromController = DATA_TO_PC
    ReceiveDirection = DATA_TO_PC
    Request = DATA_TO_PC
    SendToOperator = DATA_TO_PC
    StringToTable = DATA_TO_PC
    STRUCT_READ = DATA_TO_PC
    STRUCT_TO_DATAGRID = DATA_TO_PC
    StructTable = DATA_TO_PC
    TableToClass = DATA_TO_PC
    To_Struct = DATA_TO_CONTROLLER
    ToDataGrid = DATA_TO_PC
    ToGrid = DATA_TO_PC
    ToMemory = DATA_TO_PC
    ToObject = DATA_TO_PC
    ToServer = DATA_TO_PC
    ToStruct = DATA_TO_PC
    FromControllerToObject = DATA_TO_PC
    ToTable = DATA_TO_PC
    ToView = DATA_TO_PC
    TransferFromRotem = DATA_TO_PC
    VIEW = DATA_TO_PC
    BuildStruct = DATA_TO_PC
    dat_transmit = DATA_TO_CONTROLLER
    DataSending = DATA_TO_PC
    DataToDevise = DATA_TO_CONTROLLER
    DataTypeToByteArray = DATA_TO_CONTROLLER
    DirectionToBuffer = DATA_TO_CONTROLLER
    ENCODE = DATA_TO_CONTROLLER
    Farenheit_to_struct = DATA_TO_CONTROLLER
    FormToStruct = DATA_TO_CONTROLLER
    FROM_ELEMENT_TO_BUFFER = DATA_TO_PC
    FROM_VARIABLE_TO_PC = DATA_TO_CONTROLLER
    FromClassToByteArray = DATA_TO_CONTROLLER
    FromDataGrid = DATA_TO_CONTROLLER
    FromDataGridtoStruct = DATA_TO_CONTROLLER
    FromDataSourceToController = DATA_TO_CONTROLLER
    FromDataToBuf = DATA_TO_CONTROLLER
    FromDgToStruct = DATA_TO_PC
    FromElementToByte = DATA_TO_CONTROLLER
    FromElementToByteArray = DATA_TO_CONTROLLER
    FromElementToConverter = DATA_TO_CONTROLLER
    FromFormToTable = DATA_TO_CONTROLLER
    FromGridToController = DATA_TO_CONTROLLER
    FromInternalVarToConvBuffer = DATA_TO_CONTROLLER
    FromMatrixToCard = DATA_TO_CONTROLLER
    FromObjectToController = DATA_TO_CONTROLLER
    FromObjectToDDB = DATA_TO_CONTROLLER
    FromPCToController = DATA_TO_CONTROLLER
    FromStruct = DATA_TO_CONTROLLER
    FromStruct2Buff = DATA_TO_CONTROLLER
    FromStruct_To_ConvertBuffer = DATA_TO_CONTROLLER
    FromStructureToBuffer = DATA_TO_CONTROLLER
    FromStructureToByteArray = DATA_TO_CONTROLLER
    FromTableToStructure = DATA_TO_PC
    FromVariableToBuffer = DATA_TO_CONTROLLER
    FromWinToVelvono = DATA_TO_CONTROLLER
    GridToStruct = DATA_TO_CONTROLLER
    Out = DATA_TO_CONTROLLER
    OUTPUT = DATA_TO_CONTROLLER
    PC_TO_CONTROLLER = DATA_TO_CONTROLLER
    PCToController = DATA_TO_PC
    Send = DATA_TO_CONTROLLER
    SEND_TO_CONTROLLER = DATA_TO_CONTROLLER
    SEND_TO_Information = DATA_TO_CONTROLLER
    SendDataFromPcToSPU3000 = DATA_TO_CONTROLLER
    SendDataToController = DATA_TO_CONTROLLER
    STRUCT_WRITE = DATA_TO_CONTROLLER
    StructToArr = DATA_TO_CONTROLLER
    StructToArray = DATA_TO_CONTROLLER
    StructToBuffer = DATA_TO_CONTROLLER
    structtobyte = DATA_TO_CONTROLLER
    StructToByteAry = DATA_TO_CONTROLLER
    StructureToBuffer = DATA_TO_CONTROLLER
    StructureToByteArray = DATA_TO_CONTROLLER
    StructureToDB = DATA_TO_CONTROLLER
    Table_2_Buffer = DATA_TO_PC
    TableToString = DATA_TO_CONTROLLER
    To_Bord_Data = DATA_TO_CONTROLLER
    TO_BYTES = DATA_TO_CONTROLLER
    TO_CONVERT_BUFFER = DATA_TO_CONTROLLER
    ToArray = DATA_TO_CONTROLLER
    ToByteArray = DATA_TO_CONTROLLER
    ToConveyer = DATA_TO_CONTROLLER
    ToDevice = DATA_TO_CONTROLLER
    ToLocalData = DATA_TO_CONTROLLER
    ToPeripheralArray = DATA_TO_CONTROLLER
    ToTransmit = DATA_TO_CONTROLLER
    TransferToRotem = DATA_TO_CONTROLLER
    TRANSMIT = DATA_TO_CONTROLLER
    TransmitDirection = DATA_TO_CONTROLLER
    ts = DATA_TO_CONTROLLER
    up = DATA_TO_CONTROLLER
    UserToTable = DATA_TO_CONTROLLER
    VariablesToController = DATA_TO_CONTROLLER
    VariableToByteArray = DATA_TO_CONTROLLER
    VelvonoStructToByteArray = DATA_TO_CONTROLLER
    ViewToData = DATA_TO_PC
    WindowsToController = DATA_TO_PC
    WindowsToDevice = DATA_TO_CONTROLLER
    WindowsToTable = DATA_TO_CONTROLLER
    WindowToStruct = DATA_TO_PC
    Write = DATA_TO_CONTROLLER
    WRITE_DATA = DATA_TO_CONTROLLER
    write_to_byte_array = DATA_TO_CONTROLLER
    WriteToBuf = DATA_TO_CONTROLLER
    WriteToStructure = DATA_TO_CONTROLLER
    ''' <summary>
    ''' These six aliases are 2, Transfer, so they equal neither DATA_TO_CONTROLLER nor DATA_TO_PC.
    ''' </summary>
    ConvertData = Transfer
    ConvertFromStruct = Transfer
    ConverToView = Transfer
    SendData = Transfer
    To_Dundas = Transfer
    ToDisplay = Transfer
End Enum

''' <summary>
''' OFFLINE is 0, so an unset status reads as offline, and NONE is 3. ACTIVE and Connect both equal
''' CONNECTED (1), and Fail equals DISCONNECTED (2).
''' </summary>
Public Enum ConnectionStatus
    OFFLINE
    CONNECTED
    DISCONNECTED
    NONE
    INACTIVE
    UnOperational
    USB_Connected
    USB_Ready
    Connect = CONNECTED
    ACTIVE = CONNECTED
    Fail = DISCONNECTED
End Enum

''' <summary>
''' ALL is 0, so an unset bin means all bins, and F_BIN1 to F_BIN4 equal their bin numbers 1–4. NONE
''' is 5, and Both, Feed_Silo1 and Feed_Silo2 alias 0, 1 and 2.
''' </summary>
Public Enum ActiveFeedBin As Byte
    ALL
    F_BIN1
    F_BIN2
    F_BIN3
    F_BIN4
    NONE
    Both = ALL
    Feed_Silo1 = F_BIN1
    Feed_Silo2 = F_BIN2
End Enum
