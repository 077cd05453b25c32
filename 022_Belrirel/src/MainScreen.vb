' Holds one decoded main-screen record for a controller and turns its raw fields into display
' values. CopyData moves every field between conv_buf and main_screen in a fixed order, alarm part
' first, so that order is the record layout. The read-only properties then read main_screen and
' format temperatures, pressure and weights through shared helpers. Alarm state is derived from a
' single packed Alarm_Info word. The constructor runs Initialize on the record before any property
' or CopyData touches it.
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities
Public Class MainScreen
    Inherits cPlatinumTable

    Dim main_screen As MainScreen_Struct

    Public Sub New()
        MyBase.New()
        ' The command ID set here is also what CopyData reports when it logs a conversion error.
        m_intTableCommandID = 126
        main_screen.Initialize()
    End Sub

    ''' <summary>
    ''' A relay counts as on only for Normal or Test_And_Interlock. An index of -1 means no relay is
    ''' assigned and gives False, while any other index outside 0 to 40 (the range CopyData fills)
    ''' throws from the array.
    ''' </summary>
    Default Public ReadOnly Property RelayStatusOn(ByVal relay_index As Int16) As Boolean
        Get
            If relay_index = -1 Then Return False
            Dim status As RelayStatus = main_screen.Outputs(relay_index)
            If status = DalnoMex.RelayStatus.Normal Or status = DalnoMex.RelayStatus.Test_And_Interlock Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property v() As MainScreen_Struct
        Get
            Return main_screen
        End Get
    End Property
    ''' <summary>
    ''' The name FarmNet's cControl2_82 reads the record under.
    ''' </summary>
    Public ReadOnly Property MainScreen() As MainScreen_Struct
        Get
            Return main_screen
        End Get
    End Property

#Region "Room and Ambient"

    Public ReadOnly Property WaterSupply() As String
        Get
            ' One decimal place, so 12.36 shows as "12.4".
            Return String.Format("{0:0.0}", main_screen.Water_Suplly)
        End Get
    End Property

    Public ReadOnly Property TempSensor(ByVal index As Integer) As Short
        Get
            Return main_screen.Temp_Sensors(index)
        End Get
    End Property

    Public ReadOnly Property HumiditySensor(ByVal index As Integer) As Short
        Get
            Return main_screen.Hum_Sensors(index)
        End Get
    End Property

    Public ReadOnly Property SetTemp() As String
        Get
            ' Temperature fields stay raw in the record and are converted for display only here,
            ' through TempToView_Int.
            Return TempToView_Int(main_screen.Set_Temp)
        End Get
    End Property

    Public ReadOnly Property OutsideTemperature() As String
        Get
            Return TempToView_Int(main_screen.OutTemp)
        End Get
    End Property

    Public ReadOnly Property EmergencyTemperature(ByVal index As Integer) As String
        Get
            Return TempToView_Int(main_screen.Emrg_Temp(index))
        End Get
    End Property

    Public ReadOnly Property WindChildTemperature() As String
        Get
            Return TempToView_Int(main_screen.Wind_Child_temp)
        End Get
    End Property

    ''' <summary>
    ''' The zero offset is not stored in this record, so the caller supplies it;
    ''' ZeroPressure.Zero_Pressure has the matching Single type.
    ''' </summary>
    Public ReadOnly Property Pressure(ByVal ZeroPressure As Single) As String
        Get
            Return Pressure_Convert(main_screen.Pressure, ZeroPressure, 2)
        End Get
    End Property

    Public ReadOnly Property AverageWeight() As String
        Get
            Return WeightToView(main_screen.Weight, False)
        End Get
    End Property

    Public ReadOnly Property NumberOfWeights() As String
        Get
            Return main_screen.Number_Of_Weights
        End Get
    End Property

    Public ReadOnly Property FeedSupply() As String
        Get
            ' Formats to one decimal first and hands that string to WeightToViewNoFormat, unlike
            ' AverageWeight, which passes the raw Weight to WeightToView.
            Return WeightToViewNoFormat(String.Format("{0:0.0}", main_screen.Feed_Suplly))
        End Get
    End Property

#End Region
#Region "Output"
    Public ReadOnly Property Output(ByVal index As Integer, ByVal primery As Byte) As RelayStatus
        Get
            ' Returns the raw relay status; index must lie within 0 to 40, the slots CopyData
            ' fills.
            Return main_screen.Outputs(index)
        End Get
    End Property
#End Region

#Region "Alarm Info"
    Public ReadOnly Property Global_Alarm_Status() As Alarm_Status
        Get
            ' Bits 8 to 15 of Alarm_Info hold the alarm count and bits 0 to 4 mark criticality.
            ' &H0302 gives 3 alarms with bit 1 set, so Critical_Alarm. &H0320 gives 3 alarms with
            ' none of the low five bits set, so NoneCriticalAlarm. A zero count returns NoAlarm
            ' whatever the low bits hold.
            If AlarmCount = 0 Then
                Return Alarm_Status.NoAlarm
            Else
                If (main_screen.Net_Alarm.Alarm_Info And &H1FS) = 0 Then
                    Return Alarm_Status.NoneCriticalAlarm
                Else
                    Return Alarm_Status.Critical_Alarm
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property AlarmCount() As Integer
        Get
            Return (main_screen.Net_Alarm.Alarm_Info >> 8) And &HFFS
        End Get
    End Property

#End Region

#Region "Feed Inventory"
    Public ReadOnly Property FeevInventory(ByVal index As Integer) As Single
        Get
            ' Takes a 1-based index; CopyData fills two entries, so only 1 and 2 are valid.
            Return main_screen.Feed_Inv(index - 1)
        End Get
    End Property
#End Region

#Region "Light"
    Public ReadOnly Property LightStatus(ByVal LightIndex As Integer) As Byte
        Get
            ' Reads through v, which returns the same main_screen record.
            Return v.Light(LightIndex)
        End Get
    End Property
#End Region

    Public ReadOnly Property CO2() As Short
        Get
            Return main_screen.CO2
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' i is the buffer position shared by every conversion. It starts at 1 and is never
        ' advanced in this method, so the calls themselves move it, and their order fixes where
        ' each field sits in conv_buf.
        Dim i, j As Integer
        i = 1
        Try
            ' The alarm part comes first, so it must stay ahead of every field conversion below.
            MyBase.GetAlarmsPart(i, main_screen.Net_Alarm)
            Utilities.ElementConverterA(conv_buf, main_screen.Rain, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Status, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Broodin_zone, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Vent_Mode, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Vent_Stage_Pre, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Cycle, data_direction, i)
            For j = 0 To 1
                Utilities.ElementConverterA(conv_buf, main_screen.Light(j), data_direction, i)
            Next
            For j = 0 To 11
                Utilities.ElementConverterA(conv_buf, main_screen.Curtains(j), data_direction, i)
            Next
            For j = 0 To 40
                Utilities.ElementConverterA(conv_buf, main_screen.Outputs(j), data_direction, i)
            Next
            ' dummy is converted like any other field so that Day and every later field keep their
            ' positions.
            Utilities.ElementConverterA(conv_buf, main_screen.dummy, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Day, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Timer, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Cycle_Time, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Number_Of_Weights, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Set_Temp, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Temp_Sensor, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Avg_Temp, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.House_Temp, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Tunnel_Temp, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.OutTemp, data_direction, i)
            For j = 0 To 12
                Utilities.ElementConverterA(conv_buf, main_screen.Temp_Sensors(j), data_direction, i)
            Next
            For j = 0 To 1
                Utilities.ElementConverterA(conv_buf, main_screen.Emrg_Temp(j), data_direction, i)
            Next
            For j = 0 To 1
                Utilities.ElementConverterA(conv_buf, main_screen.Hum_Sensors(j), data_direction, i)
            Next
            Utilities.ElementConverterA(conv_buf, main_screen.Wind_Child_temp, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Rain_Flow, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Wind_Dir, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Wind_Speed, data_direction, i)
            ' Only version 7 carries CO2. For other versions it is skipped, so Pressure and the
            ' fields after it are read from the position CO2 would have taken.
            If Table_Version = 7 Then
                Utilities.ElementConverterA(conv_buf, main_screen.CO2, data_direction, i)
            End If
            Utilities.ElementConverterA(conv_buf, main_screen.Pressure, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.target_Pressure, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Feed_Suplly, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Water_Suplly, data_direction, i)
            Utilities.ElementConverterA(conv_buf, main_screen.Weight, data_direction, i)
            For j = 0 To 1
                Utilities.ElementConverterA(conv_buf, main_screen.Feed_Inv(j), data_direction, i)
            Next
        Catch ex As Exception
            ' Any conversion error is logged and swallowed. Fields converted before the failure
            ' keep their new values and the rest keep their old ones.
            WriteErrorToFile("MainScreen", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
        End Try
    End Sub

End Class
