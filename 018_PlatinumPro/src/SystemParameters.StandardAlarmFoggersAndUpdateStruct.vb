' Extends SystemParameters with the standard-vent alarm, fogger and variable-speed rows of a
' parameter grid, and with the choice of which struct-update routine runs. Each grid method
' appends a header row and then its parameter rows. It passes the row, header and decimal counters
' ByRef through increase, so the caller's counters carry on across consecutive calls. UpdateStruct
' picks a routine from the memory version, the controller type and the vent mode.
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits cPlatinumProTable

#Region "data"

#End Region

#Region "standard vent"
    ''' <summary>
    ''' Parameter rows share one layout: column 0 holds the translated label, column 1 the value,
    ''' column 2 the key string and column 3 the row number.
    ''' </summary>
    Protected Overridable Sub UpdateAlarmSetInGridForSTD(ByRef dg_table As datagridTable, ByRef row_num As Integer, _
                                                ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            .AddRow()

            ' The header row's number is stored in header_rows_list at the slot given by
            ' header_row_index, and that counter is then passed through increase.
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = CType(Me.Language("Sys_Param_Alarm_Header"), String).ToUpper
            .Item(increase(row_num), 1) = ""


            .AddRow()
            .Item(row_num, 0) = Me.Language("Sys_Alarm_Setting_Struct.Advanced")
            ' The display text is looked up by appending the numeric alarm mode to "PP_Yes_No", so
            ' mode 1 reads the "PP_Yes_No1" entry.
            .Item(row_num, 1) = Me.Language("PP_Yes_No" & CInt(m_objSys_Alarm_Setting.AlarmMode))
            .Item(row_num, 2) = "Sys_Alarm_Setting_Struct.Advanced"
            .Item(row_num, 3) = row_num
            ' Column 1 of this row becomes a combo filled from the PP_Yes_No list and is recorded
            ' in combo_rows.
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)
        End With
    End Sub
    Protected Sub UpdateFoggersSetInGridForSTD(ByRef dg_table As datagridTable, ByRef row_num As Integer, _
                                               ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            .AddRow()

            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Me.Language("Sys_Param_Foggers_Header").ToString.ToUpper
            .Item(increase(row_num), 1) = ""

            .AddRow()
            .Item(row_num, 0) = Me.Language("Sys_Foggers_Struct.Foog_Hum_Hyst")
            ' The band is written as stored, with no view conversion.
            .Item(row_num, 1) = m_objSys_STDFoggers.m_floatBand
            .Item(row_num, 2) = "Sys_Foggers_Struct.Foog_Hum_Hyst"
            .Item(row_num, 3) = increase(row_num)
        End With
    End Sub
    Protected Overridable Sub UpdateVSpeedSetInGridForSTD(ByRef dg_table As datagridTable, ByRef row_num As Integer, _
                                            ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            .AddRow()

            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Me.Language("Sys_Param_V_Speed_Header").ToString.ToUpper
            .Item(increase(row_num), 1) = ""

            .AddRow()
            .Item(row_num, 0) = Me.Language("Sys_SpeedFan_struct.MV_Off")
            ' MV_Off goes through DiffToView and its row is added to Decimal_rows, while MV_Day
            ' below is written as stored.
            .Item(row_num, 1) = DiffToView(m_objSys_STDVar_Speed.m_objSetVarSpeedFan.MV_Off)
            .Item(row_num, 2) = "Sys_SpeedFan_struct.MV_Off"
            Decimal_rows.Insert(increase(Decimal_row_index), CObj(row_num))
            .Item(row_num, 3) = increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Me.Language("Sys_SpeedFan_struct.MV_Day")
            .Item(row_num, 1) = m_objSys_STDVar_Speed.m_objSetVarSpeedFan.MV_Day
            .Item(row_num, 2) = "Sys_SpeedFan_struct.MV_Day"
            .Item(row_num, 3) = increase(row_num)
        End With
    End Sub
#End Region

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Memory versions 0 to 7 never reach the pig routine, so pig controllers with such a
        ' version go to the precision or standard routine by vent mode alone.
        Select Case m_intMemoryVersion
            Case 0 To 7
                If (m_enumVentMode = VentMode.Precision) Then
                    UpdateStructPrecision(dg_table, dg_display)
                Else
                    UpdateStructStandard(dg_table, dg_display)
                
                End If
 
            Case Else
                Select Case m_enumPlatinumType
                    Case ControllerType.Pigs200, ControllerType.Pigs500PP
                        UpdateStructPigs(dg_table, dg_display)
                    Case Else
                        If (m_enumVentMode = VentMode.Precision) Then
                            ' With memory version 9, a Breeder in precision mode uses
                            ' UpdateStructPrecisionBreeder, while the same Breeder at version 5
                            ' takes the plain precision routine.
                            If (m_enumPlatinumType = ControllerType.Breeder Or m_enumPlatinumType = ControllerType.HTS2fans) Then
                                UpdateStructPrecisionBreeder(dg_table, dg_display)
                            Else
                                UpdateStructPrecision(dg_table, dg_display)
                            End If
                        Else
                            UpdateStructStandard(dg_table, dg_display)
                        End If
                End Select
        End Select
    End Sub
   
End Class
