' Maps four fogger settings of a version 4 table between conv_buf, the struct m_structFoggers and
' a two-column grid. CopyData exchanges the fields with the buffer.
' ConvertDataFromStructureToDataTable writes labels and values into the grid and then calls
' UpdateHelpArray, and UpdateStruct reads edited cells back. ValueValidationVer4 checks each edit
' against a per-row range and treats help_array as the last accepted value: a rejected edit is
' restored from it and an accepted one is written into it. Every dispatcher acts only when
' Table_Version is 4.
Imports SolnoLio

Public Class Sys_Foggers
    Inherits cTable
    Public m_structFoggers As Sys_Foggers_Struct
    Public Sub New()
        MyBase.new()
        Me.m_intTableCommandID = 107
        Me._ShowColumnsHeader = False
        Me.m_strTableName = ""
    End Sub

#Region "DATA CONVERSION"
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 4 Then
            CopyDataVer4(data_direction)
        End If
    End Sub
    ''' <summary>
    ''' Buffer order is min level, max level, temperature hysteresis, then humidity hysteresis,
    ''' unlike the grid, which puts the hysteresis rows first.
    ''' </summary>
    Private Sub CopyDataVer4(ByVal data_direction As DalnoMex.DataDirection)
        Dim length As Integer = 1
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structFoggers.FoggMinLevel, data_direction, length)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structFoggers.FoggMaxLevel, data_direction, length)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structFoggers.Foog_Temp_Hyst, data_direction, length)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structFoggers.Foog_Hum_Hyst, data_direction, length)


    End Sub
#End Region

#Region "USER INTERFACE"
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 4 Then
            Return DisplayDataGridVer4(dg_display)
        End If
    End Function
    Private Function DisplayDataGridVer4(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Rows 0 and 1, the two hysteresis values, get one decimal; the level rows keep the
        ' default format.
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0.0}"


        Return True
    End Function
    ''' <summary>
    ''' The label loop in UpdateDataGridVer4 runs to m_intTableTotalRows - 1, so these four rows
    ''' must be set before the grid is filled.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 4 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 4
        End If
    End Sub


#End Region

#Region "CONVERSION FROM Foggers STRUCTURE TO DATAGRID"
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 4 Then
            UpdateDataGridVer4(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer4(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Labels come from consecutive keys: rows 0 to 3 use PP_Set_Points56 through
            ' PP_Set_Points59.
            dg_table(i, 0) = Language("PP_Set_Points" + (i + 56).ToString())
        Next

        dg_table(0, 1) = DiffToView(m_structFoggers.Foog_Temp_Hyst)
        dg_table(1, 1) = m_structFoggers.Foog_Hum_Hyst
        dg_table(2, 1) = m_structFoggers.FoggMinLevel
        dg_table(3, 1) = m_structFoggers.FoggMaxLevel
        UpdateHelpArray(dg_table)

    End Sub

#End Region

#Region "CONVERT DATA FROM DATAGRID TO Foggers STRUCTURE"

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 4 Then
            UpdateStructVer4(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStructVer4(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' Row order mirrors UpdateDataGridVer4. Temperature hysteresis goes through
        ' DiffToTransmit, then humidity hysteresis, min level and max level; a level outside 0 to
        ' 255 makes the Byte conversion throw.
        m_structFoggers.Foog_Temp_Hyst = DiffToTransmit(CType(dg_table(0, 1), Single))
        m_structFoggers.Foog_Hum_Hyst = CType(dg_table(1, 1), Single)
        m_structFoggers.FoggMinLevel = CType(dg_table(2, 1), Byte)
        m_structFoggers.FoggMaxLevel = CType(dg_table(3, 1), Byte)
    End Sub

#End Region

#Region "CHECK THAT DATA IN CELL IS VALID"
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 4 Then
            ValueValidationVer4(row_num, col_num, dg_table)
        End If
    End Sub
    ''' <summary>
    ''' A blank or non-numeric entry, or one failing CheckMinus, is silently replaced by its
    ''' help_array value. A numeric entry is range-checked per row; on failure a PP_Message5 message
    ''' is shown and the previous value restored.
    ''' </summary>
    Private Sub ValueValidationVer4(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0

        Dim cell_val As Object = dg_table(row_num, col_num)

        If cell_val.ToString() = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        If (Not DalnoMex.Utilities.CheckMinus(cell_val)) Or Not IsNumeric(cell_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        Dim i As Integer = row_num
        Select Case i
            Case 0
                ' The bounds go through the same DiffToView that displays row 0, so they are
                ' compared with the cell as it is shown.
                min_val = DiffToView(0.2F)
                max_val = DiffToView(10)
                Exit Select

            Case 1
                max_val = 10
                min_val = 1
                Exit Select


            ' Min level (1 to 30) keeps max level at or above it. For example, entering 12 while
            ' row 3 holds 10 sets row 3 to 12 and records 12 for both rows in help_array. This
            ' case then returns without the shared check below.
            Case 2
                max_val = 30

                min_val = 1
                If DalnoMex.Utilities.CheckMinMaxValue(cell_val, min_val, max_val) Then
                    If Val(cell_val) > Val(dg_table(row_num + 1, col_num)) Then
                        dg_table(row_num + 1, col_num) = cell_val

                        help_array(row_num, col_num) = cell_val
                        help_array(row_num + 1, col_num) = cell_val
                    Else
                        help_array(row_num, col_num) = cell_val
                    End If
                Else
                    DalnoMex.Utilities.ShowMinMaxMsg(Language("PP_Message5"), min_val, max_val)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                End If
                Return

            Case 3
                ' Max level's lower bound is the current min level in row 2. With a min of 12, an
                ' entry of 8 is rejected and restored, while 20 is accepted, up to the cap of 30.
                min_val = dg_table(row_num - 1, 1)
                max_val = 30
            Case Else

            Exit Select
        End Select


        If Not DalnoMex.Utilities.CheckMinMaxValue(cell_val, min_val, max_val) Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language("PP_Message5"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = cell_val
        End If

    End Sub
#End Region

End Class
