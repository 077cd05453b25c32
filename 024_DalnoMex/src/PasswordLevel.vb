''' <summary>
''' Byte access levels: OWNER is 0, USER1 to USER5 are 1 to 5, VISITOR is 6, and further names run
''' from 7 to 17.
''' </summary>
Public Enum PasswordLevel As Byte
    OWNER = 0
    USER1
    USER2
    USER3
    USER4
    USER5
    VISITOR
    advance_password
    Force
    LevelF
    NoAccess
    reset_password
    run_password
    service_password
    sms_password
    UnKnown
    User
    Velvono
    ''' <summary>
    ''' Aliases reuse the values 0 to 6; for example, Level3 and IIIrdUserPassord both equal USER3
    ''' (3).
    ''' </summary>
    OwnerPassword = OWNER
    Master = OWNER
    mater_password = OWNER
    IstUserPassord = USER1
    Level1 = USER1
    IIndUserPassord = USER2
    Level2 = USER2
    IIIrdUserPassord = USER3
    Level3 = USER3
    IVthUserPassord = USER4
    Level4 = USER4
    VthUserPassord = USER5
    Level5 = USER5
    visitor_password = VISITOR
End Enum
