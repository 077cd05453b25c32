' Handles a six-row fail-save selection table. Each row pairs a fixed alarm label with a checkbox,
' and the Active array of Fail_Save_struct holds one byte per row: 1 when ticked and 0 otherwise.
' ConvertDataFromStructureToDataTable copies Active into the grid, UpdateStruct reads the ticks
' back, and CopyData moves the six bytes between Active and conv_buf starting at offset 1. Each of
' these steps only acts when Table_Version is 1; for any other version nothing is filled, read or
' copied.
Imports DalnoMex

Structure Fail_Save_struct
  ''' <summary>
  ''' VBFixedArray(5) and ReDim Active(5) both give indices 0 to 5, six elements, one per grid row;
  ''' Initialize must run before Active is used, as the constructor does.
  ''' </summary>
  <VBFixedArray(5)> Public Active() As Byte
  Public Sub Initialize()
    ReDim Active(5)
  End Sub
End Structure

Public Class FailSave
  Inherits SolnoLio.cTable

#Region " Fields "
  Private fail_save As Fail_Save_struct
#End Region

#Region " Methods "
  Public Sub New()
    m_intTableCommandID = 145
    m_strTableName = "TableName_FailSave"
    enable_send_to = True
    _ShowColumnsHeader = True
    fail_save.Initialize()
  End Sub

  Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
    If Table_Version = 1 Then
      CopyDataVer1(data_direction)
    End If
  End Sub

  Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
    Dim i, offset As Integer
    offset = 1
    With fail_save
      For i = 0 To .Active.Length - 1
        ' The same offset variable, starting at 1, is handed to each of the six calls, in the
        ' order Active(0) to Active(5).
        Utilities.ElementConverterA(conv_buf, .Active(i), data_direction, offset)
      Next
    End With
  End Sub

  Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
    If Table_Version = 1 Then
      Return DisplayDataGridVer1(dg_display)
    Else
    End If
  End Function

  Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
    ' The grid is hidden while its columns are reconfigured and shown again at the end.
    dg_display.TheDataGrid.Visible = False
    dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
    dg_display.ColumnPresentation(1) = New DataGridViewCheckBoxCell

    dg_display.TheDataGrid.Columns(0).ReadOnly = True

    dg_display.TheDataGrid.Columns(0).HeaderText = Language("AlarmType").ToString
    dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Select").ToString
    dg_display.TheDataGrid.Visible = True
    Return True
  End Function

  Public Overrides Sub SetRowsAndColsNum()
    If Table_Version = 1 Then
      m_intTableTotalColumns = 2
      m_intTableTotalRows = 6
    End If
  End Sub

  Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
    If Table_Version = 1 Then
      UpdateDataGridVer1(dg_table)
    Else
    End If
  End Sub

  Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
    dg_table(0, 0) = Language("PP_HighTemperature")
    ' Row i is labelled here and, below, shows Active(i) in column 1, so the label order must
    ' match the Active order.
    dg_table(1, 0) = Language("PP_LowTemperature")
    dg_table(2, 0) = Language("PP_LowStaticPressure")
    dg_table(3, 0) = Language("PP_HighStaticPressure")
    dg_table(4, 0) = Language("PP_AllHouseSensorsFail")
    dg_table(5, 0) = Language("PP_Aux")

    Dim i As Integer
    With fail_save
      For i = 0 To .Active.Length - 1
        dg_table.AddData(.Active(i), i, 1)
      Next
    End With
  End Sub

  Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    If Table_Version = 1 Then
      UpdateStructVer1(dg_table, dg_display)
    Else
    End If
  End Sub

  Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
    Dim i As Integer
    With fail_save
      For i = 0 To .Active.Length - 1
        ' Each flag is cleared first, so only a cell whose text differs from "False" sets it; for
        ' example, "True" gives 1 and "False" gives 0.
        .Active(i) = 0
        If dg_table.Item(i, 1) <> "False" Then
          .Active(i) = 1
        End If
      Next
    End With
  End Sub

  Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
  End Sub
#End Region

End Class
