' Shows and edits a controller's control-mode settings in a two-column grid and converts them to
' and from the table buffer. The settings are house mode, empty-house mode, temperature curve,
' minimum ventilation, natural ventilation, tunnel and the min/max level-control choice.
' InitializeTable first trims the level-control lists to the table version. After that, CopyData
' fills the record from the buffer, and UpdateDataGridVer5 writes captions and the current values
' into the grid. DisplayDataGridVer5 builds the combo options, and UpdateStructVer5 reads the
' selections back. In 4-fans vent mode the grid has four rows, and otherwise it has six.
Imports SolnoLio
Imports DalnoMex

Public Class ControlMode
    Inherits cPlatinumTable

    Dim control_mode As ControlMode_Struct
    ''' <summary>
    ''' Parallel to Level_Control: the same position in each list gives the caption key and the enum
    ''' for one level-control choice, and control_mode.Min_Max is an index into both.
    ''' </summary>
    Dim LevelControlStrings As New List(Of String)(New String() {"LevelControlByDays", "LevelControlByDaysCurve", "LevelControlByTime", "LevelControlSoftMin", "LevelControlByWeight"})
    Dim Level_Control As New List(Of LevelControl)(New LevelControl() {modConsts.LevelControl.CM_ByDay, modConsts.LevelControl.CM_ByDayCurve, modConsts.LevelControl.CM_ByTime, modConsts.LevelControl.CM_SoftMin, modConsts.LevelControl.CM_ByWeight})
    ''' <summary>
    ''' Position of the ByDays-curve entry in both lists before any pruning.
    ''' </summary>
    Const ByDaysCurveIndex As Int16 = 1

    Public Sub New()
        m_intTableCommandID = 43
        _ShowColumnsHeader = False
        m_strTableName = "TableName_ControlMode"
        enable_send_to = True
    End Sub
    ''' <summary>
    ''' Maps the stored Min_Max index through the version-pruned list. For example, at table version
    ''' 6, index 1 gives CM_ByTime. An index past the end of the list makes the List indexer throw.
    ''' </summary>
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

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Both lists are pruned the same way so that their positions stay aligned. This should run
        ' only once per instance, because a second call would remove another entry at index 1. For
        ' example, at version 6 both removals apply and the choices become ByDays, ByTime,
        ' SoftMin.
        If Table_Version < 7 Then
            LevelControlStrings.RemoveAt(ByDaysCurveIndex)
            Level_Control.RemoveAt(ByDaysCurveIndex)
        End If
        If Table_Version < 71 Then
            LevelControlStrings.Remove("LevelControlByWeight")
            Level_Control.Remove(modConsts.LevelControl.CM_ByWeight)
        End If
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 5 Or Table_Version >= 6 Then     'Ver 6 is a revision to bypass HMI 1 program bug. The Buggy program rejects ver 5.
            CopyDataVer5(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' The shared index is passed to each converter call in turn, so the order of these calls is
    ''' the record layout, and reordering them would shift every later field.
    ''' </summary>
    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        Dim index As Integer = 1

        ElementConverterA(conv_buf, control_mode.House_Mode, data_direction, index)
        ElementConverterA(conv_buf, control_mode.Temp_Curve, data_direction, index)
        ElementConverterA(conv_buf, control_mode.Min_Vent, data_direction, index)
        ElementConverterA(conv_buf, control_mode.Ntrl_Vent, data_direction, index)
        ElementConverterA(conv_buf, control_mode.Tunnel, data_direction, index)
        ElementConverterA(conv_buf, control_mode.Min_Max, data_direction, index)
        ElementConverterA(conv_buf, control_mode.Empty_House, data_direction, index)
        ' Stores the raw Min_Max index. UpdateVariables later replaces it with the enum found
        ' through Level_Control.
        m_enumLevelControl = control_mode.Min_Max
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' For versions below 5 the function never reaches a Return, so it yields the default
        ' value, False.
        If Table_Version = 5 Or Table_Version >= 6 Then
            Return DisplayDataGridVer5(dg_display)
        End If
    End Function

    Public Function DisplayDataGridVer5(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        Dim strLevel As String

        ' Column 0 holds the fixed captions written by UpdateDataGridVer5.
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        If m_enumVentMode = VentMode.VENT_MODE_4_FANS Then

            dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell()

            '0
            dg_display.ComboCellList(0, 1) = Language("PP_CONTROL_MODE6")
            For i = 1 To m_intGrowingZone - 1
                dg_display.ComboCellList(0, 1) = Language("PP_CONTROL_MODE1" & i)
            Next

            '1
            dg_display.ComboCellList(1, 1) = Language("PP_CONTROL_MODE14")
            dg_display.ComboCellList(1, 1) = Language("PP_CONTROL_MODE15")

            '2
            dg_display.ComboCellList(2, 1) = Language("PP_CONTROL_MODE10")
            dg_display.ComboCellList(2, 1) = Language("PP_On_Off1")

            '3
            For Each strLevel In LevelControlStrings
                dg_display.ComboCellList(3, 1) = Language(strLevel)
            Next
        Else
            ' When either natural or tunnel ventilation is absent, the cells are made combos one
            ' by one, so that a disabled row 4 or 5 is not turned into a combo. When both are
            ' present, the whole column is made a combo.
            If m_enumNaturalVentilation = YES_NO.NO_ Or m_enumTunnelVentilation = YES_NO.NO_ Then
                dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell()
                dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell()
                dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell()
                dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell()
                If m_enumNaturalVentilation = YES_NO.YES_ Then
                    dg_display.CellPresentation(4, 1) = New DataGridViewComboBoxCell()
                End If
                If m_enumTunnelVentilation = YES_NO.YES_ Then
                    dg_display.CellPresentation(5, 1) = New DataGridViewComboBoxCell()
                End If
            Else
                dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell()
            End If

            '0
            dg_display.ComboCellList(0, 1) = Language("PP_CONTROL_MODE6")
            For i = 1 To m_intGrowingZone - 1
                dg_display.ComboCellList(0, 1) = Language("PP_CONTROL_MODE1" & i)
            Next

            '1
            dg_display.ComboCellList(1, 1) = Language("PP_CONTROL_MODE14")
            dg_display.ComboCellList(1, 1) = Language("PP_CONTROL_MODE15")

            '2
            dg_display.ComboCellList(2, 1) = Language("PP_CONTROL_MODE10")
            dg_display.ComboCellList(2, 1) = Language("PP_On_Off1")

            '3
            dg_display.ComboCellList(3, 1) = Language("PP_CONTROL_MODE10")
            dg_display.ComboCellList(3, 1) = Language("PP_On_Off1")

            '4
            If m_enumNaturalVentilation = YES_NO.YES_ Then
                dg_display.ComboCellList(4, 1) = Language("PP_CONTROL_MODE7")
                dg_display.ComboCellList(4, 1) = Language("PP_CONTROL_MODE8")
            Else
                ' Without natural ventilation row 4 cannot be edited, and UpdateStructVer5 then
                ' leaves Ntrl_Vent unchanged.
                dg_display.TheDataGrid.Rows(4).Cells(1).ReadOnly = True
            End If

            '5
            If m_enumTunnelVentilation = YES_NO.YES_ Then
                dg_display.ComboCellList(5, 1) = Language("PP_CONTROL_MODE7")
                dg_display.ComboCellList(5, 1) = Language("PP_CONTROL_MODE8")
            Else
                dg_display.TheDataGrid.Rows(5).Cells(1).ReadOnly = True
            End If
        End If

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 5 Or Table_Version >= 6 Then
            SetRowsAndColsNumVer5()
        End If
    End Sub


    Private Sub SetRowsAndColsNumVer5()
        ' This row count must match the rows filled in UpdateDataGridVer5 and read in
        ' UpdateStructVer5. In 4-fans mode the last row is the level control, and in other modes
        ' it is ventilation rows 3 to 5.
        m_intTableTotalColumns = 2

        If m_enumVentMode = VentMode.VENT_MODE_4_FANS Then
            m_intTableTotalRows = 4
        Else
            m_intTableTotalRows = 6
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 5 Or Table_Version >= 6 Then
            UpdateDataGridVer5(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer5(ByRef dg_table As datagridTable)
        Dim i As Integer

        If m_enumVentMode = VentMode.VENT_MODE_4_FANS Then

            For i = 1 To 4
                dg_table.AddData(Language("PP_P_CONTROL_MODE_CAP" & i), i - 1, 0)
            Next

            If control_mode.House_Mode = 0 Then
                dg_table.AddData(Language("PP_CONTROL_MODE6"), 0, 1)
            Else
                dg_table.AddData(Language("PP_CONTROL_MODE1" & control_mode.House_Mode), 0, 1)
            End If
            ' In VB, + binds tighter than &, so Empty_House is added to 4 first. A value of 1
            ' therefore gives "PP_CONTROL_MODE1" & 5, which is PP_CONTROL_MODE15.
            dg_table.AddData(Language("PP_CONTROL_MODE1" & control_mode.Empty_House + 4), 1, 1)

            If control_mode.Temp_Curve = 0 Then
                dg_table.AddData(Language("PP_CONTROL_MODE10"), 2, 1)
            Else
                dg_table.AddData(Language("PP_On_Off1"), 2, 1)
            End If

            ' Min_Max indexes the version-pruned caption list, the same list the combo options in
            ' row 3 come from.
            dg_table.AddData(Language(LevelControlStrings(control_mode.Min_Max)), 3, 1)

        Else

            For i = 1 To 6
                dg_table.AddData(Language("PP_CONTROL_MODE_CAP" & i), i - 1, 0)
            Next

            If control_mode.House_Mode = 0 Then
                dg_table.AddData(Language("PP_CONTROL_MODE6"), 0, 1)
            Else
                dg_table.AddData(Language("PP_CONTROL_MODE1" & control_mode.House_Mode), 0, 1)
            End If
            dg_table.AddData(Language("PP_CONTROL_MODE1" & control_mode.Empty_House + 4), 1, 1)

            If control_mode.Temp_Curve = 0 Then
                dg_table.AddData(Language("PP_CONTROL_MODE10"), 2, 1)
            Else
                dg_table.AddData(Language("PP_On_Off1"), 2, 1)
            End If

            If control_mode.Min_Vent = 0 Then
                dg_table.AddData(Language("PP_CONTROL_MODE10"), 3, 1)
            Else
                dg_table.AddData(Language("PP_On_Off1"), 3, 1)
            End If

            ' A Ntrl_Vent value of 0 gives PP_CONTROL_MODE7 and 1 gives PP_CONTROL_MODE8, matching
            ' the option order in DisplayDataGridVer5. The same mapping is used for Tunnel below.
            dg_table.AddData(Language("PP_CONTROL_MODE" & (control_mode.Ntrl_Vent + 7)), 4, 1)

            dg_table.AddData(Language("PP_CONTROL_MODE" & (control_mode.Tunnel + 7)), 5, 1)

        End If

        ' Runs in both vent modes once all rows are filled.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 5 Or Table_Version >= 6 Then
            UpdateStructVer5(dg_table, dg_display)
        End If
    End Sub

    Public Sub UpdateStructVer5(dg_table As datagridTable, dg_display As datagridDisplay)
        ' The rows read here must match those laid out by SetRowsAndColsNumVer5. In 4-fans mode
        ' Min_Vent, Ntrl_Vent and Tunnel keep their previous values.
        If m_enumVentMode = VentMode.VENT_MODE_4_FANS Then
            control_mode.House_Mode = dg_display(0, 1)
            control_mode.Empty_House = dg_display(1, 1)
            control_mode.Temp_Curve = dg_display(2, 1)
            control_mode.Min_Max = dg_display(3, 1)
        Else
            control_mode.House_Mode = dg_display(0, 1)
            control_mode.Empty_House = dg_display(1, 1)
            control_mode.Temp_Curve = dg_display(2, 1)
            control_mode.Min_Vent = dg_display(3, 1)
            ' If a ventilation type is absent, its field is not overwritten, since its row was
            ' made read-only.
            If m_enumNaturalVentilation = YES_NO.YES_ Then
                control_mode.Ntrl_Vent = dg_display(4, 1)
            End If
            If m_enumTunnelVentilation = YES_NO.YES_ Then
                control_mode.Tunnel = dg_display(5, 1)
            End If
        End If
    End Sub

    Public Overrides Sub ValueValidation(ByVal col_num As Integer, ByVal row_num As Integer, ByRef dg_table As datagridTable)

        ' No per-cell checks are made for any version at or above 5.
        If Table_Version = 5 Or Table_Version >= 6 Then
            Exit Sub
        End If
    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        ' The mapping goes through Level_Control so that the enum stays correct after pruning. For
        ' example, at version 6 a Min_Max of 2 gives CM_SoftMin. The list is appended to, not
        ' cleared.
        m_enumLevelControl = Level_Control(control_mode.Min_Max)
        VariablesList.Add(control_mode.Empty_House)
        VariablesList.Add(m_enumLevelControl)
    End Sub

End Class
