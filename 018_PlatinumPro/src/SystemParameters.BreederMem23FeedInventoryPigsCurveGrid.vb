' Builds the system-parameters data grid sections for breeder water and feed, feed inventory, and
' the temperature curve with its heater settings. Each method appends rows to dg_table. Column 0
' holds the localized label, column 1 the displayed value, column 2 the language key that
' identifies the parameter, and column 3 the row number. The shared counters row_num,
' header_row_index and Decimal_row_index are passed ByRef, so a caller can run these builders one
' after another and each continues where the previous one stopped. Header rows are listed in
' header_rows_list, rows showing DiffToView values are listed in Decimal_rows, and dropdown rows
' are registered through define_grid_cell_combo against combo_rows.
Imports DevicesGroupsManager._externalEventBase
Imports DevicesGroupsManager._externalEventDevices
Imports System.Net.Sockets
Imports DalnoMex
Imports DalnoMex.Utilities


Partial Public Class SystemParameters
	Inherits cPlatinumProTable

#Region "Definitions"

    'Water , Feed 

#End Region


#Region "WaterAndFeed"

    ''' <summary>
    ''' Appends the breeder water-and-feed block: the target window, feed line down and up times,
    ''' water, feeder and optional auger on/off cycles, then a general feed-cycle dropdown. Values
    ''' come from m_objSys_WaterAndFeed_Bre_New and m_objSys_WaterAndFeed. Because the row count
    ''' depends on m_objProgramSetup.AdvanceFeed, row positions differ between setups, while the key
    ''' in column 2 stays the same.
    ''' </summary>
    Protected Sub UpdateWaterAndFeedBreederMemVer23SetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            ' AddRow comes before any rc write so that the row addressed by row_num exists; every
            ' section below repeats this order.
            dg_table.AddRow()

            ' header_rows_list receives row_num before the next line passes row_num to increase,
            ' which is why the insert must stay ahead of the title write.
            header_rows_list.Insert(increase(header_row_index), row_num)
            ' Header titles are upper-cased and get no value, key or column 3 entry.
            .rc(increase(row_num), 0) = Language("WaterAndFeedBreeder.HeaderTaget").ToString().ToUpper()

            dg_table.AddRow()
            .rc(row_num, 0) = Language("WaterAndFeedBreeder.TargetFrom")
            ' Time-of-day settings are shown through FromNumToTime rather than as the raw stored
            ' number.
            .rc(row_num, 1) = FromNumToTime(m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.TargetFrom)
            .rc(row_num, 2) = "WaterAndFeedBreeder.TargetFrom"
            ' Column 3 takes the result of increase(row_num), which also moves the shared counter
            ' on for the next AddRow.
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("WaterAndFeedBreeder.TargetTo")
            .rc(row_num, 1) = FromNumToTime(m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.TargetTo)
            .rc(row_num, 2) = "WaterAndFeedBreeder.TargetTo"
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("WaterAndFeedBreeder.TargetOffset")
            ' The offset goes through DiffToView, and its row is listed in Decimal_rows at
            ' Decimal_row_index, unlike the time rows around it.
            .rc(row_num, 1) = DiffToView(m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.TargetOffset)
            .rc(row_num, 2) = "WaterAndFeedBreeder.TargetOffset"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .rc(row_num, 3) = increase(row_num)


            dg_table.AddRow()
            ' The feed line header is recorded and written with the same pattern as the target
            ' header above.
            header_rows_list.Insert(increase(header_row_index), row_num)
            .rc(increase(row_num), 0) = Language("WaterAndFeedBreeder.HeaderFeedLine").ToString().ToUpper()

            dg_table.AddRow()
            .rc(row_num, 0) = Language("WaterAndFeedBreeder.LineDown1")
            .rc(row_num, 1) = FromNumToTime(m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.LineDown1)
            .rc(row_num, 2) = "WaterAndFeedBreeder.LineDown1"
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("WaterAndFeedBreeder.LineUp1")
            .rc(row_num, 1) = FromNumToTime(m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.LineUp1)
            .rc(row_num, 2) = "WaterAndFeedBreeder.LineUp1"
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("WaterAndFeedBreeder.LineDown2")
            .rc(row_num, 1) = FromNumToTime(m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.LineDown2)
            .rc(row_num, 2) = "WaterAndFeedBreeder.LineDown2"
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("WaterAndFeedBreeder.LineUp2")
            .rc(row_num, 1) = FromNumToTime(m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.LineUp2)
            .rc(row_num, 2) = "WaterAndFeedBreeder.LineUp2"
            .rc(row_num, 3) = increase(row_num)

            'Cycle Heers
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .rc(increase(row_num), 0) = Language("WaterAndFeedBreeder.HeaderWaterCycle").ToString().ToUpper()

            dg_table.AddRow()
            .rc(row_num, 0) = Language("WaterAndFeedBreeder.WaterCycleOn.Sec")
            ' Cycle durations are written as stored, with no conversion, and are not added to
            ' Decimal_rows.
            .rc(row_num, 1) = m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.WaterCycleOn
            .rc(row_num, 2) = "WaterAndFeedBreeder.WaterCycleOn"
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("WaterAndFeedBreeder.WaterCycleOff.Sec")
            .rc(row_num, 1) = m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.WaterCycleOff
            .rc(row_num, 2) = "WaterAndFeedBreeder.WaterCycleOff"
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .rc(increase(row_num), 0) = Language("WaterAndFeedBreeder.HeaderFeederCycle").ToString().ToUpper()

            dg_table.AddRow()
            .rc(row_num, 0) = Language("WaterAndFeedBreeder.FeederCycleOn.Sec")
            .rc(row_num, 1) = m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.FeederCycleOn
            .rc(row_num, 2) = "WaterAndFeedBreeder.FeederCycleOn"
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("WaterAndFeedBreeder.FeederCycleOff.Sec")
            .rc(row_num, 1) = m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.FeederCycleOff
            .rc(row_num, 2) = "WaterAndFeedBreeder.FeederCycleOff"
            .rc(row_num, 3) = increase(row_num)

            ' The auger cycle header and its two rows are added only when AdvanceFeed is False.
            ' When it is True, the block is three rows shorter and header_row_index advances one
            ' time fewer.
            If (m_objProgramSetup.AdvanceFeed = False) Then
                dg_table.AddRow()
                header_rows_list.Insert(increase(header_row_index), row_num)
                .rc(increase(row_num), 0) = Language("WaterAndFeedBreeder.HeaderAugerCycle").ToString().ToUpper()

                dg_table.AddRow()
                .rc(row_num, 0) = Language("WaterAndFeedBreeder.AugerCycleOn.Sec")
                .rc(row_num, 1) = m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.AugerCycleOn
                .rc(row_num, 2) = "WaterAndFeedBreeder.AugerCycleOn"
                .rc(row_num, 3) = increase(row_num)

                dg_table.AddRow()
                .rc(row_num, 0) = Language("WaterAndFeedBreeder.AugerCycleOff.Sec")
                .rc(row_num, 1) = m_objSys_WaterAndFeed_Bre_New.m_structWaterAndFeed.AugerCycleOff
                .rc(row_num, 2) = "WaterAndFeedBreeder.AugerCycleOff"
                .rc(row_num, 3) = increase(row_num)
            End If


            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            ' Here the title is written at row_num, and increase is applied on the blank column 1
            ' write instead, giving the same one-row advance as the earlier header pattern.
            .rc(row_num, 0) = Language("Sys_Param_WaterAndFeed_Header").ToString().ToUpper()
            .rc(increase(row_num), 1) = ""

            dg_table.AddRow()
            .rc(row_num, 0) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
            ' The feed-cycle value is read from m_objSys_WaterAndFeed through its default indexer,
            ' keyed by the object's own FeedCycle member.
            .rc(row_num, 1) = m_objSys_WaterAndFeed(m_objSys_WaterAndFeed.FeedCycle)
            .rc(row_num, 2) = "Sys_WaterAndFeed_Struct.FeedCycle"
            ' Column 3 is set to row_num directly because the advance for this row happens inside
            ' the define_grid_cell_combo call below.
            .rc(row_num, 3) = row_num
            ' Registers the row in combo_rows as a FeedCycle dropdown with 7 as the second
            ' argument, while passing row_num through increase.
            define_grid_cell_combo(increase(row_num), 7, "FeedCycle", combo_rows, Nothing, Nothing)

        End With
    End Sub


#End Region


    ''' <summary>
    ''' Appends the feed inventory block: one weight row per silo and, when FeedScaleFlag is False,
    ''' an active-silo row. Being Overridable, this section can be replaced in a derived class while
    ''' the other builders stay unchanged.
    ''' </summary>
    Protected Overridable Sub UpdateFeedInventorySetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()

            header_rows_list.Insert(increase(header_row_index), row_num)
            .rc(row_num, 0) = Language("Sys_Param_Feed_Header").ToString().ToUpper()
            .rc(increase(row_num), 1) = ""


            ' The first silo row number is kept in StartRowToLockCell. CShort throws
            ' OverflowException if row_num exceeds 32767.
            StartRowToLockCell = CShort(row_num)

            ' Runs m_intNumberOfSilos times. With zero or fewer silos no weight rows are added,
            ' but StartRowToLockCell is still set. Silo_Weight is read with a one-based index.
            For i As Integer = 0 To m_intNumberOfSilos - 1
                dg_table.AddRow()
                ' The '#' placeholder in the label becomes the one-based silo number: for i = 2
                ' the label shows 3, and the key in column 2 ends in Total_Feed_In_Bin3.
                .rc(row_num, 0) = Language("Sys_FeedInv_Struct.Total_Feed_In_Silo").ToString().Replace("#", (i + 1).ToString)
                ' The weight is converted by WeightToViewNoFormat and then formatted with no
                ' decimals, so 1234.6 would show as 1235.
                .rc(row_num, 1) = String.Format("{0:0}", WeightToViewNoFormat(m_objFeedQuantity.Silo_Weight(i + 1)))
                .rc(row_num, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (i + 1).ToString
                .rc(row_num, 3) = increase(row_num)
            Next

            ' The active silo row is added only when FeedScaleFlag is False.
            If FeedScaleFlag = False Then

                dg_table.AddRow()
                .rc(row_num, 0) = Language("Sys_FeedInv_Struct.Active_Silo")
                ' m_strListActiveFeeder is indexed directly by ActiveFeedBin, so the stored bin
                ' number must be a valid position in that list.
                .rc(row_num, 1) = m_strListActiveFeeder(m_objActiveSilo.ActiveFeedBin)
                .rc(row_num, 2) = "Sys_FeedInv_Struct.Active_Silo"
                .rc(row_num, 3) = row_num
                .rc(row_num, 3) = increase(row_num)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Appends the temperature curve block, an optional cycle-heater block and the radiant heater
    ''' block, reading from m_objSys_Temp_Curve, m_objSysCycleHeater and m_objSys_RadiantHeaters.
    ''' </summary>
    Protected Sub UpdateTemperatueCurveSetInGridForPigs(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table


            dg_table.AddRow()


            header_rows_list.Insert(increase(header_row_index), row_num)
            .rc(increase(row_num), 0) = Language("Sys_Param_Temp_Curve_Header").ToString().ToUpper()

            dg_table.AddRow()
            .rc(row_num, 0) = Language("Sys_TempCurve_Struct.Offset")
            ' Temperature differences go through DiffToView, and each such row is added to
            ' Decimal_rows. Temp_Comp_Percent and the time values further down are written raw and
            ' are not added.
            .rc(row_num, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Offset)
            .rc(row_num, 2) = "Sys_TempCurve_Struct.Offset"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("Sys_TempCurve_Struct.Reminder")
            .rc(row_num, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Reminder)
            .rc(row_num, 2) = "Sys_TempCurve_Struct.Reminder"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("Sys_TempCurve_Struct.Target_Hyst")
            .rc(row_num, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Target_Hyst)
            .rc(row_num, 2) = "Sys_TempCurve_Struct.Target_Hyst"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("Sys_TempCurve_Struct.Heater_Hyst")
            .rc(row_num, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Heater_Hyst)
            .rc(row_num, 2) = "Sys_TempCurve_Struct.Heater_Hyst"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("Sys_TempCurve_Struct.Temp_Comp_Percent")
            .rc(row_num, 1) = m_objSys_Temp_Curve.m_structSysTempCurve.Temp_Comp_Percent
            .rc(row_num, 2) = "Sys_TempCurve_Struct.Temp_Comp_Percent"
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("Sys_TempCurve_Struct.Fast_Cool_respond")
            .rc(row_num, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Fast_Cool_respond)
            .rc(row_num, 2) = "Sys_TempCurve_Struct.Fast_Cool_respond"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .rc(row_num, 3) = increase(row_num)


            dg_table.AddRow()
            .rc(row_num, 0) = Language("Sys_TempCurve_Struct.Min_Heater")
            ' The displayed text is looked up by appending Min_Heater to the combo's key prefix,
            ' so a stored value of 1 shows the text for key PP_Min_Vent_Combo1.
            .rc(row_num, 1) = Language("PP_Min_Vent_Combo" & m_objSys_Temp_Curve.m_structSysTempCurve.Min_Heater)
            .rc(row_num, 2) = "Sys_TempCurve_Struct.Min_Heater"
            .rc(row_num, 3) = row_num
            ' Registers the row as a PP_Min_Vent_Combo dropdown with 2 as the second argument.
            ' Column 3 was set directly above because the advance happens here.
            define_grid_cell_combo(increase(row_num), 2, "PP_Min_Vent_Combo", combo_rows, Nothing, Nothing)


            ' The cycle-heater header and its three rows appear only when m_intMemoryVersion is 11
            ' or higher. Lower memory versions skip them, and the radiant block follows the
            ' Min_Heater row directly.
            If m_intMemoryVersion >= 11 Then
                dg_table.AddRow()
                header_rows_list.Insert(increase(header_row_index), row_num)
                .rc(row_num, 0) = Language("PP_Set_Points.Var_CycleHeater0").ToString().ToUpper()
                .rc(increase(row_num), 1) = ""

                dg_table.AddRow()
                .rc(row_num, 0) = Language("m_objSysCycleHeater.Low_Diff")
                .rc(row_num, 1) = DiffToView(m_objSysCycleHeater.Low_Diff)
                .rc(row_num, 2) = "m_objSysCycleHeater.Low_Diff"
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .rc(row_num, 3) = increase(row_num)

                dg_table.AddRow()
                .rc(row_num, 0) = Language("m_objSysCycleHeater.High_Diff")
                .rc(row_num, 1) = DiffToView(m_objSysCycleHeater.High_Diff)
                .rc(row_num, 2) = "m_objSysCycleHeater.High_Diff"
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .rc(row_num, 3) = increase(row_num)

                dg_table.AddRow()
                .rc(row_num, 0) = Language("m_objSysCycleHeater.Min_On_Time")
                ' Min_On_Time is written as stored, without DiffToView or a Decimal_rows entry.
                .rc(row_num, 1) = m_objSysCycleHeater.Min_On_Time
                .rc(row_num, 2) = "m_objSysCycleHeater.Min_On_Time"
                .rc(row_num, 3) = increase(row_num)

            End If

            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            ' The radiant heater header uses the same title-then-blank pattern as the cycle-heater
            ' header, advancing row_num once.
            .rc(row_num, 0) = Language("Sys_Param_Radiant_Header").ToString().ToUpper()
            .rc(increase(row_num), 1) = ""

            dg_table.AddRow()
            .rc(row_num, 0) = Language("Sys_RadiantHeaters_Struct.Rad_Diff")
            .rc(row_num, 1) = DiffToView(m_objSys_RadiantHeaters.m_structRadiantHeaters.Rad_Diff)
            .rc(row_num, 2) = "Sys_RadiantHeaters_Struct.Rad_Diff"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff")
            .rc(row_num, 1) = DiffToView(m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
            .rc(row_num, 2) = "Sys_RadiantHeaters_Struct.High_Rad_Diff"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .rc(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .rc(row_num, 0) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
            ' The ignition time is written raw and stays out of Decimal_rows.
            .rc(row_num, 1) = m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time
            .rc(row_num, 2) = "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"
            .rc(row_num, 3) = increase(row_num)

        End With
    End Sub


End Class
