''' <summary>
''' Stores four layout bytes, one per scale position, and converts them to and from conv_buf for
''' table version 1. They are shown as a four-row grid: column 0 holds the position numbered 1 to 4,
''' and column 1 is a combo box with five options. Each byte is displayed as the label whose key
''' ends in its value, and UpdateStruct reads it back from the display grid. The default property
''' gives read access to one byte by position.
''' </summary>
Public Class ScaleLayout
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Indices 0 to 3. The copy, display and update loops index this array by row, so the four rows
    ''' set in SetRowsAndColsNum must match its size.
    ''' </summary>
    Private scale_layout(3) As Byte

    Public Sub New()
        m_intTableCommandID = 52
        Me._ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' An index outside 0 to 3 is caught, reported in a message box and answered with 0.
    ''' </summary>
    Default Public ReadOnly Property ScaleTypeLayout(ByVal i As Integer) As Byte
        Get
            Try
                Return scale_layout(i)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ScaleLayout::UpdateStructVer1")
                Return 0
            End Try
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub


    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim element_to_convert As Integer = 1

        Try
            ' Bytes go in index order, which fixes their layout in conv_buf.
            For i = 0 To 3
                DalnoMex.Utilities.ElementConverter(conv_buf, scale_layout(i), data_direction, element_to_convert, IsBigEndian)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ScaleLayout::CopyDataVer1")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try
            Dim i, j As Integer

            For i = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(i).HeaderText = CStr(Language("PPE_Scale_Layout" & i.ToString))
            Next
            'set 2 columns alignment to center
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

            dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell()
            ' Every row gets the same five options, keys PPE_Scale_Combo0 to PPE_Scale_Combo4.
            For i = 0 To m_intTableTotalRows - 1
                For j = 0 To 4
                    dg_display.ComboCellList(i, 1) = Language("PPE_Scale_Combo" & j)
                Next
            Next

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ScaleLayout::DisplayDataGrid")
            Return False
        End Try
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 4
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        Try
            For i = 0 To m_intTableTotalRows - 1
                ' Column 0 counts positions from 1, and column 1 maps a stored 2 to the label
                ' under PPE_Scale_Combo2.
                dg_table(i, 0) = i + 1
                dg_table(i, 1) = Language("PPE_Scale_Combo" & scale_layout(i))
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ScaleLayout::UpdateDataGridVer1")
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i As Integer
        Try
            For i = 0 To m_intTableTotalRows - 1
                ' Read from the display grid, not dg_table, and converted implicitly to Byte. A
                ' failure stops the loop and leaves the remaining positions as they were.
                scale_layout(i) = dg_display.Item(i, 1)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ScaleLayout::UpdateStructVer1")
        End Try
    End Sub
    ''' <summary>
    ''' No cell of this table is validated.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
    End Sub
End Class
