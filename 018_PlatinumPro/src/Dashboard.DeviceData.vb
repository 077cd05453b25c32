' Decodes one controller status reply for the dashboard into display-ready device entries.
' ReadDeviceData is the entry point: it empties the shared device list and then walks conv_buf
' with a single ByRef cursor, first through relay records and then through sensor records. Each
' record is read field by field, so every reader must consume the same records in the same order
' as the buffer layout. A record is consumed even when its lookup fails, which keeps the cursor
' aligned. Each decoded device becomes a cDeviceValue, which turns its raw reading into a display
' string using per-group rules and converters.
Imports DalnoMex.Utilities
Imports DalnoMex
Imports SolnoLio.Settings.User
Imports SolnoLio
Imports SolnoLio.Settings
Imports System.Data.SqlClient
Imports ControllerConfiguration.Binder
Imports PlatinumPro.Tables.Controller

Partial Public Class Dashboard
    Inherits cPlatinumProTable


#Region "Read Controller data"


    ''' <summary>
    ''' Index is shared with the caller and moves forward through conv_buf. The relay part must
    ''' finish first because the sensor records start where it leaves the cursor. Memory versions up
    ''' to 4 take the layer-based sensor reader, whose record count comes from the IO map rather
    ''' than from a card count.
    ''' </summary>
    Private Sub ReadDeviceData(ByRef index As Integer)
        m_structMainScreen.m_listObjDevicesValues.Clear()
        ReadRelaysPart(index)
        WriteLoggerFile("Dash Board", "CopyDataVer2", 0, 0, "index at the end of ReadRelaysPart part: " & index)
        If m_intMemoryVersion <= 4 Then
            ReadSensorsPartLayers(index)
        Else
            ReadSensorsPart(index)
        End If
    End Sub

    ''' <summary>
    ''' One relay record, with its fields read in declaration order: the device ID, then the status
    ''' word.
    ''' </summary>
    Private Structure ControllerDevicesStatus
        Public DeviceID As Integer
        Public Status As Int16
    End Structure

    ''' <summary>
    ''' One input-device record, read in the order ID, value, active-zone flag. A nonzero
    ''' IsActiveZone becomes True in cDeviceValue.
    ''' </summary>
    Private Structure ControllerSensorsStatus
        Public SensorID As Integer
        Public Value As Int16
        Public IsActiveZone As Byte
    End Structure

    ''' <summary>
    ''' One silo record, read in the order ID, current value, maximum value.
    ''' </summary>
    Public Structure ControllerSiloStatus
        Public SiloID As Integer
        Public Value As Integer
        Public MaxValue As Integer
    End Structure

    ''' <summary>
    ''' Reads one relay record per output device shown on the display, appending a cDeviceValue for
    ''' each ID it can resolve. Any failure outside a single record is rethrown with the relay
    ''' context and the original details attached.
    ''' </summary>
    Private Sub ReadRelaysPart(ByRef index As Integer)
        Dim structRelay As ControllerDevicesStatus
        Dim objDeviceValue As cDeviceValue
        Dim GroupName As String
        Dim intGroupID As Integer = 0
        Dim intDeviceNumber As Integer = 0
        Dim CardKind As CARD_KIND
        Try
            Dim RelayCount As Short = m_objDevicesGroupsManager.TotalOutputDevicesConnectedForDisplay

            Dim ValueIfNotConnected As Integer = 100663343
            Dim CrosCoolExist As Boolean = m_objDevicesGroupsManager.IsDeviceConnected("RDT5", 1, TypeOfIO.OutputDevices)

            ' When RDT5 device 1 is connected as an output, the buffer holds one relay record
            ' fewer than the display count. For example, 12 displayed outputs with RDT5 present
            ' give 11 records.
            If CrosCoolExist = True Then RelayCount -= 1

            For intRelayIndex As Integer = 0 To RelayCount - 1
                structRelay = New ControllerDevicesStatus()
                ' Both reads advance index, so they run before the lookups below. A bad ID then
                ' only skips its own record and does not shift the ones after it.
                ElementConverterA(conv_buf, structRelay.DeviceID, DataDirection.FromByteArray, index)
                ElementConverterA(conv_buf, structRelay.Status, DataDirection.FromByteArray, index)
                Try
                    GroupName = m_objDevicesGroupsManager.GroupKeyName(structRelay.DeviceID)
                    intGroupID = m_objDevicesGroupsManager.GroupIDByDeviceID(structRelay.DeviceID)
                    intDeviceNumber = m_objDevicesGroupsManager.DeviceNumber(structRelay.DeviceID)
                    CardKind = m_objDevicesGroupsManager.GetDeviceCardType(structRelay.DeviceID)
                    ' A VFC-driven fan can report any nonzero level. Forcing that level to 1 lets
                    ' cDeviceValue map it to the "on" text: mOnOff holds only the indexes 0 and 1,
                    ' so a level such as 7 would otherwise fall back to the raw number.
                    If GroupName = "TunnelFan" Or GroupName = "ExhaustFan" Or GroupName = "StirFan" Then
                        If CardKind = CARD_KIND.VFC Then
                            If structRelay.Status <> 0 Then structRelay.Status = 1
                        End If
                    End If
                    objDeviceValue = New cDeviceValue(GroupName, m_objDevicesGroupsManager.GroupKeyName(structRelay.DeviceID), structRelay.DeviceID, structRelay.Status, 0, CardKind, Language("PP_ONN"), Language("PP_OFF"), m_objValueConverterFunc)

                    m_structMainScreen.m_listObjDevicesValues.Add(objDeviceValue)

                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
            Throw New Exception("Failed To Read Relay Data:" & vbNewLine + ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Layer-based sensor reader for older memory versions. It reads one record per entry in
    ''' IOMap.InoutDevicesMap. A record with ID 0 or lower is still consumed but produces no entry.
    ''' </summary>
    Private Sub ReadSensorsPartLayers(ByRef index As Integer)
        Dim structSensor As ControllerSensorsStatus
        Dim objDeviceValue As cDeviceValue
        Dim GroupName As String
        Dim CardKind As CARD_KIND

        For intSensorIndex As Integer = 0 To m_objDevicesGroupsManager.IOMap.InoutDevicesMap.Count - 1
            Try
                structSensor = New ControllerSensorsStatus()
                ElementConverterA(conv_buf, structSensor.SensorID, DataDirection.FromByteArray, index)
                ElementConverterA(conv_buf, structSensor.Value, DataDirection.FromByteArray, index)
                ElementConverterA(conv_buf, structSensor.IsActiveZone, DataDirection.FromByteArray, index)
                If structSensor.SensorID > 0 Then

                    Try
                        GroupName = m_objDevicesGroupsManager.GroupKeyName(structSensor.SensorID)
                        CardKind = m_objDevicesGroupsManager.GetDeviceCardType(structSensor.SensorID)
                        objDeviceValue = New cDeviceValue(GroupName, m_objDevicesGroupsManager.GroupKeyName(structSensor.SensorID), structSensor.SensorID, structSensor.Value, structSensor.IsActiveZone, CardKind, Language("PP_ONN"), Language("PP_OFF"), m_objValueConverterFunc)
                        m_structMainScreen.m_listObjDevicesValues.Add(objDeviceValue)

                    Catch ex As Exception
                        ' Failures are counted in a field that persists across calls instead of
                        ' being logged each time.
                        m_intSensorIDParserFailorCounter += 1
                    End Try
                End If

            Catch ex As Exception
                m_intSensorIDParserFailorCounter += 1
            End Try
        Next
        ' The counter is tested only after the whole loop and logged only when it equals exactly
        ' 10000. It is then reset, so the next count starts from zero.
        If m_intSensorIDParserFailorCounter = 10000 Then
            WriteErrorToFile("MainScreen", "ReadRelaysPart", m_intControllerID, 0, "Failed To Parse Relay ID", 0)
            m_intSensorIDParserFailorCounter = 0
        End If
    End Sub

    ''' <summary>
    ''' Sensor reader for memory versions above 4. The record count is the number of devices not on
    ''' a scale (SCL) card, and it is stored in Count_Without_Scale_Card. Unlike the layer reader,
    ''' each unresolved ID is written to the error log with its value.
    ''' </summary>
    Private Sub ReadSensorsPart(ByRef index As Integer)
        Dim structSensor As ControllerSensorsStatus
        Dim objDeviceValue As cDeviceValue
        Dim GroupName As String
        Dim CardKind As CARD_KIND
        Try

            ' The count is fixed before the loop, so it must match how many input records the
            ' controller packed after the relays.
            Count_Without_Scale_Card = m_objDevicesGroupsManager.GetNumberOfDevicesWithoutCard(CARD_KIND.SCL)
            For intSensorIndex As Integer = 0 To Count_Without_Scale_Card - 1
                structSensor = New ControllerSensorsStatus()
                ElementConverterA(conv_buf, structSensor.SensorID, DataDirection.FromByteArray, index)
                ElementConverterA(conv_buf, structSensor.Value, DataDirection.FromByteArray, index)
                ElementConverterA(conv_buf, structSensor.IsActiveZone, DataDirection.FromByteArray, index)
                ' ID 0 or lower marks an unused slot. Its three fields have already been read, so
                ' the cursor stays aligned.
                If structSensor.SensorID > 0 Then

                    Try
                        GroupName = m_objDevicesGroupsManager.GroupKeyName(structSensor.SensorID)
                        CardKind = m_objDevicesGroupsManager.GetDeviceCardType(structSensor.SensorID)

                        objDeviceValue = New cDeviceValue(GroupName, m_objDevicesGroupsManager.GroupKeyName(structSensor.SensorID), structSensor.SensorID, structSensor.Value, structSensor.IsActiveZone, CardKind, Language("PP_ONN"), Language("PP_OFF"), m_objValueConverterFunc)
                        m_structMainScreen.m_listObjDevicesValues.Add(objDeviceValue)

                    Catch ex As Exception
                        WriteErrorToFile("MainScreen", "ReadSensorsPart", m_intControllerID, 0, "Failed To Parse the Follow Input Device ID:" & structSensor.SensorID)
                    End Try
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Failed To Read Relay Data:" & vbNewLine + ex.ToString)
        End Try
 
    End Sub
    ''' <summary>
    ''' Reads one silo record per slot in the Silo group and stores each current value under a
    ''' 1-based key in m_IntSiloInventory. It is not called from ReadDeviceData.
    ''' </summary>
    Private Sub ReadSiloPart(ByRef index As Integer)
        Dim structSilo As ControllerSiloStatus
        Dim SiloCount As Short = m_objDevicesGroupsManager.MaxDevicesInGroup("Silo")
        For intSiloIndex As Integer = 0 To SiloCount - 1
            structSilo = New ControllerSiloStatus()
            ' The ID is read outside the Try, so a failure there leaves this method. Failures on
            ' the value reads are handled per silo.
            ElementConverterA(conv_buf, structSilo.SiloID, DataDirection.FromByteArray, index)
            Try
                ElementConverterA(conv_buf, structSilo.Value, DataDirection.FromByteArray, index)
                ElementConverterA(conv_buf, structSilo.MaxValue, DataDirection.FromByteArray, index)
                ' Dictionary.Add throws if the key already exists. Values are stored as Short.
                m_structMainScreen.m_IntSiloInventory.Add(intSiloIndex + 1, structSilo.Value)

            Catch ex As Exception
                ' Only the local copy gets -100, and that copy is not stored anywhere.
                structSilo.Value = -100
            End Try

        Next
    End Sub

#End Region

#Region "Version specific"

#End Region

    ''' <summary>
    ''' A plain holder for the main-screen status and info fields. The four lists hold the daily
    ''' weight history and the hourly temperature history, each paired with its targets.
    ''' </summary>
    Public Class MainScreenStatusAndInfoData
        Public m_intCurrentLevelCFM As Single
        Public m_intDailyFeed As Single
        Public m_intDailyWater As Single
        Public m_intAverageWeight As Single
        Public m_intWindSpeed As Single
        Public m_intFeedConsumption As UInteger
        Public m_intWodPressure As Integer
        Public m_intFeedConsumptionRate As Integer
        Public m_intCurrentBirdsCountInHouse As Integer
        Public m_intCFMPercentage As Integer
        Public m_intBirdsLivability As Short
        Public m_intPressure As Short
        Public m_intTargetPressure As Short
        Public m_intFlock As Short
        Public m_intDay As Short
        Public m_intWindDir As Short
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
        Public m_intEggRoomTemperature As Short
        Public m_intWorkRoomTemperature As Short
        Public m_intFeedAreaTemperature As Short
        Public m_intStatus As Byte
        Public m_intBroodinZone As Byte
        Public m_intVentMode As Byte
        Public m_intVentStagePrecition As Byte
        Public m_intCycle As Byte
        Public m_intHumidityAverage As Byte
        Public m_IsRaining As Byte
        Public m_boolSignatureHasChanged As Byte
        Public m_intAlarmFlag As Byte
        Public m_boolIsControllerLocked As Boolean
        Public m_intCurrentUser As Byte
        Public m_MinStage As Byte
        Public m_MaxStage As Byte
        Public m_HumEggRoom As Byte
        Public m_IsFeeding As Byte

        Public m_FemalesAverageWeight As Single
        Public m_MalesAverageWeight As Single
        Public m_FemalesNoOfWeights As Short
        Public m_MalesNoOfWeights As Short

        Public m_intSwitchChangeFlag As Byte
        Public m_intTempReminderFlag As Byte

        Public m_listLast10DaysAvgWeight As New List(Of Single)
        Public m_listLast10DaysTargetWeight As New List(Of Single)
        Public m_listLast24HrsAvgTemperature As New List(Of Single)
        Public m_listLast24HrsTargetTemperature As New List(Of Single)
    End Class

    ''' <summary>
    ''' Wraps one device reading and computes its display text once, in the constructor, by means of
    ''' SetValue. Later reads of Value and IsActive use only that stored text.
    ''' </summary>
    Public Class cDeviceValue
        Private Const NOT_CONNECTED As String = "- - -"
        Private mDeviceID As DeviceID
        Private mGroupName As String
        Private mGroupNameForDisplay As String
        Private mValue As Object
        Private mValueForDisplay As String
        Private mActiveZone As Boolean
        Private mCardKind As CARD_KIND
        Private mNotConnectedValue As Integer
        Private mOnOff As New List(Of String)
        ''' <summary>
        ''' Not referenced by any shown member.
        ''' </summary>
        Private mDevider As Int16
        Private mValueConvertor As Dictionary(Of String, Func(Of Object, Object))


        Public Sub New(ByVal GroupName As String, ByVal GroupNameForDisplay As String, ByVal ID As Integer, ByVal Value As Object, ByVal ActiveZone As Byte, ByVal CardKind As CARD_KIND, ByVal OnString As String, ByVal offString As String, ByVal ValueConverterFunc As Dictionary(Of String, Func(Of Object, Object)))

            mDeviceID.Addr = ID
            mValue = Value
            mCardKind = CardKind
            mValueConvertor = ValueConverterFunc
            ' Order matters: index 0 is the "off" text and index 1 is the "on" text, so a status
            ' of 0 or 1 can index this list directly.
            mOnOff.AddRange({offString, OnString})
            mGroupName = GroupName
            mGroupNameForDisplay = GroupNameForDisplay
            mActiveZone = ActiveZone <> 0
            ' SetValue needs every field set above, including the converter dictionary and the
            ' active-zone flag.
            SetValue()
        End Sub

        Public Readonly Property ID As Integer
            Get
                Return mDeviceID.Addr
            End Get
        End Property

        Public Readonly Property DeviceGroupName As String
            Get
                Return mGroupName
            End Get

        End Property

        Public Readonly Property DeviceNumber As Short
            Get
                Return mDeviceID.DeviceNumber
            End Get

        End Property


        Public Readonly Property Value As String
            Get
                Return mValueForDisplay
            End Get
        End Property

        ''' <summary>
        ''' This is True only for VFC, ID and EIC cards. It also requires the display text to be a
        ''' number above zero or to equal the "on" string. Text such as "- - -" or "(23.5)" is not
        ''' numeric, so it gives False.
        ''' </summary>
        Public Readonly Property IsActive As Boolean
            Get
                If mCardKind = CARD_KIND.VFC Or mCardKind = CARD_KIND.ID Or mCardKind = CARD_KIND.EIC Then
                    If (IsNumeric(mValueForDisplay) = True AndAlso CType(mValueForDisplay, Double) > 0) Or mValueForDisplay = mOnOff(1) Then Return True
                End If
                Return False
            End Get
        End Property


        ''' <summary>
        ''' Builds the display text in three steps. First it applies a per-group conversion and
        ''' chooses a not-connected sentinel. Next it replaces the text with "- - -" when the raw
        ''' value equals that sentinel. Last it applies card-specific overrides. Groups with no
        ''' matching Case keep the raw value and the -999 sentinel.
        ''' </summary>
        Private Sub SetValue()
            mValueForDisplay = mValue
            mNotConnectedValue = -999
            Select Case mGroupName
                Case "Temperature", "CircuitBreaker"
                    mNotConnectedValue = 10000
                    ' The converter dictionary must contain "Temperature" and "Weight" keys. A
                    ' missing key throws out of the constructor.
                    mValueForDisplay = mValueConvertor("Temperature")(mValue)

                    ' A reading from an inactive zone is shown in parentheses. For example, a
                    ' converted 23.5 is shown as "(23.5)".
                    If mActiveZone = False Then mValueForDisplay = "(" & mValueForDisplay & ")"

                Case "CO2"
                    mNotConnectedValue = -1
                    mValueForDisplay = mValue
                Case "HumidityIn", "HumidityOut"
                    mNotConnectedValue = 255
                    mValueForDisplay = mValue
                Case "Silo"
                    mNotConnectedValue = 255
                    mValueForDisplay = String.Format("{0:0}", Val(mValueConvertor("Weight")(mValue)))
                Case "Scale"
                    mNotConnectedValue = 255
                    mValueForDisplay = mValueConvertor("Weight")(mValue)
                Case "EggCounter"
                    mValueForDisplay = mValue
            End Select

            ' The comparison uses the raw value, not the converted text. A raw 255 from HumidityIn
            ' therefore shows "- - -" whatever the conversion produced.
            If mValue = mNotConnectedValue Then mValueForDisplay = NOT_CONNECTED

            ' For VFC and ID cards, the card rule overrides the group conversion above, except
            ' when the device is disconnected.
            If (mCardKind = CARD_KIND.VFC Or mCardKind = CARD_KIND.ID) And mValueForDisplay <> NOT_CONNECTED Then
                Try
                    Select Case mGroupName

                        ' Opening-type groups keep their raw numeric value instead of on/off text.
                        Case "TunnelOpen", "InletOpen", "AtticOpen", "ZoneInletOpen", "CurtainOpen"
                            mValueForDisplay = mValue
                        Case Else
                            ' A status of 0 gives the "off" text and 1 gives the "on" text. Any
                            ' other value throws an index error, and the catch below then shows
                            ' the raw number.
                            mValueForDisplay = mOnOff(mValue)
                    End Select
                Catch ex As Exception


                    mValueForDisplay = mValue
                End Try

            ElseIf mCardKind = CARD_KIND.EIC And mValueForDisplay <> NOT_CONNECTED Then
                ' EIC cards always show the raw value, which replaces any converted or
                ' parenthesized text.
                mValueForDisplay = mValue
            End If

        End Sub


    End Class

    ''' <summary>
    ''' A container for one screen refresh. It holds the status/info object, the device entries that
    ''' ReadDeviceData rebuilds, and the silo inventory keyed by silo number.
    ''' </summary>
    Protected Class MainScreen_Struct
        Public m_objMainScreenStatusAndInfoData As Object
        Public m_listObjDevicesValues As New List(Of cDeviceValue)
        Public m_IntSiloInventory As New Dictionary(Of Short, Short)
        Public Sub New(ByVal Ver As TableVersion)
            m_objMainScreenStatusAndInfoData = New MainScreenStatusAndInfoData
        End Sub
    End Class

    ''' <summary>
    ''' Holds a measured series and its target series for one graph.
    ''' </summary>
    Public Structure GraphData
        Public AvgData As List(Of Single)
        Public TargetData As List(Of Single)
    End Structure

End Class
