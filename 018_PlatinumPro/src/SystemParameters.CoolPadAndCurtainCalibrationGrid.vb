' Fills a settings grid with cool pad, fogger and curtain calibration parameters, with one method
' per group of sections. Each method appends rows to the shared datagridTable. Column 0 holds a
' localized label, column 1 the display value, column 2 the language key and column 3 a row index.
' The row, header and decimal counters come in by reference and are moved only through increase,
' so rows added by a later call continue from where an earlier call stopped. Header rows are
' recorded in header_rows_list, rows shown through DiffToView or TempToView in Decimal_rows, and
' yes/no rows are set up as combo cells.
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits cPlatinumProTable
#Region "Set in grid"

    ''' <summary>
    ''' Adds a cool pad section and a fogger section. The rows in each depend on that object's
    ''' Table_Version. Cool pad gives 7 rows on version 1: a header and six values. On any other
    ''' version it gives 11 rows: a header, seven values, a flush subheader and two flush rows.
    ''' Foggers give 5 rows on version 1 and 7 otherwise.
    ''' </summary>
    Protected Overridable Sub UpdateCoolPadAndFoggersSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        ' Holds a raw time number only long enough to pass it to Utilities.FromNumToTime.
        Dim n_value As Object
        With dg_table
            'Cool pad
            dg_table.AddRow()
            ' The header is recorded in header_rows_list before row_num moves, so the list entry
            ' points at this header row. The position in the list comes from header_row_index.
            header_rows_list.Insert(increase(header_row_index), row_num)
            .value(row_num, 0) = Language("Sys_Param_Cool_Pad_Header").ToString.ToUpper
            ' The header's value cell is blanked by the same call that moves row_num on. Header
            ' rows get no key in column 2 and no index in column 3, which sets them apart from
            ' value rows.
            .value(increase(row_num), 1) = ""

            ' Version 1 keeps the flush settings inline with a single minimum level. Every other
            ' version splits the minimum level into four per-pad values and moves flush time and
            ' duration under their own subheader.
            Select Case m_objSys_CoolPad.Table_Version
                Case 1
                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
                    ' The stored difference is converted by DiffToView for display. The row is
                    ' added to Decimal_rows before column 3 calls increase, so the list holds this
                    ' row's index rather than the next one.
                    .value(row_num, 1) = DiffToView(m_objSys_CoolPad.CoolTempHyst)
                    ' Column 2 repeats the label's language key, giving each value row a name that
                    ' does not change with the display language.
                    .value(row_num, 2) = "Sys_CoolPad_Struct.Cool_Temp_Hyst"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
                    ' The {0:0} format rounds to a whole number with no decimal part, so a stored
                    ' 12.6 shows as 13.
                    .value(row_num, 1) = String.Format("{0:0}", m_objSys_CoolPad.CoolHumHyst)
                    .value(row_num, 2) = "Sys_CoolPad_Struct.Cool_Hum_Hyst"
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
                    n_value = m_objSys_CoolPad.CoolFlushTime
                    ' The stored flush time is passed through an Object variable to
                    ' Utilities.FromNumToTime, which supplies the displayed text.
                    .value(row_num, 1) = Utilities.FromNumToTime(n_value)
                    .value(row_num, 2) = "Sys_CoolPad_Struct.Cool_Flush_Time"
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")
                    ' Written as stored, with no conversion or rounding.
                    .value(row_num, 1) = m_objSys_CoolPad.CoolFlushDuration
                    .value(row_num, 2) = "Sys_CoolPad_Struct.Cool_Flush_Duration"
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_PadDiff")
                    .value(row_num, 1) = DiffToView(m_objSys_CoolPad.CoolPadDiff)
                    .value(row_num, 2) = "Sys_CoolPad_Struct.Cool_PadDiff"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Min_Level")
                    .value(row_num, 1) = m_objSys_CoolPad.CoolMinLevel
                    .value(row_num, 2) = "Sys_CoolPad_Struct.Cool_Min_Level"
                    .value(row_num, 3) = increase(row_num)
                ' Case Else also covers version 0 and any unexpected version, so an unknown
                ' version is shown with this longer layout.
                Case Else
                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
                    .value(row_num, 1) = DiffToView(m_objSys_CoolPad.CoolTempHyst)
                    .value(row_num, 2) = "Sys_CoolPad_Struct.Cool_Temp_Hyst"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
                    .value(row_num, 1) = String.Format("{0:0}", m_objSys_CoolPad.CoolHumHyst)
                    .value(row_num, 2) = "Sys_CoolPad_Struct.Cool_Hum_Hyst"
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_PadDiff")
                    .value(row_num, 1) = DiffToView(m_objSys_CoolPad.CoolPadDiff)
                    .value(row_num, 2) = "Sys_CoolPad_Struct.Cool_PadDiff"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .value(row_num, 3) = increase(row_num)


                    dg_table.AddRow()
                    ' Each of the four pads gets its own minimum level row, replacing the single
                    ' CoolMinLevel row of version 1.
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.CoolPad1")
                    .value(row_num, 1) = m_objSys_CoolPad.CoolMinLevelPad1
                    .value(row_num, 2) = "Sys_CoolPad_Struct.CoolPad1"
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.CoolPad2")
                    .value(row_num, 1) = m_objSys_CoolPad.CoolMinLevelPad2
                    .value(row_num, 2) = "Sys_CoolPad_Struct.CoolPad2"
                    .value(row_num, 3) = increase(row_num)


                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.CoolPad3")
                    .value(row_num, 1) = m_objSys_CoolPad.CoolMinLevelPad3
                    .value(row_num, 2) = "Sys_CoolPad_Struct.CoolPad3"
                    .value(row_num, 3) = increase(row_num)


                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.CoolPad4")
                    .value(row_num, 1) = m_objSys_CoolPad.CoolMinLevelPad4
                    .value(row_num, 2) = "Sys_CoolPad_Struct.CoolPad4"
                    .value(row_num, 3) = increase(row_num)


                    dg_table.AddRow()
                    ' A second header inside the cool pad section. It goes into header_rows_list
                    ' like the section header, so anything that reads that list treats it as a
                    ' header too.
                    header_rows_list.Insert(increase(header_row_index), row_num)
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.CoolPadFlash").ToString.ToUpper
                    .value(increase(row_num), 1) = ""

                    dg_table.AddRow()
                    ' These are the same flush time and duration fields as in version 1, only
                    ' placed after the subheader.
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
                    n_value = m_objSys_CoolPad.CoolFlushTime
                    .value(row_num, 1) = Utilities.FromNumToTime(n_value)
                    .value(row_num, 2) = "Sys_CoolPad_Struct.Cool_Flush_Time"
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")
                    .value(row_num, 1) = m_objSys_CoolPad.CoolFlushDuration
                    .value(row_num, 2) = "Sys_CoolPad_Struct.Cool_Flush_Duration"
                    .value(row_num, 3) = increase(row_num)

            End Select

            'Fogger

            dg_table.AddRow()
            ' The fogger header starts right after whichever cool pad layout was written, because
            ' it uses the row_num left by that branch.
            header_rows_list.Insert(increase(header_row_index), row_num)
            .value(row_num, 0) = Language("Sys_Param_Foggers_Header").ToString.ToUpper
            .value(increase(row_num), 1) = ""
            ' Version 1 reads from m_structFoggers and every other version from
            ' m_structFoggers_New. The newer layout adds a rotation combo row and a fogger
            ' difference row.
            Select Case m_objSys_Foggers.Table_Version
                Case 1
                    dg_table.AddRow()

                    .value(row_num, 0) = Language("Sys_Foggers_Struct.Foog_Temp_Hyst")
                    .value(row_num, 1) = DiffToView(m_objSys_Foggers.m_structFoggers.Foog_Temp_Hyst)
                    .value(row_num, 2) = "Sys_Foggers_Struct.Foog_Temp_Hyst"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .value(row_num, 3) = increase(row_num)


                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_Foggers_Struct.Foog_Hum_Hyst")
                    ' Humidity hysteresis is written unformatted here, unlike the cool pad
                    ' humidity row, which is rounded with {0:0}.
                    .value(row_num, 1) = m_objSys_Foggers.m_structFoggers.Foog_Hum_Hyst
                    .value(row_num, 2) = "Sys_Foggers_Struct.Foog_Hum_Hyst"
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_Foggers_Struct.FoggMinLevel")
                    .value(row_num, 1) = m_objSys_Foggers.m_structFoggers.FoggMinLevel
                    .value(row_num, 2) = "Sys_Foggers_Struct.FoggMinLevel"
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_Foggers_Struct.FoggMaxLevel")
                    .value(row_num, 1) = m_objSys_Foggers.m_structFoggers.FoggMaxLevel
                    .value(row_num, 2) = "Sys_Foggers_Struct.FoggMaxLevel"
                    .value(row_num, 3) = increase(row_num)

                Case Else
                    dg_table.AddRow()

                    .value(row_num, 0) = Language("Sys_Foggers_Struct.Foog_Temp_Hyst")
                    .value(row_num, 1) = DiffToView(m_objSys_Foggers.m_structFoggers_New.Foog_Temp_Hyst)
                    .value(row_num, 2) = "Sys_Foggers_Struct.Foog_Temp_Hyst"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .value(row_num, 3) = increase(row_num)


                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_Foggers_Struct.Foog_Hum_Hyst")
                    .value(row_num, 1) = m_objSys_Foggers.m_structFoggers_New.Foog_Hum_Hyst
                    .value(row_num, 2) = "Sys_Foggers_Struct.Foog_Hum_Hyst"
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_Foggers_Struct.FoggMinLevel")
                    .value(row_num, 1) = m_objSys_Foggers.m_structFoggers_New.FoggMinLevel
                    .value(row_num, 2) = "Sys_Foggers_Struct.FoggMinLevel"
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_Foggers_Struct.FoggMaxLevel")
                    .value(row_num, 1) = m_objSys_Foggers.m_structFoggers_New.FoggMaxLevel
                    .value(row_num, 2) = "Sys_Foggers_Struct.FoggMaxLevel"
                    .value(row_num, 3) = increase(row_num)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_Foggers_Struct.EnableRotation")
                    ' The stored value is appended to the PP_Yes_No key, so a value of 1 looks up
                    ' PP_Yes_No1. The text shown is whatever the language table holds for that
                    ' key.
                    .value(row_num, 1) = Language("PP_Yes_No" & m_objSys_Foggers.m_structFoggers_New.EnableRotation)
                    .value(row_num, 2) = "Sys_Foggers_Struct.EnableRotation"
                    ' Column 3 takes row_num directly, because here row_num is moved on in the
                    ' define_grid_cell_combo call below. That call receives this row, column 1,
                    ' the name EnableRotation and combo_rows.
                    .value(row_num, 3) = row_num
                    define_grid_cell_combo(increase(row_num), 1, "EnableRotation", combo_rows)

                    dg_table.AddRow()
                    .value(row_num, 0) = Language("Sys_Foggers_Struct.Fogg_Diff")
                    .value(row_num, 1) = DiffToView(m_objSys_Foggers.m_structFoggers_New.Fogg_Diff)
                    .value(row_num, 2) = "Sys_Foggers_Struct.Fogg_Diff"
                    ' Fogg_Diff goes through DiffToView like the hysteresis row, so it is also
                    ' listed in Decimal_rows.
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .value(row_num, 3) = increase(row_num)
            End Select


        End With
    End Sub

    ''' <summary>
    ''' Adds a curtain calibration section with a fixed layout and no version check: a header and
    ''' six value rows. Two rows are times, two are whole numbers, one is a yes/no combo and one is
    ''' a temperature listed in Decimal_rows.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainCalibrationSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        Dim n_value As Object

        With dg_table


            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .value(row_num, 0) = Language("Sys_Param_Curtain_Calibration_Header").ToString.ToUpper
            .value(increase(row_num), 1) = ""

            dg_table.AddRow()
            .value(row_num, 0) = Language("Sys_structCurtainCalibration.FromTime")
            ' The from and to times are each passed through n_value into Utilities.FromNumToTime,
            ' the same way as the cool pad flush time.
            n_value = m_objSysCurtainCalibration.From_Time
            .value(row_num, 1) = Utilities.FromNumToTime(n_value)
            .value(row_num, 2) = "Sys_structCurtainCalibration.FromTime"
            .value(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .value(row_num, 0) = Language("Sys_structCurtainCalibration.ToTime")
            n_value = m_objSysCurtainCalibration.To_Time
            .value(row_num, 1) = Utilities.FromNumToTime(n_value)
            .value(row_num, 2) = "Sys_structCurtainCalibration.ToTime"
            .value(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .value(row_num, 0) = Language("Sys_structCurtainCalibration.CurtainStep")
            ' The step is rounded to a whole number for display by the {0:0} format.
            .value(row_num, 1) = String.Format("{0:0}", m_objSysCurtainCalibration.Curtain_Step)
            .value(row_num, 2) = "Sys_structCurtainCalibration.CurtainStep"
            .value(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .value(row_num, 0) = Language("Sys_structCurtainCalibration.PowerUpCalib")
            ' As with fogger rotation, the stored flag is appended to the PP_Yes_No key to pick
            ' the displayed text.
            .value(row_num, 1) = Language("PP_Yes_No" & m_objSysCurtainCalibration.Power_Up_Calib)
            .value(row_num, 2) = "Sys_structCurtainCalibration.PowerUpCalib"
            .value(row_num, 3) = row_num
            ' The combo call is where row_num moves on for this row, which is why column 3 was
            ' given row_num itself.
            define_grid_cell_combo(increase(row_num), 1, "PowerUpCalib", combo_rows)

            dg_table.AddRow()
            .value(row_num, 0) = Language("Sys_structCurtainCalibration.Prox2Edge")
            .value(row_num, 1) = String.Format("{0:0}", m_objSysCurtainCalibration.Prox2_Edge)
            .value(row_num, 2) = "Sys_structCurtainCalibration.Prox2Edge"
            .value(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .value(row_num, 0) = Language("Sys_structCurtainCalibration.CloseBelowOutTemp")
            ' Unlike the difference rows, this value goes through TempToView with True as its
            ' second argument. It is still recorded in Decimal_rows before row_num moves.
            .value(row_num, 1) = TempToView(m_objSysCurtainCalibration.Close_Below_Out_Temp, True)
            .value(row_num, 2) = "Sys_structCurtainCalibration.CloseBelowOutTemp"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .value(row_num, 3) = increase(row_num)

        End With

    End Sub

#End Region
End Class
