''' <summary>
''' UT_ unit kinds are 0 to 11, followed by DeadBand (12), None (13) and OutputValue (14); the last
''' four names are aliases.
''' </summary>
Public Enum MDT_UnitTypes As Byte
    UT_Temperature = 0
    UT_Weight
    UT_Pressure
    UT_Length
    UT_Capacity
    UT_Number
    UT_Text
    UT_Date
    UT_Time
    UT_DateTime
    UT_Percent
    UT_OnOff
    DeadBand
    None
    OutputValue
    ACTemp = UT_Temperature
    Percentages = UT_Percent
    Hum = UT_Percent
    Time = UT_Time
End Enum
