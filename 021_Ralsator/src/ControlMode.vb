' Holds one device table of control-mode settings (house mode, empty house, temperature curve,
' minimum, natural and tunnel ventilation, and min/max level control) and moves it between the raw
' buffer conv_buf, a two-column grid, and a variables list. Each public override dispatches on
' Table_Version and does work only when the version is 5 or higher. The ventilation mode decides
' whether the grid has four rows or six. The display, fill and read-back methods all address cells
' by those row positions, so they must stay in step with each other.
Imports SolnoLio
Imports DalnoMex

Public Class ControlMode
    Inherits cPlatinumTable
    Private control_mode As ControlMode_Struct
    ''' <summary>
    ''' LevelControlStrings and Level_Control are parallel lists indexed by control_mode.Min_Max, so
    ''' Min_Max must be 0 to 2; for example 1 selects "LevelControlByTime" and CM_ByTime, and any
    ''' larger value throws when indexed.
    ''' </summary>
    Dim LevelControlStrings As New List(Of String) From {"LevelControlByDays", "LevelControlByTime", "LevelControlSoftMin"}
    Dim Level_Control As New List(Of LevelControl) From {modConsts.LevelControl.CM_ByDay, modConsts.LevelControl.CM_ByTime, modConsts.LevelControl.CM_SoftMin}
    Const ByDaysCurveIndex As Short = 1
    Sub New()
        ' Sets the table's command id and name key, hides the column header row, and sets
        ' enable_send_to.
        m_intTableCommandID = 43
        _ShowColumnsHeader = False
        m_strTableName = "TableName_ControlMode"
        enable_send_to = True
    End Sub

    Public ReadOnly Property MinMaxLevel() As LevelControl
        Get
            Return Level_Control(control_mode.Min_Max)
        End Get
    End Property

    Public ReadOnly Property EmptyHouseMode() As Byte
        Get
            Return control_mode.Empty_House
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' Taken together the two tests mean any version of 5 or above; lower versions leave the
        ' struct untouched.
        If Table_Version = 5 Or Table_Version >= 6 Then
            CopyDataVer5(data_direction)
        Else
            'not supported table version
        End If
        Return
    End Sub
    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        ' All seven calls share curr_length, starting at 1, so the order of these calls fixes each
        ' field's position in conv_buf; moving one would shift every field after it.
        Dim curr_length As Integer = 1
        ElementConverterA(conv_buf, control_mode.House_Mode, data_direction, curr_length)
        ElementConverterA(conv_buf, control_mode.Temp_Curve, data_direction, curr_length)
        ElementConverterA(conv_buf, control_mode.Min_Vent, data_direction, curr_length)
        ElementConverterA(conv_buf, control_mode.Ntrl_Vent, data_direction, curr_length)
        ElementConverterA(conv_buf, control_mode.Tunnel, data_direction, curr_length)
        ElementConverterA(conv_buf, control_mode.Min_Max, data_direction, curr_length)
        ElementConverterA(conv_buf, control_mode.Empty_House, data_direction, curr_length)
        ' Casts the raw Min_Max number straight to the enum, whereas UpdateVariables maps it
        ' through the Level_Control list.
        m_enumLevelControl = CType(control_mode.Min_Max, LevelControl)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Me.Table_Version = 5 Or Me.Table_Version >= 6 Then
            Return DisplayDataGridVer5(dg_display)
        Else
            'not supported table version
        End If
    End Function

    Public Function DisplayDataGridVer5(ByRef dg_display As datagridDisplay) As Boolean
        ' Column 0 holds the captions; only column 1 is edited, through combo boxes.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ''set column 1 to be a combobox
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
        ' Repeated assignments to the same ComboCellList cell list the options in order, and that
        ' order matches the numeric codes UpdateDataGridVer5 shows, such as option 0 meaning code
        ' 0.
        If m_enumVentMode = VentMode.On_Off_Only Then
            dg_display.ComboCellList(0, 1) = Language.Item("PP_CONTROL_MODE6")
            ' Adds one option per growing zone after the first, so house mode n shows
            ' "PP_CONTROL_MODE1" & n, for example 2 gives PP_CONTROL_MODE12; when m_intGrowingZone
            ' is 1 or less only PP_CONTROL_MODE6 is offered.
            For i As Integer = 1 To m_intGrowingZone - 1
                dg_display.ComboCellList(0, 1) = Language.Item("PP_CONTROL_MODE1" & i)
            Next
            ' The empty-house options are MODE14 then MODE15, matching the fill, where
            ' "PP_CONTROL_MODE1" & (Empty_House + 4) turns 0 into MODE14 and 1 into MODE15.
            dg_display.ComboCellList(1, 1) = Language.Item("PP_CONTROL_MODE14")
            dg_display.ComboCellList(1, 1) = Language.Item("PP_CONTROL_MODE15")
            ' The temperature curve is off (MODE10) for 0 and on (PP_ONN) for anything else.
            dg_display.ComboCellList(2, 1) = Language.Item("PP_CONTROL_MODE10")
            dg_display.ComboCellList(2, 1) = Language.Item("PP_ONN")
            ' The options follow LevelControlStrings, so their positions line up with
            ' Level_Control.
            For Each item In LevelControlStrings
                dg_display.ComboCellList(3, 1) = Language.Item(item)
            Next
        Else
            dg_display.ComboCellList(0, 1) = Language.Item("PP_CONTROL_MODE6")
            For i As Integer = 1 To m_intGrowingZone - 1
                dg_display.ComboCellList(0, 1) = Language.Item("PP_CONTROL_MODE1" & i)
            Next
            dg_display.ComboCellList(1, 1) = Language.Item("PP_CONTROL_MODE14")
            dg_display.ComboCellList(1, 1) = Language.Item("PP_CONTROL_MODE15")
            dg_display.ComboCellList(2, 1) = Language.Item("PP_CONTROL_MODE10")
            dg_display.ComboCellList(2, 1) = Language.Item("PP_ONN")
            ' In full mode row 3 is minimum ventilation, with the same off/on pair.
            dg_display.ComboCellList(3, 1) = Language.Item("PP_CONTROL_MODE10")
            dg_display.ComboCellList(3, 1) = Language.Item("PP_ONN")
            ' Natural ventilation offers MODE7 then MODE8. When the feature is absent the cell
            ' gets no options and is locked read-only.
            If m_enumNaturalVentilation = YES_NO.Yes Then
                dg_display.ComboCellList(4, 1) = Language.Item("PP_CONTROL_MODE7")
                dg_display.ComboCellList(4, 1) = Language.Item("PP_CONTROL_MODE8")
            Else
                dg_display.TheDataGrid.Rows(4).Cells(1).ReadOnly = True
            End If
            If m_enumTunnelVentilation = YES_NO.Yes Then
                dg_display.ComboCellList(5, 1) = Language.Item("PP_CONTROL_MODE7")
                dg_display.ComboCellList(5, 1) = Language.Item("PP_CONTROL_MODE8")
            Else
                dg_display.TheDataGrid.Rows(5).Cells(1).ReadOnly = True
            End If
        End If
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 5 Or Table_Version >= 6 Then
            SetRowsAndColsNumVer5()
        Else
            'not supported table version
        End If
    End Sub
    Private Sub SetRowsAndColsNumVer5()
        m_intTableTotalColumns = 2
        If m_enumVentMode = VentMode.On_Off_Only Then
            ' On/off-only mode shows house, empty house, curve and level control; the full layout
            ' replaces level control with minimum, natural and tunnel ventilation rows.
            m_intTableTotalRows = 4
        Else
            m_intTableTotalRows = 6
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.Table_Version = 5 Or Me.Table_Version >= 6 Then
            UpdateDataGridVer5(dg_table)
        Else
            'not supported table version
        End If
        Return
    End Sub

    Private Sub UpdateDataGridVer5(ByRef dg_table As datagridTable)
        If m_enumVentMode = VentMode.On_Off_Only Then
            For i As Integer = 1 To 4
                ' On/off mode takes its captions from the PP_P_CONTROL_MODE_CAP1 to 4 keys, while
                ' the full layout uses PP_CONTROL_MODE_CAP1 to 6.
                dg_table.AddData(Language("PP_P_CONTROL_MODE_CAP" & i), i - 1, 0)
            Next
            ' Code 0 shows PP_CONTROL_MODE6, and any other code n shows "PP_CONTROL_MODE1" & n,
            ' for example 3 gives PP_CONTROL_MODE13.
            If (control_mode.House_Mode = 0) Then dg_table.AddData(Language("PP_CONTROL_MODE6"), 0, 1) Else dg_table.AddData(Language("PP_CONTROL_MODE1" & control_mode.House_Mode), 0, 1)
            dg_table.AddData(Language("PP_CONTROL_MODE1" & control_mode.Empty_House + 4), 1, 1)
            If (control_mode.Temp_Curve = 0) Then dg_table.AddData(Language("PP_CONTROL_MODE10"), 2, 1) Else dg_table.AddData(Language("PP_ONN"), 2, 1)
            dg_table.AddData(Language(LevelControlStrings(control_mode.Min_Max)), 3, 1)
        Else
            For i As Integer = 1 To 6
                dg_table.AddData(Language("PP_CONTROL_MODE_CAP" & i), i - 1, 0)
            Next
            If (control_mode.House_Mode = 0) Then dg_table.AddData(Language("PP_CONTROL_MODE6"), 0, 1) Else dg_table.AddData(Language("PP_CONTROL_MODE1" & control_mode.House_Mode), 0, 1)
            dg_table.AddData(Language("PP_CONTROL_MODE1" & control_mode.Empty_House + 4), 1, 1)
            If (control_mode.Temp_Curve = 0) Then dg_table.AddData(Language("PP_CONTROL_MODE10"), 2, 1) Else dg_table.AddData(Language("PP_ONN"), 2, 1)
            If (control_mode.Min_Vent = 0) Then dg_table.AddData(Language("PP_CONTROL_MODE10"), 3, 1) Else dg_table.AddData(Language("PP_ONN"), 3, 1)
            ' The + binds before &, so Ntrl_Vent 0 gives PP_CONTROL_MODE7 and 1 gives
            ' PP_CONTROL_MODE8, matching the option order shown in the grid.
            dg_table.AddData(Language("PP_CONTROL_MODE" & control_mode.Ntrl_Vent + 7), 4, 1)
            dg_table.AddData(Language("PP_CONTROL_MODE" & control_mode.Tunnel + 7), 5, 1)
        End If
        ' Called only after every cell of both columns has been added.
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Me.Table_Version = 5 Or Me.Table_Version >= 6 Then
            UpdateStructVer5(dg_table, dg_display)
        Else
            'not supported table version
        End If
    End Sub
    Public Sub UpdateStructVer5(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        If m_enumVentMode = VentMode.On_Off_Only Then
            ' Fields are read by row position from column 1. In on/off mode Min_Vent, Ntrl_Vent
            ' and Tunnel keep their earlier values, and in full mode Min_Max keeps its earlier
            ' value.
            control_mode.House_Mode = dg_display.Item(0, 1)
            control_mode.Empty_House = dg_display.Item(1, 1)
            control_mode.Temp_Curve = dg_display.Item(2, 1)
            control_mode.Min_Max = dg_display.Item(3, 1)
        Else
            control_mode.House_Mode = dg_display.Item(0, 1)
            control_mode.Empty_House = dg_display.Item(1, 1)
            control_mode.Temp_Curve = dg_display.Item(2, 1)
            control_mode.Min_Vent = dg_display.Item(3, 1)
            control_mode.Ntrl_Vent = dg_display.Item(4, 1)
            control_mode.Tunnel = dg_display.Item(5, 1)
        End If
    End Sub

    ''' <summary>
    ''' No check is made for any version, so edited values reach the struct unchecked.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal col_num As Integer, ByVal row_num As Integer, ByRef dg_table As datagridTable)
        If Me.Table_Version = 5 Or Me.Table_Version >= 6 Then
            'nothing yet
        Else
            'not supported table version
        End If
        Return
    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        ' Maps Min_Max through Level_Control, then appends two entries in fixed order: Empty_House
        ' first, then the level control.
        m_enumLevelControl = Level_Control(control_mode.Min_Max)
        VariablesList.Add(control_mode.Empty_House)
        VariablesList.Add(m_enumLevelControl)
    End Sub
End Class
