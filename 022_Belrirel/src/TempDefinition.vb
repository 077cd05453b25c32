' Shows temperature definition records as a grid: a read-only name column plus 13 checkbox
' columns, each bound to one bit of a record's flag word. Each record is a pair of Int16, an id
' named through relay or analog output labels and the flag word. CopyData moves every record
' through the conversion buffer, and SetRowsAndColsNum counts the rows. The grid fill decodes bits
' into checkboxes and UpdateStruct encodes them back. All of it acts only for table version 6.
Imports DalnoMex.Utilities
Imports DalnoMex
Imports System.Windows.Forms

Friend Structure TempDefinition_Struct
    ''' <summary>
    ''' VBFixedArray(1) gives Len a fixed two-element size; element 0 is the id and element 1 the
    ''' flag word.
    ''' </summary>
    <VBFixedArray(1)> Public Temp_Definition() As Int16
    Public Sub Initialize()
        ' The array is Nothing until this runs, so each record must be initialized before use.
        ReDim Temp_Definition(1)
    End Sub
End Structure

Public Class TempDefinition
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' 140 records at indexes 0 to 139; record 0 is never shown.
    ''' </summary>
    Const ARRAY_SIZE As Int16 = 140

    Private temp_definition(ARRAY_SIZE - 1) As TempDefinition_Struct

    Public Sub New()
        MyBase.New()

        m_intTableCommandID = 67 'Table ID (Setup tables number = 67)

        _ShowColumnsHeader = True
        Dim i As Integer
        For i = 0 To ARRAY_SIZE - 1
            ' Allocates both elements of each record before Len and CopyData touch them.
            temp_definition(i).Initialize()
        Next
        enable_send_to = True

        ' Len of one record, two Int16 fields.
        m_intRecordSize = Len(temp_definition(0))

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If

    End Sub
    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)
        Dim conv_offset As Int32 = 1
        Dim j As Integer = 0
        Dim upper_data_limit As Int32 = m_intTotalTableDataSize
        ' Each pass converts the id and then the flag word of record j, starting at record 0; the
        ' number of passes follows the data size divided into record-sized steps.
        Dim element_size As Int32 = Len(temp_definition(0))
        Dim i As Int32
        For i = 1 To upper_data_limit Step element_size
            ElementConverter(conv_buf, temp_definition(j).Temp_Definition(0), data_direction, conv_offset, IsBigEndian)
            ElementConverter(conv_buf, temp_definition(j).Temp_Definition(1), data_direction, conv_offset, IsBigEndian)
            j += 1
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 6 Then
            Return DisplayDataGridVer6(dg_display)
        Else

        End If
    End Function
    Private Function DisplayDataGridVer6(ByRef dg_display As datagridDisplay) As Boolean
        Dim col As Integer
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PPE_Install_Relay1").ToString
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Frozen keeps the name column in view while the 13 flag columns scroll.
        dg_display.TheDataGrid.Columns(0).Frozen = True
        For col = 1 To m_intTableTotalColumns - 1
            dg_display.ColumnPresentation(col) = New DataGridViewCheckBoxCell()
            dg_display.ColumnAlignment(col) = DataGridViewContentAlignment.MiddleCenter
            ' Each header is the localized text followed by the column number 1 to 13.
            dg_display.TheDataGrid.Columns(col).HeaderText = Language.Item("PPE_Temp_Definition") & " " & col
        Next
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 6 Then
            ' Column 0 is the name; columns 1 to 13 are one flag bit each.
            m_intTableTotalColumns = 14
            m_intTableTotalRows = 0
            ' Record 0 is never shown or edited; row r maps to record r + 1. The count, like
            ' the grid, stops at the first non-positive id, so only the records contiguous from
            ' record 1 are shown and rewritten.
            For i As Integer = 1 To ARRAY_SIZE - 1
                If temp_definition(i).Temp_Definition(0) > 0 Then
                    m_intTableTotalRows += 1
                Else
                    Exit For
                End If
            Next
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 6 Then
            UpdateDataGridVer6(dg_table)
        End If

    End Sub
    Private Sub UpdateDataGridVer6(ByRef dg_table As datagridTable)

        Dim row As Integer

        For row = 0 To m_intTableTotalRows - 1
            If temp_definition(row + 1).Temp_Definition(0) > 0 Then
                ' Column k shows bit k − 1 as 0 or 1. Bits up to 8 are read by masking and
                ' dividing, and bits from 9 by shifting. For example, flag word 517 (bits 0, 2 and
                ' 9) ticks columns 1, 3 and 10.
                dg_table.AddData(temp_definition(row + 1).Temp_Definition(1) And 1, row, 1)
                dg_table.AddData((temp_definition(row + 1).Temp_Definition(1) And 2) / 2, row, 2)
                dg_table.AddData((temp_definition(row + 1).Temp_Definition(1) And 4) / 4, row, 3)
                dg_table.AddData((temp_definition(row + 1).Temp_Definition(1) And 8) / 8, row, 4)
                dg_table.AddData((temp_definition(row + 1).Temp_Definition(1) And 16) / 16, row, 5)
                dg_table.AddData((temp_definition(row + 1).Temp_Definition(1) And 32) / 32, row, 6)
                dg_table.AddData((temp_definition(row + 1).Temp_Definition(1) And 64) / 64, row, 7)
                dg_table.AddData((temp_definition(row + 1).Temp_Definition(1) And 128) / 128, row, 8)
                dg_table.AddData((temp_definition(row + 1).Temp_Definition(1) And 256) / 256, row, 9)
                dg_table.AddData((temp_definition(row + 1).Temp_Definition(1) >> 9) And 1, row, 10)
                dg_table.AddData((temp_definition(row + 1).Temp_Definition(1) >> 10) And 1, row, 11)
                dg_table.AddData((temp_definition(row + 1).Temp_Definition(1) >> 11) And 1, row, 12)
                dg_table.AddData((temp_definition(row + 1).Temp_Definition(1) >> 12) And 1, row, 13)
                ' Ids 186 to 193 are named as analog outputs. & binds looser than −, so id 186
                ' reads the key PPE_Install_Analog_Out_Combo19.
                If (temp_definition(row + 1).Temp_Definition(0) >= 186) And (temp_definition(row + 1).Temp_Definition(0) <= 193) Then
                    dg_table(row, 0) = Language("PPE_Install_Analog_Out_Combo" & temp_definition(row + 1).Temp_Definition(0) - 167)
                Else
                    If (temp_definition(row + 1).Temp_Definition(0) >= 17) And (temp_definition(row + 1).Temp_Definition(0) <= 40) Then ' get relay name without "altered + / -)
                        Dim length As Integer = GetRelayLanguageString(CInt(temp_definition(row + 1).Temp_Definition(0))).Length
                        dg_table(row, 0) = GetRelayLanguageString(CInt(temp_definition(row + 1).Temp_Definition(0))).Remove(length - 1, 1)
                    Else
                        dg_table(row, 0) = GetRelayLanguageString(CInt(temp_definition(row + 1).Temp_Definition(0)))
                    End If
                End If
            Else : Exit For
            End If
        Next
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 6 Then
            UpdateStructVer6(dg_table, dg_display)
        End If

    End Sub
    Private Sub UpdateStructVer6(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        For i As Integer = 0 To m_intTableTotalRows - 1
            Dim col As Integer
            ' The flag word is rebuilt from zero so that unticked boxes clear their bits; the id
            ' in element 0 is left unchanged.
            temp_definition(i + 1).Temp_Definition(1) = 0
            For col = 1 To 13
                ' A cell counts as set unless it reads False or 0, so both True and 1 set the bit.
                If dg_table(i, col) <> "False" And dg_table(i, col) <> "0" Then
                    ' Column col sets bit col − 1, so columns 1 and 13 together give 1 + 4096 =
                    ' 4097; the largest bit value, 4096, fits Int16.
                    Dim TempBit As Int16 = Math.Pow(2, (col - 1))

                    temp_definition(i + 1).Temp_Definition(1) = temp_definition(i + 1).Temp_Definition(1) + TempBit

                End If

            Next col
        Next
    End Sub
    ''' <summary>
    ''' No check is made: column 0 is read-only and the other columns are checkboxes.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

End Class
