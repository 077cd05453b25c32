' Builds a one-row, two-column table (command 3) whose value cell is a combo box of three
' alarm-reset options, and turns the chosen option into one byte for the controller.
' SetRowsAndColsNum sizes the table and ConvertDataFromStructureToDataTable fills in the label and
' the default option. PrepareGridForDisplay then makes the value cell a combo, UpdateStruct reads
' the choice into alarm_reset, and CopyData puts it in the send buffer. Only table version 0 is
' handled.
Imports DalnoMex

Public Class AlarmReset

    Inherits cPlatinumProTable
    ''' <summary>
    ''' Holds the value picked in display cell (0,1) until CopyData writes it to conv_buf(1).
    ''' </summary>
    Private alarm_reset As Byte

    Public Sub New()
        m_intTableCommandID = 3
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' Nothing is read from the controller here: the buffer is resized to the table size, the
    ''' controller ID is kept and True is returned.
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean

        ReDim conv_buf(m_intTotalTableDataSize)
        m_intControllerID = Primery

        Return True
    End Function
    Public Overloads Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If data_direction = DataDirection.ToConveyer Then

            ' Only the send direction fills the buffer; the other direction leaves alarm_reset
            ' unchanged.
            conv_buf(1) = alarm_reset
        Else

        End If
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version = 0 Then
            Return DisplayDataGridVer0(dg_display)
        Else
            Return False

        End If
    End Function


    Private Function DisplayDataGridVer0(ByRef dg_display As datagridDisplay) As Boolean 'setting the datagrid
        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True   ' column one is always read only


            dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell

            dg_display.ComboCellList(0, 1) = Language("PP_Reset_Alarm0")
            dg_display.ComboCellList(0, 1) = Language("PP_Reset_Alarm1")
            dg_display.ComboCellList(0, 1) = Language("PP_Reset_Alarm2")

            DisplayDataGridVer0 = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "AlarmReset::DisplayDataGridVer0")
            Return False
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
            ' The value cell starts on the first reset option.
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

    Private Sub UpdateStructVer0(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Try
            ' The display cell value converts implicitly to Byte; if the conversion fails, a
            ' message box shows the error and alarm_reset keeps its old value.
            alarm_reset = dg_display(0, 1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "AlarmReset::UpdateStructVer0")
        End Try
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

End Class
