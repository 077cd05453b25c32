' Keeps a block of system settings, such as valve, auger, feed and baud values, in a fixed
' structure, and moves it between a byte buffer and a two-column grid of names and values.
' Table_Version chooses the layout. Version 1, and version 2 on a single-line unit, use ten grid
' rows. Version 2 on any other unit type adds Auger2Time and TravelTime as rows 10 and 11.
' CopyData fills or reads the structure from conv_buf. ConvertDataFromStructureToDataTable fills
' the grid and records accepted values in help_array. ValueValidation then checks each edit
' against help_array, and UpdateStruct writes the edited rows back before sending.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex

Public Class SysVar
    Inherits cRFS6Table

    ''' <summary>
    ''' Row count of the single-line layout. It is also the index of the first extra row
    ''' (Auger2Time) in the multi-line layout.
    ''' </summary>
    Private Const VAR_LINE As Integer = 10
    ''' <summary>
    ''' Row count of the version 2 multi-line layout: the ten shared rows plus Auger2Time and
    ''' TravelTime.
    ''' </summary>
    Private Const VAR_LINE_MULTI As Integer = 12
    ''' <summary>
    ''' Field order here is not the buffer order or the grid order. Each CopyDataVer method and each
    ''' grid method sets its own order.
    ''' </summary>
    Public Structure SysVar_Struct
        Dim ValveCloseTime As Byte
        Dim MaxAugerTime As Byte
        Dim HouseNumber As Byte
        Dim BaudRate As Byte
        Dim Optimize As Byte
        Dim NotEmptyTime As UInt16
        Dim MaxPortion As UInt16
        Dim SiloLowLimit As Single
        Dim FeedTime As Single
        Dim StopDiff As Single
        Dim Auger2Time As Int16
        Dim TravelTime As Int16
    End Structure


    Private m_structSysVar As SysVar_Struct
    Private m_dgt As datagridTable


    Public Sub New()

        ' Command ID 11 identifies this table to the cRFS6Table base.
        m_intTableCommandID = 11
        enable_send_to = True

    End Sub


    ''' <summary>
    ''' Any version other than 1 or 2 leaves both the structure and conv_buf untouched.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        ElseIf Table_Version = 2 Then

            CopyDataVer2(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim conv_buf_counter As Integer

        ' conv_buf_counter is one shared variable across every call, so the order of the calls is
        ' the byte order of the fields, starting at index 1. Version 1 carries ten fields and has
        ' no Auger2Time or TravelTime.
        conv_buf_counter = 1
        Utilities.ElementConverter(conv_buf, m_structSysVar.ValveCloseTime, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.MaxAugerTime, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.HouseNumber, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.BaudRate, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.Optimize, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.NotEmptyTime, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.MaxPortion, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.SiloLowLimit, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.FeedTime, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.StopDiff, data_direction, conv_buf_counter, IsBigEndian)
    End Sub

    ''' <summary>
    ''' Unlike the grid methods, this method does not check the unit type. Version 2 always carries
    ''' all twelve fields, even for a single-line unit.
    ''' </summary>
    Private Sub CopyDataVer2(data_direction As DalnoMex.DataDirection)
        Dim conv_buf_counter As Integer

        conv_buf_counter = 1
        Utilities.ElementConverter(conv_buf, m_structSysVar.ValveCloseTime, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.MaxAugerTime, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.HouseNumber, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.BaudRate, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.Optimize, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.NotEmptyTime, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.MaxPortion, data_direction, conv_buf_counter, IsBigEndian)
        ' Auger2Time and TravelTime sit between MaxPortion and SiloLowLimit in the buffer, so
        ' every later field moves compared with version 1.
        Utilities.ElementConverter(conv_buf, m_structSysVar.Auger2Time, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.TravelTime, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.SiloLowLimit, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.FeedTime, data_direction, conv_buf_counter, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structSysVar.StopDiff, data_direction, conv_buf_counter, IsBigEndian)
    End Sub
    ''' <summary>
    ''' Returns True and leaves the grid unchanged when the version is neither 1 nor 2.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        ElseIf Table_Version = 2 Then
            Return DisplayDataGridVer2(dg_display)
        End If
        Return True
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Return DisplayForSingle(dg_display)
    End Function
    ''' <summary>
    ''' Grid rows follow the order used by UpdateDataSingle: 0 MaxPortion, 1 MaxAugerTime, 2
    ''' NotEmptyTime, 3 SiloLowLimit, 4 FeedTime, 5 HouseNumber, 6 BaudRate, 7 StopDiff, 8 Optimize,
    ''' 9 ValveCloseTime.
    ''' </summary>
    Private Function DisplayForSingle(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("RFS_Sys_Var_Col0").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("RFS_Sys_Var_Col1").ToString
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Row 7 (StopDiff) shows three decimals, the same format its value gets when loaded.
        dg_display.CellFormat(7, 1) = "{0:0.000}"
        ' Rows 5 (HouseNumber) and 6 (BaudRate) are display only, and UpdateStructSingle never
        ' reads them back.
        dg_display.TheDataGrid.Rows(5).Cells(1).ReadOnly = True
        dg_display.TheDataGrid.Rows(6).Cells(1).ReadOnly = True

        ' Row 8 (Optimize) becomes a drop-down. Its choices come from the same RFS_SysVar_Combo
        ' keys used when the stored value is shown.
        dg_display.CellPresentation(8, 1) = New DataGridViewComboBoxCell

        dg_display.Item(0, 0) = Language("RFS_Sys_Var0")
        dg_display.Item(1, 0) = Language("RFS_Sys_Var1")
        dg_display.Item(2, 0) = Language("RFS_Sys_Var2")
        dg_display.Item(3, 0) = Language("RFS_Sys_Var3")
        dg_display.Item(4, 0) = Language("RFS_Sys_Var4")
        dg_display.Item(5, 0) = Language("RFS_Sys_Var5")
        dg_display.Item(6, 0) = Language("RFS_Sys_Var6")
        dg_display.Item(7, 0) = Language("RFS_Sys_Var7")
        dg_display.Item(8, 0) = Language("RFS_Sys_Var8")
        dg_display.Item(9, 0) = Language("RFS_Sys_Var9")

        dg_display.ComboCellList(8, 1) = Language("RFS_SysVar_Combo0")
        dg_display.ComboCellList(8, 1) = Language("RFS_SysVar_Combo1")
        dg_display.ComboCellList(8, 1) = Language("RFS_SysVar_Combo2")

        Return True
    End Function


    ''' <summary>
    ''' For a single-line unit this method reuses the ten-row layout. Otherwise it repeats that
    ''' layout and labels rows 10 and 11.
    ''' </summary>
    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean
        If m_enumRFS6Type = RFS6_TYPES.RFS6_SINGLE_LINE Then
            DisplayForSingle(dg_display)
            Return True
        End If
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("RFS_Sys_Var_Col0").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("RFS_Sys_Var_Col1").ToString
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.CellFormat(7, 1) = "{0:0.000}"
        dg_display.TheDataGrid.Rows(5).Cells(1).ReadOnly = True
        dg_display.TheDataGrid.Rows(6).Cells(1).ReadOnly = True

        dg_display.CellPresentation(8, 1) = New DataGridViewComboBoxCell

        dg_display.Item(0, 0) = Language("RFS_Sys_Var0")
        dg_display.Item(1, 0) = Language("RFS_Sys_Var1")
        dg_display.Item(2, 0) = Language("RFS_Sys_Var2")
        dg_display.Item(3, 0) = Language("RFS_Sys_Var3")
        dg_display.Item(4, 0) = Language("RFS_Sys_Var4")
        dg_display.Item(5, 0) = Language("RFS_Sys_Var5")
        dg_display.Item(6, 0) = Language("RFS_Sys_Var6")
        dg_display.Item(7, 0) = Language("RFS_Sys_Var7")
        dg_display.Item(8, 0) = Language("RFS_Sys_Var8")
        dg_display.Item(9, 0) = Language("RFS_Sys_Var9")
        dg_display.Item(VAR_LINE, 0) = Language("RFS_Sys_Var10")
        dg_display.Item(11, 0) = Language("RFS_Sys_Var11")

        dg_display.ComboCellList(8, 1) = Language("RFS_SysVar_Combo0")
        dg_display.ComboCellList(8, 1) = Language("RFS_SysVar_Combo1")
        dg_display.ComboCellList(8, 1) = Language("RFS_SysVar_Combo2")

        Return True
    End Function
    ''' <summary>
    ''' Two columns are always used: name and value. A version other than 1 or 2 leaves
    ''' m_intTableTotalRows as it was.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        If Table_Version = 1 Then
            m_intTableTotalRows = VAR_LINE
        ElseIf Table_Version = 2 Then
            If m_enumRFS6Type = RFS6_TYPES.RFS6_SINGLE_LINE Then
                m_intTableTotalRows = VAR_LINE
            Else
                m_intTableTotalRows = VAR_LINE_MULTI
            End If
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            UpdateDataSingle(dg_table)
        ElseIf Table_Version = 2 Then
            UpdateDataGridVer2(dg_table)
        End If
    End Sub


    ''' <summary>
    ''' Numbers are stored directly. BaudRate and Optimize are turned into language keys instead.
    ''' For example, BaudRate 2 looks up "RFS_Baud_Rate2" and Optimize 1 looks up
    ''' "RFS_SysVar_Combo1".
    ''' </summary>
    Private Sub UpdateDataSingle(ByRef dg_table As datagridTable)
        dg_table.AddData(m_structSysVar.MaxPortion, 0, 1)
        dg_table.AddData(m_structSysVar.MaxAugerTime, 1, 1)
        dg_table.AddData(m_structSysVar.NotEmptyTime, 2, 1)
        dg_table.AddData(m_structSysVar.SiloLowLimit, 3, 1)
        dg_table.AddData(m_structSysVar.FeedTime, 4, 1)
        dg_table.AddData(m_structSysVar.HouseNumber, 5, 1)
        dg_table.AddData(Language("RFS_Baud_Rate" & m_structSysVar.BaudRate), 6, 1)
        dg_table.AddData(String.Format("{0:0.000}", m_structSysVar.StopDiff), 7, 1)
        dg_table.AddData(Language("RFS_SysVar_Combo" & m_structSysVar.Optimize), 8, 1)
        dg_table.AddData(m_structSysVar.ValveCloseTime, 9, 1)

        ' Copies the freshly loaded values into help_array, so later validation has last-good
        ' values to fall back on.
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Fills the ten shared rows as UpdateDataSingle does, then rows 10 and 11, for multi-line
    ''' units only.
    ''' </summary>
    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        If m_enumRFS6Type = RFS6_TYPES.RFS6_SINGLE_LINE Then
            UpdateDataSingle(dg_table)
            Return
        End If
        dg_table.AddData(m_structSysVar.MaxPortion, 0, 1)
        dg_table.AddData(m_structSysVar.MaxAugerTime, 1, 1)
        dg_table.AddData(m_structSysVar.NotEmptyTime, 2, 1)
        dg_table.AddData(m_structSysVar.SiloLowLimit, 3, 1)
        dg_table.AddData(m_structSysVar.FeedTime, 4, 1)
        dg_table.AddData(m_structSysVar.HouseNumber, 5, 1)
        dg_table.AddData(Language("RFS_Baud_Rate" & m_structSysVar.BaudRate), 6, 1)
        dg_table.AddData(String.Format("{0:0.000}", m_structSysVar.StopDiff), 7, 1)
        dg_table.AddData(Language("RFS_SysVar_Combo" & m_structSysVar.Optimize), 8, 1)
        dg_table.AddData(m_structSysVar.ValveCloseTime, 9, 1)

        dg_table.AddData(m_structSysVar.Auger2Time, VAR_LINE, 1)
        dg_table.AddData(m_structSysVar.TravelTime, 11, 1)

        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Reads the grid back into the structure, relying on implicit conversion of each cell's Object
    ''' to the field type. HouseNumber and BaudRate are skipped because those rows are read-only.
    ''' </summary>
    Private Sub UpdateStructSingle(ByVal dg_table As datagridTable, dg_display As datagridDisplay)
        m_structSysVar.MaxPortion = dg_table(0, 1, -1)
        m_structSysVar.MaxAugerTime = dg_table(1, 1, -1)
        m_structSysVar.NotEmptyTime = dg_table(2, 1, -1)
        m_structSysVar.SiloLowLimit = dg_table(3, 1, -1)
        m_structSysVar.FeedTime = dg_table(4, 1, -1)
        m_structSysVar.StopDiff = dg_table(7, 1, -1)
        ' Optimize is read from the display rather than from dg_table, because row 8 holds a combo
        ' cell.
        m_structSysVar.Optimize = dg_display.Item(8, 1)
        m_structSysVar.ValveCloseTime = dg_table(9, 1, -1)
    End Sub

    ''' <summary>
    ''' AbortTransmit is not set here, so it keeps the value the caller passed in.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructSingle(dg_table, dg_display)
        ElseIf Table_Version = 2 Then
            UpdateStructVer2(dg_table, dg_display)
        End If
    End Sub
    ''' <summary>
    ''' Matches UpdateDataGridVer2: a single-line unit takes the ten-row path, and other units also
    ''' read rows 10 and 11.
    ''' </summary>
    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable, dg_display As datagridDisplay)
        If m_enumRFS6Type = RFS6_TYPES.RFS6_SINGLE_LINE Then
            UpdateStructSingle(dg_table, dg_display)
            Return
        End If
        m_structSysVar.MaxPortion = dg_table(0, 1, -1)
        m_structSysVar.MaxAugerTime = dg_table(1, 1, -1)
        m_structSysVar.NotEmptyTime = dg_table(2, 1, -1)
        m_structSysVar.SiloLowLimit = dg_table(3, 1, -1)
        m_structSysVar.FeedTime = dg_table(4, 1, -1)
        m_structSysVar.StopDiff = dg_table(7, 1, -1)
        m_structSysVar.Optimize = dg_display.Item(8, 1)
        m_structSysVar.ValveCloseTime = dg_table(9, 1, -1)

        m_structSysVar.Auger2Time = dg_table(VAR_LINE, 1, -1)
        m_structSysVar.TravelTime = dg_table(11, 1, -1)
    End Sub

    ''' <summary>
    ''' Called for each edited cell. An edit that is rejected is replaced by the value stored in
    ''' help_array.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            ValueValidationSingle(row_num, col_num, dg_table)
        ElseIf Table_Version = 2 Then
            ValueValidationVer2(row_num, col_num, dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Accepted values are saved into help_array, so the next rejected edit falls back to the most
    ''' recent good value, not the value first loaded.
    ''' </summary>
    Private Sub ValueValidationSingle(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim new_data As Object
        new_data = dg_table(row_num, col_num, -1)

        ' The Optimize combo can only hold its listed choices, so no range check is done.
        If row_num = 8 Then 'Optimize
            Return
        End If


        ' If either the CheckMinus check or the numeric check fails, the old value is restored
        ' without a message. Only out-of-range numbers trigger the min/max message below.
        If Not Utilities.CheckMinus(new_data) Or Not IsNumeric(new_data) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Return
        End If

        ' Bounds by row. For example, entering 1200 in row 2 (NotEmptyTime) is above 1000, so the
        ' message is shown and the previous value is restored. Rows 5 and 6 have no case and keep
        ' bounds of 0 and 0; those cells are read-only.
        Select Case row_num
            Case 0, 1
                min_value = 0
                max_value = 60
            Case 2
                min_value = 0
                max_value = 1000
            Case 3
                min_value = 0
                max_value = 65000
            Case 4
                min_value = 0
                max_value = 6500
            Case 7
                ' StopDiff bounds are passed as the formatted strings "0.000" and "8.000", to
                ' match the three-decimal text shown in that row.
                min_value = String.Format("{0:0.000}", 0)
                max_value = String.Format("{0:0.000}", 8)
            Case 9
                min_value = 0
                max_value = 30
        End Select

        ' The message and the restored value share min_value and max_value, so the user sees the
        ' same limits that were checked.
        If Utilities.CheckMinMaxValue(new_data, min_value, max_value) = False Then
            Utilities.ShowMinMaxMsg(Language("RFS_Msg0"), min_value, max_value)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = new_data
        End If
    End Sub
    ''' <summary>
    ''' Same checks as ValueValidationSingle, plus rows 10 and 11. A single-line unit goes to the
    ''' ten-row version, where rows 10 and 11 do not exist.
    ''' </summary>
    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If m_enumRFS6Type = RFS6_TYPES.RFS6_SINGLE_LINE Then
            ValueValidationSingle(row_num, col_num, dg_table)
            Return
        End If
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim new_data As Object
        new_data = dg_table(row_num, col_num, -1)

        If row_num = 8 Then 'Optimize
            Return
        End If


        If Not Utilities.CheckMinus(new_data) Or Not IsNumeric(new_data) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Return
        End If

        Select Case row_num
            Case 0, 1
                min_value = 0
                max_value = 60
            Case 2
                min_value = 0
                max_value = 1000
            Case 3
                min_value = 0
                max_value = 65000
            Case 4
                min_value = 0
                max_value = 6500
            Case 7
                min_value = String.Format("{0:0.000}", 0)
                max_value = String.Format("{0:0.000}", 8)
            Case 9
                min_value = 0
                max_value = 30
            ' Auger2Time and TravelTime both accept 0 to 999. Those fields are Int16 in the
            ' structure, so this range fits without overflow.
            Case 10, 11
                min_value = 0
                max_value = 999

        End Select

        ' If the value passes, help_array is updated so this value becomes the fallback for the
        ' next rejected edit in this cell.
        If Utilities.CheckMinMaxValue(new_data, min_value, max_value) = False Then
            Utilities.ShowMinMaxMsg(Language("RFS_Msg0"), min_value, max_value)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = new_data
        End If
    End Sub


End Class
