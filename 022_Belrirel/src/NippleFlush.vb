' Defines two device tables for table version 1, and each copies a fixed set of values between
' conv_buf and a grid. NippleFlush_Struct holds twenty time, duration and status entries plus
' seven Day_N and ten Order bytes. NippleFlush converts all of them but shows and edits only the
' first three arrays, so it never changes Day_N or Order. GoldPlug keeps eight 18-byte text slots
' and shows each one as a string in a two-column grid. Both classes use the same sequence:
' SetRowsAndColsNum sets the bounds, CopyData fills the data, ConvertDataFromStructureToDataTable
' fills the grid and UpdateStruct writes edits back.
Imports DalnoMex.Utilities

''' <summary>
''' VBFixedArray(19) declares 20 slots (0 to 19), but the arrays stay Nothing until Initialize
''' allocates them.
''' </summary>
Friend Structure NippleFlush_Struct
    <VBFixedArray(19)> Public From_T() As Short
    <VBFixedArray(19)> Public On_T() As Byte
    <VBFixedArray(19)> Public Status() As Byte
    <VBFixedArray(6)> Public Day_N() As Byte
    <VBFixedArray(9)> Public Order() As Byte

    ''' <summary>
    ''' ReDim with the same upper bounds as the attributes gives From_T, On_T and Status 20 elements
    ''' each, Day_N 7 and Order 10. These sizes match the loops in CopyDataVer1, and Initialize must
    ''' run before any element is read or written.
    ''' </summary>
    Public Sub Initialize()
        ReDim From_T(19)
        ReDim On_T(19)
        ReDim Status(19)
        ReDim Day_N(6)
        ReDim Order(9)
    End Sub
End Structure

Partial Public Class NippleFlush
    Inherits SolnoLio.cTable

    Friend nipple_flush As NippleFlush_Struct

    Public Sub New()
        m_intTableCommandID = 58
        _ShowColumnsHeader = True
        ' Allocates the arrays before CopyData or the grid methods index into them.
        nipple_flush.Initialize()
        m_strTableName = "Menu_7_6P"
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim strID As Integer = 1

        ' Each array is converted in full before the next one starts: 20 From_T, 20 On_T, 20
        ' Status, 7 Day_N and 10 Order, 77 calls in all. Reordering the loops changes the layout
        ' read from or written to conv_buf.
        For i = 0 To 19
            ElementConverter(conv_buf, nipple_flush.From_T(i), data_direction, strID, isBigEndian)
        Next
        For i = 0 To 19
            ElementConverter(conv_buf, nipple_flush.On_T(i), data_direction, strID, isBigEndian)
        Next
        For i = 0 To 19
            ElementConverter(conv_buf, nipple_flush.Status(i), data_direction, strID, isBigEndian)
        Next
        For i = 0 To 6
            ElementConverter(conv_buf, nipple_flush.Day_N(i), data_direction, strID, isBigEndian)
        Next
        For i = 0 To 9
            ElementConverter(conv_buf, nipple_flush.Order(i), data_direction, strID, isBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)

            Case Else
                Exit Select
        End Select
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i, ii As Integer

        ' Set the column headers.
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PPE_Nipple_Flush" & i)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next i
        ' Column 2 becomes a drop-down whose labels use the same PPE_Nipple_Flush_Combo keys, with
        ' index 0 to 2, that UpdateDataGridVer1 builds from Status.
        dg_display.ColumnPresentation(2) = New DataGridViewComboBoxCell

        For i = 0 To m_intTableTotalRows - 1
            For ii = 0 To 2
                dg_display.ComboCellList(i, 2) = Language("PPE_Nipple_Flush_Combo" & ii)
            Next
        Next

        ' From_T is shown through FromNumToTime and formatted as two two-digit groups, and On_T is
        ' shown as a whole number.
        dg_display.ColumnFormat(0) = "{0:00:00}"
        dg_display.ColumnFormat(1) = "{0:0}"

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = 3
                ' The 20 rows match the 20 entries of From_T, On_T and Status, and Day_N and Order
                ' get no rows.
                m_intTableTotalRows = 20
            Case Else
                Exit Select
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = FromNumToTime(nipple_flush.From_T(i))
            dg_table(i, 1) = nipple_flush.On_T(i)
            ' The stored byte becomes the key suffix, so Status 1 shows the text for
            ' PPE_Nipple_Flush_Combo1.
            dg_table(i, 2) = Language("PPE_Nipple_Flush_Combo" & nipple_flush.Status(i))
        Next

        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            ' FromTimeToNum turns the time text back into the stored number and is the counterpart
            ' of FromNumToTime used when filling the grid.
            nipple_flush.From_T(i) = FromTimeToNum(CStr(dg_table(i, 0)))
            nipple_flush.On_T(i) = dg_table(i, 1)
            ' Column 2 of dg_table holds the label text written by UpdateDataGridVer1, so the byte
            ' is taken from dg_display's item for that cell instead.
            nipple_flush.Status(i) = dg_display.Item(i, 2)
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
            Case Else
                Exit Select
        End Select
    End Sub
End Class

Public Class GoldPlug
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Bounds 7 and 17 give 8 rows of 18 bytes. Bytes 0 to 16 carry one character each, and byte 17
    ''' is set to 0 on write-back.
    ''' </summary>
    Dim gold_plug(7, 17) As Byte

    Public Sub New()
        m_intTableCommandID = 122
        _ShowColumnsHeader = True
        m_strTableName = ""
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i, ii As Integer
        Dim strID As Integer = 1

        ' Conversion runs row by row, all 18 bytes of row 0 and then row 1 and so on, 144 calls in
        ' all. ElementConverterA takes no endian flag here.
        For i = 0 To 7
            For ii = 0 To 17
                ElementConverterA(conv_buf, gold_plug(i, ii), data_direction, strID)
            Next
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return DisplayDataGridVer1(dg_display)
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Set the column headers.
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PPE_Interface0")
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PPE_Interface1")
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 8
            Case Else
                Exit Select
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i, ii As Integer
        Dim strTemp(7) As String

        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = i + 1
        Next i

        ' Only bytes 0 to 16 become characters, so the 0 in byte 17 never reaches the text. Trim
        ' then removes the padding spaces that UpdateStructVer1 adds.
        For i = 0 To 7
            strTemp(i) = ""
            For ii = 0 To 16
                strTemp(i) = strTemp(i) + Chr(gold_plug(i, ii))
            Next
        Next i

        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 1) = Trim(strTemp(i))
        Next i

        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i, ii As Integer

        For i = 0 To 7
            For ii = 0 To 17
                ' For the text AB, bytes 0 and 1 get the codes of A and B, and bytes 2 to 16 get
                ' the space code because Mid returns an empty string past the end. Byte 17 gets 0,
                ' and text longer than 17 characters is cut after the 17th character.
                If ii = 17 Then
                    gold_plug(i, ii) = 0
                Else
                    If Mid(dg_table(i, 1), ii + 1, 1) = "" Then
                        gold_plug(i, ii) = Asc(" ")
                    Else
                        gold_plug(i, ii) = Asc(Mid(dg_table(i, 1), ii + 1, 1))
                    End If
                End If
            Next
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
            Case Else
                Exit Select
        End Select
    End Sub
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
End Class
