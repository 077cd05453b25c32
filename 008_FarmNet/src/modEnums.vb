''' <summary>
''' Enums of the main window and the site.
''' </summary>
Public Module modEnums
    ''' <summary>
    ''' Index into the main window's blink arrays: BlinkOn shows the message, BlinkOff hides it.
    ''' </summary>
    Public Enum BlinkMsgState
        BlinkOn = 0
        BlinkOff = 1
    End Enum

    Public Enum enumUserMessage
        SHOW
        HIDE
    End Enum

    ''' <summary>
    ''' Passed where the logger takes a controller number: NONE is no controller.
    ''' </summary>
    Public Enum ERROR_RETURN_CODES As Byte
        NONE = 0
    End Enum

    ''' <summary>
    ''' The severity and level the internet connection form gives its log lines.
    ''' </summary>
    Public Enum ErrorSeverity As Byte
        Normal = 0
    End Enum

    Public Enum LogLevel
        Normal = 0
    End Enum

    ''' <summary>
    ''' Severity the site, the collect settings and the uploader write in the logger's number field.
    ''' </summary>
    Public Enum enumSeverityLevel As Byte
        Info = 0
        Warning = 1
        Severe = 2
    End Enum

    Public Enum ErrorLevelEnum As Byte
        Info = 0
    End Enum

    Public Enum LoggerSeverity As Byte
        Info = 0
    End Enum

    Public Enum ERROR_CODE As Byte
        COLLECT_CONTROLLER_TABLE_HISTORY_FAILED = 1
    End Enum

    ''' <summary>
    ''' The uploader's log lines belong to no house.
    ''' </summary>
    Public Enum SiteIDType As Byte
        NON_SITE = 0
    End Enum

    ''' <summary>
    ''' Statuses a controller hands to modMain.Table_Status: TABLE_DISPLAYED (300) closes the
    ''' communication message once the table is on screen.
    ''' </summary>
    Public Enum TableGuiState
        TABLE_DISPLAYED = 300
    End Enum
    ''' <summary>
    ''' The Platinum controllers' hot keys (BasePlatinumController): the number the controller knows
    ''' each hot key table by, which the main window's hot key item carries in its Tag.
    ''' </summary>
    Public Enum HotKeysCaptionsIndexes
        TempAndRH = 0
        Curve = 1
        Curtain = 2
        Scales = 3
        Light = 4
        Analog_Output = 5
    End Enum
    ''' <summary>
    ''' The Platinum Pro's hot keys, numbered as cControl_PlatinumPro.CreateRequestedHotKey gives them.
    ''' </summary>
    Public Enum HotKey_E
        TemperatrueAndHumidity = 0
        CurveStatus = 1
        Curtains = 2
        BirdScale = 3
        Light = 4
        AnalogOutput = 5
        WaterAndFeed = 6
        AirStatus = 7
        FeedBin = 8
        StirFan = 9
        ZoneInlet = 10
        FeedScale = 11
        Natural = 12
        EggRoom = 13
        EggCounter = 14
        WaterMeter = 15
    End Enum
    ''' <summary>
    ''' The main screen's alarm status, compared with PlatinumPro.ActiveAlarm's Alarm_Status answers
    ''' and shown through the language keys COMMON_Alarm_Status0 to 2.
    ''' </summary>
    Public Enum MainScreenAlarm As Byte
        ALARM_NORMAL = Alarm_Status.OFF
        ALARM_RESET = Alarm_Status.RESET
        ALARM_ON = Alarm_Status._ON
    End Enum
    ''' <summary>
    ''' Device types of the ping (clsSite.PingToReconnect): a Platinum family house is pinged as
    ''' PLATINUM; a device that answers VISIONARY keeps the house's own controller type; UNDEFINED is
    ''' no answer. PLATINUM and VISIONARY are numbered here, at the top of the ping's one-byte type.
    ''' </summary>
    Public Enum DeviceTypes
        UNDEFINED = 0
        PLATINUM = 254
        VISIONARY = 255
    End Enum

End Module

''' <summary>
''' The communication icons of the status bar: ShowCommStatus's icon number n shows
''' SkinFolder\CommonIcons\NetworkIcon{n}.ico (mfrmMain.UpdateCOMStatus).
''' </summary>
Public NotInheritable Class AppImages
    Public Enum Images
        Empty = 0
        Error_Images = 1
    End Enum
End Class
