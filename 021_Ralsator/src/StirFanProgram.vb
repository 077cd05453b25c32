' Moves the whole stir-fan record between conv_buf and StirFan_struct, but lets the grid edit only
' its Program bytes. Every override acts only at table version 1. SetRowsAndColsNum must run
' first, since display, conversion and update all loop over the 6 columns and 15 rows it sets.
' Conversion splits each Program byte into five bit values, one per check-box column, and
' UpdateStruct joins the boxes back into a byte after refreshing the rest of the record.
Imports DalnoMex

''' <summary>
''' Stir-fan program table (command 61), written from its callers (FarmNet's cControl2_23 opens and
''' saves it; 4.03's Sys_StirFanProgram shows the rest of StirFan_struct from it). The grid shows
''' the 15 program steps; each step is one byte whose low five bits are the outputs A to E, shown
''' as check boxes in columns 1 to 5.
''' </summary>
Public Class StirFanProgram
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Holds every field of the record; only Program is edited, and the other fields go back as
    ''' last copied.
    ''' </summary>
    Protected m_structStirFan As StirFan_struct

    Public Sub New()
        m_intTableCommandID = 61
        _ShowColumnsHeader = True
        m_structStirFan.Initialize()
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Fields start at buffer offset 1 in the order of StirFan_struct.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim i As Integer
        ' k starts at element 1 and is shared by every call, so each field lands right after the
        ' one before it; moving or dropping a call shifts every later field. Version 1 walks 53
        ' fields in all.
        Dim k As Integer = 1

        Utilities.ElementConverterA(conv_buf, m_structStirFan.Output, data_direction, k)
        For i = 0 To 14
            Utilities.ElementConverterA(conv_buf, m_structStirFan.Program(i), data_direction, k)
        Next
        Utilities.ElementConverterA(conv_buf, m_structStirFan.Operate, data_direction, k)
        For i = 0 To 1
            Utilities.ElementConverterA(conv_buf, m_structStirFan.Sensor(i), data_direction, k)
        Next
        For i = 0 To 4
            Utilities.ElementConverterA(conv_buf, m_structStirFan.From_Level(i), data_direction, k)
        Next
        For i = 0 To 4
            Utilities.ElementConverterA(conv_buf, m_structStirFan.To_Level(i), data_direction, k)
        Next
        ' Dummy is copied in its place so the time arrays that follow keep their positions.
        Utilities.ElementConverterA(conv_buf, m_structStirFan.Dummy, data_direction, k)
        For i = 0 To 4
            Utilities.ElementConverterA(conv_buf, m_structStirFan.From_Time(i), data_direction, k)
        Next
        For i = 0 To 4
            Utilities.ElementConverterA(conv_buf, m_structStirFan.To_Time(i), data_direction, k)
        Next
        For i = 0 To 4
            Utilities.ElementConverterA(conv_buf, m_structStirFan.On_Time(i), data_direction, k)
        Next
        For i = 0 To 4
            Utilities.ElementConverterA(conv_buf, m_structStirFan.Off_Time(i), data_direction, k)
        Next
        Utilities.ElementConverterA(conv_buf, m_structStirFan.Delsy_Prog_A, data_direction, k)
        Utilities.ElementConverterA(conv_buf, m_structStirFan.Sensor_Diff, data_direction, k)
        Utilities.ElementConverterA(conv_buf, m_structStirFan.Heat_Diff, data_direction, k)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Any other version returns False, the Boolean default.
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim col_headers As New List(Of String)(New String() {Language("PP_StirFanNumber"), "-A-", "-B-", "-C-", "-D-", "-E-"})

        For j = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(j).HeaderText = col_headers(j)
            ' Column 0 keeps plain cells for the step number; columns 1 to 5 become check boxes.
            If j > 0 Then dg_display.ColumnPresentation(j) = New DataGridViewCheckBoxCell
            dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            m_intTableTotalColumns = 6
            m_intTableTotalRows = 15
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            For i = 0 To m_intTableTotalRows - 1
                dg_table.AddData(i + 1, i, 0)
                ' Each mask leaves the bit's value, not 0 or 1: a step byte of 5 (binary 00101)
                ' puts 1 in column A, 4 in column C and 0 in columns B, D and E.
                dg_table.AddData(m_structStirFan.Program(i) And 1, i, 1)
                dg_table.AddData(m_structStirFan.Program(i) And 2, i, 2)
                dg_table.AddData(m_structStirFan.Program(i) And 4, i, 3)
                dg_table.AddData(m_structStirFan.Program(i) And 8, i, 4)
                dg_table.AddData(m_structStirFan.Program(i) And 16, i, 5)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The controller's bytes are read back first, so the fields the grid does not show keep their
    ''' values; then every step's byte is rebuilt from its five check boxes.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            ReadData(CByte(m_intControllerID), 0)
            CopyData(DataDirection.STRUCT_TO_DATAGRID)
            For i = 0 To m_intTableTotalRows - 1
                Dim val_to_send As Byte = 0
                Dim bit As Integer = 1
                For j = 1 To 5
                    ' A cell counts as set unless its text is "False" or "0", so a ticked box and
                    ' a leftover bit value such as "4" both set the bit.
                    If dg_table(i, j) <> "False" And dg_table(i, j) <> "0" Then
                        val_to_send = CByte(val_to_send Or bit)
                    End If
                    ' bit doubles per column, from 1 for A up to 16 for E. With A and C ticked the
                    ' step becomes 1 Or 4 = 5, and the top three bits always end up 0.
                    bit *= 2
                Next
                m_structStirFan.Program(i) = val_to_send
            Next
        End If
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
End Class
