' Holds the main-screen snapshot of a controller table and turns it into display strings. CopyData
' walks the shared buffer in a fixed field order through ElementConverterA, filling one
' MainScreen_Struct and updating relay-to-device links in the device manager. It then calls
' ParseMainScreenData, which derives the temperature strings, vent-mode text and ventilation
' flags. The read-only properties only format stored values, using divisors, "- - -" placeholders
' and Language lookups. InitializeTable must fill the cycle status texts before Cycle is read, and
' CopyData must run before TemperatureSensor, whose list starts empty.
Imports DalnoMex
Imports SolnoLio
Imports DeviceManager
Imports Smart.cSmartTable.TemeratureSensors

Public Class MainScreen
    Inherits cSmartTable

	Public Sub New()
		m_intTableCommandID = 11
	End Sub

#Region "Locals"
	''' <summary>
	''' The single raw snapshot: CopyData writes every field into it, and all the properties read
	''' from it.
	''' </summary>
	Private m_structMainScreen As New MainScreen_Struct

	''' <summary>
	''' Holds three formatted temperatures in sensor order, rebuilt by each ParseMainScreenData
	''' call, so TemperatureSensor can only index 0 to 2.
	''' </summary>
	Private m_listintTemperatureValues As New List(Of String)
	Private m_strVentMode As String
	''' <summary>
	''' Indexed directly by Cycle_Status in Cycle. Entry 0 is the placeholder, 1 is the off text and
	''' 2 is the on text.
	''' </summary>
	Private m_listStrDeviceStatus As New List(Of String)

	Private Const VAR_HEAT_INDEX As Byte = 2
	Private Const VAR_FAN_INDEX As Byte = 1
	Private Const TRIAC_INDEX As Byte = 0
	Private Const INLET_INDEX As Byte = 1

#End Region

	Private Class MainScreen_Struct

		Public Net_Alarm As New cNetAlarm

		''' <summary>
		''' Ten relay slots; CopyData gives them IONumber 1 to 10.
		''' </summary>
		Public Relays(9) As DeviceManager.structIOAttribute
		Public Water As UInteger
		Public Feed As UInteger


		Public WindDirection As Integer
		Public WindSpeed As Integer

		Public Time As Short
		Public Cycle_Status As Short
		Public Cycle_Total_On As Short
		Public Cycle_Total_Off As Short
		Public Cycle_Left As Short
		Public Growth_Day As Short
		Public Humidity As Short
		Public AverageTemperature As Short
		''' <summary>
		''' Three slots; the CopyData loop reads exactly as many values as the array holds, and so
		''' do the AnalogOutput (four) and CurtainPosition (two) loops.
		''' </summary>
		Public TemperatureSensorsRead(2) As Short	' 3 sensor
		Public OutsideTemperatureRead As Short
		Public TargetTemperature As Short

		Public Target_Humidity As Short

		Public AnalogOutput(3) As Short
		Public CurtainPosition(1) As Short

		Public Triac As Short
		Public VentMode As Byte
		Public HumidityTreatment As Byte
		Public Light_Status As Byte

	End Class

	Public ReadOnly Property Net_Alarm As cNetAlarm
		Get
			Return m_structMainScreen.Net_Alarm
		End Get
	End Property


	Public ReadOnly Property Global_Alarm_Status As Alarm_Status
		Get
			' Severity comes from the low five bits of Alarm_Info. For example, &H0203 gives count
			' 2 with bits 3, so the result is HIGH. &H0220 gives count 2 with bits 0, so the
			' result is LOW.
			If AlarmCount = 0 Then Return Alarm_Status.ALARM_IGNORE
			If (m_structMainScreen.Net_Alarm.Alarm_Info And 31) = 0 Then Return Alarm_Status.ALARM_LOW
			Return Alarm_Status.ALARM_HIGH
		End Get
	End Property

	Public ReadOnly Property AlarmCount As Integer
		Get
			' The alarm count is bits 8 to 15 of Alarm_Info, so &H0305 yields 3.
			Return (CShort(m_structMainScreen.Net_Alarm.Alarm_Info >> 8) And &HFF)
		End Get
	End Property

	Default Public ReadOnly Property TemperatureSensor(ByVal RequestedTemp As TemeratureSensors, Optional ForCalibration As Boolean = False) As String
		Get
			' The configured role of the third sensor input hides one of two readings. In either
			' role, the hidden reading is shown as "N/A" unless the caller asks for calibration.
			Select Case m_enumTemperatureSensor3Function
				Case TemperatureSensor3Function.AsOutTemperatureSensor
					If RequestedTemp = TemeratureSensors.TemeratureSensor3 Then
						' The calibration value is the raw reading, not passed through
						' TempToViewNew like the list entries.
						If ForCalibration Then Return CStr(m_structMainScreen.OutsideTemperatureRead)
						Return "N/A"

					End If


				Case TemperatureSensor3Function.AsTemperatureSensor3
					If RequestedTemp = TemeratureSensors.OutsideTemeratureSensor Then
						If ForCalibration Then Return m_listintTemperatureValues(2)
						Return "N/A"
					End If


			End Select


			' All other requests fall through to the list by the enum's integer value, which must
			' lie within 0 to 2.
			Return m_listintTemperatureValues(CInt(RequestedTemp))
		End Get
	End Property

	Public ReadOnly Property OutsideTemperatureRead As String
		Get
			Return TempToViewNew(m_structMainScreen.OutsideTemperatureRead)
		End Get
	End Property
	Public ReadOnly Property TargetTemperature As String
		Get
			Return TempToViewNew(m_structMainScreen.TargetTemperature)
		End Get
	End Property


	Public ReadOnly Property AverageTemperature As String
		Get
			Return TempToViewNew(m_structMainScreen.AverageTemperature)

		End Get
	End Property


	Public ReadOnly Property Humidity As String
		Get

			' -10 is the no-reading marker. Other values are tenths, so 655 shows as 65.5.
			If m_structMainScreen.Humidity = -10 Then Return "- - -"

			Return m_structMainScreen.Humidity / 10

		End Get
	End Property

	Public ReadOnly Property Target_Humidity As String
		Get
			If m_structMainScreen.Target_Humidity = -10 Then Return "- - -"

			Return m_structMainScreen.Target_Humidity / 10
		End Get
	End Property

	Public ReadOnly Property VentMode As String
		Get

			Return m_strVentMode

		End Get
	End Property

	Public ReadOnly Property HumidityTreatment As String
		Get
			' The key is the prefix plus the byte value, so 1 looks up "SM_NO_YES1".
			Return Language("SM_NO_YES" & m_structMainScreen.HumidityTreatment)
		End Get
	End Property

	Public ReadOnly Property Growth_Day As Short
		Get
			Return m_structMainScreen.Growth_Day
		End Get
	End Property

	Public ReadOnly Property Cycle As String
		Get
			Dim strStartState As String = ""

			If m_structMainScreen.Cycle_Status = CycleStatus.NoCycle Then Return ""
			If m_structMainScreen.Cycle_Status = CycleStatus.CycleOff Then
				strStartState = "Left Off"
			Else
				strStartState = "Left On"
			End If

			' With status CycleOff and Cycle_Left 12, this gives the off text, then "12", then "
			' Left Off". Any status other than NoCycle and CycleOff is labelled "Left On".
			Return (m_listStrDeviceStatus(m_structMainScreen.Cycle_Status) & CInt(m_structMainScreen.Cycle_Left) & "  " & strStartState)

		End Get
	End Property

	Public ReadOnly Property CycleOn As String
		Get
			If m_structMainScreen.Cycle_Status = CycleStatus.NoCycle Then Return ""
			Return CStr(m_structMainScreen.Cycle_Total_On)
		End Get
	End Property

	Public ReadOnly Property CycleOff As String
		Get
			If m_structMainScreen.Cycle_Status = CycleStatus.NoCycle Then Return ""
			Return CStr(m_structMainScreen.Cycle_Total_Off)
		End Get
	End Property

	Public ReadOnly Property Feed As UInteger
		Get
			Return m_structMainScreen.Feed
		End Get
	End Property

	Public ReadOnly Property Water As UInteger
		Get
			Return m_structMainScreen.Water
		End Get
	End Property

	Public ReadOnly Property VariableHeat As String
		Get
			' Each analog output is shown only when its function is configured. The returned value
			' is the raw slot value turned into a string.
			If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.VAR_HEATER) Then
				Return m_structMainScreen.AnalogOutput(2)
			Else
				Return "- - -"
			End If
		End Get
	End Property

	Public ReadOnly Property VariableFan1
		Get
			If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.VAR_FAN) Then
				Return m_structMainScreen.AnalogOutput(1)
			Else
				Return "- - -"
			End If
		End Get
	End Property

	Public ReadOnly Property Triac As Short
		Get
			If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.TRIAC) Then
				Return m_structMainScreen.AnalogOutput(0)
			Else
				Return 0
			End If
		End Get
	End Property

	Public ReadOnly Property VariableFan2
		Get
			If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.VAR_FAN) Then
				Return m_structMainScreen.AnalogOutput(2)
			Else
				Return "- - -"
			End If
		End Get
	End Property

	Public ReadOnly Property Inlet
		Get
			If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.INLET) Then
				Return m_structMainScreen.AnalogOutput(1)
			Else
				Return "- - -"
			End If
		End Get
	End Property

	Public ReadOnly Property Light As String
		Get
			' Uses the same key scheme as HumidityTreatment: status 0 looks up "SM_OFF_ON0".
			If Not m_objDeviceManager.DeviceGroupExist(DevicesGroups.LIGHT) Then Return "- - -"
			Return Language("SM_OFF_ON" & m_structMainScreen.Light_Status)
		End Get
	End Property

	Public ReadOnly Property Curtain_Pos1 As String
		Get
			' An empty string is returned only when neither an open group nor a close group
			' exists.
			If Not m_objDeviceManager.DeviceGroupExist(DevicesGroups.CURTAIN_OPEN) And Not m_objDeviceManager.DeviceGroupExist(DevicesGroups.CURTAIN_CLOSE) Then Return ""

			Return (m_structMainScreen.CurtainPosition(0))
		End Get
	End Property

	Public ReadOnly Property Curtain_Pos2 As String
		Get
			' Uses the same test, with 1 as the extra argument to DeviceGroupExist, and reads the
			' second position slot.
			If Not m_objDeviceManager.DeviceGroupExist(DevicesGroups.CURTAIN_OPEN, 1) And Not m_objDeviceManager.DeviceGroupExist(DevicesGroups.CURTAIN_CLOSE, 1) Then Return ""

			Return (m_structMainScreen.CurtainPosition(1))
		End Get
	End Property

	Public ReadOnly Property WindDirection As String
		Get
			' Stored in hundredths, so 1250 shows as 12.5; wind speed uses the same scale.
			Return (m_structMainScreen.WindDirection / 100)
		End Get
	End Property
	Public ReadOnly Property WindSpeed As String
		Get
			Return (m_structMainScreen.WindSpeed / 100)
		End Get
	End Property

	Public ReadOnly Property Time As String
		Get
			Return Utilities.FromNumToTime(m_structMainScreen.Time)
		End Get
	End Property

	Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
		' The base setup runs first, so Language and the shared state are ready before the local
		' lists are built.
		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

		' Without a language table the status texts stay empty, and Cycle would then fail for any
		' status other than NoCycle.
		If Language Is Nothing Then Exit Sub

		' AddRange appends on every call, so repeated initialization grows the list while indexes
		' 0 to 2 keep the same texts.
		m_listStrDeviceStatus.AddRange(New String() {"- - -", Language("SM_Off"), Language("SM_On")})




	End Sub


	Public Overrides Sub CopyData(data_direction As DataDirection)

		Dim i As Integer
		' The buffer position starts at 1 and is passed to every converter call. The sequence of
		' calls below therefore defines the buffer layout, and inserting or reordering a field
		' shifts every field after it.
		Dim index As Integer = 1

		' The alarm block comes first, ahead of the relays.
		GetAlarmsPart(index, m_structMainScreen.Net_Alarm)

#Region "  RELAYS"
		Dim usDeviceStatus As Short	' Analog_Status
		Dim usOldState As Short
		Dim nNewDevice As Integer

		With m_structMainScreen
			For i = 0 To .Relays.Length - 1


				' Relay numbers are 1-based, while the array is 0-based.
				.Relays(i).IONumber = CShort(i + 1)

				'CAUSION :: if order of NewIOState or NewIOAddress or NewDeviceGroup W\D changing 
				'           need to change order in "SendChangedIOAddress_ByGroup->Program Function->Smart software"
				'see if device changed
				ElementConverterA(conv_buf, nNewDevice, data_direction, index)
				' A relay reporting no device is detached from whatever device held it. Otherwise
				' it is connected once its state has been read.
				If nNewDevice = mdlDefinition.NOT_EXIST_IO Then
					m_objDeviceManager.DisconnectIOFromDevice(.Relays(i).IONumber)
				End If
				.Relays(i).DeviceID.Addr = nNewDevice


				ElementConverterA(conv_buf, usOldState, data_direction, index)
				.Relays(i).IOState = CType(usOldState, DeviceManager.IO_STATE)


				' The device status is read only to keep the buffer position aligned. It is not
				' stored.
				ElementConverterA(conv_buf, usDeviceStatus, data_direction, index)

				If nNewDevice <> mdlDefinition.NOT_EXIST_IO Then
					' Connecting comes after the state read because ConnectDeviceToIO needs the
					' new IOState.
					m_objDeviceManager.ConnectDeviceToIO(.Relays(i).DeviceID.Addr, .Relays(i).IONumber, .Relays(i).IOState)
				End If
			Next
		End With
#End Region

		ElementConverterA(conv_buf, m_structMainScreen.Water, data_direction, index)
		ElementConverterA(conv_buf, m_structMainScreen.Feed, data_direction, index)

		ElementConverterA(conv_buf, m_structMainScreen.WindDirection, data_direction, index)
		ElementConverterA(conv_buf, m_structMainScreen.WindSpeed, data_direction, index)
		ElementConverterA(conv_buf, m_structMainScreen.Time, data_direction, index)

		ElementConverterA(conv_buf, m_structMainScreen.Cycle_Status, data_direction, index)
		ElementConverterA(conv_buf, m_structMainScreen.Cycle_Total_On, data_direction, index)
		ElementConverterA(conv_buf, m_structMainScreen.Cycle_Total_Off, data_direction, index)
		ElementConverterA(conv_buf, m_structMainScreen.Cycle_Left, data_direction, index)

		ElementConverterA(conv_buf, m_structMainScreen.Growth_Day, data_direction, index)

		ElementConverterA(conv_buf, m_structMainScreen.Humidity, data_direction, index)
		ElementConverterA(conv_buf, m_structMainScreen.AverageTemperature, data_direction, index)


		Dim im As Integer = m_structMainScreen.TemperatureSensorsRead.Count - 1
		For i = 0 To im Step 1
			ElementConverterA(conv_buf, m_structMainScreen.TemperatureSensorsRead(i), data_direction, index)

		Next


		ElementConverterA(conv_buf, m_structMainScreen.OutsideTemperatureRead, data_direction, index)
		ElementConverterA(conv_buf, m_structMainScreen.TargetTemperature, data_direction, index)

		ElementConverterA(conv_buf, m_structMainScreen.Target_Humidity, data_direction, index)

		im = m_structMainScreen.AnalogOutput.Count - 1
		For i = 0 To im Step 1
			ElementConverterA(conv_buf, m_structMainScreen.AnalogOutput(i), data_direction, index)

		Next

		im = m_structMainScreen.CurtainPosition.Count - 1
		For i = 0 To im Step 1
			ElementConverterA(conv_buf, m_structMainScreen.CurtainPosition(i), data_direction, index)

		Next

		ElementConverterA(conv_buf, m_structMainScreen.Triac, data_direction, index)

		ElementConverterA(conv_buf, m_structMainScreen.VentMode, data_direction, index)
		ElementConverterA(conv_buf, m_structMainScreen.HumidityTreatment, data_direction, index)
		ElementConverterA(conv_buf, m_structMainScreen.Light_Status, data_direction, index)


		' Runs last so that the derived strings and flags reflect the values just copied.
		ParseMainScreenData()
	End Sub

	Private Sub ParseMainScreenData()

		With m_structMainScreen
			' Clear followed by three adds keeps the list at exactly three entries.
			m_listintTemperatureValues.Clear()
			m_listintTemperatureValues.AddRange(New String() {TempToViewNew(.TemperatureSensorsRead(0)), TempToViewNew(.TemperatureSensorsRead(1)), TempToViewNew(.TemperatureSensorsRead(2))})

			' All three flags are reset first, so a VentMode that matches no case leaves every
			' ventilation flag at NO.
			m_enumMinimumVentilation = YES_NO.NO
			m_enumNaturalVentilation = YES_NO.NO
			m_enumTunnelVentilation = YES_NO.NO

			' The key is the prefix plus the byte value, so mode 2 looks up "VentMode_2".
			m_strVentMode = Language("VentMode_" & m_structMainScreen.VentMode.ToString)

			Select Case m_structMainScreen.VentMode
				Case enumSmartVentMode.MinimumVent
					m_enumMinimumVentilation = YES_NO.YES
				Case enumSmartVentMode.Natural
					m_enumNaturalVentilation = YES_NO.YES
				Case enumSmartVentMode.Tunnel
					m_enumTunnelVentilation = YES_NO.YES
			End Select

		End With

	End Sub


End Class
