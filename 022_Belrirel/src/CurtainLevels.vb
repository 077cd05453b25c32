' Holds a 31 by 12 byte table of curtain levels and moves it between a byte buffer, an editable
' grid and back, and only for table version 4; for other versions the overrides have no effect.
' CopyData converts the whole array one byte at a time. The grid shows only array rows 1 to 30, as
' grid rows 0 to 29, with a read-only level number in column 0 and array columns 0 to 11 in grid
' columns 1 to 12. ConvertDataFromStructureToDataTable fills the grid and seeds help_array,
' ValueValidation checks each edit against help_array, and UpdateStruct writes the grid back into
' the array. InitializeTable has to run before display, because the row painting reads the
' ventilation levels object it picks up.
Imports DalnoMex
Imports SolnoLio

Public Class CurtainLevels
    Inherits SolnoLio.cTable
    'Class variables
    Private Const ARRAY_SIZE As Short = 31
    ''' <summary>
    ''' Indexed (row, column); row 0 is converted by CopyData but is never shown or edited, because
    ''' the grid starts at array row 1.
    ''' </summary>
    Private vc_levels(ARRAY_SIZE - 1, 11) As Byte
    ''' <summary>
    ''' Taken from the related objects in InitializeTable; supplies the natural and tunnel level
    ''' ranges used to color row headers.
    ''' </summary>
    Private m_objSys_VentilationLevels As Sys_VentilationLevels
   
    ''' <summary>
    ''' Kept from DisplayDataGridVer4 so the paint helpers can reach the grid rows.
    ''' </summary>
    Private my_dg As datagridDisplay

    Public Sub New()
        MyBase.new()
        ' Settings read by the base class; the record size of one byte matches the single-byte
        ' elements that CopyDataVer4 converts.
        m_intTableCommandID = 42
        _ShowColumnsHeader = True
        m_strTableName = "Menu_2_3P"
        enable_send_to = True
        m_intRecordSize = 1  'one byte
        m_boolShowVentPanel = True


    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Matches related objects by runtime type name; if none matches, the field stays Nothing,
        ' and if several match, the last one is kept.
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(i).GetType.Name
                Case "Sys_VentilationLevels"
                    m_objSys_VentilationLevels = _RelatedObjects.Item(i)
                  
            End Select
        Next

        ' Labels shown by the ventilation panel for the light green and salmon row headers.
        m_structVentPanelProperties.NaturalHelperString = Language.Item("PP_NaturalLevel")
        m_structVentPanelProperties.TunnelHelperString = Language.Item("PP_TunnelLevel")
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If (Table_Version = 4) Then
            CopyDataVer4(data_direction)
        End If
    

    End Sub

    Private Sub CopyDataVer4(ByVal data_direction As DataDirection)
        Dim rec_size As Integer = 1

        Try
            For r = 0 To ARRAY_SIZE - 1
                For c = 0 To 11
                    ' Each call moves one byte between conv_buf and the array in the given
                    ' direction, in row-major order, so a table is 31 × 12 = 372 bytes.
                    Utilities.ElementConverter(conv_buf, vc_levels(r, c), data_direction, rec_size, IsBigEndian)
                Next
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean


        If (Table_Version = 4) Then
            Return DisplayDataGridVer4(dg_display)
        End If
        
    End Function

    Private Function DisplayDataGridVer4(ByRef dg_display As datagridDisplay) As Boolean
        Try
            my_dg = dg_display

            ' Header text is looked up per index, so column 3 uses the key PPE_Curtain_Level3; the
            ' format {0:0} shows whole numbers.
            For c = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(c) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(c).HeaderText = Language.Item("PPE_Curtain_Level" & c)
                dg_display.ColumnFormat(c) = "{0:0}"

            Next
            ' Column 0 holds the level number, so it is locked and frozen to stay visible while
            ' scrolling across the twelve value columns.
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            'Paint Helper lines
            PaintNatural()
            ' Tunnels are painted after natural levels, so a row that is in both ranges ends up
            ' salmon.
            PaintTunnels()

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function


    Public Overrides Sub SetRowsAndColsNum()

        If (Table_Version = 4) Then
            ' Thirty visible levels plus the level-number column; array row 0 stays outside the
            ' grid.
            m_intTableTotalRows = 30
            m_intTableTotalColumns = 13
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


        If (Table_Version = 4) Then
            UpdateDataGridVer4(dg_table)
        End If

    End Sub
    '----------------------------------------------------------
    'Put the data from the struct to the data grid.
    '----------------------------------------------------------
    Private Sub UpdateDataGridVer4(ByRef dg_table As datagridTable)
        Try

            For r = 0 To m_intTableTotalRows - 1
                ' Grid row r shows level r + 1 and reads array row r + 1, so grid row 0 holds
                ' level 1 from array row 1.
                dg_table(r, 0, -1) = r + 1
                For c = 1 To m_intTableTotalColumns - 1
                    dg_table(r, c, -1) = vc_levels(r + 1, c - 1)
                Next
            Next

            ' Copies the loaded grid into help_array, which ValueValidation uses as the last
            ' accepted value of each cell.
            MyBase.UpdateHelpArray(dg_table)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If (Table_Version = 4) Then
            UpdateStructVer4(dg_table, dg_display)
        End If

    End Sub

    '----------------------------------------------------------------------------------
    'update the data from dg_table,to the struct,before writing to the file or Device.
    '----------------------------------------------------------------------------------
    Private Sub UpdateStructVer4(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        '----------------------------------------
        'column 0 contains the level number
        'so start from columns 1 to max columns
        '----------------------------------------
        Try

            For r = 0 To m_intTableTotalRows - 1
                For c = 1 To m_intTableTotalColumns - 1
                    ' Validation keeps edited cells between 0 and 100, which fits a byte; starting
                    ' at column 1 skips the level-number column.
                    vc_levels(r + 1, c - 1) = CByte(dg_table(r, c, -1))
                Next
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        If (Table_Version = 4) Then
            ValueValidationVer4(row_num, col_num, dg_table)
        End If
    End Sub


    Private Sub ValueValidationVer4(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim CellMinValue As Object = 0
        Dim CellMaxValue As Object = 100

        ' Each failing check below restores the cell from help_array and exits, so a rejected edit
        ' shows the previous accepted value again.
        Dim latest_value = dg_table(row_num, col_num, -1)
        Try
            '-------------------------------------
            'if null string ,remain previous data
            '-------------------------------------
            If latest_value.ToString = "" Then
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)

                Exit Sub
            End If

            '---------------------
            'not number disconnect
            '---------------------
            If Not Utilities.CheckMinus(latest_value) Or Not IsNumeric(latest_value) Then
                ' Values that fail CheckMinus or are not numeric are reverted without a message.
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If

            ' Only the range check tells the user, quoting 0 to 100; entering 150 shows the
            ' message and reverts the cell.
            If Not Utilities.CheckMinMaxValue(latest_value, CellMinValue, CellMaxValue) Then
                Utilities.ShowMinMaxMsg(Language.Item("PPE_Message3"), CellMinValue, CellMaxValue)
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If


            ' An accepted value becomes the new fallback for later rejected edits of that cell.
            help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '-----------------------------------
    'paint the row header of each tunnel
    ' level in salmon
    '------------------------------------
    Private Sub PaintTunnels()
        Try

            ' A first tunnel level of 0 or less means there are no tunnel rows, so the tunnel
            ' helper stays hidden.
            If m_objSys_VentilationLevels.FirstTunnelLevel <= 0 Then
                Exit Sub
            End If

            m_structVentPanelProperties.ShowTunnelHelper = True

            ' Rows from the first tunnel level to the last grid row are tunnel rows;
            ' FirstTunnelLevel 25 colors grid rows 24 to 29, which are levels 25 to 30.
            For r = m_objSys_VentilationLevels.FirstTunnelLevel - 1 To m_intTableTotalRows - 1
                For i = 0 To m_intTableTotalColumns - 1
                    my_dg.TheDataGrid.Rows(r).HeaderCell.Style.BackColor = Color.Salmon
                Next
            Next
        Catch ex As Exception
        End Try

    End Sub

    '-----------------------------------
    'paint the row header of each natural
    ' level in light green
    '------------------------------------
    Private Sub PaintNatural()
        Try

            If m_objSys_VentilationLevels.FirstNaturalLevel <= 0 Then
                Exit Sub
            End If

            m_structVentPanelProperties.ShowNaturalHelper = True

            ' Natural rows run from FirstNaturalLevel to LastNaturalLevel inclusive; with First 1
            ' and Last 4, grid rows 0 to 3 turn light green.
            For r = m_objSys_VentilationLevels.FirstNaturalLevel - 1 To m_objSys_VentilationLevels.LastNaturalLevel - 1
                For i = 0 To m_intTableTotalColumns - 1
                    my_dg.TheDataGrid.Rows(r).HeaderCell.Style.BackColor = Color.LightGreen
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
