' Carries one block of natural-ventilation settings between a controller frame buffer, the
' NaturalProgram_Struct field and a two-column settings grid. CopyData moves the nine struct
' fields to or from conv_buf in the given direction. ConvertDataFromStructureToDataTable builds
' the grid rows through UpdateDataGrid and records header, combo and one-decimal rows in lists
' that PrepareGridForDisplay later reads to style the display. UpdateStruct reads the edited grid
' back into the struct by each row's key in column 2, and ValueValidation checks each edit against
' a range, restoring the previous value from help_array when it is rejected. The grid must be
' built before display preparation and validation, since both depend on the row lists and on
' UpdateHelpArray having run.
Imports DalnoMex

Public Class Sys_NaturalProgram
    Inherits cPlatinumProTable


    Protected header_rows As Byte()
    ''' <summary>
    ''' Row indices of section header rows, filled by UpdateDataGrid and turned into header styling
    ''' by PrepareGridForDisplay.
    ''' </summary>
    Protected header_rows_list As List(Of Integer) = New List(Of Integer)
    ''' <summary>
    ''' One combo_def per combo row, added by define_grid_cell_combo while the grid is built.
    ''' </summary>
    Protected combo_rows As List(Of Object) = New List(Of Object)
    ''' <summary>
    ''' Row indices whose value cell is formatted with one decimal; no row is added when the speed
    ''' unit is Beaufort.
    ''' </summary>
    Protected Decimal_rows As List(Of Object) = New List(Of Object)
    ''' <summary>
    ''' Option texts for the EnableNatural combo; index 0 and 1 match the "PP_Yes_No" &amp; value
    ''' keys used when the row is filled.
    ''' </summary>
    Protected m_strList_SysNaturalProgram As List(Of String) = New List(Of String)
    Protected m_strList_SysTunnelAsNatural As List(Of String) = New List(Of String)

    Public m_structNaturalSet As NaturalProgram_Struct

    ''' <summary>
    ''' Field types here feed ElementConverterA in CopyData, so changing one changes what that
    ''' converter is handed.
    ''' </summary>
    Structure NaturalProgram_Struct
        Dim WindLowSpd As Single
        Dim WindHighSpd As Single
        Dim WindRainLowSpd As Single
        Dim WindRainHighSpd As Single
        Dim WindGustDelay As Integer
        Dim MinimumTime As Integer
        Dim DisableStirFan As Single
        Dim NaturalInTunnel As Byte
        Dim TunnelAsNatural As Byte
    End Structure

    ''' <summary>
    ''' Table identity and behaviour flags are set before InitializeTable runs; no column header is
    ''' shown.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 222
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, _
                                         Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' The base initialisation runs first, then both option lists are filled in the order 0, 1
        ' so a list index equals the stored byte value.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_strList_SysNaturalProgram.AddRange( _
                New String() {Language("PP_Yes_No0"), _
                              Language("PP_Yes_No1")})

        m_strList_SysTunnelAsNatural.AddRange( _
                New String() {Language("PP_Yes_No0"), _
                              Language("PP_Yes_No1")})

    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        ' The same element size of 1 is passed for every field regardless of its type.
        Dim frame_element_size As Integer = 1

        ' The call order fixes each field's place in conv_buf, so inserting or reordering a line
        ' shifts every field after it for both reading and writing.
        ElementConverterA(conv_buf, m_structNaturalSet.WindLowSpd, data_direction, frame_element_size)
        ElementConverterA(conv_buf, m_structNaturalSet.WindHighSpd, data_direction, frame_element_size)
        ElementConverterA(conv_buf, m_structNaturalSet.WindRainLowSpd, data_direction, frame_element_size)
        ElementConverterA(conv_buf, m_structNaturalSet.WindRainHighSpd, data_direction, frame_element_size)
        ElementConverterA(conv_buf, m_structNaturalSet.WindGustDelay, data_direction, frame_element_size)
        ElementConverterA(conv_buf, m_structNaturalSet.MinimumTime, data_direction, frame_element_size)
        ElementConverterA(conv_buf, m_structNaturalSet.DisableStirFan, data_direction, frame_element_size)
        ElementConverterA(conv_buf, m_structNaturalSet.NaturalInTunnel, data_direction, frame_element_size)
        ElementConverterA(conv_buf, m_structNaturalSet.TunnelAsNatural, data_direction, frame_element_size)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' Column 0 holds the read-only labels and column 1 the editable values.
        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Dim com As combo_def
        Dim iIndex As Integer
        Dim i As Integer
        ' A first pass turns each new combo row's value cell into a combo cell; the second pass
        ' fills its items.
        For iIndex = 0 To combo_rows.Count - 1
            com = combo_rows(iIndex)
            If (Not com.ComboAlreadyAddedToGrid) Then
                dg_display.SetCellPresentation(com.grid_row, 1, New DataGridViewComboBoxCell)
            End If
        Next iIndex

        For iIndex = 0 To combo_rows.Count - 1
            com = combo_rows(iIndex)
            Try
                If (Not com.ComboAlreadyAddedToGrid) Then
                    ' The loop runs from 0 through nof_combo_rows inclusive, and only the two
                    ' names below receive items; any exception is swallowed so one failing combo
                    ' does not stop the rest.
                    For i = 0 To com.nof_combo_rows
                        If com.name = "EnableNatural" Then
                            dg_display.ComboCellList(com.grid_row, 1) = m_strList_SysNaturalProgram(i)
                        ElseIf com.name = "TunnelAsNatural" Then
                            dg_display.ComboCellList(com.grid_row, 1) = m_strList_SysTunnelAsNatural(i)
                        End If
                    Next i
                End If

            Catch ex As Exception
            End Try
        Next iIndex

        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i))
        Next

        For i = 0 To Decimal_rows.Count - 1
            ' Each recorded row shows its value with one decimal, for example 12.5 stays "12.5"
            ' and 3 becomes "3.0".
            dg_display.CellFormat(CInt(Decimal_rows(i)), 1) = "{0:0.0}"
        Next

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Five columns exist but only two are shown; columns 2 and 3 carry each row's key and row
        ' number out of sight.
        m_intTableTotalColumns = 2 + 3
        m_intNumberOFColumnsToDisplay = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim col_num As Integer
        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim Decimal_row_num As Integer = 0

        ' UpdateDataGrid advances the counters by reference, so afterwards row_num is the row
        ' count: 2 headers plus 9 settings gives 11.
        UpdateDataGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_num)

        m_intTableTotalRows = row_num

        ' Called after the rows are complete so the snapshot it takes covers every value that
        ' validation may later restore.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Protected Sub UpdateDataGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, _
                                ByRef combo_row_index As Integer, _
                                ByRef header_row_index As Integer, _
                                ByRef Decimal_row_index As Integer)
        ' Every setting row gets its label in column 0, value in column 1, lookup key in column 2
        ' and row number in column 3; a row's number is taken from row_num, and increase moves
        ' row_num on to the next row.
        With dg_table
            .AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Cell(increase(row_num), 0) = CStr(Language("SetNatural.HeaderNatural")).ToUpper

            dg_table.AddRow()
            .Cell(row_num, 0) = Language("SetNatural.EnableNatural")
            ' This row shows, and UpdateStruct writes back, NaturalInTunnel; a value of 0 or 1
            ' selects "PP_Yes_No0" or "PP_Yes_No1".
            .Cell(row_num, 1) = Language("PP_Yes_No" & m_structNaturalSet.NaturalInTunnel)
            .Cell(row_num, 2) = "SetNatural.EnableNatural"
            .Cell(row_num, 3) = row_num
            ' The combo is registered at this row before row_num moves on, so combo_rows holds the
            ' row number of this setting.
            define_grid_cell_combo(increase(row_num), 1, "EnableNatural", combo_rows)

            dg_table.AddRow()
            .Cell(row_num, 0) = Language("SetNatural.WindGustDelay")
            .Cell(row_num, 1) = m_structNaturalSet.WindGustDelay
            .Cell(row_num, 2) = "SetNatural.WindGustDelay"
            .Cell(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Cell(row_num, 0) = Language("SetNatural.DisableStirFan")
            ' The speed is shown through WindSpeedView, and UpdateStruct passes the edited value
            ' through WindSpeedTransmit before storing it.
            .Cell(row_num, 1) = WindSpeedView(m_structNaturalSet.DisableStirFan)
            .Cell(row_num, 2) = "SetNatural.DisableStirFan"
            ' Decimal formatting is recorded only when the unit is not Beaufort, and this must
            ' happen before row_num is advanced on the next line.
            If (Me.SpeedUnit <> SpeedUnits.Beaufort) Then
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            End If
            .Cell(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Cell(row_num, 0) = Language("SetNatural.MinimumTime")
            .Cell(row_num, 1) = m_structNaturalSet.MinimumTime
            .Cell(row_num, 2) = "SetNatural.MinimumTime"
            .Cell(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Cell(row_num, 0) = Language("SetNatural.TunnelAsNatural")
            .Cell(row_num, 1) = Language("PP_Yes_No" & m_structNaturalSet.TunnelAsNatural)
            .Cell(row_num, 2) = "SetNatural.TunnelAsNatural"
            .Cell(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "TunnelAsNatural", combo_rows)

            dg_table.AddRow()
            ' The second header starts the wind and rain speed section of four rows.
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Cell(increase(row_num), 0) = CStr(Language("SetNatural.HeaderWindRain")).ToUpper

            dg_table.AddRow()
            .Cell(row_num, 0) = Language("SetNatural.LowWindSpeed")
            .Cell(row_num, 1) = WindSpeedView(m_structNaturalSet.WindLowSpd)
            .Cell(row_num, 2) = "SetNatural.LowWindSpeed"
            If (Me.SpeedUnit <> SpeedUnits.Beaufort) Then
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            End If
            .Cell(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Cell(row_num, 0) = Language("SetNatural.HighWindSpeed")
            .Cell(row_num, 1) = WindSpeedView(m_structNaturalSet.WindHighSpd)
            .Cell(row_num, 2) = "SetNatural.HighWindSpeed"
            If (Me.SpeedUnit <> SpeedUnits.Beaufort) Then
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            End If
            .Cell(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Cell(row_num, 0) = Language("SetNatural.LowWindSpeedwithRain")
            .Cell(row_num, 1) = WindSpeedView(m_structNaturalSet.WindRainLowSpd)
            .Cell(row_num, 2) = "SetNatural.LowWindSpeedwithRain"
            If (Me.SpeedUnit <> SpeedUnits.Beaufort) Then
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            End If
            .Cell(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Cell(row_num, 0) = Language("SetNatural.HighWindSpeedwithRain")
            .Cell(row_num, 1) = WindSpeedView(m_structNaturalSet.WindRainHighSpd)
            .Cell(row_num, 2) = "SetNatural.HighWindSpeedwithRain"
            If (Me.SpeedUnit <> SpeedUnits.Beaufort) Then
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            End If
            .Cell(row_num, 3) = increase(row_num)

        End With
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                                      ByRef dg_display As datagridDisplay, _
                                      Optional ByRef AbortTransmit As Boolean = False)


        Dim my_data As Integer = 0

        Try
            With dg_table

                ' Combo choices are read from the display cell, while the numeric settings below
                ' are read from the table by key.
                m_structNaturalSet.NaturalInTunnel = dg_display.Item(GetRowNumFromGridByName(dg_table, "SetNatural.EnableNatural"), 1)

                ' Each value is located through its key in column 2, so the row order in the grid
                ' does not matter here.
                m_structNaturalSet.WindGustDelay = GetValueFromGridByName(dg_table, "SetNatural.WindGustDelay")
                m_structNaturalSet.DisableStirFan = WindSpeedTransmit(GetValueFromGridByName(dg_table, "SetNatural.DisableStirFan"))


                m_structNaturalSet.MinimumTime = GetValueFromGridByName(dg_table, "SetNatural.MinimumTime")

                m_structNaturalSet.TunnelAsNatural = dg_display.Item(GetRowNumFromGridByName(dg_table, "SetNatural.TunnelAsNatural"), 1)

                m_structNaturalSet.WindLowSpd = WindSpeedTransmit(GetValueFromGridByName(dg_table, "SetNatural.LowWindSpeed"))
                m_structNaturalSet.WindHighSpd = WindSpeedTransmit(GetValueFromGridByName(dg_table, "SetNatural.HighWindSpeed"))

                m_structNaturalSet.WindRainLowSpd = WindSpeedTransmit(GetValueFromGridByName(dg_table, "SetNatural.LowWindSpeedwithRain"))
                m_structNaturalSet.WindRainHighSpd = WindSpeedTransmit(GetValueFromGridByName(dg_table, "SetNatural.HighWindSpeedwithRain"))

            End With

        Catch ex As Exception

            ' Any failure is logged with the controller and table command IDs; fields assigned
            ' before the failing line keep their new values.
            WriteErrorToFile("Sys_NaturalProgram", "", CByte(m_intControllerID), m_intTableCommandID, ex.ToString)

        End Try

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0

        Dim new_value As Object = dg_table.Cell(row_num, col_num)
        Dim y As String

        ' An emptied cell is restored from help_array instead of being validated.
        If new_value.ToString = "" Then
            dg_table.Cell(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If


        ' Combo rows need no numeric check, since their values come from the option list.
        If row_is_combo(row_num, combo_rows) Then
            Exit Sub
        End If

        ' A value that fails CheckMinus or is not numeric is reverted to the stored value without
        ' a message.
        If CheckMinus(new_value) <> True Or IsNumeric(new_value) = False Then
            dg_table.Cell(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Dim item_key As String = dg_table.Cell(row_num, 2)
        y = item_key.ToString.Split(".")(0)

        ' A key with no case here keeps min and max at 0.
        Select Case item_key

            Case "SetNatural.DisableStirFan"
                min = 0
                ' The upper limit of 50 is passed through WindSpeedValidation, which the speed
                ' rows share.
                max = WindSpeedValidation(50)

            Case "SetNatural.MinimumTime"
                min = 0
                max = 99

            Case "SetNatural.WindGustDelay"
                min = 0
                max = 600

            ' Low and high speeds bound each other: with high at 20 the low limit is 19, and with
            ' low at 5 the high minimum is 6.
            Case "SetNatural.LowWindSpeed"
                min = 0
                max = GetValueFromGridByName(dg_table, "SetNatural.HighWindSpeed", 0, 0, Nothing) - 1
            Case "SetNatural.HighWindSpeed"
                min = GetValueFromGridByName(dg_table, "SetNatural.LowWindSpeed", 0, 0, Nothing) + 1
                max = WindSpeedValidation(50)

            Case "SetNatural.LowWindSpeedwithRain"
                min = 0
                max = GetValueFromGridByName(dg_table, "SetNatural.HighWindSpeedwithRain", 0, 0, Nothing) - 1
            Case "SetNatural.HighWindSpeedwithRain"
                min = GetValueFromGridByName(dg_table, "SetNatural.LowWindSpeedwithRain", 0, 0, Nothing) + 1
                max = WindSpeedValidation(50)

        End Select

        ' An accepted value is written into help_array, so a later rejected edit reverts to it
        ' rather than to the value first loaded.
        If Not CheckMinMaxValue(new_value, min, max) Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table.Cell(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = new_value
        End If

    End Sub


End Class
