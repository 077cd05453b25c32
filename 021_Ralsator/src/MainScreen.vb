' Holds one main-screen snapshot in one of three versioned structures and turns its raw numbers
' into display text. CopyData picks the structure that matches Table_Version (6, 7 or 8) and moves
' its fields in a fixed order through conv_buf with ElementConverterA, after GetAlarmsPart has
' handled the alarm block. The read-only properties read back from that same structure, mostly
' through the untyped ai property, and decode bit flags, sentinel values and scaled numbers into
' strings with the language, temperature, weight and pressure helpers. Table_Version must be set,
' and the matching structure prepared by InitializeTable, before data is copied or read. The
' grid-related overrides at the end do nothing.
Option Explicit On 
Imports System.Collections.Generic
Imports SolnoLio.cPlatinumTable
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class MainScreen
    Inherits SolnoLio.cPlatinumTable

#Region "Members"
    ''' <summary>
    ''' Structure used when Table_Version is 6; the next two serve versions 7 and 8. For any other
    ''' version, ai falls back to the version 8 structure, but the Select blocks without a Case Else
    ''' return the type's default instead.
    ''' </summary>
    Dim main_screen As MainScreen_Struct
    Dim main_screen_Ver_3 As MainScreen_Ver_3_Struct
    Dim main_screen_Ver_8 As MainScreen_Ver_8_Struct
    ''' <summary>
    ''' Shared scratch Object that several getters overwrite with the raw value they just read, so
    ''' comparisons such as "= 10000" and the later conversions are late-bound.
    ''' </summary>
    Dim tmpValue As Object

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Only sets the inherited command ID and table name; the version-specific structures are
    ''' chosen later from Table_Version by InitializeTable and CopyData.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 121
        m_strTableName = "MAIN SCREEN"
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Declared without a type, so it returns Object and every ai.Member below is resolved at run
    ''' time by name; a member missing from the selected structure fails only when it is read.
    ''' Unknown versions map to the version 8 structure.
    ''' </summary>
    Private ReadOnly Property ai()
        Get
            Select Case Table_Version
                Case 6 : Return main_screen
                Case 7 : Return main_screen_Ver_3
                Case 8 : Return main_screen_Ver_8
                Case Else : Return main_screen_Ver_8
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Default property, so callers can write screen(i). Index -1 short-circuits to False before
    ''' any array is touched; other indexes go straight into Outputs, whose copy loops fill entries
    ''' 0 to 80.
    ''' </summary>
    Default Public ReadOnly Property is_relay_status_on(ByVal relay_index As Short) As Boolean
        Get
            If relay_index = -1 Then Return False
            Dim RelayValue As RelayStatus
            Select Case Table_Version
                Case 6 : RelayValue = main_screen.Outputs(relay_index)
                Case 7 : RelayValue = main_screen_Ver_3.Outputs(relay_index)
                Case 8 : RelayValue = main_screen_Ver_8.Outputs(relay_index)
            End Select

            ' Both ON and MANUAL count as energized, so a relay forced on by hand reads the same
            ' as one switched on automatically.
            If RelayValue = DalnoMex.RelayStatus.ON Or RelayValue = DalnoMex.RelayStatus.MANUAL Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property Net_Alarm() As SolnoLio.cNetAlarm
        Get
            Return ai.Net_Alarm
        End Get
    End Property
    Public ReadOnly Property Day() As String
        Get
            Return ai.Day
        End Get
    End Property

    ''' <summary>
    ''' Bit 0 of Status picks the language key: Status = 5 (binary 101) gives vls = 1 and key
    ''' "PP_On_Off1", while Status = 4 gives "PP_On_Off0".
    ''' </summary>
    Public ReadOnly Property TemperatureCurve() As String
        Get
            Dim vls As Integer = 0
            If (ai.Status And 1) Then vls = 1
            Return LangCollection("PP_On_Off" & vls)
        End Get
    End Property

    ''' <summary>
    ''' Bit 1 of Status, isolated by shifting first (&gt;&gt; binds tighter than And): Status = 6
    ''' gives (6 &gt;&gt; 1) And 1 = 1.
    ''' </summary>
    Public ReadOnly Property HumidityTreatment() As String
        Get
            Dim vls As Integer
            vls = (ai.Status >> 1 And 1)
            Return Language("PP_On_Off" & vls)
        End Get
    End Property

    ''' <summary>
    ''' Bit 2 of Status; with Status = 5, (5 &gt;&gt; 2) And 1 = 1, so the "on" text is shown.
    ''' NippleFlush below reads bit 3 the same way.
    ''' </summary>
    Public ReadOnly Property CoolPadFlush() As String
        Get
            Dim vls As Integer
            vls = (ai.Status >> 2 And 1)
            Return Language("PP_On_Off" & vls)
        End Get
    End Property

    Public ReadOnly Property NippleFlush() As String
        Get
            Dim vls As Integer
            vls = (ai.Status >> 3 And 1)
            Return Language("PP_On_Off" & vls)
        End Get
    End Property

    ''' <summary>
    ''' The raw Broodin_zone value is appended to the key, so a zone of 2 looks up "PP_Huose_Mode2";
    ''' a value with no matching key depends on what Language returns.
    ''' </summary>
    Public ReadOnly Property HouseMode() As String
        Get
            HouseMode = Language("PP_Huose_Mode" & ai.Broodin_zone)
        End Get
    End Property

    ''' <summary>
    ''' Starts from the minimum-vent text and replaces it only for mode 2 or 4; every other value,
    ''' including 0, 1 and 3, shows as minimum vent.
    ''' </summary>
    Public ReadOnly Property Vent_Mode() As String
        Get
            Dim vls As Object
            Vent_Mode = Language("VentMode_Minimum_Vent")
            vls = ai.Vent_Mode
            Select Case vls
                Case 2 : Vent_Mode = Language("VentMode_Natrual")
                Case 4 : Vent_Mode = Language("VentMode_Tunnel")
            End Select
        End Get
    End Property

    Public ReadOnly Property PrecisionLevel() As Integer
        Get
            Return ai.Vent_Stage_Pre
        End Get
    End Property


    ''' <summary>
    ''' Passes the raw Set_Temp through TempToView_Int for display; the next property returns the
    ''' same raw value unconverted, as a Short.
    ''' </summary>
    Public ReadOnly Property Set_Temperature() As String
        Get
            tmpValue = ai.Set_Temp
            Return TempToView_Int(tmpValue)
        End Get
    End Property

    Public ReadOnly Property Set_Temperature_ForReminder() As Short
        Get
            tmpValue = ai.Set_Temp
            Return CShort(tmpValue)
        End Get
    End Property

    Public ReadOnly Property OffsetTemperature() As String
        Get
            'Values are delivered times 100 (Example 3 stands for 0.03)
            tmpValue = ai.Temp_Offset / 100
            ' For example, a raw 250 becomes 2.5, which is then formatted by DiffToView as a
            ' difference rather than an absolute temperature.
            Return DiffToView(CSng(tmpValue))
        End Get
    End Property

    ''' <summary>
    ''' The unit check comes first and returns "---" without spaces, unlike the "- - -" used
    ''' elsewhere; otherwise target_Pressure is converted against the caller's zero reference.
    ''' </summary>
    Public ReadOnly Property TargetPressureConverted(ByVal ZeroPressure As Single) As String
        Get
            If _PressureUnit = PressureUnits.NONE Then
                Return "---"
            End If
            Dim pressure As Object = ai.target_Pressure
            pressure = Pressure_Convert(CSng(pressure), ZeroPressure, 2)
            Return CStr(pressure)
        End Get
    End Property

    ''' <summary>
    ''' Raw target_Pressure as a Single, with no unit conversion and no zero offset, unlike
    ''' TargetPressureConverted.
    ''' </summary>
    Public ReadOnly Property Target_Pressure() As Single
        Get
            tmpValue = (ai.target_Pressure)
            Return CSng(tmpValue)
        End Get
    End Property

    ''' <summary>
    ''' Cycle 1 shows the "off" text with the cycle time appended, Cycle 2 shows the "on" text with
    ''' the time, and any other value shows the "off" text alone.
    ''' </summary>
    Public ReadOnly Property Cycle() As String
        Get
            If ai.Cycle = 1 Then
                Return Language("PP_On_Off0") & ": " & ai.Cycle_Time
            ElseIf ai.Cycle = 2 Then
                Return Language("PP_On_Off1") & ": " & ai.Cycle_Time
            Else
                Return Language("PP_On_Off0")
            End If
        End Get
    End Property

    Public ReadOnly Property AvrageTemperature() As String
        Get
            tmpValue = ai.Avg_Temp
            Return TempToView_Int(tmpValue)
        End Get
    End Property

    ''' <summary>
    ''' A raw 10000 is displayed as "- - -" instead of being converted; the tunnel, wind chill and
    ''' emergency readings below follow the same rule.
    ''' </summary>
    Public ReadOnly Property OutsideTemperature() As String
        Get

            Dim vls As Object = ai.OutTemp

            If vls = 10000 Then
                Return "- - -"
            Else
                Return TempToView_Int(vls)
            End If
        End Get
    End Property

    Public ReadOnly Property TunnelTemperature() As String
        Get
            tmpValue = ai.Tunnel_Temp
            If tmpValue = 10000 Then
                Return "- - -"
            Else
                Return TempToView_Int(tmpValue)
            End If
        End Get
    End Property

    Public ReadOnly Property WindChildTemperature() As String
        Get
            tmpValue = ai.Wind_Child_temp
            If tmpValue = 10000 Then
                Return "- - -"
            Else
                Return TempToView_Int(tmpValue)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only indexes 0 and 1 of Emrg_Temp are filled by the copy routines.
    ''' </summary>
    Public ReadOnly Property EmergincyTemperature(ByVal SensorIndex As Integer) As String
        Get
            If ai.Emrg_Temp(SensorIndex) = 10000 Then
                Return "- - -"
            Else
                Return TempToView_Int(ai.Emrg_Temp(SensorIndex))
            End If
        End Get
    End Property

    ''' <summary>
    ''' A raw -10 is displayed as "- - -"; any other value is stored in tenths, so 553 becomes
    ''' "55.3".
    ''' </summary>
    Public ReadOnly Property HumiditySensorsValue(ByVal SensorIndex As Integer) As String
        Get
            If ai.Hum_Sensors(SensorIndex) = -10 Then
                Return "- - -"
            Else
                Return String.Format("{0:0.0}", ai.Hum_Sensors(SensorIndex) / 10)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Rounds the raw water total to zero decimals with RoundNumber, then Fix drops any remaining
    ''' fraction, so the string has no decimal part.
    ''' </summary>
    Public ReadOnly Property DailyWater() As String
        Get
            Return Fix(RoundNumber(CDbl(ai.Water_Suplly), 0))
        End Get
    End Property

    ''' <summary>
    ''' Converts the feed total to the current weight unit first and then rounds, so the whole
    ''' number reflects the displayed unit and not the raw one.
    ''' </summary>
    Public ReadOnly Property DailyFeed() As String
        Get
            Return Fix(RoundNumber(CDbl(WeightToViewNoFormat(ai.Feed_Suplly)), 0))
        End Get
    End Property

    Public ReadOnly Property AvrageWeight() As String
        Get
            Return WeightToView(ai.Weight, False)
        End Get
    End Property

    Public ReadOnly Property NumberOfWeights() As String
        Get
            Return CStr(ai.Number_Of_Weights)
        End Get
    End Property

    ''' <summary>
    ''' Order of checks matters: a failed pressure card returns the caller's FailString even when no
    ''' pressure unit is set, and only then does the NONE unit give "- - -".
    ''' </summary>
    Public ReadOnly Property StaticPressure(ByVal PressureCardFailed As Boolean, ByVal ZeroPressure As Single, ByVal FailString As String) As String
        Get
            Dim pressure
            If PressureCardFailed Then Return FailString
            If _PressureUnit = PressureUnits.NONE Then
                Return "- - -"
            End If
            pressure = Pressure_Convert(CSng(ai.Pressure), ZeroPressure, 2)
            Return CStr(pressure)
        End Get
    End Property

    ''' <summary>
    ''' An index past the sensor array comes back from TempSensor as 10000 and so shows "- - -".
    ''' Otherwise, bit SensorIndex of Temp_Sensor chooses plain or bracketed output: with
    ''' Temp_Sensor = 6 (binary 110), sensor 1 shows plain and sensor 0 shows in parentheses.
    ''' </summary>
    Public ReadOnly Property TemperatureSensorStatus(ByVal SensorIndex As Integer) As String
        Get
            If TempSensor(SensorIndex) = 10000 Then
                Return "- - -"
            Else
                'Check if the corresponding bit inside the Temp_Sensor is 1
                If (ai.Temp_Sensor >> SensorIndex And 1) = 1 Then
                    Return TempToView_Int(TempSensor(SensorIndex))
                Else
                    Return "(" & TempToView_Int(TempSensor(SensorIndex)) & ")"
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Has no Case Else, so for a version other than 6, 7 or 8 it returns Nothing.
    ''' </summary>
    Public ReadOnly Property TempSensors() As Short()
        Get
            Select Case Table_Version
                Case 6 : Return main_screen.Temp_sensors
                Case 7 : Return main_screen_Ver_3.Temp_sensors
                Case 8 : Return main_screen_Ver_8.Temp_sensors
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Bounds-checks the index against the stored array and returns 10000 when it is too large,
    ''' which callers treat like an empty reading; negative indexes are not checked.
    ''' </summary>
    Public ReadOnly Property TempSensor(ByVal index As Integer) As Short
        Get
            Select Case Table_Version
                Case 6
                    If index > main_screen.Temp_sensors.Length - 1 Then
                        Return 10000
                    Else
                        Return main_screen.Temp_sensors(index)
                    End If
                Case 7
                    If index > main_screen_Ver_3.Temp_sensors.Length - 1 Then
                        Return 10000
                    Else
                        Return main_screen_Ver_3.Temp_sensors(index)
                    End If
                Case 8
                    If index > main_screen_Ver_8.Temp_sensors.Length - 1 Then
                        Return 10000
                    Else
                        Return main_screen_Ver_8.Temp_sensors(index)
                    End If
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Versions 6 and 7 keep a numeric Timer converted by FromNumToTime, while version 8 keeps a
    ''' Time field that is decoded with FromDosTimeFormatToTime.
    ''' </summary>
    Public ReadOnly Property Time() As String
        Get
            Select Case Table_Version
                Case 6 : Return FromNumToTime(main_screen.Timer)
                Case 7 : Return FromNumToTime(main_screen_Ver_3.Timer)
                Case 8 : Return FromDosTimeFormatToTime(main_screen_Ver_8.Time, Date_Part.Time)
                Case Else : Return "---"
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Builds a new two-element array whose entries stay 0 unless the matching humidity reading is
    ''' not -10. For version 6, and any unknown version, both entries stay 0.
    ''' </summary>
    Public ReadOnly Property HumiditySensorStatus() As EXIST_STATUS()
        Get
            Dim vls(1) As Byte
            Select Case Table_Version
                Case 7
                    If Not main_screen_Ver_3.Hum_Sensors(0) = -10 Then vls(0) = EXIST_STATUS.EXIST
                    If Not main_screen_Ver_3.Hum_Sensors(1) = -10 Then vls(1) = EXIST_STATUS.EXIST
                Case 8
                    If Not main_screen_Ver_8.Hum_Sensors(0) = -10 Then vls(0) = EXIST_STATUS.EXIST
                    If Not main_screen_Ver_8.Hum_Sensors(1) = -10 Then vls(1) = EXIST_STATUS.EXIST
            End Select
            Return vls
        End Get
    End Property

    ''' <summary>
    ''' No bounds check here; an index outside the Outputs array raises the usual array exception.
    ''' </summary>
    Public ReadOnly Property Output(ByVal index As Integer) As RelayStatus
        Get
            Select Case Table_Version
                Case 6 : Return main_screen.Outputs(index)
                Case 7 : Return main_screen_Ver_3.Outputs(index)
                Case 8 : Return main_screen_Ver_8.Outputs(index)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Array.Copy fills a fresh Byte array, so callers that change the result do not alter the
    ''' stored structure. For an unknown version, vls is never allocated and Nothing is returned.
    ''' </summary>
    Public ReadOnly Property Outputs() As RelayStatus()
        Get
            Dim vls() As Byte
            Select Case Table_Version
                Case 6 : ReDim vls(main_screen.Outputs.Length - 1) : Array.Copy(main_screen.Outputs, vls, vls.Length)
                Case 7 : ReDim vls(main_screen_Ver_3.Outputs.Length - 1) : Array.Copy(main_screen_Ver_3.Outputs, vls, vls.Length)
                Case 8 : ReDim vls(main_screen_Ver_8.Outputs.Length - 1) : Array.Copy(main_screen_Ver_8.Outputs, vls, vls.Length)
            End Select
            Return vls

        End Get
    End Property

    ''' <summary>
    ''' With no alarms counted the status is NO_ERROR. Otherwise, zero in the low five bits of
    ''' Alarm_Info means SOLVED_ALARM: Alarm_Info = 768 (count 3, low bits 0) is solved, while 786
    ''' (low bits 18) is active.
    ''' </summary>
    Public ReadOnly Property Global_Alarm_Status() As Alarm_Status
        Get
            If AlarmCount = 0 Then Return Alarm_Status.NO_ERROR
            Select Case Table_Version
                Case 6 : If (main_screen.Net_Alarm.Alarm_Info And 31) = 0 Then Return Alarm_Status.SOLVED_ALARM
                Case 7 : If (main_screen_Ver_3.Net_Alarm.Alarm_Info And 31) = 0 Then Return Alarm_Status.SOLVED_ALARM
                Case 8 : If (main_screen_Ver_8.Net_Alarm.Alarm_Info And 31) = 0 Then Return Alarm_Status.SOLVED_ALARM
            End Select
            Return Alarm_Status.ACTIVE_ALARM
        End Get
    End Property

    ''' <summary>
    ''' The alarm count sits in bits 8 to 15 of Alarm_Info, so Alarm_Info = 786 shifts to 3 and the
    ''' mask keeps 3.
    ''' </summary>
    Public ReadOnly Property AlarmCount() As Integer
        Get
            Select Case Table_Version
                Case 6 : Return (CShort(main_screen.Net_Alarm.Alarm_Info >> 8)) And 255
                Case 7 : Return (CShort(main_screen_Ver_3.Net_Alarm.Alarm_Info >> 8)) And 255
                Case 8 : Return (CShort(main_screen_Ver_8.Net_Alarm.Alarm_Info >> 8)) And 255
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Converts the feeder inventory to the current weight unit and formats it with no decimals, so
    ''' 12.6 becomes "13". Only indexes 0 and 1 are copied in.
    ''' </summary>
    Public ReadOnly Property Feeder(ByVal index As Integer) As String
            Get
                Return String.Format("{0:0}", WeightToViewNoFormat(ai.Feed_Inv(index)))
            End Get
        End Property

    ''' <summary>
    ''' Only the version 8 layout carries a flock number; every other version reports -999.
    ''' </summary>
    Public ReadOnly Property Flock() As Integer
            Get
                Select Case Table_Version
                    Case 8 : Return main_screen_Ver_8.Flock
                    Case Else : Return -999
                End Select
            End Get
        End Property

        Public ReadOnly Property TableVersion() As TableVersion
            Get
                Return CType(Table_Version, TableVersion)
            End Get
        End Property

        ''' <summary>
        ''' Any exception, such as an index outside Curtains or a value that does not fit a Byte, is
        ''' caught, and the property then returns the default 0.
        ''' </summary>
        Public ReadOnly Property CurtainPosition(ByVal CurtainIndex As Integer) As Byte
            Get
                Try
                    CurtainPosition = CByte(ai.Curtains(CurtainIndex))
                Catch ex As Exception
                    Exit Try
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Returns whatever ai.Curtains holds, passed through the Object scratch field, so the
        ''' result is the structure's array as stored.
        ''' </summary>
        Public ReadOnly Property Curtains() As Byte()
            Get
                tmpValue = ai.Curtains
                Return tmpValue
            End Get
        End Property

        ''' <summary>
        ''' The copy routines fill Light entries 0 to 3; other indexes are not bounds-checked.
        ''' </summary>
        Public ReadOnly Property LightStatus(ByVal LightIndex As Integer) As Byte
            Get
                Return ai.Light(LightIndex)
            End Get
        End Property

#End Region

#Region "Methods And Functions"
        ''' <summary>
        ''' The base call runs first, and Table_Version is read only after it. Just one structure,
        ''' the one for that version, gets Initialize; an unknown version leaves all three
        ''' untouched, although ai would still read the version 8 one.
        ''' </summary>
        Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
            MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
            Select Case Table_Version
                Case 6 : main_screen.Initialize()
                Case 7 : main_screen_Ver_3.Initialize()
                Case 8 : main_screen_Ver_8.Initialize()
            End Select
        End Sub

        ''' <summary>
        ''' Dispatches on Table_Version alone; an unknown version copies nothing, and the structures
        ''' keep their previous contents.
        ''' </summary>
        Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

            Select Case Table_Version
                Case 6 : CopyDataVer6(data_direction)
                Case 7 : CopyDataVer7(data_direction)
                Case 8 : CopyDataVer8(data_direction)
            End Select

        End Sub

        ''' <summary>
        ''' The calls share char_num, which starts at 1, so their order is the field layout in
        ''' conv_buf. Moving, adding or removing a call shifts every later field, and the same order
        ''' must hold in both data directions.
        ''' </summary>
        Private Sub CopyDataVer6(ByVal data_direction As DataDirection)
            Dim i, char_num As Integer
            char_num = 1

            ' The alarm block is handled first, at the start of the buffer, and before Status.
            GetAlarmsPart(char_num, main_screen.Net_Alarm)
            ElementConverterA(conv_buf, main_screen.Status, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Broodin_zone, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Vent_Mode, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Vent_Stage_Pre, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Cycle, data_direction, char_num)

            ' Light always takes exactly four entries, whereas Curtains and Temp_sensors below
            ' take as many entries as their arrays hold.
            For i = 0 To 3
                ElementConverterA(conv_buf, main_screen.Light(i), data_direction, char_num)
            Next

            For i = 0 To main_screen.Curtains.Length - 1
                ElementConverterA(conv_buf, main_screen.Curtains(i), data_direction, char_num)
            Next

            ' Outputs always takes 81 entries (0 to 80), whatever the array's length.
            For i = 0 To 80
                ElementConverterA(conv_buf, main_screen.Outputs(i), data_direction, char_num)
            Next
            ' Only the version 6 layout has this Dummy element between the outputs and Day.
            ElementConverterA(conv_buf, main_screen.Dummy, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen.Day, data_direction, char_num)
            ' Version 6 stores a numeric Timer here, which the Time property decodes with
            ' FromNumToTime.
            ElementConverterA(conv_buf, main_screen.Timer, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Cycle_Time, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen.Temp_Sensor, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Number_Of_Weights, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Temp_Offset, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Set_Temp, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Avg_Temp, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.House_Temp, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Tunnel_Temp, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.OutTemp, data_direction, char_num)

            ' The number of sensor readings depends on the array's length, so the structure's
            ' Initialize decides how many slots the buffer holds here.
            For i = 0 To main_screen.Temp_sensors.Length - 1
                ElementConverterA(conv_buf, main_screen.Temp_sensors(i), data_direction, char_num)
            Next

            ElementConverterA(conv_buf, main_screen.Emrg_Temp(0), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Emrg_Temp(1), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Hum_Sensors(0), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Hum_Sensors(1), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Wind_Child_temp, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen.Pressure, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.target_Pressure, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen.Feed_Suplly, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Water_Suplly, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Weight, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen.Feed_Inv(0), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen.Feed_Inv(1), data_direction, char_num)
        End Sub

        ''' <summary>
        ''' Same order as version 6, except that no Dummy element follows the outputs, so Day and
        ''' every field after it come one element earlier in the buffer.
        ''' </summary>
        Private Sub CopyDataVer7(ByVal data_direction As DataDirection)
            Dim i, char_num As Integer
            char_num = 1

            GetAlarmsPart(char_num, main_screen_Ver_3.Net_Alarm)
            ElementConverterA(conv_buf, main_screen_Ver_3.Status, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Broodin_zone, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Vent_Mode, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Vent_Stage_Pre, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Cycle, data_direction, char_num)

            For i = 0 To 3
                ElementConverterA(conv_buf, main_screen_Ver_3.Light(i), data_direction, char_num)
            Next

            For i = 0 To main_screen_Ver_3.Curtains.Length - 1
                ElementConverterA(conv_buf, main_screen_Ver_3.Curtains(i), data_direction, char_num)
            Next

            For i = 0 To 80
                ElementConverterA(conv_buf, main_screen_Ver_3.Outputs(i), data_direction, char_num)
            Next

            ElementConverterA(conv_buf, main_screen_Ver_3.Day, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Timer, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Cycle_Time, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen_Ver_3.Temp_Sensor, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Number_Of_Weights, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Temp_Offset, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Set_Temp, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Avg_Temp, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.House_Temp, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Tunnel_Temp, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.OutTemp, data_direction, char_num)

            For i = 0 To main_screen_Ver_3.Temp_sensors.Length - 1
                ElementConverterA(conv_buf, main_screen_Ver_3.Temp_sensors(i), data_direction, char_num)
            Next

            ElementConverterA(conv_buf, main_screen_Ver_3.Emrg_Temp(0), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Emrg_Temp(1), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Hum_Sensors(0), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Hum_Sensors(1), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Wind_Child_temp, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen_Ver_3.Pressure, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.target_Pressure, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen_Ver_3.Feed_Suplly, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Water_Suplly, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Weight, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen_Ver_3.Feed_Inv(0), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_3.Feed_Inv(1), data_direction, char_num)
        End Sub

        ''' <summary>
        ''' Differs from version 7 only after the outputs: Flock is inserted before Day, and a Time
        ''' field takes the place of Timer.
        ''' </summary>
        Private Sub CopyDataVer8(ByVal data_direction As DataDirection)
            Dim i, char_num As Integer
            char_num = 1

            GetAlarmsPart(char_num, main_screen_Ver_8.Net_Alarm)
            ElementConverterA(conv_buf, main_screen_Ver_8.Status, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Broodin_zone, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Vent_Mode, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Vent_Stage_Pre, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Cycle, data_direction, char_num)

            For i = 0 To 3
                ElementConverterA(conv_buf, main_screen_Ver_8.Light(i), data_direction, char_num)
            Next

            For i = 0 To main_screen_Ver_8.Curtains.Length - 1
                ElementConverterA(conv_buf, main_screen_Ver_8.Curtains(i), data_direction, char_num)
            Next

            For i = 0 To 80
                ElementConverterA(conv_buf, main_screen_Ver_8.Outputs(i), data_direction, char_num)
            Next

            ' Flock is present only in this layout and is what the Flock property returns; other
            ' versions report -999.
            ElementConverterA(conv_buf, main_screen_Ver_8.Flock, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Day, data_direction, char_num)
            ' Time is stored in a DOS-style time format, which the Time property decodes with
            ' FromDosTimeFormatToTime.
            ElementConverterA(conv_buf, main_screen_Ver_8.Time, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Cycle_Time, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen_Ver_8.Temp_Sensor, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Number_Of_Weights, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Temp_Offset, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Set_Temp, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Avg_Temp, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.House_Temp, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Tunnel_Temp, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.OutTemp, data_direction, char_num)

            For i = 0 To main_screen_Ver_8.Temp_sensors.Length - 1
                ElementConverterA(conv_buf, main_screen_Ver_8.Temp_sensors(i), data_direction, char_num)
            Next

            ElementConverterA(conv_buf, main_screen_Ver_8.Emrg_Temp(0), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Emrg_Temp(1), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Hum_Sensors(0), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Hum_Sensors(1), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Wind_Child_temp, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen_Ver_8.Pressure, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.target_Pressure, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen_Ver_8.Feed_Suplly, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Water_Suplly, data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Weight, data_direction, char_num)

            ElementConverterA(conv_buf, main_screen_Ver_8.Feed_Inv(0), data_direction, char_num)
            ElementConverterA(conv_buf, main_screen_Ver_8.Feed_Inv(1), data_direction, char_num)
        End Sub

        Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean


        End Function

        ''' <summary>
        ''' This and the following overrides exit at once, so no rows, columns, data-table
        ''' conversion, structure update or validation happens for this table.
        ''' </summary>
        Public Overrides Sub SetRowsAndColsNum()
            Exit Sub
        End Sub

        Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
            Exit Sub
        End Sub

        Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
            Exit Sub
        End Sub

        Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
            Exit Sub
        End Sub

#End Region

    End Class
