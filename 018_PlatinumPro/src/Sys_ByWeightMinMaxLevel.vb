' Presents parameter table 155 as a two-column grid of labels and values, in one of three layouts
' chosen by Table_Version. InitializeTable creates the data object for the version. CopyData moves
' its fields to or from conv_buf in a fixed order. ConvertDataFromStructureToDataTable fills the
' grid from it, ValueValidation checks each edited cell against help_array, and UpdateStruct
' writes the grid back. Versions 1 and 2 share m_StructMinMaxLevel, while version 3 uses
' m_StructMinMaxLevelVer3 and adds a middle temperature row. The curve-point count is cached in
' m_enumByWeightCurvePoint, which the display, update and UpdateVariables code read.
Imports DalnoMex
Public Class Sys_ByWeightMinMaxLevel
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Holds the data for versions 1 and 2; for version 2 InitializeTable puts a
    ''' Sys_ByWeightMinMaxLevel_StructVer2 here, so the version 2 code can cast it down with CType.
    ''' </summary>
    Public m_StructMinMaxLevel As Sys_ByWeightMinMaxLevel_Struct
    ''' <summary>
    ''' Used only when Table_Version is 3 or higher; for lower versions it stays unassigned.
    ''' </summary>
    Public m_StructMinMaxLevelVer3 As Sys_ByWeightMinMaxLevel_StructVer3
    ''' <summary>
    ''' Index 0 is the caption and indexes 1 to 6 label the six version 1 rows; the version 1 label
    ''' loop stops at the row count, so later entries are not read.
    ''' </summary>
    Protected m_listStrParamsNames As New List(Of String) From {"MinMaxLevelByWeightSetTitle", "MinMaxLevelByWeightSetPointWarm", "MinMaxLevelByWeightSetPointCold", "MinMaxLevelByWeightSetPointAirChange", "MinMaxLevelByWeightSetPointCycleTime", "MinMaxLevelByWeightSetPointOnTime", "MinMaxLevelByWeightSetPointOffTime", "MinMaxLevelByWeightSetPointCycleTime", "MinMaxLevelByWeightSetPointOnTime", "MinMaxLevelByWeightSetPointOffTime"}
    ''' <summary>
    ''' Index 0 is the caption and the eight entries after it label grid rows 0 to 7 in order.
    ''' </summary>
    Protected m_listStrParamsNamesVer2 As New List(Of String) From {"MinMaxLevelByWeightSetTitle", "MinMaxLevelByWeightSetPointWarm", "MinMaxLevelByWeightSetPointCold", "MinMaxLevelByWeightSetPointAirChange", "MinMaxLevelByWeightSetPointCycleTime", "MinMaxLevelByWeightSetPointOnTime", "MinMaxLevelByWeightSetPointOffTime", "MinMaxLevelByWeightAirChangeByHumidity", "MinMaxLevelByWeightAirPerWeight"}
    ''' <summary>
    ''' Index 0 is the caption; the row-label loop writes entry i to row i-1 for every later entry,
    ''' so row 1 gets the middle temperature label.
    ''' </summary>
    Protected m_listStrParamsNamesVer3 As New List(Of String) From {"MinMaxLevelByWeightSetTitle", "MinMaxLevelByWeightSetPointWarm", "MinMaxLevelByWeightSetPointMed", "MinMaxLevelByWeightSetPointCold", "MinMaxLevelByWeightSetPointAirChange", "MinMaxLevelByWeightSetPointCycleTime", "MinMaxLevelByWeightSetPointOnTime", "MinMaxLevelByWeightSetPointOffTime", "MinMaxLevelByWeightAirChangeByHumidity", "MinMaxLevelByWeightAirPerWeight", "MinMaxLevelByLevelsSetTitle"}
    'Version 2 add hum control
    Public Sub New()
        ' Command ID passed to the base table; the grid is shown without column headers.
        m_intTableCommandID = 155
        _ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub

    ''' <summary>
    ''' Must run before CopyData or any grid method, because those dereference the object created
    ''' here and the version 2 code casts it to the Ver2 type.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        If (Table_Version = 1) Then
            m_StructMinMaxLevel = New Sys_ByWeightMinMaxLevel_Struct

        ElseIf (Table_Version = 2) Then
            ' Stored in the base-typed field so that the version 1 and version 2 code can share
            ' the common members; only the casts reach HumCo2Percent and NumOfCurvePoints.
            m_StructMinMaxLevel = New Sys_ByWeightMinMaxLevel_StructVer2

        Else
            ' Any version other than 1 or 2, including 0 or an unexpected number, takes the
            ' version 3 layout here and in every other version switch in this class.
            m_StructMinMaxLevelVer3 = New Sys_ByWeightMinMaxLevel_StructVer3
        End If

    End Sub
    ''' <summary>
    ''' The direction argument is passed unchanged to every converter call, so the same field order
    ''' serves both reading from and writing to conv_buf.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If (Table_Version = 1) Then
            Me.CopyDataVer1(data_direction)
        ElseIf (Table_Version = 2) Then
            Me.CopyDataVer2(data_direction)
        Else
            Me.CopyDataVer3(data_direction)
        End If
    End Sub
    Public Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        ' Passed to every ElementConverterA call; each call gets the same starting value of 1.
        Dim temp_len As Integer = 1
        ' The order of these calls is the buffer layout for version 1: OnTime, OffTime, CycleTime,
        ' AirChange, Warm, Cold. Reordering them would shift every later field.
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.OnTime, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.OffTime, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.CycleTime, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.AirChange, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.WarmTemperature, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.ColdTemperature, data_direction, temp_len)
        ' Refreshed on every copy, so the caption follows the current language.
        m_strTableCaption = Language(m_listStrParamsNames(0))
    End Sub
    ''' <summary>
    ''' Layout for version 2: HumCo2Percent sits between OffTime and CycleTime, and NumOfCurvePoints
    ''' comes last.
    ''' </summary>
    Public Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        Dim temp_len As Integer = 1

        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.OnTime, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.OffTime, data_direction, temp_len)
        ' The cast throws InvalidCastException if InitializeTable did not store a Ver2 object, for
        ' example when the version changed after initialisation.
        Utilities.ElementConverterA(conv_buf, CType(m_StructMinMaxLevel, Sys_ByWeightMinMaxLevel_StructVer2).HumCo2Percent, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.CycleTime, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.AirChange, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.WarmTemperature, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.ColdTemperature, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, CType(m_StructMinMaxLevel, Sys_ByWeightMinMaxLevel_StructVer2).NumOfCurvePoints, data_direction, temp_len)

        m_strTableCaption = Language(m_listStrParamsNamesVer2(0))
        ' Caches the curve-point count for the display and validation code, which read this field
        ' instead of the struct.
        m_enumByWeightCurvePoint = CType(m_StructMinMaxLevel, Sys_ByWeightMinMaxLevel_StructVer2).NumOfCurvePoints
    End Sub
    ''' <summary>
    ''' Layout for version 3: it matches version 2 except that MedTemperature is inserted after
    ''' ColdTemperature and before NumOfCurvePoints.
    ''' </summary>
    Public Sub CopyDataVer3(ByVal data_direction As DalnoMex.DataDirection)
        Dim temp_len As Integer = 1

        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevelVer3.OnTime, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevelVer3.OffTime, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevelVer3.HumCo2Percent, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevelVer3.CycleTime, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevelVer3.AirChange, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevelVer3.WarmTemperature, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevelVer3.ColdTemperature, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevelVer3.MedTemperature, data_direction, temp_len)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevelVer3.NumOfCurvePoints, data_direction, temp_len)

        m_strTableCaption = Language(m_listStrParamsNamesVer3(0))
        ' Set after the copy, so a read from the device updates which rows the version 3 grid
        ' treats as active.
        m_enumByWeightCurvePoint = m_StructMinMaxLevelVer3.NumOfCurvePoints
    End Sub
    ''' <summary>
    ''' The CellFormat calls take row and column indexes in the value column 1; each number format
    ''' matches the converted values written by the ConvertDataFromStructureToDataTable methods.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Column 0 holds only the labels, so the user can edit only column 1.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Row 0 is the warm difference in every version.
        dg_display.CellFormat(0, 1) = "{0:0.0}"

        Select Case Table_Version
            ' Rows 1 and 2 are cold temperature and air change; air change uses two decimals,
            ' matching the "{0:0.00}" format passed to AirWeightConvertor.
            Case 1, 2
                dg_display.CellFormat(1, 1) = "{0:0.0}"
                dg_display.CellFormat(2, 1) = "{0:0.00}"
                If Table_Version = 2 Then
                    ' Rows 6 and 7 exist only in version 2 and hold whole-number humidity percent
                    ' and curve-point count.
                    dg_display.CellFormat(6, 1) = "{0:0}"
                    dg_display.CellFormat(7, 1) = "{0:0}"
                End If
            ' The inserted middle-temperature row pushes cold to row 2, air change to row 3, and
            ' humidity and curve points to rows 7 and 8.
            Case Else
                dg_display.CellFormat(1, 1) = "{0:0.0}"
                dg_display.CellFormat(2, 1) = "{0:0.0}"
                dg_display.CellFormat(3, 1) = "{0:0.00}"
                dg_display.CellFormat(7, 1) = "{0:0}"
                dg_display.CellFormat(8, 1) = "{0:0}"
        End Select

        Return True
    End Function
    ''' <summary>
    ''' The row counts 6, 8 and 9 match the value rows written by the Ver1, Ver2 and Ver3
    ''' conversions.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 2
        If (Table_Version = 1) Then
            Me.m_intTableTotalRows = 6
        ElseIf (Table_Version = 2) Then
            Me.m_intTableTotalRows = 8
        Else
            Me.m_intTableTotalRows = 9
        End If
    End Sub
    ''' <summary>
    ''' The version chosen here must match the version used in CopyData, because each converter
    ''' reads only its own data object.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If (Table_Version = 1) Then
            ConvertDataFromStructureToDataTableVer1(dg_table)
        ElseIf (Table_Version = 2) Then
            ConvertDataFromStructureToDataTableVer2(dg_table)
        Else
            ConvertDataFromStructureToDataTableVer3(dg_table)
        End If
    End Sub

    Public Sub ConvertDataFromStructureToDataTableVer1(ByRef dg_table As datagridTable)
        'Fil the first col with Names
        For i As Integer = 1 To Me.m_intTableTotalRows
            ' Index i-1 turns the 1-based list position into a 0-based grid row, skipping the
            ' caption at index 0; for example, i = 1 writes the warm label into row 0.
            dg_table(i - 1, 0, -1) = Language(m_listStrParamsNames(i))
        Next

        'place view name per row
        dg_table(0, 1, -1) = DiffToView(m_StructMinMaxLevel.WarmTemperature)
        ' TempToView converts cold temperature into display units, while the warm value in row 0
        ' goes through DiffToView because it is a difference rather than an absolute temperature.
        dg_table(1, 1, -1) = TempToView(m_StructMinMaxLevel.ColdTemperature, True)
        dg_table(2, 1, -1) = AirWeightConvertor(m_StructMinMaxLevel.AirChange, DataDirection.ConvertFromStruct, "{0:0.00}")
        dg_table(3, 1, -1) = m_StructMinMaxLevel.CycleTime
        dg_table(4, 1, -1) = m_StructMinMaxLevel.OnTime
        dg_table(5, 1, -1) = m_StructMinMaxLevel.OffTime

        ' Called after every value row is written, so help_array picks up the full set of values;
        ' ValueValidation later restores rejected edits from it.
        UpdateHelpArray(dg_table)

    End Sub
    Public Sub ConvertDataFromStructureToDataTableVer2(ByRef dg_table As datagridTable)
        'Fil the first col with Names
        For i As Integer = 1 To (m_listStrParamsNamesVer2.Count - 1)
            ' The loop runs to Count - 1, so each of the eight labels after the caption fills rows
            ' 0 to 7.
            dg_table(i - 1, 0, -1) = Language(m_listStrParamsNamesVer2(i))
        Next

        'place view name per row
        dg_table(0, 1, -1) = DiffToView(m_StructMinMaxLevel.WarmTemperature)
        dg_table(1, 1, -1) = TempToView(m_StructMinMaxLevel.ColdTemperature, True)
        dg_table(2, 1, -1) = AirWeightConvertor(m_StructMinMaxLevel.AirChange, DataDirection.ConvertFromStruct, "{0:0.00}")
        dg_table(3, 1, -1) = m_StructMinMaxLevel.CycleTime
        dg_table(4, 1, -1) = m_StructMinMaxLevel.OnTime
        dg_table(5, 1, -1) = m_StructMinMaxLevel.OffTime
        dg_table(6, 1, -1) = CType(m_StructMinMaxLevel, Sys_ByWeightMinMaxLevel_StructVer2).HumCo2Percent
        dg_table(7, 1, -1) = CType(m_StructMinMaxLevel, Sys_ByWeightMinMaxLevel_StructVer2).NumOfCurvePoints

        UpdateHelpArray(dg_table)

    End Sub
    ''' <summary>
    ''' Row order is warm diff, middle temp, cold temp, air change, cycle, on, off, humidity, curve
    ''' points, so every row after 0 sits one place lower than in version 2.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableVer3(ByRef dg_table As datagridTable)
        'Fil the first col with Names
        For i As Integer = 1 To (m_listStrParamsNamesVer3.Count - 1)
            ' The loop runs to Count - 1 of the version 3 list, writing entry i into row i-1.
            dg_table(i - 1, 0, -1) = Language(m_listStrParamsNamesVer3(i))
        Next

        'place view name per row
        dg_table(0, 1, -1) = DiffToView(m_StructMinMaxLevelVer3.WarmTemperature)
        ' The cached count, not the struct, decides this: with a three-point curve the middle
        ' temperature is shown, otherwise the row shows "---".
        If m_enumByWeightCurvePoint = CurvePoint.NumOf3 Then
            dg_table(1, 1, -1) = TempToView(m_StructMinMaxLevelVer3.MedTemperature, True)
        Else
            dg_table(1, 1, -1) = "---"
        End If
        dg_table(2, 1, -1) = TempToView(m_StructMinMaxLevelVer3.ColdTemperature, True)
        dg_table(3, 1, -1) = AirWeightConvertor(m_StructMinMaxLevelVer3.AirChange, DataDirection.ConvertFromStruct, "{0:0.00}")
        dg_table(4, 1, -1) = m_StructMinMaxLevelVer3.CycleTime
        dg_table(5, 1, -1) = m_StructMinMaxLevelVer3.OnTime
        dg_table(6, 1, -1) = m_StructMinMaxLevelVer3.OffTime
        dg_table(7, 1, -1) = m_StructMinMaxLevelVer3.HumCo2Percent
        dg_table(8, 1, -1) = m_StructMinMaxLevelVer3.NumOfCurvePoints

        ' Snapshot is taken after the "---" placeholder is written, so that placeholder becomes
        ' the previous value for row 1.
        UpdateHelpArray(dg_table)
    End Sub
    ''' <summary>
    ''' Dispatches on the same version as CopyData; the AbortTransmit argument is not passed on to
    ''' the version methods.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If (Table_Version = 1) Then
            UpdateStructVer1(dg_table, dg_display)
        ElseIf (Table_Version = 2) Then
            UpdateStructVer2(dg_table, dg_display)
        Else
            UpdateStructVer3(dg_table, dg_display)
        End If
    End Sub
    ''' <summary>
    ''' Reverses ConvertDataFromStructureToDataTableVer1 row by row: each row goes back through the
    ''' matching ToTransmit or ConvertToStruct conversion.
    ''' </summary>
    Public Sub UpdateStructVer1(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        'place view name per row
        m_StructMinMaxLevel.WarmTemperature = DiffToTransmit(dg_table(0, 1, -1))
        m_StructMinMaxLevel.ColdTemperature = TempToTransmit(dg_table(1, 1, -1))
        m_StructMinMaxLevel.AirChange = AirWeightConvertor(dg_table(2, 1, -1), DataDirection.ConvertToStruct, "{0:0.00}")
        ' The cell value converts implicitly to UInt16; the ranges ValueValidation enforces (cycle
        ' up to 9999, on/off 10 to 1000) stay inside UInt16.
        m_StructMinMaxLevel.CycleTime = dg_table(3, 1, -1)
        m_StructMinMaxLevel.OnTime = dg_table(4, 1, -1)
        m_StructMinMaxLevel.OffTime = dg_table(5, 1, -1)

    End Sub
    Public Sub UpdateStructVer2(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        'place view name per row
        m_StructMinMaxLevel.WarmTemperature = DiffToTransmit(dg_table(0, 1, -1))
        m_StructMinMaxLevel.ColdTemperature = TempToTransmit(dg_table(1, 1, -1))
        m_StructMinMaxLevel.AirChange = AirWeightConvertor(dg_table(2, 1, -1), DataDirection.ConvertToStruct, "{0:0.00}")
        m_StructMinMaxLevel.CycleTime = dg_table(3, 1, -1)
        m_StructMinMaxLevel.OnTime = dg_table(4, 1, -1)
        m_StructMinMaxLevel.OffTime = dg_table(5, 1, -1)
        ' These writes reach the object stored in m_StructMinMaxLevel, because CType on a class
        ' reference returns the same instance rather than a copy.
        CType(m_StructMinMaxLevel, Sys_ByWeightMinMaxLevel_StructVer2).HumCo2Percent = dg_table(6, 1, -1)
        CType(m_StructMinMaxLevel, Sys_ByWeightMinMaxLevel_StructVer2).NumOfCurvePoints = dg_table(7, 1, -1)

        ' Refreshes the cache from the value just written, so the next display and UpdateVariables
        ' see the edited count.
        m_enumByWeightCurvePoint = CType(m_StructMinMaxLevel, Sys_ByWeightMinMaxLevel_StructVer2).NumOfCurvePoints
    End Sub
    Public Sub UpdateStructVer3(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        'place view name per row
        m_StructMinMaxLevelVer3.WarmTemperature = DiffToTransmit(dg_table(0, 1, -1))
        ' Tested before row 8 is read back, so this uses the count from the previous copy or
        ' update. If the user changes the count from 2 to 3 in the same edit, MedTemperature is
        ' still stored as 0 this pass.
        If (Me.m_enumByWeightCurvePoint = CurvePoint.NumOf3) Then
            m_StructMinMaxLevelVer3.MedTemperature = TempToTransmit(dg_table(1, 1, -1))
        Else
            m_StructMinMaxLevelVer3.MedTemperature = 0
        End If
        ' Cold comes from row 2 here, one row lower than in versions 1 and 2 because of the
        ' middle-temperature row.
        m_StructMinMaxLevelVer3.ColdTemperature = TempToTransmit(dg_table(2, 1, -1))
        m_StructMinMaxLevelVer3.AirChange = AirWeightConvertor(dg_table(3, 1, -1), DataDirection.ConvertToStruct, "{0:0.00}")
        m_StructMinMaxLevelVer3.CycleTime = dg_table(4, 1, -1)
        m_StructMinMaxLevelVer3.OnTime = dg_table(5, 1, -1)
        m_StructMinMaxLevelVer3.OffTime = dg_table(6, 1, -1)
        m_StructMinMaxLevelVer3.HumCo2Percent = dg_table(7, 1, -1)
        m_StructMinMaxLevelVer3.NumOfCurvePoints = dg_table(8, 1, -1)

        ' Updated last, after the MedTemperature decision above has already used the old value.
        m_enumByWeightCurvePoint = m_StructMinMaxLevelVer3.NumOfCurvePoints
    End Sub
    ''' <summary>
    ''' Each rejected entry, whether empty, non-numeric or out of range, is undone by copying the
    ''' previous value from help_array back into the cell.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        'This function will call at the cell end change function before update to the help array
        'so we can take prev val by code : help_array (row_num, col_num)
        'and set val to it in case of invalid value .. fwe can do it from the formatting cell event .. and should prform "cell.value" (new val) validation according to specific table

        Dim MinVal As Object = 0                'i do it object because all cell in help array initial as string , 0 will not pass successfully control 
        Dim MaxVal As Object = 0
        ' Kept as Object because the cell may hold a string; IsNumeric and CheckMinimus below
        ' decide whether it can be treated as a number.
        Dim dbl_val As Object = dg_table(row_num, col_num, -1)
        Dim hyd_test As Boolean = False
        ' An emptied cell is treated as a cancelled edit: the previous value is restored and no
        ' range check or message follows.
        If dbl_val.ToString = "" Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If
        If Utilities.CheckMinus(dbl_val) = False Or IsNumeric(dbl_val) = False Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' The version 3 ranges are the version 1/2 ranges shifted down one row, plus the
        ' middle-temperature rule in row 1.
        If Table_Version >= 3 Then
            Select Case row_num
                Case 0
                    MinVal = DiffToView(-20) 'HysterisDiff
                    MaxVal = DiffToView(50)
                Case 1
                    ' The middle temperature may not be lower than the current cold value in row
                    ' 2; for example, with cold at 5.0, the valid middle range is 5.0 up to the
                    ' converted 25.6.
                    MinVal = dg_table(row_num + 1, col_num, -1)    'MedTemp
                    MaxVal = TempToView(25.6, False)
                Case 2
                    MinVal = TempToView(-20, False)
                    MaxVal = TempToView(50, False)
                Case 3
                    MinVal = AirWeightConvertor(0.1, DataDirection.ConvertFromStruct, "{0:0.00}")
                    MaxVal = AirWeightConvertor(20, DataDirection.ConvertFromStruct, "{0:0.00}")
                Case 4
                    ' Cycle time must cover on time plus off time; with on 300 and off 400, any
                    ' cycle below 700 is rejected.
                    MinVal = Int(dg_table(5, col_num, -1)) + Int(dg_table(6, col_num, -1))
                    MaxVal = 9999
                Case 5, 6
                    ' Flags an on/off edit so that, once accepted, the cycle row can be raised to
                    ' cover the new sum.
                    hyd_test = True
                    MinVal = 10
                    MaxVal = 1000
                Case 7
                    MinVal = 0
                    MaxVal = 100
                Case 8
                    ' Only a two-point or three-point curve is accepted.
                    MinVal = 2
                    MaxVal = 3
            End Select
        Else
            ' Versions 1 and 2 share these rows; version 1 has only six rows, so rows 6 and 7 are
            ' checked only for version 2.
            Select Case row_num
                Case 0
                    MinVal = DiffToView(-20) 'HysterisDiff
                    MaxVal = DiffToView(50)
                Case 1
                    MinVal = TempToView(-20, False)
                    MaxVal = TempToView(50, False)
                Case 2
                    MinVal = AirWeightConvertor(0.1, DataDirection.ConvertFromStruct, "{0:0.00}")
                    MaxVal = AirWeightConvertor(20, DataDirection.ConvertFromStruct, "{0:0.00}")
                Case 3
                    ' Same rule as the version 3 cycle row, but cycle, on and off sit in rows 3, 4
                    ' and 5.
                    MinVal = Int(dg_table(4, col_num, -1)) + Int(dg_table(5, col_num, -1))
                    MaxVal = 9999
                Case 4, 5
                    hyd_test = True
                    MinVal = 10
                    MaxVal = 1000
                Case 6
                    MinVal = 0
                    MaxVal = 100
                Case 7
                    MinVal = 2
                    MaxVal = 3
            End Select
        End If

        ' Both limits are already in display units, so they are compared directly with the typed
        ' value and shown in the message as given.
        If Utilities.CheckMinMaxValue(dbl_val, MinVal, MaxVal) = False Then
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), MinVal, MaxVal)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else                                                                            'NewVal Is Valid Val .. We Can upDadate The Help_Array (Change PrevVal HelpArray Array With the new val to update it in the help array)
            ' Storing the accepted value makes it the restore point for the next rejected edit of
            ' this cell.
            help_array(row_num, col_num) = dbl_val
            If Table_Version >= 3 Then
                ' After an on/off change, cycle is pushed up to on + off if it is now too small.
                ' For example, with on 300, off 400 and cycle 600, cycle becomes 700 and
                ' help_array is updated to match.
                If hyd_test And Int(dg_table(5, col_num, -1)) + Int(dg_table(6, col_num, -1)) > Int(dg_table(4, col_num, -1)) Then
                    dg_table(4, col_num, -1) = Int(dg_table(5, col_num, -1)) + Int(dg_table(6, col_num, -1))
                    help_array(4, col_num) = dg_table(4, col_num, -1)
                End If

            Else
                ' Same cycle adjustment for versions 1 and 2, using rows 3, 4 and 5.
                If hyd_test And Int(dg_table(4, col_num, -1)) + Int(dg_table(5, col_num, -1)) > Int(dg_table(3, col_num, -1)) Then
                    dg_table(3, col_num, -1) = Int(dg_table(4, col_num, -1)) + Int(dg_table(5, col_num, -1))
                    help_array(3, col_num) = dg_table(3, col_num, -1)
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Field order here has no effect on the buffer; the CopyDataVer1 call order alone sets the
    ''' layout.
    ''' </summary>
    Class Sys_ByWeightMinMaxLevel_Struct
        Public OnTime As UInt16
        Public OffTime As UInt16
        Public CycleTime As UInt16
        Public AirChange As Single
        Public WarmTemperature As Single
        Public ColdTemperature As Single
    End Class

    ''' <summary>
    ''' Inheriting the version 1 fields lets the version 1 and version 2 code use the same
    ''' m_StructMinMaxLevel members, with casts only for the two added fields.
    ''' </summary>
    Class Sys_ByWeightMinMaxLevel_StructVer2
        Inherits Sys_ByWeightMinMaxLevel_Struct
        Public HumCo2Percent As UInt16
        Public NumOfCurvePoints As Integer
    End Class
    ''' <summary>
    ''' A separate class, not derived from the others, so version 3 code never casts and always goes
    ''' through m_StructMinMaxLevelVer3.
    ''' </summary>
    Class Sys_ByWeightMinMaxLevel_StructVer3
        Public OnTime As UInt16
        Public OffTime As UInt16
        Public HumCo2Percent As UInt16
        Public CycleTime As UInt16
        Public AirChange As Single
        Public WarmTemperature As Single
        Public ColdTemperature As Single
        Public MedTemperature As Single
        Public NumOfCurvePoints As Integer
    End Class
    ''' <summary>
    ''' Only versions 2 and higher carry a curve-point count, so version 1 adds nothing to the list.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        If Table_Version >= 2 Then
            VariablesList.Add(m_enumByWeightCurvePoint)
        End If
    End Sub
End Class
