' Fills the system-parameters grid with curtain, attic and zone inlet sections, appending rows to
' one shared table. Each section opens with a header row recorded in header_rows_list. Each value
' row holds the translated label, the displayed value, the key string and the row number in
' columns 0 to 3. The row, header and decimal counters are passed ByRef through every call, so
' each method continues where the previous one stopped. Both curtain builders insert the
' calibration rows in the middle and append the zone inlet section last for two controller types.
Imports DalnoMex
Partial Public Class SystemParameters
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Builds the curtain and attic sections from m_objSys_VentAndCurtainLevelsNew. The layout
    ''' matches UpdateCurtainSetInGridVer5 except for the data source and the fixed header text.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainNEWSetInGrid(ByRef dg_table As DalnoMex.datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            .AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            dg_table(row_num, 0) = Language("Sys_Param_Curtains_Header")
            dg_table(increase(row_num), 1) = ""

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
            dg_table(row_num, 1) = m_objSys_VentAndCurtainLevelsNew.Inlet2Day
            ' Column 2 keeps the untranslated key, which is also the Language key of the label.
            ' Column 3 records the row's number as row_num is advanced.
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day" : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
            dg_table(row_num, 1) = m_objSys_VentAndCurtainLevelsNew.Inlet2Level
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level" : dg_table(row_num, 3) = increase(row_num)

            ' Calibration rows are written here with the same ByRef counters, so the attic header
            ' that follows lands directly after whatever rows that method added.
            UpdateCurtainCalibrationSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)

            ' attic sec table
            .AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            dg_table(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper()
            dg_table(increase(row_num), 1) = ""

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
            ' Temperatures pass through TempToView for display, and their rows are registered in
            ' Decimal_rows on the next line, unlike the plain level rows.
            dg_table(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevelsNew.AtticMinTemp, False)
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp" : Decimal_rows.Insert(increase(Decimal_row_index), row_num) : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
            dg_table(row_num, 1) = m_objSys_VentAndCurtainLevelsNew.AtticToLevel
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level" : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            ' Attic start and end times are stored as numbers and shown as time text through
            ' Utilities.FromNumToTime. These rows are not added to Decimal_rows.
            dg_table(row_num, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevelsNew.AtticFromTime)
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time" : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            dg_table(row_num, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevelsNew.AtticToTime)
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time" : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            dg_table(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevelsNew.AtticMaxTemp, False)
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic" : Decimal_rows.Insert(increase(Decimal_row_index), row_num) : dg_table(row_num, 3) = increase(row_num)


        End With

        ' The zone inlet section is appended only for Type1G_Roma and Type3G. For other types the
        ' counters are returned as they stand after the attic rows.
        If m_enumPlatinumType = PlatinumType.Type1G_Roma Or m_enumPlatinumType = PlatinumType.Type3G Then
            UpdateZoneInletSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        End If
    End Sub

    ''' <summary>
    ''' Same layout as UpdateCurtainNEWSetInGrid, but values come from
    ''' m_objSys_VentAndCurtainLevelsTableVer5 and the header text depends on the memory version.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGridVer5(ByRef dg_table As DalnoMex.datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            .AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            ' Memory versions 0 through 21 keep the older header key, while 22 and above, and any
            ' negative value, select Sys_Param_Curtains_Header_New. For example, version 21 shows
            ' the old header and version 22 the new one.
            If m_intMemoryVersion >= 0 AndAlso m_intMemoryVersion <= 21 Then
                dg_table(row_num, 0) = Language("Sys_Param_Curtains_Header")
            Else
                dg_table(row_num, 0) = Language("Sys_Param_Curtains_Header_New")
            End If
            dg_table(increase(row_num), 1) = ""

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
            dg_table(row_num, 1) = m_objSys_VentAndCurtainLevelsTableVer5.Inlet2Day
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day" : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
            dg_table(row_num, 1) = m_objSys_VentAndCurtainLevelsTableVer5.Inlet2Level
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level" : dg_table(row_num, 3) = increase(row_num)

            ' As in the other builder, calibration rows go between the Inlet2 rows and the attic
            ' section.
            UpdateCurtainCalibrationSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)

            ' attic sec table
            .AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            dg_table(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper()
            dg_table(increase(row_num), 1) = ""

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
            dg_table(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevelsTableVer5.AtticMinTemp, False)
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp" : Decimal_rows.Insert(increase(Decimal_row_index), row_num) : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
            dg_table(row_num, 1) = m_objSys_VentAndCurtainLevelsTableVer5.AtticToLevel
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level" : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            dg_table(row_num, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevelsTableVer5.AtticFromTime)
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time" : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            dg_table(row_num, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevelsTableVer5.AtticToTime)
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time" : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            dg_table(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevelsTableVer5.AtticMaxTemp, False)
            dg_table(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic" : Decimal_rows.Insert(increase(Decimal_row_index), row_num) : dg_table(row_num, 3) = increase(row_num)


        End With

        If m_enumPlatinumType = PlatinumType.Type1G_Roma Or m_enumPlatinumType = PlatinumType.Type3G Then
            UpdateZoneInletSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        End If
    End Sub

    ''' <summary>
    ''' Appends the zone inlet header and five setting rows. It always reads from
    ''' m_objSys_VentAndCurtainLevelsTableVer5, whichever curtain builder called it.
    ''' </summary>
    Protected Overridable Sub UpdateZoneInletSetInGrid(ByRef dg_table As DalnoMex.datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        ' The stored mode is read as a ZoneInletOperationMode and used as an index into
        ' m_strListZoneInletOperationMode, so its value must fall within that list.
        Dim enumZoneInletOperationMode As ZoneInletOperationMode = m_objSys_VentAndCurtainLevelsTableVer5.m_structZoneInletSet.IsByPosition

        With dg_table
            .AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            dg_table(row_num, 0) = Language("ZoneInlet").ToString.ToUpper()
            dg_table(increase(row_num), 1) = ""

            .AddRow()
            dg_table(row_num, 0) = Language("m_structZoneInletSet.IsByPosition")
            dg_table(row_num, 1) = m_strListZoneInletOperationMode(enumZoneInletOperationMode)
            ' Unlike the other rows, column 3 is set here without advancing row_num. The combo
            ' definition on the next line takes the row through increase, which moves row_num on
            ' and records the combo in combo_rows.
            dg_table(row_num, 2) = "m_structZoneInletSet.IsByPosition" : dg_table(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "ZoneInletOperationMode", combo_rows)

            .AddRow()
            dg_table(row_num, 0) = Language("m_structZoneInletSet.Compensation")
            ' Compensation, its delay and the maximum opening are shown as stored, with no unit
            ' conversion and no Decimal_rows entry.
            dg_table(row_num, 1) = m_objSys_VentAndCurtainLevelsTableVer5.m_structZoneInletSet.Compensation
            dg_table(row_num, 2) = "m_structZoneInletSet.Compensation" : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("m_structZoneInletSet.CompensationDelay")
            dg_table(row_num, 1) = m_objSys_VentAndCurtainLevelsTableVer5.m_structZoneInletSet.CompensationDelay
            dg_table(row_num, 2) = "m_structZoneInletSet.CompensationDelay" : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("m_structZoneInletSet.maxCompnsationOpening")
            dg_table(row_num, 1) = m_objSys_VentAndCurtainLevelsTableVer5.m_structZoneInletSet.MaxCompnsationOpening
            dg_table(row_num, 2) = "m_structZoneInletSet.maxCompnsationOpening" : dg_table(row_num, 3) = increase(row_num)

            .AddRow()
            dg_table(row_num, 0) = Language("m_structZoneInletSet.Hysteresis")
            ' Hysteresis goes through DiffToView rather than TempToView, and its row is registered
            ' in Decimal_rows like the attic temperatures.
            dg_table(row_num, 1) = DiffToView(m_objSys_VentAndCurtainLevelsTableVer5.m_structZoneInletSet.Hysteresis)
            dg_table(row_num, 2) = "m_structZoneInletSet.Hysteresis" : Decimal_rows.Insert(increase(Decimal_row_index), row_num) : dg_table(row_num, 3) = increase(row_num)

        End With
    End Sub

End Class
