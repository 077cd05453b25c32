''' <summary>
''' Screens and tables numbered from 0 in declaration order, with no explicit values, so each
''' member's value is its position: Main_Screen is 0, General is 1, and so on up to
''' RS5000_Setup_Source at 54.
''' </summary>
Public Enum table_index As Integer
    Main_Screen
    General
    TemperatureCurve
    HumidityTreatment
    MinMaxLevelDay
    MinMaxLevelByTime
    MinMaxLevelByWieght
    HistoryTemperature
    HistoryHumidity
    HistoryMortality
    HistoryHeaters
    HistoryRadiantHeaters
    HistoryWater
    HistoryFeed
    HistoryDigitalCounters
    ScaleHistory
    HistoryView
    BirdCurve
    FeedConversion
    AnalogSensorTest
    DigitalSensorTest
    PressureTest
    RelayTest
    MinimumVentTimer
    TemperatureAndHumidity
    EggRoomTemperature
    EggRoomHumidity
    HistoryPowerConsumption
    EggBelt
    EggCounter
    HistoryAmmonia
    CalibrationTemperature
    CalibrationHumidity
    CalibrationScalesFactor
    CalibrationScalesRef
    CalibrationFeedPulseRatio
    CalibrationWaterPulseRatio
    ControlTemperature
    TemperatureTest
    HumidityTest
    PulseTest
    ScaleTest
    Last100Weight
    Last24
    HistorySensors
    HistoryEggs
    MaleConsumption
    FemaleConsumption
    SiloInventory1
    SiloInventory2
    ''' <summary>
    ''' None is 50, not 0, so a default table_index is Main_Screen. The four members after None take
    ''' 51 to 54.
    ''' </summary>
    None
    ms_setup_table
    RS4000_Setup_Source
    RS5000_Setup_destination
    RS5000_Setup_Source
End Enum
