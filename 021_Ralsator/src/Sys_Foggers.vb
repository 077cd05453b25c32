' The four fogger values are stored in the buffer as lowest level, highest level, temperature
' hysteresis, humidity hysteresis, but the grid shows them with the temperature hysteresis first,
' so CopyData and the two grid mappings must be changed together. Only the temperature hysteresis
' goes through DiffToView on the way to the grid and DiffToTransmit on the way back, so the grid
' holds the user's unit and the struct the transmitted one. ValueValidation restores a refused
' entry from help_array, which UpdateHelpArray fills when the grid is built.
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Fogger set points, sent with command 107: temperature and humidity hysteresis and the lowest
''' and highest ventilation level the foggers work at, as Sys_Foggers_Struct lays them out. Only
''' table version 4 is handled.
''' </summary>
Public Class Sys_Foggers
    Inherits cTable

    Dim foggers As Sys_Foggers_Struct

    Public Sub New()
        m_intTableCommandID = 107
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 4
                CopyDataVer4(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer4(ByVal data_direction As DalnoMex.DataDirection)
        Dim converters_count As Integer = 1

        ' Buffer order, not grid order; see the row mapping in
        ' ConvertDataFromStructureToDataTable.
        ElementConverterA(conv_buf, foggers.FoggMinLevel, data_direction, converters_count)
        ElementConverterA(conv_buf, foggers.FoggMaxLevel, data_direction, converters_count)
        ElementConverterA(conv_buf, foggers.Foog_Temp_Hyst, data_direction, converters_count)
        ElementConverterA(conv_buf, foggers.Foog_Hum_Hyst, data_direction, converters_count)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 4
                dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
                dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(0).ReadOnly = True
                ' Only the two hysteresis rows get one decimal; the level rows get no format here.
                dg_display.CellFormat(0, 1) = "{0:0.0}"
                dg_display.CellFormat(1, 1) = "{0:0.0}"
                Return True
        End Select
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 4
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 4
        End Select
    End Sub

    ''' <summary>
    ''' Rows are the temperature hysteresis (in the user's unit), the humidity hysteresis, and the
    ''' lowest and highest level; labels PP_Set_Points56 to 59.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 4
                Dim i As Integer
                For i = 0 To m_intTableTotalRows - 1
                    dg_table.AddData(Language("PP_Set_Points" & (i + 56)), i, 0)
                Next
                dg_table(0, 1) = DiffToView(foggers.Foog_Temp_Hyst)
                dg_table(1, 1) = foggers.Foog_Hum_Hyst
                dg_table(2, 1) = foggers.FoggMinLevel
                dg_table(3, 1) = foggers.FoggMaxLevel
                ' Snapshot of the shown values used by ValueValidation to undo refused entries.
                UpdateHelpArray(dg_table)
        End Select
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 4
                foggers.Foog_Temp_Hyst = DiffToTransmit(dg_table(0, 1))
                ' The humidity hysteresis is stored as shown, with no unit conversion.
                foggers.Foog_Hum_Hyst = dg_table(1, 1)
                foggers.FoggMinLevel = dg_table(2, 1)
                foggers.FoggMaxLevel = dg_table(3, 1)
        End Select
    End Sub

    ''' <summary>
    ''' Temperature hysteresis 0.2 to 10 degrees, humidity hysteresis 1 to 10, levels 1 to 30 with
    ''' the highest not below the lowest: a lowest level raised above it lifts it along.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version <> 4 Then Exit Sub
        ' These defaults are the limits of rows 2 and 3; row 1 keeps the minimum of 1 and only
        ' lowers the maximum.
        Dim min As Object = 1
        Dim max As Object = 30
        Dim objData As Object = dg_table(row_num, col_num)

        If objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Unlike an out-of-range entry, a cell refused by CheckMinus or IsNumeric is restored
        ' without a message.
        If CheckMinus(objData) = False Or IsNumeric(objData) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            Case 0
                ' The limits are converted to the user's unit so that they compare with the value
                ' shown in the grid.
                min = DiffToView(0.2F)
                max = DiffToView(10)
            Case 1
                max = 10
            Case 3
                ' The highest level's minimum is the current lowest level: with 12 in row 2,
                ' entering 10 in row 3 is refused and the message gives 12 to 30.
                min = dg_table(2, col_num)
        End Select

        If CheckMinMaxValue(objData, min, max) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' The accepted value is saved first, so the lift below starts from the new lowest level.
        help_array(row_num, col_num) = objData
        ' Val compares the values as numbers: raising row 2 to 20 while row 3 holds 15 sets row 3
        ' and its help_array entry to 20.
        If row_num = 2 And Val(objData) > Val(dg_table(3, col_num)) Then
            dg_table(3, col_num) = objData
            help_array(3, col_num) = objData
        End If
    End Sub

End Class
