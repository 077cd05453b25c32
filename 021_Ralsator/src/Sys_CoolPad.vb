' Cool-pad settings table (command 106), shown as a two-column list of label and value with no
' header row. Only table versions 4 and 5 are handled: both copy the same five fields from buffer
' element 1, and version 5 adds the pad difference after them. The vent mode decides the rows: in
' Position mode a minimum-level row is added last. The display converts the temperature hysteresis
' and pad difference with DiffToView and the flush time to a time string. UpdateStruct reads the
' same fixed rows back through DiffToTransmit and FromTimeToNum, so the row order in the display
' and update routines must match. At any other version nothing is copied, built or updated.
Partial Public Class Sys_CoolPad
    Inherits SolnoLio.cPlatinumTable
    Public m_structCoolPad As Sys_CoolPad_Struct
    Public Sub New()
        MyBase.new()
        Me.m_intTableCommandID = 106
        Me._ShowColumnsHeader = False
        Me.m_strTableName = ""
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If Table_Version = 4 Then
            CopyDataVer4(data_direction)
        ElseIf Table_Version = 5 Then
            CopyDataVer5(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer4(ByVal data_direction As DalnoMex.DataDirection)
        ' length starts at element 1 and is shared by every call. The buffer order is therefore
        ' duration, minimum level, flush time, temperature hysteresis, then humidity hysteresis,
        ' which is not the grid's row order.
        Dim length As Integer = 1

        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCoolPad.Cool_Flush_Duration, data_direction, length)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCoolPad.Cool_Min_Level, data_direction, length)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCoolPad.Cool_Flush_Time, data_direction, length)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCoolPad.Cool_Temp_Hyst, data_direction, length)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCoolPad.Cool_Hum_Hyst, data_direction, length)

    End Sub

    Private Sub CopyDataVer5(ByVal data_direction As DalnoMex.DataDirection)
        Dim length As Integer = 1

        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCoolPad.Cool_Flush_Duration, data_direction, length)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCoolPad.Cool_Min_Level, data_direction, length)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCoolPad.Cool_Flush_Time, data_direction, length)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCoolPad.Cool_Temp_Hyst, data_direction, length)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCoolPad.Cool_Hum_Hyst, data_direction, length)
        ' The pad difference follows the version 4 fields, so the first five keep the same places
        ' in both versions.
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCoolPad.Cool_PadDiff, data_direction, length)

    End Sub
    ''' <summary>
    ''' Any other version returns False, the Boolean default.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 4 Then
            Return DisplayDataGridVer4(dg_display)
        ElseIf Table_Version = 5 Then
            Return DisplayDataGridVer5(dg_display)
        End If

    End Function
    Private Function DisplayDataGridVer4(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Rows 0 and 1, the two hysteresis values, show one decimal.
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0.0}"
        Return True
    End Function
    Private Function DisplayDataGridVer5(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0.0}"
        ' Row 3 (flush duration) shows whole numbers and row 4 (pad difference) one decimal. Row
        ' 2, the flush time, already arrives as a time string and gets no format.
        dg_display.CellFormat(3, 1) = "{0:0}"
        dg_display.CellFormat(4, 1) = "{0:0.0}"


        ' Row 5 is the minimum level and exists only in Position mode.
        dg_display.CellFormat(5, 1) = "{0:0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 4 Then
            ' Position mode adds the minimum-level row: version 4 has 5 rows instead of 4, and
            ' version 5 has 6 instead of 5.
            If m_enumVentMode = DalnoMex.VentMode.Position Then
                m_intTableTotalRows = 5
            Else
                m_intTableTotalRows = 4
            End If
            m_intTableTotalColumns = 2
        ElseIf Table_Version = 5 Then
            If m_enumVentMode = DalnoMex.VentMode.Position Then
                m_intTableTotalRows = 6
            Else
                m_intTableTotalRows = 5
            End If
            m_intTableTotalColumns = 2
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 4 Then
            UpdateDataGridVer4(dg_table)
        ElseIf Table_Version = 5 Then
            UpdateDataGridVer5(dg_table)
        End If
        UpdateHelpArray(dg_table)
    End Sub
    Private Sub UpdateDataGridVer4(ByRef dg_table As DalnoMex.datagridTable)
        dg_table(0, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
        dg_table(1, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
        dg_table(2, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
        dg_table(3, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")
        ' The minimum level is the last row and appears only in Position mode; otherwise row 4
        ' does not exist.
        If m_enumVentMode = DalnoMex.VentMode.Position Then
            dg_table(4, 0) = Language("Sys_CoolPad_Struct.Cool_Min_Level")
        End If
        ' The temperature hysteresis passes through DiffToView, while the humidity hysteresis is
        ' shown as stored; UpdateStructVer4 reverses the first with DiffToTransmit.
        dg_table.AddData(DiffToView(m_structCoolPad.Cool_Temp_Hyst), 0, 1)
        dg_table.AddData(m_structCoolPad.Cool_Hum_Hyst, 1, 1)
        ' The stored number is shown as a time string by FromNumToTime and turned back by
        ' FromTimeToNum when saved.
        dg_table.AddData(DalnoMex.Utilities.FromNumToTime(m_structCoolPad.Cool_Flush_Time), 2, 1)
        dg_table.AddData(m_structCoolPad.Cool_Flush_Duration, 3, 1)
        If m_enumVentMode = DalnoMex.VentMode.Position Then
            dg_table.AddData(m_structCoolPad.Cool_Min_Level, 4, 1)
        End If

        UpdateHelpArray(dg_table)
    End Sub

    Private Sub UpdateDataGridVer5(ByRef dg_table As DalnoMex.datagridTable)
        dg_table(0, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
        dg_table(1, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
        dg_table(2, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
        dg_table(3, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")
        dg_table(4, 0) = Language("Sys_CoolPad_Struct.Cool_PadDiff")
        If m_enumVentMode = DalnoMex.VentMode.Position Then
            dg_table(5, 0) = Language("Sys_CoolPad_Struct.Cool_Min_Level")
        End If
        dg_table.AddData(DiffToView(m_structCoolPad.Cool_Temp_Hyst), 0, 1)
        dg_table.AddData(m_structCoolPad.Cool_Hum_Hyst, 1, 1)
        dg_table.AddData(DalnoMex.Utilities.FromNumToTime(m_structCoolPad.Cool_Flush_Time), 2, 1)
        dg_table.AddData(m_structCoolPad.Cool_Flush_Duration, 3, 1)
        ' In version 5 the pad difference takes row 4, which pushes the minimum level to row 5.
        dg_table.AddData(DiffToView(m_structCoolPad.Cool_PadDiff), 4, 1)
        If m_enumVentMode = DalnoMex.VentMode.Position Then
            dg_table.AddData(m_structCoolPad.Cool_Min_Level, 5, 1)
        End If
        UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 4 Then
            UpdateStructVer4(dg_table, dg_display)
        ElseIf Table_Version = 5 Then
            UpdateStructVer5(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStructVer4(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' Rows are read by fixed index, so they must match the rows UpdateDataGridVer4 fills.
        m_structCoolPad.Cool_Temp_Hyst = DiffToTransmit(CType(dg_table(0, 1), Single))

        m_structCoolPad.Cool_Hum_Hyst = CType(dg_table(1, 1), Single)
        m_structCoolPad.Cool_Flush_Time = DalnoMex.Utilities.FromTimeToNum(CType(dg_table(2, 1), String))
        m_structCoolPad.Cool_Flush_Duration = CType(dg_table(3, 1), Byte)
        ' Outside Position mode the minimum level keeps the value last copied from the buffer, and
        ' CopyData still copies it with the other fields.
        If m_enumVentMode = DalnoMex.VentMode.Position Then
            m_structCoolPad.Cool_Min_Level = CType(dg_table(4, 1), Byte)
        End If
    End Sub
    Private Sub UpdateStructVer5(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        m_structCoolPad.Cool_Temp_Hyst = DiffToTransmit(CType(dg_table(0, 1), Single))

        m_structCoolPad.Cool_Hum_Hyst = CType(dg_table(1, 1), Single)
        m_structCoolPad.Cool_Flush_Time = DalnoMex.Utilities.FromTimeToNum(CType(dg_table(2, 1), String))
        m_structCoolPad.Cool_Flush_Duration = CType(dg_table(3, 1), Byte)
        m_structCoolPad.Cool_PadDiff = DiffToTransmit(CType(dg_table(4, 1), Single))
        If m_enumVentMode = DalnoMex.VentMode.Position Then
            m_structCoolPad.Cool_Min_Level = CType(dg_table(5, 1), Byte)
        End If
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ' Any version from 4 on uses the version 4 rules, which test Table_Version for the one row
        ' that differs.
        If Table_Version >= 4 Then
            ValueValidationVer4(row_num, col_num, dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Nothing names the limits of these set points, so each row takes what its field's type holds:
    ''' the hysteresis (and, from version 5, the pad difference) any number, the flush time a time
    ''' of day, the flush duration and minimum level a byte.
    ''' </summary>
    Private Sub ValueValidationVer4(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If row_num = 2 Then
            CheckTypedCell(dg_table, help_array, Language("PP_Message5"), row_num, col_num, Nothing, Nothing, True)
        ElseIf row_num = 3 Or (row_num = 4 And Table_Version = 4) Or row_num = 5 Then
            CheckTypedCell(dg_table, help_array, Language("PP_Message5"), row_num, col_num, 0, Byte.MaxValue)
        Else
            ' Rows 0 and 1, the two hysteresis values, and row 4 in version 5 accept any Single.
            CheckTypedCell(dg_table, help_array, Language("PP_Message5"), row_num, col_num, Single.MinValue, Single.MaxValue)
        End If
    End Sub

End Class
