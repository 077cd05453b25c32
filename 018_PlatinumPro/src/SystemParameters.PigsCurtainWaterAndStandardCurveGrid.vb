' Builds the pig and standard-curve sections of a system parameters grid by appending rows to one
' shared DalnoMex.datagridTable. Every method takes the table and its counters by reference, so a
' caller can chain them and each continues where the last stopped: row_num is the row being
' filled, while header_row_index and Decimal_row_index are insert positions in header_rows_list
' and Decimal_rows. Data rows share one layout: localized label in column 0, display value in
' column 1, lookup key in column 2 and row index in column 3. Header rows are recorded in
' header_rows_list for coloring, and yes/no or list cells are registered in combo_rows through
' define_grid_cell_combo.
Option Strict Off
Option Explicit On

Partial Public Class SystemParameters
	Inherits cPlatinumProTable
	
	'Members for system types
	
	
	Protected Overridable Sub UpdateCurtainSetInGridForPigs(ByRef dg_table As DalnoMex.datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
		
		'initialize
		Dim obj_temp As DalnoMex.datagridTable
		
		' Memory versions 0 through 10 inclusive get the layout with the curtain step row and an
		' inline power-up calibration row; any other value, including a negative one, takes the
		' Else branch, so a version of 11 hands the calibration rows to
		' UpdateCurtainCalibrationSetInGrid.
		If m_intMemoryVersion >= 0 AndAlso m_intMemoryVersion <= 10 Then
			' obj_temp is only a local alias of dg_table, so writes through either name reach the
			' same table, and clearing it at the end leaves the caller's reference untouched.
			obj_temp = dg_table
			
			'add header
			dg_table.AddRow()
			'save the row number for the header, in order to color cell in this row
			header_rows_list.Insert(DalnoMex.Utilities.increase(header_row_index), row_num)
			' The header row gets a label and a blank value only; column 3 is never set, so header
			' rows carry no row index.
			obj_temp.Item(row_num, 0, -1) = Language("Sys_Param_Curtains_Header")
			' This increase call is what moves row_num past the header, so the next AddRow is
			' filled on its own row.
			obj_temp.Item(DalnoMex.Utilities.increase(row_num), 1, -1) = ""
			
			
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.TunnelCurtain_Step")
			' Curtain and inlet values are shown as stored, with no unit conversion.
			obj_temp.Item(row_num, 1, -1) = m_objSys_VentAndCurtainLevels.CurtainStep
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.TunnelCurtain_Step"
			' Every data row ends with exactly one increase on row_num, the only step here that
			' moves it on; dropping one would make the next row's values overwrite this row.
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
			obj_temp.Item(row_num, 1, -1) = m_objSys_VentAndCurtainLevels.TRCurtStopFan
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
			obj_temp.Item(row_num, 1, -1) = m_objSys_VentAndCurtainLevels.Inlet2Day
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
			obj_temp.Item(row_num, 1, -1) = m_objSys_VentAndCurtainLevels.Inlet2Level
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib")
			obj_temp.Item(row_num, 1, -1) = m_objSys_VentAndCurtainLevels.Inlet2Calib
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
			' The display text is a language key built by appending the stored value, so a
			' PowerUpCalib of 0 is looked up as "PP_Yes_No0".
			obj_temp.Item(row_num, 1, -1) = Language("PP_Yes_No" & m_objSys_VentAndCurtainLevels.PowerUpCalib)
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
			' Column 3 takes row_num without advancing it, because the following combo call must
			' register the same row and is the one that moves row_num on.
			obj_temp.Item(row_num, 3, -1) = row_num
			DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(row_num), 1, "PP_Yes_No", combo_rows)
			
			
			
			'add attic temp set up
			dg_table.AddRow()
			
			'save the row number for the header, in order to color cell in this row
			header_rows_list.Insert(DalnoMex.Utilities.increase(header_row_index), row_num)
			' The attic header uses the two-argument Item overload and shows its label in upper
			' case.
			obj_temp.Item(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
			obj_temp.Item(DalnoMex.Utilities.increase(row_num), 1, -1) = ""
			
			'attic min temp
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
			' Temperatures pass through TempToView before display rather than being shown raw.
			obj_temp.Item(row_num, 1, -1) = TempToView(m_objSys_VentAndCurtainLevels.AtticMinTemp, False)
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
			' The Decimal_rows insert must come before the column-3 line, because that line's
			' increase moves row_num on; swapping them would mark the following row as decimal
			' instead.
			Decimal_rows.Insert(DalnoMex.Utilities.increase(Decimal_row_index), row_num)
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			'attic to level
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
			obj_temp.Item(row_num, 1, -1) = m_objSys_VentAndCurtainLevels.AtticToLevel
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			'attic from Time
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
			' Attic start and end times are stored as numbers and turned into time text by
			' FromNumToTime.
			obj_temp.Item(row_num, 1, -1) = DalnoMex.Utilities.FromNumToTime(m_objSys_VentAndCurtainLevels.AtticFromTime)
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			'attic to Time
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
			obj_temp.Item(row_num, 1, -1) = DalnoMex.Utilities.FromNumToTime(m_objSys_VentAndCurtainLevels.AtticToTime)
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			
			
			'Max temperature for attic to activate
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
			' This branch reads MaxTempForAttic, while the Else branch fills the same labelled row
			' from AtticMaxTemp.
			obj_temp.Item(row_num, 1, -1) = TempToView(m_objSys_VentAndCurtainLevels.MaxTempForAttic, False)
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
			Decimal_rows.Insert(DalnoMex.Utilities.increase(Decimal_row_index), row_num)
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			obj_temp = Nothing
		Else
			obj_temp = dg_table
			
			'add header
			dg_table.AddRow()
			'save the row number for the header, in order to color cell in this row
			header_rows_list.Insert(DalnoMex.Utilities.increase(header_row_index), row_num)
			obj_temp.Item(row_num, 0, -1) = Language("Sys_Param_Curtains_Header")
			obj_temp.Item(DalnoMex.Utilities.increase(row_num), 1, -1) = ""
			
			'TR Curtains Stop Fn
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
			obj_temp.Item(row_num, 1, -1) = m_objSys_VentAndCurtainLevels.TRCurtStopFan
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			'inlet2
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
			obj_temp.Item(row_num, 1, -1) = m_objSys_VentAndCurtainLevels.Inlet2Day
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
			obj_temp.Item(row_num, 1, -1) = m_objSys_VentAndCurtainLevels.Inlet2Level
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			' The calibration rows are built by the delegated call with the same ByRef counters,
			' so its rows follow Inlet2_Level and the attic header below starts on whatever row it
			' leaves in row_num.
			UpdateCurtainCalibrationSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
			
			'add attic temp set up
			dg_table.AddRow()
			
			'save the row number for the header, in order to color cell in this row
			header_rows_list.Insert(DalnoMex.Utilities.increase(header_row_index), row_num)
			obj_temp.Item(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
			obj_temp.Item(DalnoMex.Utilities.increase(row_num), 1, -1) = ""
			
			'attic min temp
			dg_table.AddRow()
			
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
			obj_temp.Item(row_num, 1, -1) = TempToView(m_objSys_VentAndCurtainLevels.AtticMinTemp, False)
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
			Decimal_rows.Insert(DalnoMex.Utilities.increase(Decimal_row_index), row_num)
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			'attic to level
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
			obj_temp.Item(row_num, 1, -1) = m_objSys_VentAndCurtainLevels.AtticToLevel
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			'attic from Time
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
			obj_temp.Item(row_num, 1, -1) = DalnoMex.Utilities.FromNumToTime(m_objSys_VentAndCurtainLevels.AtticFromTime)
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			'attic to Time
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
			obj_temp.Item(row_num, 1, -1) = DalnoMex.Utilities.FromNumToTime(m_objSys_VentAndCurtainLevels.AtticToTime)
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			'Max temprature to activate attic
			dg_table.AddRow()
			obj_temp.Item(row_num, 0, -1) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
			' This branch fills the max-temperature row from AtticMaxTemp, not MaxTempForAttic.
			obj_temp.Item(row_num, 1, -1) = TempToView(m_objSys_VentAndCurtainLevels.AtticMaxTemp, False)
			obj_temp.Item(row_num, 2, -1) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
			Decimal_rows.Insert(DalnoMex.Utilities.increase(Decimal_row_index), row_num)
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
			
			obj_temp = Nothing
		End If
		
	End Sub
	
	''' <summary>
	''' Appends a water-and-feed header with a feed-cycle combo row, then a feed header, one
	''' quantity row per silo and, when no feed scale is flagged, an active-silo combo row.
	''' </summary>
	Protected Overridable Sub UpdateWaterAndFeedSetInGridForPigs(ByRef dg_table As DalnoMex.datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
		
		'initialize
		Dim obj_temp As DalnoMex.datagridTable
		' Loop counter for the silo rows; silo numbers shown and used as keys are i + 1.
		Dim i As Integer
		
		obj_temp = dg_table
		
		'add header
		dg_table.AddRow()
		'save the row number for the header, in order to color cell in this row
		header_rows_list.Insert(DalnoMex.Utilities.increase(header_row_index), row_num)
		obj_temp.Item(row_num, 0, -1) = Language("Sys_Param_WaterAndFeed_Header").ToString.ToUpper
		obj_temp.Item(DalnoMex.Utilities.increase(row_num), 1, -1) = ""
		
		'Add Feed cycle time
		dg_table.AddRow()
		obj_temp.Item(row_num, 0, -1) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
		' The value comes from the object's default indexer, keyed by its own FeedCycle value.
		obj_temp.Item(row_num, 1, -1) = m_objSys_WaterAndFeed(m_objSys_WaterAndFeed.FeedCycle)
		obj_temp.Item(row_num, 2, -1) = "Sys_WaterAndFeed_Struct.FeedCycle"
		obj_temp.Item(row_num, 3, -1) = row_num
		' The feed-cycle combo is registered on the row just filled, with 7 as its count argument,
		' and this call advances row_num.
		DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(row_num), 7, "FeedCycle", combo_rows)
		
		'feed Inventory title
		dg_table.AddRow()
		
		'save the row number for the header, in order to color cell in this row
		header_rows_list.Insert(DalnoMex.Utilities.increase(header_row_index), row_num)
		obj_temp.Item(row_num, 0) = Language("Sys_Param_Feed_Header").ToString.ToUpper
		obj_temp.Item(DalnoMex.Utilities.increase(row_num), 1, -1) = ""
		
		' StartRowToLockCell records the row the silo loop writes first; with zero silos no silo
		' rows follow, and it points at the active-silo row if one is added.
		StartRowToLockCell = row_num
		
		'add Feed Inventory Set Up ===========================================================================
		For i = 0 To m_intNumberOfSilos - 1
			
			'add the meter reading per silo
			dg_table.AddRow()
			
			' The "#" placeholder in the label is replaced by the 1-based silo number, so loop
			' index 0 is shown as silo 1.
			obj_temp.Item(row_num, 0, -1) = Language("Sys_FeedInv_Struct.Total_Feed_In_Silo").ToString.Replace("#", (i + 1).ToString)
			' m_objFeedQuantity is read 1-based, and the "{0:0}" format rounds the converted
			' weight to a whole number, e.g. 1234.6 becomes "1235".
			obj_temp.Item(row_num, 1, -1) = String.Format("{0:0}", WeightToViewNoFormat(m_objFeedQuantity(i + 1)))
			' The key uses "Total_Feed_In_Bin" with the silo number appended, e.g.
			' "Sys_FeedInv_Struct.Total_Feed_In_Bin1", while the label key uses
			' "Total_Feed_In_Silo".
			obj_temp.Item(row_num, 2, -1) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (i + 1).ToString
			obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
		Next 
		
		'add the active silo
		If Not FeedScaleFlag Then
			' The active-silo row appears only when FeedScaleFlag is False; otherwise the section
			' ends after the last silo row.
			dg_table.AddRow()
			
			obj_temp.Item(row_num, 0, -1) = Language("Sys_FeedInv_Struct.Active_Silo")
			' The shown name is picked from m_strListActiveFeeder using ActiveFeedBin as an index.
			obj_temp.Item(row_num, 1, -1) = m_strListActiveFeeder(m_objActiveSilo.ActiveFeedBin)
			obj_temp.Item(row_num, 2, -1) = "Sys_FeedInv_Struct.Active_Silo"
			obj_temp.Item(row_num, 3, -1) = row_num
			' The active-silo combo takes the silo count as its count argument and advances
			' row_num past this row.
			DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(row_num), m_intNumberOfSilos, "PP_ActiveFeedBin", combo_rows)
		End If
		
		'End ===========================================================================
		
		obj_temp = Nothing
	End Sub
	''' <summary>
	''' Appends a temperature curve header and two decimal rows, Offset and Reminder, both converted
	''' through DiffToView.
	''' </summary>
	Protected Sub UpdateTemperatueCurveSetInGridForSTD(ByRef dg_table As DalnoMex.datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
		
		'initialize
		Dim obj_temp As DalnoMex.datagridTable
		
		obj_temp = dg_table
		
		'add header
		dg_table.AddRow()
		'save the row number for the header, in order to color cell in this row
		header_rows_list.Insert(DalnoMex.Utilities.increase(header_row_index), row_num)
		' Here the header label is written and row_num advanced in one statement, so unlike the
		' curtain and feed headers no blank value is put in column 1.
		obj_temp.Item(DalnoMex.Utilities.increase(row_num), 0, -1) = Language("Sys_Param_Temp_Curve_Header").ToString.ToUpper
		
		dg_table.AddRow()
		obj_temp.Item(row_num, 0, -1) = Language("Sys_TempCurve_Struct.Offset")
		' Offset and Reminder are temperature differences, so they go through DiffToView rather
		' than TempToView.
		obj_temp.Item(row_num, 1, -1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Offset)
		obj_temp.Item(row_num, 2, -1) = "Sys_TempCurve_Struct.Offset"
		' Both curve rows are listed in Decimal_rows before row_num advances, so each entry is the
		' row just filled.
		Decimal_rows.Insert(DalnoMex.Utilities.increase(Decimal_row_index), row_num)
		obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
		
		dg_table.AddRow()
		obj_temp.Item(row_num, 0, -1) = Language("Sys_TempCurve_Struct.Reminder")
		obj_temp.Item(row_num, 1, -1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Reminder)
		obj_temp.Item(row_num, 2, -1) = "Sys_TempCurve_Struct.Reminder"
		Decimal_rows.Insert(DalnoMex.Utilities.increase(Decimal_row_index), row_num)
		obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
		obj_temp = Nothing
	End Sub
	''' <summary>
	''' Appends a humidity header, three raw treatment values and a yes/no combo row for BelowHeat.
	''' </summary>
	Protected Sub UpdateHumSetInGridForSTD(ByRef dg_table As DalnoMex.datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
		
		'initialize
		Dim obj_temp As DalnoMex.datagridTable
		
		obj_temp = dg_table
		
		'add title
		dg_table.AddRow()
		'save the row number for the header, in order to color cell in this row
		header_rows_list.Insert(DalnoMex.Utilities.increase(header_row_index), row_num)
		' As in the curve section, the header gets only a label and row_num moves past it in the
		' same statement.
		obj_temp.Item(DalnoMex.Utilities.increase(row_num), 0, -1) = Language("Sys_Param_Humidity_Header").ToString.ToUpper
		
		dg_table.AddRow()
		obj_temp.Item(row_num, 0, -1) = Language("Sys_Hum_Treatment_Struct.Band")
		' Band, Delay and MinOffTime are shown as stored and are not listed as decimal rows.
		obj_temp.Item(row_num, 1, -1) = m_objSysHumidity_STD.Sys_Hum_Treatment_Struct.Band
		obj_temp.Item(row_num, 2, -1) = "Sys_Hum_Treatment_Struct.Band"
		obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
		
		dg_table.AddRow()
		obj_temp.Item(row_num, 0, -1) = Language("Sys_Hum_Treatment_Struct.Delay")
		obj_temp.Item(row_num, 1, -1) = m_objSysHumidity_STD.Sys_Hum_Treatment_Struct.Delay
		obj_temp.Item(row_num, 2, -1) = "Sys_Hum_Treatment_Struct.Delay"
		obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
		
		dg_table.AddRow()
		obj_temp.Item(row_num, 0, -1) = Language("Sys_Hum_Treatment_Struct.MinOffTime")
		obj_temp.Item(row_num, 1, -1) = m_objSysHumidity_STD.Sys_Hum_Treatment_Struct.MinOffTime
		obj_temp.Item(row_num, 2, -1) = "Sys_Hum_Treatment_Struct.MinOffTime"
		obj_temp.Item(row_num, 3, -1) = DalnoMex.Utilities.increase(row_num)
		
		'add if to begin heating activity in treatment resolution
		dg_table.AddRow()
		obj_temp.Item(row_num, 0, -1) = Language("Sys_Hum_Treatment_Struct.BelowHeat")
		' BelowHeat is displayed through the same "PP_Yes_No" key scheme, e.g. a value of 1 is
		' looked up as "PP_Yes_No1".
		obj_temp.Item(row_num, 1, -1) = Language("PP_Yes_No" & m_objSysHumidity_STD.Sys_Hum_Treatment_Struct.BelowHeat)
		obj_temp.Item(row_num, 2, -1) = "Sys_Hum_Treatment_Struct.BelowHeat"
		obj_temp.Item(row_num, 3, -1) = row_num
		' This combo is registered under "HumTreatmentSTD" rather than "PP_Yes_No", and the call
		' leaves row_num on the row after the section.
		DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(row_num), 1, "HumTreatmentSTD", combo_rows)
		
		' Only the local alias is cleared; the rows written stay in dg_table for the caller.
		obj_temp = Nothing
	End Sub
End Class
