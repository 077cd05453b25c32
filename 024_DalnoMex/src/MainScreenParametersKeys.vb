''' <summary>
''' The keys are grouped by the markers STATUS_START (0), SENSORS_START (36), RELAYS_START (151),
''' HISTORY_START (240) and END_PARAMS (243). Every group fills its range exactly, so adding a key
''' inside a group makes that group's last key share the next marker's value.
''' </summary>
Public Enum MainScreenParametersKeys As Integer
    STATUS_START = 0
    Alarm
    Growth_Day
    ControllerDate
    Time
    Temperature_Curve
    House_Mode
    Vent_Mode
    Vent_Level
    Set_Temperature
    TemperatureOffset
    Heating_Temperatue
    Cooling_Temperatue
    Target_Humidity
    Target_Pressure
    Humidity_Treatment
    CO2_Treatment
    Ammonia_Treatment
    Cool_Pad_Flush
    Nipple_Flush
    Cycle
    Cycle_On_Time
    Cycle_Off_Time
    Mode
    Stage
    Feed_Supplied
    Target_Feed
    Feed_Weight
    Male_Feed_Supplied
    Male_Target_Feed
    Current_Level_CFM
    CFM_Percentage
    Current_Birds_Count_In_House
    Birds_Livability
    Feed_Consumption
    Feed_Consumption_Rate
    ''' <summary>
    ''' Feed_Consumption_Rate is 35, one below this marker. The sensor keys run from 37
    ''' (Tunnel_Temperature) to 150 (LastWeight_Bre_2).
    ''' </summary>
    SENSORS_START = 36
    Tunnel_Temperature
    Average_Temperature
    Outside_Temperature
    Wind_Chill_Temperature
    Egg_Room_Temperature
    Work_Room_Temperature
    Feed_Area_Temperature

    Inside_Humidity
    Outside_Humidity
    Egg_Room_Humidity
    Work_Room_Humidity

    Static_Pressure

    Attic_Temperature

    ''' <summary>
    ''' Temperature_Sensor_1 to Temperature_Sensor_36 take 50 to 85, so sensor n is 49 + n. For
    ''' example, sensor 10 is 59.
    ''' </summary>
    Temperature_Sensor_1
    Temperature_Sensor_2
    Temperature_Sensor_3
    Temperature_Sensor_4
    Temperature_Sensor_5
    Temperature_Sensor_6
    Temperature_Sensor_7
    Temperature_Sensor_8
    Temperature_Sensor_9
    Temperature_Sensor_10
    Temperature_Sensor_11
    Temperature_Sensor_12
    Temperature_Sensor_13
    Temperature_Sensor_14
    Temperature_Sensor_15
    Temperature_Sensor_16
    Temperature_Sensor_17
    Temperature_Sensor_18
    Temperature_Sensor_19
    Temperature_Sensor_20
    Temperature_Sensor_21
    Temperature_Sensor_22
    Temperature_Sensor_23
    Temperature_Sensor_24
    Temperature_Sensor_25
    Temperature_Sensor_26
    Temperature_Sensor_27
    Temperature_Sensor_28
    Temperature_Sensor_29
    Temperature_Sensor_30
    Temperature_Sensor_31
    Temperature_Sensor_32
    Temperature_Sensor_33
    Temperature_Sensor_34
    Temperature_Sensor_35
    Temperature_Sensor_36

    Emergency_Temperature_1
    Emergency_Temperature_2

    Daily_Water
    Daily_Feed
    Daily_Feed2

    Average_Weight
    Scale_1_Weight
    Scale_2_Weight
    Female_Weight
    Male_Weight
    Number_Of_Weights

    Feed_Bin_1
    Feed_Bin_2
    Feed_Bin_3
    Feed_Bin_4
    Silo_1
    Silo_2
    Silo_3
    Silo_4
    Silo_5
    Silo_6
    Silo_7
    Silo_8

    Egg_Counter_1
    Egg_Counter_2
    Egg_Counter_3
    Egg_Counter_4

    'OTHERS
    Wind_Speed
    Wind_Direction
    Rain_Flow
    Rain
    CO2
    Hopper_Sensor 'Digital sensor
    Intermediate 'Digital sensor
    Circuit_Breaker_Temp
    Humidity_1
    Humidity_2
    Amonia
    FeedArea
    Total_Avg_Weight
    'FEMALE
    ReferenceWeight_1
    Uniformity_1
    Daily_Gain_1
    C_V_1
    S_D_1
    NoOfWeights_1
    LastWeight_1
    'MALE
    ScaleType_Bre_1
    AvWeight_Bre_1
    ReferenceWeight_Bre_1
    Uniformity_Bre_1
    Daily_Gain_Bre_1
    C_V_Bre_1
    S_D_Bre_1
    NoOfWeights_Bre_1
    LastWeight_Bre_1
    'FEMALE
    ScaleType_Bre_2
    AvWeight_Bre_2
    ReferenceWeight_Bre_2
    Uniformity_Bre_2
    Daily_Gain_Bre_2
    C_V_Bre_2
    S_D_Bre_2
    NoOfWeights_Bre_2
    LastWeight_Bre_2
    'RELAYS
    RELAYS_START = 151
    Heaters
    Heaters_High
    Radiant_Low
    Radiant_High
    Tunnel_Fans
    Exh_Fans
    Stir_Fans
    Cooling
    Cooling_Pad
    Foggers
    Attic
    Air_Vent_1_Position
    Air_Vent_2_Position
    Air_Vent_3_Position
    Air_Vent_4_Position
    Tunnel_Curtain_1_Position
    Tunnel_Curtain_2_Position
    Tunnel_Curtain_3_Position
    Tunnel_Curtain_4_Position
    Tunnel_Curtain_5_Position
    Tunnel_Curtain_6_Position
    Curtain_1_Position
    Curtain_2_Position
    Curtain_3_Position
    Curtain_4_Position
    Curtain_5_Position
    Curtain_6_Position
    Curtain_7_Position
    Curtain_8_Position
    Curtain_9_Position
    Curtain_10_Position
    Curtain_11_Position
    Curtain_12_Position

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

    ''' <summary>
    ''' Light_1 to Light_10 take 197 to 206.
    ''' </summary>
    Light_1
    Light_2
    Light_3
    Light_4
    Light_5
    Light_6
    Light_7
    Light_8
    Light_9
    Light_10

    Water
    Feeding
    Auger
    Auger2
    Extra_System_1
    Extra_System_2
    Extra_System_3
    Extra_System_4

    Water_Main
    Water_Bypass
    Water_Line
    Water_On_Demand
    Valve

    'Bellow here no relay for main screen
    Feeder
    Variable_Heat
    Variable_Fan1
    Variable_Fan2

    Floor_Heater
    Room_Heater
    Minimum_Vent_Fan

    ON_OFF_Fan
    Inlet_Position
    Triac
    Curtain_Open
    Curtain_Close

    Timers
    Egg_Room_Heater
    Egg_Room_Fans
    Egg_Room_Cool
    Humidifier
    Male_Feeder
    CO2_Target

    WOD_Pressure

    ''' <summary>
    ''' The history keys are 241 and 242. END_PARAMS is set explicitly to 243, one past the last.
    ''' </summary>
    HISTORY_START = 240
    Last24HourTemperature
    Last10DayAvgBirdWeight
    END_PARAMS = 243


End Enum
