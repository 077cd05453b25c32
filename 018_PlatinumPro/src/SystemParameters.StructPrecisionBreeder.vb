' Copies the values a user has edited in the system-parameters grid back into the controller's
' table objects. Plain values are read by row name from dg_table. Rows that hold a selection are
' read from column 1 of dg_display, at the row number that the same name has in dg_table. On the
' way in, temperature differences pass through DiffToTransmit, absolute temperatures through
' TempToTransmit, wind speeds through WindSpeedTransmit and time text through FromTimeToNum. Heat
' mode, table version, controller type, memory version and level-control mode decide which fields
' are written; fields on a branch that is not taken keep their earlier values.
#Region "Imports"

Imports System.Data.SqlClient
Imports DalnoMex
Imports DalnoMex.Utilities
Imports System.Math
Imports SolnoLio
#Region "Alarms"
Imports PlatinumPro.Alarms
Imports PlatinumPro.major_minor_alarm_search
Imports PlatinumPro.CurveDevice
#End Region


#End Region
Partial Public Class SystemParameters
	Inherits cPlatinumProTable

	''' <summary>
	''' Writes only to the m_obj… table fields and never reads them back, except the flush pressure
	''' near the end, which is compared with its current value before it is overwritten. The curtain
	''' and soft-minimum sections are handed to UpdateCurtainsStruct, UpdateCurtainCalibrationStruct
	''' and UpdateSoftMinSetPoint, which receive the same two grids.
	''' </summary>
	Protected Overridable Sub UpdateStructPrecisionBreeder(ByRef dg_table As datagridTable, dg_display As datagridDisplay)

		Dim intIndexTemp As Integer = 0

		' One Try covers every section, so the first conversion that fails stops the method at
		' that row. For example, CByte of 300 raises OverflowException, and every section after
		' that row is left unwritten.
		Try

			With dg_table
				'' system temperature curve structure
				m_objSys_Temp_Curve.m_structSysTempCurve.Offset = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Offset")))
				' Each row named here is a temperature difference, so the grid value is converted
				' to Single and then to its transmitted form by DiffToTransmit before it is
				' stored.
				m_objSys_Temp_Curve.m_structSysTempCurve.Reminder = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Reminder")))
				m_objSys_Temp_Curve.m_structSysTempCurve.Target_Hyst = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Target_Hyst")))
				m_objSys_Temp_Curve.m_structSysTempCurve.Heater_Hyst = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Heater_Hyst")))
				' A percentage goes straight through CByte with no conversion. CByte rounds half
				' to even, so 2.5 becomes 2 and 3.5 becomes 4, and anything outside 0–255 throws.
				m_objSys_Temp_Curve.m_structSysTempCurve.Temp_Comp_Percent = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Temp_Comp_Percent"))
				m_objSys_Temp_Curve.m_structSysTempCurve.Fast_Cool_respond = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Fast_Cool_respond")))

				' The byte comes from dg_display column 1 at the row that "Min_Heater" has in
				' dg_table, not from dg_table's value. The two grids must therefore keep their
				' rows in the same order.
				m_objSys_Temp_Curve.m_structSysTempCurve.Min_Heater = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_TempCurve_Struct.Min_Heater"), 1))
				m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Non_Brood_diff")))

				'' cycle heaters
				m_objSysCycleHeater.Low_Diff = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "m_objSysCycleHeater.Low_Diff")))
				m_objSysCycleHeater.High_Diff = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "m_objSysCycleHeater.High_Diff")))
				' Min_On_Time is stored as an Integer with no unit conversion.
				m_objSysCycleHeater.Min_On_Time = CInt(Utilities.GetValueFromGridByName(dg_table, "m_objSysCycleHeater.Min_On_Time"))

				'' system radiant heaters
				m_objSys_RadiantHeaters.m_structRadiantHeaters.Rad_Diff = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Rad_Diff")))
				m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.High_Rad_Diff")))
				' Ignition_Rad_Time is stored as a byte as entered, while the two radiant
				' differences above go through DiffToTransmit.
				m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"))

				'' variable heaters
				If m_objProgramSetup.HeatMode = CType(1, VarHeatMode) Then
					' Heat mode 1 writes only the low and high output-temperature differences. Any
					' other mode writes the above/below differences and ResponseTime instead. In
					' either case the pair that is not written keeps whatever it held before.
					m_objSys_VariabletHeaters.LowOutputTemperatureDiff = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Low_Output_Temp_Diff")))
					m_objSys_VariabletHeaters.HighOutputTemperatureDiff = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.High_Output_Temp_Diff")))
				Else
					m_objSys_VariabletHeaters.DiffAboveHeat = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Diff_Above_Heat")))
					m_objSys_VariabletHeaters.DiffBelowHeat = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Diff_Below_Heat")))
					' ResponseTime is a byte taken as entered, so values above 255 throw.
					m_objSys_VariabletHeaters.ResponseTime = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.ResponseTime"))
				End If
				'' system humidity
				m_objSys_Humidity.HumidityHyst = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Hyst"))
				' Like Min_Heater, this selection comes from dg_display column 1, located by the
				' row name in dg_table.
				m_objSys_Humidity.HumidityBelowheat = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Below_heat"), 1))
				' The text kept here is matched below to choose HumidityTreatment.
				m_objSys_Humidity.strSelectedDevice = CStr(Utilities.GetValueFromGridByName(dg_table, "Sys_Humidity_Treatment"))


				' The two exact matches compare the text with the translated labels for "none" and
				' "level". Otherwise InStr searches for the exhaust-fan label, then the tunnel-fan
				' label. InStr returns the 1-based position of the label, or 0 when it is absent,
				' and that Integer is read as a Boolean. A label found at position 5 gives 5,
				' which counts as True. The exhaust label is checked first, so text holding both
				' labels yields Exh. Text matching none of them leaves HumidityTreatment
				' unchanged.
				Select Case m_objSys_Humidity.strSelectedDevice
					Case Language("PP_TreatmentBy0")
						m_objSys_Humidity.HumidityTreatment = TreatmentBy.None
					Case Language("PP_Level")
						m_objSys_Humidity.HumidityTreatment = TreatmentBy.Level
					Case Else
						If InStr(m_objSys_Humidity.strSelectedDevice, Language("Relay_layout_ExhFan")) Then
							m_objSys_Humidity.HumidityTreatment = TreatmentBy.Exh
						ElseIf InStr(m_objSys_Humidity.strSelectedDevice, Language("Relay_layout_TunnelFan")) Then
							m_objSys_Humidity.HumidityTreatment = TreatmentBy.Tunnel
						End If
				End Select
				' Fan is the entry of intComboList at the position held in dg_display column 1 for
				' the treatment row. A position past the end of the list throws.
				m_objSys_Humidity.Fan = m_objSys_Humidity.intComboList(CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Humidity_Treatment"), 1)))

				' Only tables of version 3 or later have these fields. Among those, only
				' controller types 1101 through 1104 (the inclusive range in the Case) and 1116
				' get them written. Every other type skips the block.
				If m_objSys_Humidity.Table_Version >= CType(3, TableVersion) Then
					Select Case m_enumPlatinumType
						Case CType(1101, ControllerType) To CType(1104, ControllerType), CType(1116, ControllerType)
							m_objSys_Humidity.Humiditybyheater = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Humidity_New.Treatment_By_Heaters"), 1))
							' The outside temperature and the stop difference are stored with CSng
							' only, with no DiffToTransmit, unlike their CO2 counterparts below.
							m_objSys_Humidity.Humidityoutsidetempbyheater = CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_Humidity_New.Treatment_Out_Temp"))
							m_objSys_Humidity.Humiditydiffforheat = CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_Humidity_New.Diff_to_Stop_Treat_By_Heaters"))
					End Select
				End If

				' CO2 follows the same steps as humidity: a below-heat flag from dg_display, then
				' the device text, then the matching of that text to a treatment.
				m_objSys_CO2.CO2Belowheat = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CO2Level_Struct.CO2TreatmentBelowHeat"), 1))
				m_objSys_CO2.strSelectedDevice = CStr(Utilities.GetValueFromGridByName(dg_table, "Sys_CO2_Treatment"))
				' The matching rules are the same as for humidity: exact labels first, then the
				' exhaust and tunnel substrings, and unmatched text leaves CO2Treatment as it was.
				Select Case m_objSys_CO2.strSelectedDevice
					Case Language("PP_TreatmentBy0")
						m_objSys_CO2.CO2Treatment = TreatmentBy.None
					Case Language("PP_Level")
						m_objSys_CO2.CO2Treatment = TreatmentBy.Level
					Case Else
						If InStr(m_objSys_CO2.strSelectedDevice, Language("Relay_layout_ExhFan")) Then
							m_objSys_CO2.CO2Treatment = TreatmentBy.Exh
						ElseIf InStr(m_objSys_CO2.strSelectedDevice, Language("Relay_layout_TunnelFan")) Then
							m_objSys_CO2.CO2Treatment = TreatmentBy.Tunnel
						End If
				End Select
				' Fan is looked up in the CO2 object's own intComboList by the selected position.
				m_objSys_CO2.Fan = m_objSys_CO2.intComboList(CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CO2_Treatment"), 1)))


				' This test is the inverse of the humidity one. Types 1106, 1107, 1115 and 1117
				' hit an empty Case and write nothing. Every other type, for example 1101, falls
				' to Case Else and has its heater fields written.
				If m_objSys_CO2.Table_Version >= CType(3, TableVersion) Then
					Select Case m_enumPlatinumType
						Case CType(1106, ControllerType), CType(1107, ControllerType), CType(1115, ControllerType), CType(1117, ControllerType)
						Case Else
							m_objSys_CO2.CO2ByHeater = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CO2_New.CO2ByHeater"), 1))
							' Unlike the humidity heater fields, both CO2 heater values go through
							' DiffToTransmit.
							m_objSys_CO2.OutTempByHeat = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_CO2_New.OutTempByHeat")))
							m_objSys_CO2.DiffForHeat = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_CO2_New.DiffForHeat")))
					End Select
				End If

				' Ammonia rows are read only when the memory version is 18 or above. Older memory
				' versions leave the ammonia object untouched.
				If m_intMemoryVersion >= 18 Then
					m_objSys_Ammonia_Pre.AmmoniaBelowheat = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_AmmoniaLevel_Struct.AmmoniaTreatmentBelowHeat"), 1))
					m_objSys_Ammonia_Pre.strSelectedDevice = CStr(Utilities.GetValueFromGridByName(dg_table, "Sys_Ammonia_Treatment"))

					' The same label matching as for humidity and CO2 sets AmmoniaTreatment.
					Select Case m_objSys_Ammonia_Pre.strSelectedDevice
						Case Language("PP_TreatmentBy0")
							m_objSys_Ammonia_Pre.AmmoniaTreatment = TreatmentBy.None
						Case Language("PP_Level")
							m_objSys_Ammonia_Pre.AmmoniaTreatment = TreatmentBy.Level
						Case Else
							If InStr(m_objSys_Ammonia_Pre.strSelectedDevice, Language("Relay_layout_ExhFan")) Then
								m_objSys_Ammonia_Pre.AmmoniaTreatment = TreatmentBy.Exh
							ElseIf InStr(m_objSys_Ammonia_Pre.strSelectedDevice, Language("Relay_layout_TunnelFan")) Then
								m_objSys_Ammonia_Pre.AmmoniaTreatment = TreatmentBy.Tunnel
							End If
					End Select
					' IntComboList differs from intComboList only in case, which Visual Basic
					' ignores. The lookup works as for the other two fans.
					m_objSys_Ammonia_Pre.Fan = m_objSys_Ammonia_Pre.IntComboList(CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Ammonia_Treatment"), 1)))
				End If

				'' system static pressure
				m_objSys_StaticPressure.m_structSysPressure.Wind_Gust = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Wind_Gust"))
				' Tunnel_press, TransitionTunnel and SideVent are selection rows, read from
				' dg_display column 1.
				m_objSys_StaticPressure.m_structSysPressure.Tunnel_press = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_press"), 1))
				m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.TransitionTunnel"), 1))
				m_objSys_StaticPressure.m_structSysPressure.SideVent = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SideVent"), 1))
				' The low and high pressure temperatures are converted with DiffToTransmit, the
				' same as the difference rows.
				m_objSys_StaticPressure.m_structSysPressure.Pressure_Low_Temp = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Low_Temp")))
				m_objSys_StaticPressure.m_structSysPressure.Pressure_Hi_Temp = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Hi_Temp")))
				' PressEmergencyDelay is a Short, so it accepts values from -32768 to 32767.
				m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.PressEmergencyDelay"))
				m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.EmergecyOpen"))
				m_objSys_StaticPressure.m_structSysPressure.Min_Level_Low_Press = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Min_Level_Low_Press"))
				m_objSys_StaticPressure.m_structSysPressure.Tunnel_Low_Press = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_Low_Press"))
				m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Produce_Time"))
				m_objSys_StaticPressure.m_structSysPressure.AtticAdvanceOpen = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.AtticAdvanceOpen"))

				' Level-control mode 4 fills the by-weight minimum/maximum structure here. Mode 3
				' hands over to UpdateSoftMinSetPoint. Any other mode writes neither.
				If m_objProgramSetup.LevelControl = CType(4, LevelControl) Then
					' The cast to cTable is what reaches Table_Version. Versions 1 and 2 use
					' m_StructMinMaxLevel. Any other version number, including 0, uses
					' m_StructMinMaxLevelVer3.
					Select Case CType(m_objSys_VentilationLevelsByWeight, cTable).Table_Version
						Case 1, 2
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.WarmTemperature = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.WarmTemperature")))
							' WarmTemperature goes through DiffToTransmit but ColdTemperature goes
							' through TempToTransmit, so the two rows are converted differently.
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.ColdTemperature = Me.TempToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.ColdTemperature")))
							' AirChange passes through AirWeightConvertor with direction 0 before
							' it is stored.
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.AirChange = Me.AirWeightConvertor(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.AirChange")), CType(0, DataDirection))
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.CycleTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.CycleTime"))
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.OnTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.OnTime"))
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.OffTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.OffTime"))
							' HumCo2Percent and NumOfCurvePoints are set through a cast to
							' Sys_ByWeightMinMaxLevel_StructVer2. If the object is of another
							' type, CType raises InvalidCastException, which the Catch logs and
							' rethrows.
							CType(m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel, Sys_ByWeightMinMaxLevel.Sys_ByWeightMinMaxLevel_StructVer2).HumCo2Percent = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.HumCo2Percent"))
							CType(m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel, Sys_ByWeightMinMaxLevel.Sys_ByWeightMinMaxLevel_StructVer2).NumOfCurvePoints = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.NumOfCurvePoints"))
						Case Else
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.WarmTemperature = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.WarmTemperature")))
							' With CurvePoint 2 the medium-temperature row is not read and
							' MedTemperature is stored as 0. Any other setting converts the row
							' with TempToTransmit.
							If m_objProgramSetup.CurvePoint = CType(2, CurvePoint) Then
								m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.MedTemperature = 0
							Else
								m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.MedTemperature = Me.TempToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.MedTemperature")))
							End If

							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.ColdTemperature = Me.TempToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.ColdTemperature")))
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.AirChange = Me.AirWeightConvertor(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.AirChange")), CType(0, DataDirection))
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.CycleTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.CycleTime"))
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.OnTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.OnTime"))
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.OffTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.OffTime"))
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.HumCo2Percent = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.HumCo2Percent"))
							m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.NumOfCurvePoints = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.NumOfCurvePoints"))

					End Select
				ElseIf m_objProgramSetup.LevelControl = CType(3, LevelControl) Then
					' Soft-minimum mode reads its own rows from the same two grids.
					Call Me.UpdateSoftMinSetPoint(dg_table, dg_display)
				End If
				''ventilation levels
				m_objSys_VentilationLevels.Maxlevels = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_levels"))
				' The cycle time and the two level delays are stored as Shorts with no unit
				' conversion.
				m_objSys_VentilationLevels.CycleTimeSec = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Cycle_Time_Sec"))
				m_objSys_VentilationLevels.HighLevelDelay = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.High_Level_Delay"))
				m_objSys_VentilationLevels.LowLevelDelay = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Low_Level_Delay"))
				m_objSys_VentilationLevels.FirstTunnelLevel = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.First_Tunnel_Level"))
				m_objSys_VentilationLevels.MaxFanToTunnel = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_Fan_To_Tunnel"))
				m_objSys_VentilationLevels.TunnelExitDelay = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay"))
				' Both tunnel-exit values go through DiffToTransmit, including the
				' outside-temperature row.
				m_objSys_VentilationLevels.DiffToExitTunnel = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel")))
				m_objSys_VentilationLevels.TOutToExitTunnel = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel")))

				' EnableWindChill is a selection row, read from dg_display column 1.
				' WindChillLimit and RHEffect below are converted as differences.
				m_objSys_VentilationLevels.EnableWindChill = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_VentLevels_Struct.EnableWindChill"), 1))
				m_objSys_VentilationLevels.WindChillLimit = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.WindChillLimit")))
				m_objSys_VentilationLevels.RHEffect = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.RHEffect")))

				' The curtain structure is updated whatever the memory version. The calibration
				' structure is updated only from memory version 11 on.
				Call Me.UpdateCurtainsStruct(dg_table, dg_display)

				If m_intMemoryVersion >= 11 Then
					Call Me.UpdateCurtainCalibrationStruct(dg_table, dg_display)
				End If

				'' coolpad
				m_objSys_CoolPad.CoolTempHyst = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst")))
				' Humidity hysteresis is stored with CSng only, while the temperature hysteresis
				' and pad difference go through DiffToTransmit.
				m_objSys_CoolPad.CoolHumHyst = CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst"))
				m_objSys_CoolPad.CoolPadDiff = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_PadDiff")))
				' The four minimum levels for the pads are bytes, so each must lie between 0 and
				' 255.
				m_objSys_CoolPad.CoolMinLevelPad1 = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.CoolPad1"))
				m_objSys_CoolPad.CoolMinLevelPad2 = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.CoolPad2"))
				m_objSys_CoolPad.CoolMinLevelPad3 = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.CoolPad3"))
				m_objSys_CoolPad.CoolMinLevelPad4 = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.CoolPad4"))
				' The flush time is held in the grid as time text. FromTimeToNum turns it into the
				' number that is stored.
				m_objSys_CoolPad.CoolFlushTime = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time")))
				m_objSys_CoolPad.CoolFlushDuration = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration"))

				'' foggers
				m_objSys_Foggers.m_structFoggers_New.Foog_Temp_Hyst = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Temp_Hyst")))
				' The fogger humidity hysteresis, like the cool-pad one, is not passed through
				' DiffToTransmit.
				m_objSys_Foggers.m_structFoggers_New.Foog_Hum_Hyst = CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Hum_Hyst"))
				m_objSys_Foggers.m_structFoggers_New.FoggMinLevel = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMinLevel"))
				m_objSys_Foggers.m_structFoggers_New.FoggMaxLevel = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMaxLevel"))

				' EnableRotation is a selection row, read from dg_display column 1.
				m_objSys_Foggers.m_structFoggers_New.EnableRotation = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Foggers_Struct.EnableRotation"), 1))
				m_objSys_Foggers.m_structFoggers_New.Fogg_Diff = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Fogg_Diff")))

				'' light
				m_objSys_Light.m_structSysLight.Sunrise = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunrise"))
				m_objSys_Light.m_structSysLight.Sunset = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunset"))
				' The spike day, cycle and time are Shorts. Sunrise, Sunset and SpikeAdd are
				' bytes.
				m_objSys_Light.m_structSysLight.SpikeDay = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeDay"))
				m_objSys_Light.m_structSysLight.SpikeCycle = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeCycle"))
				m_objSys_Light.m_structSysLight.SpikeTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeTime"))
				m_objSys_Light.m_structSysLight.SpikeAdd = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeAdd"))
				' Signal and Sensor are selection rows, read from dg_display column 1.
				' SignalBefore and SignalDuring are plain Shorts.
				m_objSys_Light.m_structSysLight.Signal = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Signal"), 1))
				m_objSys_Light.m_structSysLight.SignalBefore = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalBefore"))
				m_objSys_Light.m_structSysLight.SignalDuring = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalDuring"))
				m_objSys_Light.m_structSysLight.Sensor = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Sensor"), 1))

				'' watern and feed
				If m_intMemoryVersion >= 23 Then
					' Memory version 23 and above writes m_objSys_WaterAndFeed_Bre_New. Older
					' versions write m_objSys_WaterAndFeed_Bre below. Both branches read the same
					' WaterAndFeedBreeder row names.
					With m_objSys_WaterAndFeed_Bre_New
						.TargetFrom = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetFrom")))
						.TargetTo = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetTo")))
						.TargetOffset = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetOffset")))
						.LineDown1 = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineDown1")))
						.LineUp1 = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineUp1")))
						.LineDown2 = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineDown2")))
						.LineUp2 = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineUp2")))
						' The cycle times are converted with CUInt, so a negative or
						' fractional-overflow entry throws rather than wrapping around.
						.WaterCycleOn = CUInt(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.WaterCycleOn"))
						.WaterCycleOff = CUInt(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.WaterCycleOff"))
						.FeederCycleOn = CUInt(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.FeederCycleOn"))
						.FeederCycleOff = CUInt(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.FeederCycleOff"))
						' Auger cycles are read only when advanced feed is off. With advanced feed
						' on, AugerCycleOn and AugerCycleOff keep their earlier values.
						If m_objProgramSetup.AdvanceFeed = False Then
							.AugerCycleOn = CUInt(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.AugerCycleOn"))
							.AugerCycleOff = CUInt(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.AugerCycleOff"))
						End If
						' FeedCycle exists only on the newer object. It comes from a row named
						' under the Sys_WaterAndFeed_Struct prefix and is assigned from the grid
						' cell with implicit conversion.
						m_objSys_WaterAndFeed_Bre_New.FeedCycle = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.FeedCycle"), 1)
					End With
				Else
					' The older object receives the same fields apart from FeedCycle.
					With m_objSys_WaterAndFeed_Bre
						.TargetFrom = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetFrom")))
						.TargetTo = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetTo")))
						.TargetOffset = Me.DiffToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetOffset")))
						.LineDown1 = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineDown1")))
						.LineUp1 = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineUp1")))
						.LineDown2 = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineDown2")))
						.LineUp2 = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineUp2")))
						.WaterCycleOn = CUInt(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.WaterCycleOn"))
						.WaterCycleOff = CUInt(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.WaterCycleOff"))
						.FeederCycleOn = CUInt(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.FeederCycleOn"))
						.FeederCycleOff = CUInt(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.FeederCycleOff"))
						If m_objProgramSetup.AdvanceFeed = False Then
							.AugerCycleOn = CUInt(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.AugerCycleOn"))
							.AugerCycleOff = CUInt(Utilities.GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.AugerCycleOff"))
						End If
					End With
				End If

				'' natural
				m_objSys_NaturalProgram.m_structNaturalSet.NaturalInTunnel = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "SetNatural.EnableNatural"), 1))
				' The gust delay and the minimum time are Shorts, while the stir-fan threshold is
				' a wind speed converted by WindSpeedTransmit.
				m_objSys_NaturalProgram.m_structNaturalSet.WindGustDelay = CShort(Utilities.GetValueFromGridByName(dg_table, "SetNatural.WindGustDelay"))
				m_objSys_NaturalProgram.m_structNaturalSet.DisableStirFan = WindSpeedTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "SetNatural.DisableStirFan")))
				m_objSys_NaturalProgram.m_structNaturalSet.MinimumTime = CShort(Utilities.GetValueFromGridByName(dg_table, "SetNatural.MinimumTime"))

				' TunnelAsNatural, like NaturalInTunnel, is a selection row read from dg_display
				' column 1.
				m_objSys_NaturalProgram.m_structNaturalSet.TunnelAsNatural = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "SetNatural.TunnelAsNatural"), 1))
				' All four wind-speed limits, with and without rain, go through WindSpeedTransmit.
				m_objSys_NaturalProgram.m_structNaturalSet.WindLowSpd = WindSpeedTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "SetNatural.LowWindSpeed")))
				m_objSys_NaturalProgram.m_structNaturalSet.WindHighSpd = WindSpeedTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "SetNatural.HighWindSpeed")))
				m_objSys_NaturalProgram.m_structNaturalSet.WindRainLowSpd = WindSpeedTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "SetNatural.LowWindSpeedwithRain")))
				m_objSys_NaturalProgram.m_structNaturalSet.WindRainHighSpd = WindSpeedTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "SetNatural.HighWindSpeedwithRain")))

				'' MasterControl
				m_objSys_Alarm_Setting.AlarmMode = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Alarm_Setting_Struct.Advanced"), 1)

				' Controller type 1103 skips the water-on-demand section entirely. Other types
				' write it only from memory version 11 on.
				If Me.PlatinumType <> CType(1103, ControllerType) Then
					'' pressure
					If m_intMemoryVersion >= 11 Then
						' Flush pressure goes through PressureToTransmit before storage; one not
						' edited keeps the controller's value.
						If Utilities.GetValueFromGridByName(dg_table, "m_structSysWaterOnDemand.FlushPressure") <> PressureToView(m_objSysWaterOnDemand.Flush_Pressure) Then m_objSysWaterOnDemand.Flush_Pressure = PressureToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "m_structSysWaterOnDemand.FlushPressure")))
						' Device_Id becomes the key of m_listWOD at the position selected in
						' dg_display column 1, so the list's order must match the order of the
						' choices in the grid.
						m_objSysWaterOnDemand.Device_Id = m_listWOD.Keys(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "m_structSysWaterOnDemand.DeviceId"), 1))
					End If
				End If

			End With

		Catch ex As Exception
			' The exception is logged and then rethrown, so the caller can tell a partial
			' update from a full one.
			Utilities.WriteErrorToFile(, , m_intControllerID, m_intTableCommandID, ex.ToString)
			' A bare Throw keeps the original exception and its stack trace for the caller.
			Throw
		End Try
	End Sub


End Class
