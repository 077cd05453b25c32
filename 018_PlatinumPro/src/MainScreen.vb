' Decodes the controller's main-screen status table from the shared receive buffer into an
' in-memory model and exposes it to the screen as display-ready strings and numbers. CopyData
' picks a byte layout by table version. Each layout reads the alarm block, then a fixed run of
' status fields, then silo inventory from version 3 on, then relay and sensor records, passing one
' integer cursor ByRef from reader to reader. Relay and sensor records are rebuilt only when the
' received signature byte equals m_intSignatureReference, which the SignaturesHasChange property
' updates as a side effect. InitializeTable must run before any decode or property read, because
' it creates the version-specific model and the ON/OFF strings that most properties index into.
Imports System.Math
Imports DalnoMex
Imports SolnoLio
Imports System.Collections.Generic

''' <summary>
''' Every decode and every property works on the single MainScreen_Struct held in
''' m_structMainScreen; the raw bytes come from conv_buf and the device layout from
''' m_objDevicesGroupsManager, neither of which is declared in this class.
''' </summary>
Public Class MainScreen
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Vent mode codes compared in Vent_Mode; any other code, including 0, is shown as minimum
    ''' ventilation.
    ''' </summary>
    Private Const NATURAL_MODE As Short = &H2
    Private Const TUNNEL_MODE As Short = &H4
    Private Const NET_ALARM_SIZE As Byte = 12
    Private Const SIGNATURE_DATA_SIZE As Byte = 12
    Private Const TOTAL_EMERGENCY_CARD As Byte = 2
    ''' <summary>
    ''' Cycle codes compared in Cycle and CycleStatus; a value other than 1 or 2 is shown as OFF,
    ''' and Cycle then omits the cycle time.
    ''' </summary>
    Private Const CYCLE_STATUS_OFF As Byte = 1
    Private Const CYCLE_STATUS_ON As Byte = 2

    ''' <summary>
    ''' Replaced wholesale by InitializeTable; the class of its status object depends on the version
    ''' given there, so the CopyDataVerN routine chosen later must only touch fields that class has.
    ''' </summary>
    Protected m_structMainScreen As MainScreen_Struct
    Dim tmpValue As Object
    ''' <summary>
    ''' Handed to every cDeviceValue, whose SetValue looks up only the "Temperature" and "Weight"
    ''' keys, so both entries must exist before any device record is parsed.
    ''' </summary>
    Private m_objValueConverterFunc As New Dictionary(Of String, Func(Of Object, Object))
    ''' <summary>
    ''' Filled in InitializeTable with OFF first and ON second, so index 0 means OFF and index 1
    ''' means ON everywhere it is indexed; a second InitializeTable call appends another pair, and
    ''' indexes 0 and 1 keep the first pair.
    ''' </summary>
    Private ON_OFF_STRING As New List(Of String)
    Private m_arrayByteBufferForBlock As Byte()
    ''' <summary>
    ''' Recomputed on each ReadSensorsPart call and used as its loop bound, so it always reflects
    ''' the device map at the time of that decode.
    ''' </summary>
    Private Count_Without_Scale_Card As Short
    Private _m_arraySngTotalFeedInventory As Short
    ''' <summary>
    ''' Last signature value acknowledged through SignaturesHasChange; starts at 0, so device
    ''' records are parsed on a decode only when the controller's signature byte is 0 until the
    ''' first acknowledgement.
    ''' </summary>
    Protected m_intSignatureReference As Integer = 0
    ''' <summary>
    ''' Counts parse exceptions across decodes, since these fields live as long as the table object;
    ''' the readers log and reset them only when a count reaches exactly 10000.
    ''' </summary>
    Private m_intRelayIDParserFailorCounter As Integer = 0
    Private m_intSensorIDParserFailorCounter As Integer = 0

#Region "Constructors / Intializers"
    ''' <summary>
    ''' Sets the table command ID and registers the two display converters that device records use;
    ''' the model itself is not created until InitializeTable.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 121
        m_objValueConverterFunc.Add("Temperature", AddressOf TempToView_Int)
        m_objValueConverterFunc.Add("Weight", AddressOf WeightToView)
    End Sub

    ''' <summary>
    ''' Must run after the base initialisation, because m_objDevicesGroupsManager and
    ''' m_enumTableVersion are used right after it and the status model is built from that version.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ON_OFF_STRING.AddRange(New String() {Language.Item("PP_OFF"), Language.Item("PP_ONN")})
        Dim iMaxSilosCount As Short = m_objDevicesGroupsManager.MaxDevicesInGroup("Silo")
        ' A fresh struct drops any previously decoded alarms, devices and silo values, so
        ' properties read defaults until the next CopyData.
        m_structMainScreen = New MainScreen_Struct(m_enumTableVersion)
    End Sub
#End Region

#Region "CoppyData"
    ''' <summary>
    ''' Dispatches on Table_Version; a version outside 1 to 5 matches no case, so nothing is decoded
    ''' and the model keeps its previous contents.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case 2
                CopyDataVer2(data_direction)
            Case 3
                CopyDataVer3(data_direction)
            ' Versions 4 and 5 share one layout; the struct constructor likewise gives every
            ' version above 3 the Ver4 status class.
            Case 4, 5
                CopyDataVer4(data_direction)

        End Select
    End Sub

    ''' <summary>
    ''' The call order below is the byte order of the table; reordering, adding or removing a line
    ''' shifts every later field and the device records that follow.
    ''' </summary>
    Public Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        ' The cursor starts at 1 and is threaded ByRef through GetAlarmsPart, every
        ' ElementConverterA call and ReadDeviceData, so each read continues where the previous one
        ' stopped.
        Dim index As Integer = 1
        GetAlarmsPart(index, m_structMainScreen.m_objNet_Alarm)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyFeed, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyWater, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageWeight, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intPressure, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFlock, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDay, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTime, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intNumberOfWeights, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTemperatureOffset, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHouseTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTunnelTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intOutsideTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature1, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature2, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindChillTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAtticTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBroodinZone, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentMode, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentStagePrecition, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage, data_direction, index)
        ' The signature byte is the last static field; it must be read before the comparison
        ' below, which decides whether the device section is parsed at all.
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChange, data_direction, index)
        ' Equality means the current signature has already been acknowledged through
        ' SignaturesHasChange; on a mismatch the device section is skipped and
        ' m_listObjDevicesValues keeps the records from the last parse.
        If m_intSignatureReference = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChange Then
            ReadDeviceData(index)
        End If
    End Sub

    ''' <summary>
    ''' Same as version 1 except for three inserted fields: wind speed after average weight, wind
    ''' direction after day, and the rain flag just before the signature byte.
    ''' </summary>
    Public Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        Dim index As Integer = 1
        GetAlarmsPart(index, m_structMainScreen.m_objNet_Alarm)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyFeed, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyWater, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageWeight, data_direction, index)
        ' Only present from version 2 on; the status object must be
        ' MainScreenStatusAndInfoData_Ver2 or later for this late-bound field access to resolve.
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_WindSpeed, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intPressure, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFlock, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDay, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_WindDir, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTime, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intNumberOfWeights, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTemperatureOffset, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHouseTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTunnelTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intOutsideTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature1, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature2, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindChillTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAtticTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBroodinZone, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentMode, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentStagePrecition, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_IsRaining, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChange, data_direction, index)
        If m_intSignatureReference = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChange Then
            ReadDeviceData(index)
        End If
    End Sub

    ''' <summary>
    ''' Version 2 layout followed by a silo block that comes before the device section, so silo
    ''' values are parsed on every decode regardless of the signature.
    ''' </summary>
    Public Sub CopyDataVer3(ByVal data_direction As DalnoMex.DataDirection)
        Dim index As Integer = 1
        GetAlarmsPart(index, m_structMainScreen.m_objNet_Alarm)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyFeed, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyWater, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageWeight, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_WindSpeed, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intPressure, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFlock, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDay, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_WindDir, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTime, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intNumberOfWeights, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTemperatureOffset, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHouseTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTunnelTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intOutsideTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature1, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature2, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindChillTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAtticTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBroodinZone, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentMode, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentStagePrecition, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_IsRaining, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChange, data_direction, index)
        ' Cleared before ReadSiloPart because Dictionary.Add throws on an existing key, which
        ' would otherwise make every silo of the second decode fail.
        m_structMainScreen.m_IntSiloInventory.Clear()
        ReadSiloPart(index)
        If m_intSignatureReference = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChange Then
            ReadDeviceData(index)
        End If
    End Sub

    ''' <summary>
    ''' Version 3 layout with one extra field, the pressure stored in m_WodPressure, placed between
    ''' wind speed and pressure.
    ''' </summary>
    Public Sub CopyDataVer4(ByVal data_direction As DalnoMex.DataDirection)

        Dim index As Integer = 1
        GetAlarmsPart(index, m_structMainScreen.m_objNet_Alarm)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyFeed, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyWater, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageWeight, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_WindSpeed, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_WodPressure, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intPressure, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFlock, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDay, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_WindDir, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTime, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intNumberOfWeights, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTemperatureOffset, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHouseTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTunnelTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intOutsideTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature1, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature2, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindChillTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAtticTemperature, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBroodinZone, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentMode, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentStagePrecition, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_IsRaining, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChange, data_direction, index)

        ' Logs the cursor after the static part, which shows where the silo block starts for the
        ' current layout.
        Utilities.WriteLoggerFile("Main screen", "CopyDataVer4", 0, 0, "index at the end of static part: " & index)
        m_structMainScreen.m_IntSiloInventory.Clear()
        ReadSiloPart(index)
        If m_intSignatureReference = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChange Then
            ReadDeviceData(index)
        End If
    End Sub
#End Region

#Region "BaseScreen"
    ''' <summary>
    ''' Exposes the alarm object that GetAlarmsPart fills; AlarmCount and Global_Alarm_Status read
    ''' its Alarm_Info word.
    ''' </summary>
    Public ReadOnly Property Net_Alarm() As cNetAlarm
        Get
            Return m_structMainScreen.m_objNet_Alarm
        End Get
    End Property

    Public ReadOnly Property Day() As String
        Get
            Return CStr(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDay)
        End Get
    End Property

    ''' <summary>
    ''' Bit 0 of the status byte; for example status &amp;H23 (binary 100011) gives ON here, ON for
    ''' humidity treatment, OFF for cool pad and nipple flush, and ON for CO2.
    ''' </summary>
    Public ReadOnly Property TemperatureCurve() As String
        Get
            Dim RetVal As ON_OFF = ON_OFF.OFF
            If (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus And &H1) Then
                RetVal = ON_OFF.ON
            End If
            Return ON_OFF_STRING(RetVal)
        End Get
    End Property

    Public ReadOnly Property HumidityTreatment() As String
        Get
            ' Bit 1 of the status byte, shifted down and masked to 0 or 1 so it can index
            ' ON_OFF_STRING directly.
            Dim RetVal As ON_OFF = (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus >> 1) And &H1
            Return ON_OFF_STRING(RetVal)
        End Get
    End Property

    Public ReadOnly Property CoolPadFlush() As String
        Get
            ' Bit 2 of the status byte.
            Dim RetVal As Integer = ((m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus >> 2) And &H1)
            Return ON_OFF_STRING(RetVal)
        End Get
    End Property

    Public ReadOnly Property NippleFlush() As String
        Get
            ' Bit 3 of the status byte.
            Dim RetVal As Integer = (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus >> 3) And &H1
            Return ON_OFF_STRING(RetVal)
        End Get
    End Property

    Public ReadOnly Property CO2Treatment() As String
        Get
            ' Bit 5 of the status byte; bit 4 and bits 6 and 7 are not read by any property of
            ' this class.
            Dim RetVal As Integer = ((m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus >> 5) And &H1)
            Return ON_OFF_STRING(RetVal)
        End Get
    End Property

    Public ReadOnly Property HouseMode() As String
        Get
            ' Builds the language key from the zone byte, so zone 2 looks up "PP_Huose_Mode2";
            ' each possible zone value needs its own entry in the language table.
            Return Language.Item("PP_Huose_Mode" & m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBroodinZone)
        End Get
    End Property

    Public ReadOnly Property IsRain() As String
        Get
            If Table_Version > 1 Then
                ' The rain flag is appended to the key the same way, so flag 0 looks up
                ' "PP_IsRain0"; version 1 has no rain field and gets an empty string.
                Return Language.Item("PP_IsRain" & m_structMainScreen.m_objMainScreenStatusAndInfoData.m_IsRaining)
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property WindDir() As Short
        Get
            If Table_Version > 1 Then
                Return m_structMainScreen.m_objMainScreenStatusAndInfoData.m_WindDir
            Else
                ' Nothing converts to 0 for a Short, so version 1 reports direction 0.
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property WindSpeed() As Single
        Get
            If Table_Version > 1 Then
                ' A raw -1 is passed through unchanged; otherwise the converted speed is formatted
                ' to one decimal and converted back to Single on return, so 3.46 becomes 3.5.
                Return IIf(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_WindSpeed = -1, -1, String.Format("{0:0.0}", WindSpeedView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_WindSpeed)))
            Else
                Return -1
            End If

        End Get
    End Property

    ''' <summary>
    ''' Starts from the minimum-vent text and overrides it only for the two known mode codes.
    ''' </summary>
    Public ReadOnly Property Vent_Mode() As String
        Get
            Dim RetVal As String = Language.Item("VentMode_Minimum_Vent")
            Select Case (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentMode)
                Case NATURAL_MODE
                    RetVal = Language.Item("VentMode_Natrual")
                Case TUNNEL_MODE
                    RetVal = Language.Item("VentMode_Tunnel")
            End Select
            Return RetVal
        End Get
    End Property

    ''' <summary>
    ''' Raw stage byte, returned without conversion.
    ''' </summary>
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
    ''' <summary>
    ''' Raw target temperature without unit conversion, unlike Set_Temperature and SetTemp, which
    ''' format it for display.
    ''' </summary>
    Public ReadOnly Property Set_Temperature_ForReminder() As Short
        Get
            Return m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature
        End Get
    End Property

    Public ReadOnly Property OffsetTemperature() As String
        Get
            ' The offset arrives in hundredths, so a raw 150 is passed to DiffToView as 1.5.
            Return DiffToView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTemperatureOffset / 100)
        End Get
    End Property

    Public ReadOnly Property OutsideTemperature() As String
        Get
            Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intOutsideTemperature)
        End Get
    End Property

    ''' <summary>
    ''' Being the Default property, it is reached by indexing the table object itself with a
    ''' zero-pressure value; with the pressure unit set to Pa it returns the placeholder instead of
    ''' a value.
    ''' </summary>
    Default Public ReadOnly Property TargetPressureConverted(ByVal ZeroPressure As Single) As String
        Get

            If m_objProgramSetup.PressureUnit = PressureUnits.Pa Then
                Return "- - -"
            End If
            ' As in Target_Pressure, the raw value is divided by 100 here.
            Return PressureToView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure / 100)
        End Get
    End Property


    ''' <summary>
    ''' Shows the state with the raw cycle time appended, for example code 2 with time 15 gives the
    ''' ON string followed by ": 15".
    ''' </summary>
    Public ReadOnly Property Cycle() As String
        Get
            Dim RetVal As String
            If m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle = CYCLE_STATUS_OFF Then
                RetVal = ON_OFF_STRING(ON_OFF.OFF) & ": " & m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime
            ElseIf m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle = CYCLE_STATUS_ON Then
                RetVal = ON_OFF_STRING(ON_OFF.ON) & ": " & m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime
            Else
                RetVal = ON_OFF_STRING(ON_OFF.OFF)
            End If
            Return RetVal
        End Get
    End Property


    Public ReadOnly Property CycleStatus() As String
        Get
            Dim RetVal As String
            If m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle = CYCLE_STATUS_OFF Then
                RetVal = ON_OFF_STRING(ON_OFF.OFF)
            ElseIf m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle = CYCLE_STATUS_ON Then
                RetVal = ON_OFF_STRING(ON_OFF.ON)
            Else
                RetVal = ON_OFF_STRING(ON_OFF.OFF)
            End If
            Return RetVal
        End Get
    End Property

    ''' <summary>
    ''' Raw cycle time, converted implicitly from Short to String.
    ''' </summary>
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

    ''' <summary>
    ''' DeviceNumber is 1-based here and is compared against the record's number minus one; an empty
    ''' list, an unknown group or a missing device all return an empty string.
    ''' </summary>
    Public ReadOnly Property DeviceValue(ByVal DeviceGroupName As String, Optional ByVal DeviceNumber As Short = 1) As String
        Get
            If m_structMainScreen.m_listObjDevicesValues.Count = 0 Then
                Return ""
            Else
                Dim GroupDevice = m_structMainScreen.m_listObjDevicesValues.FirstOrDefault(Function(x) x.DeviceGroupName = DeviceGroupName)
                If GroupDevice Is Nothing Then
                    Return ""
                Else
                    ' The group check above only decides between the empty-string outcomes; this
                    ' second search finds the actual device within the group.
                    Dim Device = m_structMainScreen.m_listObjDevicesValues.FirstOrDefault(Function(x) x.DeviceGroupName = DeviceGroupName And x.DeviceNumber = DeviceNumber - 1)
                    If Device Is Nothing Then
                        Return ""
                    Else
                        Return Device.Value
                    End If

                End If
            End If

        End Get
    End Property

    ''' <summary>
    ''' Keys are silo numbers from 1 upward as added in ReadSiloPart, so DeviceNumber must be one of
    ''' them; a key that was never added makes the dictionary throw.
    ''' </summary>
    Public ReadOnly Property SiloValue(Optional ByVal DeviceNumber As Short = 1) As String
        Get
            If m_structMainScreen.m_IntSiloInventory.Count = 0 Then
                Return "-1"
            Else
                ' The raw silo value goes through the weight-unit conversion and is printed with
                ' no decimals.
                Return String.Format("{0:0}", WeightToViewNoFormat(m_structMainScreen.m_IntSiloInventory(DeviceNumber)))
            End If

        End Get
    End Property

    ''' <summary>
    ''' Counts records of the group whose IsActive is true; zero is shown as the OFF string and any
    ''' other count as its number, for example "3".
    ''' </summary>
    Public ReadOnly Property TotalGroupActiveDevices(ByVal DeviceGroupName As String) As String
        Get
            If m_structMainScreen.m_listObjDevicesValues.Count = 0 Then
                Return ""
            Else
                Dim GroupDevice = m_structMainScreen.m_listObjDevicesValues.FirstOrDefault(Function(x) x.DeviceGroupName = DeviceGroupName)
                If GroupDevice Is Nothing Then
                    Return ""
                Else

                    Dim TotalActiveDevices As Integer = m_structMainScreen.m_listObjDevicesValues.Where(Function(x) x.DeviceGroupName = DeviceGroupName And x.IsActive).ToList.Count
                    If TotalActiveDevices = 0 Then
                        Return ON_OFF_STRING(0)
                    Else
                        Return TotalActiveDevices
                    End If
                End If
            End If

        End Get
    End Property

    ''' <summary>
    ''' DeviceNumber is compared as given, without the -1 shift used by DeviceValue, so it is
    ''' 0-based here. A missing entry makes FirstOrDefault return Nothing, and then False is
    ''' returned.
    ''' </summary>
    Public ReadOnly Property IsGroupDevicActive(ByVal DeviceGroupName As String, ByVal DeviceNumber As Short) As Boolean
        Get
            Return If(m_structMainScreen.m_listObjDevicesValues.FirstOrDefault(Function(x) x.DeviceGroupName = DeviceGroupName And x.DeviceNumber = DeviceNumber)?.IsActive, False)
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

    ''' <summary>
    ''' Index 0 selects the first emergency sensor; every other index, not only 1, selects the
    ''' second.
    ''' </summary>
    Public ReadOnly Property EmergincyTemperature(ByVal SensorIndex As Integer) As String
        Get
            If SensorIndex = 0 Then
                Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature1)
            Else
                Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature2)
            End If
        End Get
    End Property

    Public ReadOnly Property DailyWater() As String
        Get
            ' Raw water is in tenths, so 1234 becomes 123.4 before RoundNumber rounds it to no
            ' decimals and Fix drops any remaining fraction.
            Return CStr(Fix(RoundNumber(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyWater / 10, 0)))
        End Get
    End Property

    Public ReadOnly Property DailyFeed() As String
        Get
            ' The tenths are applied before the weight-unit conversion, and the converted value is
            ' then rounded and truncated like DailyWater.
            Return CStr(Fix(RoundNumber(WeightToViewNoFormat(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyFeed / 10), 0)))
        End Get
    End Property

    Public ReadOnly Property AvrageWeight() As String
        Get
            ' The raw weight is divided by 1000 before formatting, so 2350 reaches WeightToView as
            ' 2.35.
            Dim m_sngAvrageWeight As Single = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageWeight / 1000
            Return WeightToView(m_sngAvrageWeight, False)
        End Get
    End Property

    Public ReadOnly Property NumberOfWeights() As String
        Get
            Return CStr(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intNumberOfWeights)
        End Get
    End Property

    Public ReadOnly Property Time() As String
        Get
            ' The raw Short is a DOS-format time value converted to a time by the shared utility
            ' before being turned into text.
            Return CStr(Utilities.FromDosTimeFormatToTime(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTime))
        End Get
    End Property

    Public ReadOnly Property SetTemp() As String
        Get
            Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature)
        End Get
    End Property

    ''' <summary>
    ''' No alarms gives OFF; with alarms present, any of bits 0 to 4 of Alarm_Info set gives ERROR,
    ''' otherwise ON. For Alarm_Info &amp;H0305 the count is 3 and the low bits are 5, so the result
    ''' is ERROR.
    ''' </summary>
    Public ReadOnly Property Global_Alarm_Status() As Alarm_Status
        Get
            Dim RetVal As Alarm_Status = Alarm_Status.ON
            If Me.AlarmCount = 0 Then
                RetVal = DalnoMex.Alarm_Status.OFF
            Else
                If m_structMainScreen.m_objNet_Alarm.Alarm_Info And &H1F Then
                    RetVal = Alarm_Status.ERROR
                End If

            End If
            Return RetVal
        End Get
    End Property

    ''' <summary>
    ''' The alarm count sits in bits 8 to 15 of Alarm_Info; &amp;H0305 shifted right by 8 and masked
    ''' gives 3.
    ''' </summary>
    Public ReadOnly Property AlarmCount() As Integer
        Get
            Return ((m_structMainScreen.m_objNet_Alarm.Alarm_Info >> 8) And &HFF)
        End Get
    End Property


    Public ReadOnly Property Flock() As Integer
        Get
            Return m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFlock
        End Get
    End Property

    Public ReadOnly Property TableVersion() As DalnoMex.TableVersion
        Get
            Return Table_Version
        End Get
    End Property

    Public ReadOnly Property AtticTemperature() As String
        Get
            Return TempToView_Int(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAtticTemperature)
        End Get
    End Property

    ''' <summary>
    ''' A failed pressure card takes precedence over the unit check and returns the caller's
    ''' FailString; otherwise the raw pressure, in hundredths, is divided by 100 before conversion.
    ''' </summary>
    Public ReadOnly Property StaticPressure(ByVal PressureCardFailed As Boolean, ByVal ZeroPressure As Single, ByVal FailString As String) As String
        Get
            If (PressureCardFailed) Then
                Return FailString
            Else

                If m_objProgramSetup.PressureUnit = PressureUnits.Pa Then
                    Return "- - -"
                End If
                Return CStr(PressureToView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intPressure / 100))
            End If

        End Get
    End Property

    ''' <summary>
    ''' Uses the same Pa placeholder as StaticPressure and then stringifies Target_Pressure.
    ''' </summary>
    Public ReadOnly Property TargetPressureAsString() As String
        Get
            If m_objProgramSetup.PressureUnit = PressureUnits.Pa Then
                Return "- - -"
            End If
            Return CStr(Target_Pressure)

        End Get
    End Property

    ''' <summary>
    ''' Declared without a type, so it returns Object; the raw target pressure is in hundredths and
    ''' divided by 100 before conversion.
    ''' </summary>
    Public ReadOnly Property Target_Pressure()

        Get

            Return PressureToView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure / 100)

        End Get

    End Property


    ''' <summary>
    ''' The version 4 pressure field is passed to PressureToView as read, without the division by
    ''' 100 used for the other pressures; older versions return an empty string.
    ''' </summary>
    Public ReadOnly Property Wod_Pressure()

        Get
            If Table_Version >= 4 Then
                Return PressureToView(m_structMainScreen.m_objMainScreenStatusAndInfoData.m_WodPressure)
            Else
                Return ""
            End If

        End Get

    End Property

    ''' <summary>
    ''' 255 marks a missing humidity reading and is shown as the not-connected placeholder; any
    ''' other value is printed as a whole number.
    ''' </summary>
    Public ReadOnly Property Humidity_avg() As String
        Get
            If m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage = 255 Then
                Return "- - -"
            End If
            Return String.Format("{0:0}", m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage)
        End Get
    End Property

    ''' <summary>
    ''' Reading this property is not side-effect free: on a new signature it stores it as the
    ''' reference and returns True, so a second read returns False. Example: reference 0, controller
    ''' sends 3, CopyData skips devices, this returns True and stores 3, and the next CopyData with
    ''' 3 parses devices.
    ''' </summary>
    Public ReadOnly Property SignaturesHasChange() As Boolean
        Get
            If m_intSignatureReference <> m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChange Then
                m_intSignatureReference = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChange
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region

#Region "private functions:"


    ''' <summary>
    ''' Relays come before sensors in the buffer, so this order must match; the list is cleared
    ''' first, so records of a failed parse are not mixed with older ones.
    ''' </summary>
    Private Sub ReadDeviceData(ByRef index As Integer)
        m_structMainScreen.m_listObjDevicesValues.Clear()
        ReadRelaysPart(index)
        Utilities.WriteLoggerFile("Main screen", "CopyDataVer4", 0, 0, "index at the end of ReadRelaysPart part: " & index)
        ' Memory versions up to 4 size the sensor block from the IO map; later ones size it from
        ' the count of devices that are not on scale cards.
        If m_intMemoryVersion <= 4 Then
            ReadSensorsPartLayers(index)
        Else
            ReadSensorsPart(index)
        End If
    End Sub

    ''' <summary>
    ''' Reads one record per output device counted by the devices manager; each record is a device
    ''' ID followed by a status whose width depends on the memory version.
    ''' </summary>
    Private Sub ReadRelaysPart(ByRef index As Integer)
        For n = 0 To m_objDevicesGroupsManager.TotalOutputDevicesConnectedForDisplay() - 1
            Try
                Dim cdCurrentDevice As New ControllerDevicesStatus
                Utilities.ElementConverterA(conv_buf, cdCurrentDevice.DeviceID, DataDirection.ByteArrayToVariable, index)
                ' From memory version 13 the status is read into the Short field, otherwise into
                ' the Byte field; the matching field is the one passed to cDeviceValue below.
                If (m_intMemoryVersion >= 13) Then
                    Utilities.ElementConverterA(conv_buf, cdCurrentDevice.ShortStatus, DataDirection.ByteArrayToVariable, index)
                Else
                    Utilities.ElementConverterA(conv_buf, cdCurrentDevice.Status, DataDirection.ByteArrayToVariable, index)
                End If
                Dim mDeviceGroupName As String = m_objDevicesGroupsManager.GroupKeyName(cdCurrentDevice.DeviceID)
                Dim m_objDeviceCardDrive As CARD_KIND = m_objDevicesGroupsManager.GetDeviceCardType(cdCurrentDevice.DeviceID)
                ' For fans driven by a PWM card any nonzero Status is reduced to 1, so the record
                ' later shows as ON rather than a raw level; this touches the Status field, which
                ' is the one used below memory version 13.
                Select Case mDeviceGroupName
                    Case "TunnelFan", "ExhaustFan", "StirFan"
                        If m_objDeviceCardDrive = CARD_KIND.PWM Then
                            If cdCurrentDevice.Status <> 0 Then
                                cdCurrentDevice.Status = 1
                            End If
                        End If
                End Select

                Dim cDeviceData As cDeviceValue
                ' The group name is passed twice, as key and as display name, and the active-zone
                ' flag is always 0 for relays.
                If m_intMemoryVersion >= 13 Then
                    cDeviceData = New cDeviceValue(mDeviceGroupName, m_objDevicesGroupsManager.GroupKeyName(cdCurrentDevice.DeviceID), cdCurrentDevice.DeviceID, cdCurrentDevice.ShortStatus, 0, m_objDeviceCardDrive, Language.Item("PP_ONN"), Language.Item("PP_OFF"), m_objValueConverterFunc)
                Else
                    cDeviceData = New cDeviceValue(mDeviceGroupName, m_objDevicesGroupsManager.GroupKeyName(cdCurrentDevice.DeviceID), cdCurrentDevice.DeviceID, cdCurrentDevice.Status, 0, m_objDeviceCardDrive, Language.Item("PP_ONN"), Language.Item("PP_OFF"), m_objValueConverterFunc)
                End If
                m_structMainScreen.m_listObjDevicesValues.Add(cDeviceData)
            Catch ex As Exception
                ' A failing record is skipped and counted, and the loop moves on; the cursor stays
                ' wherever the failing read left it.
                m_intRelayIDParserFailorCounter += 1
            End Try
        Next
        ' Logs and resets only when the running count hits exactly 10000, so one message covers
        ' many failed decodes.
        If m_intRelayIDParserFailorCounter = 10000 Then
            Utilities.WriteErrorToFile("MainScreen", "ReadRelaysPart", m_intControllerID, 0, "Failed To Parse Relay ID")
            m_intRelayIDParserFailorCounter = 0
        End If
    End Sub

    ''' <summary>
    ''' Reads one record per entry in the IO map's input device list; each record is sensor ID,
    ''' value and active-zone byte, in that order.
    ''' </summary>
    Private Sub ReadSensorsPartLayers(ByRef index As Integer)
        For n = 0 To m_objDevicesGroupsManager.IOMap.InoutDevicesMap.Count - 1
            Try
                Dim cSensorCommand As New ControllerSensorsStatus
                Utilities.ElementConverterA(conv_buf, cSensorCommand.SensorID, DataDirection.ByteArrayToVariable, index)
                Utilities.ElementConverterA(conv_buf, cSensorCommand.Value, DataDirection.ByteArrayToVariable, index)
                Utilities.ElementConverterA(conv_buf, cSensorCommand.IsActiveZone, DataDirection.ByteArrayToVariable, index)
                ' IDs of 0 or below still consume their bytes, keeping the cursor aligned, but
                ' produce no record.
                If cSensorCommand.SensorID > 0 Then
                    ' The inner handler catches failures of the group lookup and record
                    ' construction separately from read failures, and both feed the same counter.
                    Try
                        Dim mDeviceGroupName As String = m_objDevicesGroupsManager.GroupKeyName(cSensorCommand.SensorID)
                        Dim m_objDeviceCardDrive As CARD_KIND = m_objDevicesGroupsManager.GetDeviceCardType(cSensorCommand.SensorID)
                        Dim cDeviceData As New cDeviceValue(mDeviceGroupName, m_objDevicesGroupsManager.GroupKeyName(cSensorCommand.SensorID), cSensorCommand.SensorID, cSensorCommand.Value, cSensorCommand.IsActiveZone, m_objDeviceCardDrive, Language.Item("PP_ONN"), Language.Item("PP_OFF"), m_objValueConverterFunc)
                        m_structMainScreen.m_listObjDevicesValues.Add(cDeviceData)
                    Catch ex As Exception
                        m_intSensorIDParserFailorCounter += 1
                    End Try

                End If
            Catch ex As Exception
                m_intSensorIDParserFailorCounter += 1
            End Try
        Next
        If m_intSensorIDParserFailorCounter = 10000 Then
            Utilities.WriteErrorToFile("MainScreen", "ReadRelaysPart", m_intControllerID, 0, "Failed To Parse Relay ID")
            m_intSensorIDParserFailorCounter = 0
        End If
    End Sub

    ''' <summary>
    ''' Same record format and skipping rules as ReadSensorsPartLayers, but the record count
    ''' excludes devices on scale cards, so scale readings are not part of this block.
    ''' </summary>
    Private Sub ReadSensorsPart(ByRef index As Integer)
        Count_Without_Scale_Card = m_objDevicesGroupsManager.GetNumberOfDevicesWithoutCard(CARD_KIND.SCALE)
        For n = 0 To Count_Without_Scale_Card - 1
            Try
                Dim cSensorCommand As New ControllerSensorsStatus
                Utilities.ElementConverterA(conv_buf, cSensorCommand.SensorID, DataDirection.ByteArrayToVariable, index)
                Utilities.ElementConverterA(conv_buf, cSensorCommand.Value, DataDirection.ByteArrayToVariable, index)
                Utilities.ElementConverterA(conv_buf, cSensorCommand.IsActiveZone, DataDirection.ByteArrayToVariable, index)
                If cSensorCommand.SensorID > 0 Then
                    Try
                        Dim mDeviceGroupName As String = m_objDevicesGroupsManager.GroupKeyName(cSensorCommand.SensorID)
                        Dim m_objDeviceCardDrive As CARD_KIND = m_objDevicesGroupsManager.GetDeviceCardType(cSensorCommand.SensorID)
                        Dim cDeviceData As New cDeviceValue(mDeviceGroupName, m_objDevicesGroupsManager.GroupKeyName(cSensorCommand.SensorID), cSensorCommand.SensorID, cSensorCommand.Value, cSensorCommand.IsActiveZone, m_objDeviceCardDrive, Language.Item("PP_ONN"), Language.Item("PP_OFF"), m_objValueConverterFunc)
                        m_structMainScreen.m_listObjDevicesValues.Add(cDeviceData)
                    Catch ex As Exception
                        m_intSensorIDParserFailorCounter += 1
                    End Try

                End If
            Catch ex As Exception
                m_intSensorIDParserFailorCounter += 1
            End Try
        Next
        If m_intSensorIDParserFailorCounter = 10000 Then
            Utilities.WriteErrorToFile("MainScreen", "ReadRelaysPart", m_intControllerID, 0, "Failed To Parse Relay ID")
            m_intSensorIDParserFailorCounter = 0
        End If
    End Sub

#End Region

#Region "Silos"



    ''' <summary>
    ''' Reads one record per possible silo slot, as many as the device map allows in the "Silo"
    ''' group; each record is silo ID, value and active-zone byte, and only the value is kept.
    ''' </summary>
    Private Sub ReadSiloPart(ByRef index As Integer)
        Dim arrSiloCommand As ControllerSiloStatus
        Dim MaxSilosAllowed As Short = m_objDevicesGroupsManager.MaxDevicesInGroup("Silo")
        Dim sngValue As Short

        For iCurrentSilo = 0 To MaxSilosAllowed - 1
            Try
                arrSiloCommand = New ControllerSiloStatus
                Utilities.ElementConverterA(conv_buf, arrSiloCommand.SiloID, DataDirection.ByteArrayToVariable, index)

                Try
                    ' The value is read into a local Short and then copied into the record.
                    Utilities.ElementConverterA(conv_buf, sngValue, DataDirection.ByteArrayToVariable, index)
                    arrSiloCommand.Value = sngValue
                Catch ex As Exception
                    ' If reading the value fails, -100 is stored for that silo so the slot still
                    ' gets an entry.
                    arrSiloCommand.Value = -100
                End Try
                Utilities.ElementConverterA(conv_buf, arrSiloCommand.IsActiveZone, DataDirection.ByteArrayToVariable, index)
                ' Keys are the 1-based slot position, not the silo ID read from the buffer; the
                ' outer handler swallows any other failure and the slot simply gets no entry.
                m_structMainScreen.m_IntSiloInventory.Add(iCurrentSilo + 1, arrSiloCommand.Value)

            Catch ex As Exception
            End Try
        Next
    End Sub


#End Region

#Region "new readdevices:"

#Region "ver 4 help classes:"
    ''' <summary>
    ''' Record shapes used while parsing relays and sensors; the field types tell ElementConverterA
    ''' how much to read, so changing a type changes the consumed bytes.
    ''' </summary>
    Private Structure ControllerDevicesStatus
        Public DeviceID As Integer
        Public Status As Byte
        Public ShortStatus As Short
    End Structure

    Private Structure ControllerSensorsStatus
        Public SensorID As Integer
        Public Value As Short
        Public IsActiveZone As Byte
    End Structure
#End Region


#Region "Ver 3 help classes:"
    ''' <summary>
    ''' Silo record shape; only Value is stored in the inventory, while SiloID and IsActiveZone are
    ''' read to keep the cursor aligned.
    ''' </summary>
    Public Structure ControllerSiloStatus
        Public SiloID As Integer
        Public Value As Short
        Public IsActiveZone As Byte
    End Structure

#End Region

#End Region


#Region "table class"
#Region "Ver 1 help classes"
    ''' <summary>
    ''' Status fields for version 1; the declaration order here does not define the wire order,
    ''' which is set by the call sequence in the CopyDataVerN routines.
    ''' </summary>
    Public Class MainScreenStatusAndInfoData
        Public m_intDailyFeed As Single
        Public m_intDailyWater As Single
        Public m_intAverageWeight As Single
        Public m_intPressure As Short
        Public m_intTargetPressure As Short
        Public m_intFlock As Short
        Public m_intDay As Short
        Public m_intTime As Short
        Public m_intCycleTime As Short
        Public m_intNumberOfWeights As Short
        Public m_intTemperatureOffset As Short
        Public m_intTargetTemperature As Short
        Public m_intAverageTemperature As Short
        Public m_intHouseTemperature As Short
        Public m_intTunnelTemperature As Short
        Public m_intOutsideTemperature As Short
        Public m_listIntEmergencyTemperature1 As Short
        Public m_listIntEmergencyTemperature2 As Short
        Public m_intWindChillTemperature As Short
        Public m_intAtticTemperature As Short
        Public m_intStatus As Byte
        Public m_intBroodinZone As Byte
        Public m_intVentMode As Byte
        Public m_intVentStagePrecition As Byte
        Public m_intCycle As Byte
        Public m_intHumidityAverage As Byte
        Public m_boolSignatureHasChange As Byte
    End Class

#End Region

#Region "Ver 2 help classes"
    ''' <summary>
    ''' Adds the wind and rain fields read from version 2 on; it inherits every version 1 field so
    ''' the shared reads still resolve.
    ''' </summary>
    Public Class MainScreenStatusAndInfoData_Ver2
        Inherits MainScreenStatusAndInfoData
        Public m_WindSpeed As Single
        Public m_WindDir As Short
        Public m_IsRaining As Byte
    End Class

#End Region

#Region "Ver 4 help classes"
    ''' <summary>
    ''' Adds the extra pressure field read by CopyDataVer4 and shown by Wod_Pressure.
    ''' </summary>
    Public Class MainScreenStatusAndInfoData_Ver4
        Inherits MainScreenStatusAndInfoData_Ver2
        Public m_WodPressure As Integer
    End Class

#End Region

#Region "Ver independent help class"
    ''' <summary>
    ''' Holds one relay or sensor reading together with the display text computed once in the
    ''' constructor, plus the card kind that IsActive uses.
    ''' </summary>
    Public Class cDeviceValue
        Private Const NOT_CONNECTED As String = "- - -"
        Private mDeviceID As DeviceID
        Private mGroupName As String
        Private mGroupNameForDisplay As String
        Private mValue As Object
        Private mValueForDisplay As String
        Private mActiveZone As Boolean ' for sensor
        Private mCardKind As CARD_KIND
        Private mNotConnectedValue As Integer
        Private mOnOff As New List(Of String)
        Private mDevider As Short
        Private mValueConvertor As Dictionary(Of String, Func(Of Object, Object))

        ''' <summary>
        ''' Every argument is stored before SetValue runs, because SetValue reads the group, card
        ''' kind, converters, ON/OFF strings and active-zone flag.
        ''' </summary>
        Public Sub New(ByVal GroupName As String, ByVal GroupNameForDisplay As String, ByVal ID As Integer, ByVal Value As Object, ByVal ActiveZone As Byte, ByVal CardKind As CARD_KIND, ByVal OnString As String, ByVal offString As String, ByVal ValueConverterFunc As Dictionary(Of String, Func(Of Object, Object)))
            mDeviceID.Addr = ID
            mValue = Value
            mCardKind = CardKind
            mValueConvertor = ValueConverterFunc
            ' Off is stored first and On second, so a raw 0 or 1 indexes straight into this list
            ' in SetValue.
            mOnOff.AddRange(New String() {offString, OnString})
            mGroupName = GroupName
            mGroupNameForDisplay = GroupNameForDisplay
            mActiveZone = ActiveZone
            SetValue()
        End Sub

        Public ReadOnly Property ID() As Integer
            Get
                Return mDeviceID.Addr
            End Get
        End Property

        Public ReadOnly Property DeviceGroupName() As String
            Get
                Return mGroupName
            End Get
        End Property

        ''' <summary>
        ''' The device number comes from the DeviceID value built from Addr; DeviceValue and
        ''' IsGroupDevicActive match against it.
        ''' </summary>
        Public ReadOnly Property DeviceNumber() As Short
            Get
                Return mDeviceID.DeviceNumber
            End Get
        End Property

        Public ReadOnly Property Value() As String
            Get
                Return mValueForDisplay
            End Get
        End Property

        ''' <summary>
        ''' Only relay, PWM and relay-drive cards can be active, and only when their display text is
        ''' a positive number or equals the ON string; sensor records are never active.
        ''' </summary>
        Public ReadOnly Property IsActive() As Boolean
            Get
                If mCardKind = CARD_KIND.RELAY Or mCardKind = CARD_KIND.PWM Or mCardKind = CARD_KIND.RELAY_DRIVE Then
                    ' A numeric text such as "45" counts as active, while "0" or the OFF string
                    ' does not.
                    If (IsNumeric(mValueForDisplay) AndAlso mValueForDisplay > 0) Or mValueForDisplay = mOnOff(1) Then
                        Return True
                    End If
                End If
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The display text starts as the raw value as text; a group-specific branch may convert
        ''' it, a not-connected sentinel may replace it, and the card kind may finally turn it into
        ''' ON/OFF text.
        ''' </summary>
        Private Sub SetValue()
            mValueForDisplay = CStr(mValue)
            mNotConnectedValue = -999
            Select Case mGroupName
                ' Temperature and circuit-breaker readings use 10000 as the not-connected value
                ' and go through the temperature converter; a reading outside the active zone is
                ' wrapped in parentheses, for example "(23.5)".
                Case "Temperature", "CircuitBreaker"
                    mNotConnectedValue = 10000
                    mValueForDisplay = mValueConvertor.Item("Temperature").Invoke(mValue)
                    If Not mActiveZone Then
                        mValueForDisplay = "(" & mValueForDisplay & ")"
                    End If
                Case "CO2"
                    mNotConnectedValue = -1
                    mValueForDisplay = CStr(mValue)
                Case "HumidityIn", "HumidityOut"
                    mNotConnectedValue = 255
                    mValueForDisplay = CStr(mValue)
                ' Silo and scale values use 255 as the not-connected value and go through the
                ' weight converter; silo text is rounded to a whole number by Val and the format
                ' string.
                Case "Silo"
                    mNotConnectedValue = 255
                    mValueForDisplay = String.Format("{0:0}", Val(mValueConvertor.Item("Weight").Invoke(mValue)))
                Case "Scale"
                    mNotConnectedValue = 255
                    mValueForDisplay = mValueConvertor.Item("Weight").Invoke(mValue)
            End Select
            ' The raw value, not the converted text, is compared with the sentinel, so a raw 10000
            ' temperature shows as the placeholder whatever the converter produced; groups not
            ' listed above use -999.
            If mValue = mNotConnectedValue Then
                mValueForDisplay = NOT_CONNECTED
            End If

            ' Relay and PWM outputs that are connected are shown either as the raw value for the
            ' opening groups listed below or as ON/OFF text for everything else.
            If (mCardKind = CARD_KIND.RELAY Or mCardKind = CARD_KIND.PWM) And mValueForDisplay <> NOT_CONNECTED Then
                Try
                    Select Case mGroupName
                        Case "TunnelOpen", "InletOpen", "AtticOpen", "ZoneInletOpen", "CurtainOpen"
                            mValueForDisplay = mValue
                        Case Else
                            ' A raw 0 gives the OFF string and 1 the ON string; any other value
                            ' throws on the index and the handler below shows the raw number
                            ' instead.
                            mValueForDisplay = mOnOff(CInt(mValue))
                    End Select
                Catch ex As Exception
                    mValueForDisplay = CStr(mValue)
                End Try
            ElseIf mCardKind = CARD_KIND.RELAY_DRIVE And mValueForDisplay <> NOT_CONNECTED Then
                mValueForDisplay = CStr(mValue)
            End If
        End Sub

    End Class

#End Region

#End Region


#Region "New class code for all table"


    ''' <summary>
    ''' Owns everything one decode produces: the alarm block, the version-specific status object,
    ''' the device records and the silo inventory.
    ''' </summary>
    Protected Class MainScreen_Struct

        Public m_objNet_Alarm As New cNetAlarm

        ''' <summary>
        ''' Declared without a type, so it is an Object and every field access on it is late-bound;
        ''' reading a field the chosen class lacks fails at run time.
        ''' </summary>
        Public m_objMainScreenStatusAndInfoData
        Public m_listObjDevicesValues As New List(Of cDeviceValue)
        ''' <summary>
        ''' Maps 1-based silo slot numbers to raw inventory values; -100 marks a slot whose value
        ''' could not be read.
        ''' </summary>
        Public m_IntSiloInventory As New Dictionary(Of Short, Short) 'Array of sngTotalFeedInventory, lets put it in dictionary

        ''' <summary>
        ''' Version 1 gets the base class, versions 2 and 3 the Ver2 class, and every other version
        ''' the Ver4 class, which carries all fields.
        ''' </summary>
        Public Sub New(ByVal Ver As TableVersion)
            Select Case Ver
                Case TableVersion.v1
                    m_objMainScreenStatusAndInfoData = New MainScreenStatusAndInfoData
                Case TableVersion.v2, TableVersion.v3
                    m_objMainScreenStatusAndInfoData = New MainScreenStatusAndInfoData_Ver2
                Case Else
                    m_objMainScreenStatusAndInfoData = New MainScreenStatusAndInfoData_Ver4
            End Select
        End Sub
    End Class

#End Region

End Class
