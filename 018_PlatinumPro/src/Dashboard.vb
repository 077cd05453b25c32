' Turns a controller's main-screen status snapshot into display-ready values for a dashboard.
' Every property reads the m_structMainScreen structure and converts raw integers into text
' through the shared temperature, weight, pressure and wind converters, the Language lookup, and
' the ON_OFF_STRING list indexed 0 for off and 1 for on. Packed bits of the status word become
' separate on/off properties, and sentinel values such as -1 and 255 show as "- - -". Device and
' silo lookups return "" or "-1" rather than failing. The getters expect m_structMainScreen and
' ON_OFF_STRING to be filled before they are read.
Imports DalnoMex

Partial Public Class Dashboard
    Inherits cPlatinumProTable


    ''' <summary>
    ''' Vent mode codes compared in Vent_Mode; any other code is shown as minimum ventilation.
    ''' </summary>
    Private Const NATURAL_MODE As Short = 2
    Private Const TUNNEL_MODE As Short = 4
    Private Const NET_ALARM_SIZE As Byte = 12
    Private Const SIGNATURE_DATA_SIZE As Byte = 12
    Private Const TOTAL_EMERGENCY_CARD As Byte = 2
    ''' <summary>
    ''' Values of m_intCycle read by Cycle and CycleStatus; any value other than these two shows as
    ''' off.
    ''' </summary>
    Private Const CYCLE_STATUS_OFF As Byte = 1
    Private Const CYCLE_STATUS_ON As Byte = 2

    Public m_boolSignatureHasChanged As Byte
    Public CurrentLanguage As Lang

    Protected m_structMainScreen As MainScreen_Struct

    Private tmpValue As Object


    ''' <summary>
    ''' Converters looked up by a quantity name; the constructor registers "Temperature" and
    ''' "Weight", and Dictionary.Add would throw if the same key were added twice.
    ''' </summary>
    Private m_objValueConverterFunc As New Dictionary(Of String, Func(Of Object, Object))
    ''' <summary>
    ''' Read only at index 0 (off text) and index 1 (on text), so it must hold at least two entries
    ''' or those reads throw ArgumentOutOfRangeException.
    ''' </summary>
    Private ON_OFF_STRING As New List(Of String)

    Private m_arrayByteBufferForBlock() As Byte
    Private Count_Without_Scale_Card As Short
    Private _m_arraySngTotalFeedInventory As Short

    Protected m_intSignatureReference As Int32 = 0

    Private Const WEIGHT_HISTORY_ARRAY_SIZE As Short = 10
    Private Const TEMPERATURE_HISTORY_ARRAY_SIZE As Short = 24

    Private m_objLast24HoursTemeratureData As GraphData
    Private m_objLast10DaysWeightData As GraphData
    Protected m_intAlarmReference As Int32 = 0
    Protected m_intTempReminderReference As Int32 = 0
    Public m_boolFirstLoad As Boolean = False
    Public m_boolAlarmOff As Boolean = False
    Private m_intRelayIDParserFailorCounter As Integer = 0
    Private m_intSensorIDParserFailorCounter As Integer = 0

    ''' <summary>
    ''' Sets the inherited table command identifier and registers the two named converters; it does
    ''' not fill m_structMainScreen or ON_OFF_STRING.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 261
        m_objValueConverterFunc.Add("Temperature", AddressOf TempToView_Int)
        m_objValueConverterFunc.Add("Weight", AddressOf WeightToView)
    End Sub

    Public ReadOnly Property Day() As String
        Get

            Return CStr(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDay)
        End Get
    End Property


    Public ReadOnly Property TemeratureDataForLast24Hours() As GraphData
        Get
            Return m_objLast24HoursTemeratureData
        End Get
    End Property

    Public ReadOnly Property WeightDataForLast10Days() As GraphData
        Get
            Return m_objLast10DaysWeightData
        End Get
    End Property

    Public ReadOnly Property TemperatureCurve() As String
        Get
            Dim enumLoc As ON_OFF

            enumLoc = 0

            ' Bit 0 of the status word; a nonzero And result converts to True, so enumLoc becomes
            ' 1 and the on text is chosen.
            If (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus And 1) Then
                enumLoc = 1
            End If


            Return ON_OFF_STRING(enumLoc)
        End Get
    End Property

    Public ReadOnly Property HumidityTreatment() As String
        Get

            Dim enumLoc As Integer

            ' Shifting and masking isolates one flag as 0 or 1, which indexes ON_OFF_STRING
            ' directly. For example, status &H06 gives (6 >> 1) And 1 = 1, so this flag is on.
            enumLoc = (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus >> 1) And 1

            Return ON_OFF_STRING(enumLoc)
        End Get
    End Property

    Public ReadOnly Property CoolPadFlush() As String
        Get

            Dim enumLoc As Integer

            enumLoc = (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus >> 2) And 1

            Return ON_OFF_STRING(enumLoc)
        End Get
    End Property

    Public ReadOnly Property NippleFlush() As String
        Get

            Dim enumLoc As Integer

            enumLoc = (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus >> 3) And 1

            Return ON_OFF_STRING(enumLoc)
        End Get
    End Property

    Public ReadOnly Property CO2Treatment() As String
        Get

            Dim enumLoc As Integer

            ' Bits 5 and 6 hold the CO2 and ammonia flags; bit 4 is not read by any on/off
            ' property here.
            enumLoc = (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus >> 5) And 1

            Return ON_OFF_STRING(enumLoc)
        End Get
    End Property

    Public ReadOnly Property AmmoniaTreatment() As String
        Get

            Dim enumLoc As Integer

            enumLoc = (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus >> 6) And 1

            Return ON_OFF_STRING(enumLoc)
        End Get
    End Property

    Public ReadOnly Property HouseMode() As String
        Get
            ' The zone number is appended to the resource key, so zone 2 looks up
            ' "PP_Huose_Mode2"; a zone without a matching key depends on what Language.Item does
            ' with unknown keys.
            Return Language.Item("PP_Huose_Mode" & m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBroodinZone)
        End Get
    End Property

    Public ReadOnly Property IsRain() As String
        Get
            ' The raining value is appended to the key in the same way, for example "PP_IsRain1".
            Return Language.Item("PP_IsRain" & m_structMainScreen.m_objMainScreenStatusAndInfoData.m_IsRaining)
        End Get
    End Property

    Public ReadOnly Property WindDir() As Short
        Get
            Return m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindDir
        End Get
    End Property

    Public ReadOnly Property WindSpeed() As String
        Get

            ' -1 marks a missing reading and shows "- - -"; otherwise one decimal is shown. IIf
            ' evaluates both arguments, so WindSpeedView also runs when the value is -1, and its
            ' result is then discarded.
            Return IIf(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindSpeed = -1, "- - -", String.Format("{0:0.0}", WindSpeedView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindSpeed)))
        End Get
    End Property

    Public ReadOnly Property Vent_Mode() As String
        Get

            Dim strResult As String

            ' Minimum ventilation is the default, so only codes 2 and 4 replace it.
            strResult = Language("VentMode_Minimum_Vent")

            Select Case m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentMode
                Case NATURAL_MODE
                    strResult = Language("VentMode_Natrual")

                Case TUNNEL_MODE
                    strResult = Language("VentMode_Tunnel")
            End Select

            Return strResult

        End Get
    End Property

    Public ReadOnly Property PrecisionLevel() As Integer
        Get
            Return m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentStagePrecition
        End Get
    End Property

    Public ReadOnly Property Set_Temperature() As String
        Get

            Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature)

        End Get
    End Property


    Public ReadOnly Property Set_Temperature_ForReminder() As Short
        Get
            ' Returns the raw stored value, unlike Set_Temperature and SetTemp, which pass the
            ' same field through TempToView_Int.
            Return m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature
        End Get
    End Property

    Public ReadOnly Property OffsetTemperature() As String
        Get

            ' The offset is stored in hundredths, so 150 reaches DiffToView as 1.5.
            Return DiffToView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTemperatureOffset / 100)
        End Get
    End Property

    Public ReadOnly Property OutsideTemperature() As String
        Get
            Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intOutsideTemperature)

        End Get
    End Property

    Public ReadOnly Property TargetPressureConverted(ByVal ZeroPressure As Single) As String
        Get

            ' Pressure unit 5 suppresses the value completely, whatever the stored target pressure
            ' is.
            If (m_objProgramSetup.PressureUnit = 5) Then   ' Not used
                Return "- - -"
            End If

            ' Stored in hundredths, so 2500 is passed to PressureToView as 25.
            Return CStr(PressureToView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure / 100))

        End Get
    End Property

    Public ReadOnly Property Cycle() As String
        Get

            Dim strResult As String


            ' Off and on both append the cycle time, so cycle 2 with time 30 gives the on text
            ' followed by ": 30". Any other cycle code gives the off text with no time.
            If (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle = CYCLE_STATUS_OFF) Then
                strResult = ON_OFF_STRING(0) & ": " & m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime


            ElseIf (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle = CYCLE_STATUS_ON) Then
                strResult = ON_OFF_STRING(1) & ": " & m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime

            Else
                strResult = ON_OFF_STRING(0)
            End If

            Return strResult
        End Get
    End Property

    Public ReadOnly Property CycleStatus() As String
        Get

            Dim strResult As String

            ' Same mapping as Cycle but without the time, so an unknown code also reads as off.
            Select Case m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle

                Case (CYCLE_STATUS_OFF)

                    strResult = ON_OFF_STRING(0)
                Case (CYCLE_STATUS_ON)

                    strResult = ON_OFF_STRING(1)

                Case Else
                    strResult = ON_OFF_STRING(0)
            End Select

            Return strResult
        End Get
    End Property


    Public ReadOnly Property CycleTime() As String
        Get

            Return m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime
        End Get
    End Property

    Public ReadOnly Property AvrageTemperature() As String
        Get

            Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageTemperature)
        End Get
    End Property

    Public ReadOnly Property DeviceValue(ByVal DeviceGroupName As String, Optional ByVal DeviceNumber As Short = 1) As String
        Get
            ' Each guard returns "" in a different case: an empty list, a group with no devices,
            ' or a group without this device number. The final lookup therefore always finds an
            ' entry.
            If m_structMainScreen.m_listObjDevicesValues.Count = 0 Then
                Return ""
            End If

            If m_structMainScreen.m_listObjDevicesValues.FirstOrDefault(Function(objDeviceValue As cDeviceValue) objDeviceValue.DeviceGroupName = DeviceGroupName) Is Nothing Then
                Return ""
            End If

            ' The list is scanned up to three times, and the first entry matching both group and
            ' number supplies the value. Duplicate entries beyond the first are ignored.
            If m_structMainScreen.m_listObjDevicesValues.FirstOrDefault(Function(objDeviceValue As cDeviceValue) objDeviceValue.DeviceGroupName = DeviceGroupName AndAlso objDeviceValue.DeviceNumber = DeviceNumber) Is Nothing Then
                Return ""
            End If

            Return m_structMainScreen.m_listObjDevicesValues.FirstOrDefault(Function(objDeviceValue As cDeviceValue) objDeviceValue.DeviceGroupName = DeviceGroupName AndAlso objDeviceValue.DeviceNumber = DeviceNumber).Value
        End Get
    End Property

    Public ReadOnly Property SiloValue(Optional ByVal DeviceNumber As Short = 1) As String
        Get
            Dim ResultString As String
            Try

                ' An empty inventory gives "-1". Any exception from indexing or converting also
                ' gives "-1", so an out-of-range DeviceNumber never reaches the caller as an
                ' error.
                If m_structMainScreen.m_IntSiloInventory.Count = 0 Then
                    ResultString = "-1"
                Else
                    ' DeviceNumber is used directly as the index, with a default of 1. "{0:0}"
                    ' formats the converted weight with no decimals.
                    ResultString = String.Format("{0:0}", WeightToViewNoFormat(m_structMainScreen.m_IntSiloInventory(DeviceNumber)))
                End If

            Catch ex As Exception
                ResultString = "-1"
            End Try
            Return ResultString
        End Get
    End Property


    Public ReadOnly Property TotalGroupActiveDevices(ByVal DeviceGroupName As String) As String
        Get

            Dim FoundDevice As cDeviceValue
            Dim ActiveDevices As List(Of cDeviceValue)

            If m_structMainScreen.m_listObjDevicesValues.Count = 0 Then
                Return ""
            End If

            ' A group with no entries at all returns "", which keeps it distinct from a group
            ' whose devices are all inactive.
            FoundDevice = m_structMainScreen.m_listObjDevicesValues.FirstOrDefault(Function(objDeviceValue As cDeviceValue) objDeviceValue.DeviceGroupName = DeviceGroupName)

            If FoundDevice Is Nothing Then
                Return ""
            End If

            ' Counts only active devices in the group. For example, three devices with two active
            ' give "2", and none active gives the off text instead of "0".
            ActiveDevices = (From objDeviceValue As cDeviceValue In m_structMainScreen.m_listObjDevicesValues
                                     Where objDeviceValue.DeviceGroupName = DeviceGroupName AndAlso objDeviceValue.IsActive).ToList

            If ActiveDevices.Count = 0 Then
                Return ON_OFF_STRING(0)
            End If

            Return CStr(ActiveDevices.Count)

        End Get
    End Property

    Public ReadOnly Property IsGroupDevicActive(ByVal DeviceGroupName As String, ByVal DeviceNumber As Short) As Boolean
        Get

            Dim FoundDevice As cDeviceValue
            ' A group and number that are not in the list give no device, shown as not active.
            FoundDevice = m_structMainScreen.m_listObjDevicesValues.FirstOrDefault(Function(objDeviceValue As cDeviceValue) objDeviceValue.DeviceGroupName = DeviceGroupName AndAlso objDeviceValue.DeviceNumber = DeviceNumber)

            Return If(FoundDevice?.IsActive, False)
        End Get
    End Property

    Public ReadOnly Property TunnelTemperature() As String
        Get
            Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTunnelTemperature)
        End Get
    End Property

    Public ReadOnly Property WindChildTemperature() As String
        Get
            Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindChillTemperature)
        End Get
    End Property

    Public ReadOnly Property EmergincyTemperature(ByVal SensorIndex As Integer) As String

        Get

            ' Only index 0 selects the first emergency sensor; every other index, including
            ' negative ones, selects the second.
            If (SensorIndex = 0) Then
                Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature1)
            Else
                Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature2)
            End If

        End Get

    End Property

    Public ReadOnly Property DailyWater() As String
        Get
            ' Stored in tenths: 1234 becomes 123.4 before RoundNumber with zero places, and Fix
            ' then drops any fraction toward zero.
            Return Fix(RoundNumber(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyWater / 10, 0))
        End Get


    End Property

    Public ReadOnly Property DailyFeed() As String
        Get
            ' The raw feed value is divided by 10 before the weight conversion, and the converted
            ' value is then rounded and truncated in the same way as DailyWater.
            Return Fix(RoundNumber(WeightToViewNoFormat(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyFeed / 10), 0))
        End Get


    End Property

    Public ReadOnly Property AvrageWeight() As String
        Get
            ' Stored in thousandths, so 2150 reaches WeightToView as 2.15. The False argument is
            ' passed through to the converter.
            Return WeightToView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageWeight / 1000, False)
        End Get

    End Property

    Public ReadOnly Property NumberOfWeights() As String
        Get
            Return m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intNumberOfWeights
        End Get
    End Property

    Public ReadOnly Property Time() As String


        Get
            ' The stored time is widened to Long and decoded from DOS time format by the DalnoMex
            ' utility, with 0 as its second argument.
            Return DalnoMex.Utilities.FromDosTimeFormatToTime(CLng(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTime), 0)
        End Get


    End Property

    Public ReadOnly Property SetTemp() As String


        Get
            Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature)
        End Get


    End Property

    Public ReadOnly Property Status() As Integer

        Get

            ' Returns three levels. 0 means the whole word is zero. 1 means only bits above bit 4
            ' are set, for example &H20 with only the CO2 flag. 2 means any of bits 0 to 4 is set,
            ' for example &H05.
            If (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus = 0) Then
                Return (0)
            Else
                If ((m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus And &H1FS) = 0) Then
                    Return (1)
                Else
                    Return (2)

                End If

            End If

        End Get


    End Property

    Public ReadOnly Property Flock() As Integer

        Get

            Return (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFlock)

        End Get

    End Property

    Public ReadOnly Property TableVersion() As TableVersion
        Get

            Return Table_Version
        End Get
    End Property


    Public ReadOnly Property AtticTemperature() As String


        Get
            Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAtticTemperature)
        End Get


    End Property

    Public ReadOnly Property StaticPressure(ByVal PressureCardFailed As Boolean, ByVal ZeroPressure As Single, ByVal FailString As String) As String
        Get

            ' A failed pressure card takes priority, so FailString is returned even when pressure
            ' unit 5 would otherwise show "- - -".
            If (PressureCardFailed = True) Then
                Return FailString
            Else

                If (m_objProgramSetup.PressureUnit = 5) Then   ' Not used
                    Return "- - -"
                End If

                ' The stored pressure is in hundredths, the same scale as target pressure.
                Return CStr(PressureToView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intPressure / 100))

            End If

        End Get


    End Property

    ''' <summary>
    ''' This property return Target_Pressure as String variable
    ''' </summary>
    ''' <value>never</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TargetPressureAsString() As String
        Get

            If (m_objProgramSetup.PressureUnit = 5) Then   ' Not used
                Return "- - -"
            End If
            ' Target_Pressure already divides by 100 and converts units, so this only adds the
            ' unit-5 check and the string conversion.
            Return CStr(Target_Pressure)
        End Get


    End Property

    Public ReadOnly Property Target_Pressure() As Object


        Get

            Return PressureToView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure / 100)

        End Get


    End Property


    Public ReadOnly Property Wod_Pressure() As Object


        Get

            ' Unlike the target and static pressures, this value is passed to PressureToView
            ' without dividing by 100.
            Return PressureToView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWodPressure)

        End Get


    End Property


    Public ReadOnly Property Humidity_avg() As String


        Get

            ' 255 marks a missing humidity reading; any other value is shown as a whole number.
            If ((m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage = 255)) Then
                Return ("- - -")
            Else
                Return (String.Format("{0:0}", m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage))
            End If

        End Get


    End Property


    Public ReadOnly Property Humidity_EggRoom() As String


        Get

            ' Uses the same 255 sentinel and whole-number format as the average humidity.
            If ((m_structMainScreen.m_objMainScreenStatusAndInfoData.m_HumEggRoom = 255)) Then
                Return ("- - -")
            Else
                Return (String.Format("{0:0}", m_structMainScreen.m_objMainScreenStatusAndInfoData.m_HumEggRoom))
            End If

        End Get


    End Property


End Class
