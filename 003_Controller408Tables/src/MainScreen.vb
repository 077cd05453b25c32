' Shows the main screen of a 408 controller on top of the 406 version, swapping in a data struct
' that adds egg-room humidity and temperature. InitializeTable must run first so the 408 struct
' exists before CopyData or the properties touch it. CopyData moves the alarm part and then every
' struct field between conv_buf and the struct in one fixed order, with a shared running offset.
' The two read-only properties then turn the raw egg-room values into display text.
Imports DalnoMex
Imports SolnoLio

Public Class MainScreen
    Inherits Controller_406_Tables.MainScreen

    ''' <summary>
    ''' Runs the base setup first and then replaces the struct, so the base call cannot overwrite
    ''' the 408 struct afterwards.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The silo count minus one goes to the struct constructor, which hands it straight to the
        ' 406 base struct.
        Me.m_structMainScreen = New MainScreenFor408_Struct(m_intNumberOfSilos - 1)

    End Sub


#Region "Properties"
    Private tmpValue As Object 'must initialize the first time

    Public ReadOnly Property EggRoomHumidity() As String
        Get
            ' 255 is the largest Byte value and is treated as "no reading", shown as dashes
            ' instead of a number.
            If (Me.m_structMainScreen.EggRoomHumidity = 255) Then
                Return "- - -"
            Else
                ' Formats with no decimals, so a raw value of 45 becomes "45".
                Return String.Format("{0:0}", Me.m_structMainScreen.EggRoomHumidity)
            End If
        End Get
    End Property

    'EggRoomTemp_str
    Public ReadOnly Property EggRoomTemperature() As String
        Get
            ' 10000 marks a missing temperature; any other value goes through TempToView_Int for
            ' display.
            If (Me.m_structMainScreen.EggRoomTemperature = 10000) Then
                Return "- - -"
            Else
                Return TempToView_Int(Me.m_structMainScreen.EggRoomTemperature)
            End If
        End Get
    End Property


#End Region
#Region " Copy Data "

    ''' <summary>
    ''' The same call sequence serves both directions, with data_direction passed to every converter
    ''' call, so a field added, removed or reordered here changes the layout for reading and writing
    ''' alike.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim c As Byte
        ' Conversion starts at position 1 of the buffer, and every call below works from this same
        ' running offset.
        Dim offset As Integer = 1
        Dim Alarm As New cNetAlarm
        ' The alarm part comes first, and its result is stored in the struct before any other
        ' field is handled.
        GetAlarmsPart(offset, Alarm)
        Me.m_structMainScreen.SetAlaramInfo(Alarm)

        ' From here on each field takes the next slot, so this order has to match the buffer
        ' layout exactly.
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Status, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Broodin_zone, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Vent_Mode, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Vent_Stage_Pre, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Cycle, data_direction, offset)

        ' Four light entries, indices 0 to 3.
        For i = 0 To 3
            Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Light(i), data_direction, offset)
        Next
        For i = 0 To Me.m_structMainScreen.Curtains.Length - 1
            Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Curtains(i), data_direction, offset)
        Next
        ' A fixed 81 output entries (0 to 80), whatever size the Outputs array has.
        For i = 0 To 80
            Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Outputs(i), data_direction, offset)
        Next

        ' new for 406
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Humidity_1, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Humidity_2, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Humidity_avg, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Humidity_out, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.EggRoomHumidity, data_direction, offset)
        ' A local Byte fills the slot between EggRoomHumidity and Flock, so every later field
        ' keeps its position.
        Utilities.ElementConverterA(conv_buf, c, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Flock, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Day, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Time, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Cycle_Time, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Temp_Sensor, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Number_Of_Weights, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Temp_Offset, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Set_Temp, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Avg_Temp, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.House_Temp, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Tunnel_Temp, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.OutTemp, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.circuit_breaker_temp, data_direction, offset)

        ' The sensor, curtain and feed-inventory loops depend on the array lengths the struct was
        ' built with, so a different size moves every field after them.
        For i = 0 To Me.m_structMainScreen.Temp_sensors.Length - 1
            Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Temp_sensors(i), data_direction, offset)
        Next i

        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Emrg_Temp(0), data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Emrg_Temp(1), data_direction, offset)

        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Wind_Child_temp, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.CO2, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.AtticTemperature, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Pressure, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.target_Pressure, data_direction, offset)

        ' The 408 egg-room temperature comes after the pressure fields and before the supply
        ' values, not next to the egg-room humidity.
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.EggRoomTemperature, data_direction, offset)


        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Feed_Suplly, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Water_Suplly, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Weight, data_direction, offset)

        For i = 0 To Me.m_structMainScreen.Feed_Inv.Length - 1
            Utilities.ElementConverterA(conv_buf, Me.m_structMainScreen.Feed_Inv(i), data_direction, offset)
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Adds the two egg-room fields to the 406 struct, and CopyData places them among the fields it
    ''' inherits.
    ''' </summary>
    Protected Class MainScreenFor408_Struct
        Inherits MainScreenFor406_Struct
        Public EggRoomHumidity As Byte
        Public EggRoomTemperature As Short


        ''' <summary>
        ''' Takes no part in the silo count itself and only passes it on to the 406 constructor.
        ''' </summary>
        Public Sub New(ByVal NumberOfSilos As Integer)
            MyBase.New(NumberOfSilos)
        End Sub

    End Class

End Class
