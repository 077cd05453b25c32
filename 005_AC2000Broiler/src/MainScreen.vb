' Holds one controller main-screen table as a single object and copies it between that object and
' the inherited conv_buf. InitializeTable chooses one of four nested classes by table version;
' each class extends the one before it. CopyData then sends the work to one of three copy
' routines, and each routine walks the fields in a fixed order. The properties read the copied
' values back: relay outputs by index, a vent-mode label worked out from vent_level, and
' per-sensor temperatures. InitializeTable must run before CopyData for version 3 and later,
' because the copy routines cast main_screen to the version class, and CType throws
' InvalidCastException on the base object the constructor creates.
Imports SolnoLio
Imports DalnoMex

Public Class MainScreen
    Inherits cAC2000Table

    ''' <summary>
    ''' Typed as the base class so it can hold any of the four nested classes; fields added by later
    ''' versions are reached through CType on this field.
    ''' </summary>
    Private main_screen As MainScreen_Struct
    ''' <summary>
    ''' Stored only through the Time property; no copy routine here reads or writes it.
    ''' </summary>
    Private m_strControllerTime As String

    Sub New()
        ' Sets the inherited table command ID. The base struct made here is only a placeholder
        ' until InitializeTable replaces it with the class for the actual version.
        m_intTableCommandID = Tablesi.MainScreen
        main_screen = New MainScreen_Struct()
    End Sub
    ''' <summary>
    ''' Returns Outputs(index) converted to RelayStatus. Outputs holds 28 bytes, so index must be 0
    ''' to 27 or the array access throws IndexOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Output(ByVal index As Integer, primery As Byte) As RelayStatus
        Get
            Return CType(main_screen.Outputs(index), RelayStatus)
        End Get
    End Property

    ''' <summary>
    ''' Hands back the live object rather than a copy, because the nested classes are reference
    ''' types. Callers therefore see later CopyData results and can cast it to the version class
    ''' themselves.
    ''' </summary>
    Public ReadOnly Property l As MainScreen_Struct
        Get
            Return main_screen
        End Get
    End Property
    ''' <summary>
    ''' The label is Tunnel only when TunnelLevel is positive and vent_level has reached it. For
    ''' example, TunnelLevel 5 with vent_level 6 gives Tunnel. With TunnelLevel 0 the label is
    ''' always the minimum-vent text, whatever vent_level holds.
    ''' </summary>
    Public ReadOnly Property VentMode As String
        Get
            ' Both labels are looked up in Language by the enum member's name, so renaming a
            ' Vent_Mode member changes the lookup key.
            Dim result As String = CStr(Language(Vent_Mode.MinimumVent.ToString))
            If (main_screen.vent_level >= Me.TunnelLevel And Me.TunnelLevel > 0) Then
                result = CStr(Language(Vent_Mode.Tunnel.ToString))
            End If
            Return result
        End Get
    End Property

    Public Property Time As String
        Get
            Return m_strControllerTime
        End Get
        Set(value As String)
            m_strControllerTime = value
        End Set
    End Property
    ''' <summary>
    ''' The version is read only after the base call returns. Versions 0 to 2 share the base layout,
    ''' and any version not listed, including ones newer than 5, gets MainScreen_Version5. Each call
    ''' builds a new object, so values copied earlier are dropped.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Select Case m_enumTableVersion
            Case TableVersion.Ver_0, TableVersion.Ver_1, TableVersion.Ver_2
                main_screen = New MainScreen_Struct()
            Case TableVersion.Ver_3
                main_screen = New MainScreen_StructForWindChill()
            Case TableVersion.Ver_4
                main_screen = New MainScreen_Version4()
            Case Else
                main_screen = New MainScreen_Version5()
        End Select

    End Sub
    ''' <summary>
    ''' Versions 0 to 3 share CopyDataVer, which adds the wind-chill field itself for version 3. Any
    ''' other unlisted version uses the version 5 layout, which matches what InitializeTable creates
    ''' for it.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case m_enumTableVersion
            Case TableVersion.Ver_0, TableVersion.Ver_1, TableVersion.Ver_2, TableVersion.Ver_3
                CopyDataVer(data_direction)
            Case TableVersion.Ver_4
                CopyDataVer4(data_direction)
            Case Else
                CopyDataVer5(data_direction)

        End Select


    End Sub


    Public Sub CopyDataVer(ByVal data_direction As DataDirection)
        Dim index As Integer
        ' i starts at 1 and is passed to every ElementConverter call together with the direction
        ' and IsBigEndian. The order of the calls below therefore sets the order of the fields in
        ' conv_buf, and reordering them would shift every later field.
        Dim i As Integer = 1
        Utilities.ElementConverter(conv_buf, main_screen.foggers, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.vent_level, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.heater, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.cooling, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.alarm, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.pressure_unit, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.growth_day, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.static_pressure, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.target_pressure, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.inside_temp, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.target, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.heat_temp, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.cool_temp, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.temp_out, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.humidity, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.humidity_out, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.target_humidity, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.daily_feed, data_direction, i, Me.IsBigEndian)
        ' weight is declared as weight(2), so this loop copies three Short values.
        For index = 0 To main_screen.weight.Length - 1
            Utilities.ElementConverter(conv_buf, main_screen.weight(index), data_direction, i, Me.IsBigEndian)
        Next
        Utilities.ElementConverter(conv_buf, main_screen.daily_water, data_direction, i, Me.IsBigEndian)
        ' Only version 3 carries WindChill at the end. The cast holds because InitializeTable
        ' created MainScreen_StructForWindChill for that version.
        If (m_enumTableVersion = TableVersion.Ver_3) Then
            Utilities.ElementConverter(conv_buf, CType(main_screen, MainScreen_StructForWindChill).WindChill, data_direction, i, Me.IsBigEndian)
        End If
    End Sub
    Public Sub CopyDataVer4(ByVal data_direction As DataDirection)
        Dim index As Integer
        Dim i As Integer = 1
        Utilities.ElementConverter(conv_buf, main_screen.foggers, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.vent_level, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.heater, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.cooling, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.alarm, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.pressure_unit, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.growth_day, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.static_pressure, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.target_pressure, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.inside_temp, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.target, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.heat_temp, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.cool_temp, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.temp_out, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.humidity, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.humidity_out, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.target_humidity, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.daily_feed, data_direction, i, Me.IsBigEndian)
        For index = 0 To main_screen.weight.Length - 1
            Utilities.ElementConverter(conv_buf, main_screen.weight(index), data_direction, i, Me.IsBigEndian)
        Next
        Utilities.ElementConverter(conv_buf, main_screen.daily_water, data_direction, i, Me.IsBigEndian)
        ' Version 4 keeps the earlier layout unchanged and appends wind chill, then CO2 sensor,
        ' then CO2 target. The order of these three casts fixes their order in the buffer.
        Utilities.ElementConverter(conv_buf, CType(main_screen, MainScreen_StructForWindChill).WindChill, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, CType(main_screen, MainScreen_Version4).CO2Sensor, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, CType(main_screen, MainScreen_Version4).CO2Target, data_direction, i, Me.IsBigEndian)
    End Sub
    Public Sub CopyDataVer5(ByVal data_direction As DataDirection)
        Dim index As Integer
        Dim half_temp_sensor As Byte
        Dim i As Integer = 1
        Utilities.ElementConverter(conv_buf, main_screen.foggers, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.vent_level, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.heater, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.cooling, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.alarm, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.pressure_unit, data_direction, i, Me.IsBigEndian)
        ' In version 5 the three humidity values move up to follow pressure_unit, and each is
        ' carried as one byte. The mask keeps the low byte, so 300 becomes 44, and a negative
        ' value also ends up between 0 and 255, which keeps CByte from overflowing.
        half_temp_sensor = CByte(main_screen.humidity And &HFF)
        Utilities.ElementConverter(conv_buf, half_temp_sensor, data_direction, i, Me.IsBigEndian)
        ' Writing the byte back makes the field hold the value that was actually copied: the
        ' buffer's value when reading, or the masked value when writing.
        main_screen.humidity = half_temp_sensor
        half_temp_sensor = CByte(main_screen.humidity_out And &HFF)
        Utilities.ElementConverter(conv_buf, half_temp_sensor, data_direction, i, Me.IsBigEndian)
        main_screen.humidity_out = half_temp_sensor
        half_temp_sensor = CByte(main_screen.target_humidity And &HFF)
        Utilities.ElementConverter(conv_buf, half_temp_sensor, data_direction, i, Me.IsBigEndian)
        main_screen.target_humidity = half_temp_sensor
        ' From here the order matches version 4, except that the humidity fields copied above are
        ' left out.
        Utilities.ElementConverter(conv_buf, main_screen.growth_day, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.static_pressure, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.target_pressure, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.inside_temp, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.target, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.heat_temp, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.cool_temp, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.temp_out, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, main_screen.daily_feed, data_direction, i, Me.IsBigEndian)
        For index = 0 To main_screen.weight.Length - 1
            Utilities.ElementConverter(conv_buf, main_screen.weight(index), data_direction, i, Me.IsBigEndian)
        Next
        Utilities.ElementConverter(conv_buf, main_screen.daily_water, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, CType(main_screen, MainScreen_StructForWindChill).WindChill, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, CType(main_screen, MainScreen_Version4).CO2Sensor, data_direction, i, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, CType(main_screen, MainScreen_Version4).CO2Target, data_direction, i, Me.IsBigEndian)
        ' Six temperature readings follow the CO2 fields; the count comes from TOTAL_TEMP_SENSOR.
        For index = 0 To CType(main_screen, MainScreen_Version5).TemperatureSensorsRead.Length - 1
            Utilities.ElementConverter(conv_buf, CType(main_screen, MainScreen_Version5).TemperatureSensorsRead(index), data_direction, i, Me.IsBigEndian)
        Next
    End Sub


    ''' <summary>
    ''' Plain public fields in the same order that CopyDataVer walks them; each later version class
    ''' inherits these and appends its own fields.
    ''' </summary>
    Public Class MainScreen_Struct
        Public foggers As Byte
        Public vent_level As Byte
        Public heater As Byte
        Public cooling As Byte
        Public alarm As Byte
        Public pressure_unit As Byte
        Public growth_day As Short
        Public static_pressure As Short
        Public target_pressure As Short
        Public inside_temp As Short
        Public target As Short
        Public heat_temp As Short
        Public cool_temp As Short
        Public temp_out As Short
        Public humidity As Short
        Public humidity_out As Short
        Public target_humidity As Short
        Public daily_feed As Short
        ''' <summary>
        ''' Upper bound 2, so there are three entries.
        ''' </summary>
        Public weight(2) As Short
        Public daily_water As UShort
        ''' <summary>
        ''' 28 bytes (0 to 27) read by the default Output property; none of the copy routines here
        ''' fill it.
        ''' </summary>
        <VBFixedArray(27)> Public Outputs(27) As Byte
    End Class
    Public Class MainScreen_StructForWindChill
        Inherits MainScreen_Struct
        Public WindChill As UShort
    End Class
    Public Class MainScreen_Version4
        Inherits MainScreen_StructForWindChill
        Public CO2Sensor As Short
        Public CO2Target As Short
    End Class
    Public Class MainScreen_Version5
        Inherits MainScreen_Version4
        ''' <summary>
        ''' Sizes TemperatureSensorsRead to six entries, indices 0 to 5, which is also the loop
        ''' bound in CopyDataVer5.
        ''' </summary>
        Public Const TOTAL_TEMP_SENSOR As Short = 6
        Public TemperatureSensorsRead() As Short = New Short(TOTAL_TEMP_SENSOR - 1) {}


        ''' <summary>
        ''' Declared without a type, so it returns Object: either the string "- - -" or a Double. A
        ''' raw value of 25500 or more gives the dash string. Otherwise the value is divided by 100
        ''' and rounded to one decimal with midpoints away from zero, so 2347 gives 23.5 and -512
        ''' gives -5.1.
        ''' </summary>
        Public ReadOnly Property TemperatureSensor_1
            Get

                If TemperatureSensorsRead(0) >= 25500 Then
                    Return "- - -"
                End If
                Return Math.Round(TemperatureSensorsRead(0) / 100, 1, MidpointRounding.AwayFromZero)
            End Get
        End Property
        ''' <summary>
        ''' Same rule as TemperatureSensor_1, applied to the second reading (index 1).
        ''' </summary>
        Public ReadOnly Property TemperatureSensor_2
            Get
                If TemperatureSensorsRead(1) >= 25500 Then
                    Return "- - -"
                End If
                Return Math.Round(TemperatureSensorsRead(1) / 100, 1, MidpointRounding.AwayFromZero)
            End Get
        End Property
        ''' <summary>
        ''' Same rule, applied to index 2.
        ''' </summary>
        Public ReadOnly Property TemperatureSensor_3
            Get
                If TemperatureSensorsRead(2) >= 25500 Then
                    Return "- - -"
                End If
                Return Math.Round(TemperatureSensorsRead(2) / 100, 1, MidpointRounding.AwayFromZero)
            End Get
        End Property
        ''' <summary>
        ''' Same rule, applied to index 3.
        ''' </summary>
        Public ReadOnly Property TemperatureSensor_4
            Get
                If TemperatureSensorsRead(3) >= 25500 Then
                    Return "- - -"
                End If
                Return Math.Round(TemperatureSensorsRead(3) / 100, 1, MidpointRounding.AwayFromZero)
            End Get
        End Property
        ''' <summary>
        ''' Same rule, applied to index 4.
        ''' </summary>
        Public ReadOnly Property TemperatureSensor_5
            Get
                If TemperatureSensorsRead(4) >= 25500 Then
                    Return "- - -"
                End If
                Return Math.Round(TemperatureSensorsRead(4) / 100, 1, MidpointRounding.AwayFromZero)
            End Get
        End Property
        ''' <summary>
        ''' Same rule, applied to index 5, the last of the TOTAL_TEMP_SENSOR entries.
        ''' </summary>
        Public ReadOnly Property TemperatureSensor_6
            Get
                If TemperatureSensorsRead(5) >= 25500 Then
                    Return "- - -"
                End If
                Return Math.Round(TemperatureSensorsRead(5) / 100, 1, MidpointRounding.AwayFromZero)
            End Get
        End Property

    End Class


End Class
