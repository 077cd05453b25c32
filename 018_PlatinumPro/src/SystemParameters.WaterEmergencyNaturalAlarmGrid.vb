' Fills a settings grid, section by section, with the water and feed, emergency, natural
' ventilation, alarm and water-on-demand parameters. Each section method starts with a header row,
' then adds one row per setting: the translated label in column 0, the shown value in column 1,
' the setting's key in column 2 and the row's own number in column 3. The row counter and the
' header and decimal list indices are passed ByRef, so a caller chaining these methods keeps one
' running position across all sections. Drop-down rows are registered through
' define_grid_cell_combo, header rows in header_rows_list and rows shown with decimals in
' Decimal_rows.
Imports Dundas.Charting.WinControl
Imports SolnoLio
Imports DalnoMex
Imports System.Windows.Forms
Imports DevicesGroupsManager
Imports PlatinumPro.DeviceGroupFillTankModeTypes
Imports PlatinumPro.SystemParametersTypes
Imports PlatinumPro.ControllerConfigurationTypes

Partial Public Class SystemParameters : Inherits cPlatinumProTable


#Region "Variables"

#End Region


#Region "Update Grids"

    ''' <summary>
    ''' Builds the water and feed section, then a feed section whose silo rows depend on the
    ''' controller type, the memory version and the feed scale flag; row_num leaves pointing just
    ''' past the last row written.
    ''' </summary>
    Protected Overridable Sub UpdateWaterAndFeedSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer,
                                                          ByRef combo_row_index As Integer, ByRef header_row_index As Integer,
                                                          ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            ' The header's row number goes into header_rows_list at the running header_row_index,
            ' so header entries stay in the order their rows appear in the grid.
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_WaterAndFeed_Header").ToString.ToUpper
            ' A header row gets an empty column 1 and no key in column 2; passing row_num through
            ' increase on this last write is what moves the counter on to the next row.
            .Item(increase(row_num), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
            ' The stored FeedCycle value is used as an index into FeedCycleOptions to pick the
            ' text shown in the cell.
            .Item(row_num, 1) = m_objSys_WaterAndFeed.FeedCycleOptions(m_objSys_WaterAndFeed.FeedCycle)
            .Item(row_num, 2) = "Sys_WaterAndFeed_Struct.FeedCycle"
            .Item(row_num, 3) = row_num
            ' The combo is registered on the row just filled, and the same call advances row_num,
            ' so the column 3 value written above and the combo refer to the same row.
            define_grid_cell_combo(increase(row_num), 7, "FeedCycle", combo_rows)

            ' For these controller types no quantity row is added, so every later row in the grid
            ' sits one position higher than on other controllers.
            Select Case m_enumPlatinumType
                Case ControllerType.Platinum_55_PLUS, ControllerType.AccuFarm, ControllerType.Platinum_T1
                    'remove quantity option from 5.5+, P-Touch etc.
                Case Else

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_WaterAndFeed_Struct.Quantity")
                    ' From memory version 25 the quantity is shown through its own
                    ' LangKey_SetWaterFeed texts with a wider combo; older versions show it as a
                    ' yes/no choice.
                    If m_intMemoryVersion >= 25 Then
                        .Item(row_num, 1) = Language("LangKey_SetWaterFeed" & m_objSys_WaterAndFeed.Quantity)
                        .Item(row_num, 2) = "Sys_WaterAndFeed_Struct.Quantity"
                        .Item(row_num, 3) = row_num
                        define_grid_cell_combo(increase(row_num), 2, "QuantityVer25", combo_rows)
                    Else
                        ' The language key is built by appending the stored number, so a Quantity
                        ' of 1 looks up "PP_Yes_No1" and 0 looks up "PP_Yes_No0".
                        .Item(row_num, 1) = Language("PP_Yes_No" & m_objSys_WaterAndFeed.Quantity)
                        .Item(row_num, 2) = "Sys_WaterAndFeed_Struct.Quantity"
                        .Item(row_num, 3) = row_num
                        define_grid_cell_combo(increase(row_num), 1, "Quantity", combo_rows)
                    End If
            End Select

            ' A second header opens the feed inventory part of the section, recorded in
            ' header_rows_list like the first.
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Feed_Header").ToString.ToUpper
            .Item(increase(row_num), 1) = ""

            ' Records the first row after the feed header, which is the first silo row when there
            ' is at least one silo.
            StartRowToLockCell = row_num

            ' Before memory version 5 silo totals come from the zero-based
            ' m_snlArrayFeedInventory; from version 5 they come from Silo_Weight, which is read
            ' one-based with i + 1 and converted by WeightToViewNoFormat.
            If m_intMemoryVersion < 5 Then
                For i As Integer = 0 To m_intNumberOfSilos - 1
                    dg_table.AddRow()
                    ' The "#" in the translated label becomes the silo number counted from 1, so i
                    ' = 0 gives silo 1; with zero silos the loop adds no rows.
                    .Item(row_num, 0) = Language("Sys_FeedInv_Struct.Total_Feed_In_Silo").ToString.Replace("#", (i + 1).ToString)
                    ' The "{0:0}" format rounds to a whole number with no decimals, so 1234.6
                    ' shows as "1235".
                    .Item(row_num, 1) = String.Format("{0:0}", m_snlArrayFeedInventory(i))
                    .Item(row_num, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (i + 1).ToString
                    .Item(row_num, 3) = increase(row_num)
                Next

                dg_table.AddRow()
                .Item(row_num, 0) = Language("Sys_FeedInv_Struct.Active_Silo")
                ' The active feed bin number selects the shown text from m_strListActiveFeeder.
                .Item(row_num, 1) = m_strListActiveFeeder.Item(m_objActiveSilo.ActiveFeedBin)
                .Item(row_num, 2) = "Sys_FeedInv_Struct.Active_Silo"
                .Item(row_num, 3) = row_num
                ' The combo size here follows the silo count rather than a fixed option count.
                define_grid_cell_combo(increase(row_num), m_intNumberOfSilos, "PP_ActiveFeedBin", combo_rows)

            Else
                'version 5 and up
                For i As Integer = 0 To m_intNumberOfSilos - 1
                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_FeedInv_Struct.Total_Feed_In_Silo").ToString.Replace("#", (i + 1).ToString)
                    ' Silo i + 1 is read here, so silo 1 in the label matches Silo_Weight(1); the
                    ' key in column 2 uses the same one-based number.
                    .Item(row_num, 1) = String.Format("{0:0}", WeightToViewNoFormat(m_objFeedQuantity.Silo_Weight(i + 1)))
                    .Item(row_num, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (i + 1).ToString
                    .Item(row_num, 3) = increase(row_num)
                Next

                ' With the feed scale flag set, version 5 and later show no active silo row, so
                ' the section ends with the last silo row.
                If Not FeedScaleFlag Then
                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_FeedInv_Struct.Active_Silo")
                    .Item(row_num, 1) = m_strListActiveFeeder.Item(m_objActiveSilo.ActiveFeedBin)
                    .Item(row_num, 2) = "Sys_FeedInv_Struct.Active_Silo"
                    .Item(row_num, 3) = row_num
                    define_grid_cell_combo(increase(row_num), m_intNumberOfSilos, "PP_ActiveFeedBin", combo_rows)
                End If
            End If

        End With
    End Sub



    ''' <summary>
    ''' Builds the emergency section: two differential rows shown through DiffToView and marked for
    ''' decimals, then five rows of plain stored values without combos.
    ''' </summary>
    Protected Overridable Sub UpdateEmergencySetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer,
                                                       ByRef combo_row_index As Integer, ByRef header_row_index As Integer,
                                                       ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Emergency_Header").ToString.ToUpper
            .Item(increase(row_num), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.Back_High_Diff")
            ' Differentials go through DiffToView before display, and the row is added to
            ' Decimal_rows so the grid shows it with decimals.
            .Item(row_num, 1) = DiffToView(m_objSys_EmergencySet.m_structEmergency.Back_High_Diff)
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.Back_High_Diff"
            ' Decimal_row_index advances with each insert, so Decimal_rows keeps the decimal rows
            ' in the order they are added.
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.Backup_Low_Diff")
            .Item(row_num, 1) = DiffToView(m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff)
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.Backup_Low_Diff"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_On")
            ' The MV day and fan delay values are written as stored, with no unit conversion and
            ' no decimal marking.
            .Item(row_num, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.MV_Day_1_On"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_Off")
            .Item(row_num, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.MV_Day_1_Off"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_On")
            .Item(row_num, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.MV_Day_50_On"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_Off")
            .Item(row_num, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.MV_Day_50_Off"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.Fans_Delay")
            ' Fans_Delay is the last emergency row; its call to increase leaves row_num on the
            ' next free row for the following section.
            .Item(row_num, 1) = m_objSys_EmergencySet.m_structEmergency.Fans_Delay
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.Fans_Delay"
            .Item(row_num, 3) = increase(row_num)

        End With
    End Sub


    ''' <summary>
    ''' Builds the natural ventilation section and a wind and rain speed section, each with its own
    ''' header; speed rows are converted through WindSpeedView and get decimals only outside meters
    ''' per second.
    ''' </summary>
    Protected Overridable Sub UpdateNaturalProgram(ByRef dg_table As datagridTable, ByRef row_num As Integer,
                                                   ByRef combo_row_index As Integer, ByRef header_row_index As Integer,
                                                   ByRef Decimal_row_index As Integer)

        With dg_table
            dg_table.AddRow()

            header_rows_list.Insert(increase(header_row_index), row_num)
            ' Unlike the other sections, the header text write itself advances row_num, and column
            ' 1 of this header row is left unset.
            .Item(increase(row_num), 0) = Language("SetNatural.HeaderNatural").ToString.ToUpper

            dg_table.AddRow()  'row 1'
            .Item(row_num, 0) = Language("SetNatural.EnableNatural")
            ' The stored NaturalInTunnel value is appended to "PP_Yes_No" to pick the yes or no
            ' text, matching the 1 passed to the combo below.
            .Item(row_num, 1) = Language("PP_Yes_No" & m_objSys_NaturalProgram.m_structNaturalSet.NaturalInTunnel)
            .Item(row_num, 2) = "SetNatural.EnableNatural"
            .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "EnableNatural", combo_rows)

            dg_table.AddRow()  'row 2'
            .Item(row_num, 0) = Language("SetNatural.WindGustDelay")
            .Item(row_num, 1) = m_objSys_NaturalProgram.m_structNaturalSet.WindGustDelay
            .Item(row_num, 2) = "SetNatural.WindGustDelay"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()  'row 3'
            .Item(row_num, 0) = Language("SetNatural.DisableStirFan")
            .Item(row_num, 1) = WindSpeedView(m_objSys_NaturalProgram.m_structNaturalSet.DisableStirFan)
            .Item(row_num, 2) = "SetNatural.DisableStirFan"
            ' The stir fan limit is a wind speed, so it follows the same rule as the speed rows
            ' below: in meters per second it is not added to Decimal_rows.
            If Not SpeedUnit = Global.DalnoMex.SpeedUnits.MetersSec Then Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()  'row 4'
            .Item(row_num, 0) = Language("SetNatural.MinimumTime")
            ' Minimum time and wind gust delay are shown as stored, with no conversion.
            .Item(row_num, 1) = m_objSys_NaturalProgram.m_structNaturalSet.MinimumTime
            .Item(row_num, 2) = "SetNatural.MinimumTime"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()  'row 5'
            .Item(row_num, 0) = Language("SetNatural.TunnelAsNatural")
            .Item(row_num, 1) = Language("PP_Yes_No" & m_objSys_NaturalProgram.m_structNaturalSet.TunnelAsNatural)
            .Item(row_num, 2) = "SetNatural.TunnelAsNatural"
            .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "TunnelAsNatural", combo_rows)

            'wind/rain speed row in menu
            dg_table.AddRow()
            ' The wind and rain header is registered the same way as the natural header, and its
            ' text write advances row_num.
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(increase(row_num), 0) = Language("SetNatural.HeaderWindRain").ToString.ToUpper

            dg_table.AddRow()  'row 1'
            .Item(row_num, 0) = Language("SetNatural.LowWindSpeed")
            ' Each of the four speed rows is converted for display by WindSpeedView from the
            ' stored value.
            .Item(row_num, 1) = WindSpeedView(m_objSys_NaturalProgram.m_structNaturalSet.WindLowSpd)
            .Item(row_num, 2) = "SetNatural.LowWindSpeed"
            'decimal places for speeds other than m/s (feet)
            If Not SpeedUnit = Global.DalnoMex.SpeedUnits.MetersSec Then Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()  'row 2'
            .Item(row_num, 0) = Language("SetNatural.HighWindSpeed")
            .Item(row_num, 1) = WindSpeedView(m_objSys_NaturalProgram.m_structNaturalSet.WindHighSpd)
            .Item(row_num, 2) = "SetNatural.HighWindSpeed"
            'decimal places for speeds other than m/s (feet)
            If Not SpeedUnit = Global.DalnoMex.SpeedUnits.MetersSec Then Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()  'row 3'
            .Item(row_num, 0) = Language("SetNatural.LowWindSpeedwithRain")
            .Item(row_num, 1) = WindSpeedView(m_objSys_NaturalProgram.m_structNaturalSet.WindRainLowSpd)
            .Item(row_num, 2) = "SetNatural.LowWindSpeedwithRain"
            'decimal places for speeds other than m/s (feet)
            If Not SpeedUnit = Global.DalnoMex.SpeedUnits.MetersSec Then Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()  'row 4'
            .Item(row_num, 0) = Language("SetNatural.HighWindSpeedwithRain")
            .Item(row_num, 1) = WindSpeedView(m_objSys_NaturalProgram.m_structNaturalSet.WindRainHighSpd)
            .Item(row_num, 2) = "SetNatural.HighWindSpeedwithRain"
            'decimal places for speeds other than m/s (feet)
            If Not SpeedUnit = Global.DalnoMex.SpeedUnits.MetersSec Then Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)
        End With
    End Sub


    ''' <summary>
    ''' Builds the alarm section, which holds a single yes/no row for the advanced alarm mode.
    ''' </summary>
    Protected Overridable Sub UpdateAlarmSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer,
                                                   ByRef combo_row_index As Integer, ByRef header_row_index As Integer,
                                                   ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Alarm_Header").ToString.ToUpper
            .Item(increase(row_num), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_Alarm_Setting_Struct.Advanced")
            ' The row labelled Advanced shows AlarmMode, appended to "PP_Yes_No" so that 0 or 1
            ' picks the matching text.
            .Item(row_num, 1) = Language("PP_Yes_No" & m_objSys_Alarm_Setting.AlarmMode)
            .Item(row_num, 2) = "Sys_Alarm_Setting_Struct.Advanced"
            .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)
        End With
    End Sub

    ''' <summary>
    ''' Builds the water-on-demand section with a flush pressure row and a drop-down row for picking
    ''' the device.
    ''' </summary>
    Protected Overridable Sub UpdateWaterOnDemand(ByRef dg_table As datagridTable, ByRef row_num As Integer,
                                                  ByRef combo_row_index As Integer, ByRef header_row_index As Integer,
                                                  ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_WaterOnDemand_Header").ToString.ToUpper
            .Item(increase(row_num), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("m_structSysWaterOnDemand.FlushPressure")
            ' The flush pressure is converted by PressureToView before display.
            .Item(row_num, 1) = Me.PressureToView(m_objSysWaterOnDemand.Flush_Pressure)
            .Item(row_num, 2) = "m_structSysWaterOnDemand.FlushPressure"
            ' Decimals are marked only when the pressure unit is neither PSI nor inches of water;
            ' in those two units the row is left out of Decimal_rows.
            If Not m_objProgramSetup.PressureUnit = Global.DalnoMex.PressureUnits.PSI And Not m_objProgramSetup.PressureUnit = Global.DalnoMex.PressureUnits.InchH2O Then _
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("m_structSysWaterOnDemand.DeviceId")
            ' A valve that is none of the house's valves shows as none.
            .Item(row_num, 1) = m_listWOD(If(m_listWOD.ContainsKey(m_objSysWaterOnDemand.Device_Id), m_objSysWaterOnDemand.Device_Id, m_objDevicesGroupsManager.NONE_DEVICE_ID))
            .Item(row_num, 2) = "m_structSysWaterOnDemand.DeviceId"
            .Item(row_num, 3) = row_num
            ' The combo size is one less than the number of entries in m_listWOD, so a list of 4
            ' devices gives 3.
            define_grid_cell_combo(increase(row_num), m_listWOD.Count - 1, "m_listWOD", combo_rows)
        End With
    End Sub

#End Region

End Class
