''' <summary>
''' Gathers the program-wide constants, lookup tables, shared state fields and data structures in
''' one place. Everything here is Public in a Module, so any code in the program can read and change
''' these fields without qualifying them. The location tables (LD_Table, LDCode_Table and the
''' LocN_DBCode_Table arrays) have one row per location, in the order of the LocNsrc INI keys. Their
''' byte codes equal the CH_PLAN_ constants, with 255 filling unused cells. Several structures carry
''' arrays that stay Nothing until their Initialize or InitData method runs, and T_MYINFO.Initialize
''' has to allocate the group array before it initialises each group. The event and state fields
''' hold small integer codes whose meaning depends on the field, because the code families reuse the
''' same numbers.
''' </summary>
Module Mod_Define
    Public Const STR_GUI_VERSION As String = "1.02"
    Public Const STR_VER_DATE As String = "140605A"
    ''' <summary>
    ''' LOCATION_NUM is the row count of LD_Table, LDCode_Table and the four per-location count
    ''' tables, and it equals MAX_LOCATION. Location codes run from 1 to 4 while those rows are
    ''' indexed 0 to 3.
    ''' </summary>
    Public Const LOCATION_NUM As Integer = 4
    ''' <summary>
    ''' CUSTOM_GP_NUM sets the length of T_UPDATE_DATA.tCS_GPCH and T_CUSTOM_SETTING.tCG: 12
    ''' elements, indices 0 to 11.
    ''' </summary>
    Public Const CUSTOM_GP_NUM As Integer = 12
    ''' <summary>
    ''' The upper bound of the per-group arrays (CUSTOM_GP_NUM - 1); CH_NUM_MAX_CUSTOM_GP is the
    ''' group count of a .src file.
    ''' </summary>
    Public Const NUM_CUSTOM_GP As Integer = CUSTOM_GP_NUM - 1
    Public Const CH_NUM_MAX_CUSTOM_GP As Integer = CUSTOM_GP_NUM
    ''' <summary>
    ''' DEF_CUSTOM_CH_NUM and MAX_CUSTOM_CH_NUM are both 24. T_CG and T_SETING_CUSTOM_GROUP size
    ''' their channel arrays with MAX_CUSTOM_CH_NUM, which gives indices 0 to 23.
    ''' </summary>
    Public Const DEF_CUSTOM_CH_NUM As Integer = 24
    Public Const MAX_CUSTOM_CH_NUM As Integer = 24
    Public Const MAX_RF_BLOCK_NUM As Integer = 3
    Public Const MAX_REGISTER_GROUP_NUM As Integer = 50
    Public Const KIBAN_GENRI As Short = 0
    Public Const KIBAN_SEISANSHISAKU As Short = 1
    ''' <summary>
    ''' KibanType is a field, not a constant, so it starts as KIBAN_SEISANSHISAKU (1) and can be
    ''' changed at run time. Only the two KIBAN_ values above are defined for it.
    ''' </summary>
    Public KibanType As Short = KIBAN_SEISANSHISAKU
    ''' <summary>
    ''' The LocNsrcM keys come five, three, four and one per location, which matches the counts in
    ''' LDNum_Table and the filled cells of each LD_Table row.
    ''' </summary>
    Public Const STR_INI_LOC As String = "Location"
    Public Const STR_INI_LOCDISP As String = "LocationDispFlag"
    Public Const STR_INI_LOC1SRC1 As String = "Loc1src1"
    Public Const STR_INI_LOC1SRC2 As String = "Loc1src2"
    Public Const STR_INI_LOC1SRC3 As String = "Loc1src3"
    Public Const STR_INI_LOC1SRC4 As String = "Loc1src4"
    Public Const STR_INI_LOC1SRC5 As String = "Loc1src5"
    Public Const STR_INI_LOC2SRC1 As String = "Loc2src1"
    Public Const STR_INI_LOC2SRC2 As String = "Loc2src2"
    Public Const STR_INI_LOC2SRC3 As String = "Loc2src3"
    Public Const STR_INI_LOC3SRC1 As String = "Loc3src1"
    Public Const STR_INI_LOC3SRC2 As String = "Loc3src2"
    Public Const STR_INI_LOC3SRC3 As String = "Loc3src3"
    Public Const STR_INI_LOC3SRC4 As String = "Loc3src4"
    Public Const STR_INI_LOC4SRC1 As String = "Loc4src1"
    Public Const STR_INI_BASIC_GUARD_BAND As String = "BasicGuardBand"
    Public Const STR_INI_GUARD_BAND_STEP As String = "GuardBandStep"
    Public Const STR_INI_GUARD_BAND_STEP_NUM As String = "GuardBandStepNum"
    Public Const STR_INI_ADD_RECEIVER_NUM As String = "AddReceiverNum"
    Public Const STR_INI_ADD_RECEIVER_KIND As String = "AddReceiverKind"
    Public Const STR_INI_CUSTOM_CH_LIST_NUM As String = "CustomCHListNum"
    Public Const STR_INI_CUSTOM_CH_LIST As String = "CustomCHList"
    Public Const STR_INI_FILE_NAME As String = "MELMELOR_CST.ini"
    Public Const STR_TV_CHANNEL_FILE_NAME As String = "TV_Channel_Table.csv"
    ''' <summary>
    ''' The DATA_LOCATION_ codes run from 1 to 4 and there is no zero code, which is the same range
    ''' as MIN_LOCATION..MAX_LOCATION. The USE_LOCATION_ aliases and the location enums further down
    ''' all reuse these four numbers.
    ''' </summary>
    Public Const DATA_LOCATION_JAPAN As Byte = 1
    Public Const DATA_LOCATION_US As Byte = 2
    Public Const DATA_LOCATION_EUROPE As Byte = 3
    Public Const DATA_LOCATION_CHINA As Byte = 4
    Public Const USE_LOCATION_1 As Byte = DATA_LOCATION_JAPAN
    Public Const USE_LOCATION_2 As Byte = DATA_LOCATION_US
    Public Const USE_LOCATION_3 As Byte = DATA_LOCATION_EUROPE
    Public Const USE_LOCATION_4 As Byte = DATA_LOCATION_CHINA
    ''' <summary>
    ''' Each EVT_ and STS_ family below starts at 0 for its none or init state, so the same integer
    ''' means different things in different families. For example, 1 is CH_PLAN_READ in the progress
    ''' family but INIT in the region-setting family. A stored value only makes sense against
    ''' constants of its own family.
    ''' </summary>
    Public Const EVT_PROGRESS_NONE As Integer = 0
    Public Const EVT_PROGRESS_CH_PLAN_READ As Integer = 1
    Public Const EVT_PROGRESS_MODEL_PROPERTY As Integer = 2
    Public Const EVT_PROGRESS_SEARCH As Integer = 3
    Public Const EVT_PROGRESS_ERASE As Integer = 4
    Public Const EVT_PROGRESS_WRITE As Integer = 5
    Public Const EVT_PROGRESS_ADD_NEW_DEVICE As Integer = 6
    Public Const EVT_REGION_SETTING_NONE As Integer = 0
    Public Const EVT_REGION_SETTING_INIT As Integer = 1
    Public Const EVT_REGION_SETTING_MENU As Integer = 2
    Public Const EVT_REGION_SETTING_SUB_NONE As Integer = 0
    Public Const EVT_REGION_SETTING_SUB_OK As Integer = 1
    Public Const EVT_REGION_SETTING_SUB_CANCEL As Integer = 2
    Public Const EVT_CUSTOM_SETTING_NONE As Integer = 0
    Public Const EVT_CUSTOM_SETTING_NEW As Integer = 1
    Public Const EVT_CUSTOM_SETTING_FILE_READ As Integer = 2
    Public Const EVT_CUSTOM_SETTING_MODEL_READ As Integer = 3
    Public Const EVT_RESULT_NONE As Integer = 0
    Public Const EVT_RESULT_ERASE As Integer = 1
    Public Const EVT_RESULT_WRITE As Integer = 2
    Public Const EVT_RESULT_READ As Integer = 3
    Public Const EVT_RESULT_SEARCH As Integer = 4
    Public Const EVT_RESULT_ADD_DEVICE As Integer = 5
    Public Const EVT_PRECONFIRM_NONE As Integer = 0
    Public Const EVT_PRECONFIRM_YES As Integer = 1
    Public Const EVT_PRECONFIRM_NO As Integer = 2
    Public Const STS_DISP_CG_INIT As Integer = 0
    Public Const STS_DISP_CG_IDLE As Integer = 1
    Public Const STS_DISP_CG_RADIO_CANCEL As Integer = 2
    Public Const STS_DISP_CG_SETTING_INIT As Integer = 0
    Public Const STS_DISP_CG_SETTING_CREATE_NEW As Integer = 1
    Public Const STS_DISP_CG_SETTING_FILE_READ As Integer = 2
    Public Const STS_DISP_CG_SETTING_MODEL_READ As Integer = 3
    Public Const STS_DISP_CG_SETTING_CREATE_NEW_SAVE As Integer = 4
    ''' <summary>
    ''' The V1 kinds run from 1 to 15, while every V2 and V3 kind (129 to 144) is 128 or more. The
    ''' V1 codes are therefore the ones with BIT_07 clear. E_EEPTYPE reuses these numbers.
    ''' </summary>
    Public Const TYPE_NONE As Byte = 0
    Public Const TYPE_WL_V1 As Byte = 1
    Public Const TYPE_WM_V1 As Byte = 2
    Public Const TYPE_WH_V1 As Byte = 3
    Public Const TYPE_JAB_V1 As Byte = 4
    Public Const TYPE_JB_V1 As Byte = 5
    Public Const TYPE_J34B_V1 As Byte = 6
    Public Const TYPE_1_2G_V1 As Byte = 7
    Public Const TYPE_U1424_V1 As Byte = 8
    Public Const TYPE_U3040_V1 As Byte = 9
    Public Const TYPE_U4250_V1 As Byte = 10
    Public Const TYPE_CE3338_V1 As Byte = 11
    Public Const TYPE_CE4248_V1 As Byte = 12
    Public Const TYPE_CE5157_V1 As Byte = 13
    Public Const TYPE_CE6267_V1 As Byte = 14
    Public Const TYPE_CN2935_V1 As Byte = 15
    Public Const TYPE_WL_V2 As Byte = 129
    Public Const TYPE_WM_V2 As Byte = 130
    Public Const TYPE_WH_V2 As Byte = 131
    Public Const TYPE_JAB_V2 As Byte = 132
    Public Const TYPE_JB_V2 As Byte = 133
    Public Const TYPE_1_2G_V2 As Byte = 134
    Public Const TYPE_U1424_V2 As Byte = 135
    Public Const TYPE_U3040_V2 As Byte = 136
    Public Const TYPE_U4250_V2 As Byte = 137
    Public Const TYPE_CE3338_V2 As Byte = 138
    Public Const TYPE_CE4248_V2 As Byte = 139
    Public Const TYPE_CE5157_V2 As Byte = 140
    Public Const TYPE_CE6267_V2 As Byte = 141
    Public Const TYPE_CN2935_V2 As Byte = 142
    Public Const TYPE_WL_WM_WH_V3 As Byte = 143
    Public Const TYPE_WH_JB_1_2G_V3 As Byte = 144
    ''' <summary>
    ''' EEP_CH_PLAN_ADJUST_VALUE_SIZE, EEP_CH_PLAN_HEAD_ADR and EEP_CNT_PAGE_NUM_0512 all share the
    ''' value 512.
    ''' </summary>
    Public Const EEP_CH_PLAN_ADJUST_VALUE_SIZE As Integer = 512
    Public Const EEP_CH_PLAN_HEAD_ADR As Integer = 512
    ''' <summary>
    ''' Start addresses of the channel plan: &H200 for the 1K and 2K kinds, &H600 for the 4K kind.
    ''' </summary>
    Public Const EEP_CNT_PAGE_NUM_0512 As Integer = 512
    Public Const EEP_CNT_PAGE_NUM_1536 As Integer = 1536
    ''' <summary>
    ''' EEP_CH_PLAN_HEAD_SIZE equals SRC_HEADER_SIZE (256), which is 8 pages at EEPROM_PAGE_SIZE of
    ''' 32 bytes.
    ''' </summary>
    Public Const EEP_CH_PLAN_HEAD_SIZE As Integer = 256
    Public Const EEP_CH_PLAN_DATE_SIZE As Integer = 8
    ''' <summary>
    ''' The write sizes below are page counts that fill each EEPROM to its end. 112 pages of 32
    ''' bytes from &amp;H200 end at 512 + 3584 = 4096 (MAX_V1). 240 pages from &amp;H200 end at 512
    ''' + 7680 = 8192 (MAX_V2). 976 pages from &amp;H600 end at 1536 + 31232 = 32768
    ''' (MAX_V3_TX_EEPROM_SIZE).
    ''' </summary>
    Public Const MAX_V1_TX_EEPROM_SIZE As Integer = 4096
    Public Const MAX_V2_TX_EEPROM_SIZE As Integer = 8192
    Public Const MAX_V3_TX_EEPROM_SIZE_TMP As Integer = 16384
    Public Const MAX_V3_TX_EEPROM_SIZE As Integer = 32768
    Public Const V1_TX_EEPROM_WRITE_SIZE As Integer = 112
    Public Const V2_TX_EEPROM_WRITE_SIZE As Integer = 240
    Public Const V3_TX_EEPROM_WRITE_SIZE As Integer = 976
    ''' <summary>
    ''' EEPROM_SIZE_ codes 1 to 3 follow the V1, V2 and V3 naming of the sizes above, and 0 is the
    ''' none code. E_EEPSIZE names the same three kinds SIZE1K, SIZE2K and SIZE4K.
    ''' </summary>
    Public Const EEPROM_SIZE_NONE As Byte = 0
    Public Const EEPROM_SIZE_V1 As Byte = 1
    Public Const EEPROM_SIZE_V2 As Byte = 2
    Public Const EEPROM_SIZE_V3 As Byte = 3
    ''' <summary>
    ''' EEPROM_PAGE_SIZE is the length that T_EEPROM_DATA.Initialize gives each page buffer: 32
    ''' entries, indices 0 to 31.
    ''' </summary>
    Public Const EEPROM_PAGE_SIZE As Byte = 32
    Public Const EEPROM_BAND_HEADER_PAGE_REV1 As Byte = 2
    Public Const EEPROM_BAND_HEADER_PAGE_REV2 As Byte = 3
    Public Const CUSTOM_NAME_SIZE As Byte = 8
    Public Const CUSTOM_TV_BAND_MAX_NUM As Byte = 16
    Public Const INTERVAL_EQUAL As Byte = 1
    Public Const INTERVAL_NOT_EQUAL As Byte = 2
    ''' <summary>
    ''' The two PLL steps stand in the same 6 to 8 ratio as their names, since 240 / 6 = 320 / 8 =
    ''' 40.
    ''' </summary>
    Public Const PLL_FREQ_STEP_6M As UShort = 240
    Public Const PLL_FREQ_STEP_8M As UShort = 320
    Public Const FREQ_TV_0CH_J As UShort = 15680
    Public Const DEF_TV_BAND_USE As Boolean = True
    Public Const DEF_TV_BAND_NOT_USE As Boolean = False
    ''' <summary>
    ''' The default guard bands are Integer 0, while T_UPDATE_CUSTOM_TV_BAND keeps guard bands as
    ''' Bytes. Any guard band stored there has to fit in 0 to 255.
    ''' </summary>
    Public Const DEF_TV_BAND_GUARD_BAND_L As Integer = 0
    Public Const DEF_TV_BAND_GUARD_BAND_U As Integer = 0
    ''' <summary>
    ''' MIN_LOCATION and MAX_LOCATION span the DATA_LOCATION_ codes 1 to 4. The 255 that
    ''' T_INI_FILE.InitData writes into location lies outside this range, just as the 255 it writes
    ''' into selLocDisp lies above MAX_SEL_LOC_DISP.
    ''' </summary>
    Public Const MIN_LOCATION As Integer = 1
    Public Const MAX_LOCATION As Integer = 4
    Public Const MAX_SEL_LOC_DISP As Integer = 1
    Public Const MAX_GUARD_BAND_STEP_NUM As Integer = 40
    ''' <summary>
    ''' What String.IndexOf returns when nothing is found.
    ''' </summary>
    Public Const Not_Found As Integer = -1
    ''' <summary>
    ''' A combined plan such as CE3338 (44) is listed with the codes of its parts CE33, CE36 and
    ''' CE38 (41 to 43). LDCode_Table holds the combined code, and row 0 of Loc3_DBCode_Table holds
    ''' the three part codes.
    ''' </summary>
    Public Const CH_PLAN_CE3338 As Short = 44
    Public Const CH_PLAN_CE33 As Short = 41
    Public Const CH_PLAN_CE36 As Short = 42
    Public Const CH_PLAN_CE38 As Short = 43
    Public Const CH_PLAN_CE4248 As Short = 40
    Public Const CH_PLAN_CE42 As Short = 37
    Public Const CH_PLAN_CE45 As Short = 38
    Public Const CH_PLAN_CE48 As Short = 39
    Public Const CH_PLAN_CE5157 As Short = 48
    Public Const CH_PLAN_CE51 As Short = 45
    Public Const CH_PLAN_CE54 As Short = 46
    Public Const CH_PLAN_CE57 As Short = 47
    Public Const CH_PLAN_CE6267 As Short = 36
    Public Const CH_PLAN_CE62 As Short = 33
    Public Const CH_PLAN_CE67 As Short = 35
    Public Const CH_PLAN_U1424 As Short = 29
    Public Const CH_PLAN_U1416 As Short = 25
    Public Const CH_PLAN_U1820 As Short = 26
    Public Const CH_PLAN_U2224 As Short = 27
    Public Const CH_PLAN_U3040 As Short = 23
    Public Const CH_PLAN_U3032 As Short = 17
    Public Const CH_PLAN_U3436 As Short = 18
    Public Const CH_PLAN_U3840 As Short = 19
    Public Const CH_PLAN_U4250 As Short = 24
    Public Const CH_PLAN_U4244 As Short = 20
    Public Const CH_PLAN_U4648 As Short = 21
    Public Const CH_PLAN_U5052 As Short = 22
    ''' <summary>
    ''' CH_PLAN_J1 to J4 are 64 plus BIT_00, BIT_01, BIT_02 and BIT_03 (65, 66, 68, 72), so each one
    ''' differs from 64 in a single bit.
    ''' </summary>
    Public Const CH_PLAN_J1 As Short = 65
    Public Const CH_PLAN_J2 As Short = 66
    Public Const CH_PLAN_J3 As Short = 68
    Public Const CH_PLAN_J4 As Short = 72
    ''' <summary>
    ''' CH_PLAN_JB, SIMUKE_CODE_JB and E_R1J_BAND_CODE.WH all share the value 3. CH_PLAN_JAB (6)
    ''' sits at LDCode_Table(0, 3), and row 3 of Loc1_DBCode_Table holds J1 to J4 and JB.
    ''' </summary>
    Public Const CH_PLAN_JB As Short = 3
    Public Const CH_PLAN_JAB As Short = 6
    Public Const SIMUKE_CODE_JB As Short = 3
    Public Const SIMUKE_CODE_J34B As Short = 92
    Public Const CH_PLAN_WL As Short = 101
    Public Const CH_PLAN_J1316 As Short = 97
    Public Const CH_PLAN_J1720 As Short = 98
    Public Const CH_PLAN_J2124 As Short = 99
    Public Const CH_PLAN_WM As Short = 105
    Public Const CH_PLAN_J2932 As Short = 102
    Public Const CH_PLAN_J3336 As Short = 103
    Public Const CH_PLAN_J3740 As Short = 104
    Public Const CH_PLAN_WH As Short = 110
    Public Const CH_PLAN_J4144 As Short = 106
    Public Const CH_PLAN_J4548 As Short = 107
    Public Const CH_PLAN_J4952 As Short = 108
    Public Const CH_PLAN_J53 As Short = 109
    Public Const CH_PLAN_1_2G As Short = 114
    Public Const CH_PLAN_1_2L As Short = 111
    Public Const CH_PLAN_1_2M As Short = 112
    Public Const CH_PLAN_1_2H As Short = 113
    Public Const CH_PLAN_WL_WM_WH As Short = 115
    Public Const CH_PLAN_WH_B_1_2G As Short = 116
    Public Const CH_PLAN_CN2935 As Short = 132
    Public Const CH_PLAN_CN29 As Short = 129
    Public Const CH_PLAN_CN32 As Short = 130
    Public Const CH_PLAN_CN35 As Short = 131
    ''' <summary>
    ''' The STR_ names are the strings of LD_Table. Each LD_Table cell lines up with the CH_PLAN_
    ''' code of the same name in LDCode_Table; for example, "WL" is at (0, 0) and LDCode_Table(0, 0)
    ''' is 101 = CH_PLAN_WL.
    ''' </summary>
    Public Const STR_CE3338 As String = "CE3338"
    Public Const STR_CE33 As String = "CE33"
    Public Const STR_CE36 As String = "CE36"
    Public Const STR_CE38 As String = "CE38"
    Public Const STR_CE4248 As String = "CE4248"
    Public Const STR_CE42 As String = "CE42"
    Public Const STR_CE45 As String = "CE45"
    Public Const STR_CE48 As String = "CE48"
    Public Const STR_CE5157 As String = "CE5157"
    Public Const STR_CE51 As String = "CE51"
    Public Const STR_CE54 As String = "CE54"
    Public Const STR_CE57 As String = "CE57"
    Public Const STR_CE6267 As String = "CE6267"
    Public Const STR_CE62 As String = "CE62"
    Public Const STR_CE65 As String = "CE65"
    Public Const STR_CE67 As String = "CE67"
    Public Const STR_U3040 As String = "U3040"
    Public Const STR_U3032 As String = "U3032"
    Public Const STR_U3436 As String = "U3436"
    Public Const STR_U3840 As String = "U3840"
    Public Const STR_U4250 As String = "U4250"
    Public Const STR_U4244 As String = "U4244"
    Public Const STR_U4648 As String = "U4648"
    Public Const STR_U5051 As String = "U5051"
    Public Const STR_U1424 As String = "U1424"
    Public Const STR_U1416 As String = "U1416"
    Public Const STR_U1820 As String = "U1820"
    Public Const STR_U2224 As String = "U2224"
    Public Const STR_JB As String = "JB"
    Public Const STR_JAB As String = "JAB"
    Public Const STR_J1 As String = "J1"
    Public Const STR_J2 As String = "J2"
    Public Const STR_J3 As String = "J3"
    Public Const STR_J4 As String = "J4"
    Public Const STR_J12 As String = "J12"
    Public Const STR_J34 As String = "J34"
    Public Const STR_J34B As String = "J34B"
    Public Const STR_JA As String = "JA"
    Public Const STR_WL As String = "WL"
    Public Const STR_WM As String = "WM"
    Public Const STR_WH As String = "WH"
    Public Const STR_1_2G As String = "1.2G"
    Public Const STR_1_2L As String = "1.2L"
    Public Const STR_1_2M As String = "1.2M"
    Public Const STR_1_2H As String = "1.2H"
    Public Const STR_CN2935 As String = "CN2935"
    Public Const STR_WL_WM_WH As String = "WL/WM/WH"
    Public Const STR_WH_B_1_2G As String = "WH/B/1.2G"
    ''' <summary>
    ''' The ENABLED_ codes are Bytes, the same type as the enabled fields of T_COM_USB and
    ''' T_COM_ETHER.
    ''' </summary>
    Public Const ENABLED_NONE As Byte = 0
    Public Const ENABLED_ERASE As Byte = 1
    Public Const ENABLED_ERASE_AND_WRITE As Byte = 2
    Public Const SRC_HEADER_SIZE As UShort = 256

    ''' <summary>
    ''' IniFileItem holds all 22 key names in the same order as the fields of T_INI_FILE, from
    ''' location at position 0 to customCHList at position 21.
    ''' </summary>
    Public IniFileItem() As String = {STR_INI_LOC, STR_INI_LOCDISP, STR_INI_LOC1SRC1, STR_INI_LOC1SRC2, STR_INI_LOC1SRC3, STR_INI_LOC1SRC4, STR_INI_LOC1SRC5, STR_INI_LOC2SRC1, STR_INI_LOC2SRC2, STR_INI_LOC2SRC3, STR_INI_LOC3SRC1, STR_INI_LOC3SRC2, STR_INI_LOC3SRC3, STR_INI_LOC3SRC4, STR_INI_LOC4SRC1, STR_INI_BASIC_GUARD_BAND, STR_INI_GUARD_BAND_STEP, STR_INI_GUARD_BAND_STEP_NUM, STR_INI_ADD_RECEIVER_NUM, STR_INI_ADD_RECEIVER_KIND, STR_INI_CUSTOM_CH_LIST_NUM, STR_INI_CUSTOM_CH_LIST}
    ''' <summary>
    ''' JBD_Table cycles the letters F, D, B, E, C and A through the digits 1 to 5, giving six
    ''' entries per digit and 30 in all. JBA_Table also holds 30 two-digit strings, none of them
    ''' repeated.
    ''' </summary>
    Public JBD_Table() As String = {"F1", "D1", "B1", "E1", "C1", "A1", "F2", "D2", "B2", "E2", "C2", "A2", "F3", "D3", "B3", "E3", "C3", "A3", "F4", "D4", "B4", "E4", "C4", "A4", "F5", "D5", "B5", "E5", "C5", "A5"}
    Public JBA_Table() As String = {"11", "21", "12", "22", "31", "41", "32", "23", "13", "61", "33", "42", "51", "14", "24", "43", "52", "34", "53", "25", "35", "54", "26", "15", "44", "36", "45", "16", "55", "46"}
    Public CHNameCharTable() As Byte = {0, 66, 66, 30, 34, 38, 42, 46, 50, 62, 67, 0, 1, 8, 14, 18, 22, 26, 49, 50, 51, 52, 49, 50, 51, 21, 24, 27, 33, 36, 38, 42, 45, 48, 51, 54, 57, 0, 29, 32, 35, 0, 0, 0}
    ''' <summary>
    ''' LD_Table has four location rows and five slot columns (E_DEST). Each row is padded with ""
    ''' after LDNum_Table's count; for example, row 1 holds three names and then two blanks.
    ''' </summary>
    Public LD_Table(,) As String = {{STR_WL, STR_WM, STR_WH, STR_JAB, STR_1_2G},
                                    {STR_U1424, STR_U3040, STR_U4250, "", ""},
                                    {STR_CE3338, STR_CE4248, STR_CE5157, STR_CE6267, ""},
                                    {STR_CN2935, "", "", "", ""}}
    ''' <summary>
    ''' LDCode_Table matches LD_Table cell for cell and holds 255 wherever LD_Table has an empty
    ''' string. 255 is the largest Byte and is not the value of any CH_PLAN_ constant here.
    ''' </summary>
    Public LDCode_Table(,) As Byte = {{101, 105, 110, 6, 114},
                                      {29, 23, 24, 255, 255},
                                      {44, 40, 48, 36, 255},
                                      {132, 255, 255, 255, 255}}
    ''' <summary>
    ''' Row r of Loc1_DBCode_Table lists the part codes of the plan at LDCode_Table(0, r). Row 0,
    ''' under WL (101), holds J1316, J1720 and J2124 (97 to 99). Row 4, under 1.2G (114), holds
    ''' 1.2L, 1.2M and 1.2H (111 to 113). 255 fills the remaining cells.
    ''' </summary>
    Public Loc1_DBCode_Table(,) As Byte = {{97, 98, 99, 255, 255},
                                           {102, 103, 104, 255, 255},
                                           {106, 107, 108, 109, 255},
                                           {65, 66, 68, 72, 3},
                                           {111, 112, 113, 255, 255}}
    ''' <summary>
    ''' Rows 0 to 2 follow U1424, U3040 and U4250 from LDCode_Table row 1. Rows 3 and 4 are all 255,
    ''' which matches the three plans of that location.
    ''' </summary>
    Public Loc2_DBCode_Table(,) As Byte = {{25, 26, 27, 255, 255},
                                           {17, 18, 19, 255, 255},
                                           {20, 21, 22, 255, 255},
                                           {255, 255, 255, 255, 255},
                                           {255, 255, 255, 255, 255}}
    ''' <summary>
    ''' Rows 0 to 3 follow CE3338, CE4248, CE5157 and CE6267. Row 3 holds only CE62 and CE67 (33 and
    ''' 35).
    ''' </summary>
    Public Loc3_DBCode_Table(,) As Byte = {{41, 42, 43, 255, 255},
                                           {37, 38, 39, 255, 255},
                                           {45, 46, 47, 255, 255},
                                           {33, 35, 255, 255, 255},
                                           {255, 255, 255, 255, 255}}
    ''' <summary>
    ''' Only row 0 is filled here: CN29, CN32 and CN35 (129 to 131), the parts of CN2935 (132).
    ''' </summary>
    Public Loc4_DBCode_Table(,) As Byte = {{129, 130, 131, 255, 255},
                                           {255, 255, 255, 255, 255},
                                           {255, 255, 255, 255, 255},
                                           {255, 255, 255, 255, 255},
                                           {255, 255, 255, 255, 255}}
    ''' <summary>
    ''' LDNum_Table(r) is the number of non-empty cells in LD_Table row r (5, 3, 4, 1).
    ''' LDNum_TreeView_Table differs from it only in row 0, where it holds 7 instead of 5.
    ''' </summary>
    Public LDNum_Table() As Byte = {5, 3, 4, 1}
    Public LDNum_TreeView_Table() As Byte = {7, 3, 4, 1}
    ''' <summary>
    ''' Both tables have one entry per location row, in the same four-row order as LD_Table.
    ''' </summary>
    Public Loc_CHPlanKind_Table() As Byte = {10, 6, 8, 1}
    Public Loc_CHPlanKind_V1_Table() As Byte = {2, 3, 4, 0}

    ''' <summary>
    ''' BIT_nn equals 2 raised to the power nn. Bits 0 to 7 are typed as Byte and bits 8 to 15 as
    ''' UShort, so only the first eight fit a Byte mask.
    ''' </summary>
    Public Const BIT_00 As Byte = 1
    Public Const BIT_01 As Byte = 2
    Public Const BIT_02 As Byte = 4
    Public Const BIT_03 As Byte = 8
    Public Const BIT_04 As Byte = 16
    Public Const BIT_05 As Byte = 32
    Public Const BIT_06 As Byte = 64
    Public Const BIT_07 As Byte = 128
    Public Const BIT_08 As UShort = 256
    Public Const BIT_09 As UShort = 512
    Public Const BIT_10 As UShort = 1024
    Public Const BIT_11 As UShort = 2048
    Public Const BIT_12 As UShort = 4096
    Public Const BIT_13 As UShort = 8192
    Public Const BIT_14 As UShort = 16384
    Public Const BIT_15 As UShort = 32768

    ''' <summary>
    ''' These arrays hold the BIT_ values in index order, so bit i of a value can be tested in a
    ''' loop with (value And Bit16Value(i)) &lt;&gt; 0. For example, 5 And Bit16Value(2) gives 4, so
    ''' the test is true, while 5 And Bit16Value(1) gives 0.
    ''' </summary>
    Public Bit16Value() As UShort = {1, 2, 4, 8, 16, 32, 64, 128, 256, 512, 1024, 2048, 4096, 8192, 16384, 32768}
    Public Bit8Value() As Byte = {1, 2, 4, 8, 16, 32, 64, 128}

    ''' <summary>
    ''' IniFileData and tMyInfo are structure fields of the module, so a call such as
    ''' tMyInfo.Initialize() changes the field in place. Copying either one into a local variable
    ''' and initialising the copy leaves the module field unchanged.
    ''' </summary>
    Public IniFileData As T_INI_FILE
    Public tMyInfo As T_MYINFO
    ''' <summary>
    ''' Each event field holds codes from its own EVT_ family. RegionSettingEvent and ResultEvent
    ''' start at 0, which is that family's none value (EVT_REGION_SETTING_NONE, EVT_RESULT_NONE).
    ''' </summary>
    Public ProgressEvent As Integer = EVT_PROGRESS_NONE
    Public RegionSettingEvent As Integer = 0
    Public RegionSettingSubEvent As Integer = 0
    Public CustomSettingEvent As Integer = EVT_CUSTOM_SETTING_NONE
    Public CustomSettingManyBandBlockEvent As Integer = 0
    Public ResultEvent As Integer = 0
    Public PreConfirmEvent As Integer = EVT_PRECONFIRM_NONE
    ''' <summary>
    ''' SettingCustomGP_DispState takes the STS_DISP_CG_ codes 0 to 2, which
    ''' SettingCustomGP_Disp_state_Enum also names. CustomGP_DispState takes the
    ''' STS_DISP_CG_SETTING_ codes 0 to 4. Both start at 0.
    ''' </summary>
    Public SettingCustomGP_DispState As Integer = STS_DISP_CG_INIT
    Public CustomGP_DispState As Integer = STS_DISP_CG_SETTING_INIT
    Public CustomGPManyBandBlock_DispState As Integer = 0
    ''' <summary>
    ''' RxBuffer(300) declares 301 bytes, indices 0 to 300. RxReceivedIndex and ReadRequestByteCount
    ''' are shared integers that start at 0.
    ''' </summary>
    Public RxBuffer(300) As Byte
    Public RxReceivedIndex As Integer
    Public ReadRequestByteCount As Integer
    ''' <summary>
    ''' These three arrays start as Nothing. Each T_EEPROM_DATA element needs its own Initialize
    ''' before data is indexed, and each T_ARY_EEPROM element needs its tEepRom array sized.
    ''' </summary>
    Public EepromData_Erase() As T_EEPROM_DATA
    Public EepromData_Read() As T_EEPROM_DATA
    Public tAryEepRom() As T_ARY_EEPROM

    ''' <summary>
    ''' InitData resets the counts to 0 but does not resize or clear addReceiverKind or
    ''' customCHList, so those keep whatever arrays they already held.
    ''' </summary>
    Public Structure T_INI_FILE
        Dim location As Byte
        Dim selLocDisp As Byte
        Dim loc1src1 As String
        Dim loc1src2 As String
        Dim loc1src3 As String
        Dim loc1src4 As String
        Dim loc1src5 As String
        Dim loc2src1 As String
        Dim loc2src2 As String
        Dim loc2src3 As String
        Dim loc3src1 As String
        Dim loc3src2 As String
        Dim loc3src3 As String
        Dim loc3src4 As String
        Dim loc4src1 As String
        Dim basicGuardBand As Integer
        Dim guardBandStep As Integer
        Dim guardBandStepNum As Integer
        Dim addReceiverNum As Integer
        Dim addReceiverKind() As String
        Dim customCHListNum As Integer
        Dim customCHList() As String
        ''' <summary>
        ''' 255 fits the Byte fields location and selLocDisp and lies outside both of their valid
        ''' ranges. The guard-band Integers get the same 255, the source names become empty strings,
        ''' and addReceiverNum and customCHListNum go to 0.
        ''' </summary>
        Public Sub InitData()
            location = 255
            selLocDisp = 255
            loc1src1 = ""
            loc1src2 = ""
            loc1src3 = ""
            loc1src4 = ""
            loc1src5 = ""
            loc2src1 = ""
            loc2src2 = ""
            loc2src3 = ""
            loc3src1 = ""
            loc3src2 = ""
            loc3src3 = ""
            loc3src4 = ""
            loc4src1 = ""
            basicGuardBand = 255
            guardBandStep = 255
            guardBandStepNum = 255
            addReceiverNum = 0
            customCHListNum = 0
        End Sub
    End Structure

    Public Structure T_UPDATE_CUSTOM_GP_CH
        Dim gpEnabled As Byte
        Dim bandCode As Byte
        Dim usFreq() As UShort
        ''' <summary>
        ''' ReDim with customChNum - 1 as the upper bound gives exactly customChNum elements: 24
        ''' gives indices 0 to 23, and 0 gives an empty array. Any earlier contents are discarded
        ''' because Preserve is not used.
        ''' </summary>
        Public Sub Initialize(ByVal customChNum As Integer)
            ReDim usFreq(customChNum - 1)
        End Sub
    End Structure

    Public Structure T_UPDATE_DATA
        Dim customFlag As Byte
        Dim customName As String
        Dim location As Byte
        Dim destCode As Byte
        Dim customType As Byte
        Dim tvBandNum As Byte
        Dim maxCustomGPNum As Byte
        Dim maxCustomCHNum As Byte
        Dim tCS_TVBand() As T_UPDATE_CUSTOM_TV_BAND
        Dim tCS_GPCH() As T_UPDATE_CUSTOM_GP_CH
        ''' <summary>
        ''' Initialize allocates the 12 group entries but not their usFreq arrays, and it leaves
        ''' tCS_TVBand as it was. Each tCS_GPCH(i).Initialize still has to be called on the array
        ''' element itself.
        ''' </summary>
        Public Sub Initialize()
            ReDim tCS_GPCH(CUSTOM_GP_NUM - 1)
        End Sub
    End Structure

    Public Structure T_EEPROM_DATA
        Dim PageStartAddress As Integer
        Dim data() As Short
        ''' <summary>
        ''' Every one of the 32 entries is set to 255 (&amp;HFF). Because data is Short, 255 is
        ''' stored as a positive number.
        ''' </summary>
        Public Sub Initialize()
            ReDim data(EEPROM_PAGE_SIZE - 1)
            Dim i As Integer
            For i = 0 To UBound(data)
                data(i) = 255
            Next
        End Sub
    End Structure

    Public Structure T_CG
        Dim bandIndex As Integer
        Dim freqNum As Integer
        Dim intFreq() As Integer
        Dim strFreq() As String
        Dim dgvFreqIndex() As Integer
        ''' <summary>
        ''' intFreq, strFreq and dgvFreqIndex are sized together to 24 elements, so one index walks
        ''' all three arrays. Initialize does not change bandIndex or freqNum.
        ''' </summary>
        Public Sub Initialize()
            ReDim intFreq(MAX_CUSTOM_CH_NUM - 1)
            ReDim strFreq(MAX_CUSTOM_CH_NUM - 1)
            ReDim dgvFreqIndex(MAX_CUSTOM_CH_NUM - 1)
        End Sub
    End Structure
    Public Structure T_CUSTOM_SETTING
        Dim CG_selectedIndex As Integer
        Dim tCG() As T_CG
        ''' <summary>
        ''' Only the array of 12 T_CG entries is created here; the entries' own arrays stay Nothing
        ''' until each T_CG.Initialize runs, which T_MYINFO.Initialize does.
        ''' </summary>
        Public Sub Initialize()
            ReDim tCG(CUSTOM_GP_NUM - 1)

        End Sub
    End Structure
    Public Structure T_SETING_CUSTOM_GROUP
        Dim CG_selectedIndex As Integer
        Dim bandIndex As Integer
        Dim tmpBandIndex As Integer
        Dim strFreq() As String
        Dim frqNum As Integer
        ''' <summary>
        ''' Only strFreq is sized (24 entries); the index and count fields keep their values.
        ''' </summary>
        Public Sub Initialize()
            ReDim strFreq(MAX_CUSTOM_CH_NUM - 1)
        End Sub

    End Structure
    Public Structure T_MYINFO
        Dim tDest() As T_DEST
        Dim tModelSetting As T_MODEL_SETTING
        Dim tCustomSetting As T_CUSTOM_SETTING
        Dim tTopSetting As T_TOP
        Dim tUiInfo As T_UI_INFO
        Dim tSettingCustomGroup As T_SETING_CUSTOM_GROUP
        Dim tComUSB() As T_COM_USB
        Dim tComEther() As T_COM_ETHER
        Dim tModelProperty As T_MODEL_PROPERTY
        Dim customGpNumForJ34B As Integer
        Dim eeprom_v1() As T_EEPROM_V1_INFO
        ''' <summary>
        ''' Initialize does not allocate tDest, tComUSB, tComEther or eeprom_v1; those arrays stay
        ''' as they were.
        ''' </summary>
        Public Sub Initialize()
            Dim j As Integer
            Dim sliderNumForOneLine As Integer = 2
            ' Integer division: 17 \ 2 = 8, and the remainder of 1 is dropped.
            customGpNumForJ34B = ((17) \ sliderNumForOneLine)
            tCustomSetting.Initialize()
            ' tCustomSetting.Initialize has to run before this loop, because UBound of an
            ' unallocated tCG throws. Each tCG(j).Initialize acts on the array element in place,
            ' because an array element is a variable and not a copy.
            For j = 0 To UBound(tCustomSetting.tCG)

                tCustomSetting.tCG(j).Initialize()
            Next
            tSettingCustomGroup.Initialize()

        End Sub
    End Structure

    ''' <summary>
    ''' The 44 members are numbered 1 to 44 without gaps, and there is no 0 member, so a default
    ''' value of this type matches no name.
    ''' </summary>
    Public Enum E_CH_NAME_TYPE As Integer
        JBD = 1
        JBA = 2
        U30 = 3
        U34 = 4
        U38 = 5
        U42 = 6
        U46 = 7
        U50 = 8
        CE62 = 9
        CE67 = 10
        CE25K = 11
        UK_AL = 12
        UK_AH = 13
        U14 = 14
        U18 = 15
        U22 = 16
        U26 = 17
        J_FPU1 = 18
        J_FPU2 = 19
        J_FPU3 = 20
        J_FPU4 = 21
        J_LINAER_A1 = 22
        J_LINAER_A2 = 23
        J_LINAER_A3 = 24
        CE21 = 25
        CE24 = 26
        CE27 = 27
        CE33 = 28
        CE36 = 29
        CE38 = 30
        CE42 = 31
        CE45 = 32
        CE48 = 33
        CE51 = 34
        CE54 = 35
        CE57 = 36
        U25K = 37
        CN29 = 38
        CN32 = 39
        CN35 = 40
        CN25K = 41
        JW25K = 42
        JH25K = 43
        CUSTOM = 44
    End Enum

    ''' <summary>
    ''' OK is 0, so an E_DEST_CHECK that was never assigned reads as OK.
    ''' </summary>
    Public Enum E_DEST_CHECK As Integer
        OK = 0
        ERR_DEST_UNMATCH = 1
        ERR_COMM_ERROR = 2
    End Enum

    Public Enum E_DISP_CG_CTRL_INDEX As Integer
        RADIO_1 = 0
        RADIO_2 = 1
        RADIO_3 = 2
        RADIO_4 = 3
        RADIO_5 = 4
    End Enum

    ''' <summary>
    ''' BTN_READn and BTN_PROPERTYn share the values 0 to 4, so a value cannot show which of the two
    ''' button sets it came from, and Enum.ToString may return either name.
    ''' </summary>
    Public Enum E_DISP_TOP_CTRL_INDEX As Integer
        BTN_READ1 = 0
        BTN_READ2 = 1
        BTN_READ3 = 2
        BTN_READ4 = 3
        BTN_READ5 = 4
        BTN_PROPERTY1 = 0
        BTN_PROPERTY2 = 1
        BTN_PROPERTY3 = 2
        BTN_PROPERTY4 = 3
        BTN_PROPERTY5 = 4
    End Enum

    ''' <summary>
    ''' The informational codes run from 1 to 8. Every ERR_ code (128 to 142) has BIT_07 set, and
    ''' the DEBUG codes are 254 and 255.
    ''' </summary>
    Public Enum E_MSG_INDEX As Integer
        VERSION = 1
        REGION_SETTING = 2
        CG_CHANGE_BAND = 3
        CG_UPDATE = 4
        OK_ERASE = 5
        OK_WRITE = 6
        OK_READ_CUSTOM_NONE = 7
        CONFIRM_SAVE = 8
        ERR_INI_FILE = 128
        ERR_SRC1 = 129
        ERR_SRC2 = 130
        ERR_SRC3 = 131
        ERR_SRC4 = 132
        ERR_CRITICAL = 133
        ERR_OPEN_NOT_CUSTOMIZED_FILE = 134
        ERR_READ = 135
        ERR_IPADDRESS_INPUT = 136
        ERR_IPADDRESS_CONFLICT = 137
        ERR_DWR_NOT_DETECT = 138
        ERR_NOT_SAVE_FILE1 = 139
        ERR_NOT_SAVE_FILE2 = 140
        ERR_NOT_SAVE_FILE3 = 141
        ERR_NOT_CHANGE_SETTING = 142
        DEBUG2 = 254
        DEBUG = 255
    End Enum

    ''' <summary>
    ''' Several names share a value: OK and SUCCESS are 0; ERR1, NG and ERR_WRITE are 1; ERR2 and
    ''' ERR_RESET are 2; ERR3 and ERR_CON_CHECK are 3; ERR4 and ERR_DEST_UNMATCH are 4. A Select
    ''' Case over these names cannot tell the aliases apart.
    ''' </summary>
    Public Enum E_RESULT As Integer
        OK = 0
        ERR1 = 1
        ERR2 = 2
        ERR3 = 3
        ERR4 = 4
        ERR_CRITICAL = 5
        OK_CUSTOM_NONE = 6
        ''' <summary>
        ''' Write and read results share the ERR1..ERR4 codes: Form_Result shows message i for code i+1.
        ''' </summary>
        SUCCESS = 0
        NG = 1
        ERR_WRITE = 1
        ERR_RESET = 2
        ERR_CON_CHECK = 3
        ERR_DEST_UNMATCH = 4
    End Enum

    ''' <summary>
    ''' Read_Job stores E_RESULT values; these are the same codes as the progress dialog reads them.
    ''' </summary>
    Public Enum E_READ_RET As Integer
        OK_READ = E_RESULT.OK
        NG_READ_TIMEOUT = E_RESULT.ERR1
        NG_READ_WRONG_DATA = E_RESULT.ERR2
        NG_CLOSE_PORT = E_RESULT.ERR3
        NG_READ_OTHER = E_RESULT.ERR4
        OK_READ_CUSTOM_NONE = E_RESULT.OK_CUSTOM_NONE
    End Enum

    ''' <summary>
    ''' Erase results: codes 1 to 3 are the erase messages of Form_Result.
    ''' </summary>
    Public Enum RESULT_INFO As Integer
        OK = 0
        ERR_WRITE_EEPROM = 1
        ERR_RESET = 2
        ''' <summary>
        ''' ERR_DEST_UNMATCH is 3 here, 4 in E_RESULT and 1 in E_DEST_CHECK, so this name has to be
        ''' qualified with its enum.
        ''' </summary>
        ERR_DEST_UNMATCH = 3
    End Enum

    ''' <summary>
    ''' E_CHK_RET.NG, E_RESULT_INDEX.RESULT_NO_GOOD and E_ADD_NEW_DEVICE_RET.ERR are all 1. ERR is
    ''' defined from RESULT_NO_GOOD, so it changes if that value changes.
    ''' </summary>
    Public Enum E_CHK_RET As Integer
        NG = 1
    End Enum

    Public Enum E_RESULT_INDEX As Integer
        RESULT_NO_GOOD = 1
    End Enum

    Public Enum E_ADD_NEW_DEVICE_RET As Integer
        ERR = E_RESULT_INDEX.RESULT_NO_GOOD
    End Enum

    ''' <summary>
    ''' ADD_NEW_DEVICE is EVT_PROGRESS_ADD_NEW_DEVICE (6), and in E_CONFIRM_EVENT NONE is 0 and
    ''' BREAK is EVT_PRECONFIRM_NO (2). These names compare directly with ProgressEvent and
    ''' PreConfirmEvent values.
    ''' </summary>
    Public Enum E_PROGRESS_EVENT As Integer
        ADD_NEW_DEVICE = EVT_PROGRESS_ADD_NEW_DEVICE
    End Enum

    Public Enum E_CONFIRM_EVENT As Integer
        NONE = EVT_PRECONFIRM_NONE
        BREAK = EVT_PRECONFIRM_NO
    End Enum

    ''' <summary>
    ''' Both sets of names are the Location of the INI file (DATA_LOCATION_ codes).
    ''' </summary>
    Public Enum E_LOCATION As Byte
        JAPAN = DATA_LOCATION_JAPAN
        USA = DATA_LOCATION_US
        EUROPE = DATA_LOCATION_EUROPE
        CHINA = DATA_LOCATION_CHINA
        TWN_4LD = DATA_LOCATION_JAPAN
        KOR_2LD = DATA_LOCATION_US
        CHN_3LD = DATA_LOCATION_EUROPE
        EUR_1LD = DATA_LOCATION_CHINA
    End Enum

    ''' <summary>
    ''' E_GMC_OR_GSC and LOCATION_INDEX reuse the DATA_LOCATION_ codes 1 to 4 under other names, and
    ''' neither has a 0 member.
    ''' </summary>
    Public Enum E_GMC_OR_GSC As Byte
        GSC_TAIWAN = DATA_LOCATION_JAPAN
        GMC = DATA_LOCATION_US
        GSC_CN = DATA_LOCATION_EUROPE
        GSC_US_LA = DATA_LOCATION_CHINA
    End Enum

    Public Enum LOCATION_INDEX As Integer
        COM_EAST = DATA_LOCATION_JAPAN
        COM_WEST = DATA_LOCATION_US
        COM_KIDOU = DATA_LOCATION_EUROPE
        COM_NOT_DEFINE = DATA_LOCATION_CHINA
    End Enum

    ''' <summary>
    ''' IniFileData.location values as the custom-group dialog names them.
    ''' </summary>
    Public Enum E_DST_LOCATION As Integer
        IMPORT = DATA_LOCATION_JAPAN
        JPN = DATA_LOCATION_US
        ASIA = DATA_LOCATION_EUROPE
        IC = DATA_LOCATION_CHINA
    End Enum

    ''' <summary>
    ''' Destination (slot) index, the column of LD_Table.
    ''' </summary>
    Public Enum E_DEST As Integer
        DEST1 = 0
        DEST2 = 1
        DEST3 = 2
        DEST4 = 3
        DEST5 = 4
    End Enum

    ''' <summary>
    ''' E_DST covers 0 to 4, the same range as the five E_DEST slots.
    ''' </summary>
    Public Enum E_DST As Integer
        LS500 = 0
        LS400 = 1
        LS500A = 2
        LS700 = 3
        LS900 = 4
    End Enum

    ''' <summary>
    ''' BAND1 to BAND5 equal RADIO_1 to RADIO_5, that is 0 to 4.
    ''' </summary>
    Public Enum E_BAND As Integer
        BAND1 = E_DISP_CG_CTRL_INDEX.RADIO_1
        BAND2 = E_DISP_CG_CTRL_INDEX.RADIO_2
        BAND3 = E_DISP_CG_CTRL_INDEX.RADIO_3
        BAND4 = E_DISP_CG_CTRL_INDEX.RADIO_4
        BAND5 = E_DISP_CG_CTRL_INDEX.RADIO_5
    End Enum

    ''' <summary>
    ''' Ethernet destination codes (the LDCode_Table values of locations 2 to 4).
    ''' </summary>
    Public Enum E_DIR_MODULE As Integer
        WL_SIMU = 29
        WM_SIMU = 23
        WH_SIMU = 24
        WL_CE = 44
        WM_CE = 40
        WH_CE = 48
        JAB_CE = 36
        WL_CHASER = 132
    End Enum

    Public Enum E_R1J_BAND_CODE As Integer
        WH = CH_PLAN_JB
    End Enum

    ''' <summary>
    ''' SubMsg returns the answer of an OK/Cancel box: OK = 1, Cancel = 2.
    ''' </summary>
    Public Enum E_MSG_SELECTION As Integer
        SELECTION_YES = MsgBoxResult.Ok
        SELECTION_NO = MsgBoxResult.Cancel
    End Enum

    ''' <summary>
    ''' These two names hold the same values as E_MSG_SELECTION: MsgBoxResult.Ok (1) and
    ''' MsgBoxResult.Cancel (2).
    ''' </summary>
    Public Enum E_MSG_BTN As Integer
        E_MSG_BTN_YES = MsgBoxResult.Ok
        E_MSG_BTN_NO = MsgBoxResult.Cancel
    End Enum

    ''' <summary>
    ''' The three names map to STS_DISP_CG_INIT, IDLE and RADIO_CANCEL (0 to 2). E_DISP_STS reuses
    ''' only the first two, as OFF = 0 and ON = 1.
    ''' </summary>
    Public Enum SettingCustomGP_Disp_state_Enum As Integer
        E_STATE_SETTING_INVALID = STS_DISP_CG_INIT
        E_STATE_SETTING_READY = STS_DISP_CG_IDLE
        E_STATE_SETTING_IGNORE_1CH = STS_DISP_CG_RADIO_CANCEL
    End Enum

    Public Enum E_DISP_STS As Integer
        E_DISP_STS_OFF = SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_INVALID
        E_DISP_STS_ON = SettingCustomGP_Disp_state_Enum.E_STATE_SETTING_READY
    End Enum

    ''' <summary>
    ''' The resource number of a plan kind: the TYPE_ codes, which Read_Resource and getEepType take.
    ''' </summary>
    Public Enum E_EEPTYPE As Byte
        ''' <summary>
        ''' The member names skip some numbers (03, 11 to 16 and 30), and their values are the TYPE_
        ''' codes; for example, E_TYPE17 = TYPE_WL_V2 = 129. TYPE_WL_V1, WM_V1, WH_V1, JAB_V1,
        ''' 1_2G_V1 and CN2935_V1 have no member.
        ''' </summary>
        E_TYPE01 = TYPE_JB_V1
        E_TYPE02 = TYPE_J34B_V1
        E_TYPE04 = TYPE_U1424_V1
        E_TYPE05 = TYPE_U3040_V1
        E_TYPE06 = TYPE_U4250_V1
        E_TYPE07 = TYPE_CE3338_V1
        E_TYPE08 = TYPE_CE4248_V1
        E_TYPE09 = TYPE_CE5157_V1
        E_TYPE10 = TYPE_CE6267_V1
        E_TYPE17 = TYPE_WL_V2
        E_TYPE18 = TYPE_WM_V2
        E_TYPE19 = TYPE_WH_V2
        E_TYPE20 = TYPE_JAB_V2
        E_TYPE21 = TYPE_JB_V2
        E_TYPE22 = TYPE_1_2G_V2
        E_TYPE23 = TYPE_U1424_V2
        E_TYPE24 = TYPE_U3040_V2
        E_TYPE25 = TYPE_U4250_V2
        E_TYPE26 = TYPE_CE3338_V2
        E_TYPE27 = TYPE_CE4248_V2
        E_TYPE28 = TYPE_CE5157_V2
        E_TYPE29 = TYPE_CE6267_V2
        E_TYPE31 = TYPE_WL_WM_WH_V3
        E_TYPE32 = TYPE_WH_JB_1_2G_V3
        E_TYPE33 = TYPE_CN2935_V2
    End Enum

    ''' <summary>
    ''' The upper bound of an EEPROM image (page count less one).
    ''' </summary>
    Public Enum E_EEPSIZE As Integer
        ''' <summary>
        ''' SIZE1K is 111, SIZE2K is 239 and SIZE4K is 975, so For i = 0 To SIZE2K visits 240 pages.
        ''' </summary>
        SIZE_NONE = 0
        SIZE1K = V1_TX_EEPROM_WRITE_SIZE - 1
        SIZE2K = V2_TX_EEPROM_WRITE_SIZE - 1
        SIZE4K = V3_TX_EEPROM_WRITE_SIZE - 1
    End Enum

    Public Enum E_TF_FLAG As Integer
        _FALSE = 0
        _TRUE = 1
        ''' <summary>
        ''' &amp;HFFFF without a type suffix is an Integer literal, so _INVALID is 65535, not -1.
        ''' </summary>
        _INVALID = &HFFFF
    End Enum

    Public Enum E_TF_ENABLE As Integer
        ENABLE = 1
    End Enum

    ''' <summary>
    ''' The positions run from 0 to 7. DISP_FLAG, TV_CHANNEL_NAME, START_FREQ and END_FREQ carry the
    ''' names of T_TV_CH's dispFlag, name, startFreq and endFreq.
    ''' </summary>
    Public Enum E_TV_FILE_INDEX As Integer
        LOCATION_CODE = 0
        SIMUKE_CODE = 1
        SIMUKE_INDEX = 2
        USE_INDEX = 3
        DISP_FLAG = 4
        TV_CHANNEL_NAME = 5
        START_FREQ = 6
        END_FREQ = 7
    End Enum

    ''' <summary>
    ''' tAryEepRom is an array of page arrays, and each level is Nothing until it is sized.
    ''' </summary>
    Public Structure T_ARY_EEPROM
        Dim tEepRom() As T_EEPROM_DATA
    End Structure

    ''' <summary>
    ''' intFreq and strFreq are two separate arrays. The UShort values are limited to 0 to 65535.
    ''' </summary>
    Public Structure T_BAND_ALL_FREQ
        Dim intFreq() As UShort
        Dim strFreq() As String
    End Structure

    ''' <summary>
    ''' code is a Byte, the same type as the LDCode_Table values. tGp stays Nothing until it is
    ''' sized, and gpNum is stored apart from it.
    ''' </summary>
    Public Structure T_BAND_GP_CH
        Dim code As Byte
        Dim name As String
        Dim gpNum As Integer
        Dim tGp() As T_GP
        Dim maxCustomGPNum As Integer
    End Structure

    Public Structure T_CH
        Dim name As String
        Dim intFreq As Integer
        Dim strFreq As String
    End Structure

    Public Structure T_COM_ETHER
        Dim comIndex As Integer
        Dim strIP As String
        Dim ipAdr As System.Net.IPAddress
        Dim strModelKind As String
        Dim modelTypeIndex As Mod_Top.E_MODEL_TYPE_INDEX
        Dim destCode As Integer
        Dim strDest As String
        Dim simukeIndex As Mod_Top.E_SIMUKE_INDEX
        Dim useFlg As Boolean
        Dim enabled As Byte
    End Structure

    Public Structure T_COM_USB
        Dim comIndex As Integer
        Dim strCOMName As String
        Dim strModelKind As String
        Dim modelTypeIndex As Mod_Top.E_MODEL_TYPE_INDEX
        Dim destCode As Integer
        Dim strDest As String
        Dim simukeIndex As Mod_Top.E_SIMUKE_INDEX
        Dim useFlg As Boolean
        Dim enabled As Byte
    End Structure

    Public Structure T_DEST
        Dim tTVChannel() As T_TV_CH
        Dim tBandAllFreq() As T_BAND_ALL_FREQ
        Dim tBand_Group_Ch() As T_BAND_GP_CH
        Dim tUpdate As T_UPDATE_DATA
    End Structure

    Public Structure T_EEPROM_V1_INFO
        Dim remainEepPageNum As Integer
        Dim maxGroupNum As Integer
    End Structure

    Public Structure T_GP
        Dim name As String
        Dim tCh() As T_CH
    End Structure

    Public Structure T_MODEL_PROPERTY
        Dim parentIndex As Integer
        Dim childIndex As Integer
        Dim simukeIndex As Mod_Top.E_SIMUKE_INDEX
    End Structure

    Public Structure T_MODEL_SETTING
        Dim selectedIndex As Integer
    End Structure

    Public Structure T_RESULT_INFO
        Dim result As Integer
        Dim device As String
    End Structure

    Public Structure T_SORT
        Dim index As Integer
        Dim type As Mod_Top.E_COMTYPE
    End Structure

    Public Structure T_TOP
        Dim selectedNode As TreeNode
    End Structure

    Public Structure T_TV_CH
        Dim dispFlag As Boolean
        Dim name As String
        Dim startFreq As Integer
        Dim endFreq As Integer
    End Structure

    Public Structure T_UI_INFO
        Dim dgv_band_selectedColumnIndex As Integer
        Dim dgv_band_selectedBandIndex As Integer
        Dim dgv_guardBand_selectedColumnIndex As Integer
        Dim dgv_guardBand_selectedRowIndex As Integer
        Dim dgv_guardBand_selectedGuardBandIndex As Integer
        Dim dgv_customChannel_selectedColumnIndex As Integer
        Dim backUseCheckBox() As Boolean
        Dim backGuardBandL() As Integer
        Dim backGuardBandU() As Integer
        Dim backBandIndex() As Integer
        Dim backAllCustomChannel_ValueChange() As Boolean
    End Structure

    ''' <summary>
    ''' guardBand_L and guardBand_H hold 0 to 255. useFlag is a Byte, while DEF_TV_BAND_USE and
    ''' DEF_TV_BAND_NOT_USE are Booleans.
    ''' </summary>
    Public Structure T_UPDATE_CUSTOM_TV_BAND
        Dim useFlag As Byte
        Dim guardBand_L As Byte
        Dim guardBand_H As Byte
    End Structure

End Module
