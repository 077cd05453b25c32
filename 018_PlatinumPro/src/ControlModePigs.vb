''' <summary>
''' Shows and edits the pig-house control mode settings in m_structControlMode through a two-column
''' grid of combo cells, reusing ControlModeBroiler for everything not overridden. MemoryVersion
''' shapes the table: below 11 it has three rows, and from 11 it has five, adding heat cycle and
''' heat mode. InitializeTable must run before display or loading, because it rebuilds the
''' HeatModeStrings list that PrepareGridForDisplay and ConvertDataFromStructureToDataTable both
''' index. Values move from the structure to the grid in ConvertDataFromStructureToDataTable and
''' back in UpdateStruct.
''' </summary>
<Serializable()> Public Class ControlModePigs
    Inherits ControlModeBroiler

    Private LevelControlStrings As List(Of String)
    Private Level_Control As List(Of DalnoMex.LevelControl)

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Versions 1 to 18 get two heat modes; any other value, including 0, gets three.
        ' VarHeatMode is used as an index into this list.
        HeatModeStrings.Clear()
        Select Case MemoryVersion
            Case 1 To 18
                HeatModeStrings.AddRange(New String() {"Proportional", "Linear"})
            Case Else
                HeatModeStrings.AddRange(New String() {"Proportional", "Linear", "Linear Valve"})
        End Select
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
        ' Each row's options match the text ConvertDataFromStructureToDataTable writes: row 0 uses
        ' keys 14 and 15, row 1 uses CONTROL_MODE10 and On_Off1, and row 3 uses Yes_No0 and
        ' Yes_No1.
        dg_display.ComboCellList(0, 1) = Language("PP_CONTROL_MODE14")
        dg_display.ComboCellList(0, 1) = Language("PP_CONTROL_MODE15")
        dg_display.ComboCellList(1, 1) = Language("PP_CONTROL_MODE10")
        dg_display.ComboCellList(1, 1) = Language("PP_On_Off1")
        For Each word In LevelControlStrings
            dg_display.ComboCellList(2, 1) = Language(word).ToString.ToUpper
        Next
        ' Rows 3 and 4 exist only from version 11, the same threshold SetRowsAndColsNum uses.
        If MemoryVersion >= 11 Then
            dg_display.ComboCellList(3, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(3, 1) = Language("PP_Yes_No1")
            For i = 0 To HeatModeStrings.Count - 1
                dg_display.ComboCellList(4, 1) = HeatModeStrings(i).ToString.ToUpper
            Next
        End If
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        If MemoryVersion >= 11 Then
            m_intTableTotalRows = 5
        Else
            m_intTableTotalRows = 3
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ' i - 2 puts caption keys 2, 3 and 4 on rows 0, 1 and 2.
        For i = 2 To 4
            dg_table.AddData(Language("PP_P_CONTROL_MODE_CAP" & i), i - 2, 0)
        Next

        Select Case MemoryVersion
            Case 1 To 10
                ' & binds more loosely than +, so Empty_House + 4 is computed first: 0 gives
                ' PP_CONTROL_MODE14 and 1 gives PP_CONTROL_MODE15, the two row-0 options.
                dg_table.AddData(Language("PP_CONTROL_MODE1" & m_structControlMode.Empty_House + 4), 0, 1)
                ' Temp_Curve 0 shows CONTROL_MODE10; any other value shows On_Off1.
                If m_structControlMode.Temp_Curve = 0 Then
                    dg_table.AddData(Language("PP_CONTROL_MODE10"), 1, 1)
                Else
                    dg_table.AddData(Language("PP_On_Off1"), 1, 1)
                End If

                dg_table.AddData(Language(LevelControlStrings(m_structControlMode.Min_Max)), 2, 1)

            Case Else
                dg_table.AddData(Language("PP_CONTROL_MODE1" & m_structControlMode.Empty_House + 4), 0, 1)
                If m_structControlMode.Temp_Curve = 0 Then
                    dg_table.AddData(Language("PP_CONTROL_MODE10"), 1, 1)
                Else
                    dg_table.AddData(Language("PP_On_Off1"), 1, 1)
                End If

                dg_table.AddData(Language(LevelControlStrings(m_structControlMode.Min_Max)), 2, 1)

                dg_table.AddData(Language("PP_P_CONTROL_MODE_CAP5"), 3, 0)
                dg_table.AddData(Language("PP_P_CONTROL_MODE_CAP6"), 4, 0)

                ' Heat_Cycle 0 or 1 selects the Yes_No0 or Yes_No1 text.
                dg_table.AddData(Language("PP_Yes_No" & m_structControlMode.Heat_Cycle), 3, 1)
                dg_table.AddData(HeatModeStrings(m_structControlMode.VarHeatMode).ToString.ToUpper, 4, 1)
        End Select

        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Versions 1 to 10 read only rows 0 to 2, so Heat_Cycle and VarHeatMode keep their
        ' previous values.
        Select Case MemoryVersion
            Case 1 To 10
                m_structControlMode.Empty_House = dg_display.Item(0, 1)
                m_structControlMode.Temp_Curve = dg_display.Item(1, 1)
                m_structControlMode.Min_Max = dg_display.Item(2, 1)

            Case Else
                m_structControlMode.Empty_House = dg_display.Item(0, 1)
                m_structControlMode.Temp_Curve = dg_display.Item(1, 1)
                m_structControlMode.Min_Max = dg_display.Item(2, 1)
                m_structControlMode.Heat_Cycle = dg_display.Item(3, 1)
                m_structControlMode.VarHeatMode = dg_display.Item(4, 1)
        End Select
    End Sub
End Class
