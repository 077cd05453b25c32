' Edits a static-pressure settings table in four layouts chosen by Table_Version. Versions 1 and 2
' keep their settings as records in the press array, while versions 3 and 4 keep minimum-vent,
' tunnel and attic groups in new_static_pressure_struct. CopyData moves the settings between the
' buffer conv_buf and the structure. ConvertDataFromStructureToDataTable fills a grid sized by
' SetRowsAndColsNum, and UpdateStruct reads the edited grid back. Each cell edit is checked by
' ValueValidation against its neighbouring cell and the limits of the current pressure unit.
' Versions 3 and 4 record their header and value rows while filling the grid, and
' PrepareGridForDisplay formats those rows afterwards.
Imports DalnoMex

''' <summary>
''' Every override dispatches on Table_Version, so the version must be known before any of them run.
''' For a version outside 1 to 4, the subs do nothing and PrepareGridForDisplay returns False.
''' </summary>
Public Class StaticPressure_Standatd
    Inherits SolnoLio.cPlatinumTable


    ''' <summary>
    ''' Sets the size of press only where that field is declared. InitializeTable later assigns 3
    ''' here, but that does not resize the array, which is why a ReDim follows it there.
    ''' </summary>
    Dim ARRAY_SIZE As Short = 2

    ''' <summary>
    ''' Records for versions 1 and 2, with indices 0 and 1 at declaration; version 2 grows the array
    ''' to three. Each record holds a low set point, a high set point, a low alarm and a high alarm.
    ''' </summary>
    Dim press(ARRAY_SIZE - 1) As PressureStandard_Struct
    ''' <summary>
    ''' Settings for versions 3 and 4: minimum-vent pressure with two low and two high targets plus
    ''' alarms, tunnel pressure with one target pair plus alarms, and attic pressure with one target
    ''' pair.
    ''' </summary>
    Dim new_static_pressure_struct As New_PressureStandard_Struct

    Dim header_rows() As Byte
    ''' <summary>
    ''' Grid rows that versions 3 and 4 mark as group headers. UpdateDataGridVer3/4 fill this list,
    ''' and DisplayDataGridVer3 reads it.
    ''' </summary>
    Dim header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Grid rows holding pressure values in versions 3 and 4, kept so that DisplayDataGridVer3 can
    ''' give each one a number format. It is filled alongside header_rows_list.
    ''' </summary>
    Dim Decimal_rows As New List(Of Object)
    Private Enum CONVERT_TYPE
        ARM = 0
        XA

    End Enum

    ''' <summary>
    ''' The command ID, hidden column headers and the send-to flag are the same for every version;
    ''' only version 1 turns the headers back on, when its grid is prepared.
    ''' </summary>
    Sub New()
        MyBase.New()

        MyBase.m_intTableCommandID = 41
        MyBase._ShowColumnsHeader = False

        enable_send_to = True
    End Sub

    ''' <summary>
    ''' Versions 3 and 4 share one buffer layout; they differ only in how values are converted for
    ''' the grid.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case 2
                CopyDataVer2(data_direction)
            Case 3, 4
                CopyDataVer3(data_direction)

        End Select
    End Sub

    ''' <summary>
    ''' Walks conv_buf one record at a time, starting at position 1, and puts the four fields at
    ''' offsets 0, 4, 8 and 12 from each record's start. m_intTotalTableDataSize must not exceed the
    ''' number of press records times the record length, or j runs past the array. Example: with
    ''' 16-byte records and 32 bytes of data, i takes 1 and 17, filling press(0) and then press(1).
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DataDirection)
        Dim i, j, bytes_num As Integer
        j = 0
        bytes_num = m_intTotalTableDataSize
        For i = 1 To bytes_num Step Len(press(0))
            Utilities.ElementConverter(conv_buf, press(j).Low_Set, data_direction, i)
            Utilities.ElementConverter(conv_buf, press(j).High_Set, data_direction, i + 4)
            Utilities.ElementConverter(conv_buf, press(j).Low_Alarm, data_direction, i + 8)
            Utilities.ElementConverter(conv_buf, press(j).High_Alarm, data_direction, i + 12)
            j = j + 1
        Next
    End Sub
    ''' <summary>
    ''' Same record walk as CopyDataVer1, but over the three records of version 2 and with the loop
    ''' bound one below the data size. With 16-byte records and 48 bytes, i still takes 1, 17 and
    ''' 33, so press(0) to press(2) are all filled.
    ''' </summary>
    Private Sub CopyDataVer2(data_direction As DataDirection)
        Dim i, j, bytes_num As Integer
        j = 0
        bytes_num = m_intTotalTableDataSize - 1
        For i = 1 To bytes_num Step Len(press(0))
            Utilities.ElementConverter(conv_buf, press(j).Low_Set, data_direction, i)
            Utilities.ElementConverter(conv_buf, press(j).High_Set, data_direction, i + 4)
            Utilities.ElementConverter(conv_buf, press(j).Low_Alarm, data_direction, i + 8)
            Utilities.ElementConverter(conv_buf, press(j).High_Alarm, data_direction, i + 12)
            j = j + 1
        Next
    End Sub
    ''' <summary>
    ''' No offsets are computed here: every call receives the same variable p, which starts at 1.
    ''' Any positioning between fields is therefore left to ElementConverterA, and the sequence of
    ''' these calls is the sequence in which the fields are handled, in either direction.
    ''' </summary>
    Private Sub CopyDataVer3(data_direction As DataDirection)
        Dim p As Integer = 1
        Utilities.ElementConverterA(conv_buf, new_static_pressure_struct.mv_pressure.LowTarget(0), data_direction, p)
        Utilities.ElementConverterA(conv_buf, new_static_pressure_struct.mv_pressure.LowTarget(1), data_direction, p)
        Utilities.ElementConverterA(conv_buf, new_static_pressure_struct.mv_pressure.HighTarget(0), data_direction, p)
        Utilities.ElementConverterA(conv_buf, new_static_pressure_struct.mv_pressure.HighTarget(1), data_direction, p)
        Utilities.ElementConverterA(conv_buf, new_static_pressure_struct.mv_pressure.LowAlarm, data_direction, p)
        Utilities.ElementConverterA(conv_buf, new_static_pressure_struct.mv_pressure.HighAlarm, data_direction, p)
        Utilities.ElementConverterA(conv_buf, new_static_pressure_struct.tunnel_pressure.LowTarget, data_direction, p)
        Utilities.ElementConverterA(conv_buf, new_static_pressure_struct.tunnel_pressure.HighTarget, data_direction, p)
        Utilities.ElementConverterA(conv_buf, new_static_pressure_struct.tunnel_pressure.LowAlarm, data_direction, p)
        Utilities.ElementConverterA(conv_buf, new_static_pressure_struct.tunnel_pressure.HighAlarm, data_direction, p)
        Utilities.ElementConverterA(conv_buf, new_static_pressure_struct.attic_pressure.LowTarget, data_direction, p)
        Utilities.ElementConverterA(conv_buf, new_static_pressure_struct.attic_pressure.HighTarget, data_direction, p)


    End Sub

    ''' <summary>
    ''' Picks the conversion by controller type. The Arm conversion uses only the value and the
    ''' direction. The other conversion uses the zero pressure and the convert flag, which callers
    ''' pass as 1 when filling the grid and leave at 0 when reading it back. The Object result is
    ''' converted implicitly wherever it is stored.
    ''' </summary>
    Private Function ConvertPressure(ByVal Pressure As Single, Optional ByVal Zero_Press As Single = 0, Optional ByVal convert As Single = 0, Optional ByVal data_direction As DataDirection = DataDirection.FromDataGrid) As Object
        If m_boolArmControllerType Then
            Return PressureConvertArm(Pressure, data_direction)
        Else
            Return Pressure_Convert(Pressure, Zero_Press, convert)
        End If
    End Function
    ''' <summary>
    ''' Runs the base initialisation first, then gives version 2 its third record. ReDim without
    ''' Preserve discards any earlier press contents, so this must run before CopyData loads the
    ''' records. new_static_pressure_struct.init is called for every version.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If Table_Version = 2 Then
            MyBase._ShowColumnsHeader = False
            ARRAY_SIZE = 3
            ReDim press(2)
        End If
        new_static_pressure_struct.init()
    End Sub
    ''' <summary>
    ''' Returns True for versions 1 to 4. For any other version the function ends without a Return,
    ''' so it yields the Boolean default, False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case 2
                Return DisplayDataGridVer2(dg_display)
            Case 3, 4
                Return DisplayDataGridVer3(dg_display)


        End Select


    End Function

    ''' <summary>
    ''' Column 0 holds read-only row labels, and columns 1 and 2 hold the first and second press
    ''' records under the side and tunnel captions. This is the only layout that turns the column
    ''' header row back on.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        MyBase._ShowColumnsHeader = True

        dg_display.TheDataGrid.Columns.Item(0).HeaderText = ""
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language.Item("PP_PRESSURE_side")
        dg_display.TheDataGrid.Columns.Item(2).HeaderText = Language.Item("PP_PRESSURE_tunnel")

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnSpecialPresentation(1, "0.000") = Column_Special_Presentation.DATA_TO_ZERO


        ' Decimal places follow the unit: none for KPa, two for mmH2O and three for IWC, InH2O and
        ' PA. A unit matching none of these leaves the column formats as they were.
        Select Case _PressureUnit
            Case PressureUnits.IWC
                dg_display.ColumnFormat(1) = "{0:0.000}"
                dg_display.ColumnFormat(2) = "{0:0.000}"
            Case PressureUnits.KPa
                dg_display.ColumnFormat(1) = "{0:0}"
                dg_display.ColumnFormat(2) = "{0:0}"

            Case PressureUnits.InH2O, PressureUnits.PA
                dg_display.ColumnFormat(1) = "{0:0.000}"
                dg_display.ColumnFormat(2) = "{0:0.000}"
            Case PressureUnits.mmH2O
                dg_display.ColumnFormat(1) = "{0:0.00}"
                dg_display.ColumnFormat(2) = "{0:0.00}"
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Rows 0, 5 and 10 are the group headers written by UpdateDataGridVer2; if those rows move,
    ''' these calls must move with them.
    ''' </summary>
    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean


        dg_display.SetRowAsHeader(0, 0)
        dg_display.SetRowAsHeader(5, 0)
        dg_display.SetRowAsHeader(10, 0)
        dg_display.ColumnSpecialPresentation(1, "0.000") = Column_Special_Presentation.DATA_TO_ZERO
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' The indices handed to ColumnFormat are 1 to 4 and 6 to 9, the same numbers as the data
        ' rows of the first two groups. Indices 11 and 12, the attic rows, get three decimals
        ' below whatever the unit.
        Select Case _PressureUnit
            Case PressureUnits.IWC
                For i As Integer = 1 To 4 Step 1
                    dg_display.ColumnFormat(i) = "{0:0.000}"
                    dg_display.ColumnFormat(i + 5) = "{0:0.000}"
                Next
            Case PressureUnits.KPa
                For i As Integer = 1 To 4 Step 1
                    dg_display.ColumnFormat(i) = "{0:0}"
                    dg_display.ColumnFormat(i + 5) = "{0:0}"
                Next
            Case PressureUnits.InH2O, PressureUnits.PA
                For i As Integer = 1 To 4 Step 1
                    dg_display.ColumnFormat(i) = "{0:0.000}"
                    dg_display.ColumnFormat(i + 5) = "{0:0.000}"
                Next
            Case PressureUnits.mmH2O
                For i As Integer = 1 To 4 Step 1
                    dg_display.ColumnFormat(i) = "{0:0.00}"
                    dg_display.ColumnFormat(i + 5) = "{0:0.00}"
                Next
        End Select
        dg_display.ColumnFormat(11) = "{0:0.000}"
        dg_display.ColumnFormat(12) = "{0:0.000}"
        Return True
    End Function
    ''' <summary>
    ''' Relies on header_rows_list and Decimal_rows having been filled by UpdateDataGridVer3 or
    ''' UpdateDataGridVer4, so ConvertDataFromStructureToDataTable must run first. With empty lists,
    ''' no header rows or cell formats are set.
    ''' </summary>
    Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean


        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        For i As Integer = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next
        dg_display.ColumnSpecialPresentation(1, "0.000") = Column_Special_Presentation.DATA_TO_ZERO
        ' Formats only the value cell in column 1 of each recorded row, choosing decimals by unit
        ' as the other layouts do.
        For i As Integer = 0 To Decimal_rows.Count - 1
            Select Case _PressureUnit
                Case PressureUnits.IWC
                    dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.000}"
                Case PressureUnits.KPa
                    dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0}"
                Case PressureUnits.InH2O, PressureUnits.PA
                    dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.000}"
                Case PressureUnits.mmH2O
                    dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.00}"
            End Select
            ' Column 2 holds the row key, so any attic row has its unit format replaced by three
            ' decimals. Example: in KPa the tunnel rows show no decimals, while the two attic rows
            ' still show three.
            If dg_display.Item(Decimal_rows(i), 2).ToString.Contains("Attic") Then dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.000}"
        Next


        Return True
    End Function

    ''' <summary>
    ''' These sizes must match what the fill methods write. Version 1 has 4 rows by 3 columns and
    ''' version 2 has 13 rows by 2 columns. Versions 3 and 4 have 15 rows and five columns, of which
    ''' two are set for display: the label and the value.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        Select Case Table_Version
            Case 1
                Me.m_intTableTotalColumns = 3
                Me.m_intTableTotalRows = 4
            Case 2
                Me.m_intTableTotalColumns = 2
                Me.m_intTableTotalRows = 13
            Case 3, 4
                Me.m_intTableTotalColumns = 5
                Me.m_intNumberOFColumnsToDisplay = 2
                Me.m_intTableTotalRows = 15
        End Select

    End Sub

    ''' <summary>
    ''' Version 3 converts values through ConvertPressure with the zero pressure, and version 4
    ''' through PressureToView; both build the same rows and keys.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case 2
                UpdateDataGridVer2(dg_table)
            Case 3
                UpdateDataGridVer3(dg_table)
            Case 4
                UpdateDataGridVer4(dg_table)
        End Select
    End Sub


    ''' <summary>
    ''' Rows 0 to 3 get the labels PP_PRESSURE1 to PP_PRESSURE4. Column i then takes record i - 1,
    ''' so column 1 shows press(0) and column 2 press(1), with set points in rows 0 and 1 and alarms
    ''' in rows 2 and 3.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        For i As Integer = 0 To Me.m_intTableTotalRows - 1
            dg_table.AddData(Language.Item("PP_PRESSURE" + CStr((i + 1))), i, 0)
        Next
        For i As Integer = 1 To Me.m_intTableTotalColumns - 1
            dg_table.AddData(ConvertPressure(press(i - 1).Low_Set, m_snlZeroPressure, 1), 0, i)
            dg_table.AddData(ConvertPressure(press(i - 1).High_Set, m_snlZeroPressure, 1), 1, i)
            dg_table.AddData(ConvertPressure(press(i - 1).Low_Alarm, m_snlZeroPressure, 1), 2, i)
            dg_table.AddData(ConvertPressure(press(i - 1).High_Alarm, m_snlZeroPressure, 1), 3, i)

        Next
        ' Called only after every cell is filled, so the base class works on the complete table.
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    ''' <summary>
    ''' Lays out three groups: headers at rows 0, 5 and 10, press(0) in rows 1 to 4, press(1) in
    ''' rows 6 to 9, and press(2) in rows 11 and 12. press(2) shows only its low and high set
    ''' points.
    ''' </summary>
    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        dg_table.AddData(Language.Item("Static_pressure_STD_MinVentHeader"), 0, 0)
        dg_table.AddData(Language.Item("Static_pressure_STD_TunnelVentHeader"), 5, 0)
        dg_table.AddData(Language.Item("Static_pressure_STD_AtticHeader"), 10, 0)

        ' The loop writes the same four labels into rows 1 to 4 and 6 to 9; the attic rows 11 and
        ' 12 get only the first two labels.
        For i As Integer = 1 To 4 Step 1
            dg_table.AddData(Language.Item("PP_PRESSURE" + CStr(i)), i, 0)
            dg_table.AddData(Language.Item("PP_PRESSURE" + CStr(i)), i + 5, 0)
        Next
        dg_table.AddData(Language.Item("PP_PRESSURE1"), 11, 0)
        dg_table.AddData(Language.Item("PP_PRESSURE2"), 12, 0)

        dg_table.AddData(ConvertPressure(press(0).Low_Set, m_snlZeroPressure, 1), 1, 1)
        dg_table.AddData(ConvertPressure(press(0).High_Set, m_snlZeroPressure, 1), 2, 1)
        dg_table.AddData(ConvertPressure(press(0).Low_Alarm, m_snlZeroPressure, 1), 3, 1)
        dg_table.AddData(ConvertPressure(press(0).High_Alarm, m_snlZeroPressure, 1), 4, 1)
        dg_table.AddData(ConvertPressure(press(1).Low_Set, m_snlZeroPressure, 1), 6, 1)
        dg_table.AddData(ConvertPressure(press(1).High_Set, m_snlZeroPressure, 1), 7, 1)
        dg_table.AddData(ConvertPressure(press(1).Low_Alarm, m_snlZeroPressure, 1), 8, 1)
        dg_table.AddData(ConvertPressure(press(1).High_Alarm, m_snlZeroPressure, 1), 9, 1)
        dg_table.AddData(ConvertPressure(press(2).Low_Set, m_snlZeroPressure, 1), 11, 1)
        dg_table.AddData(ConvertPressure(press(2).High_Set, m_snlZeroPressure, 1), 12, 1)

        MyBase.UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Builds the 15 rows with the running counter row_num: a header at 0, minimum-vent values in 1
    ''' to 6, a header at 7, tunnel values in 8 to 11, a header at 12 and attic values in 13 and 14.
    ''' Each value row holds the label in column 0, the converted pressure in 1, the lookup key in 2
    ''' and its own row number in 3.
    ''' </summary>
    Private Sub UpdateDataGridVer3(ByRef dg_table As datagridTable)
        Dim row_num As Integer = 0
        Dim hedear_rows As Integer = 0
        Dim Decimal_rows_contr As Integer = 0


        With dg_table
            ' The header's row index is stored and the header text written at the current row_num,
            ' and the value cells that follow use the advanced counter. This yields the 15 rows
            ' that SetRowsAndColsNum allows for.
            header_rows_list.Insert(Utilities.increase(hedear_rows), row_num)
            .Item(Utilities.increase(row_num), 0) = Language.Item("Static_pressure_STD_MinVentHeader")
            .Item(row_num, 0) = Language.Item("StaticPressure_FirstLow")
            .Item(row_num, 1) = ConvertPressure(new_static_pressure_struct.mv_pressure.LowTarget(0), m_snlZeroPressure, 1, DataDirection.ToDataGrid)
            ' UpdateStructVer3, UpdateStructVer4 and ValueValidationVer3 find rows by this key, so
            ' keys must stay unique and identical in all of them. The alarm labels repeat across
            ' groups, but their keys differ by suffix.
            .Item(row_num, 2) = "StaticPressure_FirstLow"
            Decimal_rows.Insert(Utilities.increase(Decimal_rows_contr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            ' Each low key sits directly above its high key, here at rows 1 and 2 and then at 3
            ' and 4. ValueValidationVer3 depends on this when it reads row_num + 1 and row_num -
            ' 1.
            .Item(row_num, 0) = Language.Item("StaticPressure_FirstHigh")
            .Item(row_num, 1) = ConvertPressure(new_static_pressure_struct.mv_pressure.HighTarget(0), m_snlZeroPressure, 1, DataDirection.ToDataGrid)
            .Item(row_num, 2) = "StaticPressure_FirstHigh"
            Decimal_rows.Insert(Utilities.increase(Decimal_rows_contr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_SecondLow")
            .Item(row_num, 1) = ConvertPressure(new_static_pressure_struct.mv_pressure.LowTarget(1), m_snlZeroPressure, 1, DataDirection.ToDataGrid)
            .Item(row_num, 2) = "StaticPressure_SecondLow"
            Decimal_rows.Insert(Utilities.increase(Decimal_rows_contr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_SecondHigh")
            .Item(row_num, 1) = ConvertPressure(new_static_pressure_struct.mv_pressure.HighTarget(1), m_snlZeroPressure, 1, DataDirection.ToDataGrid)
            .Item(row_num, 2) = "StaticPressure_SecondHigh"
            Decimal_rows.Insert(Utilities.increase(Decimal_rows_contr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_LowAlarm")
            .Item(row_num, 1) = ConvertPressure(new_static_pressure_struct.mv_pressure.LowAlarm, m_snlZeroPressure, 1, DataDirection.ToDataGrid)
            .Item(row_num, 2) = "StaticPressure_LowAlarm_MV"
            Decimal_rows.Insert(Utilities.increase(Decimal_rows_contr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_HighAlarm")
            .Item(row_num, 1) = ConvertPressure(new_static_pressure_struct.mv_pressure.HighAlarm, m_snlZeroPressure, 1, DataDirection.ToDataGrid)
            .Item(row_num, 2) = "StaticPressure_HighAlarm_MV"
            Decimal_rows.Insert(Utilities.increase(Decimal_rows_contr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)


            ' The tunnel group starts at row 7, right after the six minimum-vent rows, and has one
            ' target pair and two alarms.
            header_rows_list.Insert(Utilities.increase(hedear_rows), row_num)
            .Item(Utilities.increase(row_num), 0) = Language.Item("Static_pressure_STD_TunnelVentHeader")
            .Item(row_num, 0) = Language.Item("StaticPressure_Low")
            .Item(row_num, 1) = ConvertPressure(new_static_pressure_struct.tunnel_pressure.LowTarget, m_snlZeroPressure, 1, DataDirection.ToDataGrid)
            .Item(row_num, 2) = "StaticPressure_Low_Tunnel"
            Decimal_rows.Insert(Utilities.increase(Decimal_rows_contr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_High")
            .Item(row_num, 1) = ConvertPressure(new_static_pressure_struct.tunnel_pressure.HighTarget, m_snlZeroPressure, 1, DataDirection.ToDataGrid)
            .Item(row_num, 2) = "StaticPressure_High_Tunnel"
            Decimal_rows.Insert(Utilities.increase(Decimal_rows_contr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_LowAlarm")
            .Item(row_num, 1) = ConvertPressure(new_static_pressure_struct.tunnel_pressure.LowAlarm, m_snlZeroPressure, 1, DataDirection.ToDataGrid)
            .Item(row_num, 2) = "StaticPressure_LowAlarm_Tunnel"
            Decimal_rows.Insert(Utilities.increase(Decimal_rows_contr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_HighAlarm")
            .Item(row_num, 1) = ConvertPressure(new_static_pressure_struct.tunnel_pressure.HighAlarm, m_snlZeroPressure, 1, DataDirection.ToDataGrid)
            .Item(row_num, 2) = "StaticPressure_HighAlarm_Tunnel"
            Decimal_rows.Insert(Utilities.increase(Decimal_rows_contr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            ' The attic group starts at row 12 and has only a low and a high target, with no alarm
            ' rows.
            header_rows_list.Insert(Utilities.increase(hedear_rows), row_num)
            .Item(Utilities.increase(row_num), 0) = Language.Item("Static_pressure_STD_AtticHeader")

            .Item(row_num, 0) = Language.Item("StaticPressure_Low")
            .Item(row_num, 1) = ConvertPressure(new_static_pressure_struct.attic_pressure.LowTarget, m_snlZeroPressure, 1, DataDirection.ToDataGrid)
            .Item(row_num, 2) = "StaticPressure_Low_Attic"
            Decimal_rows.Insert(Utilities.increase(Decimal_rows_contr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_High")
            .Item(row_num, 1) = ConvertPressure(new_static_pressure_struct.attic_pressure.HighTarget, m_snlZeroPressure, 1, DataDirection.ToDataGrid)
            .Item(row_num, 2) = "StaticPressure_High_Attic"
            Decimal_rows.Insert(Utilities.increase(Decimal_rows_contr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)


        End With
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Same rows, keys and list bookkeeping as UpdateDataGridVer3, except that values pass through
    ''' PressureToView instead of ConvertPressure. Any change to the layout must be made in both
    ''' methods and in DisplayDataGridVer3.
    ''' </summary>
    Private Sub UpdateDataGridVer4(ByRef dg_table As datagridTable)
        Dim row_num As Integer = 0
        Dim header_rows_cntr As Integer = 0
        Dim decimal_rows_cntr As Integer = 0

        With dg_table

            header_rows_list.Insert(Utilities.increase(header_rows_cntr), row_num)
            .Item(Utilities.increase(row_num), 0) = Language.Item("Static_pressure_STD_MinVentHeader")
            .Item(row_num, 0) = Language.Item("StaticPressure_FirstLow")
            .Item(row_num, 1) = PressureToView(new_static_pressure_struct.mv_pressure.LowTarget(0))
            .Item(row_num, 2) = "StaticPressure_FirstLow"
            Decimal_rows.Insert(Utilities.increase(decimal_rows_cntr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_FirstHigh")
            .Item(row_num, 1) = PressureToView(new_static_pressure_struct.mv_pressure.HighTarget(0))
            .Item(row_num, 2) = "StaticPressure_FirstHigh"
            Decimal_rows.Insert(Utilities.increase(decimal_rows_cntr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_SecondLow")
            .Item(row_num, 1) = PressureToView(new_static_pressure_struct.mv_pressure.LowTarget(1))
            .Item(row_num, 2) = "StaticPressure_SecondLow"
            Decimal_rows.Insert(Utilities.increase(decimal_rows_cntr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_SecondHigh")
            .Item(row_num, 1) = PressureToView(new_static_pressure_struct.mv_pressure.HighTarget(1))
            .Item(row_num, 2) = "StaticPressure_SecondHigh"
            Decimal_rows.Insert(Utilities.increase(decimal_rows_cntr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_LowAlarm")
            .Item(row_num, 1) = PressureToView(new_static_pressure_struct.mv_pressure.LowAlarm)
            .Item(row_num, 2) = "StaticPressure_LowAlarm_MV"
            Decimal_rows.Insert(Utilities.increase(decimal_rows_cntr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)


            .Item(row_num, 0) = Language.Item("StaticPressure_HighAlarm")
            .Item(row_num, 1) = PressureToView(new_static_pressure_struct.mv_pressure.HighAlarm)
            .Item(row_num, 2) = "StaticPressure_HighAlarm_MV"
            Decimal_rows.Insert(Utilities.increase(decimal_rows_cntr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)
            ' The tunnel header follows directly after the last minimum-vent row, at row 7,
            ' matching UpdateDataGridVer3.
            header_rows_list.Insert(Utilities.increase(header_rows_cntr), row_num)
            .Item(Utilities.increase(row_num), 0) = Language.Item("Static_pressure_STD_TunnelVentHeader")

            .Item(row_num, 0) = Language.Item("StaticPressure_Low")
            .Item(row_num, 1) = PressureToView(new_static_pressure_struct.tunnel_pressure.LowTarget)
            .Item(row_num, 2) = "StaticPressure_Low_Tunnel"
            Decimal_rows.Insert(Utilities.increase(decimal_rows_cntr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_High")
            .Item(row_num, 1) = PressureToView(new_static_pressure_struct.tunnel_pressure.HighTarget)
            .Item(row_num, 2) = "StaticPressure_High_Tunnel"
            Decimal_rows.Insert(Utilities.increase(decimal_rows_cntr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_LowAlarm")
            .Item(row_num, 1) = PressureToView(new_static_pressure_struct.tunnel_pressure.LowAlarm)
            .Item(row_num, 2) = "StaticPressure_LowAlarm_Tunnel"
            Decimal_rows.Insert(Utilities.increase(decimal_rows_cntr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_HighAlarm")
            .Item(row_num, 1) = PressureToView(new_static_pressure_struct.tunnel_pressure.HighAlarm)
            .Item(row_num, 2) = "StaticPressure_HighAlarm_Tunnel"
            Decimal_rows.Insert(Utilities.increase(decimal_rows_cntr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)
            header_rows_list.Insert(Utilities.increase(header_rows_cntr), row_num)
            .Item(Utilities.increase(row_num), 0) = Language.Item("Static_pressure_STD_AtticHeader")

            .Item(row_num, 0) = Language.Item("StaticPressure_Low")
            .Item(row_num, 1) = PressureToView(new_static_pressure_struct.attic_pressure.LowTarget)
            .Item(row_num, 2) = "StaticPressure_Low_Attic"
            Decimal_rows.Insert(Utilities.increase(decimal_rows_cntr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            .Item(row_num, 0) = Language.Item("StaticPressure_High")
            .Item(row_num, 1) = PressureToView(new_static_pressure_struct.attic_pressure.HighTarget)
            .Item(row_num, 2) = "StaticPressure_High_Attic"
            Decimal_rows.Insert(Utilities.increase(decimal_rows_cntr), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

        End With
        MyBase.UpdateHelpArray(dg_table)
    End Sub


    ''' <summary>
    ''' Reads the edited grid back into the structure of the active version. AbortTransmit is not
    ''' changed here, so it keeps the caller's value.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        ElseIf Table_Version = 2 Then
            UpdateStructVer2(dg_table, dg_display)
        ElseIf Table_Version = 4 Then
            UpdateStructVer4(dg_table, dg_display)
        ElseIf Table_Version = 3 Then
            UpdateStructVer3(dg_table, dg_display)
        End If

    End Sub
    ''' <summary>
    ''' Column i maps back to press(i - 1), mirroring UpdateDataGridVer1. The convert argument is
    ''' left at 0 here, where the grid fill passed 1.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        For i As Integer = 1 To m_intTableTotalColumns - 1
            press(i - 1).Low_Set = ConvertPressure(dg_table(0, i, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)
            press(i - 1).High_Set = ConvertPressure(dg_table(1, i, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)
            press(i - 1).Low_Alarm = ConvertPressure(dg_table(2, i, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)
            press(i - 1).High_Alarm = ConvertPressure(dg_table(3, i, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)
        Next
    End Sub
    ''' <summary>
    ''' Row numbers mirror UpdateDataGridVer2. Only the set points of press(2) are read back, so its
    ''' alarm fields keep whatever CopyData loaded.
    ''' </summary>
    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        press(0).Low_Set = ConvertPressure(dg_table(1, 1, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)
        press(0).High_Set = ConvertPressure(dg_table(2, 1, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)
        press(0).Low_Alarm = ConvertPressure(dg_table(3, 1, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)
        press(0).High_Alarm = ConvertPressure(dg_table(4, 1, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)

        press(1).Low_Set = ConvertPressure(dg_table(6, 1, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)
        press(1).High_Set = ConvertPressure(dg_table(7, 1, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)
        press(1).Low_Alarm = ConvertPressure(dg_table(8, 1, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)
        press(1).High_Alarm = ConvertPressure(dg_table(9, 1, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)

        press(2).Low_Set = ConvertPressure(dg_table(11, 1, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)
        press(2).High_Set = ConvertPressure(dg_table(12, 1, -1), m_snlZeroPressure, , DataDirection.FromDataGrid)
    End Sub
    ''' <summary>
    ''' Finds each value by its key rather than by row number, so the row order does not matter
    ''' here, only that every key exists. Values go through PressureToTransmit, where
    ''' UpdateDataGridVer4 used PressureToView.
    ''' </summary>
    Private Sub UpdateStructVer4(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        new_static_pressure_struct.mv_pressure.LowTarget(0) = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_FirstLow"))
        new_static_pressure_struct.mv_pressure.HighTarget(0) = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_FirstHigh"))
        new_static_pressure_struct.mv_pressure.LowTarget(1) = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_SecondLow"))
        new_static_pressure_struct.mv_pressure.HighTarget(1) = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_SecondHigh"))
        new_static_pressure_struct.mv_pressure.LowAlarm = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_LowAlarm_MV"))
        new_static_pressure_struct.mv_pressure.HighAlarm = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_HighAlarm_MV"))


        new_static_pressure_struct.tunnel_pressure.LowTarget = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_Low_Tunnel"))
        new_static_pressure_struct.tunnel_pressure.HighTarget = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_High_Tunnel"))
        new_static_pressure_struct.tunnel_pressure.LowAlarm = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_LowAlarm_Tunnel"))
        new_static_pressure_struct.tunnel_pressure.HighAlarm = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_HighAlarm_Tunnel"))

        new_static_pressure_struct.attic_pressure.LowTarget = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_Low_Attic"))
        new_static_pressure_struct.attic_pressure.HighTarget = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_High_Attic"))

    End Sub
    ''' <summary>
    ''' Same key lookup as UpdateStructVer4, converting with ConvertPressure, the zero pressure and
    ''' direction FromDataGrid, where UpdateDataGridVer3 passed ToDataGrid.
    ''' </summary>
    Private Sub UpdateStructVer3(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        new_static_pressure_struct.mv_pressure.LowTarget(0) = ConvertPressure(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_FirstLow"), m_snlZeroPressure, , DataDirection.FromDataGrid)
        new_static_pressure_struct.mv_pressure.HighTarget(0) = ConvertPressure(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_FirstHigh"), m_snlZeroPressure, , DataDirection.FromDataGrid)
        new_static_pressure_struct.mv_pressure.LowTarget(1) = ConvertPressure(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_SecondLow"), m_snlZeroPressure, , DataDirection.FromDataGrid)
        new_static_pressure_struct.mv_pressure.HighTarget(1) = ConvertPressure(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_SecondHigh"), m_snlZeroPressure, , DataDirection.FromDataGrid)
        new_static_pressure_struct.mv_pressure.LowAlarm = ConvertPressure(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_LowAlarm_MV"), m_snlZeroPressure, , DataDirection.FromDataGrid)
        new_static_pressure_struct.mv_pressure.HighAlarm = ConvertPressure(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_HighAlarm_MV"), m_snlZeroPressure, , DataDirection.FromDataGrid)

        new_static_pressure_struct.tunnel_pressure.LowTarget = ConvertPressure(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_Low_Tunnel"), m_snlZeroPressure, , DataDirection.FromDataGrid)
        new_static_pressure_struct.tunnel_pressure.HighTarget = ConvertPressure(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_High_Tunnel"), m_snlZeroPressure, , DataDirection.FromDataGrid)
        new_static_pressure_struct.tunnel_pressure.LowAlarm = ConvertPressure(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_LowAlarm_Tunnel"), m_snlZeroPressure, , DataDirection.FromDataGrid)
        new_static_pressure_struct.tunnel_pressure.HighAlarm = ConvertPressure(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_HighAlarm_Tunnel"), m_snlZeroPressure, , DataDirection.FromDataGrid)

        new_static_pressure_struct.attic_pressure.LowTarget = ConvertPressure(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_Low_Attic"), m_snlZeroPressure, , DataDirection.FromDataGrid)
        new_static_pressure_struct.attic_pressure.HighTarget = ConvertPressure(Utilities.GetValueFromGridByName(dg_table, "StaticPressure_High_Attic"), m_snlZeroPressure, , DataDirection.FromDataGrid)

    End Sub

    ''' <summary>
    ''' Called for each edited cell. In every version the cell either keeps the new value, which is
    ''' then stored in help_array, or gets the last accepted value from help_array written back.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' Version 2 uses the row-number rules of ValueValidationVer2; versions 3 and 4 use the
        ' key-based rules of ValueValidationVer3.
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        ElseIf Table_Version = 2 Then
            ValueValidationVer2(row_num, col_num, dg_table)
        ElseIf Table_Version = 3 Or Table_Version = 4 Then
            ValueValidationVer3(row_num, col_num, dg_table)
        End If
    End Sub
    ''' <summary>
    ''' Checks one edited cell of the 4-row grid. Empty input, non-numeric input or input rejected
    ''' by CheckMinus restores the old value at once. A zero low alarm only warns. The range check
    ''' then keeps or restores the value.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim minval, maxval As Object


        minval = 0
        maxval = 0

        Dim num As Object


        num = dg_table(row_num, col_num, -1)

        Dim step_size As Single
        If num.ToString = "" Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Not Utilities.CheckMinus(num) Or Not IsNumeric(num) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Row 2 holds Low_Alarm. A zero there gets the warning but still goes on to the range
        ' check and can be accepted.
        If (row_num = 2) And (num = 0) Then
            Dim msg_a As String = ""
            msg_a = Language.Item("PP_MessagePressure0") & vbNewLine
            msg_a = msg_a & Language.Item("PP_MessagePressure1") & vbNewLine
            msg_a = msg_a & Language.Item("PP_MessagePressure2") & vbNewLine
            msg_a = msg_a & Language.Item("PP_MessagePressure3")
            MessageBox.Show(msg_a, m_strTableCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        ' Each unit sets a step, the smallest gap kept between a low set point and its high, and
        ' an upper limit. For an unmatched unit, both stay 0, so the upper limit is 0.
        Select Case _PressureUnit
            Case PressureUnits.IWC
                step_size = 0.035
                maxval = 1.021
            Case PressureUnits.InH2O
                step_size = 0.014
                maxval = 0.411
            Case PressureUnits.KPa
                step_size = 4
                maxval = 102
            Case PressureUnits.PA
                step_size = 0.036
                maxval = 1.041
            Case PressureUnits.mmH2O
                step_size = 0.36
                maxval = 10.41
        End Select
        ' Row 0, the low set point, is capped at the high below minus one step, rounded to three
        ' decimals. Row 1, the high set point, must be at least the low above plus one step and
        ' keeps the unit's upper limit. Example in KPa: a high of 50 caps the low at 46.
        Select Case row_num
            Case 0
                minval = 0
                maxval = CSng(String.Format("{0:0.000}", dg_table(row_num + 1, col_num, -1) - step_size))
            Case 1
                minval = CSng(String.Format("{0:0.000}", dg_table(row_num - 1, col_num, -1) + step_size))
            Case 2, 3
                minval = 0

        End Select

        ' On failure the allowed limits are shown and the last accepted value is restored. On
        ' success help_array takes the new value, so later failures fall back to it.
        If Not Utilities.CheckMinMaxValue(num, minval, maxval) Then
            Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), minval, maxval)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = num
        End If
    End Sub

    ''' <summary>
    ''' Same flow as ValueValidationVer1 for the 13-row layout, with the neighbouring low or high
    ''' found by fixed row numbers.
    ''' </summary>
    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim minval, maxval As Object


        minval = 0
        maxval = 0

        Dim num As Object
        num = dg_table(row_num, col_num, -1)

        Dim step_size As Single
        If num.ToString = "" Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Not Utilities.CheckMinus(num) Or Not IsNumeric(num) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' A zero in rows 3, 5 or 8 shows the warning without rejecting the value.
        If (row_num = 3 Or row_num = 8 Or row_num = 5) And (num = 0) Then
            Dim msg_a As String = ""
            msg_a = Language.Item("PP_MessagePressure0") & vbNewLine
            msg_a = msg_a & Language.Item("PP_MessagePressure1") & vbNewLine
            msg_a = msg_a & Language.Item("PP_MessagePressure2") & vbNewLine
            msg_a = msg_a & Language.Item("PP_MessagePressure3")
            MessageBox.Show(msg_a, m_strTableCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Select Case _PressureUnit
            Case PressureUnits.IWC
                step_size = 0.035
                maxval = 1.021
            Case PressureUnits.InH2O
                step_size = 0.014
                maxval = 0.411
            Case PressureUnits.KPa
                step_size = 4
                maxval = 102
            Case PressureUnits.PA
                step_size = 0.036
                maxval = 1.041
            Case PressureUnits.mmH2O
                step_size = 0.36
                maxval = 10.41
        End Select

        ' In the 13-row grid of version 2, rows 1, 6 and 11 hold low targets, and the
        ' row right below each holds its high target. A low may rise to its high minus one step,
        ' and a high may drop to its low plus one step. Example in IWC: a high of 0.500 gives a
        ' low maximum of 0.465, and a low of 0.200 gives a high minimum of 0.235.
        Select Case row_num
            Case 1, 6, 11
                minval = 0
                maxval = CSng(String.Format("{0:0.000}", dg_table(row_num + 1, col_num, -1) - step_size))
            Case 2, 7, 12
                minval = CSng(String.Format("{0:0.000}", dg_table(row_num - 1, col_num, -1) + step_size))
        End Select


        If Not Utilities.CheckMinMaxValue(num, minval, maxval) Then
            Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), minval, maxval)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = num
        End If

    End Sub

    ''' <summary>
    ''' Chooses its rules by the key in column 2 of the edited row instead of by row number, so it
    ''' serves both versions 3 and 4, provided each low key sits directly above its high key.
    ''' </summary>
    Private Sub ValueValidationVer3(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim minval, maxval As Object
        minval = 0
        maxval = 0
        Dim num As Object
        num = dg_table(row_num, col_num, -1)



        If num.ToString = "" Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Not Utilities.CheckMinus(num) Or Not IsNumeric(num) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If
        Dim temp_str As String = CStr(dg_table(row_num, 2, -1))

        ' Any key containing LowAlarm, in either the minimum-vent or the tunnel group, gets the
        ' zero warning; the value still goes on to the range check.
        If (temp_str.Contains("LowAlarm")) And (num = 0) Then
            Dim msg_a As String = ""
            msg_a = Language.Item("PP_MessagePressure0") & vbNewLine
            msg_a = msg_a & Language.Item("PP_MessagePressure1") & vbNewLine
            msg_a = msg_a & Language.Item("PP_MessagePressure2") & vbNewLine
            msg_a = msg_a & Language.Item("PP_MessagePressure3")
            MessageBox.Show(msg_a, m_strTableCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Dim step_size As Single
        Select Case _PressureUnit
            Case PressureUnits.IWC
                step_size = 0.035
                maxval = 1.021
            Case PressureUnits.InH2O
                step_size = 0.014
                maxval = 0.411
            Case PressureUnits.KPa
                step_size = 4
                maxval = 102
            Case PressureUnits.PA
                step_size = 0.036
                maxval = 1.041
            Case PressureUnits.mmH2O
                step_size = 0.36
                maxval = 10.41
        End Select

        'inc by one
        Select Case temp_str
            ' A low target is capped by the high target in the row below. Example in mmH2O: a high
            ' of 5.00 caps the low at 4.64, since the step is 0.36.
            Case "StaticPressure_FirstLow", "StaticPressure_SecondLow", "StaticPressure_Low_Tunnel", "StaticPressure_Low_Attic"
                minval = 0
                maxval = CSng(String.Format("{0:0.000}", dg_table(row_num + 1, col_num, -1) - step_size))
                'dec by one
            Case "StaticPressure_FirstHigh", "StaticPressure_SecondHigh", "StaticPressure_High_Tunnel", "StaticPressure_High_Attic"
                ' A high target must exceed the low in the row above by one step, and its maximum
                ' stays the unit's upper limit. Example in mmH2O: a low of 2.00 sets the minimum
                ' at 2.36.
                minval = CSng(String.Format("{0:0.000}", dg_table(row_num - 1, col_num, -1) + step_size))
            ' Alarm keys land here: minimum 0, and the unit's upper limit as maximum.
            Case Else
                minval = 0
        End Select


        ' Same outcome as the other versions: the limits message and restore on failure, or the
        ' new value recorded in help_array on success.
        If Not Utilities.CheckMinMaxValue(num, minval, maxval) Then
            Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), minval, maxval)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = num
        End If

    End Sub

End Class
