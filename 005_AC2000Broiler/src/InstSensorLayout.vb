' Shows and edits the controller's sensor layout as one value per named sensor row.
' InitializeTable sizes the Sensors byte buffer by Table_Version (19 bytes for version 1, 20 for
' version 2), and CopyData converts every byte between that buffer and the transfer buffer. Grid
' rows map onto buffer positions through per-version routines. Rows 0–8 use bytes 0–8 and rows
' 9–11 use bytes 12–14. The remaining rows use bytes from 16 upward. Bytes never mapped to a row
' keep whatever CopyData last loaded, so UpdateStruct writes them back unchanged.
Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio

Public Class InstSensorLayout
    Inherits cAC2000Table
    ''' <summary>
    ''' Raw sensor bytes; it stays unallocated for a Table_Version other than 1 or 2.
    ''' </summary>
    Private Sensors() As Byte

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.InstSensorLayout
        m_strTableName = "Sensors layout"
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Select Case Table_Version
            Case 1
                ReDim Sensors(18)
            Case 2
                ReDim Sensors(19)
        End Select
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim data_ptr As Integer = 1
        For index As Integer = 0 To Sensors.Length - 1
            ' Each byte is converted in order using the table's IsBigEndian setting.
            ElementConverter(conv_buf, Sensors(index), data_direction, data_ptr, IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = False
        'set columns properties

        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.ColumnFormat(1) = "{0.0}"
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        For i As Integer = 0 To m_intTableTotalColumns - 1
            ' Header keys are built from the column index, for example Ac2_Inst_Sensor_Col1 for
            ' the value column.
            dg_display.TheDataGrid.Columns.Item(i).HeaderText = Language.Item("Ac2_Inst_Sensor_Col" & CStr(i)).ToString
        Next

        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Row labels come from keys Ac2_Inst_Sensor0, Ac2_Inst_Sensor1 and so on, so each row
            ' needs a matching language entry.
            dg_display.Item(i, 0) = Language.Item("Ac2_Inst_Sensor" & CStr(i)).ToString
        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2

        Select Case Table_Version
            Case 1
                ' Version 1 shows 14 rows, 9 + 3 + 2, matching the three mapping loops in
                ' UpdateDataGridVer1.
                m_intTableTotalRows = 14
            Case 2
                m_intTableTotalRows = 15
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
        For index As Integer = 0 To 8
            dg_table(index, 1) = Sensors(index).ToString
        Next

        For index As Integer = 9 To 11
            ' Rows 9 to 11 skip buffer bytes 9 to 11; for example, row 9 shows Sensors(12).
            dg_table(index, 1) = Sensors(index + 3).ToString
        Next

        For index As Integer = 12 To 13
            ' Rows 12 and 13 skip byte 15 as well and read Sensors(16) and Sensors(17).
            dg_table(index, 1) = Sensors(index + 4).ToString
        Next
        UpdateHelpArray(dg_table)
    End Sub
    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        For index As Integer = 0 To 8
            dg_table(index, 1) = Sensors(index).ToString
        Next

        For index As Integer = 9 To 11
            dg_table(index, 1) = Sensors(index + 3).ToString
        Next

        For index As Integer = 12 To 14
            ' Version 2 adds row 14, which reads Sensors(18).
            dg_table(index, 1) = Sensors(index + 4).ToString
        Next
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case 2
                UpdateStructVer2(dg_table, dg_display)
        End Select

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable,
                                 ByVal dg_display As datagridDisplay)

        For index As Integer = 0 To 8
            ' Writes back with the same row-to-byte mapping as UpdateDataGridVer1, so the bytes
            ' not shown are left untouched.
            Sensors(index) = CShort(dg_table(index, 1))
        Next

        For index As Integer = 9 To 11
            Sensors(index + 3) = CShort(dg_table(index, 1))
        Next

        For index As Integer = 12 To 13
            Sensors(index + 4) = CShort(dg_table(index, 1))
        Next
    End Sub
    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable,
                                 ByVal dg_display As datagridDisplay)

        For index As Integer = 0 To 8
            Sensors(index) = CShort(dg_table(index, 1))
        Next

        For index As Integer = 9 To 11
            Sensors(index + 3) = CShort(dg_table(index, 1))
        Next

        For index As Integer = 12 To 14
            ' Row 14 maps back to Sensors(18), mirroring UpdateDataGridVer2.
            Sensors(index + 4) = CShort(dg_table(index, 1))
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim Min As Object = 0
        Dim Max As Object = 0
        Dim value As Object = dg_table(row_num, col_num)

        If col_num = 0 Then
            ' Column 0 holds the sensor names, so any edit there is replaced by the value saved in
            ' help_array.
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
        End If
        Try
            If CheckMinus(value) = False Or IsNumeric(value) = False Then
                dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            End If
        Catch ex As Exception
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            ' A failure while checking the value restores the saved cell and skips range checking.
            Exit Sub
        End Try

        ' Allowed ranges depend on the row; all start at 0.
        Select Case row_num
            Case 0 To 9
                Min = 0
                Max = 6
            Case 10 To 12
                Min = 0
                Max = 3
            Case 13
                ' And binds tighter than Or, so the limit is 3 for (type 2 with major version 7)
                ' or for type 8. For example, type 2 with major version 6 allows up to 4.
                If ControllerType = 2 And ControllerVersionMajor = 7 Or ControllerType = 8 Then
                    Min = 0
                    Max = 3
                Else
                    Min = 0
                    Max = 4
                End If
            Case 14
                Min = 0
                Max = 3
        End Select

        If CheckMinMaxValue(value, Min, Max) = False Then
            ShowMinMaxMsg(Language("Ac2_Msg0"), Min, Max)
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Accepted values are recorded in help_array, so later rejected edits revert to the
            ' last accepted value.
            help_array(row_num, col_num) = value
        End If

    End Sub

End Class
