' Fills the system-parameters grid with the ventilation-levels settings, choosing one of two row
' layouts by the Table_Version of m_objSys_VentilationLevels. Each setting becomes one grid row
' holding a translated label, its value, the untranslated key text and a row number. Header rows,
' rows shown through DiffToView and the wind-chill row are also recorded in header_rows_list,
' Decimal_rows and combo_rows. The row and list counters arrive ByRef, so the caller gets them
' back already advanced past the added rows and can append further sections after this one.
Option Strict Off
Option Explicit On

Imports DalnoMex
Imports SolnoLio

Partial Public Class SystemParameters
    Inherits cPlatinumProTable


#Region "new DB Location"

    ''' <summary>
    ''' Every row follows the same steps: AddRow, then cells written at row_num, then a last call
    ''' that passes row_num through increase. That call is the only place row_num changes in this
    ''' method, so the order of AddRow, the cell writes and the increase call must stay as it is, or
    ''' values land on the wrong row. header_row_index and Decimal_row_index likewise move only
    ''' through increase, each time an entry is inserted.
    ''' </summary>
    Protected Sub UpdateVentLevelsSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        ' Version 2 or higher adds a second header, the wind-chill switch, its limit and the RH
        ' effect, and puts the timing rows ahead of the tunnel rows: two headers and twelve
        ' settings. Lower versions get one header and nine settings.
        If m_objSys_VentilationLevels.Table_Version >= 2 Then
            With dg_table
                .AddRow()
                ' The header's row number is inserted into header_rows_list at header_row_index,
                ' so the list keeps header rows in the order they were added. The header label is
                ' upper-cased.
                header_rows_list.Insert(increase(header_row_index), row_num)
                .cell(row_num, 0, -1) = Language("Sys_Param_Vent_Level_Header").ToString.ToUpper
                ' A header row gets no key or row-number cells; row_num advances here, while
                ' column 1 is blanked.
                .cell(increase(row_num), 1, -1) = ""

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.Max_levels")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.Maxlevels
                ' Column 2 keeps the untranslated key text that column 0 was looked up with.
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.Max_levels"
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.Cycle_Time_Sec")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.CycleTimeSec
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.Cycle_Time_Sec"
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.High_Level_Delay")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.HighLevelDelay
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.High_Level_Delay"
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.Low_Level_Delay")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.LowLevelDelay
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.Low_Level_Delay"
                .cell(row_num, 3, -1) = increase(row_num)


                ' The second header opens the tunnel section in this layout and is recorded in
                ' header_rows_list just like the first.
                .AddRow()
                header_rows_list.Insert(increase(header_row_index), row_num)
                .cell(row_num, 0, -1) = Language("PP_Set_Points_VentLevel5").ToString.ToUpper
                .cell(increase(row_num), 1, -1) = ""

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.First_Tunnel_Level")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.FirstTunnelLevel
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.First_Tunnel_Level"
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.MaxFanToTunnel
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.Max_Fan_To_Tunnel"
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.TunnelExitDelay
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.Tunnel_Exit_Delay"
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.Diff_To_Exit_Tunnel")
                ' Difference values pass through DiffToView before display, and the row is listed
                ' in Decimal_rows. The insert has to come before the increase call in column 3,
                ' otherwise it would record the next row's number instead of this one.
                .cell(row_num, 1, -1) = MyBase.DiffToView(m_objSys_VentilationLevels.DiffToExitTunnel)
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel")
                .cell(row_num, 1, -1) = MyBase.DiffToView(m_objSys_VentilationLevels.TOutToExitTunnel)
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.EnableWindChill")
                ' The stored flag is appended to the key text, so a value of 1 is shown as the
                ' translation of PP_Yes_No1 and 0 as that of PP_Yes_No0.
                .cell(row_num, 1, -1) = Language("PP_Yes_No" & m_objSys_VentilationLevels.EnableWindChill)
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.EnableWindChill"
                ' Unlike the other rows, column 3 takes row_num directly. row_num is advanced
                ' through the row argument of define_grid_cell_combo, which receives column 1, the
                ' VentLevel name and combo_rows.
                .cell(row_num, 3, -1) = row_num
                define_grid_cell_combo(increase(row_num), 1, "VentLevel", combo_rows, Nothing, Nothing)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.WindChillLimit")
                ' WindChillLimit and RHEffect are shown through DiffToView and listed in
                ' Decimal_rows, the same way as the tunnel-exit differences.
                .cell(row_num, 1, -1) = MyBase.DiffToView(m_objSys_VentilationLevels.WindChillLimit)
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.WindChillLimit"
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.RHEffect")
                .cell(row_num, 1, -1) = MyBase.DiffToView(m_objSys_VentilationLevels.RHEffect)
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.RHEffect"
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .cell(row_num, 3, -1) = increase(row_num)

            End With
        Else
            ' Older layout: a single header, and the timing rows come after the tunnel-exit rows
            ' rather than before them.
            With dg_table
                .AddRow()
                header_rows_list.Insert(increase(header_row_index), row_num)
                .cell(row_num, 0, -1) = Language("Sys_Param_Vent_Level_Header").ToString.ToUpper
                .cell(increase(row_num), 1, -1) = ""

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.Max_levels")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.Maxlevels
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.Max_levels"
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.First_Tunnel_Level")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.FirstTunnelLevel
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.First_Tunnel_Level"
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.MaxFanToTunnel
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.Max_Fan_To_Tunnel"
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.Diff_To_Exit_Tunnel")
                .cell(row_num, 1, -1) = MyBase.DiffToView(m_objSys_VentilationLevels.DiffToExitTunnel)
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"
                ' As in the newer layout, each difference row is recorded in Decimal_rows before
                ' its increase call moves row_num on.
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)

                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel")
                .cell(row_num, 1, -1) = MyBase.DiffToView(m_objSys_VentilationLevels.TOutToExitTunnel)
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.High_Level_Delay")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.HighLevelDelay
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.High_Level_Delay"
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.Low_Level_Delay")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.LowLevelDelay
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.Low_Level_Delay"
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.Cycle_Time_Sec")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.CycleTimeSec
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.Cycle_Time_Sec"
                .cell(row_num, 3, -1) = increase(row_num)

                .AddRow()
                ' Tunnel exit delay is the last row of this layout; these versions have no
                ' wind-chill or RH rows.
                .cell(row_num, 0, -1) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")
                .cell(row_num, 1, -1) = m_objSys_VentilationLevels.TunnelExitDelay
                .cell(row_num, 2, -1) = "Sys_VentLevels_Struct.Tunnel_Exit_Delay"
                .cell(row_num, 3, -1) = increase(row_num)


            End With
        End If

    End Sub

#End Region
End Class
