' Defines three versions of a main-screen record, each holding an alarm object, status bytes,
' light, curtain and output arrays, day and timing counters, temperature readings, and pressure,
' feed, water and weight values. Each structure's Initialize creates the cNetAlarm and sizes every
' array to the bound in its VBFixedArray attribute. Initialize has to run on a new instance first,
' because until then those fields are Nothing.
Imports SolnoLio

Public Structure MainScreen_Struct
    Dim Net_Alarm As cNetAlarm
    Dim Status, Broodin_zone, Vent_Mode, Vent_Stage_Pre, Cycle As Byte
    ''' <summary>
    ''' VBFixedArray(3) sets an upper bound of 3, so Light holds four elements, the same as ReDim
    ''' Light(3) in Initialize.
    ''' </summary>
    <VBFixedArray(3)> Dim Light() As Byte
    <VBFixedArray(6)> Dim Curtains() As Byte
    <VBFixedArray(80)> Dim Outputs() As Byte
    ''' <summary>
    ''' Dummy exists only in this first structure; the later versions drop it and raise the Curtains
    ''' upper bound from 6 to 7.
    ''' </summary>
    Dim Dummy As Byte
    Dim Day, Timer, Cycle_Time As Short
    Dim Temp_Sensor, Number_Of_Weights, Temp_Offset, Set_Temp, Avg_Temp, House_Temp, Tunnel_Temp, OutTemp As Short
    <VBFixedArray(8)> Dim Temp_sensors() As Short
    <VBFixedArray(1)> Dim Emrg_Temp(), Hum_Sensors() As Short
    Dim Wind_Child_temp As Short
    Dim Pressure, target_Pressure, Feed_Suplly, Water_Suplly, Weight As Single
    <VBFixedArray(1)> Dim Feed_Inv() As Single

    Public Sub Initialize()
        Net_Alarm = New cNetAlarm
        ' Each ReDim bound matches the VBFixedArray bound on its field; if one changes without the
        ' other, the allocated length no longer matches the declared fixed length.
        ReDim Light(3)
        ReDim Curtains(6)
        ReDim Outputs(80)
        ReDim Temp_sensors(8)
        ReDim Emrg_Temp(1)
        ReDim Hum_Sensors(1)
        ReDim Feed_Inv(1)
    End Sub
End Structure
Public Structure MainScreen_Ver_3_Struct
    Dim Net_Alarm As cNetAlarm
    Dim Status, Broodin_zone, Vent_Mode, Vent_Stage_Pre, Cycle As Byte
    <VBFixedArray(3)> Dim Light() As Byte
    <VBFixedArray(7)> Dim Curtains() As Byte
    <VBFixedArray(80)> Dim Outputs() As Byte
    Dim Day, Timer, Cycle_Time As Short
    Dim Temp_Sensor, Number_Of_Weights, Temp_Offset, Set_Temp, Avg_Temp, House_Temp, Tunnel_Temp, OutTemp As Short
    <VBFixedArray(8)> Dim Temp_sensors() As Short
    <VBFixedArray(1)> Dim Emrg_Temp(), Hum_Sensors() As Short
    Dim Wind_Child_temp As Short
    Dim Pressure, target_Pressure, Feed_Suplly, Water_Suplly, Weight As Single
    <VBFixedArray(1)> Dim Feed_Inv() As Single

    Public Sub Initialize()
        Net_Alarm = New cNetAlarm
        ReDim Light(3)
        ReDim Curtains(7)
        ReDim Outputs(80)
        ReDim Temp_sensors(8)
        ReDim Emrg_Temp(1)
        ReDim Hum_Sensors(1)
        ReDim Feed_Inv(1)
    End Sub
End Structure
Public Structure MainScreen_Ver_8_Struct
    Dim Net_Alarm As cNetAlarm
    Dim Status, Broodin_zone, Vent_Mode, Vent_Stage_Pre, Cycle As Byte
    <VBFixedArray(3)> Dim Light() As Byte
    <VBFixedArray(7)> Dim Curtains() As Byte
    <VBFixedArray(80)> Dim Outputs() As Byte
    ''' <summary>
    ''' This version adds Flock before Day and names the timer field Time instead of Timer.
    ''' </summary>
    Dim Flock, Day, Time, Cycle_Time As Short
    ''' <summary>
    ''' Temp_Sensor is widened here from Short to Integer.
    ''' </summary>
    Dim Temp_Sensor As Integer
    Dim Number_Of_Weights, Temp_Offset, Set_Temp, Avg_Temp, House_Temp, Tunnel_Temp, OutTemp As Short
    <VBFixedArray(17)> Dim Temp_sensors() As Short
    <VBFixedArray(1)> Dim Emrg_Temp(), Hum_Sensors() As Short
    Dim Wind_Child_temp As Short
    Dim Pressure, target_Pressure, Feed_Suplly, Water_Suplly, Weight As Single
    <VBFixedArray(1)> Dim Feed_Inv() As Single

    Public Sub Initialize()
        Net_Alarm = New cNetAlarm
        ReDim Light(3)
        ReDim Curtains(7)
        ReDim Outputs(80)
        ' Upper bound 17 gives 18 sensor readings, against 9 in the earlier structures.
        ReDim Temp_sensors(17)
        ReDim Emrg_Temp(1)
        ReDim Hum_Sensors(1)
        ReDim Feed_Inv(1)
    End Sub
End Structure
