' Holds one weather-station reading in weather_station and exchanges it with conv_buf. CopyData,
' for table version 1 only, converts the ten fields in a fixed order using the table's IsBigEndian
' byte order. The properties read or overwrite single fields in between. Through ConvBuffer a
' caller can set the buffer, run CopyData, then read the properties. A caller can also set the
' properties first and run CopyData in the other direction to fill the buffer.
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class WeatherStation
    Inherits cTable

    Dim weather_station As WeatherStation_Struct

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 6
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Setters change only weather_station; nothing reaches conv_buf until CopyData runs in the
    ''' direction that writes the struct out.
    ''' </summary>
    Public Property HouseNumber() As Byte
        Get
            Return weather_station.House_No
        End Get
        Set(value As Byte)
            weather_station.House_No = value
        End Set
    End Property

    Public Property Rain() As Byte
        Get
            Return weather_station.Rain
        End Get
        Set(value As Byte)
            weather_station.Rain = value
        End Set
    End Property

    Public Property RainFlow() As Short
        Get
            Return weather_station.Rain_Flow
        End Get
        Set(value As Short)
            weather_station.Rain_Flow = value
        End Set
    End Property

    Public Property DailyRain() As Short
        Get
            Return weather_station.Daily_Rain
        End Get
        Set(value As Short)
            weather_station.Daily_Rain = value
        End Set
    End Property

    Public Property Pressure() As Short
        Get
            Return weather_station.Pressure
        End Get
        Set(value As Short)
            weather_station.Pressure = value
        End Set
    End Property
    Public Property Radiation() As Short
        Get
            Return weather_station.Radiation
        End Get
        Set(value As Short)
            weather_station.Radiation = value
        End Set
    End Property

    Public Property WindDirection() As Short
        Get
            Return weather_station.Wind_Dir
        End Get
        Set(value As Short)
            weather_station.Wind_Dir = value
        End Set
    End Property

    Public Property WindSpeed() As Short
        Get
            Return weather_station.Wind_Speed
        End Get
        Set(value As Short)
            weather_station.Wind_Speed = value
        End Set
    End Property

    Public Property Humidity() As Short
        Get
            Return weather_station.Humidity
        End Get
        Set(value As Short)
            weather_station.Humidity = value
        End Set
    End Property
    Public Property Temperature() As Short
        Get
            Return weather_station.temp
        End Get
        Set(value As Short)
            weather_station.temp = value
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Returns and replaces the inherited conv_buf array itself, so whatever array a caller puts
    ''' here is the one CopyData converts next.
    ''' </summary>
    Public Property ConvBuffer() As Byte()
        Get
            Return conv_buf
        End Get
        Set(value As Byte())
            conv_buf = value
        End Set
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Versions other than 1 leave both the buffer and the struct unchanged.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' index is a cursor shared by all ten conversions. It starts at 1 and is not advanced
        ' here, so the call order is the record layout.
        Dim index As Integer = 1

        ' The wire order runs from temperature first to house number last, the reverse of the
        ' property list: eight Short fields, then the Byte fields Rain and House_No.
        ElementConverter(conv_buf, weather_station.temp, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, weather_station.Humidity, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, weather_station.Wind_Speed, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, weather_station.Wind_Dir, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, weather_station.Radiation, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, weather_station.Pressure, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, weather_station.Daily_Rain, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, weather_station.Rain_Flow, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, weather_station.Rain, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, weather_station.House_No, data_direction, index, IsBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    End Function

    Public Overloads Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overloads Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overloads Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
End Class
