''' <summary>
''' The aliases stand where Mono's Enum.ToString (a binary search of the values, the names of one
''' value kept in their order) finds No and Yes, so a value reads "No" or "Yes" as History Setup's
''' stored ticks are counted ("YES").
''' </summary>
Public Enum YES_NO As Byte
    _NO = 0
    NO_ = 0
    NO_Curt = 0
    No = 0
    YES_ = 1
    Yes = 1
    YES_ENABLE = 1
End Enum

''' <summary>
''' Here success is 0, the reverse of Status_Result, where 0 is FAILED.
''' </summary>
Public Enum TrasportDataStatus As Integer
    TrasportData_OK
    TrasportData_FAILED
End Enum

Public Enum Status_Result As Integer
    FAILED
    SECCESS
End Enum

''' <summary>
''' Ver_0 to Ver_71 equal their number; 72 to 79 and 81 to 191 have no name.
''' </summary>
Public Enum TableVersion As Integer
    Ver_0
    Ver_1
    Ver_2
    Ver_3
    Ver_4
    Ver_5
    Ver_6
    Ver_7
    Ver_8
    Ver_9
    Ver_10
    Ver_11
    Ver_12
    Ver_13
    Ver_14
    Ver_15
    Ver_16
    Ver_17
    Ver_18
    Ver_19
    Ver_20
    Ver_21
    Ver_22
    Ver_23
    Ver_24
    Ver_25
    Ver_26
    Ver_27
    Ver_28
    Ver_29
    Ver_30
    Ver_31
    Ver_32
    Ver_33
    Ver_34
    Ver_35
    Ver_36
    Ver_37
    Ver_38
    Ver_39
    Ver_40
    Ver_41
    Ver_42
    Ver_43
    Ver_44
    Ver_45
    Ver_46
    Ver_47
    Ver_48
    Ver_49
    Ver_50
    Ver_51
    Ver_52
    Ver_53
    Ver_54
    Ver_55
    Ver_56
    Ver_57
    Ver_58
    Ver_59
    Ver_60
    Ver_61
    Ver_62
    Ver_63
    Ver_64
    Ver_65
    Ver_66
    Ver_67
    Ver_68
    Ver_69
    Ver_70
    Ver_71
    Ver_80 = 80
    Ver_192 = 192
    CURRENT
    Platinum
    SVL_103
    TABLE_VER0 = Ver_0
    v1 = Ver_1
    Ver1 = Ver_1
    Version1 = Ver_1
    Version_1 = Ver_1
    Type1 = Ver_1
    _1_To_4 = Ver_1
    v2 = Ver_2
    Ver2 = Ver_2
    Version2 = Ver_2
    Version_2 = Ver_2
    V3 = Ver_3
    Ver3 = Ver_3
    Version_3 = Ver_3
    TABLE_VERSION_5 = Ver_5
    V6 = Ver_6
    Ver6 = Ver_6
    TABLE_VERSION_6 = Ver_6
    _6_OR_8 = Ver_6
    VER7 = Ver_7
    _7 = Ver_7
    _67 = Ver_9
    Ver10 = Ver_10
    VER11 = Ver_11
    _11_To_14 = Ver_11
    V13 = Ver_13
    _15_To_17 = Ver_15
    _18_to_19 = Ver_18
    _20_to_21 = Ver_20
    _22_to_23 = Ver_22
    _24_and_up = Ver_24
    Ver300 = 300
End Enum

Public Enum TableInterfaceVersion As Integer
    ''' <summary>
    ''' All are multiples of 64, so they differ only in the top two bits of a byte; Rev_4 equals
    ''' Ver_192.
    ''' </summary>
    Rev_2 = 64
    Rev_3 = 128
    Rev_4 = 192
End Enum

''' <summary>
''' How a dialog form was left; a form that was closed without saving holds 0.
''' </summary>
Public Enum eFormDialogResult
    Save = 1
End Enum
