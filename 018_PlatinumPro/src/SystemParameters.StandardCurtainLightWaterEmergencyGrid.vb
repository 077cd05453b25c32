' Fills the system-parameter grid with the standard-model sections for curtains and attic, lights,
' water and feed, and emergency settings, one method per section. Each section appends rows with
' AddRow and fills four columns: column 0 holds the label text from Language, column 1 the value
' as shown to the user, column 2 the field key string, and column 3 a row index. The ByRef
' counters row_num, header_row_index and Decimal_row_index are shared by all the sections. The
' sections must therefore be built one after another with the same variables, and each continues
' at the row where the previous one stopped. Section header rows, decimal-value rows and drop-down
' rows are also recorded in the class lists header_rows_list, Decimal_rows and combo_rows.
Imports DalnoMex
Imports DalnoMex.Utilities

Partial Public Class SystemParameters
    Inherits cPlatinumProTable



    ''' <summary>
    ''' Appends a Curtains header, three curtain settings, an Attic header and six attic rows. Auto5
    ''' and Auto8 systems then get their zone inlet rows, appended directly after these.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGridNewSTDNew(ByRef dg_table As datagridTable,
                                                       ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)

        With dg_table
            .AddRow()

            ' The header's row index goes into header_rows_list at the slot given by
            ' header_row_index, so headers stay listed in the order they were added. The header
            ' row itself holds only a label and an empty value cell.
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Curtains_Header")
            .Item(increase(row_num), 1) = ""

            'row 0
            .AddRow()
            .Item(row_num, 0) = Language("m_structCurtain.MinPosition")
            .Item(row_num, 1) = m_objSysSTD_Curtain.MinPosition
            .Item(row_num, 2) = "m_structCurtain.MinPosition"

            ' The row index is written to column 3 through increase(row_num), and the next block's
            ' AddRow depends on that to continue with row_num. Every plain value row ends this
            ' way.
            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("m_structCurtain.StepsDelay")
            .Item(row_num, 1) = m_objSysSTD_Curtain.StepsDelay
            .Item(row_num, 2) = "m_structCurtain.StepsDelay"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("m_structCurtain.StepSizePercent")
            .Item(row_num, 1) = m_objSysSTD_Curtain.StepSizePercent
            .Item(row_num, 2) = "m_structCurtain.StepSizePercent"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            ' The label text is converted to a string before ToUpper is applied, whereas the
            ' Curtains header above is written as returned by Language.
            .Item(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
            .Item(increase(row_num), 1) = ""

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
            ' The attic temperatures are shown through TempToView with False rather than as raw
            ' stored values.
            .Item(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevelsTableVer7.AtticMinTemp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"

            ' Listing the row in Decimal_rows at the next decimal slot marks its value as decimal.
            ' Only the two attic temperature rows in this section are listed there.
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            .Item(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevelsTableVer7.AtticMaxTemp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"

            Decimal_rows.Insert(increase(Decimal_row_index), row_num)

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            ' The attic window times are stored as numbers, and FromNumToTime turns them into time
            ' text for display.
            .Item(row_num, 1) = FromNumToTime(m_objSys_VentAndCurtainLevelsTableVer7.AtticFromTime)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            .Item(row_num, 1) = FromNumToTime(m_objSys_VentAndCurtainLevelsTableVer7.AtticToTime)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")
            ' When the stored ID is not among the listed fans, the none entry is shown.
            .Item(row_num, 1) = If(m_listTunnelFan.ContainsKey(m_objSys_VentAndCurtainLevelsTableVer7.AtticStopFanNew), m_listTunnelFan(m_objSys_VentAndCurtainLevelsTableVer7.AtticStopFanNew), m_listTunnelFan(m_objDevicesGroupsManager.NONE_DEVICE_ID))
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD"
            .Item(row_num, 3) = row_num
            ' The drop-down size is the maximum exhaust fans plus the maximum tunnel fans, both
            ' counted as outputs, plus one more. For example, 4 exhaust and 6 tunnel fans give 11.
            ' Combo rows write their own row_num into column 3 first and then advance the counter
            ' through this call.
            define_grid_cell_combo(increase(row_num), CInt(m_objDevicesGroupsManager.MaxDevicesInGroup("ExhaustFan", TypeOfIO.Output) + m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelFan", TypeOfIO.Output) + 1), "PressureTunnel", combo_rows)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Temp_Choice")
            ' The stored TempChoice value is used directly as the index into m_strListTempChoice,
            ' so it has to fall within that list's range.
            .Item(row_num, 1) = m_strListTempChoice.Item(m_objSys_VentAndCurtainLevelsTableVer7.TempChoice)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Temp_Choice"
            .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "TempChoice", combo_rows)
        End With
        ' Because the zone inlet method gets the same ByRef counters, its rows and header entries
        ' continue the numbering used here.
        If ((Me.m_enumPlatinumType = eSystemType.Auto5) Or Me.m_enumPlatinumType = eSystemType.Auto8) Then
            Me.UpdateZoneInletSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        End If
    End Sub

    ''' <summary>
    ''' Appends the Lights header and ten light settings. Signal and Sensor are drop-downs, and the
    ''' other eight are plain values copied from m_structSysLight.
    ''' </summary>
    Protected Overridable Sub UpdateLightSetInGridForSTD(ByRef dg_table As datagridTable,
                                                           ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer,
                                                        ByRef Decimal_row_index As Integer)

        With dg_table
            Dim m As Object

            .AddRow()

            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Lights_Header").ToString.ToUpper
            .Item(increase(row_num), 1) = ""

            .AddRow()
            .Item(row_num, 0) = Language("Sys_Light_Struct.Sunrise")
            .Item(row_num, 1) = m_objSys_Light.m_structSysLight.Sunrise
            .Item(row_num, 2) = "Sys_Light_Struct.Sunrise"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_Light_Struct.Sunset")
            .Item(row_num, 1) = m_objSys_Light.m_structSysLight.Sunset
            .Item(row_num, 2) = "Sys_Light_Struct.Sunset"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_Light_Struct.SpikeDay")
            .Item(row_num, 1) = m_objSys_Light.m_structSysLight.SpikeDay
            .Item(row_num, 2) = "Sys_Light_Struct.SpikeDay"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_Light_Struct.SpikeCycle")
            .Item(row_num, 1) = m_objSys_Light.m_structSysLight.SpikeCycle
            .Item(row_num, 2) = "Sys_Light_Struct.SpikeCycle"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_Light_Struct.SpikeTime")
            .Item(row_num, 1) = m_objSys_Light.m_structSysLight.SpikeTime
            .Item(row_num, 2) = "Sys_Light_Struct.SpikeTime"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_Light_Struct.SpikeAdd")
            .Item(row_num, 1) = m_objSys_Light.m_structSysLight.SpikeAdd
            .Item(row_num, 2) = "Sys_Light_Struct.SpikeAdd"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_Light_Struct.Signal")
            m = m_objSys_Light.m_structSysLight.Signal

            ' The stored Signal number indexes m_strListLight. The drop-down bound below is Count
            ' - 1, the last valid index of that same list.
            .Item(row_num, 1) = m_strListLight.Item(CInt(m))
            .Item(row_num, 2) = "Sys_Light_Struct.Signal"
            .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), (m_strListLight.Count - 1), "Sys_Light_Struct.Signal", combo_rows)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_Light_Struct.SignalBefore")
            .Item(row_num, 1) = m_objSys_Light.m_structSysLight.SignalBefore
            .Item(row_num, 2) = "Sys_Light_Struct.SignalBefore"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_Light_Struct.SignalDuring")
            .Item(row_num, 1) = m_objSys_Light.m_structSysLight.SignalDuring
            .Item(row_num, 2) = "Sys_Light_Struct.SignalDuring"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_Light_Struct.Sensor")
            m = m_objSys_Light.m_structSysLight.Sensor
            ' The Language key is built by appending the numeric value, so a Sensor value of 1
            ' shows the text stored under "PP_Yes_No1".
            .Item(row_num, 1) = Language("PP_Yes_No" & m)
            .Item(row_num, 2) = "Sys_Light_Struct.Sensor"

            .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)

        End With

    End Sub

    ''' <summary>
    ''' Appends the Water and Feed header with the feed cycle and quantity rows, then a Feed header
    ''' with one weight row per silo, plus the active silo row when FeedScaleFlag is False.
    ''' </summary>
    Protected Overridable Sub UpdateWaterAndFeedSetInGridForSTD(ByRef dg_table As datagridTable,
                                                        ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer,
                                                        ByRef Decimal_row_index As Integer)


        With dg_table
            Dim n As Integer

            .AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_WaterAndFeed_Header").ToString.ToUpper
            .Item(increase(row_num), 1) = ""

            .AddRow()
            .Item(row_num, 0) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
            ' FeedCycle is an index into FeedCycleOptions, and the matching drop-down is defined
            ' with 7.
            .Item(row_num, 1) = m_objSys_WaterAndFeed.FeedCycleOptions(m_objSys_WaterAndFeed.FeedCycle)
            .Item(row_num, 2) = "Sys_WaterAndFeed_Struct.FeedCycle"

            .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 7, "FeedCycle", combo_rows)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_WaterAndFeed_Struct.Quantity")
            ' Memory version 25 and later show quantity with the LangKey_SetWaterFeed texts and
            ' the QuantityVer25 combo. For example, version 24 falls back to the yes/no texts and
            ' the Quantity combo.
            If m_intMemoryVersion >= 25 Then
                .Item(row_num, 1) = Language("LangKey_SetWaterFeed" & m_objSys_WaterAndFeed.Quantity)
                .Item(row_num, 2) = "Sys_WaterAndFeed_Struct.Quantity"

                .Item(row_num, 3) = row_num
                define_grid_cell_combo(increase(row_num), 1, "QuantityVer25", combo_rows)
            Else

                .Item(row_num, 1) = Language("PP_Yes_No" & m_objSys_WaterAndFeed.Quantity)
                .Item(row_num, 2) = "Sys_WaterAndFeed_Struct.Quantity"

                .Item(row_num, 3) = row_num
                define_grid_cell_combo(increase(row_num), 1, "Quantity", combo_rows)

            End If

            .AddRow()

            header_rows_list.Insert(increase(header_row_index), row_num)

            .Item(row_num, 0) = Language("Sys_Param_Feed_Header").ToString.ToUpper
            .Item(increase(row_num), 1) = ""
            ' This captures the row index after the Feed header has been written, which is where
            ' the silo rows begin.
            StartRowToLockCell = row_num

            ' One row is added per silo. When m_intNumberOfSilos is 0, no silo rows are added and
            ' the Feed header is followed directly by the active silo row or the next section.
            For n = 0 To m_intNumberOfSilos - 1 Step 1
                .AddRow()

                ' The "#" in the label becomes the 1-based silo number, so n = 0 is shown as silo
                ' 1.
                .Item(row_num, 0) = Language("Sys_FeedInv_Struct.Total_Feed_In_Silo").ToString.Replace("#", (n + 1).ToString)

                ' Silo_Weight is read with the 1-based index n + 1. The "{0:0}" format shows the
                ' converted weight rounded to a whole number, so 1234.6 is shown as 1235.
                .Item(row_num, 1) = String.Format("{0:0}", WeightToViewNoFormat(m_objFeedQuantity.Silo_Weight(n + 1)))
                ' Field keys use the Bin wording with the silo number appended, for example
                ' "Sys_FeedInv_Struct.Total_Feed_In_Bin1" for the first silo.
                .Item(row_num, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (n + 1).ToString
                .Item(row_num, 3) = increase(row_num)

            Next

            ' The active silo row is added only when FeedScaleFlag is False.
            If FeedScaleFlag = False Then
                .AddRow()
                .Item(row_num, 0) = Language("Sys_FeedInv_Struct.Active_Silo")
                ' ActiveFeedBin is converted to an integer and used as the index into
                ' m_strListActiveFeeder.
                .Item(row_num, 1) = m_strListActiveFeeder.Item(CInt(m_objActiveSilo.ActiveFeedBin))
                .Item(row_num, 2) = "Sys_FeedInv_Struct.Active_Silo"

                .Item(row_num, 3) = row_num
                .Item(row_num, 3) = increase(row_num)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Appends the Emergency header and seven emergency settings read from m_structEmergency. Only
    ''' the two difference rows are marked as decimal.
    ''' </summary>
    Protected Overridable Sub UpdateEmergencySetInGridForSTD(ByRef dg_table As datagridTable,
                                                        ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer,
                                                        ByRef Decimal_row_index As Integer)

        With dg_table

            .AddRow()

            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Emergency_Header").ToString.ToUpper
            .Item(increase(row_num), 1) = ""

            .AddRow()
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.Back_High_Diff")
            ' The backup differences pass through DiffToView for display, while the remaining
            ' emergency values are shown as stored.
            .Item(row_num, 1) = Me.DiffToView(m_objSys_EmergencySet.m_structEmergency.Back_High_Diff)
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.Back_High_Diff"

            Decimal_rows.Insert(increase(Decimal_row_index), row_num)

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.Backup_Low_Diff")
            .Item(row_num, 1) = Me.DiffToView(m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff)
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.Backup_Low_Diff"

            Decimal_rows.Insert(increase(Decimal_row_index), row_num)

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            ' The minimum-ventilation on and off values for day 1 and day 50 are written as
            ' stored, in four consecutive plain rows.
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_On")
            .Item(row_num, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.MV_Day_1_On"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_Off")
            .Item(row_num, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.MV_Day_1_Off"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_On")
            .Item(row_num, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.MV_Day_50_On"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_Off")
            .Item(row_num, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.MV_Day_50_Off"

            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            ' Fans_Delay is the last row in this section, and after it row_num is left at the
            ' index where any later section would continue.
            .Item(row_num, 0) = Language("Sys_EmergencySet_Struct.Fans_Delay")
            .Item(row_num, 1) = m_objSys_EmergencySet.m_structEmergency.Fans_Delay
            .Item(row_num, 2) = "Sys_EmergencySet_Struct.Fans_Delay"

            .Item(row_num, 3) = increase(row_num)

        End With

    End Sub
End Class
