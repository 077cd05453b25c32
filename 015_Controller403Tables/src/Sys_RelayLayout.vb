' Edits the five NC_Relays values (command 63) for table version 1 only; other versions leave
' everything untouched. CopyData moves the five bytes through the conversion buffer, and
' UpdateDataGridVer1 shows them one per row beside their labels. ValueValidationVer1 checks each
' edit against help_array, and UpdateStructVer1 copies the cells back into the array. The default
' indexer and GetNumOfRelays expose the array to other code.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Public Class Sys_RelayLayout
    Inherits cTable

    ''' <summary>
    ''' An upper bound of 4 gives five elements, matching the five grid rows and the five converter
    ''' calls.
    ''' </summary>
    Dim NC_Relays(4) As Byte

    Public Sub New()

        m_intTableCommandID = 63
        Me.m_strTableName = "TableName_RelayLayout"
        _ShowColumnsHeader = False
    End Sub

    Public ReadOnly Property GetNumOfRelays As Integer
        Get
            Return (NC_Relays.Length)
        End Get
    End Property

    Default Public ReadOnly Property GetNCRelay(index As Integer) As Integer
        Get
            ' An index outside 0 to 4 raises IndexOutOfRangeException.
            Return (NC_Relays(index))
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Me.Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case Else
        End Select
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' The shared counter starts at buffer position 1, so element 0 is handled first and the
        ' rest follow in array order.
        Dim conv_buf_index As Integer = 1

        For index = 0 To 4
            Utilities.ElementConverterA(conv_buf, NC_Relays(index), data_direction, conv_buf_index)
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Select Case Table_Version()

            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        'display data grid that matches version 1

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnSpecialPresentation(1, "55") = Column_Special_Presentation.Numeric

        For index As Integer = 0 To (Me.m_intTableTotalRows - 1)

            'set column one as update numeric,unlimited
            dg_display.CellFormat(index, 1) = "{0:0}"

        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version()
            Case 1
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 5
            Case Else
        End Select
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Select Case Table_Version()
            Case 1
                UpdateDataGridVer1(dg_table)
            Case Else

        End Select

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        Dim row_num As Integer

        For row_num = 0 To (Me.m_intTableTotalRows - 1)
            dg_table(row_num, 0) = Language.Item("PP_Set_Relays" & row_num)
            dg_table(row_num, 1) = Me.NC_Relays(row_num)
        Next row_num

        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case Table_Version()
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case Else

        End Select

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        Dim index As Integer

        For index = 0 To Me.m_intTableTotalRows - 1
            ' Each cell is converted to Byte here. Where ValueValidationVer1 has run on a cell,
            ' its value is already within 0 to 80.
            Me.NC_Relays(index) = dg_table(index, 1)
        Next index


    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Select Case Table_Version()
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
            Case Else

        End Select
    End Sub
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        ' in this table only one column is relevant col_num=1 for all rows
        Dim min_value = 0
        Dim max_value = 0
        Dim value = dg_table(row_num, col_num)

        ' An empty cell is restored to its last accepted value from help_array.
        If value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Non-numeric text, or text rejected by CheckMinus, is reverted silently with no message.
        If Not Utilities.CheckMinus(value) Or Not IsNumeric(value) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        min_value = 0
        max_value = 80

        ' An out-of-range value shows a message with the limits and reverts the cell. For example,
        ' 95 is rejected, while 40 is accepted and stored in help_array as the value to restore
        ' later.
        If Not Utilities.CheckMinMaxValue(value, min_value, max_value) Then
            Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)

        Else
            help_array(row_num, col_num) = value
        End If

    End Sub

End Class
