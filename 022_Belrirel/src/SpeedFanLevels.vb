' Holds a 31 by 4 byte table of variable-fan speed percentages per level, one column for each of
' analog outputs 1 to 4, and moves it between a byte buffer, a grid and back, only for table
' version 1. The grid shows array rows 1 to 30 as grid rows 0 to 29: a level number in column 0,
' the four outputs in columns 1 to 4, and a computed capacity in column 5. Outputs not listed in
' the AnalogOutput object show as blank cells, are grayed and locked, and are saved as 0.
' ConvertDataFromStructureToDataTable fills the grid and help_array, ValueValidation checks each
' edit against help_array, and UpdateStruct writes the four output columns back. InitializeTable
' must first supply the AnalogOutput, FanAirCapacity and ventilation level objects.
Imports System.Windows.Forms.DataGridView
Imports DalnoMex
Imports SolnoLio

Public Class SpeedFanLevels
    Inherits SolnoLio.cTable

    'Class variables
    Private Const ARRAY_SIZE As Integer = 31
    ''' <summary>
    ''' Indexed (level, output); row 0 is converted but never shown, and output index c maps to
    ''' analog output c + 1.
    ''' </summary>
    Private speed_level(ARRAY_SIZE - 1, 3) As Byte
    Private dead_cell(3) As Boolean
    ''' <summary>
    ''' Set in PrepareGridForDisplay so the paint helpers can reach the grid rows.
    ''' </summary>
    Private my_dg As datagridDisplay

    ''' <summary>
    ''' Supplies the natural and tunnel level ranges used to color row headers.
    ''' </summary>
    Private m_objSys_VentilationLevels As Sys_VentilationLevels
    ''' <summary>
    ''' Lists which analog output numbers exist; AnalogExist reads it during display, loading and
    ''' saving.
    ''' </summary>
    Private m_objAnalogOutput As AnalogOutput
    ''' <summary>
    ''' Supplies the per-output capacity used to compute column 5.
    ''' </summary>
    Private m_objFanAirCapacity As FanAirCapacity
    Public Sub New()
        MyBase.new()

        ' Table identity and display settings read by the base class.
        m_intTableCommandID = 62
        _ShowColumnsHeader = True
        m_strTableName = "Menu_2_2P"
        enable_send_to = True
        m_boolShowVentPanel = True

    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i = 0 To _RelatedObjects.Count - 1
            ' Related objects are matched by runtime type name; a type with no match leaves its
            ' field Nothing.
            Select Case _RelatedObjects.Item(i).GetType.Name
                Case "AnalogOutput"
                    m_objAnalogOutput = _RelatedObjects.Item(i)
                Case "Sys_VentilationLevels"
                    m_objSys_VentilationLevels = _RelatedObjects.Item(i)
                Case "FanAirCapacity"
                    m_objFanAirCapacity = _RelatedObjects.Item(i)
            End Select
        Next

        m_structVentPanelProperties.NaturalHelperString = Language.Item("PP_NaturalLevel")
        m_structVentPanelProperties.TunnelHelperString = Language.Item("PP_TunnelLevel")
    End Sub

    ''' <summary>
    ''' Only version 1 is handled; for other versions the array is left untouched.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
       
        If (Table_Version = 1) Then
            CopyDataVer1(data_direction)
          
        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim rec_size As Integer = 1
        Try

            For i = 0 To ARRAY_SIZE - 1
                For z = 0 To 3
                    ' Moves one byte per call in row-major order, 31 × 4 = 124 bytes, including
                    ' row 0, which the grid never shows.
                    Utilities.ElementConverter(conv_buf, speed_level(i, z), data_direction, rec_size, IsBigEndian)
                Next

            Next

        Catch ex As Exception
            Throw

        End Try
    End Sub


    '-------------------------------------------
    'return false if no analog out column exist.
    '-------------------------------------------
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim counter As Integer = 0
        Try
            my_dg = dg_display

            ' The grid is hidden while columns are disabled and styled, and it is shown again only
            ' on the path that returns True.
            dg_display.TheDataGrid.Visible = False
            '-----------------------------
            'check analog out existence
            '-----------------------------
            For c = 0 To 3
                ' Outputs are checked by their numbers 1 to 4, which are also their grid columns.
                If AnalogExist(c + 1) = False Then
                    DisableColumn(c + 1, dg_display)
                    counter = counter + 1
                End If
            Next
            ' With all four outputs missing, nothing can be edited, so the user is told and False
            ' is returned; in that case the grid stays hidden.
            If counter = 4 Then
                MessageBox.Show(Language.Item("PPE_Massage_Var_Fan"))
                Return False
            End If
            dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PPE_Var_Fan_Level")

            ' Output columns are labeled by their number, the same number AnalogExist looks up.
            dg_display.TheDataGrid.Columns(1).HeaderText = "-1-"
            dg_display.TheDataGrid.Columns(2).HeaderText = "-2-"
            dg_display.TheDataGrid.Columns(3).HeaderText = "-3-"
            dg_display.TheDataGrid.Columns(4).HeaderText = "-4-"
            dg_display.TheDataGrid.Columns(5).HeaderText = Language.Item("PPE_Vent_Levels7")

            '---------------------------------
            'set default values to each column
            '---------------------------------
            For c = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(c) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnFormat(c) = "{0:0}"

            Next

            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            ' Column 5 is computed from the output columns and column 0 is the level number, so
            ' neither can be edited.
            dg_display.TheDataGrid.Columns(5).ReadOnly = True
            dg_display.TheDataGrid.Visible = True

            'Paint Helper lines
            PaintNatural()
            ' Tunnels are painted after the natural levels, so a row that is in both ranges ends
            ' up salmon.
            PaintTunnels()


            Return True
        Catch ex As Exception

            Return False
        End Try

    End Function

    Private Sub DisableColumn(num As Integer, ByRef dg_display As datagridDisplay)
        '----------------------------------------------
        'Set backcolor to lightgray and disable column
        ' if num = 1 ,disable the first analog output column 
        ' so each call will disable diffrent column.
        '----------------------------------------------

        For c = 0 To m_intTableTotalRows - 1
            ' The DataGridView indexer takes (column, row), so num selects the column and c walks
            ' every row.
            dg_display.TheDataGrid(num, c).Style.BackColor = Color.LightGray

        Next
        dg_display.TheDataGrid.Columns(num).ReadOnly = True

    End Sub

    Public Overrides Sub SetRowsAndColsNum()

        If (Table_Version = 1) Then
            SetRowsAndColsNumVer1()
        End If

    End Sub

    Private Sub SetRowsAndColsNumVer1()

        m_intTableTotalColumns = 6 'Level, 4 analog outputs and total capacity
        m_intTableTotalRows = 30

    End Sub

    '----------------------------------------------------------
    'Put the data from the array to the data grid.
    '----------------------------------------------------------
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


        If (Table_Version = 1) Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub
    '----------------------------------------------------------
    'Put the data from the array to the data grid.
    '----------------------------------------------------------
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        ' Running capacity sum for one row.
        Dim level_capacity As Single = 0
        Try

            For r = 0 To m_intTableTotalRows - 1
                dg_table(r, 0, -1) = r + 1
                For c = 0 To 3
                    ' Grid row r is level r + 1 and reads array row r + 1; grid column c + 1 is
                    ' output c + 1.
                    dg_table(r, c + 1, -1) = speed_level(r + 1, c)

                    ' A blank replaces the value of a missing output, which also keeps it out of
                    ' the capacity sum below and makes UpdateStructVer1 save 0.
                    If AnalogExist(c + 1) = False Then
                        dg_table(r, c + 1, -1) = " "
                    End If

                    'calculate only if '_d_' is numeric
                    If IsNumeric(dg_table(r, c + 1, -1)) Then
                        'Size sum of lines
                        level_capacity = level_capacity + (speed_level(r + 1, c) * m_objFanAirCapacity.m_sngVarSpeedCapacity(c)) / 100
                    End If

                Next
                ' Capacity is the sum of each speed percent times that output's capacity over 100;
                ' speeds 50 and 100 with capacities 2000 and 1000 give 1000 + 1000 = 2000.
                dg_table(r, 5, -1) = level_capacity
                ' level_capacity must be reset for each row, or each level would also include the capacity
                ' of all levels before it.
                level_capacity = 0
            Next

            ' Seeds help_array with the loaded values, blanks and capacities included, as the
            ' fallback for ValueValidation.
            MyBase.UpdateHelpArray(dg_table)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '----------------------------------------------------------
    'return true if analog number "num" exist in the project
    '----------------------------------------------------------
    Private Function AnalogExist(ByVal num As Integer) As Boolean
        ' Scans the first AnalogOutCount entries of AnalogOut for the output number; with a count
        ' of zero, every output reports missing.
        For i = 1 To m_objAnalogOutput.AnalogOutCount
            If m_objAnalogOutput.AnalogOut(i - 1) = num Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If (Table_Version = 1) Then
            UpdateStructVer1(dg_table, dg_display)
        End If

    End Sub

    '----------------------------------------------------------------------------------
    'update the data from dg_table,to the struct,before writing to the file or evice.
    '----------------------------------------------------------------------------------
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Try
            For r = 0 To m_intTableTotalRows - 1
                For c = 0 To 3
                    ' Blank cells belong to missing outputs and are saved as 0; other cells are
                    ' converted implicitly to Byte, and column 5 is not written back.
                    If dg_table(r, c + 1, -1) = " " Then
                        speed_level(r + 1, c) = 0
                    Else
                        speed_level(r + 1, c) = dg_table(r, c + 1, -1)
                    End If

                Next
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    'The validation procedure for numeric columns
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        If (Table_Version = 1) Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim CellMinValue As Object = 0
        Dim CellMaxValue As Object = 100

        ' Each failing check below restores help_array's value for the cell and exits; only the
        ' range failure shows a message.
        Dim latest_value = dg_table(row_num, col_num, -1)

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
            ' Values that fail CheckMinus or are not numeric are reverted silently.
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' The range is 0 to 100 percent; entering 120 shows the message and reverts the cell.
        If Not Utilities.CheckMinMaxValue(latest_value, CellMinValue, CellMaxValue) Then
            Utilities.ShowMinMaxMsg(Language.Item("PPE_Message3"), CellMinValue, CellMaxValue)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If


        ' The accepted value becomes the fallback for later rejected edits of this cell.
        help_array(row_num, col_num) = dg_table(row_num, col_num, -1)

    End Sub


    '-----------------------------------
    'paint the row header of each tunnel
    ' level in salmon
    '------------------------------------
    Private Sub PaintTunnels()
        Try

            ' A value of 0 or less means there are no tunnel levels, so the tunnel helper stays
            ' off.
            If m_objSys_VentilationLevels.FirstTunnelLevel <= 0 Then
                Exit Sub
            End If

            m_structVentPanelProperties.ShowTunnelHelper = True

            ' Tunnel rows run from FirstTunnelLevel to the last grid row; FirstTunnelLevel 20
            ' colors grid rows 19 to 29.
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

            ' Natural rows span FirstNaturalLevel to LastNaturalLevel inclusive, with level n at
            ' grid row n - 1.
            For r = m_objSys_VentilationLevels.FirstNaturalLevel - 1 To m_objSys_VentilationLevels.LastNaturalLevel - 1
                For i = 0 To m_intTableTotalColumns - 1
                    my_dg.TheDataGrid.Rows(r).HeaderCell.Style.BackColor = Color.LightGreen
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
