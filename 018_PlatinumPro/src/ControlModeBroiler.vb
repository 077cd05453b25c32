' Shows the broiler control-mode settings as a two-column grid of captions and drop-down values,
' and moves them between that grid and the controller buffer. CopyDataForReceive and
' CopyDataForTransmit walk conv_buf in one fixed field order. SetRowsAndColsNum and
' PrepareGridForDisplay shape the grid, ConvertDataFromStructureToDataTable turns the stored bytes
' into localized text, and UpdateStruct reads the chosen combo indexes back into the structure.
' Which rows appear depends on VentMode and MemoryVersion, and the grid methods branch the same
' way so row positions line up. SetList must run before any Min_Max lookup.
Imports System.Windows.Forms
Imports DalnoMex.Utilities
Imports DalnoMex

Public Class ControlModeBroiler
    Inherits ControlMode


    ''' <summary>
    ''' Parallel lists built by SetList: the name at position n describes the LevelControl at
    ''' position n, and Min_Max is the index into both.
    ''' </summary>
    Private LevelControlStrings As List(Of String)
    Private Level_Control As List(Of LevelControl)

    ''' <summary>
    ''' Rebuilds both lists from the dictionary in its enumeration order, so that order decides
    ''' which Min_Max byte selects which level. It must be called before MinMaxLevel or the
    ''' no-ventilation grid methods, which index these lists. Always returns True.
    ''' </summary>
    Public Function SetList(ByVal dic As Dictionary(Of String, LevelControl)) As Boolean
        LevelControlStrings = New List(Of String)
        Level_Control = New List(Of LevelControl)
        For Each item As KeyValuePair(Of String, LevelControl) In dic
            LevelControlStrings.Add(item.Key)
            Level_Control.Add(item.Value)
        Next
        Return True
    End Function
    Public ReadOnly Property MinMaxLevel As LevelControl
        Get
            ' Throws if SetList has not run, or if Min_Max is past the last level.
            Return Level_Control(m_structControlMode.Min_Max)
        End Get
    End Property
    Public ReadOnly Property EmptyHouseMode As Byte
        Get
            Return m_structControlMode.Empty_House
        End Get
    End Property
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Cleared before refilling, so each initialization rebuilds the list from the current
        ' MemoryVersion instead of appending to it.
        HeatModeStrings.Clear()
        Select Case MemoryVersion
            Case 1 To 18
                HeatModeStrings.AddRange(New String() {"Proportional", "Linear"})
            Case Else
                HeatModeStrings.AddRange(New String() {"Proportional", "Linear", "Linear Valve"})
        End Select
    End Sub
    Protected Overrides Sub CopyDataForReceive()
        ' The buffer position starts at 1 and is shared by every call, so the order of these calls
        ' is the byte order of the record. It must stay identical to CopyDataForTransmit.
        ' Ntrl_Vent is exchanged here but is never shown or edited.
        Dim n_buffer As Integer = 1
        ElementConverterA(conv_buf, m_structControlMode.House_Mode, m_enumDataDirection, n_buffer)
        ElementConverterA(conv_buf, m_structControlMode.Temp_Curve, m_enumDataDirection, n_buffer)
        ElementConverterA(conv_buf, m_structControlMode.Min_Vent, m_enumDataDirection, n_buffer)
        ElementConverterA(conv_buf, m_structControlMode.Ntrl_Vent, m_enumDataDirection, n_buffer)
        ElementConverterA(conv_buf, m_structControlMode.Tunnel, m_enumDataDirection, n_buffer)
        ElementConverterA(conv_buf, m_structControlMode.Min_Max, m_enumDataDirection, n_buffer)
        ' From memory version 11 the record gains two bytes: VarHeatMode sits between Min_Max and
        ' Empty_House, and Heat_Cycle comes last. So version 10 carries 7 bytes and version 11
        ' carries 9.
        If MemoryVersion >= 11 Then ElementConverterA(conv_buf, m_structControlMode.VarHeatMode, m_enumDataDirection, n_buffer)
        ElementConverterA(conv_buf, m_structControlMode.Empty_House, m_enumDataDirection, n_buffer)
        If MemoryVersion >= 11 Then ElementConverterA(conv_buf, m_structControlMode.Heat_Cycle, m_enumDataDirection, n_buffer)
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Column 0 holds the captions and is never edited.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Without ventilation the whole value column becomes combo boxes. Rows 0 to 3 are house
        ' mode, empty-house mode, temperature curve and Min-Max level, and from version 11 rows 4
        ' and 5 add heat cycle and heat mode.
        If m_objProgramSetup.VentMode = VentMode.No_Vent Then
            Select Case MemoryVersion
                Case 1 To 10
                    ' set the combo list values
                    'MODE WORK
                    dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
                    ' Successive assignments to the same ComboCellList cell build its option list
                    ' in order, and an option's position is the byte UpdateStruct stores. Position
                    ' 0 is PP_CONTROL_MODE6 and position n is PP_CONTROL_MODE1n; for example, 2
                    ' gives PP_CONTROL_MODE12, the same key ConvertDataFromStructureToDataTable
                    ' builds.
                    dg_display.ComboCellList(0, 1) = Language("PP_CONTROL_MODE6")
                    For icon As Integer = 1 To m_intGrowingZone - 1
                        dg_display.ComboCellList(0, 1) = Language("PP_CONTROL_MODE1" & icon)
                    Next
                    ' Options 0 and 1 for Empty_House. The display code reaches the same keys as
                    ' PP_CONTROL_MODE1 followed by Empty_House + 4.
                    dg_display.ComboCellList(1, 1) = Language("PP_CONTROL_MODE14")
                    dg_display.ComboCellList(1, 1) = Language("PP_CONTROL_MODE15")
                    'TEMP CURVE
                    dg_display.ComboCellList(2, 1) = Language("PP_CONTROL_MODE10")
                    dg_display.ComboCellList(2, 1) = Language("PP_On_Off1")
                    'MIN-MAX MIN
                    For Each item As String In LevelControlStrings
                        dg_display.ComboCellList(3, 1) = Language(item).ToString.ToUpper
                    Next
                Case Else
                    ' set the combo list values
                    'MODE WORK
                    dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
                    dg_display.ComboCellList(0, 1) = Language("PP_CONTROL_MODE6")
                    For icon As Integer = 1 To m_intGrowingZone - 1
                        dg_display.ComboCellList(0, 1) = Language("PP_CONTROL_MODE1" & icon)
                    Next
                    dg_display.ComboCellList(1, 1) = Language("PP_CONTROL_MODE14")
                    dg_display.ComboCellList(1, 1) = Language("PP_CONTROL_MODE15")
                    'TEMP CURVE
                    dg_display.ComboCellList(2, 1) = Language("PP_CONTROL_MODE10")
                    dg_display.ComboCellList(2, 1) = Language("PP_On_Off1")
                    'MIN-MAX MIN
                    For Each item As String In LevelControlStrings
                        dg_display.ComboCellList(3, 1) = Language(item).ToString.ToUpper
                    Next
                    ' Heat cycle options at index 0 and 1 match the PP_Yes_No0 and PP_Yes_No1 keys
                    ' used when displaying Heat_Cycle.
                    dg_display.ComboCellList(4, 1) = Language("PP_Yes_No0")
                    dg_display.ComboCellList(4, 1) = Language("PP_Yes_No1")
                    ' Adds one option per entry of HeatModeStrings, so version 19 and later offer
                    ' a third choice.
                    For np = 0 To HeatModeStrings.Count - 1
                        dg_display.ComboCellList(5, 1) = HeatModeStrings(np).ToString.ToUpper
                    Next
            End Select
        Else
            ' If either natural or tunnel ventilation is off, combo cells are set row by row, so
            ' row 4 stays a plain cell when there is no tunnel. With both on, the whole column
            ' becomes combo boxes.
            If m_objProgramSetup.NaturalVentilation = YES_NO.No Or m_objProgramSetup.TunnelVentilation = YES_NO.No Then
                dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell
                If m_objProgramSetup.TunnelVentilation = YES_NO.Yes Then dg_display.CellPresentation(4, 1) = New DataGridViewComboBoxCell
            Else
                dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
            End If
            'MODE WORK
            dg_display.ComboCellList(0, 1) = Language("PP_CONTROL_MODE6")
            For icon As Integer = 1 To m_intGrowingZone - 1
                dg_display.ComboCellList(0, 1) = Language("PP_CONTROL_MODE1" & icon)
            Next
            dg_display.ComboCellList(1, 1) = Language("PP_CONTROL_MODE14")
            dg_display.ComboCellList(1, 1) = Language("PP_CONTROL_MODE15")
            'TEMP CURVE
            dg_display.ComboCellList(2, 1) = Language("PP_CONTROL_MODE10")
            dg_display.ComboCellList(2, 1) = Language("PP_On_Off1")
            ' In this branch row 3 holds Min_Vent, using the same two options as the temperature
            ' curve row.
            dg_display.ComboCellList(3, 1) = Language("PP_CONTROL_MODE10")
            dg_display.ComboCellList(3, 1) = Language("PP_On_Off1")
            ' Tunnel options sit at index 0 and 1, displayed later as PP_CONTROL_MODE followed by
            ' Tunnel + 7. Without tunnel ventilation the row is locked and UpdateStruct leaves
            ' Tunnel unchanged.
            If m_objProgramSetup.TunnelVentilation = YES_NO.Yes Then
                dg_display.ComboCellList(4, 1) = Language("PP_CONTROL_MODE7")
                dg_display.ComboCellList(4, 1) = Language("PP_CONTROL_MODE8")
            Else
                dg_display.TheDataGrid.Rows(4).Cells(1).ReadOnly = True
            End If
        End If
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Two columns, caption and value. The row counts match the branches of the other grid
        ' methods: 4 or 6 rows without ventilation depending on version, and 5 rows with it.
        m_intTableTotalColumns = 2
        If m_objProgramSetup.VentMode = VentMode.No_Vent Then
            Select Case MemoryVersion
                Case 1 To 10
                    m_intTableTotalRows = 4
                Case Else
                    m_intTableTotalRows = 6
            End Select
        Else
            m_intTableTotalRows = 5
        End If
    End Sub


    ''' <summary>
    ''' Writes one caption and one localized value per row. Each value is derived from a stored
    ''' byte, so Min_Max and VarHeatMode must fall inside their lists or the lookup fails.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim rw As Integer
        If m_objProgramSetup.VentMode = VentMode.No_Vent Then
            Select Case MemoryVersion
                Case 1 To 10
                    ' Captions without ventilation use the PP_P_CONTROL_MODE_CAP keys, and row rw
                    ' - 1 gets key number rw.
                    For rw = 1 To 4
                        dg_table.AddData(Language("PP_P_CONTROL_MODE_CAP" & rw), rw - 1, 0)
                    Next
                    If m_structControlMode.House_Mode = 0 Then
                        dg_table.AddData(Language("PP_CONTROL_MODE6"), 0, 1)
                    Else
                        dg_table.AddData(Language("PP_CONTROL_MODE1" & m_structControlMode.House_Mode), 0, 1)
                    End If

                    ' In VB, + binds tighter than &, so Empty_House + 4 is added first: 0 gives
                    ' PP_CONTROL_MODE14 and 1 gives PP_CONTROL_MODE15, the two combo options of
                    ' row 1.
                    dg_table.AddData(Language("PP_CONTROL_MODE1" & m_structControlMode.Empty_House + 4), 1, 1)
                    If m_structControlMode.Temp_Curve = 0 Then
                        dg_table.AddData(Language("PP_CONTROL_MODE10"), 2, 1)
                    Else
                        dg_table.AddData(Language("PP_On_Off1"), 2, 1)
                    End If
                    ' Min_Max indexes the list from SetList, and the chosen name is then
                    ' localized.
                    dg_table.AddData(Language(LevelControlStrings(m_structControlMode.Min_Max)), 3, 1)
                Case Else
                    For rw = 1 To 6
                        dg_table.AddData(Language("PP_P_CONTROL_MODE_CAP" & rw), rw - 1, 0)
                    Next
                    If m_structControlMode.House_Mode = 0 Then
                        dg_table.AddData(Language("PP_CONTROL_MODE6"), 0, 1)
                    Else
                        dg_table.AddData(Language("PP_CONTROL_MODE1" & m_structControlMode.House_Mode), 0, 1)
                    End If

                    dg_table.AddData(Language("PP_CONTROL_MODE1" & m_structControlMode.Empty_House + 4), 1, 1)
                    If m_structControlMode.Temp_Curve = 0 Then
                        dg_table.AddData(Language("PP_CONTROL_MODE10"), 2, 1)
                    Else
                        dg_table.AddData(Language("PP_On_Off1"), 2, 1)
                    End If
                    dg_table.AddData(Language(LevelControlStrings(m_structControlMode.Min_Max)), 3, 1)
                    ' Heat_Cycle 0 or 1 selects PP_Yes_No0 or PP_Yes_No1. VarHeatMode indexes
                    ' HeatModeStrings, so it must be below that list's count.
                    dg_table.AddData(Language("PP_Yes_No" & m_structControlMode.Heat_Cycle), 4, 1)
                    dg_table.AddData(HeatModeStrings(m_structControlMode.VarHeatMode).ToString.ToUpper, 5, 1)
            End Select
        Else
            Select Case MemoryVersion
                Case 1 To 10
                    ' With ventilation, rows 0 to 3 use captions PP_CONTROL_MODE_CAP1 to CAP4, and
                    ' row 4 uses CAP6.
                    For rw = 1 To 4
                        dg_table.AddData(Language("PP_CONTROL_MODE_CAP" & rw), rw - 1, 0)
                    Next
                    dg_table.AddData(Language("PP_CONTROL_MODE_CAP6"), 4, 0)
                    If m_structControlMode.House_Mode = 0 Then
                        dg_table.AddData(Language("PP_CONTROL_MODE6"), 0, 1)
                    Else
                        dg_table.AddData(Language("PP_CONTROL_MODE1" & m_structControlMode.House_Mode), 0, 1)
                    End If

                    dg_table.AddData(Language("PP_CONTROL_MODE1" & m_structControlMode.Empty_House + 4), 1, 1)
                    If m_structControlMode.Temp_Curve = 0 Then
                        dg_table.AddData(Language("PP_CONTROL_MODE10"), 2, 1)
                    Else
                        dg_table.AddData(Language("PP_On_Off1"), 2, 1)
                    End If
                    If m_structControlMode.Min_Vent = 0 Then
                        dg_table.AddData(Language("PP_CONTROL_MODE10"), 3, 1)
                    Else
                        dg_table.AddData(Language("PP_On_Off1"), 3, 1)
                    End If
                    ' Tunnel + 7 is added before concatenation: 0 gives PP_CONTROL_MODE7 and 1
                    ' gives PP_CONTROL_MODE8. Both memory-version cases produce the same rows in
                    ' this branch.
                    dg_table.AddData(Language("PP_CONTROL_MODE" & m_structControlMode.Tunnel + 7), 4, 1)

                Case Else
                    For rw = 1 To 4
                        dg_table.AddData(Language("PP_CONTROL_MODE_CAP" & rw), rw - 1, 0)
                    Next
                    dg_table.AddData(Language("PP_CONTROL_MODE_CAP6"), 4, 0)
                    If m_structControlMode.House_Mode = 0 Then
                        dg_table.AddData(Language("PP_CONTROL_MODE6"), 0, 1)
                    Else
                        dg_table.AddData(Language("PP_CONTROL_MODE1" & m_structControlMode.House_Mode), 0, 1)
                    End If

                    dg_table.AddData(Language("PP_CONTROL_MODE1" & m_structControlMode.Empty_House + 4), 1, 1)
                    If m_structControlMode.Temp_Curve = 0 Then
                        dg_table.AddData(Language("PP_CONTROL_MODE10"), 2, 1)
                    Else
                        dg_table.AddData(Language("PP_On_Off1"), 2, 1)
                    End If
                    dg_table.AddData(Language(If(m_structControlMode.Min_Vent = 0, "PP_CONTROL_MODE10", "PP_On_Off1")), 3, 1)
                    dg_table.AddData(Language("PP_CONTROL_MODE" & m_structControlMode.Tunnel + 7), 4, 1)
            End Select
        End If
        UpdateHelpArray(dg_table)

    End Sub
    Protected Overrides Sub CopyDataForTransmit()
        ' Uses the same buffer counter and field order as CopyDataForReceive. Ntrl_Vent is sent
        ' with whatever value was last received.
        Dim n_buffer As Integer = 1

        ElementConverterA(conv_buf, m_structControlMode.House_Mode, m_enumDataDirection, n_buffer)
        ElementConverterA(conv_buf, m_structControlMode.Temp_Curve, m_enumDataDirection, n_buffer)
        ElementConverterA(conv_buf, m_structControlMode.Min_Vent, m_enumDataDirection, n_buffer)
        ElementConverterA(conv_buf, m_structControlMode.Ntrl_Vent, m_enumDataDirection, n_buffer)
        ElementConverterA(conv_buf, m_structControlMode.Tunnel, m_enumDataDirection, n_buffer)
        ElementConverterA(conv_buf, m_structControlMode.Min_Max, m_enumDataDirection, n_buffer)
        If MemoryVersion >= 11 Then ElementConverterA(conv_buf, m_structControlMode.VarHeatMode, m_enumDataDirection, n_buffer)
        ElementConverterA(conv_buf, m_structControlMode.Empty_House, m_enumDataDirection, n_buffer)
        If MemoryVersion >= 11 Then ElementConverterA(conv_buf, m_structControlMode.Heat_Cycle, m_enumDataDirection, n_buffer)

    End Sub
    ''' <summary>
    ''' Copies the selected combo index of each value cell into the matching byte, following the
    ''' same row layout as the display methods.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If m_objProgramSetup.VentMode = VentMode.No_Vent Then
            Select Case MemoryVersion
                Case 1 To 10
                    ' Without ventilation row 3 is Min_Max, and Min_Vent keeps its received value.
                    m_structControlMode.House_Mode = dg_display.Item(0, 1)
                    m_structControlMode.Empty_House = dg_display.Item(1, 1)

                    m_structControlMode.Temp_Curve = dg_display.Item(2, 1)
                    m_structControlMode.Min_Max = dg_display.Item(3, 1)
                Case Else
                    m_structControlMode.House_Mode = dg_display.Item(0, 1)
                    m_structControlMode.Empty_House = dg_display.Item(1, 1)

                    m_structControlMode.Temp_Curve = dg_display.Item(2, 1)
                    m_structControlMode.Min_Max = dg_display.Item(3, 1)
                    ' Rows 4 and 5 exist only from version 11, matching the extra bytes exchanged
                    ' for that version.
                    m_structControlMode.Heat_Cycle = dg_display.Item(4, 1)
                    m_structControlMode.VarHeatMode = dg_display.Item(5, 1)
            End Select
        Else
            Select Case MemoryVersion
                Case 1 To 10
                    m_structControlMode.House_Mode = dg_display.Item(0, 1)
                    m_structControlMode.Empty_House = dg_display.Item(1, 1)

                    m_structControlMode.Temp_Curve = dg_display.Item(2, 1)
                    ' With ventilation row 3 is Min_Vent, and Min_Max keeps its received value.
                    m_structControlMode.Min_Vent = dg_display.Item(3, 1)
                    ' Without tunnel ventilation row 4 is read-only, so Tunnel keeps its received
                    ' value.
                    If m_objProgramSetup.TunnelVentilation = YES_NO.Yes Then
                        m_structControlMode.Tunnel = dg_display.Item(4, 1)
                    End If
                Case Else
                    m_structControlMode.House_Mode = dg_display.Item(0, 1)
                    m_structControlMode.Empty_House = dg_display.Item(1, 1)

                    m_structControlMode.Temp_Curve = dg_display.Item(2, 1)
                    m_structControlMode.Min_Vent = dg_display.Item(3, 1)
                    If m_objProgramSetup.TunnelVentilation = YES_NO.Yes Then
                        m_structControlMode.Tunnel = dg_display.Item(4, 1)
                    End If
            End Select
        End If
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

End Class
