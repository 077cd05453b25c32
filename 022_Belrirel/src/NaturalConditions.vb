' Holds the natural-conditions record in nat_con and moves it between a byte buffer, a 12-row,
' two-column grid and back. CopyData hands each field to ElementConverter in a fixed sequence.
' ConvertDataFromStructureToDataTable writes the fields as display text into column 1.
' UpdateStruct parses the edited cells back into nat_con. Every public override acts only when
' Table_Version is 1, because the version 2 and 3 branches are empty. The constructor must
' allocate the structure's arrays before any of these methods index them.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Each array holds a pair of values at indexes 0 and 1, and the grid shows each pair in two
''' neighbouring rows.
''' </summary>
Friend Structure NaturalConditions_Struct

    Public Rain As Byte
    Public Dummy As Byte
    ''' <summary>
    ''' VBFixedArray(1) declares bounds 0 to 1 for fixed-length I/O but allocates nothing, so these
    ''' arrays stay Nothing until Initiailze runs.
    ''' </summary>
    <VBFixedArray(1)> Public Day() As Int16
    <VBFixedArray(1)> Public Time() As Int16
    <VBFixedArray(1)> Public Wind() As Single
    Public Temp_Band As Single
    <VBFixedArray(1)> Public Diff() As Single
    <VBFixedArray(1)> Public Out_Temp() As Single

    ''' <summary>
    ''' ReDim x(1) gives each array two elements, 0 and 1, which are the indexes CopyDataVer1 and
    ''' the grid methods use; any earlier contents are discarded.
    ''' </summary>
    Public Sub Initiailze()

        ReDim Day(1)
        ReDim Time(1)
        ReDim Wind(1)
        ReDim Diff(1)
        ReDim Out_Temp(1)

    End Sub

End Structure

Partial Public Class NaturalConditions
    Inherits cTable


    ''' <summary>
    ''' Single working copy of the record, which buffer transfers and grid edits all read and write.
    ''' </summary>
    Private nat_con As NaturalConditions_Struct

    Public Sub New()

        m_intTableCommandID = 36

        ' Must run before CopyData or the grid methods index Day, Time, Wind, Diff or Out_Temp,
        ' which would otherwise still be Nothing.
        nat_con.Initiailze()
        _ShowColumnsHeader = False

        m_strTableName = "Menu_1_5P"
        enable_send_to = True

    End Sub

    ''' <summary>
    ''' For any version other than 1 nothing is copied, and nat_con keeps its current values.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)


        ElseIf Table_Version = 2 Then


        ElseIf Table_Version = 3 Then

        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        Dim num_of_elements As Integer


        'rain
        num_of_elements = 1
        ' num_of_elements stays 1 for every call, so each pair is transferred as two separate
        ' calls. The calls follow the structure's declared field order (Rain, Dummy, Day, Time,
        ' Wind, Temp_Band, Diff, Out_Temp), not the grid's row order. Dummy is transferred but is
        ' never shown or edited.
        Call ElementConverter(conv_buf, nat_con.Rain, data_direction, num_of_elements, IsBigEndian)

        'dummy
        Call ElementConverter(conv_buf, nat_con.Dummy, data_direction, num_of_elements, IsBigEndian)

        'front end day
        Call ElementConverter(conv_buf, nat_con.Day(0), data_direction, num_of_elements, IsBigEndian)

        'front end day
        Call ElementConverter(conv_buf, nat_con.Day(1), data_direction, num_of_elements, IsBigEndian)

        'front end time
        'time component
        Call ElementConverter(conv_buf, nat_con.Time(0), data_direction, num_of_elements, IsBigEndian)

        'front end time
        'time component
        Call ElementConverter(conv_buf, nat_con.Time(1), data_direction, num_of_elements, IsBigEndian)

        'wind speed
        Call ElementConverter(conv_buf, nat_con.Wind(0), data_direction, num_of_elements, IsBigEndian)

        'wind speed
        Call ElementConverter(conv_buf, nat_con.Wind(1), data_direction, num_of_elements, IsBigEndian)

        'temperature band
        Call ElementConverter(conv_buf, nat_con.Temp_Band, data_direction, num_of_elements, IsBigEndian)

        'differential
        Call ElementConverter(conv_buf, nat_con.Diff(0), data_direction, num_of_elements, IsBigEndian)

        'differential
        Call ElementConverter(conv_buf, nat_con.Diff(1), data_direction, num_of_elements, IsBigEndian)

        Call ElementConverter(conv_buf, nat_con.Out_Temp(0), data_direction, num_of_elements, IsBigEndian)

        Call ElementConverter(conv_buf, nat_con.Out_Temp(1), data_direction, num_of_elements, IsBigEndian)

    End Sub


    ''' <summary>
    ''' Only version 1 returns a value; any other version reaches End Function and returns False,
    ''' the Boolean default.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)

        ElseIf Table_Version = 2 Then

        ElseIf Table_Version = 3 Then

        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True


        ' Rows 4 to 10 (Diff, Out_Temp, Temp_Band and Wind) show one decimal, so 21 is displayed
        ' as 21.0.
        dg_display.CellFormat(4, 1) = "{0:0.0}"
        dg_display.CellFormat(5, 1) = "{0:0.0}"
        dg_display.CellFormat(6, 1) = "{0:0.0}"
        dg_display.CellFormat(7, 1) = "{0:0.0}"
        dg_display.CellFormat(8, 1) = "{0:0.0}"
        dg_display.CellFormat(9, 1) = "{0:0.0}"
        dg_display.CellFormat(10, 1) = "{0:0.0}"


        ' Row 11 holds the rain choice as a combo cell whose list is set from the Combo0 and
        ' Combo1 language entries, the same key family UpdateDataGridVer1 builds from the Rain
        ' number.
        dg_display.CellPresentation(11, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.ComboCellList(11, 1) = Language("PPE_Natural_Conditions_Combo0")
        dg_display.ComboCellList(11, 1) = Language("PPE_Natural_Conditions_Combo1")

        Return True

    End Function

    ''' <summary>
    ''' The row count of 12 also bounds the label loop in UpdateDataGridVer1.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 1 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 12


        ElseIf Table_Version = 2 Then


        ElseIf Table_Version = 3 Then

        End If

    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)


        ElseIf Table_Version = 2 Then

        ElseIf Table_Version = 3 Then

        End If

    End Sub

    ''' <summary>
    ''' Column 0 gets labels and column 1 gets values converted for display. An exception anywhere
    ''' is swallowed, which leaves earlier rows filled and skips UpdateHelpArray.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)


        Try

            Dim cnt As Integer


            For cnt = 0 To m_intTableTotalRows - 1
                ' The labels come from the keys PPE_Natural_Conditions0 through
                ' PPE_Natural_Conditions11.
                dg_table(cnt, 0) = Language("PPE_Natural_Conditions" & cnt)
            Next

            dg_table(0, 1) = nat_con.Day(0)
            dg_table(1, 1) = nat_con.Day(1)

            dg_table(2, 1) = FromNumToTime(nat_con.Time(0))
            dg_table(3, 1) = FromNumToTime(nat_con.Time(1))

            dg_table(4, 1) = DiffToView(nat_con.Diff(0))
            dg_table(5, 1) = DiffToView(nat_con.Diff(1))

            dg_table(6, 1) = DiffToView(nat_con.Out_Temp(0))
            dg_table(7, 1) = DiffToView(nat_con.Out_Temp(1))

            dg_table(8, 1) = DiffToView(nat_con.Temp_Band)

            dg_table(9, 1) = WindSpeedViewOld(nat_con.Wind(0))
            dg_table(10, 1) = WindSpeedViewOld(nat_con.Wind(1))

            ' Rain picks the combo text by number; for example, Rain = 1 looks up
            ' PPE_Natural_Conditions_Combo1.
            dg_table(11, 1) = Language("PPE_Natural_Conditions_Combo" & nat_con.Rain)

            UpdateHelpArray(dg_table)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Any exception from the version 1 parse sets AbortTransmit to True instead of propagating.
    ''' Fields assigned before the failure keep their new values.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            Try
                UpdateStructVer1(dg_table, dg_display)
            Catch ex As Exception
                AbortTransmit = True
            End Try


        ElseIf Table_Version = 2 Then

        ElseIf Table_Version = 3 Then

        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        ' A value that fails to convert stops the remaining assignments, and the exception is
        ' passed to the caller, which cancels the transmission.
        Try

            nat_con.Day(0) = dg_table(0, 1)
            nat_con.Day(1) = dg_table(1, 1)

            ' Each grid row is converted back with the inverse of the helper used for display, so
            ' rows 2 to 10 must stay paired with the same helpers as in UpdateDataGridVer1.
            nat_con.Time(0) = FromTimeToNum(dg_table(2, 1))
            nat_con.Time(1) = FromTimeToNum(dg_table(3, 1))

            nat_con.Diff(0) = DiffToTransmit(dg_table(4, 1))
            nat_con.Diff(1) = DiffToTransmit(dg_table(5, 1))

            nat_con.Out_Temp(0) = DiffToTransmit(dg_table(6, 1))
            nat_con.Out_Temp(1) = DiffToTransmit(dg_table(7, 1))

            nat_con.Temp_Band = DiffToTransmit(dg_table(8, 1))

            nat_con.Wind(0) = WindSpeedTransmitOld(dg_table(9, 1))
            nat_con.Wind(1) = WindSpeedTransmitOld(dg_table(10, 1))

            ' Rain is read from dg_display, whereas every other field here is read from dg_table.
            nat_con.Rain = dg_display(11, 1)

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)


        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)


        ElseIf Table_Version = 2 Then

        ElseIf Table_Version = 3 Then

        End If

    End Sub

End Class
