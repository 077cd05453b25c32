' Holds one snapshot of the controller's main screen table and turns its raw values into display
' text. CopyData runs CopyDataVer9, which walks the shared conv_buf in one fixed field order,
' starting with the alarm part. The read-only properties then format those fields through language
' lookups and the temperature, weight and pressure helpers. InitializeTable must run before
' CopyData or any property, because it creates the struct and sizes the feed inventory by silo
' count. Missing readings use sentinels: 10000 (&H2710) for temperatures, -100 for humidity and -1
' for CO2, and these are shown as "- - -".
Imports SolnoLio
Imports DalnoMex
Public Class MainScreen
    Inherits cPlatinumTable
    ''' <summary>
    ''' There is no As clause, so the field is Object and every member access on it is late bound.
    ''' It stays Nothing until InitializeTable assigns it.
    ''' </summary>
    Protected m_structMainScreen 'As MainScreen_Struct
    ''' <summary>
    ''' Raw values of the Cycle byte. Cycle and CycleStatus treat any other value as off and show no
    ''' time.
    ''' </summary>
    Protected Const CYCLE_STATUS_OFF As Byte = 1
    Protected Const CYCLE_STATUS_ON As Byte = 2

    ''----------------------------------------------------------------------------------------
    ''Name: New
    ''Decription:Init the object
    ''----------------------------------------------------------------------------------------
    Sub New()
        MyBase.New()
        ' Fixed identity of this table, stored in fields of the base class.
        m_intTableCommandID = 121
        m_strTableName = "MAIN SCREEN"
    End Sub
    ''----------------------------------------------------------------------------------------
    ''Name: Is_Relay_Status_On
    ''Decription:Return if this relay is on
    ''----------------------------------------------------------------------------------------
    Default Public ReadOnly Property is_relay_status_on(ByVal relay_index As Short) As Boolean
        Get
            ' -1 returns False without touching Outputs. Any other index outside 0..80 throws.
            If relay_index = -1 Then
                Return False
            Else
                ' The stored byte is reinterpreted as a RelayStatus value.
                Dim ret As RelayStatus = CType(m_structMainScreen.Outputs(relay_index), RelayStatus)


                ' Only the manual and automatic on states count as on; every other status returns
                ' False.
                If ret = DalnoMex.RelayStatus.Manual_ON Or ret = DalnoMex.RelayStatus.Auto_ON Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property Net_Alarm() As cNetAlarm
        Get
            Return m_structMainScreen.Net_Alarm
        End Get
    End Property
    Public ReadOnly Property Day() As String
        Get
            Return m_structMainScreen.Day
        End Get
    End Property
    Public ReadOnly Property TemperatureCurve() As String
        Get
            Dim intValue As Integer = 0
            ' Status is a bit field: bit 0 is the temperature curve, bits 1, 2 and 3 follow below,
            ' and bit 5 is CO2. For example, Status = &H0B (binary 1011) shows curve on, humidity
            ' on, cool pad off and nipple flush on.
            If CBool(m_structMainScreen.Status And 1) Then
                intValue = 1
            End If


            ' The 0 or 1 is appended to the key, so "PP_On_Off0" is the off text and "PP_On_Off1"
            ' is the on text.
            Return language.Item("PP_On_Off" & intValue)
        End Get
    End Property
    Public ReadOnly Property HumidityTreatment() As String
        Get
            Dim intValue As Integer
            intValue = (m_structMainScreen.Status >> 1) And 1
            Return language.Item("PP_On_Off" & intValue)
        End Get
    End Property
    Public ReadOnly Property CoolPadFlush() As String
        Get
            Dim intValue As Integer
            intValue = (m_structMainScreen.Status >> 2) And 1
            Return language.Item("PP_On_Off" & intValue)
        End Get
    End Property
    Public ReadOnly Property NippleFlush() As String
        Get
            Dim intValue As Integer
            intValue = (m_structMainScreen.Status >> 3) And 1
            Return language.Item("PP_On_Off" & intValue)
        End Get
    End Property
    Public ReadOnly Property CO2Treatment() As String
        Get
            Dim intValue As Integer
            ' Bit 5 is read and bit 4 is not read by any property here.
            intValue = (m_structMainScreen.Status >> 5) And 1
            Return language.Item("PP_On_Off" & intValue)
        End Get
    End Property
    Public ReadOnly Property HouseMode() As String
        Get
            ' The raw byte is appended to the resource key as is, so every value the controller
            ' sends needs a matching key.
            Return language.Item("PP_Huose_Mode" & m_structMainScreen.Broodin_zone)
        End Get
    End Property
    Public ReadOnly Property Vent_Mode() As String
        Get
            ' Minimum vent is the result for every Vent_Mode value other than 2 and 4.
            Dim val As String = language.Item("VentMode_Minimum_Vent")

            Select Case m_structMainScreen.Vent_Mode
                Case 2
                    val = language.Item("VentMode_Natrual")
                Case 4
                    val = language.Item("VentMode_Tunnel")
                Case Else
                    ' Do nothing
            End Select
            Return val

        End Get
    End Property
    Public ReadOnly Property PrecisionLevel() As Integer
        Get
            Return m_structMainScreen.Vent_Stage_Pre
        End Get
    End Property

    Public ReadOnly Property Set_Temperature() As String
        Get
            Return TempToView_Int(m_structMainScreen.Set_Temp)
        End Get
    End Property
    Public ReadOnly Property Set_Temperature_ForReminder() As Short
        Get
            Return m_structMainScreen.Set_Temp
        End Get
    End Property

    Public ReadOnly Property OffsetTemperature() As String
        Get
            ' Temp_Offset is in hundredths, so a raw 150 reaches DiffToView as 1.5.
            Return DiffToView(m_structMainScreen.Temp_Offset / 100)
        End Get
    End Property

    Public ReadOnly Property TargetPressureConverted(ByVal ZeroPressure As Single) As String
        Get
            ' Unsupported units show dashes before any conversion is tried.
            If _PressureUnit = PressureUnits.NotSupported Then
                Return "- - -"
            End If

            Return Pressure_Convert(m_structMainScreen.target_Pressure, ZeroPressure, 2)
        End Get

    End Property
    ''' <summary>
    ''' There is no As clause, so this returns the raw Single as Object, not converted text.
    ''' </summary>
    Public Overridable ReadOnly Property Target_Pressure()
        Get
            Return m_structMainScreen.target_Pressure
        End Get
    End Property


    Public ReadOnly Property Cycle() As String
        Get
            ' For example, Cycle = 2 with Cycle_Time = 15 gives the on text followed by ": 15".
            If m_structMainScreen.Cycle = CYCLE_STATUS_OFF Then
                Return language.Item("PP_On_Off0") & ": " & m_structMainScreen.Cycle_Time
            ElseIf m_structMainScreen.Cycle = CYCLE_STATUS_ON Then
                Return language.Item("PP_On_Off1") & ": " & m_structMainScreen.Cycle_Time
            Else
                ' An unknown Cycle value shows the off text without the time.
                Return language.Item("PP_On_Off0")
            End If

        End Get
    End Property
    Public ReadOnly Property CycleStatus() As String
        Get
            If (m_structMainScreen.Cycle = CYCLE_STATUS_OFF) Then
                Return language.Item("PP_On_Off0")
            ElseIf (m_structMainScreen.Cycle = CYCLE_STATUS_ON) Then
                Return language.Item("PP_On_Off1")
            Else
                Return language.Item("PP_On_Off0")
            End If
        End Get
    End Property
    Public ReadOnly Property CycleTime() As String
        Get

            Return m_structMainScreen.Cycle_Time
        End Get
    End Property

    Public ReadOnly Property AvrageTemperature() As String
        Get
            Return TempToView_Int(m_structMainScreen.Avg_Temp)
        End Get
    End Property
    Public ReadOnly Property OutsideTemperature() As String
        Get
            ' 10000 marks a sensor with no reading.
            If m_structMainScreen.OutTemp = &H2710 Then
                Return "- - -"
            End If
            Return TempToView_Int(m_structMainScreen.OutTemp)
        End Get
    End Property
    Public ReadOnly Property TunnelTemperature() As String
        Get
            If m_structMainScreen.Tunnel_Temp = &H2710 Then
                Return "- - -"
            End If
            Return TempToView_Int(m_structMainScreen.Tunnel_Temp)
        End Get
    End Property

    Public ReadOnly Property WindChildTemperature() As String
        Get
            If m_structMainScreen.Wind_Child_temp = &H2710 Then
                Return "- - -"
            End If
            Return TempToView_Int(m_structMainScreen.Wind_Child_temp)
        End Get
    End Property
    Public ReadOnly Property EmergincyTemperature(ByVal SensorIndex As Integer) As String
        Get
            ' Emrg_Temp has two slots, so only SensorIndex 0 or 1 is valid; other values throw.
            If m_structMainScreen.Emrg_Temp(SensorIndex) = &H2710 Then
                Return "- - -"
            End If
            Return TempToView_Int(m_structMainScreen.Emrg_Temp(SensorIndex))

        End Get
    End Property

    Public Overridable ReadOnly Property HumiditySensorsValue(ByVal SensorIndex As Integer) As String
        Get
            ' The sentinel is checked on the raw value, so it stands for -1.00 after scaling.
            If m_structMainScreen.Hum_Sensors(SensorIndex) = -100 Then
                Return "- - -"
            End If

            ' The reading is in hundredths; for example, 6543 becomes 65.43 and is shown as
            ' "65.4".
            Return String.Format("{0:0.0}", m_structMainScreen.Hum_Sensors(SensorIndex) / 100)
        End Get
    End Property
    ''' <summary>
    ''' One slot a humidity sensor; a reading of -100 marks a missing sensor (as HumiditySensorsValue
    ''' shows it), and its slot keeps the enum's default value.
    ''' </summary>
    Public Overridable ReadOnly Property HumiditySensorStatus() As EXIST_STATUS()
        Get
            Dim sens(1) As EXIST_STATUS
            For i As Integer = 0 To 1
                If m_structMainScreen.Hum_Sensors(i) <> -100 Then sens(i) = EXIST_STATUS.EXIST
            Next
            Return sens
        End Get
    End Property
    Public ReadOnly Property DailyWater() As String
        Get

            ' Water_Suplly is in tenths. It is divided by 10, rounded to zero decimals by
            ' RoundNumber, stripped of any fraction by Fix, and the result is converted implicitly
            ' to String.
            Return Fix(RoundNumber(m_structMainScreen.Water_Suplly / 10, 0))
        End Get
    End Property
    Public ReadOnly Property DailyFeed() As String
        Get

            ' The tenths are converted to the display weight unit before rounding, so the whole
            ' number is in the user's unit.
            Return Fix(RoundNumber(WeightToViewNoFormat(m_structMainScreen.Feed_Suplly / 10), 0))
        End Get
    End Property
    Public ReadOnly Property AvrageWeight() As String
        Get
            ' Weight is in thousandths; for example, 2450 reaches WeightToView as 2.45.
            Return WeightToView(m_structMainScreen.Weight / 1000, False)
        End Get
    End Property
    Public ReadOnly Property NumberOfWeights() As String
        Get
            Return m_structMainScreen.Number_Of_Weights
        End Get
    End Property
    ''' <summary>
    ''' A failed pressure card takes priority over the unit check and returns the caller's own text.
    ''' </summary>
    Public Overridable ReadOnly Property StaticPressure(ByVal PressureCardFailed As Boolean, ByVal ZeroPressure As Single, ByVal FailString As String) As String
        Get
            If PressureCardFailed Then
                Return FailString
            End If
            If _PressureUnit = PressureUnits.NotSupported Then
                Return "- - -"
            End If

            Return Pressure_Convert(m_structMainScreen.Pressure, ZeroPressure, 2)


        End Get
    End Property
    Public ReadOnly Property TemperatureSensorStatus(ByVal SensorIndex As Integer) As String
        Get
            ' TempSensor returns 10000 for an index past the array, so such an index shows dashes
            ' instead of throwing; a negative index still throws.
            If Me.TempSensor(SensorIndex) = 10000 Then
                Return "- - -"
            End If
            ' Temp_Sensor is a mask with one bit per sensor. For example, with mask &H0F, sensor 3
            ' is enabled and sensor 4 is disabled. Disabled sensors still show their value, but in
            ' parentheses.
            Dim enable As Integer = (m_structMainScreen.Temp_Sensor >> SensorIndex) And 1
            If enable = 1 Then
                Return TempToView_Int(Me.TempSensor(SensorIndex))
            Else
                Return "(" & TempToView_Int(Me.TempSensor(SensorIndex)) & ")"
            End If
        End Get
    End Property

    Public ReadOnly Property TempSensors() As Short()
        Get
            Return m_structMainScreen.Temp_sensors
        End Get
    End Property
    Public ReadOnly Property TempSensor(ByVal index As Integer) As Short
        Get
            ' Temp_sensors has 18 slots (0..17). Any larger index returns the same 10000 sentinel
            ' as a missing reading.
            If index > m_structMainScreen.Temp_sensors.Length - 1 Then
                Return 10000
            End If

            Return m_structMainScreen.Temp_sensors(index)
        End Get
    End Property


    Public ReadOnly Property Time() As String
        Get
            Return Utilities.FromDosTimeFormatToTime(m_structMainScreen.Time)
        End Get
    End Property
    Public ReadOnly Property SetTemp() As String
        Get
            Return TempToView_Int(m_structMainScreen.Set_Temp)
        End Get

    End Property
    ''' <summary>
    ''' The setter is empty, so assigned values are discarded and the getter keeps returning the
    ''' copied value.
    ''' </summary>
    Public Overrides Property TargetPressure() As Single
        Get
            Return m_structMainScreen.target_Pressure
        End Get
        Set(ByVal value As Single)

        End Set
    End Property
    Public Overridable ReadOnly Property Output(ByVal index As Integer) As RelayStatus
        Get

            Return m_structMainScreen.Outputs(index)
        End Get
    End Property
    Public ReadOnly Property Outputs() As DalnoMex.RelayStatus()
        Get
            ' The bytes are copied into a new array, so changes made by the caller do not reach
            ' the stored outputs.
            Dim val(m_structMainScreen.Outputs.Length - 1) As Byte


            Array.Copy(m_structMainScreen.Outputs, val, val.Length)

            Return val
        End Get
    End Property
    Public ReadOnly Property Global_Alarm_Status() As Alarm_Status
        Get
            ' With no alarms counted, the result is 0 whatever the low bits hold.
            If AlarmCount = 0 Then
                Return 0
            End If
            ' Only the low five bits of Alarm_Info are tested.
            If (m_structMainScreen.Net_Alarm.Alarm_Info And &H1FS) = 0 Then
                Return Alarm_Status.Ignore
            Else
                Return Alarm_Status.Exists

            End If
        End Get
    End Property
    Public ReadOnly Property AlarmCount As Integer
        Get

            ' Bits 8–15 hold the count. For example, Alarm_Info = &H0301 gives a count of 3, and
            ' its low bits make Global_Alarm_Status return Exists.
            Return (m_structMainScreen.Net_Alarm.Alarm_Info >> 8) And &HFF

        End Get
    End Property
    Public Overridable ReadOnly Property Feeder(ByVal index As Integer)
        Get
            ' val is Object, so WeightToViewNoFormat receives the Single late bound. An index past
            ' the silo count throws.
            Dim val = Nothing


            val = m_structMainScreen.Feed_Inv(index)
            Return String.Format("{0:0}", WeightToViewNoFormat(val))
        End Get
    End Property
    Public ReadOnly Property Flock() As Integer
        Get
            Return m_structMainScreen.Flock
        End Get
    End Property
    Public ReadOnly Property TableVersion() As TableVersion
        Get
            Return Table_Version
        End Get
    End Property
    Public ReadOnly Property CurtainPosition(ByVal CurtainIndex As Integer) As Byte
        Get
            Return m_structMainScreen.Curtains(CurtainIndex)
        End Get
    End Property
    Public ReadOnly Property Curtains() As Byte()
        Get
            Return m_structMainScreen.Curtains
        End Get
    End Property
    Public ReadOnly Property CO2() As String
        Get
            ' IIf evaluates both branches and returns Object, which is then converted to String;
            ' -1 means no CO2 reading.
            Return IIf(m_structMainScreen.CO2 = -1, "- - -", m_structMainScreen.CO2)
        End Get
    End Property
    Public ReadOnly Property LightStatus(ByVal LightIndex As Integer) As Byte
        Get
            Return m_structMainScreen.Light(LightIndex)
        End Get
    End Property
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The argument is an upper bound for ReDim, so Feed_Inv gets exactly m_intNumberOfSilos
        ' elements; for example, 3 silos give indexes 0..2. This must follow the base call.
        m_structMainScreen = New MainScreen_Struct(m_intNumberOfSilos - 1)



    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' Only one buffer layout is used, whatever the data direction.
        Call CopyDataVer9(data_direction)


    End Sub
    ''' <summary>
    ''' Array sizes are fixed by their upper bounds: 4 lights, 8 curtains, 81 outputs and 18
    ''' temperature sensors. CopyDataVer9 depends on these sizes.
    ''' </summary>
    Protected Class MainScreen_Struct
        Public Net_Alarm As New cNetAlarm
        Public Status As Byte
        Public Broodin_zone As Byte
        Public Vent_Mode As Byte
        Public Vent_Stage_Pre As Byte
        Public Cycle As Byte
        Public Light(3) As Byte
        Public Curtains(7) As Byte
        Public Outputs(80) As Byte
        Public Flock As Short
        Public Day As Short
        Public Time As Short
        Public Cycle_Time As Short
        Public Temp_Sensor As Integer
        Public Number_Of_Weights As Short
        Public Temp_Offset As Short
        Public Set_Temp As Short
        Public Avg_Temp As Short
        Public House_Temp As Short
        Public Tunnel_Temp As Short
        Public OutTemp As Short
        Public Temp_sensors(17) As Short
        Public Emrg_Temp(1) As Short
        Public Hum_Sensors(1) As Short
        Public Wind_Child_temp As Short
        Public CO2 As Short

        Public Pressure As Single
        Public target_Pressure As Single

        Public Feed_Suplly As Single
        Public Water_Suplly As Single
        Public Weight As Single
        Public Feed_Inv() As Single

        Public Sub New(ByVal NumberOfSilos As Integer)
            ' Only Feed_Inv is sized at run time.
            ReDim Feed_Inv(NumberOfSilos)
        End Sub
        Public Sub SetAlaramInfo(ByVal AlarmInfo As cNetAlarm)
            ' The alarm object is replaced on every copy instead of being filled in place.
            Net_Alarm = AlarmInfo

        End Sub
    End Class
    Private Sub CopyDataVer9(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        ' index is the running position in conv_buf. The order of the calls below is the buffer
        ' layout, so inserting, removing or reordering a call moves every later field.
        Dim index As Integer = 1
        Dim AlarmInfo As New cNetAlarm
        ' The alarm part is converted first, before any field of the struct.
        Call GetAlarmsPart(index, AlarmInfo)
        m_structMainScreen.SetAlaramInfo(AlarmInfo)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Status, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Broodin_zone, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Vent_Mode, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Vent_Stage_Pre, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Cycle, data_direction, index)

        ' The loop runs a fixed 4 times, matching Light(3).
        For i = 0 To 3
            Utilities.ElementConverterA(conv_buf, m_structMainScreen.Light(i), data_direction, index)
        Next
        For i = 0 To m_structMainScreen.Curtains.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structMainScreen.Curtains(i), data_direction, index)
        Next
        ' The hard-coded 80 must stay equal to the upper bound of Outputs.
        For i = 0 To 80
            Utilities.ElementConverterA(conv_buf, m_structMainScreen.Outputs(i), data_direction, index)
        Next
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Flock, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Day, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Time, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Cycle_Time, data_direction, index)

        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Temp_Sensor, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Number_Of_Weights, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Temp_Offset, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Set_Temp, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Avg_Temp, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.House_Temp, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Tunnel_Temp, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.OutTemp, data_direction, index)
        For i = 0 To m_structMainScreen.Temp_sensors.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structMainScreen.Temp_sensors(i), data_direction, index)
        Next
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Emrg_Temp(0), data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Emrg_Temp(1), data_direction, index)

        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Hum_Sensors(0), data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Hum_Sensors(1), data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Wind_Child_temp, data_direction, index)

        Utilities.ElementConverterA(conv_buf, m_structMainScreen.CO2, data_direction, index)

        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Pressure, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.target_Pressure, data_direction, index)



        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Feed_Suplly, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Water_Suplly, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Weight, data_direction, index)

        Dim silos As Integer = m_structMainScreen.Feed_Inv.Length
        ' The buffer always has exactly two silo slots, whatever the silo count. Silos past the
        ' second are never exchanged. With one silo, the second slot is converted from and into a
        ' local zero that is never stored.
        Dim feedInv(1) As Single
        ' Only existing silos are staged, so a struct with fewer than two silos is never indexed
        ' out of range.
        For i = 0 To Math.Min(silos, 2) - 1
            feedInv(i) = m_structMainScreen.Feed_Inv(i)
        Next
        Utilities.ElementConverterA(conv_buf, feedInv(0), data_direction, index)
        Utilities.ElementConverterA(conv_buf, feedInv(1), data_direction, index)
        ' After reading from the buffer, the staged values are written back for the existing silos
        ' only.
        For i = 0 To Math.Min(silos, 2) - 1
            m_structMainScreen.Feed_Inv(i) = feedInv(i)
        Next

    End Sub

End Class
