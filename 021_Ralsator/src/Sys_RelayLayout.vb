' NC_Relays is the one store for the relay numbers: CopyData moves it to or from conv_buf one byte
' per element, the grid shows one row per element, and UpdateStruct writes each row back to the
' same index. SetRowsAndColsNum takes the row count from NC_Relays.Length, so the buffer loop, the
' grid rows and the label keys PP_Set_Relays0, 1 and so on all follow the array size.
' GetNumOfRelays and the default property GetNCRelay let other code read the numbers by index
' without the grid. For any table version other than 1, every method does nothing.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' The normally closed relays, sent with command 63: five relay numbers (0 to 80), one byte each.
''' RelaysTest marks a relay as normally closed when its number is one of them. Only table version
''' 1 is handled.
''' </summary>
Public Class Sys_RelayLayout
    Inherits cTable

    ''' <summary>
    ''' Declared with upper bound 4, so it has five elements, indices 0 to 4.
    ''' </summary>
    Dim NC_Relays(4) As Byte

    Public Sub New()
        m_intTableCommandID = 63
        _ShowColumnsHeader = False
        m_strTableName = "TableName_RelayLayout"
    End Sub

    Public ReadOnly Property GetNumOfRelays() As Integer
        Get
            ' Gives 5, the fixed array size.
            Return NC_Relays.Length
        End Get
    End Property

    ''' <summary>
    ''' Being the default property, it lets callers write layout(i); an index outside 0 to 4 throws
    ''' IndexOutOfRangeException, and the Byte is widened to Integer.
    ''' </summary>
    Default Public ReadOnly Property GetNCRelay(ByVal index As Integer) As Integer
        Get
            Return NC_Relays(index)
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select
    End Sub

    ''' <summary>
    ''' One byte a relay, in relay order.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim converters_count As Integer = 1
        Dim i As Integer

        ' Element i goes to the i-th byte slot, so the buffer order is the relay order.
        For i = 0 To NC_Relays.Length - 1
            ElementConverterA(conv_buf, NC_Relays(i), data_direction, converters_count)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                ' For any other version no Return is reached and the function gives False.
                Return DisplayDataGridVer1(dg_display)
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Dim row_num As Integer
        ' Every relay number is shown as a whole number.
        For row_num = 0 To m_intTableTotalRows - 1
            dg_display.CellFormat(row_num, 1) = "{0:0}"
        Next row_num

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = 2
                ' Five rows, one per relay, since the count comes from the array.
                m_intTableTotalRows = NC_Relays.Length
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Language("PP_Set_Relays" & i), i, 0)
            ' Row i shows NC_Relays(i) unchanged; the label key ends in the same index.
            dg_table(i, 1) = NC_Relays(i)
        Next

        ' Snapshot used by ValueValidation to undo refused entries.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
        End Select
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Each cell goes back to the same index; ValueValidation keeps it within 0 to 80,
            ' which fits in a Byte.
            NC_Relays(i) = dg_table(i, 1)
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
        End Select
    End Sub

    ''' <summary>
    ''' A relay number is 0 (none) to 80, the last relay of the layout.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        ' The upper limit of 80 is fixed and does not depend on the number of relays in the array.
        Dim max As Object = 80
        Dim objData As Object = dg_table(row_num, col_num)

        If objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' A cell refused by CheckMinus or IsNumeric is restored from help_array without a message.
        If CheckMinus(objData) = False Or IsNumeric(objData) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Entering 81 shows the message with 0 and 80 and puts the last accepted number back.
        If CheckMinMaxValue(objData, min, max) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' The accepted number becomes the new fallback for this cell.
            help_array(row_num, col_num) = objData
        End If

    End Sub

End Class
