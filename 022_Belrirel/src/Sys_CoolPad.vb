' Maps a five-value cooling-pad settings structure between the shared conversion buffer and a
' two-column grid of labels and values, for table version 1 only. Data flows from the buffer into
' the structure through CopyData, then into the grid through ConvertDataFromStructureToDataTable.
' After editing, it flows back from the grid into the structure through UpdateStruct, then out
' through CopyData. Every override checks Table_Version and does nothing for any other version.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex.Utilities

Partial Public Class Sys_CoolPad
    Inherits cTable
    ''' <summary>
    ''' Holds the values in their stored form; the grid methods convert some of them for display and
    ''' back.
    ''' </summary>
    Private cool_pad As Sys_CoolPad_Struct

    Public Sub New()

        m_intTableCommandID = 106
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Fields pass through conv_buf in this fixed order, which is not the grid's row order: flush
    ''' duration is first here, while temperature hysteresis is row 0 in the grid. Reordering these
    ''' calls changes which value each field receives.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim size As Int32 = 1

        ElementConverter(conv_buf, cool_pad.Cool_Flush_Duration, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, cool_pad.Cool_Min_Level, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, cool_pad.Cool_Flush_Time, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, cool_pad.Cool_Temp_Hyst, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, cool_pad.Cool_Hum_Hyst, data_direction, size, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Table_Version = 1 Then
            ' When the version does not match, nothing is assigned, so the function returns the
            ' Boolean default False.
            PrepareGridForDisplay = DisplayDataGridVer1(dg_display)
        Else

        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        'Set Format
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0.0}"
        ' Row 2, the flush time shown through FromNumToTime, is given no format here.
        dg_display.CellFormat(3, 1) = "{0:0}"
        dg_display.CellFormat(4, 1) = "{0:0}"

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 1 Then
            m_intTableTotalRows = 5
            m_intTableTotalColumns = 2
        Else

        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

        UpdateHelpArray(dg_table)

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Int32
        Dim rw_num As Int32

        'First colum
        rw_num = m_intTableTotalRows - 1
        For i = 0 To rw_num
            ' Because & binds looser than +, i + 61 is added first, so rows 0 to 4 get the keys
            ' PPE_Set_Point61 through PPE_Set_Point65.
            dg_table(i, 0) = Language("PPE_Set_Point" & i + 61)
        Next

        ' Rows 0 and 2 are converted for display and converted back by DiffToTransmit and
        ' FromTimeToNum in UpdateStructVer1, so the two methods must keep the same row-to-field
        ' mapping.
        dg_table.AddData(DiffToView(cool_pad.Cool_Temp_Hyst), 0, 1)
        dg_table.AddData(cool_pad.Cool_Hum_Hyst, 1, 1)
        dg_table.AddData(FromNumToTime(cool_pad.Cool_Flush_Time), 2, 1)
        dg_table.AddData(cool_pad.Cool_Flush_Duration, 3, 1)
        dg_table.AddData(cool_pad.Cool_Min_Level, 4, 1)

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        cool_pad.Cool_Temp_Hyst = DiffToTransmit(dg_table.Data(0, 1))
        cool_pad.Cool_Hum_Hyst = dg_table.Data(1, 1)
        cool_pad.Cool_Flush_Time = FromTimeToNum(dg_table.Data(2, 1))
        cool_pad.Cool_Flush_Duration = dg_table.Data(3, 1)
        cool_pad.Cool_Min_Level = dg_table.Data(4, 1)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Int32, col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

End Class
