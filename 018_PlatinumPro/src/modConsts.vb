' Module-wide delegates, enums, constants and small structures that describe the controller's
' hardware and screens. They cover sensor codes, curtain and egg-room device indexes, history
' columns, relay card data and timer codes. The module keeps no state and has no methods; other
' code picks its values by name. Several enums end with a member whose value equals the count of
' the members before it, so that member can serve as a count: NumberOfSensors, TotalCurtains,
' TotalEggRoomDevices and BROWSER_ITEMS.
Option Explicit On

Imports DalnoMex
Imports System.Windows.Forms

Public Module modConsts
    ''' <summary>
    ''' Takes and returns Object, so one delegate type can wrap a conversion between any types; the
    ''' caller must cast the result.
    ''' </summary>
    Public Delegate Function ValueConvertor(ByVal ValToConvert As Object) As Object

    ''' <summary>
    ''' The columns of the alarm setting grids: the parameter's name, its value, the language key
    ''' of the parameter and the row's number in the parameters list.
    ''' </summary>
    ''' <summary>
    ''' How an alarm setting parameter's value shows: a plain value, a header row, a combo box, a
    ''' time, a temperature or a temperature difference.
    ''' </summary>
    Public Enum eALARM_SET_PARAMETERS_TITLE
        ASP_TITLE_NONE = 0
        ASP_TITLE_HEADER = 1
        ASP_TITLE_COMBO = 2
        ASP_TITLE_TIME = 3
        ASP_TITLE_TEMPERATURE = 4
        ASP_TITLE_DIFF = 5
    End Enum

    ' The program setup's FeedByQuantity: 0 feeds by weight, any other value by quantity.
    Public Enum FeedTypeByQuantity As Byte
        NotByQuantity = 0
    End Enum

    ''' <summary>
    ''' Command IDs that tables shared by several commands test: the light tables of no-feed and
    ''' feed days (206 and 207, as LightForFeedDays and LightForFeedDaysNew write them) and the
    ''' water-on-demand device table (165, the command of the Platinum water-on-demand table).
    ''' </summary>
    Public Enum CommandIDRelatedToTables
        PP_WaterOnDemand = 165
        LightNoFeedDays = 206
        LightFeedDays = 207
    End Enum

    ''' <summary>
    ''' The values run 0 to 3 with no gaps, so they can index a grid's columns directly.
    ''' </summary>
    Public Enum LogicColumn
        Device_AlarmSetting_Col0Device = 0
        Device_AlarmSetting_Col1Value = 1
        Device_AlarmSetting_Col2Variable = 2
        Device_AlarmSetting_Col3RowNum = 3
    End Enum

    ''' <summary>
    ''' The device groups' key names, as cDevicesGroupsManager takes them.
    ''' </summary>
    Public NotInheritable Class GroupsKeywordsForSendToMenu
        ''' <summary>
        ''' Each constant's string equals its own identifier.
        ''' </summary>
        Public Const InletOpen As String = "InletOpen"
        Public Const AtticOpen As String = "AtticOpen"
        Public Const TunnelOpen As String = "TunnelOpen"
        Public Const CurtainOpen As String = "CurtainOpen"
        Public Const ZoneInletOpen As String = "ZoneInletOpen"
    End Class
    Friend Const NOT_DEFINE As Short = 10000
    Friend Const MAX_LEVEL As Integer = 30
    ''' <summary>
    ''' &amp;HFF is 255, the largest Byte value. CARD_STATUS.NOT_EXIST below is 0, so the name must
    ''' be qualified to pick the right one.
    ''' </summary>
    Friend Const NOT_EXIST As Byte = &HFF
    Public Const NO_DEVICE_DEFINE_CODE As Short = 0
    ''' <summary>
    ''' Has the same value, 30, as MAX_LEVEL but is a separate Short constant, so changing one
    ''' leaves the other as it is.
    ''' </summary>
    Public Const CURVE_SIZE As Short = 30
    Public Const MAX_USERS_FOR_PWD As Byte = 5

    ''' <summary>
    ''' None is 0, so Temperature1 to Temperature18 take codes 1 to 18, HumidityIn1 is 19 and
    ''' NumberOfSensors is 27. Inserting a member shifts every later code.
    ''' </summary>
    Public Enum AnalogSensorsCodes
        None
        Temperature1
        Temperature2
        Temperature3
        Temperature4
        Temperature5
        Temperature6
        Temperature7
        Temperature8
        Temperature9
        Temperature10
        Temperature11
        Temperature12
        Temperature13
        Temperature14
        Temperature15
        Temperature16
        Temperature17
        Temperature18
        HumidityIn1
        HumidityIn2
        HumidityOut
        CO2
        Light
        CircuitBreaker
        VentPosition1
        VentPosition2
        NumberOfSensors
    End Enum

    ''' <summary>
    ''' Because None is -1, Auger1 to Auger4 take 0 to 3. They can index a four-element zero-based
    ''' array, and None falls outside it.
    ''' </summary>
    Public Enum AugerLayOutPro
        None = -1
        Auger1
        Auger2
        Auger3
        Auger4
    End Enum

    Public Enum CardLabels
        Lower
        Midle
        Upper
    End Enum

    ''' <summary>
    ''' Holds one device's current reading, the reading's min and max bounds and three Byte state
    ''' flags. RelaysTestData wraps it with a relay number and device name.
    ''' </summary>
    Public Structure ControllerRelaysTestData
        Public DeviceID As Integer
        Public CurrentValue As Single
        Public CurrentMinValue As Single
        Public CurrentMaxValue As Single
        Public OnOffState As Byte
        Public SwitchAutoManualState As Byte
        Public IsNC As Byte
    End Structure

    ''' <summary>
    ''' SiloFilling is set to 4, so SiloEmpty is 5; no member uses 0 to 3.
    ''' </summary>
    Public Enum SiloStatus
        SiloFilling = 4
        SiloEmpty
    End Enum

    Public Enum SwitchImagePosition
        OnSwitch
        OffSwitch
        AutoSwitch
    End Enum

    Public Enum LightImage
        OffLight
        OnLight
    End Enum


    ''' <summary>
    ''' The zones FULL_HOUSE to SET_TEMPERATURE take 1 to 9. END_TEMP_ZONE_DEF is 10 and marks the
    ''' end, one past the last zone.
    ''' </summary>
    Public Enum TEMPERATURE_GROWING_ZONES
        TEMP_ZONE_NONE = 0
        FULL_HOUSE
        FIRST_BROOD
        SECOND_BROOD
        THIRD_BROOD
        TUNNEL
        ATTIC
        OUTSIDE
        NATURAL
        SET_TEMPERATURE

        END_TEMP_ZONE_DEF
    End Enum

    Public Enum TreatmentBy
        None = 0
        Level = 1
        Exh = 2
        Tunnel = 3
    End Enum


    Public Structure RelayCardAttribute

        Public mCardType As RelayCardType
        Public mSlotNumber As Integer
        Public mRelayNumber As Byte
        Public mLocationOnCard As Byte


    End Structure

    Public Structure RelaysTestData
        Public ControllerData As ControllerRelaysTestData
        Public RelayNumber As Short
        Public DeviceName As String
    End Structure

    ''' <summary>
    ''' Curtain_1 to Curtain_4 are 0 to 3 and the tunnel curtains are 4 to 7. Inlet1 is 8, Attic is
    ''' 10, ZoneInlet1 to ZoneInlet12 are 11 to 22, and TotalCurtains is 23.
    ''' </summary>
    Public Enum CurtainsDevices

        Curtain_1
        Curtain_2
        Curtain_3
        Curtain_4
        Tunnel_Curtain_1
        Tunnel_Curtain_2
        Tunnel_Curtain_3
        Tunnel_Curtain_4
        Inlet1
        Inlet2
        Attic
        ZoneInlet1
        ZoneInlet2
        ZoneInlet3
        ZoneInlet4
        ZoneInlet5
        ZoneInlet6
        ZoneInlet7
        ZoneInlet8
        ZoneInlet9
        ZoneInlet10
        ZoneInlet11
        ZoneInlet12
        TotalCurtains

    End Enum

    ''' <summary>
    ''' Adds Tunnel_Curtain_5, Tunnel_Curtain_6, Inlet3 and Inlet4, so later members shift: Inlet1
    ''' becomes 10, Attic 14, ZoneInlet1 15 and TotalCurtains 27. Values from this enum and
    ''' CurtainsDevices must not be mixed.
    ''' </summary>
    Public Enum CurtainsDevicesNew

        Curtain_1
        Curtain_2
        Curtain_3
        Curtain_4
        Tunnel_Curtain_1
        Tunnel_Curtain_2
        Tunnel_Curtain_3
        Tunnel_Curtain_4
        Tunnel_Curtain_5
        Tunnel_Curtain_6
        Inlet1
        Inlet2
        Inlet3
        Inlet4
        Attic
        ZoneInlet1
        ZoneInlet2
        ZoneInlet3
        ZoneInlet4
        ZoneInlet5
        ZoneInlet6
        ZoneInlet7
        ZoneInlet8
        ZoneInlet9
        ZoneInlet10
        ZoneInlet11
        ZoneInlet12
        TotalCurtains

    End Enum


    ''' <summary>
    ''' TotalEggRoomDevices is 5, the count of the devices above it.
    ''' </summary>
    Public Enum EggRoomDevices

        Heater
        Fan1
        Fan2
        Cooling
        Humidifier
        TotalEggRoomDevices

    End Enum

    ''' <summary>
    ''' Each sensor takes three consecutive values, so TEMP_n_MIN is 3 + 3n; for example, TEMP_5_MIN
    ''' is 18. TEMP_18_MAX is 59, ATTIC_MIN is 60 and BROWSER_ITEMS is 81. The CO2 items run MIN,
    ''' MAX, AVG, not MIN, AVG, MAX as the other sensors do.
    ''' </summary>
    Public Enum HISTORY_VIEW_ITEMS
        GROWTH_DAY
        HISTORY_TIME
        TARGET_TEMP

        HOUSE_TEMP_MIN
        HOUSE_TEMP_AVG
        HOUSE_TEMP_MAX

        TEMP_1_MIN
        TEMP_1_AVG
        TEMP_1_MAX
        TEMP_2_MIN
        TEMP_2_AVG
        TEMP_2_MAX
        TEMP_3_MIN
        TEMP_3_AVG
        TEMP_3_MAX
        TEMP_4_MIN
        TEMP_4_AVG
        TEMP_4_MAX
        TEMP_5_MIN
        TEMP_5_AVG
        TEMP_5_MAX
        TEMP_6_MIN
        TEMP_6_AVG
        TEMP_6_MAX
        TEMP_7_MIN
        TEMP_7_AVG
        TEMP_7_MAX
        TEMP_8_MIN
        TEMP_8_AVG
        TEMP_8_MAX
        TEMP_9_MIN
        TEMP_9_AVG
        TEMP_9_MAX
        TEMP_10_MIN
        TEMP_10_AVG
        TEMP_10_MAX
        TEMP_11_MIN
        TEMP_11_AVG
        TEMP_11_MAX
        TEMP_12_MIN
        TEMP_12_AVG
        TEMP_12_MAX
        TEMP_13_MIN
        TEMP_13_AVG
        TEMP_13_MAX
        TEMP_14_MIN
        TEMP_14_AVG
        TEMP_14_MAX
        TEMP_15_MIN
        TEMP_15_AVG
        TEMP_15_MAX
        TEMP_16_MIN
        TEMP_16_AVG
        TEMP_16_MAX
        TEMP_17_MIN
        TEMP_17_AVG
        TEMP_17_MAX
        TEMP_18_MIN
        TEMP_18_AVG
        TEMP_18_MAX

        ATTIC_MIN
        ATTIC_AVG
        ATTIC_MAX
        OUTSIDE_MIN
        OUTSIDE_AVG
        OUTSIDE_MAX

        HUMIDITY_IN_1_MIN
        HUMIDITY_IN_1_AVG
        HUMIDITY_IN_1_MAX
        HUMIDITY_IN_2_MIN
        HUMIDITY_IN_2_AVG
        HUMIDITY_IN_2_MAX
        HUMIDITY_OUT_MIN
        HUMIDITY_OUT_AVG
        HUMIDITY_OUT_MAX

        CO2_MIN
        CO2_MAX
        CO2_AVG

        WATER_CON
        FEED_CON
        LEVEL
        BROWSER_ITEMS
    End Enum

    ''' <summary>
    ''' The values are set by hand and are not in order: TEMPERATURE is 2 and sits among 10 to 19.
    ''' Reordering the members therefore changes no value.
    ''' </summary>
    Public Enum HISTORY_VIEW_ITEMS_GROUP
        NUMBER = 0
        DAY = 10
        TIME = 11
        TEMPERATURE = 2
        HUMIDITY = 12
        WATER = 13
        FEED = 14
        WOD = 19
    End Enum

    ''' <summary>
    ''' Has only six temperature sensors, so TEMP_6_MAX is 23 and ATTIC_MIN is 24 (60 in
    ''' HISTORY_VIEW_ITEMS). BROWSER_ITEMS is 45. The two enums agree only below ATTIC_MIN.
    ''' </summary>
    Public Enum HISTORY_VIEW_ITEMS_AC20003G
        GROWTH_DAY
        HISTORY_TIME
        TARGET_TEMP

        HOUSE_TEMP_MIN
        HOUSE_TEMP_AVG
        HOUSE_TEMP_MAX

        TEMP_1_MIN
        TEMP_1_AVG
        TEMP_1_MAX
        TEMP_2_MIN
        TEMP_2_AVG
        TEMP_2_MAX
        TEMP_3_MIN
        TEMP_3_AVG
        TEMP_3_MAX
        TEMP_4_MIN
        TEMP_4_AVG
        TEMP_4_MAX
        TEMP_5_MIN
        TEMP_5_AVG
        TEMP_5_MAX
        TEMP_6_MIN
        TEMP_6_AVG
        TEMP_6_MAX


        ATTIC_MIN
        ATTIC_AVG
        ATTIC_MAX
        OUTSIDE_MIN
        OUTSIDE_AVG
        OUTSIDE_MAX

        HUMIDITY_IN_1_MIN
        HUMIDITY_IN_1_AVG
        HUMIDITY_IN_1_MAX
        HUMIDITY_IN_2_MIN
        HUMIDITY_IN_2_AVG
        HUMIDITY_IN_2_MAX
        HUMIDITY_OUT_MIN
        HUMIDITY_OUT_AVG
        HUMIDITY_OUT_MAX

        CO2_MIN
        CO2_MAX
        CO2_AVG

        WATER_CON
        FEED_CON
        LEVEL
        BROWSER_ITEMS
    End Enum

    ''' <summary>
    ''' In a new instance the three array fields are Nothing, so they must be sized with ReDim
    ''' before they are indexed. count is kept apart from their lengths.
    ''' </summary>
    Public Structure Relay_Card_Info
        Public type As SWITCHED_CARD_TYPE
        Public status() As CARD_STATUS
        Public relay_card_conected() As Boolean
        Public count As Integer
        Public card_location() As Integer
    End Structure

    Public Enum CARD_STATUS
        NOT_EXIST
        EXIST
    End Enum

    ''' <summary>
    ''' The members take 0 to 5 in the same order as eALARM_SET_PARAMETERS_TITLE, with TYPE in the
    ''' place of ASP_TITLE_NONE.
    ''' </summary>
    Public Enum DEVICE_TITLE
        TYPE
        HEADER
        COMBO
        TIME
        TEMP
        DIFF
    End Enum

    Public Enum ModeFloorHeater
        Propotional
        Linear
    End Enum

    Public Enum SIDE_VENT
        Vent
        Tunnel_Curtain
    End Enum

    ''' <summary>
    ''' NONE is 0, the two scales are 1 and 2, and SILO_1 to SILO_4 are 3 to 6.
    ''' </summary>
    Public Enum Installed_Silo
        NONE
        SCALE_1
        SCALE_2
        SILO_1
        SILO_2
        SILO_3
        SILO_4
    End Enum

    ''' <summary>
    ''' Uses the same names as SET_TEMPERATURE_TEMP_TIMER_OLD but the codes 100 to 102 in place of
    ''' 46 to 48, so the enum chosen decides which code set is used.
    ''' </summary>
    Public Enum SET_TEMPERATURE_TEMP_TIMER
        SET_TEMPERATURE = 100
        NATURAL_TEMPERATURE
        TUNNEL_TEMPERATURE
    End Enum

    Public Enum SET_TEMPERATURE_TEMP_TIMER_OLD
        SET_TEMPERATURE = 46
        NATURAL_TEMPERATURE = 47
        TUNNEL_TEMPERATURE = 48
    End Enum

   
End Module
