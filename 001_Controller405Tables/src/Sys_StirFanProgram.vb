' Edits a controller table holding one heater program, one minimum ventilation program and three
' sensor programs, moving their fields between a byte buffer, the program structures and a
' two-column grid. CopyData packs or unpacks every field in a fixed order through conv_buf.
' ConvertDataFromStructureToDataTable lays the fields out as labelled rows, each tagged with a
' lookup name and its row number, and UpdateStruct reads them back by those names. While building
' rows, the class records header, combo and one-decimal rows in lists that PrepareGridForDisplay
' then applies to the display grid. InitializeTable must run before the rows are built, since both
' the row builder and PrepareGridForDisplay index the stir fan choice list it fills.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Public Class Sys_StirFanProgram
    Inherits cPlatinumTable

    Private ARRAY_SIZE As Short = 4
    'Stir Fan Program
    '-----------------------
    Private m_structHeaterPropgram As HeaterProgram
    Private m_structMinVentPropgram As MinVentProgram
    ''' <summary>
    ''' Three sensor programs, since the bound 2 gives elements 0 to 2. Each element's index also
    ''' picks its letter in m_strArraySensorProgramHeaderLetters, so the two arrays must keep the
    ''' same length.
    ''' </summary>
    Private m_structSensorPropgram(2) As SensorProgram

    Private m_strListHeaterProgramParamString As New List(Of String)
    Private m_strListMinVentProgramParamString As New List(Of String)
    Private m_strListSensorProgramParamString As New List(Of String)
    ''' <summary>
    ''' Choice texts for VarStirFan. Index 0 is the none entry and 1 to 4 are the numbered stir
    ''' fans, so a stored VarStirFan value is used directly as an index into this list.
    ''' </summary>
    Private m_strListStirFanCombo As New List(Of String)

    Public Sub New()
        m_intTableCommandID = 164
        ' A default SensorProgram has its DiffBetweenSensorNumber array set to Nothing until
        ' Initialize runs. CopyData, the row builder and UpdateStruct all index elements 0 and 1
        ' of it, so this must happen before any of them.
        For i As Integer = 0 To m_structSensorPropgram.Length - 1
            m_structSensorPropgram(i).Initialize()
        Next
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    ''' <summary>
    ''' Rows drawn as section headers, filled by ConvertDataFromStructureToDataTable and applied by
    ''' PrepareGridForDisplay. With the layout built there, they are rows 0, 9, 17, 31 and 45.
    ''' </summary>
    Private header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' combo_def entries, each giving a grid row, the highest choice index and the name used to
    ''' find that row's choices.
    ''' </summary>
    Private combo_rows As New List(Of Object)
    ''' <summary>
    ''' Rows whose value cell is formatted with one decimal place: 1, 18, 32 and 46, which hold the
    ''' four diff values.
    ''' </summary>
    Private Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' One letter per sensor program. It replaces # in the section header and is appended to each
    ''' row's lookup name, giving keys such as SensorPropgram.FromLevelC for the first program.
    ''' </summary>
    Private m_strArraySensorProgramHeaderLetters() As String = {"C", "D", "E"}

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Five entries, so valid VarStirFan values are 0 to 4. The row builder and
        ' PrepareGridForDisplay both index this list, so InitializeTable has to run before either
        ' of them.
        m_strListStirFanCombo.AddRange({Language("PP_NONE"), Language("Relay_layout_StirFan") & "1", Language("Relay_layout_StirFan") & "2", Language("Relay_layout_StirFan") & "3", Language("Relay_layout_StirFan") & "4"})
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' j is the running position in conv_buf, starting at 1, and every call below shares it.
        ' The type of each call and its place in the sequence fix the buffer layout, so adding,
        ' dropping or reordering a call shifts every later field.
        Dim i As Integer, j As Integer = 1

        ' Scratch locals for buffer slots that no structure field keeps. Passing them keeps j
        ' moving past the slot, and whatever they receive is discarded.
        Dim a_byte As Byte, a_short As Short, a_single As Single

        'HEATER PROGRAM
        '--------------
        Utilities.ElementConverterA(conv_buf, m_structHeaterPropgram.ID, data_direction, j)
        ' Each of the three record shapes here is ten byte slots, then six short slots, then two
        ' single slots. In the heater record, the bytes are ID, FromLevel, ToLevel, six unused
        ' slots and StopDuringFanOperation.
        Utilities.ElementConverterA(conv_buf, m_structHeaterPropgram.FromLevel, data_direction, j)
        Utilities.ElementConverterA(conv_buf, m_structHeaterPropgram.ToLevel, data_direction, j)

        Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)
        Utilities.ElementConverterA(conv_buf, m_structHeaterPropgram.StopDuringFanOperation, data_direction, j)

        ' CycleOnTime, CycleOffTime, FromTime, ToTime and two unused shorts fill the heater
        ' record's six short slots.
        Utilities.ElementConverterA(conv_buf, m_structHeaterPropgram.CycleOnTime, data_direction, j)
        Utilities.ElementConverterA(conv_buf, m_structHeaterPropgram.CycleOffTime, data_direction, j)

        Utilities.ElementConverterA(conv_buf, m_structHeaterPropgram.FromTime, data_direction, j)
        Utilities.ElementConverterA(conv_buf, m_structHeaterPropgram.ToTime, data_direction, j)

        Utilities.ElementConverterA(conv_buf, a_short, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_short, data_direction, j)

        ' The diff moves in its raw stored form. DiffToView and DiffToTransmit convert it only on
        ' the grid side.
        Utilities.ElementConverterA(conv_buf, m_structHeaterPropgram.DiffBelowTargetToOperate, data_direction, j)

        Utilities.ElementConverterA(conv_buf, a_single, data_direction, j)

        'MIN VENT PROGRAM
        '----------------
        Utilities.ElementConverterA(conv_buf, m_structMinVentPropgram.ID, data_direction, j)
        ' The min vent record's bytes are ID, FromLevel, ToLevel and OperateAfterEndOfCycle,
        ' followed by six unused slots.
        Utilities.ElementConverterA(conv_buf, m_structMinVentPropgram.FromLevel, data_direction, j)
        Utilities.ElementConverterA(conv_buf, m_structMinVentPropgram.ToLevel, data_direction, j)
        Utilities.ElementConverterA(conv_buf, m_structMinVentPropgram.OperateAfterEndOfCycle, data_direction, j)

        Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)

        ' Unlike the heater and sensor records, here the two unused shorts come before the four
        ' time fields.
        Utilities.ElementConverterA(conv_buf, a_short, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_short, data_direction, j)

        Utilities.ElementConverterA(conv_buf, m_structMinVentPropgram.FromTime, data_direction, j)
        Utilities.ElementConverterA(conv_buf, m_structMinVentPropgram.ToTime, data_direction, j)
        Utilities.ElementConverterA(conv_buf, m_structMinVentPropgram.DelayForOperation, data_direction, j)
        Utilities.ElementConverterA(conv_buf, m_structMinVentPropgram.TimeForOperation, data_direction, j)

        ' Both single slots of the min vent record are unused, because MinVentProgram has no
        ' Single field.
        Utilities.ElementConverterA(conv_buf, a_single, data_direction, j)
        Utilities.ElementConverterA(conv_buf, a_single, data_direction, j)

        'SENSORS PROGRAM
        '---------------
        For i = 0 To m_structSensorPropgram.Length - 1
            ' Each pass moves one sensor record in the same ten-byte, six-short, two-single shape,
            ' so the three records follow one another in array order after the min vent record.
            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).ID, data_direction, j)
            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).FromLevel, data_direction, j)
            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).ToLevel, data_direction, j)

            ' The fourth byte slot is unused. The two sensor-number bytes follow it, then the stir
            ' fan choice, the two speed limits and StopDuringFanOperation.
            Utilities.ElementConverterA(conv_buf, a_byte, data_direction, j)
            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).DiffBetweenSensorNumber(0), data_direction, j)
            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).DiffBetweenSensorNumber(1), data_direction, j)

            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).VarStirFan, data_direction, j)
            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).MinStirFanSpeed, data_direction, j)
            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).MaxStirFanSpeed, data_direction, j)
            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).StopDuringFanOperation, data_direction, j)


            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).CycleOnTime, data_direction, j)
            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).CycleOffTime, data_direction, j)

            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).FromTime, data_direction, j)
            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).ToTime, data_direction, j)

            Utilities.ElementConverterA(conv_buf, a_short, data_direction, j)
            Utilities.ElementConverterA(conv_buf, a_short, data_direction, j)

            ' The unused single comes before TempDiffToOperate, the reverse of the heater record's
            ' order.
            Utilities.ElementConverterA(conv_buf, a_single, data_direction, j)

            Utilities.ElementConverterA(conv_buf, m_structSensorPropgram(i).TempDiffToOperate, data_direction, j)

        Next

    End Sub

    ''' <summary>
    ''' Modifies the datagrid to display the table
    ''' </summary>
    ''' <param name="dg_display">datagrid to modify</param>
    ''' <returns>True if data should be copied to tale after this function</returns>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' All three lists read below are filled by ConvertDataFromStructureToDataTable, so that
        ' must run first or no row is marked.
        Dim i As Integer
        Dim cur_combo_rows As combo_def

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Turns each registered combo row's value cell into a combo box cell, before the next loop
        ' fills its choices.
        For i = 0 To combo_rows.Count - 1
            cur_combo_rows = combo_rows(i)
            dg_display.CellPresentation(cur_combo_rows.grid_row, 1) = New DataGridViewComboBoxCell
        Next

        Dim Relay As Relays

        ' Fills each combo row's choices for indexes 0 to nof_combo_rows inclusive. StirFanCombo
        ' rows take entries 0 to 4 of m_strListStirFanCombo. Other rows take language texts named
        ' by prefix and index, so PP_Yes_No with a highest index of 1 gives PP_Yes_No0 and
        ' PP_Yes_No1.
        For i = 0 To combo_rows.Count - 1
            cur_combo_rows = combo_rows(i)
            Relay = Relays.NONE
            For def_row = 0 To cur_combo_rows.nof_combo_rows
                If cur_combo_rows.name = "StirFanCombo" Then
                    dg_display.ComboCellList(cur_combo_rows.grid_row, 1) = m_strListStirFanCombo(def_row)
                Else
                    dg_display.ComboCellList(cur_combo_rows.grid_row, 1) = Language(cur_combo_rows.name & def_row.ToString)
                End If
            Next
        Next
        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next

        For i = 0 To Decimal_rows.Count - 1
            ' Shows the registered diff rows with one decimal place.
            dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
        Next

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Each row has four columns: label, value, lookup name and row number, as written by
        ' ConvertDataFromStructureToDataTable. Two of them are displayed.
        m_intTableTotalColumns = 4
        m_intNumberOFColumnsToDisplay = 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' rows is the next row to fill. rows_to_combo counts entries in Decimal_rows, and
        ' heading_rows counts entries in header_rows_list.
        Dim rows As Integer = 0, rows_to_combo As Integer = 0
        Dim cols As Integer = 0
        Dim show_this_object As Boolean = True
        Dim heading_rows As Integer = 0

        With dg_table
            ' Every row follows the same pattern: AddRow, then label, value, lookup name and row
            ' number in columns 0 to 3. Utilities.increase acts here as a post-increment, handing
            ' back the current count and then advancing it, so a row's own index is written before
            ' rows moves on.
            dg_table.AddRow()

            ' The heater header is row 0. Header rows get only a label, with no lookup name or
            ' value.
            header_rows_list.Insert(Utilities.increase(heading_rows), rows)

            .Item(Utilities.increase(rows), 0) = Language("Sys_StirFanPorgHeaterHeader").ToString.ToUpper
            dg_table.AddRow()

            .Item(rows, 0) = Language("DiffBelowTargetToOperate")
            ' DiffToView turns the raw stored diff into the shown value, and UpdateStruct converts
            ' it back with DiffToTransmit.
            .Item(rows, 1) = DiffToView(m_structHeaterPropgram.DiffBelowTargetToOperate)
            .Item(rows, 2) = "HeaterPropgram.DiffBelowTargetToOperate"

            ' Row 1 is registered for one-decimal formatting.
            Decimal_rows.Insert(Utilities.increase(rows_to_combo), rows)
            .Item(rows, 3) = Utilities.increase(rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("CycleOnTime")
            .Item(rows, 1) = m_structHeaterPropgram.CycleOnTime
            .Item(rows, 2) = "HeaterPropgram.CycleOnTime"
            .Item(rows, 3) = Utilities.increase(rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("CycleOffTime")
            .Item(rows, 1) = m_structHeaterPropgram.CycleOffTime
            .Item(rows, 2) = "HeaterPropgram.CycleOffTime"
            .Item(rows, 3) = Utilities.increase(rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("FromLevel")
            .Item(rows, 1) = m_structHeaterPropgram.FromLevel
            .Item(rows, 2) = "HeaterPropgram.FromLevel"
            .Item(rows, 3) = Utilities.increase(rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("ToLevel")
            .Item(rows, 1) = m_structHeaterPropgram.ToLevel
            .Item(rows, 2) = "HeaterPropgram.ToLevel"
            .Item(rows, 3) = Utilities.increase(rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("FromTime")
            ' Times are stored as numbers and shown through FromNumToTime. UpdateStruct converts
            ' them back with FromTimeToNum.
            .Item(rows, 1) = FromNumToTime(m_structHeaterPropgram.FromTime)
            .Item(rows, 2) = "HeaterPropgram.FromTime"
            .Item(rows, 3) = Utilities.increase(rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("ToTime")
            .Item(rows, 1) = FromNumToTime(m_structHeaterPropgram.ToTime)
            .Item(rows, 2) = "HeaterPropgram.ToTime"
            .Item(rows, 3) = Utilities.increase(rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("StopDuringFanOperation")
            ' The stored byte is appended to the PP_Yes_No prefix, so 0 shows the PP_Yes_No0 text.
            ' PrepareGridForDisplay puts that same text at index 0 of this row's choice list.
            .Item(rows, 1) = Language("PP_Yes_No" & m_structHeaterPropgram.StopDuringFanOperation)
            .Item(rows, 2) = "HeaterPropgram.StopDuringFanOperation"
            ' Column 3 gets rows without increase because the define_grid_cell_combo call below
            ' both registers this row as a combo and advances rows. Here that is row 8, with 1 as
            ' its highest choice index.
            .Item(rows, 3) = rows

            Utilities.define_grid_cell_combo(Utilities.increase(rows), 1, "PP_Yes_No", combo_rows)

            dg_table.AddRow()
            ' The min vent header lands on row 9, and its fields fill rows 10 to 16.
            header_rows_list.Insert(Utilities.increase(heading_rows), rows)
            .Item(Utilities.increase(rows), 0) = Language("Sys_StirFanPorgMinVentHeader").ToString.ToUpper
            dg_table.AddRow()

            .Item(rows, 0) = Language("OperateAfterEndOfCycle")
            ' Same prefix-plus-byte pattern as the Yes/No rows, using PP_On_Off0 and PP_On_Off1.
            .Item(rows, 1) = Language("PP_On_Off" & m_structMinVentPropgram.OperateAfterEndOfCycle)
            .Item(rows, 2) = "MinVentPropgram.OperateAfterEndOfCycle"

            .Item(rows, 3) = rows

            Utilities.define_grid_cell_combo(Utilities.increase(rows), 1, "PP_On_Off", combo_rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("DelayForOperation")
            .Item(rows, 1) = m_structMinVentPropgram.DelayForOperation
            .Item(rows, 2) = "MinVentPropgram.DelayForOperation"
            .Item(rows, 3) = Utilities.increase(rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("TimeForOperation")
            .Item(rows, 1) = m_structMinVentPropgram.TimeForOperation
            .Item(rows, 2) = "MinVentPropgram.TimeForOperation"
            .Item(rows, 3) = Utilities.increase(rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("FromLevel")
            .Item(rows, 1) = m_structMinVentPropgram.FromLevel
            .Item(rows, 2) = "MinVentPropgram.FromLevel"
            .Item(rows, 3) = Utilities.increase(rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("ToLevel")
            .Item(rows, 1) = m_structMinVentPropgram.ToLevel
            .Item(rows, 2) = "MinVentPropgram.ToLevel"
            .Item(rows, 3) = Utilities.increase(rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("FromTime")
            .Item(rows, 1) = FromNumToTime(m_structMinVentPropgram.FromTime)
            .Item(rows, 2) = "MinVentPropgram.FromTime"
            .Item(rows, 3) = Utilities.increase(rows)
            dg_table.AddRow()
            .Item(rows, 0) = Language("ToTime")
            .Item(rows, 1) = FromNumToTime(m_structMinVentPropgram.ToTime)
            .Item(rows, 2) = "MinVentPropgram.ToTime"
            .Item(rows, 3) = Utilities.increase(rows)

            ' Each sensor program adds a header and thirteen field rows, fourteen in all, starting
            ' at rows 17, 31 and 45.
            For i = 0 To m_structSensorPropgram.Length - 1
                dg_table.AddRow()
                header_rows_list.Insert(Utilities.increase(heading_rows), rows)
                ' The upper-cased language text has its # replaced by this program's letter,
                ' giving C, D or E in the header.
                .Item(Utilities.increase(rows), 0) = Language("Sys_StirFanPorgSensorHeader").ToString.ToUpper.Replace("#", m_strArraySensorProgramHeaderLetters(i))

                dg_table.AddRow()

                .Item(rows, 0) = Language("TempDiffToOperate")
                .Item(rows, 1) = DiffToView(m_structSensorPropgram(i).TempDiffToOperate)
                ' Appending the letter keeps the three programs' lookup names distinct.
                ' UpdateStruct rebuilds exactly these strings, so a rename must be made in both
                ' places.
                .Item(rows, 2) = "SensorPropgram.TempDiffToOperate" & m_strArraySensorProgramHeaderLetters(i)
                Decimal_rows.Insert(Utilities.increase(rows_to_combo), rows)
                .Item(rows, 3) = Utilities.increase(rows)
                dg_table.AddRow()
                .Item(rows, 0) = Language("DiffBetweenSensorNumber")
                ' Both sensor-number rows share one label and differ only by the 0 or 1 in their
                ' lookup names.
                .Item(rows, 1) = m_structSensorPropgram(i).DiffBetweenSensorNumber(0)
                .Item(rows, 2) = "SensorPropgram.DiffBetweenSensorNumber0" & m_strArraySensorProgramHeaderLetters(i)
                .Item(rows, 3) = Utilities.increase(rows)
                dg_table.AddRow()
                .Item(rows, 0) = Language("DiffBetweenSensorNumber")
                .Item(rows, 1) = m_structSensorPropgram(i).DiffBetweenSensorNumber(1)
                .Item(rows, 2) = "SensorPropgram.DiffBetweenSensorNumber1" & m_strArraySensorProgramHeaderLetters(i)
                .Item(rows, 3) = Utilities.increase(rows)
                dg_table.AddRow()
                .Item(rows, 0) = Language("CycleOnTime")
                .Item(rows, 1) = m_structSensorPropgram(i).CycleOnTime
                .Item(rows, 2) = "SensorPropgram.CycleOnTime" & m_strArraySensorProgramHeaderLetters(i)
                .Item(rows, 3) = Utilities.increase(rows)
                dg_table.AddRow()
                .Item(rows, 0) = Language("CycleOffTime")
                .Item(rows, 1) = m_structSensorPropgram(i).CycleOffTime
                .Item(rows, 2) = "SensorPropgram.CycleOffTime" & m_strArraySensorProgramHeaderLetters(i)
                .Item(rows, 3) = Utilities.increase(rows)
                dg_table.AddRow()
                .Item(rows, 0) = Language("FromLevel")
                .Item(rows, 1) = m_structSensorPropgram(i).FromLevel
                .Item(rows, 2) = "SensorPropgram.FromLevel" & m_strArraySensorProgramHeaderLetters(i)
                .Item(rows, 3) = Utilities.increase(rows)
                dg_table.AddRow()
                .Item(rows, 0) = Language("ToLevel")
                .Item(rows, 1) = m_structSensorPropgram(i).ToLevel
                .Item(rows, 2) = "SensorPropgram.ToLevel" & m_strArraySensorProgramHeaderLetters(i)
                .Item(rows, 3) = Utilities.increase(rows)
                dg_table.AddRow()
                .Item(rows, 0) = Language("FromTime")
                .Item(rows, 1) = FromNumToTime(m_structSensorPropgram(i).FromTime)
                .Item(rows, 2) = "SensorPropgram.FromTime" & m_strArraySensorProgramHeaderLetters(i)
                .Item(rows, 3) = Utilities.increase(rows)
                dg_table.AddRow()
                .Item(rows, 0) = Language("ToTime")
                .Item(rows, 1) = FromNumToTime(m_structSensorPropgram(i).ToTime)
                .Item(rows, 2) = "SensorPropgram.ToTime" & m_strArraySensorProgramHeaderLetters(i)
                .Item(rows, 3) = Utilities.increase(rows)
                dg_table.AddRow()
                .Item(rows, 0) = Language("StopDuringFanOperation")
                .Item(rows, 1) = Language("PP_Yes_No" & m_structSensorPropgram(i).StopDuringFanOperation)
                .Item(rows, 2) = "SensorPropgram.StopDuringFanOperation" & m_strArraySensorProgramHeaderLetters(i)
                .Item(rows, 3) = rows
                Utilities.define_grid_cell_combo(Utilities.increase(rows), 1, "PP_Yes_No", combo_rows)

                dg_table.AddRow()
                .Item(rows, 0) = Language("VarStirFan")
                ' The stored VarStirFan byte indexes the five-entry list directly, so it must be 0
                ' to 4 here.
                .Item(rows, 1) = m_strListStirFanCombo(m_structSensorPropgram(i).VarStirFan)
                .Item(rows, 2) = "SensorPropgram.VarStirFan" & m_strArraySensorProgramHeaderLetters(i)
                .Item(rows, 3) = rows
                ' The name StirFanCombo with 4 makes PrepareGridForDisplay fill this row from
                ' m_strListStirFanCombo entries 0 to 4 instead of from language keys.
                Utilities.define_grid_cell_combo(Utilities.increase(rows), 4, "StirFanCombo", combo_rows)

                dg_table.AddRow()
                .Item(rows, 0) = Language("MinStirFanSpeed")
                .Item(rows, 1) = m_structSensorPropgram(i).MinStirFanSpeed
                .Item(rows, 2) = "SensorPropgram.MinStirFanSpeed" & m_strArraySensorProgramHeaderLetters(i)
                .Item(rows, 3) = Utilities.increase(rows)
                dg_table.AddRow()
                .Item(rows, 0) = Language("MaxStirFanSpeed")
                .Item(rows, 1) = m_structSensorPropgram(i).MaxStirFanSpeed
                .Item(rows, 2) = "SensorPropgram.MaxStirFanSpeed" & m_strArraySensorProgramHeaderLetters(i)
                .Item(rows, 3) = Utilities.increase(rows)
            Next
        End With

        ' With three sensor programs, rows ends at 17 + 3 × 14 = 59.
        m_intTableTotalRows = rows

        ' Runs after every row exists, so it is handed the complete table.
        Me.UpdateHelpArray(dg_table)

    End Sub 'End of ConvertDataFromStructureToDataTable
    ''' <summary>
    ''' ID fields are neither shown nor read back, so they keep whatever the last CopyData load put
    ''' there.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        'Heater Program General
        '-----------------------
        With m_structHeaterPropgram
            ' Typed values are fetched by the lookup names written in
            ' ConvertDataFromStructureToDataTable, so each string here must match one of those
            ' exactly.
            .DiffBelowTargetToOperate = DiffToTransmit(dg_table.GetValueFromGridByName("HeaterPropgram.DiffBelowTargetToOperate"))
            .CycleOnTime = dg_table.GetValueFromGridByName("HeaterPropgram.CycleOnTime")
            .CycleOffTime = dg_table.GetValueFromGridByName("HeaterPropgram.CycleOffTime")
            .FromLevel = dg_table.GetValueFromGridByName("HeaterPropgram.FromLevel")
            .ToLevel = dg_table.GetValueFromGridByName("HeaterPropgram.ToLevel")

            .FromTime = FromTimeToNum(dg_table.GetValueFromGridByName("HeaterPropgram.FromTime"))
            .ToTime = FromTimeToNum(dg_table.GetValueFromGridByName("HeaterPropgram.ToTime"))
        End With

        ' Combo rows are read from column 1 of the display grid, at the row looked up by name,
        ' rather than through GetValueFromGridByName. The result is converted to Byte on
        ' assignment, so it must come back as a number from 0 to 255.
        m_structHeaterPropgram.StopDuringFanOperation = dg_display.Item(dg_table.GetRowNumFromGridByName("HeaterPropgram.StopDuringFanOperation"), 1)

        'Min Vent Program General
        '------------------------

        m_structMinVentPropgram.OperateAfterEndOfCycle = dg_display.Item(dg_table.GetRowNumFromGridByName("MinVentPropgram.OperateAfterEndOfCycle"), 1)

        With m_structMinVentPropgram
            .DelayForOperation = dg_table.GetValueFromGridByName("MinVentPropgram.DelayForOperation")
            .TimeForOperation = dg_table.GetValueFromGridByName("MinVentPropgram.TimeForOperation")
            .FromLevel = dg_table.GetValueFromGridByName("MinVentPropgram.FromLevel")
            .ToLevel = dg_table.GetValueFromGridByName("MinVentPropgram.ToLevel")

            .FromTime = FromTimeToNum(dg_table.GetValueFromGridByName("MinVentPropgram.FromTime"))
            .ToTime = FromTimeToNum(dg_table.GetValueFromGridByName("MinVentPropgram.ToTime"))
        End With

        'Sensor Program
        '--------------
        For i = 0 To m_structSensorPropgram.Length - 1
            With m_structSensorPropgram(i)
                .TempDiffToOperate = DiffToTransmit(dg_table.GetValueFromGridByName("SensorPropgram.TempDiffToOperate" & m_strArraySensorProgramHeaderLetters(i)))
            End With

            ' The two sensor-number values are typed values, so they come from the table by name,
            ' like the time and level fields.
            m_structSensorPropgram(i).DiffBetweenSensorNumber(0) = dg_table.GetValueFromGridByName("SensorPropgram.DiffBetweenSensorNumber0" & m_strArraySensorProgramHeaderLetters(i))
            m_structSensorPropgram(i).DiffBetweenSensorNumber(1) = dg_table.GetValueFromGridByName("SensorPropgram.DiffBetweenSensorNumber1" & m_strArraySensorProgramHeaderLetters(i))

            With m_structSensorPropgram(i)
                .CycleOnTime = dg_table.GetValueFromGridByName("SensorPropgram.CycleOnTime" & m_strArraySensorProgramHeaderLetters(i))
                .CycleOffTime = dg_table.GetValueFromGridByName("SensorPropgram.CycleOffTime" & m_strArraySensorProgramHeaderLetters(i))
                .FromLevel = dg_table.GetValueFromGridByName("SensorPropgram.FromLevel" & m_strArraySensorProgramHeaderLetters(i))
                .ToLevel = dg_table.GetValueFromGridByName("SensorPropgram.ToLevel" & m_strArraySensorProgramHeaderLetters(i))
                .FromTime = FromTimeToNum(dg_table.GetValueFromGridByName("SensorPropgram.FromTime" & m_strArraySensorProgramHeaderLetters(i)))
                .ToTime = FromTimeToNum(dg_table.GetValueFromGridByName("SensorPropgram.ToTime" & m_strArraySensorProgramHeaderLetters(i)))
            End With

            m_structSensorPropgram(i).StopDuringFanOperation = dg_display.Item(dg_table.GetRowNumFromGridByName("SensorPropgram.StopDuringFanOperation" & m_strArraySensorProgramHeaderLetters(i)), 1)
            ' VarStirFan then feeds CopyData and, on the next rebuild, indexes
            ' m_strListStirFanCombo, so it has to stay within 0 to 4.
            m_structSensorPropgram(i).VarStirFan = dg_display.Item(dg_table.GetRowNumFromGridByName("SensorPropgram.VarStirFan" & m_strArraySensorProgramHeaderLetters(i)), 1)
            ' The speed limits are also taken from the display grid by row number, the same way as
            ' the combo rows.
            m_structSensorPropgram(i).MinStirFanSpeed = dg_display.Item(dg_table.GetRowNumFromGridByName("SensorPropgram.MinStirFanSpeed" & m_strArraySensorProgramHeaderLetters(i)), 1)
            m_structSensorPropgram(i).MaxStirFanSpeed = dg_display.Item(dg_table.GetRowNumFromGridByName("SensorPropgram.MaxStirFanSpeed" & m_strArraySensorProgramHeaderLetters(i)), 1)

        Next
    End Sub

    ''' <summary>
    ''' One sensor program. Because DiffBetweenSensorNumber is an array field, Initialize has to
    ''' size it to the two elements 0 and 1 before use.
    ''' </summary>
    Private Structure SensorProgram
        Public ID As Byte
        Public TempDiffToOperate As Single
        Public DiffBetweenSensorNumber() As Byte
        Public CycleOnTime As Short
        Public CycleOffTime As Short
        Public FromLevel As Byte
        Public ToLevel As Byte
        Public FromTime As Short
        Public ToTime As Short
        Public StopDuringFanOperation As Byte

        Public VarStirFan As Byte
        Public MinStirFanSpeed As Byte
        Public MaxStirFanSpeed As Byte
        Public Sub Initialize()
            ReDim DiffBetweenSensorNumber(1)
        End Sub
    End Structure
    ''' <summary>
    ''' Heater record. Every field except ID has a grid row, and StopDuringFanOperation is its only
    ''' combo value.
    ''' </summary>
    Private Structure HeaterProgram
        Public ID As Byte
        Public DiffBelowTargetToOperate As Single
        Public CycleOnTime As Short
        Public CycleOffTime As Short
        Public FromLevel As Byte
        Public ToLevel As Byte
        Public FromTime As Short
        Public ToTime As Short
        Public StopDuringFanOperation As Byte
    End Structure
    ''' <summary>
    ''' Minimum ventilation record. ID again has no grid row, and OperateAfterEndOfCycle is its only
    ''' combo value.
    ''' </summary>
    Private Structure MinVentProgram
        Public ID As Byte
        Public OperateAfterEndOfCycle As Byte
        Public DelayForOperation As Short
        Public TimeForOperation As Short
        Public FromLevel As Byte
        Public ToLevel As Byte
        Public FromTime As Short
        Public ToTime As Short
    End Structure

End Class
