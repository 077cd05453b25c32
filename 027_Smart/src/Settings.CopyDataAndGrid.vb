' Moves floor heat, curtain, natural, inlet, timer and light fields of m_structSettings through
' conv_buf, and builds and formats the settings grid. Every Copy method hands the same ByRef index
' and m_enumDataDirection to each ElementConverterA call, so a change to index made by one call is
' seen by the next, and a caller's index carries across methods.
' ConvertDataFromStructureToDataTable adds row groups in a fixed order and takes the row counter
' as the table's total before UpdateHelpArray runs. PrepareGridForDisplay then styles the grid
' using combo_rows, header_rows_list and Decimal_rows.
Imports DalnoMex
Imports System.ComponentModel


Partial Public Class Settings
  Inherits cSmartTable


  ''' <summary>
  ''' Three fields in a fixed order; reordering these calls changes which conv_buf position each
  ''' field is paired with.
  ''' </summary>
  Public Sub CopyFloorHeatData(ByRef index As Integer)
    ElementConverterA(conv_buf, m_structSettings.FloorHeatSetting.Temp_On, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.FloorHeatSetting.Temp_Off, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.FloorHeatSetting.Sensor, m_enumDataDirection, index)

  End Sub

  ''' <summary>
  ''' Runs for curtain entries 0 and 1. Each entry handles 26 fields (12 settings, seven
  ''' Min_Vent_Pos values, seven fan positions), so 52 fields in all, with entry 0's block wholly
  ''' before entry 1's.
  ''' </summary>
  Public Sub CopyCurtainData(ByRef index As Integer)
    For k = 0 To 1
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).OpenDiff, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).CloseDiff, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).CloseWindSpeed, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).delay, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).MinOpen, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).MaxOpen, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Step_Size, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).ActiveFans, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).WindDirFrom, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).WindDirTo, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).MinOpenWindSpeedIn, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).MinOpenWindSpeedOut, m_enumDataDirection, index)

      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos1, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos2, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos3, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos4, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos5, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos6, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos7, m_enumDataDirection, index)
      ' Only elements 0 through 6 of Min_Vent_Pos_ForFan are handled, after the seven numbered
      ' Min_Vent_Pos fields.
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos_ForFan(0), m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos_ForFan(1), m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos_ForFan(2), m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos_ForFan(3), m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos_ForFan(4), m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos_ForFan(5), m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.CurtainSetting(k).Min_Vent_Pos_ForFan(6), m_enumDataDirection, index)
     Next
   End Sub


  ''' <summary>
  ''' Eleven fields: seven temperature and wind values, then the four day and time window values.
  ''' </summary>
  Public Sub CopyNaturalData(ByRef index As Integer)
    ElementConverterA(conv_buf, m_structSettings.NaturalSeeting.TemperatureBand, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.NaturalSeeting.LoTemperatureDiff, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.NaturalSeeting.HiTemperatureDiff, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.NaturalSeeting.LoOutTemperatureDiff, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.NaturalSeeting.HiOutTemperatureDiff, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.NaturalSeeting.MaxWindSpeedEnter, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.NaturalSeeting.ExitWindSpeed, m_enumDataDirection, index)

    ElementConverterA(conv_buf, m_structSettings.NaturalSeeting.FromDay, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.NaturalSeeting.ToDay, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.NaturalSeeting.FromTime, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.NaturalSeeting.ToTime, m_enumDataDirection, index)
  End Sub

  ''' <summary>
  ''' Five inlet fields, in the order voltage range, opening range, then Fan2_Pos.
  ''' </summary>
  Public Sub CopyInletData(ByRef index As Integer)
    ElementConverterA(conv_buf, m_structSettings.InletSetting.Volt_Min, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.InletSetting.Volt_Max, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.InletSetting.Min_Open, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.InletSetting.Max_Open, m_enumDataDirection, index)
    ElementConverterA(conv_buf, m_structSettings.InletSetting.Fan2_Pos, m_enumDataDirection, index)
  End Sub

  ''' <summary>
  ''' Three timer entries of four fields each, 12 fields in all, entry by entry.
  ''' </summary>
  Public Sub CopyTimerData(ByRef index As Integer)
    For k = 0 To 2
      ElementConverterA(conv_buf, m_structSettings.TimerSetting(k).FromTime, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.TimerSetting(k).ToTime, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.TimerSetting(k).TimeOn, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.TimerSetting(k).TimeOff, m_enumDataDirection, index)
    Next
  End Sub
  ''' <summary>
  ''' Five light entries of four fields each, 20 fields in all, entry by entry.
  ''' </summary>
  Public Sub CopyLightData(ByRef index As Integer)
    For k = 0 To 4
      ElementConverterA(conv_buf, m_structSettings.LightSetting(k).FromTime, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.LightSetting(k).ToTime, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.LightSetting(k).LightOn, m_enumDataDirection, index)
      ElementConverterA(conv_buf, m_structSettings.LightSetting(k).LightOff, m_enumDataDirection, index)
    Next
  End Sub

  ''' <summary>
  ''' Always returns True. Column 0 holds read-only labels and column 1 the values; the cell, header
  ''' and format changes below all target those two columns.
  ''' </summary>
  Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
    Dim cbx_col As DataGridViewComboBoxCell
    Dim combo As combo_def

    dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
    dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
    dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True

    ' Matches SetRowsAndColsNum: with five columns, indices 2, 3 and 4 are hidden, leaving the two
    ' displayed ones.
    For col As Integer = 2 To dg_display.TheDataGrid.Columns.Count - 1
      dg_display.TheDataGrid.Columns.Item(col).Visible = False
    Next


    ' First pass turns column 1 of each combo row into a combo cell; the lists are filled only in
    ' the second pass, after every combo cell exists.
    For r As Integer = 0 To combo_rows.Count - 1
      combo = CType(combo_rows(r), combo_def)

      dg_display.CellPresentation(combo.grid_row, 1) = New DataGridViewComboBoxCell
    Next

    For r As Integer = 0 To combo_rows.Count - 1
      combo = CType(combo_rows(r), combo_def)


      ' The bound is inclusive, so nof_combo_rows of 3 feeds entries 0 to 3, four items, from
      ' m_listStrSensor3Combo for every combo row.
      For l As Integer = 0 To combo.nof_combo_rows
        dg_display.ComboCellList(combo.grid_row, 1) = m_listStrSensor3Combo(l)

      Next
    Next
    ' Each listed row is marked as a header through column 0, the label column.
    For i As Integer = 0 To header_rows_list.Count - 1
      dg_display.SetRowAsHeader(header_rows_list(i), 0)
    Next

    For i As Integer = 0 To Decimal_rows.Count - 1
      ' One decimal place, so a value of 12.34 shows as 12.3.
      dg_display.CellFormat(CInt(Decimal_rows(i)), 1) = "{0:0.0}"
    Next
    Return True


  End Function
  ''' <summary>
  ''' Five columns exist in the table, but only the first two are meant to be visible.
  ''' </summary>
  Public Overrides Sub SetRowsAndColsNum()
    m_intTableTotalColumns = 5
    m_intNumberOFColumnsToDisplay = 2

  End Sub


  Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

    Dim i As Integer
    Dim j As Integer
    Dim k As Integer
    Dim n As Integer

    i = 0
    j = 0
    k = 0
    n = 0

    ' Row groups are appended in this order, so it fixes the order of rows in the grid.
    AddAnalogOutputsSettings(dg_table)

    AddDevicesSetting(dg_table)

    
    AddInletSettingRows(dg_table)

   
    AddNaturalSetting(dg_table)


    ' m_intRowIndex is read only after all four groups are added, so the total counts every row
    ' they produced; UpdateHelpArray runs after that total is set.
    m_intTableTotalRows = m_intRowIndex
    MyBase.UpdateHelpArray(dg_table)

  End Sub

  Private Sub AddAnalogOutputsSettings(ByRef dg_table As DalnoMex.datagridTable)

    ' Variable heat rows come first in every case.
    AddVarHeatSettingRows(dg_table)
    ' Version 1 tables always use the plain triac and variable fan rows; other versions use them
    ' only for types outside ventilation, evaporative cooling and economizer.
    Select Case Table_Version
      Case 1
        AddTriacSettingRows(dg_table)
        AddVarFanSettingRows(dg_table)

      Case Else
        Select Case m_enumSmartType
          Case SmartType.VENTILATION, SmartType.EVAPORATIVE_COOLING, SmartType.ECONOMIZER
            ' Sets the rows per cycle and curve: vent band gives 1; otherwise Curve_1 gives 1,
            ' Curve_2 gives 2, Curve_3 gives 4. Any other curve leaves the value unchanged.
            Select Case m_enumVarFanBy
              Case VAR_FAN_BY.BY_VENT_BAND
                NUM_OF_ROW_FOR_CYCLE_AND_CURVE = 1

              Case Else
                Select Case m_enumSmartCurve
                  Case enumSmartCurve.Curve_1
                    NUM_OF_ROW_FOR_CYCLE_AND_CURVE = 1
                  Case enumSmartCurve.Curve_2
                    NUM_OF_ROW_FOR_CYCLE_AND_CURVE = 2
                  Case enumSmartCurve.Curve_3
                    NUM_OF_ROW_FOR_CYCLE_AND_CURVE = 4
                End Select

            End Select
            AddTriacSettingRowsBySpeed(dg_table)

            AddVarFanSettingRowsBySpeed(dg_table)
            ' Second variable fan rows are added only when both hold: minor version 6 or later and
            ' not triac. A minor version of 5, or a triac, skips them.
            If ControllerVersionMinor >= 6 And Not m_boolIsTriac Then
              AddVarFan2SettingRowsBySpeed(dg_table)

            End If
          Case Else
            AddTriacSettingRows(dg_table)
            AddVarFanSettingRows(dg_table)
        End Select

    End Select
    
  End Sub


End Class
