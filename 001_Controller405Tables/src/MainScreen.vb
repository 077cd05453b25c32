' Extends the inherited main-screen table with an attic temperature reading. InitializeTable
' replaces the screen struct with a subtype that carries one extra Short field. CopyData walks
' every struct field in a fixed sequence against conv_buf, and the AtticTemperature property
' formats the stored raw value for display. One call sequence serves both data directions, with
' the attic value placed between CO2 and Pressure.
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class MainScreen
    Inherits Controller_403_Tables.MainScreen

    Public ReadOnly Property AtticTemperature As String
        Get
            ' A raw value of exactly 10000 shows as "- - -" instead of being passed to the
            ' temperature formatter.
            If (m_structMainScreen.AtticTemperature = 10000) Then
                Return "- - -"
            Else
                ' The raw value is scaled down by 100 before formatting, so a stored 2350 reaches
                ' TempToView as 23.5.
                Return TempToView(m_structMainScreen.AtticTemperature / 100, False)
            End If
        End Get
    End Property

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        ' The base initialization runs first. The struct built on the next line then takes the
        ' place of any struct already held in m_structMainScreen.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The subtype is sized with the silo count minus one, the same argument it forwards to the
        ' base struct constructor.
        m_structMainScreen = New MainScreenFor405_Struct(m_intNumberOfSilos - 1)
    End Sub

    Public Overloads Overrides Sub CopyData(data_direction As DataDirection)

        ' Every CopyData call, in either direction, goes through this one field sequence.
        CopyDataVer10(data_direction)

    End Sub

    ''' <summary>
    ''' The same ordered list of fields serves both reading and writing, and the cursor Index starts
    ''' at 1. Changing the order, or adding a field, alters where every later field falls in
    ''' conv_buf.
    ''' </summary>
    Private Sub CopyDataVer10(data_direction As DataDirection)
        Dim i As Integer
        Dim Index As Integer = 1

        ' Alarm data is taken before any field is converted and is then handed to the struct,
        ' whichever direction is requested.
        GetAlarmsPart(Index, Net_Alarm)

        m_structMainScreen.SetAlaramInfo(Net_Alarm)

        ElementConverterA(conv_buf, m_structMainScreen.Status, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Broodin_zone, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Vent_Mode, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Vent_Stage_Pre, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Cycle, data_direction, Index)
        ' The loop always covers exactly four Light entries, unlike Curtains, whose count comes
        ' from its array length.
        For i = 0 To 3
            ElementConverterA(conv_buf, m_structMainScreen.Light(i), data_direction, Index)
        Next

        For i = 0 To m_structMainScreen.Curtains.Length - 1
            ElementConverterA(conv_buf, m_structMainScreen.Curtains(i), data_direction, Index)
        Next

        ' The loop covers a fixed 81 Outputs entries, indices 0 through 80, and does not use the
        ' array length.
        For i = 0 To 80 '81
            ElementConverterA(conv_buf, m_structMainScreen.Outputs(i), data_direction, Index)
        Next
        ElementConverterA(conv_buf, m_structMainScreen.Flock, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Day, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Time, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Cycle_Time, data_direction, Index)

        ElementConverterA(conv_buf, m_structMainScreen.Temp_Sensor, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Number_Of_Weights, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Temp_Offset, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Set_Temp, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Avg_Temp, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.House_Temp, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Tunnel_Temp, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.OutTemp, data_direction, Index)
        For i = 0 To m_structMainScreen.Temp_sensors.Length - 1
            ElementConverterA(conv_buf, m_structMainScreen.Temp_sensors(i), data_direction, Index)
        Next

        ' Only the first two entries of Emrg_Temp and Hum_Sensors are converted.
        ElementConverterA(conv_buf, m_structMainScreen.Emrg_Temp(0), data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Emrg_Temp(1), data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Hum_Sensors(0), data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Hum_Sensors(1), data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Wind_Child_temp, data_direction, Index)

        ElementConverterA(conv_buf, m_structMainScreen.CO2, data_direction, Index)
        ' The attic value added by this subtype sits between CO2 and Pressure in the sequence.
        ElementConverterA(conv_buf, m_structMainScreen.AtticTemperature, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Pressure, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.target_Pressure, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Feed_Suplly, data_direction, Index)
        ElementConverterA(conv_buf, m_structMainScreen.Water_Suplly, data_direction, Index)

        ElementConverterA(conv_buf, m_structMainScreen.Weight, data_direction, Index)

        ' Feed_Inv is converted last, with its count taken from the struct's own array.
        For i = 0 To m_structMainScreen.Feed_Inv.Length - 1
            ElementConverterA(conv_buf, m_structMainScreen.Feed_Inv(i), data_direction, Index)
        Next

    End Sub

    ''' <summary>
    ''' Adds an attic temperature field to the inherited screen struct. Its constructor passes the
    ''' silo count straight to the base struct.
    ''' </summary>
    Protected Class MainScreenFor405_Struct
        Inherits Controller_403_Tables.MainScreen.MainScreen_Struct

        Public AtticTemperature As Short

        Public Sub New(NumberOfSilos As Integer)
            MyBase.New(NumberOfSilos)

        End Sub

    End Class

End Class
