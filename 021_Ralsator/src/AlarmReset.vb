' Handles a single-row alarm reset table. The grid shows a fixed label and a combo cell with three
' reset choices. UpdateStruct reads the chosen cell into alarm_reset, and CopyData with
' UserToTable writes that byte into conv_buf(1). Grid building and struct updates only happen when
' Table_Version is 0, and nothing is ever read from the buffer back into alarm_reset.
Imports DalnoMex.Utilities
Imports SolnoLio.cTable
Imports DalnoMex

Public Class AlarmReset
  Inherits cTable
  Private alarm_reset As Byte

  Public Sub New()
    m_intTableCommandID = 3
    _ShowColumnsHeader = False
    enable_send_to = True
  End Sub

  Public Overrides Function ReadData(Primary As Byte, offset As UInt16) As Boolean
    ' ReDim takes an upper bound, so the buffer gets m_intTotalTableDataSize + 1 bytes, all zero;
    ' index 1, which CopyData writes, must fall within it.
    ReDim conv_buf(m_intTotalTableDataSize)
    Return True
  End Function

  Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
    If data_direction = DalnoMex.DataDirection.UserToTable Then
      conv_buf(1) = alarm_reset
    Else
    End If
  End Sub

  Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

    ' Any other version falls through and returns the default False.
    If Table_Version = 0 Then
      Return DisplayDataGridVer0(dg_display)
    Else
    End If
  End Function

  Private Function DisplayDataGridVer0(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
    Try
      dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
      dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

      dg_display.TheDataGrid.Columns(0).ReadOnly = True

      dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
      dg_display.ComboCellList(0, 1) = Language("PP_Reset_Alarm0")
      dg_display.ComboCellList(0, 1) = Language("PP_Reset_Alarm1")
      dg_display.ComboCellList(0, 1) = Language("PP_Reset_Alarm2")

      Return True
    Catch ex As Exception
      MessageBox.Show(ex.Message, "AlarmReset::DisplayDataGridVer0")
    End Try
  End Function

  Public Overrides Sub SetRowsAndColsNum()

    m_intTableTotalColumns = 2
    m_intTableTotalRows = 1
  End Sub

  Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
    If Table_Version = 0 Then
      UpdateDataGridVer0(dg_table)
    End If
  End Sub

  Private Sub UpdateDataGridVer0(ByRef dg_table As datagridTable)
    Try
      dg_table.AddData(Language("PP_Alarm_Reset"), 0, 0)
      ' The choice cell always starts at the first option, whatever alarm_reset currently holds.
      dg_table.AddData(Language("PP_Reset_Alarm0"), 0, 1)
    Catch ex As Exception
      MessageBox.Show(ex.Message, "AlarmReset::UpdateDataGridVer0")
    End Try
  End Sub

  Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    If Table_Version = 0 Then
      UpdateStructVer0(dg_table, dg_display)
    End If
  End Sub

  Private Sub UpdateStructVer0(ByVal dg_table As datagridTable, dg_display As datagridDisplay)
    Try
      ' The cell value is converted implicitly to Byte; if that fails, the message box below is
      ' shown and alarm_reset keeps its previous value.
      alarm_reset = dg_display.Item(0, 1)

    Catch ex As Exception
      MessageBox.Show(ex.Message, "AlarmReset::UpdateStructVer0")
    End Try
  End Sub

  Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
  End Sub
End Class
