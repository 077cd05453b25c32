' Holds one natural program of entry conditions and curtain operations and moves it between a byte
' buffer, a two-column grid table and a display grid. CopyData moves the fields between conv_buf
' and m_structNaturalProgram in a fixed order chosen by Table_Version.
' ConvertDataFromStructureToDataTable then lays out one labelled row per field and records header,
' decimal and combo rows in shared lists, which PrepareGridForDisplay later applies to the display
' grid. UpdateStruct reads edited values back by each row's property name and sets AbortTransmit
' if any read throws. Versions 1, 2 and 66 carry one minimum curtain position, while every other
' version carries a from-day and a to-day minimum instead.
Imports DalnoMex
Public Class NaturalProgram
    Inherits cPlatinumProTable


    Protected header_rows() As Byte
    ''' <summary>
    ''' Grid row numbers that PrepareGridForDisplay marks as headers; the UpdateDataGrid methods
    ''' fill it.
    ''' </summary>
    Protected header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Combo cell definitions added through define_grid_cell_combo and read back as combo_def when
    ''' the display grid is prepared.
    ''' </summary>
    Protected combo_rows As New List(Of Object)
    ''' <summary>
    ''' Row numbers whose value column is shown with one decimal place.
    ''' </summary>
    Protected Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Display texts for the Wind_Rain_Effect combo, where position 0 and 1 match the stored byte,
    ''' so InitializeTable must fill it before PrepareGridForDisplay reads it.
    ''' </summary>
    Protected m_strListWindRainEffect As New List(Of String)
    ''' <summary>
    ''' Whole table image: the conditions block and then the operations block, the same order
    ''' CopyData moves them in.
    ''' </summary>
    Private Structure NATURAL_PROGRAM
        Dim NATURAL_CONDITIONS As Natural_Condition
        Dim NATURAL_OPERATIONS As Natural_Operation
    End Structure
    ''' <summary>
    ''' Entry window for the program: outside temperature offsets, wind speed limits, and a day and
    ''' time range. The times are held as numbers and shown through FromNumToTime, the offsets pass
    ''' through DiffToView for display and the speeds through WindSpeedView.
    ''' </summary>
    Private Structure Natural_Condition
        Dim Low_Out_Temp_Target_Diff As Single
        Dim High_Out_Temp_Target_Diff As Single
        Dim Min_Wind_Speed_to_Enter As Single
        Dim Max_Wind_Speed_to_Exit As Single
        Dim Min_Speed_For_Tunnel_Temp As Single
        Dim From_Day As Short
        Dim To_Day As Short
        Dim From_Time As Short
        Dim To_Time As Short
    End Structure
    ''' <summary>
    ''' Min_Curtain_Position is edited only under table versions 1, 2 and 66, and
    ''' From_Day_Min_Curtain_Position and To_Day_Min_Curtain_Position only under the other versions;
    ''' the fields a version does not edit keep whatever they last held. Wind_Rain_Effect indexes
    ''' the two yes/no texts.
    ''' </summary>
    Private Structure Natural_Operation
        Dim Low_Temp_Target_Diff As Single
        Dim High_Temp_Target_Diff As Single
        Dim Stage_Delay As Short
        Dim Step_size As Byte
        Dim Min_Curtain_Position As Byte

        Dim From_Day_Min_Curtain_Position As Byte
        Dim To_Day_Min_Curtain_Position As Byte

        Dim Max_Curtain_Position As Byte
        Dim Wind_Rain_Effect As Byte
    End Structure


    ''' <summary>
    ''' Single instance shared by CopyData, the grid builders and UpdateStruct; both the buffer and
    ''' the grid go through it.
    ''' </summary>
    Dim m_structNaturalProgram As NATURAL_PROGRAM
    ''' <summary>
    ''' Set by either UpdateStruct helper when reading a row throws; UpdateStruct clears it first,
    ''' so an earlier failure cannot block a later send.
    ''' </summary>
    Private m_blnStructReadFailed As Boolean
    ''' <summary>
    ''' Fixes the table's identity for the base class: its command ID, its name, a hidden column
    ''' header and send-to enabled.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 224
        _ShowColumnsHeader = False
        enable_send_to = True
        m_strTableName = "NaturalProgram"
    End Sub
    ''' <summary>
    ''' Base initialization runs first. The two Language entries are then appended in order, so
    ''' index 0 is PP_Yes_No0 and index 1 is PP_Yes_No1, matching the key built from
    ''' Wind_Rain_Effect in UpdateDataGridOperation.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_strListWindRainEffect.Add(Language("PP_Yes_No0"))
        m_strListWindRainEffect.Add(Language("PP_Yes_No1"))
    End Sub
    ''' <summary>
    ''' Chooses the buffer layout by Table_Version: versions 1, 2 and 66 use the 16-field layout and
    ''' any other value the 18-field layout. The grid builders and UpdateStructOperation branch on
    ''' the same versions, so a new version has to be placed the same way in all three Select Case
    ''' blocks.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Select Case Table_Version
            Case 1, 2, 66
                CopyDataVer2(data_direction)
            Case Else
                CopyDataVer3(data_direction)
        End Select
    End Sub
    ''' <summary>
    ''' Moves the fields one at a time between conv_buf and the structure in the given direction.
    ''' The shared buf_index, starting at 1, is handed to every call, so the call order alone fixes
    ''' each field's place in the buffer and must not be rearranged.
    ''' </summary>
    Sub CopyDataVer2(data_direction As DataDirection)
        Dim buf_index As Integer = 1
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.Low_Out_Temp_Target_Diff, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.High_Out_Temp_Target_Diff, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.Min_Wind_Speed_to_Enter, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.Max_Wind_Speed_to_Exit, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.Min_Speed_For_Tunnel_Temp, data_direction, buf_index)
        ' The days and times follow the speeds in the buffer but come first in the grid; the grid
        ' rows are matched by name, so the two orders are independent.
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.From_Day, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.To_Day, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.From_Time, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.To_Time, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.Low_Temp_Target_Diff, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.High_Temp_Target_Diff, data_direction, buf_index)

        ' Stage_Delay precedes Step_size in the buffer, the reverse of their grid order.
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.Stage_Delay, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.Step_size, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.Min_Curtain_Position, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.Max_Curtain_Position, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.Wind_Rain_Effect, data_direction, buf_index)
    End Sub

    ''' <summary>
    ''' Same as CopyDataVer2 except that From_Day_Min_Curtain_Position and
    ''' To_Day_Min_Curtain_Position are moved between Min_Curtain_Position and Max_Curtain_Position,
    ''' so every later field sits further into the buffer. Min_Curtain_Position is still carried
    ''' although these versions neither show nor edit it, so it passes through unchanged.
    ''' </summary>
    Sub CopyDataVer3(data_direction As DataDirection)
        Dim buf_index As Integer = 1
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.Low_Out_Temp_Target_Diff, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.High_Out_Temp_Target_Diff, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.Min_Wind_Speed_to_Enter, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.Max_Wind_Speed_to_Exit, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.Min_Speed_For_Tunnel_Temp, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.From_Day, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.To_Day, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.From_Time, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_CONDITIONS.To_Time, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.Low_Temp_Target_Diff, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.High_Temp_Target_Diff, data_direction, buf_index)

        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.Stage_Delay, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.Step_size, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.Min_Curtain_Position, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.From_Day_Min_Curtain_Position, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.To_Day_Min_Curtain_Position, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.Max_Curtain_Position, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structNaturalProgram.NATURAL_OPERATIONS.Wind_Rain_Effect, data_direction, buf_index)
    End Sub

    ''' <summary>
    ''' Applies the lists built by ConvertDataFromStructureToDataTable, so it must run after that
    ''' method. The label column is made left-aligned and read-only and the value column centred;
    ''' then the combo rows become combo cells and get their texts, the header rows are marked and
    ''' the decimal rows are formatted.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True


        ' Every combo cell not already on the grid is created in a first pass, before any choice
        ' list is filled.
        Dim ind As Integer
        Dim cell_combo As combo_def
        For ind = 0 To combo_rows.Count - 1
            cell_combo = combo_rows(ind)
            If Not cell_combo.ComboAlreadyAddedToGrid Then
                dg_display.CellPresentation(cell_combo.grid_row, 1) = New DataGridViewComboBoxCell()
            End If
        Next

        ' Choice texts are chosen by combo name, and only PP_Yes_No is handled, so other names add
        ' nothing. Exceptions are caught per combo, so one failing combo does not stop the rest
        ' from being filled.
        For ind = 0 To combo_rows.Count - 1
            cell_combo = combo_rows(ind)
            Try

                If Not cell_combo.ComboAlreadyAddedToGrid Then
                    ' i runs from 0 to nof_combo_rows inclusive and picks texts from
                    ' m_strListWindRainEffect in order, so a text's position in the list equals
                    ' the byte it stands for.
                    For i = 0 To cell_combo.nof_combo_rows
                        Select Case cell_combo.name
                            Case "PP_Yes_No"
                                dg_display.ComboCellList(cell_combo.grid_row, 1) = m_strListWindRainEffect(i)
                        End Select
                    Next
                End If
            Catch ex As Exception
            End Try

        Next
        ' Header rows are marked in column 0, the label column.
        For ind = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(ind), 0)
        Next
        ' The format {0:0.0} shows one decimal place, so a value of 2 appears as 2.0.
        For ind = 0 To Decimal_rows.Count - 1
            dg_display.CellFormat(Decimal_rows(ind), 1) = "{0:0.0}"
        Next
        Return True
    End Function
    ''' <summary>
    ''' Five columns exist, but only the first two are shown: column 0 holds the label text and
    ''' column 1 the value.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub
    ''' <summary>
    ''' Builds the grid table from m_structNaturalProgram, condition rows first and then operation
    ''' rows. The row counter and list indices are passed by reference through both builders, so the
    ''' operation rows continue where the condition rows stopped. The help array is updated last,
    ''' once every row exists.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim Details_num As Integer = 0
        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim Decimal_row_index As Integer = 0
        UpdateDataGridCondition(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdateDataGridOperation(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        MyBase.UpdateHelpArray(dg_table)

    End Sub
    ''' <summary>
    ''' Adds a header row and then nine value rows. Each value row gets its label in column 0, its
    ''' converted value in column 1, and a property name that UpdateStructCondition later uses to
    ''' find it, so the names here and there must match exactly. With row_num starting at 0, the
    ''' header is row 0 and From_Day through Min_Speed_For_Tunnel_Temp are rows 1 to 9.
    ''' </summary>
    Protected Sub UpdateDataGridCondition(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            ' The header's row number is recorded before increase moves row_num on, so the label
            ' written next lands in that same row.
            header_rows_list.Insert(increase(header_row_index), row_num)
            .CellTextValue(increase(row_num), 0) = Language.Item("NatCondition.Header").ToString().ToUpper
            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatCondition.FromDay")
            .CellValueVariantAsIs(row_num, 1) = m_structNaturalProgram.NATURAL_CONDITIONS.From_Day
            .CellRelatedProperty(row_num, 1) = "NatCondition.FromDay"
            ' increase is applied in the last statement of each block, so every earlier statement
            ' in the block writes to the row just added.
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)

            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatCondition.ToDay")
            .CellValueVariantAsIs(row_num, 1) = m_structNaturalProgram.NATURAL_CONDITIONS.To_Day
            .CellRelatedProperty(row_num, 1) = "NatCondition.ToDay"
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)

            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatCondition.From_Time")
            ' Times are turned into display form here and turned back with FromTimeToNum in
            ' UpdateStructCondition.
            .CellValueVariantAsIs(row_num, 1) = FromNumToTime(m_structNaturalProgram.NATURAL_CONDITIONS.From_Time)
            .CellRelatedProperty(row_num, 1) = "NatCondition.From_Time"
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)

            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatCondition.To_Time")
            .CellValueVariantAsIs(row_num, 1) = FromNumToTime(m_structNaturalProgram.NATURAL_CONDITIONS.To_Time)
            .CellRelatedProperty(row_num, 1) = "NatCondition.To_Time"
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)

            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatCondition.Low_Out_Temp_Target_Diff")
            .CellValueVariantAsIs(row_num, 1) = DiffToView(m_structNaturalProgram.NATURAL_CONDITIONS.Low_Out_Temp_Target_Diff)
            .CellRelatedProperty(row_num, 1) = "NatCondition.Low_Out_Temp_Target_Diff"
            ' Temperature offsets are always shown with one decimal, so rows 5 and 6 join
            ' Decimal_rows.
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)

            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatCondition.High_Out_Temp_Target_Diff")
            .CellValueVariantAsIs(row_num, 1) = DiffToView(m_structNaturalProgram.NATURAL_CONDITIONS.High_Out_Temp_Target_Diff)
            .CellRelatedProperty(row_num, 1) = "NatCondition.High_Out_Temp_Target_Diff"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)

            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatCondition.Min_Wind_Speed_to_Enter")
            .CellValueVariantAsIs(row_num, 1) = WindSpeedView(m_structNaturalProgram.NATURAL_CONDITIONS.Min_Wind_Speed_to_Enter)
            .CellRelatedProperty(row_num, 1) = "NatCondition.Min_Wind_Speed_to_Enter"
            ' Speeds get one decimal place only in km/h, m/s, ft/s and mph; any other SpeedUnit
            ' keeps the row out of Decimal_rows.
            Select Case m_objProgramSetup.SpeedUnit
                Case SpeedUnits.KMH, SpeedUnits.MS, SpeedUnits.FTS, SpeedUnits.MPH
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            End Select
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)


            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatCondition.Max_Wind_Speed_to_Exit")
            .CellValueVariantAsIs(row_num, 1) = WindSpeedView(m_structNaturalProgram.NATURAL_CONDITIONS.Max_Wind_Speed_to_Exit)
            .CellRelatedProperty(row_num, 1) = "NatCondition.Max_Wind_Speed_to_Exit"
            Select Case m_objProgramSetup.SpeedUnit
                Case SpeedUnits.KMH, SpeedUnits.MS, SpeedUnits.FTS, SpeedUnits.MPH
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            End Select
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)

            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatCondition.Min_Speed_For_Tunnel_Temp")
            .CellValueVariantAsIs(row_num, 1) = WindSpeedView(m_structNaturalProgram.NATURAL_CONDITIONS.Min_Speed_For_Tunnel_Temp)
            .CellRelatedProperty(row_num, 1) = "NatCondition.Min_Speed_For_Tunnel_Temp"
            Select Case m_objProgramSetup.SpeedUnit
                Case SpeedUnits.KMH, SpeedUnits.MS, SpeedUnits.FTS, SpeedUnits.MPH
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            End Select
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)


        End With
    End Sub

    ''' <summary>
    ''' Continues from the row after the last condition row. With the conditions ending at row 9,
    ''' the operation header is row 10, the temperature offsets rows 11 and 12, the step size row 13
    ''' and the delay row 14. Versions 1, 2 and 66 then use row 15 for the single minimum position,
    ''' other versions rows 15 and 16 for the from-day and to-day minimums, and the maximum position
    ''' and wind and rain rows follow.
    ''' </summary>
    Protected Sub UpdateDataGridOperation(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .CellTextValue(increase(row_num), 0) = Language.Item("NatOperation.Header").ToString().ToUpper
            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatOperation.Low_Temp_Target_Diff")
            .CellValueVariantAsIs(row_num, 1) = DiffToView(m_structNaturalProgram.NATURAL_OPERATIONS.Low_Temp_Target_Diff)
            .CellRelatedProperty(row_num, 1) = "NatOperation.Low_Temp_Target_Diff"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)
            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatOperation.High_Temp_Target_Diff")
            .CellValueVariantAsIs(row_num, 1) = DiffToView(m_structNaturalProgram.NATURAL_OPERATIONS.High_Temp_Target_Diff)
            .CellRelatedProperty(row_num, 1) = "NatOperation.High_Temp_Target_Diff"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)
            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatOperation.Curtain_Step_size")
            .CellValueVariantAsIs(row_num, 1) = m_structNaturalProgram.NATURAL_OPERATIONS.Step_size
            .CellRelatedProperty(row_num, 1) = "NatOperation.Curtain_Step_size"
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)
            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatOperation.Curtain_Delay")
            .CellValueVariantAsIs(row_num, 1) = m_structNaturalProgram.NATURAL_OPERATIONS.Stage_Delay
            .CellRelatedProperty(row_num, 1) = "NatOperation.Curtain_Delay"
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)

            ' Same version split as CopyData; the property names chosen here are the ones
            ' UpdateStructOperation looks for under the same version.
            Select Case Table_Version
                Case 1, 2, 66
                    dg_table.AddRow()
                    .CellTextValue(row_num, 0) = Language.Item("NatOperation.Min_Curtain_Position")
                    .CellValueVariantAsIs(row_num, 1) = m_structNaturalProgram.NATURAL_OPERATIONS.Min_Curtain_Position
                    .CellRelatedProperty(row_num, 1) = "NatOperation.Min_Curtain_Position"
                    .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)
                Case Else
                    dg_table.AddRow()
                    .CellTextValue(row_num, 0) = Language.Item("NatOperation.From_Day_Min_Curtain_Position")
                    .CellValueVariantAsIs(row_num, 1) = m_structNaturalProgram.NATURAL_OPERATIONS.From_Day_Min_Curtain_Position
                    .CellRelatedProperty(row_num, 1) = "NatOperation.From_Day_Min_Curtain_Position"
                    .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)
                    dg_table.AddRow()
                    .CellTextValue(row_num, 0) = Language.Item("NatOperation.To_Day_Min_Curtain_Position")
                    .CellValueVariantAsIs(row_num, 1) = m_structNaturalProgram.NATURAL_OPERATIONS.To_Day_Min_Curtain_Position
                    .CellRelatedProperty(row_num, 1) = "NatOperation.To_Day_Min_Curtain_Position"
                    .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)
            End Select

            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatOperation.Max_Curtain_Position")
            .CellValueVariantAsIs(row_num, 1) = m_structNaturalProgram.NATURAL_OPERATIONS.Max_Curtain_Position
            .CellRelatedProperty(row_num, 1) = "NatOperation.Max_Curtain_Position"
            .CellRelatedPropertyRowNum(row_num, 1) = increase(row_num)

            dg_table.AddRow()
            .CellTextValue(row_num, 0) = Language.Item("NatOperation.Wind_Rain_Effect")
            ' The stored byte is appended to PP_Yes_No to form the text key, so 0 shows the
            ' PP_Yes_No0 text and 1 the PP_Yes_No1 text. These are the same texts InitializeTable
            ' puts in the combo list.
            .CellValueVariantAsIs(row_num, 1) = Language("PP_Yes_No" & m_structNaturalProgram.NATURAL_OPERATIONS.Wind_Rain_Effect)
            .CellRelatedProperty(row_num, 1) = "NatOperation.Wind_Rain_Effect"
            ' Here the row number is used as is, and the counter is advanced inside
            ' define_grid_cell_combo's argument instead; that call registers column 1 of this row
            ' as a PP_Yes_No combo in combo_rows.
            .CellRelatedPropertyRowNum(row_num, 1) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

        End With

        ' After the final advance, row_num equals the number of rows built: 18 for versions 1, 2
        ' and 66 and 19 for the others.
        m_intTableTotalRows = row_num
    End Sub

    ''' <summary>
    ''' Reads the grid back into m_structNaturalProgram, conditions first and then operations. Each
    ''' part catches its own exceptions, so a failure in one still lets the other run, and fields
    ''' read before the failing one keep their new values. Any failure sets AbortTransmit; it is
    ''' only ever set here, never cleared.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_blnStructReadFailed = False
        UpdateStructCondition(dg_table, dg_display)
        UpdateStructOperation(dg_table, dg_display)
        If m_blnStructReadFailed Then AbortTransmit = True
    End Sub ' UpdateStruct

    ''' <summary>
    ''' Each value is found by the property name given in UpdateDataGridCondition, so grid row order
    ''' does not matter. The converters undo the display conversions that were applied when the rows
    ''' were built.
    ''' </summary>
    Protected Overridable Sub UpdateStructCondition(ByRef dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim row_num As Integer = 0
        Try
            With dg_table
                m_structNaturalProgram.NATURAL_CONDITIONS.From_Day = GetValueFromGridByName(dg_table, "NatCondition.FromDay", row_num)
                m_structNaturalProgram.NATURAL_CONDITIONS.To_Day = GetValueFromGridByName(dg_table, "NatCondition.ToDay", row_num)


                m_structNaturalProgram.NATURAL_CONDITIONS.From_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "NatCondition.From_Time", row_num))
                m_structNaturalProgram.NATURAL_CONDITIONS.To_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "NatCondition.To_Time", row_num))

                m_structNaturalProgram.NATURAL_CONDITIONS.Low_Out_Temp_Target_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "NatCondition.Low_Out_Temp_Target_Diff", row_num))
                m_structNaturalProgram.NATURAL_CONDITIONS.High_Out_Temp_Target_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "NatCondition.High_Out_Temp_Target_Diff", row_num))
                m_structNaturalProgram.NATURAL_CONDITIONS.Min_Wind_Speed_to_Enter = WindSpeedTransmit(GetValueFromGridByName(dg_table, "NatCondition.Min_Wind_Speed_to_Enter", row_num))
                m_structNaturalProgram.NATURAL_CONDITIONS.Max_Wind_Speed_to_Exit = WindSpeedTransmit(GetValueFromGridByName(dg_table, "NatCondition.Max_Wind_Speed_to_Exit", row_num))
                m_structNaturalProgram.NATURAL_CONDITIONS.Min_Speed_For_Tunnel_Temp = WindSpeedTransmit(GetValueFromGridByName(dg_table, "NatCondition.Min_Speed_For_Tunnel_Temp", row_num))
            End With
        Catch ex As Exception
            m_blnStructReadFailed = True
        End Try
    End Sub
    ''' <summary>
    ''' Values are narrowed to the structure's Short and Byte fields on assignment. A value that
    ''' does not fit throws, which sets m_blnStructReadFailed.
    ''' </summary>
    Protected Overridable Sub UpdateStructOperation(ByRef dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim row_num As Integer = 0
        Try
            With dg_table
                m_structNaturalProgram.NATURAL_OPERATIONS.Low_Temp_Target_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "NatOperation.Low_Temp_Target_Diff", row_num))
                m_structNaturalProgram.NATURAL_OPERATIONS.High_Temp_Target_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "NatOperation.High_Temp_Target_Diff", row_num))
                m_structNaturalProgram.NATURAL_OPERATIONS.Step_size = GetValueFromGridByName(dg_table, "NatOperation.Curtain_Step_size", row_num)
                m_structNaturalProgram.NATURAL_OPERATIONS.Stage_Delay = GetValueFromGridByName(dg_table, "NatOperation.Curtain_Delay", row_num)

                ' Only the fields the current version shows are read; the others are left as they
                ' were.
                Select Case Table_Version
                    Case 1, 2, 66
                        m_structNaturalProgram.NATURAL_OPERATIONS.Min_Curtain_Position = GetValueFromGridByName(dg_table, "NatOperation.Min_Curtain_Position", row_num)
                    Case Else
                        m_structNaturalProgram.NATURAL_OPERATIONS.From_Day_Min_Curtain_Position = GetValueFromGridByName(dg_table, "NatOperation.From_Day_Min_Curtain_Position", row_num)
                        m_structNaturalProgram.NATURAL_OPERATIONS.To_Day_Min_Curtain_Position = GetValueFromGridByName(dg_table, "NatOperation.To_Day_Min_Curtain_Position", row_num)
                End Select


                m_structNaturalProgram.NATURAL_OPERATIONS.Max_Curtain_Position = GetValueFromGridByName(dg_table, "NatOperation.Max_Curtain_Position", row_num)
                ' The wind and rain value is taken from column 1 of dg_display rather than from
                ' the table, at the row found by its property name, and stored as the byte.
                m_structNaturalProgram.NATURAL_OPERATIONS.Wind_Rain_Effect = dg_display.Item(GetRowNumFromGridByName(dg_table, "NatOperation.Wind_Rain_Effect"), 1)

            End With
        Catch ex As Exception
            m_blnStructReadFailed = True
        End Try
    End Sub


End Class
