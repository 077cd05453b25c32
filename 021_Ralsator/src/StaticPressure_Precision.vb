' Moves a set of pressure limits between a raw byte buffer, a struct and a two-column editable
' grid, and Table_Version chooses the layout and the unit conversion. CopyData fills
' static_pressure from conv_buf or writes it back. ConvertDataFromStructureToDataTable turns the
' struct into titled grid rows, ValueValidation checks each edited cell against limits that depend
' on the unit, and UpdateStruct converts the edited rows back into the struct. help_array holds
' the last accepted value of each cell, and a rejected edit is replaced by it. Versions 1 and 4
' show 11 rows with one blank separator; versions 2 and 3 show 14 rows, adding attic and Banb(2)
' after a second separator.
Imports DalnoMex

''' <summary>
''' The base table supplies conv_buf, Table_Version, IsBigEndian, the pressure unit and help_array;
''' this class supplies the layout, conversions and limits for this one table.
''' </summary>
Public Class StaticPressure_Precision
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' Device-side copy of the values. CopyData reads and writes it against conv_buf, the
    ''' UpdateDataGrid methods read it into the grid, and the UpdateStruct methods write it back
    ''' from the grid.
    ''' </summary>
    Dim static_pressure As StaticPressure_Struct

    ''' <summary>
    ''' Sets the command id this table is sent under, hides the column header row and turns on the
    ''' base class's send-to option.
    ''' </summary>
    Public Sub New()
        Me.m_intTableCommandID = 42
        MyBase._ShowColumnsHeader = False
        MyBase.enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Select Case takes the first matching case, so version 4 goes to the Ver1 layout even
        ' though it is also >= 2. Versions 2, 3 and above use Ver2, and versions below 1 copy
        ' nothing.
        Select Case MyBase.Table_Version
            Case 1, 4
                CopyDataVer1(data_direction)
            Case Is >= 2
                CopyDataVer2(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        ' The arrays are reset only when reading into the struct; in the other direction the
        ' struct is written out as it stands.
        If data_direction = DalnoMex.DataDirection.ToStruct Then InitTableStruct()

        ' Fixed offsets four apart, starting at 1: Low_Temp at 1 and 5, High_Temp at 9 and 13, and
        ' so on up to Banb(1) at 37. No byte-order flag is passed, and attic and Banb(2) have no
        ' slot in this layout.
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.Low_Temp(0), data_direction, 1)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.Low_Temp(1), data_direction, 5)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.High_Temp(0), data_direction, 9)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.High_Temp(1), data_direction, 13)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.Low_Alarm(0), data_direction, 17)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.Low_Alarm(1), data_direction, 21)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.High_Alarm(0), data_direction, 25)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.High_Alarm(1), data_direction, 29)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.Banb(0), data_direction, 33)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.Banb(1), data_direction, 37)

    End Sub

    Private Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        Dim index As Integer
        ' Unlike Ver1, one index variable starting at 1 is handed to every call instead of fixed
        ' offsets. The calls go in the order attic, the eight limit values, then each Banb entry,
        ' and each one uses the base class's byte order.
        index = 1
        If data_direction = DalnoMex.DataDirection.ToStruct Then InitTableStruct()

        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.attic, data_direction, index, MyBase.IsBigEndian)

        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.Low_Temp(0), data_direction, index, MyBase.IsBigEndian)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.Low_Temp(1), data_direction, index, MyBase.IsBigEndian)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.High_Temp(0), data_direction, index, MyBase.IsBigEndian)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.High_Temp(1), data_direction, index, MyBase.IsBigEndian)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.Low_Alarm(0), data_direction, index, MyBase.IsBigEndian)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.Low_Alarm(1), data_direction, index, MyBase.IsBigEndian)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.High_Alarm(0), data_direction, index, MyBase.IsBigEndian)
        Utilities.ElementConverter(MyBase.conv_buf, static_pressure.High_Alarm(1), data_direction, index, MyBase.IsBigEndian)

        ' Walks every Banb entry Initialize created. The version 2 and 3 grids read Banb(2), so
        ' this layout is expected to hold at least three entries.
        For i As Short = 0 To static_pressure.Banb.Length - 1
            Utilities.ElementConverter(MyBase.conv_buf, static_pressure.Banb(i), data_direction, index, MyBase.IsBigEndian)
        Next
    End Sub

    'Set the display of the DataGrid of the table
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Version 4 again matches the first case and gets the Ver1 grid. A version below 1 matches
        ' nothing, and the function returns its default of False.
        Select Case MyBase.Table_Version
            Case 1, 4
                PrepareGridForDisplay = DisplayDataGridVer1(dg_display)
            Case Is >= 2
                PrepareGridForDisplay = DisplayDataGridVer2(dg_display)
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Column 0 holds the row titles and is locked, so only column 1 takes values.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Millibar, psi and kPa show three decimals and atm shows two. Atmp has no case here, so
        ' for it ColumnFormat(1) keeps whatever it already held.
        Select Case _PressureUnit
            Case DalnoMex.PressureUnits.MilliBar
                dg_display.ColumnFormat(1) = "{0:0.000}"
            Case DalnoMex.PressureUnits.Psi
                dg_display.ColumnFormat(1) = "{0:0.000}"
            Case DalnoMex.PressureUnits.Kpa
                dg_display.ColumnFormat(1) = "{0:0.000}"
            Case DalnoMex.PressureUnits.Atm
                dg_display.ColumnFormat(1) = "{0:0.00}"
        End Select

        dg_display.ColumnSpecialPresentation(1) = "0.000"
        ' Rows 0 and 6 are title rows with no values; UpdateDataGridVer1 and Ver4 put an empty
        ' string in row 6's value cell.
        dg_display.SetRowAsHeader(0)
        dg_display.SetRowAsHeader(6)

        Return True
    End Function

    Private Function DisplayDataGridVer2(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Select Case _PressureUnit
            Case DalnoMex.PressureUnits.MilliBar
                dg_display.ColumnFormat(1) = "{0:0.000}"
            Case DalnoMex.PressureUnits.Psi
                dg_display.ColumnFormat(1) = "{0:0.000}"
            Case DalnoMex.PressureUnits.Kpa
                dg_display.ColumnFormat(1) = "{0:0.000}"
            Case DalnoMex.PressureUnits.Atm
                dg_display.ColumnFormat(1) = "{0:0.00}"
        End Select

        dg_display.ColumnSpecialPresentation(1) = "0.000"
        dg_display.SetRowAsHeader(0)
        dg_display.SetRowAsHeader(6)
        ' Row 11 is the second blank separator, which versions 2 and 3 place before attic and
        ' Banb(2).
        dg_display.SetRowAsHeader(11)

        Return True
    End Function

    ''' <summary>
    ''' These counts must match the rows the UpdateDataGrid methods fill: 11 for versions 1 and 4
    ''' (rows 0 to 10) and 14 for every other version (rows 0 to 13).
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        'number of columns of the displayed table
        m_intTableTotalColumns = 2
        'number of rows of the displayed table
        If MyBase.Table_Version = 1 Or MyBase.Table_Version = 4 Then
            m_intTableTotalRows = 11
        Else
            m_intTableTotalRows = 14
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ' Each version fills the grid with its own conversion: versions 1 and 2 use
        ' Pressure_Convert with m_snlZeroPressure, version 4 uses PressureConvertArm and version 3
        ' uses PressureToView. Any other version leaves the table unfilled.
        If MyBase.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        ElseIf MyBase.Table_Version = 4 Then
            UpdateDataGridVer4(dg_table)
        ElseIf MyBase.Table_Version = 2 Then
            UpdateDataGridVer2(dg_table)
        ElseIf MyBase.Table_Version = 3 Then
            UpdateDataGridVer3(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        ' The loop bound is m_intTableTotalRows, so with the 11 rows SetRowsAndColsNum sets for
        ' this version it reads title keys PP_P_Pressure0 to PP_P_Pressure10.
        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Me.Language("PP_P_Pressure" & i), i, 0)
        Next i

        ' Rows 8 to 10 hold the second group's Low_Alarm, High_Alarm and Banb, so they take the
        ' same titles as rows 3 to 5, replacing the ones the loop put there.
        dg_table(8, 0) = Me.Language("PP_P_Pressure3")
        dg_table(9, 0) = Me.Language("PP_P_Pressure4")
        dg_table(10, 0) = Me.Language("PP_P_Pressure5")


        'Ditrbute the data between the grid's rows

        dg_table.AddData(Pressure_Convert(static_pressure.Low_Temp(0), m_snlZeroPressure, 1), 1, 1)
        ' Rows 1 to 5 hold Low_Temp(0), High_Temp(0), Low_Alarm(0), High_Alarm(0) and Banb(0).
        ' Each is passed through Pressure_Convert with flag 1, and UpdateStructVer1 reads the same
        ' cells back with flag 0.
        dg_table.AddData(Pressure_Convert(static_pressure.High_Temp(0), m_snlZeroPressure, 1), 2, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.Low_Alarm(0), m_snlZeroPressure, 1), 3, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.High_Alarm(0), m_snlZeroPressure, 1), 4, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.Banb(0), m_snlZeroPressure, 1), 5, 1)
        dg_table.AddData("", 6, 1)  'Empty line
        ' The second group has no High_Temp(1) row, so that element is neither shown nor edited
        ' and keeps its value in static_pressure.
        dg_table.AddData(Pressure_Convert(static_pressure.Low_Temp(1), m_snlZeroPressure, 1), 7, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.Low_Alarm(1), m_snlZeroPressure, 1), 8, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.High_Alarm(1), m_snlZeroPressure, 1), 9, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.Banb(1), m_snlZeroPressure, 1), 10, 1)


        ' Called only after every cell is placed, so it sees the finished grid; ValueValidation
        ' later restores rejected edits from help_array.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Private Sub UpdateDataGridVer4(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Me.Language("PP_P_Pressure" & i), i, 0)
        Next i

        dg_table(8, 0) = Me.Language("PP_P_Pressure3")
        dg_table(9, 0) = Me.Language("PP_P_Pressure4")
        dg_table(10, 0) = Me.Language("PP_P_Pressure5")

        'Distribute the data between the grid's rows
        'first - call the function PressureConvertArm to convert from arm to type of pressure

        dg_table.AddData(CType(MyBase.PressureConvertArm(static_pressure.Low_Temp(0), DalnoMex.DataDirection.ToTable), Object), 1, 1)
        ' Version 4 uses the Ver1 row layout but converts through the base class's
        ' PressureConvertArm in the ToTable direction, and UpdateStructVer4 uses ToStruct on the
        ' way back. CType to Object boxes the result for AddData.
        dg_table.AddData(CType(MyBase.PressureConvertArm(static_pressure.High_Temp(0), DalnoMex.DataDirection.ToTable), Object), 2, 1)
        dg_table.AddData(CType(MyBase.PressureConvertArm(static_pressure.Low_Alarm(0), DalnoMex.DataDirection.ToTable), Object), 3, 1)
        dg_table.AddData(CType(MyBase.PressureConvertArm(static_pressure.High_Alarm(0), DalnoMex.DataDirection.ToTable), Object), 4, 1)
        dg_table.AddData(CType(MyBase.PressureConvertArm(static_pressure.Banb(0), DalnoMex.DataDirection.ToTable), Object), 5, 1)
        dg_table.AddData("", 6, 1)  'Empty line
        dg_table.AddData(CType(MyBase.PressureConvertArm(static_pressure.Low_Temp(1), DalnoMex.DataDirection.ToTable), Object), 7, 1)
        dg_table.AddData(CType(MyBase.PressureConvertArm(static_pressure.Low_Alarm(1), DalnoMex.DataDirection.ToTable), Object), 8, 1)
        dg_table.AddData(CType(MyBase.PressureConvertArm(static_pressure.High_Alarm(1), DalnoMex.DataDirection.ToTable), Object), 9, 1)
        dg_table.AddData(CType(MyBase.PressureConvertArm(static_pressure.Banb(1), DalnoMex.DataDirection.ToTable), Object), 10, 1)

        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Private Sub UpdateDataGridVer2(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        ' copy titles from the language file
        For i = 0 To 8
            ' Only titles 0 to 8 come from this loop; rows 9 to 13 are titled below.
            dg_table.AddData(Me.Language("PP_P_Pressure" & i), i, 0)
        Next i

        ' Row 8 first gets PP_P_Pressure8 from the loop and is then overwritten with
        ' PP_P_Pressure3. That title goes instead to row 11, the second separator, and rows 12 and
        ' 13 take titles 7 and 5.
        dg_table(8, 0) = Me.Language("PP_P_Pressure3")
        dg_table(9, 0) = Me.Language("PP_P_Pressure4")
        dg_table(10, 0) = Me.Language("PP_P_Pressure5")
        dg_table(11, 0) = Me.Language("PP_P_Pressure8")
        dg_table(12, 0) = Me.Language("PP_P_Pressure7")
        dg_table(13, 0) = Me.Language("PP_P_Pressure5")

        dg_table.AddData(Pressure_Convert(static_pressure.Low_Temp(0), m_snlZeroPressure, 1), 1, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.High_Temp(0), m_snlZeroPressure, 1), 2, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.Low_Alarm(0), m_snlZeroPressure, 1), 3, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.High_Alarm(0), m_snlZeroPressure, 1), 4, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.Banb(0), m_snlZeroPressure, 1), 5, 1)
        dg_table.AddData("", 6, 1)  'Empty line
        dg_table.AddData(Pressure_Convert(static_pressure.Low_Temp(1), m_snlZeroPressure, 1), 7, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.Low_Alarm(1), m_snlZeroPressure, 1), 8, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.High_Alarm(1), m_snlZeroPressure, 1), 9, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.Banb(1), m_snlZeroPressure, 1), 10, 1)
        dg_table.AddData("", 11, 1)  'Empty line
        ' attic and Banb(2) appear only in versions 2 and 3, after the second separator.
        dg_table.AddData(Pressure_Convert(static_pressure.attic, m_snlZeroPressure, 1), 12, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.Banb(2), m_snlZeroPressure, 1), 13, 1)


        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Private Sub UpdateDataGridVer3(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        ' copy titles from the language file
        For i = 0 To 8
            dg_table.AddData(Me.Language("PP_P_Pressure" & i), i, 0)
        Next i

        dg_table(8, 0) = Me.Language("PP_P_Pressure3")
        dg_table(9, 0) = Me.Language("PP_P_Pressure4")
        dg_table(10, 0) = Me.Language("PP_P_Pressure5")
        dg_table(11, 0) = Me.Language("PP_P_Pressure8")
        dg_table(12, 0) = Me.Language("PP_P_Pressure7")
        dg_table(13, 0) = Me.Language("PP_P_Pressure5")

        ' Same rows and titles as version 2, but each value goes through PressureToView, and
        ' UpdateStructVer3 reads the cells back with PressureToTransmit.
        dg_table.AddData(PressureToView(static_pressure.Low_Temp(0)), 1, 1)
        dg_table.AddData(PressureToView(static_pressure.High_Temp(0)), 2, 1)
        dg_table.AddData(PressureToView(static_pressure.Low_Alarm(0)), 3, 1)
        dg_table.AddData(PressureToView(static_pressure.High_Alarm(0)), 4, 1)
        dg_table.AddData(PressureToView(static_pressure.Banb(0)), 5, 1)
        dg_table.AddData("", 6, 1)  'Empty line
        dg_table.AddData(PressureToView(static_pressure.Low_Temp(1)), 7, 1)
        dg_table.AddData(PressureToView(static_pressure.Low_Alarm(1)), 8, 1)
        dg_table.AddData(PressureToView(static_pressure.High_Alarm(1)), 9, 1)
        dg_table.AddData(PressureToView(static_pressure.Banb(1)), 10, 1)
        dg_table.AddData("", 11, 1)  'Empty line
        dg_table.AddData(PressureToView(static_pressure.attic), 12, 1)
        dg_table.AddData(PressureToView(static_pressure.Banb(2)), 13, 1)


        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Dispatches on the exact version, matching ConvertDataFromStructureToDataTable, so each
        ' row is read back with the partner of the conversion that filled it. Any other version
        ' leaves the struct unchanged.
        If MyBase.Table_Version = 1 Then
            UpdateStructVer1(dg_table)
        ElseIf MyBase.Table_Version = 4 Then
            UpdateStructVer4(dg_table)
        ElseIf MyBase.Table_Version = 2 Then
            UpdateStructVer2(dg_table)
        ElseIf MyBase.Table_Version = 3 Then
            UpdateStructVer3(dg_table)
        End If
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable)
        'copy temperatures into structure

        static_pressure.Low_Temp(0) = Pressure_Convert(CType(dg_table(1, 1), Single), m_snlZeroPressure, 0)
        ' Each cell is cast to Single, so these reads rely on ValueValidation having kept column 1
        ' numeric; a cell that cannot be cast would throw. Title row 0 and separator row 6 are not
        ' read.
        static_pressure.High_Temp(0) = Pressure_Convert(CType(dg_table(2, 1), Single), m_snlZeroPressure, 0)
        static_pressure.Low_Alarm(0) = Pressure_Convert(CType(dg_table(3, 1), Single), m_snlZeroPressure, 0)
        static_pressure.High_Alarm(0) = Pressure_Convert(CType(dg_table(4, 1), Single), m_snlZeroPressure, 0)
        static_pressure.Banb(0) = Pressure_Convert(CType(dg_table(5, 1), Single), m_snlZeroPressure, 0)
        ' High_Temp(1) has no row, so it is not written here.
        static_pressure.Low_Temp(1) = Pressure_Convert(CType(dg_table(7, 1), Single), m_snlZeroPressure, 0)
        static_pressure.Low_Alarm(1) = Pressure_Convert(CType(dg_table(8, 1), Single), m_snlZeroPressure, 0)
        static_pressure.High_Alarm(1) = Pressure_Convert(CType(dg_table(9, 1), Single), m_snlZeroPressure, 0)
        static_pressure.Banb(1) = Pressure_Convert(CType(dg_table(10, 1), Single), m_snlZeroPressure, 0)

    End Sub

    Private Sub UpdateStructVer2(ByVal dg_table As DalnoMex.datagridTable)

        'copy temperatures into structure
        static_pressure.Low_Temp(0) = Pressure_Convert(CType(dg_table(1, 1), Single), m_snlZeroPressure, 0)
        static_pressure.High_Temp(0) = Pressure_Convert(CType(dg_table(2, 1), Single), m_snlZeroPressure, 0)
        static_pressure.Low_Alarm(0) = Pressure_Convert(CType(dg_table(3, 1), Single), m_snlZeroPressure, 0)
        static_pressure.High_Alarm(0) = Pressure_Convert(CType(dg_table(4, 1), Single), m_snlZeroPressure, 0)
        static_pressure.Banb(0) = Pressure_Convert(CType(dg_table(5, 1), Single), m_snlZeroPressure, 0)
        static_pressure.Low_Temp(1) = Pressure_Convert(CType(dg_table(7, 1), Single), m_snlZeroPressure, 0)
        static_pressure.Low_Alarm(1) = Pressure_Convert(CType(dg_table(8, 1), Single), m_snlZeroPressure, 0)
        static_pressure.High_Alarm(1) = Pressure_Convert(CType(dg_table(9, 1), Single), m_snlZeroPressure, 0)
        static_pressure.Banb(1) = Pressure_Convert(CType(dg_table(10, 1), Single), m_snlZeroPressure, 0)
        ' Rows 12 and 13 feed attic and Banb(2); row 11 is the blank separator and is skipped.
        static_pressure.attic = Pressure_Convert(CType(dg_table(12, 1), Single), m_snlZeroPressure, 0)
        static_pressure.Banb(2) = Pressure_Convert(CType(dg_table(13, 1), Single), m_snlZeroPressure, 0)
    End Sub

    Private Sub UpdateStructVer4(ByVal dg_table As DalnoMex.datagridTable)
        'copy temperatures into structure

        static_pressure.Low_Temp(0) = MyBase.PressureConvertArm(CType(dg_table(1, 1), Single), DalnoMex.DataDirection.ToStruct)
        ' PressureConvertArm in the ToStruct direction is the counterpart of the ToTable call in
        ' UpdateDataGridVer4.
        static_pressure.High_Temp(0) = MyBase.PressureConvertArm(CType(dg_table(2, 1), Single), DalnoMex.DataDirection.ToStruct)
        static_pressure.Low_Alarm(0) = MyBase.PressureConvertArm(CType(dg_table(3, 1), Single), DalnoMex.DataDirection.ToStruct)
        static_pressure.High_Alarm(0) = MyBase.PressureConvertArm(CType(dg_table(4, 1), Single), DalnoMex.DataDirection.ToStruct)
        static_pressure.Banb(0) = MyBase.PressureConvertArm(CType(dg_table(5, 1), Single), DalnoMex.DataDirection.ToStruct)
        static_pressure.Low_Temp(1) = MyBase.PressureConvertArm(CType(dg_table(7, 1), Single), DalnoMex.DataDirection.ToStruct)
        static_pressure.Low_Alarm(1) = MyBase.PressureConvertArm(CType(dg_table(8, 1), Single), DalnoMex.DataDirection.ToStruct)
        static_pressure.High_Alarm(1) = MyBase.PressureConvertArm(CType(dg_table(9, 1), Single), DalnoMex.DataDirection.ToStruct)
        static_pressure.Banb(1) = MyBase.PressureConvertArm(CType(dg_table(10, 1), Single), DalnoMex.DataDirection.ToStruct)

    End Sub

    Private Sub UpdateStructVer3(ByVal dg_table As DalnoMex.datagridTable)
        ' Reads the same rows as UpdateStructVer2, each passed through PressureToTransmit.
        static_pressure.Low_Temp(0) = PressureToTransmit(CType(dg_table(1, 1), Single))
        static_pressure.High_Temp(0) = PressureToTransmit(CType(dg_table(2, 1), Single))
        static_pressure.Low_Alarm(0) = PressureToTransmit(CType(dg_table(3, 1), Single))
        static_pressure.High_Alarm(0) = PressureToTransmit(CType(dg_table(4, 1), Single))
        static_pressure.Banb(0) = PressureToTransmit(CType(dg_table(5, 1), Single))
        static_pressure.Low_Temp(1) = PressureToTransmit(CType(dg_table(7, 1), Single))
        static_pressure.Low_Alarm(1) = PressureToTransmit(CType(dg_table(8, 1), Single))
        static_pressure.High_Alarm(1) = PressureToTransmit(CType(dg_table(9, 1), Single))
        static_pressure.Banb(1) = PressureToTransmit(CType(dg_table(10, 1), Single))
        static_pressure.attic = PressureToTransmit(CType(dg_table(12, 1), Single))
        static_pressure.Banb(2) = PressureToTransmit(CType(dg_table(13, 1), Single))
    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ' Version 1 gets the Ver1 limits. Every version from 2 up, including 4, gets the Ver2
        ' limits with their row-to-row checks, even though version 4 uses the Ver1 layout
        ' elsewhere. Versions below 1 are not validated.
        Select Case MyBase.Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
            Case Is >= 2
                ValueValidationVer2(row_num, col_num, dg_table)
        End Select
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0

        ' value is the cell just edited; help_array(row_num, col_num) holds the last accepted
        ' value, and a rejected edit is put back to it.
        Dim value As Object = dg_table(row_num, col_num)

        ' A cleared cell is restored, not accepted.
        If value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' A value that fails CheckMinus or is not numeric is restored without any message. Or does
        ' not short-circuit, so CheckMinus also sees non-numeric text.
        If Utilities.CheckMinus(value) = False Or IsNumeric(value) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' And binds tighter than Or, so this reads (row 3 and zero) or (row 8 and zero). A zero in
        ' either Low_Alarm row shows the warning, but the value then goes on to the range check
        ' and can still pass, since the minimum there is 0.
        If (row_num = 3) And value = 0 Or (row_num = 8) And value = 0 Then
            Dim warning_message As String = ""
            warning_message = Me.Language("PP_MessagePressure0") & vbCrLf
            warning_message = warning_message & Me.Language("PP_MessagePressure1") & vbCrLf
            warning_message = warning_message & Me.Language("PP_MessagePressure2") & vbCrLf
            warning_message = warning_message & Me.Language("PP_MessagePressure3")
            MessageBox.Show(warning_message, m_strTableCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        'check if the value is INVALID
        Select Case _PressureUnit
            ' Each unit has its own ceiling, and the Banb rows 5 and 10 also get a floor above
            ' zero. In psi, for example, row 5 allows 0.02 to 0.411 while row 3 allows 0 to 0.411.
            Case DalnoMex.PressureUnits.MilliBar
                max_value = 1.023
                min_value = 0
                If row_num = 5 Or row_num = 10 Then
                    min_value = 0.049
                End If
            Case DalnoMex.PressureUnits.Psi
                max_value = 0.411
                min_value = 0
                If row_num = 5 Or row_num = 10 Then
                    min_value = 0.02
                End If
            Case DalnoMex.PressureUnits.Kpa
                max_value = 102
                min_value = 0
                If row_num = 5 Or row_num = 10 Then
                    min_value = 5
                End If
            Case DalnoMex.PressureUnits.Atm
                max_value = 1.044
                min_value = 0
                If row_num = 5 Or row_num = 10 Then
                    min_value = 0.05
                End If
            Case DalnoMex.PressureUnits.Atmp
                ' The Atmp limits are ten times the Atm ones: 10.44 against 1.044 and 0.5 against
                ' 0.05.
                max_value = 10.44
                min_value = 0
                If row_num = 5 Or row_num = 10 Then
                    min_value = 0.5
                End If
        End Select

        ' On failure the limits are shown with PB_Message5 and the old value comes back. On
        ' success help_array records the new value, so later rejections fall back to it.
        If Utilities.CheckMinMaxValue(value, min_value, max_value) = False Then

            Utilities.ShowMinMaxMsg(CType(Me.Language("PB_Message5"), String), min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If

    End Sub

    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim value As Object = dg_table(row_num, col_num)

        If value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Utilities.CheckMinus(value) = False Or IsNumeric(value) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If (row_num = 3) And value = 0 Or (row_num = 8) And value = 0 Then
            Dim warning_message As String = ""
            warning_message = Me.Language("PP_MessagePressure0") & vbCrLf
            warning_message = warning_message & Me.Language("PP_MessagePressure1") & vbCrLf
            warning_message = warning_message & Me.Language("PP_MessagePressure2") & vbCrLf
            warning_message = warning_message & Me.Language("PP_MessagePressure3")
            MessageBox.Show(warning_message, m_strTableCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        'check if the value is INVALID
        Select Case _PressureUnit
            ' Ceilings differ slightly from Ver1 (1.021 here against 1.023 mbar). Rows 3, 4, 8 and
            ' 9 are also bounded by other cells in the same column, and the Banb rows 5, 10 and 13
            ' get a floor. Row 12 (attic) keeps the plain range of 0 to the ceiling.
            Case DalnoMex.PressureUnits.MilliBar
                max_value = 1.021
                min_value = 0
                ' Row 3 may not exceed row 2, row 4 may not be below row 1, row 8 may not exceed
                ' row 7 and row 9 may not be below row 7. In millibar with 0.8 in row 2, entering
                ' 0.9 in row 3 fails because max_value becomes 0.8, so the message shows 0 and 0.8
                ' and the cell reverts.
                Select Case row_num
                    Case 3
                        max_value = dg_table(2, col_num)
                    Case 5, 10, 13
                        min_value = 0.05
                    Case 4
                        min_value = dg_table(1, col_num)
                    Case 8
                        max_value = dg_table(7, col_num)
                    Case 9
                        min_value = dg_table(7, col_num)
                End Select
            Case DalnoMex.PressureUnits.Psi
                max_value = 0.41
                min_value = 0
                Select Case row_num
                    Case 3
                        max_value = dg_table(2, col_num)
                    Case 5, 10, 13
                        min_value = 0.02
                    Case 4
                        min_value = dg_table(1, col_num)
                    Case 8
                        max_value = dg_table(7, col_num)
                    Case 9
                        min_value = dg_table(7, col_num)
                End Select
            Case DalnoMex.PressureUnits.Kpa
                max_value = 102
                min_value = 0
                Select Case row_num
                    Case 3
                        max_value = dg_table(2, col_num)
                    Case 5, 10, 13
                        min_value = 5
                    Case 4
                        min_value = dg_table(1, col_num)
                    Case 8
                        max_value = dg_table(7, col_num)
                    Case 9
                        min_value = dg_table(7, col_num)
                End Select
            Case DalnoMex.PressureUnits.Atm
                max_value = 1.041
                min_value = 0
                Select Case row_num
                    Case 3
                        max_value = dg_table(2, col_num)
                    Case 5, 10, 13
                        min_value = 0.051
                    Case 4
                        min_value = dg_table(1, col_num)
                    Case 8
                        max_value = dg_table(7, col_num)
                    Case 9
                        min_value = dg_table(7, col_num)
                End Select
            Case DalnoMex.PressureUnits.Atmp
                ' As in Ver1, Atmp is ten times Atm: 10.41 against 1.041 and 0.51 against 0.051.
                max_value = 10.41
                min_value = 0
                Select Case row_num
                    Case 3
                        max_value = dg_table(2, col_num)
                    Case 5, 10, 13
                        min_value = 0.51
                    Case 4
                        min_value = dg_table(1, col_num)
                    Case 8
                        max_value = dg_table(7, col_num)
                    Case 9
                        min_value = dg_table(7, col_num)
                End Select
        End Select

        ' The bounds read from other cells come straight from the grid as Objects and go to
        ' CheckMinMaxValue unconverted.
        If Utilities.CheckMinMaxValue(value, min_value, max_value) = False Then

            Utilities.ShowMinMaxMsg(CType(Me.Language("PB_Message5"), String), min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If
    End Sub

    ''' <summary>
    ''' Sizes the struct's arrays before the buffer is read into it.
    ''' </summary>
    Private Sub InitTableStruct()
        ' Called from both CopyData layouts before any element is read into the struct.
        static_pressure.Initialize()
    End Sub

End Class
