' Defines the foggers settings table in two layouts, chosen by Table_Version: four rows in the
' first and six in the second. Each public override passes control to its version-specific
' routine. Version 1 uses m_structFoggers and version 2 uses m_structFoggers_New, so only the
' struct that matches the active version carries data. CopyData moves that struct to or from the
' buffer, ConvertDataFromStructureToDataTable fills the grid and seeds help_array, and
' ValueValidation checks each edit. UpdateStruct copies the grid back. For a Table_Version other
' than 1 or 2, these routines do nothing and the row count is not set.
Imports DalnoMex
Imports System.Windows.Forms
Public Class Sys_Foggers
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Used only when Table_Version is 1.
    ''' </summary>
    Public m_structFoggers As Sys_Foggers_Struct
    ''' <summary>
    ''' Used only when Table_Version is 2; it adds Fogg_Diff and EnableRotation.
    ''' </summary>
    Public m_structFoggers_New As Sys_Foggers_Struct_Ver2

#Region "Methods"

    Public Sub New()
        m_intTableCommandID = 107
        enable_send_to = True
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVerVer1(data_direction)
            Case 2
                CopyDataVerVer2(data_direction)
        End Select
    End Sub
    ''' <summary>
    ''' In the version 1 layout the level limits come before the two hysteresis values, unlike the
    ''' grid, where hysteresis fills rows 0 and 1.
    ''' </summary>
    Private Sub CopyDataVerVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim num As Integer = 1
        ElementConverterA(conv_buf, m_structFoggers.FoggMinLevel, data_direction, num)
        ElementConverterA(conv_buf, m_structFoggers.FoggMaxLevel, data_direction, num)
        ElementConverterA(conv_buf, m_structFoggers.Foog_Temp_Hyst, data_direction, num)
        ElementConverterA(conv_buf, m_structFoggers.Foog_Hum_Hyst, data_direction, num)
    End Sub
    ''' <summary>
    ''' The version 2 buffer order is temperature hysteresis, humidity hysteresis, diff, minimum
    ''' level, maximum level, rotation flag, and then one extra byte.
    ''' </summary>
    Private Sub CopyDataVerVer2(ByVal data_direction As DalnoMex.DataDirection)
        Dim num As Integer = 1
        ElementConverterA(conv_buf, m_structFoggers_New.Foog_Temp_Hyst, data_direction, num)
        ElementConverterA(conv_buf, m_structFoggers_New.Foog_Hum_Hyst, data_direction, num)
        ElementConverterA(conv_buf, m_structFoggers_New.Fogg_Diff, data_direction, num)
        ElementConverterA(conv_buf, m_structFoggers_New.FoggMinLevel, data_direction, num)
        ElementConverterA(conv_buf, m_structFoggers_New.FoggMaxLevel, data_direction, num)
        ElementConverterA(conv_buf, m_structFoggers_New.EnableRotation, data_direction, num)
        ' The extra byte keeps num in step with the full record, but its value is not stored in
        ' either struct.
        Dim temp As Byte
        ElementConverterA(conv_buf, temp, data_direction, num)


    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Return DisplayDataGridVer(dg_display)

    End Function
    Private Function DisplayDataGridVer(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        ' Row 0 is a converted temperature value with one decimal; rows 1 to 3 are whole numbers.
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0}"
        dg_display.CellFormat(2, 1) = "{0:0}"
        dg_display.CellFormat(3, 1) = "{0:0}"

        Select Case Table_Version
            Case 1
            Case 2
                ' In version 2, row 4 becomes a combo box that holds the PP_Yes_No0 and PP_Yes_No1
                ' texts, and row 5, the diff, shows one decimal.
                dg_display.CellPresentation(4, 1) = New System.Windows.Forms.DataGridViewComboBoxCell()
                dg_display.ComboCellList(4, 1) = Language("PP_Yes_No0")
                dg_display.ComboCellList(4, 1) = Language("PP_Yes_No1")
                dg_display.CellFormat(5, 1) = "{0:0.0}"
        End Select
        Return True


    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        Select Case Table_Version
            Case 1
                m_intTableTotalRows = 4
            Case 2
                m_intTableTotalRows = 6

        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case 2
                UpdateDataGridVer2(dg_table)
        End Select
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer
        ' set points for dg
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language("PP_Set_Points" & i + 56)
        Next

        dg_table(0, 1) = DiffToView(m_structFoggers.Foog_Temp_Hyst)
        dg_table(1, 1) = m_structFoggers.Foog_Hum_Hyst
        dg_table(2, 1) = m_structFoggers.FoggMinLevel
        dg_table(3, 1) = m_structFoggers.FoggMaxLevel

        UpdateHelpArray(dg_table)
    End Sub

    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        Dim i As Integer
        ' set points for dg
        For i = 0 To m_intTableTotalRows - 3
            dg_table(i, 0) = Language("PP_Set_Points" & i + 56)
        Next

        dg_table(0, 0) = Language("Sys_Foggers_Struct.Foog_Temp_Hyst")
        dg_table(1, 0) = Language("Sys_Foggers_Struct.Foog_Hum_Hyst")
        dg_table(2, 0) = Language("Sys_Foggers_Struct.FoggMinLevel")
        dg_table(3, 0) = Language("Sys_Foggers_Struct.FoggMaxLevel")
        dg_table(4, 0) = Language("Sys_Foggers_Struct.EnableRotation")
        dg_table(5, 0) = Language("Sys_Foggers_Struct.Fogg_Diff")

        dg_table(0, 1) = DiffToView(m_structFoggers_New.Foog_Temp_Hyst)
        dg_table(1, 1) = m_structFoggers_New.Foog_Hum_Hyst
        dg_table(2, 1) = m_structFoggers_New.FoggMinLevel
        dg_table(3, 1) = m_structFoggers_New.FoggMaxLevel
        ' EnableRotation picks the text by key, so 0 shows PP_Yes_No0 and 1 shows PP_Yes_No1,
        ' matching the combo entries.
        dg_table(4, 1) = Language("PP_Yes_No" & CStr(m_structFoggers_New.EnableRotation))
        dg_table(5, 1) = DiffToView(m_structFoggers_New.Fogg_Diff)

        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case 2
                UpdateStructVer2(dg_table, dg_display)
        End Select

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As datagridDisplay)
        m_structFoggers.Foog_Temp_Hyst = DiffToTransmit(CSng(dg_table(0, 1)))
        ' Humidity hysteresis is copied as a plain number; only the temperature hysteresis and the
        ' diff go through DiffToTransmit.
        m_structFoggers.Foog_Hum_Hyst = CSng(dg_table(1, 1))
        m_structFoggers.FoggMinLevel = CByte(dg_table(2, 1))
        m_structFoggers.FoggMaxLevel = CByte(dg_table(3, 1))

    End Sub
    Private Sub UpdateStructVer2(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As datagridDisplay)
        m_structFoggers_New.Foog_Temp_Hyst = DiffToTransmit(CSng(dg_table(0, 1)))
        m_structFoggers_New.Foog_Hum_Hyst = CSng(dg_table(1, 1))
        m_structFoggers_New.FoggMinLevel = CByte(dg_table(2, 1))
        m_structFoggers_New.FoggMaxLevel = CByte(dg_table(3, 1))
        ' Unlike the other rows, the rotation flag is read from the display grid rather than from
        ' dg_table.
        m_structFoggers_New.EnableRotation = CByte(dg_display(4, 1))
        m_structFoggers_New.Fogg_Diff = DiffToTransmit(CSng(dg_table(5, 1)))


    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValueValidationVer(row_num, col_num, dg_table)
    End Sub
    Private Sub ValueValidationVer(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim temp_object As Object = dg_table(row_num, col_num)

        ' Row 4 is the Yes/No combo, so it skips the numeric checks and never updates help_array.
        If row_num = 4 Then
            Return
        End If

        If temp_object.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Dim minus As Boolean = CheckMinus(temp_object)
        If Not minus Or Not IsNumeric(temp_object) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        Select Case row_num
            ' Row 0 accepts DiffToView(0.2) up to DiffToView(10); row 1 accepts 1 to 10.
            Case 0
                min = DiffToView(0.2)
                max = DiffToView(10)
            Case 1
                max = 10
                min = 1
            Case 2
                max = 30
                min = 1
                ' A valid minimum level that is above the maximum raises the maximum to match, so
                ' min never exceeds max. For example, with max 15, typing 20 sets both rows to 20
                ' and records 20 for both in help_array.
                If CheckMinMaxValue(temp_object, min, max) Then
                    If Val(temp_object) > Val(dg_table(row_num + 1, col_num)) Then
                        dg_table(row_num + 1, col_num) = temp_object
                        help_array(row_num, col_num) = temp_object
                        help_array(row_num + 1, col_num) = temp_object
                        Exit Sub
                    Else
                        help_array(row_num, col_num) = temp_object
                        Exit Sub
                    End If
                Else
                    ShowMinMaxMsg(Language("PP_Message5"), min, max)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If


            Case 3
                ' The maximum level's lower bound is the current minimum in row 2. With min 12,
                ' typing 10 is rejected and restored, and typing 25 is accepted.
                min = dg_table(row_num - 1, 1)
                max = 30
            Case 5
                min = DiffToView(0.0)
                max = DiffToView(20)
        End Select

        ' Rows 0, 1, 3 and 5 end here; a rejected value shows the allowed range and is restored
        ' from help_array.
        If Not CheckMinMaxValue(temp_object, min, max) Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = temp_object
        End If

    End Sub

#End Region


End Class
