' Holds the main-screen record: status bytes, fixed-size arrays of outputs and sensor readings,
' and 16-bit and Single measurements.
Imports System.Net.Sockets
Imports SolnoLio
Imports DalnoMex
Imports ZalviNo

Public Structure MainScreen_Struct
    Public Net_Alarm As cNetAlarm
    Public Rain As Byte
    Public Status As Byte
    Public Broodin_zone As Byte
    Public Vent_Mode As Byte
    Public Vent_Stage_Pre As Byte
    Public Cycle As Byte
    ''' <summary>
    ''' VBFixedArray gives the upper bound, so Light has 2 elements and Outputs 41.
    ''' </summary>
    <VBFixedArray(1)> Public Light() As Byte
    <VBFixedArray(11)> Public Curtains() As Byte
    <VBFixedArray(40)> Public Outputs() As Byte
    Public dummy As Byte
    Public Day As Int16
    Public Timer As Int16
    Public Cycle_Time As Int16
    Public Number_Of_Weights As Int16
    Public Set_Temp As Int16
    Public Temp_Sensor As Int16
    Public Avg_Temp As Int16
    Public House_Temp As Int16
    Public Tunnel_Temp As Int16
    Public OutTemp As Int16
    <VBFixedArray(12)> Public Temp_Sensors() As Int16
    <VBFixedArray(1)> Public Emrg_Temp() As Int16


    <VBFixedArray(1)> Public Hum_Sensors() As Int16

    Public Wind_Child_temp As Int16
    Public Rain_Flow As Int16
    Public Wind_Dir As Int16
    Public Wind_Speed As Int16
    Public CO2 As Int16


    Public Pressure As Single
    Public target_Pressure As Single
    Public Feed_Suplly As Single
    Public Water_Suplly As Single
    Public Weight As Single
    <VBFixedArray(1)> Public Feed_Inv() As Integer

    ''' <summary>
    ''' Call this before use, because array fields of a new structure start as Nothing. The ReDim
    ''' bounds match the VBFixedArray attributes.
    ''' </summary>
    Public Sub Initialize()
        Net_Alarm = New cNetAlarm
        ReDim Light(1)
        ReDim Curtains(11)
        ReDim Outputs(40)
        ReDim Temp_Sensors(12)
        ReDim Emrg_Temp(1)

        ReDim Hum_Sensors(1)
        ReDim Feed_Inv(1)

    End Sub

End Structure
