' Maps a controller table of min/max level settings between the binary buffer conv_buf, a private
' structure and a two-column editable grid, using one of two layouts chosen by Table_Version.
' CopyData fills or empties the structure from the buffer. ConvertDataFromStructureToDataTable
' writes labels and display-unit values into the grid. ValueValidation checks each edit against
' help_array, and UpdateStruct converts the edited grid back into the structure. The version 1
' layout is used only when Table_Version is exactly 1; any other value selects the version 2
' layout, which adds a HumCo2Percent field and a seventh grid row.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex.Utilities

Public Class Sys_ByWeightMinMaxLevel
    Inherits cPlatinumTable

    ''' <summary>
    ''' Fields are declared in the same order CopyDataVer_1 converts them, while the grid shows them
    ''' in a different order with WarmTemperature first.
    ''' </summary>
    Public Structure Sys_ByWeightMinMaxLevel_Struct
        Dim OnTime As UInt16
        Dim OffTime As UInt16
        Dim CycleTime As UInt16
        Dim AirChange As Single
        Dim WarmTemperature As Single
        Dim ColdTemperature As Single
    End Structure

    ''' <summary>
    ''' HumCo2Percent sits between OffTime and CycleTime both here and in CopyDataVer_2, so every
    ''' later field comes later in the buffer than in version 1.
    ''' </summary>
    Public Structure Sys_ByWeightMinMaxLevel_Struct_Ver2
        Dim OnTime As UInt16
        Dim OffTime As UInt16
        Dim HumCo2Percent As UInt16
        Dim CycleTime As UInt16
        Dim AirChange As Single
        Dim WarmTemperature As Single
        Dim ColdTemperature As Single
    End Structure

    ''' <summary>
    ''' Only the structure matching Table_Version is read or written; the other keeps whatever it
    ''' last held.
    ''' </summary>
    Private m_StructMinMaxLevel As Sys_ByWeightMinMaxLevel_Struct
    Private m_StructMinMaxLevelVer2 As Sys_ByWeightMinMaxLevel_Struct_Ver2

    ''' <summary>
    ''' Index 0 is the caption key. Each later index i labels grid row i - 1 in column 0, so index 1
    ''' labels the warm row and index 6 the OffTime row.
    ''' </summary>
    Protected m_listStrParamsNames As New List(Of String)(New String() {"MinMaxLevelByWeightSetTitle",
       "MinMaxLevelByWeightSetPointWarm",
       "MinMaxLevelByWeightSetPointCold",
       "MinMaxLevelByWeightSetPointAirChange",
       "MinMaxLevelByWeightSetPointCycleTime",
       "MinMaxLevelByWeightSetPointOnTime",
       "MinMaxLevelByWeightSetPointOffTime",
       "MinMaxLevelByWeightSetPointCycleTime",
       "MinMaxLevelByWeightSetPointOnTime",
       "MinMaxLevelByWeightSetPointOffTime"})

    ''' <summary>
    ''' Matches the version 1 list except at index 7, which labels grid row 6, the HumCo2Percent
    ''' row.
    ''' </summary>
    Protected m_listStrParamsNamesVer2 As New List(Of String)(New String() {"MinMaxLevelByWeightSetTitle",
       "MinMaxLevelByWeightSetPointWarm",
       "MinMaxLevelByWeightSetPointCold",
       "MinMaxLevelByWeightSetPointAirChange",
       "MinMaxLevelByWeightSetPointCycleTime",
       "MinMaxLevelByWeightSetPointOnTime",
       "MinMaxLevelByWeightSetPointOffTime",
       "MinMaxLevelByWeightAirChangeByHumidity",
       "MinMaxLevelByWeightSetPointCycleTime",
       "MinMaxLevelByWeightSetPointOnTime",
       "MinMaxLevelByWeightSetPointOffTime"})

    ''' <summary>
    ''' Each of these properties reads from the structure selected by Table_Version, so before
    ''' CopyData has run it returns the structure's default of zero.
    ''' </summary>
    Public ReadOnly Property OnTime As UInt16
        Get
            If (Me.Table_Version = 1) Then
                Return m_StructMinMaxLevel.OnTime
            Else
                Return m_StructMinMaxLevelVer2.OnTime
            End If
        End Get
    End Property

    Public ReadOnly Property OffTime As UInt16
        Get
            If (Me.Table_Version = 1) Then
                Return m_StructMinMaxLevel.OffTime
            Else
                Return m_StructMinMaxLevelVer2.OffTime
            End If
        End Get
    End Property

    Public ReadOnly Property CycleTime As UInt16
        Get
            If (Me.Table_Version = 1) Then
                Return m_StructMinMaxLevel.CycleTime
            Else
                Return m_StructMinMaxLevelVer2.CycleTime
            End If
        End Get
    End Property


    Public Sub New()
        m_intTableCommandID = 155
        ' Column headers are hidden because column 0 already carries each row's label.
        _ShowColumnsHeader = False
    End Sub

    ''' <summary>
    ''' Instantiates a local Struct with the data from the real time table.
    ''' Called when data arrives, to build HMI's internal data.
    ''' </summary>
    ''' <param name="data_direction">Contains the direction of conversion needed in ElementConverterA function.</param>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If (Me.Table_Version = 1) Then
            CopyDataVer_1(data_direction)
        Else
            CopyDataVer_2(data_direction)
        End If
    End Sub

    Sub CopyDataVer_1(data_direction As DalnoMex.DataDirection)
        ' The same len is passed to every ElementConverterA call, so the order of these calls
        ' fixes the field layout in conv_buf for both directions. Reordering them would shift
        ' every following field.
        Dim len As Integer = 1
        With m_StructMinMaxLevel
            ElementConverterA(conv_buf, .OnTime, data_direction, len)
            ElementConverterA(conv_buf, .OffTime, data_direction, len)
            ElementConverterA(conv_buf, .CycleTime, data_direction, len)
            ElementConverterA(conv_buf, .AirChange, data_direction, len)
            ElementConverterA(conv_buf, .WarmTemperature, data_direction, len)
            ElementConverterA(conv_buf, .ColdTemperature, data_direction, len)
        End With
        'Set Table Caption
        m_strTableCaption = Language(m_listStrParamsNames(0))
    End Sub

    ''' <summary>
    ''' Same as CopyDataVer_1, but HumCo2Percent is converted third to match
    ''' Sys_ByWeightMinMaxLevel_Struct_Ver2.
    ''' </summary>
    Sub CopyDataVer_2(data_direction As DalnoMex.DataDirection)
        Dim len As Integer = 1
        With m_StructMinMaxLevelVer2
            ElementConverterA(conv_buf, .OnTime, data_direction, len)
            ElementConverterA(conv_buf, .OffTime, data_direction, len)
            ElementConverterA(conv_buf, .HumCo2Percent, data_direction, len)
            ElementConverterA(conv_buf, .CycleTime, data_direction, len)
            ElementConverterA(conv_buf, .AirChange, data_direction, len)
            ElementConverterA(conv_buf, .WarmTemperature, data_direction, len)
            ElementConverterA(conv_buf, .ColdTemperature, data_direction, len)
        End With
        'Set Table Caption
        m_strTableCaption = Language(m_listStrParamsNamesVer2(0))
    End Sub

    ''' <summary>
    ''' Sets grid columns textual properties and formatting.
    ''' Sets specific cell's formatting.
    ''' Called before display, by DisplayData method.
    ''' </summary>
    ''' <param name="dg_display">Datagridview object, row and column headers, for reference.</param>
    ''' <returns></returns>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Column 1 holds the values and column 0 the read-only labels. Rows 0 and 1 (warm, cold)
        ' show one decimal, and row 2 (air change) shows two, matching the "{0:0.00}" format
        ' passed to AirWeightConvertor.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0.0}"
        dg_display.CellFormat(2, 1) = "{0:0.00}"
        Return True
    End Function

    ''' <summary>
    ''' Sets table total rows and total columns numbers, according to table version.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        ' The two columns are label and value; version 2 needs a seventh row for HumCo2Percent.
        m_intTableTotalColumns = 2
        If (Me.Table_Version = 1) Then
            m_intTableTotalRows = 6
        Else
            m_intTableTotalRows = 7
        End If
    End Sub


    ''' <summary>
    ''' Populations the new datagridTable.
    ''' Called from FillDataTableAndTransmit method.
    ''' May call this method, designated for the specific table, 
    ''' AND / OR pass the obejct to a uniques local method.
    ''' </summary>
    ''' <param name="dg_table">The datagridTable being populated.</param>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If (Me.Table_Version = 1) Then
            ConvertDataFromStructureToDataTableVer_1(dg_table)
        Else
            ConvertDataFromStructureToDataTableVer_2(dg_table)
        End If
    End Sub

    Sub ConvertDataFromStructureToDataTableVer_1(ByRef dg_table As DalnoMex.datagridTable)
        ' The label at list index i lands in row i - 1; for example, index 1 (warm) goes to row 0.
        For i = 1 To m_listStrParamsNames.Count - 1
            dg_table(i - 1, 0) = Language(m_listStrParamsNames(i))
        Next
        ' Warm goes through DiffToView and cold through TempToView, so the two rows use different
        ' conversions. UpdateStruct reverses them with DiffToTransmit and TempToTransmit.
        dg_table(0, 1) = DiffToView(m_StructMinMaxLevel.WarmTemperature)
        dg_table(1, 1) = TempToView(m_StructMinMaxLevel.ColdTemperature, True)
        ' The second argument 1 selects the display-side conversion; UpdateStruct passes 0 for the
        ' reverse direction.
        dg_table(2, 1) = AirWeightConvertor(m_StructMinMaxLevel.AirChange, 1, "{0:0.00}")
        dg_table(3, 1) = m_StructMinMaxLevel.CycleTime
        dg_table(4, 1) = m_StructMinMaxLevel.OnTime
        dg_table(5, 1) = m_StructMinMaxLevel.OffTime

        ' Snapshots the shown values into help_array so ValueValidation can restore a cell when an
        ' edit is rejected.
        Me.UpdateHelpArray(dg_table)
    End Sub

    Sub ConvertDataFromStructureToDataTableVer_2(ByRef dg_table As DalnoMex.datagridTable)
        For i = 1 To m_listStrParamsNamesVer2.Count - 1
            dg_table(i - 1, 0) = Language(m_listStrParamsNamesVer2(i))
        Next
        ' Rows 0 to 5 are filled exactly as in version 1; only row 6 is added.
        dg_table(0, 1) = DiffToView(m_StructMinMaxLevelVer2.WarmTemperature)
        dg_table(1, 1) = TempToView(m_StructMinMaxLevelVer2.ColdTemperature, True)
        dg_table(2, 1) = AirWeightConvertor(m_StructMinMaxLevelVer2.AirChange, 1, "{0:0.00}")
        dg_table(3, 1) = m_StructMinMaxLevelVer2.CycleTime
        dg_table(4, 1) = m_StructMinMaxLevelVer2.OnTime
        dg_table(5, 1) = m_StructMinMaxLevelVer2.OffTime
        dg_table(6, 1) = m_StructMinMaxLevelVer2.HumCo2Percent

        Me.UpdateHelpArray(dg_table)
    End Sub


    ''' <summary>
    ''' Updates local table structure with data from the data grid view.
    ''' This method is mandatory and needs to be updated in the specific table class.
    ''' Called from TransmitWrapper method.
    ''' </summary>
    ''' <param name="dg_table">The datagridTable being used to update local Struct data.</param>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If (Me.Table_Version = 1) Then
            UpdateStruct_Ver_1(dg_table, dg_display)
        Else
            UpdateStruct_Ver_2(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' Reverses ConvertDataFromStructureToDataTableVer_1 row by row. ValueValidation limits OnTime
    ''' and OffTime to 10..1000 and CycleTime to at most 9999, which all fit the UInt16 fields.
    ''' </summary>
    Sub UpdateStruct_Ver_1(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_StructMinMaxLevel.WarmTemperature = DiffToTransmit(dg_table(0, 1))
        m_StructMinMaxLevel.ColdTemperature = TempToTransmit(dg_table(1, 1))
        m_StructMinMaxLevel.AirChange = AirWeightConvertor(dg_table(2, 1), 0, "{0:0.00}")
        m_StructMinMaxLevel.CycleTime = dg_table(3, 1)
        m_StructMinMaxLevel.OnTime = dg_table(4, 1)
        m_StructMinMaxLevel.OffTime = dg_table(5, 1)
    End Sub

    ''' <summary>
    ''' Same as version 1, plus row 6 stored into HumCo2Percent.
    ''' </summary>
    Sub UpdateStruct_Ver_2(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_StructMinMaxLevelVer2.WarmTemperature = DiffToTransmit(dg_table(0, 1))
        m_StructMinMaxLevelVer2.ColdTemperature = TempToTransmit(dg_table(1, 1))
        m_StructMinMaxLevelVer2.AirChange = AirWeightConvertor(dg_table(2, 1), 0, "{0:0.00}")
        m_StructMinMaxLevelVer2.CycleTime = dg_table(3, 1)
        m_StructMinMaxLevelVer2.OnTime = dg_table(4, 1)
        m_StructMinMaxLevelVer2.OffTime = dg_table(5, 1)
        m_StructMinMaxLevelVer2.HumCo2Percent = dg_table(6, 1)
    End Sub


    ''' <summary>
    ''' Validates each field. 
    ''' This method is mandatory and needs override. If no spesific field validation is needed
    ''' use: MyBase.ValueValidation(row_num, col_num, dg_table)
    ''' Abstract base method is cPlatinumTable.ValueValidation.
    ''' </summary>
    ''' <param name="row_num">The relevant cell's row.</param>
    ''' <param name="col_num">The relevant cell's column.</param>
    ''' <param name="dg_table">The datagridTable used with the validation.</param>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim max As Object = 0
        Dim min As Object = 0
        ' s_new_val is the edited cell. On any rejection the cell is reset from help_array, which
        ' holds the last accepted value for that cell.
        Dim s_new_val = dg_table(row_num, col_num)
        Dim handle_cycle_time As Boolean = False
        ' Empty input is not read as zero; the previous value is restored.
        If (s_new_val.ToString = "") Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        ElseIf Not CheckMinus(s_new_val) Or Not IsNumeric(s_new_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' The limits are expressed in display units. Temperature and air-change bounds go through
        ' the same view converters that fill the grid, so they compare directly with what was
        ' typed.
        Select Case row_num
            Case 0 'Warm Temperature
                min = DiffToView(-20)
                max = DiffToView(50)
            Case 1 'Cold Temperature
                min = TempToView(-20, False)
                max = TempToView(50, False)
            Case 2 'Air Change
                min = AirWeightConvertor(0.1, 1, "{0:0.00}")
                max = AirWeightConvertor(20, 1, "{0:0.00}")
            Case 3 'cycle time
                ' CycleTime may not be shorter than OnTime plus OffTime in the same column; for
                ' example, OnTime 100 and OffTime 200 give a minimum of 300.
                min = Int(dg_table(4, col_num)) + Int(dg_table(5, col_num))
                max = 9999
            Case 4, 5 'OnTime, OffTime
                ' Marks that an accepted OnTime or OffTime edit may need to stretch CycleTime
                ' afterwards.
                handle_cycle_time = True
                min = 10
                max = 1000
            Case 6 'Humidity
                min = 0
                max = 100
        End Select

        ' An out-of-range value shows the bounds in a message and is reverted. An accepted value
        ' becomes the new help_array baseline for that cell.
        If (Not CheckMinMaxValue(s_new_val, min, max)) Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else
            help_array(row_num, col_num) = s_new_val
        End If

        ' When an accepted on/off edit makes their sum exceed CycleTime, CycleTime is raised to
        ' that sum and recorded in help_array. For example, OnTime 400 plus OffTime 500 with
        ' CycleTime 600 sets CycleTime to 900, while a smaller sum leaves it unchanged.
        If handle_cycle_time And
            Int(dg_table(4, col_num)) + Int(dg_table(5, col_num)) > Int(dg_table(3, col_num)) Then
            dg_table(3, col_num) = Int(dg_table(4, col_num)) + Int(dg_table(5, col_num))
            help_array(3, col_num) = dg_table(3, col_num)
        End If
    End Sub

End Class
