' Edits one static-pressure settings structure as a two-column grid and packs it into the base
' table's conv_buf. CopyData serializes the structure in a fixed field order.
' ConvertDataFromStructureToDataTable fills labels and values, ValueValidation checks each edited
' cell and reverts rejected input from help_array, and UpdateStruct writes the grid back. The row
' layout depends on m_enumVentMode: Precision shows twelve rows with different fields from the
' eleven standard rows, so row indices in display setup, conversion, validation and UpdateStruct
' must stay in step. Table_Version gates extra labels and the second pressure device row, and
' InitializeTable must run before Precision validation of rows 8 and 9.
Imports DalnoMex
Imports System.Windows.Forms

Public Class Sys_StaticPressure
    Inherits SolnoLio.cPlatinumTable
#Region "Variables"
    ''' <summary>
    ''' Holds every value the grid edits and CopyDataVer5 packs; fields the current mode does not
    ''' show keep their last values and are still packed.
    ''' </summary>
    Public m_structSysPressure As SysStaticPressure
    ''' <summary>
    ''' Set by InitializeTable from the related objects; Precision validation of rows 8 and 9 reads
    ''' First_Tunnel_Level through it.
    ''' </summary>
    Protected m_objSysVentLevelsStruct As Sys_VentilationLevels

#End Region

    Public Sub New()
        ' Both fields are inherited from the base table: this table's command ID, and no column
        ' headers in the grid.
        m_intTableCommandID = 105
        _ShowColumnsHeader = False
    End Sub

    Public ReadOnly Property TunnelPress() As Byte
        Get
            Return (m_structSysPressure.Tunnel_press)
        End Get
    End Property

    Public ReadOnly Property SideVent() As SIDE_VENT
        Get
            Return (m_structSysPressure.SideVent)
        End Get
    End Property

#Region "UI & data handling"

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Dim intIndex As Integer
        ' Matching is by runtime type name, so only an object whose class is exactly
        ' Sys_VentilationLevels is taken; with several the last wins, with none the field stays
        ' Nothing.
        For intIndex = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(intIndex).GetType().Name
                Case "Sys_VentilationLevels"
                    m_objSysVentLevelsStruct = _RelatedObjects(intIndex)
            End Select
        Next
    End Sub


#Region " Data Convertions "
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Only the version-5 layout exists, so both data directions go through it.
        CopyDataVer5(data_direction)
    End Sub
    ''' <summary>
    ''' Each field takes its own type's width (Element_size is the running offset, from 1), and the
    ''' call order is the buffer layout, so reordering, adding or removing a call shifts every later
    ''' field in both directions. The 17 calls give a 24-byte block.
    ''' </summary>
    Private Sub CopyDataVer5(ByVal data_direction As DalnoMex.DataDirection)
        Dim Element_size As Integer = 1
        Dim bSpare2 As Byte
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.SideVent, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.Motor, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.TR_Start_Fan, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.STD_MinTunLevel, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.Wind_Gust, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.Tunnel_press, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.TransitionTunnel, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.EmergecyOpen, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.Min_Level_Low_Press, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.Tunnel_Low_Press, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.Press_Produce_Time, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.AtticAdvanceOpen, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.SecondPressureFan, data_direction, Element_size)
        ' bSpare2 is a local Byte filling one slot: on read its value is discarded, on write it
        ' holds zero, the default for a fresh Byte.
        Utilities.ElementConverterA(conv_buf, bSpare2, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.PressEmergencyDelay, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.Pressure_Low_Temp, data_direction, Element_size)
        Utilities.ElementConverterA(conv_buf, m_structSysPressure.Pressure_Hi_Temp, data_direction, Element_size)

    End Sub
#End Region

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim FuncRes As Boolean
        Try
            ' Column 0 holds labels and is made read-only; column 1 holds the values.
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True

            '1.gust dangerous pressure
            '2.unwanted static pressure in tunnel
            '3.open emg aperture
            dg_display.CellPresentation(1, 1) = New System.Windows.Forms.DataGridViewComboBoxCell()
            ' Rows 1 to 3 are combos in both modes; ValueValidation skips them and UpdateStruct
            ' reads their selection from dg_display rather than dg_table.
            dg_display.CellPresentation(2, 1) = New System.Windows.Forms.DataGridViewComboBoxCell()
            dg_display.CellPresentation(3, 1) = New System.Windows.Forms.DataGridViewComboBoxCell()
            'Second pressure device cell
            If Table_Version >= 5 And m_enumVentMode <> VentMode.Precision Then
                ' Row 10 becomes a combo only in standard mode; in Precision it is the numeric
                ' Press_Produce_Time row.
                dg_display.CellPresentation(10, 1) = New DataGridViewComboBoxCell
            End If
            ' Each combo gets its two entries in order, so the entry index equals the 0 or 1
            ' suffix ConvertDataFromStructureToDataTable appends to the same language keys.
            dg_display.ComboCellList(1, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(1, 1) = Language("PP_Yes_No1")
            dg_display.ComboCellList(2, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(2, 1) = Language("PP_Yes_No1")
            dg_display.ComboCellList(3, 1) = Language("PP_Min_Vent_Press_Combo0")
            dg_display.ComboCellList(3, 1) = Language("PP_Min_Vent_Press_Combo1")
            'If 1digit mode
            If m_enumVentMode = VentMode.Precision Then
                ' Precision rows 4 and 5 hold the DiffToView values of Pressure_Low_Temp and
                ' Pressure_Hi_Temp, shown with one decimal.
                dg_display.CellFormat(4, 1) = "{0:0.0}"
                dg_display.CellFormat(5, 1) = "{0:0.0}"

            Else
                ' Row 8 is the Motor combo only in standard mode; in Precision it is the numeric
                ' Min_Level_Low_Press row.
                dg_display.CellPresentation(8, 1) = New System.Windows.Forms.DataGridViewComboBoxCell()
                dg_display.ComboCellList(8, 1) = Language("PP_Slow_Fast0")
                dg_display.ComboCellList(8, 1) = Language("PP_Slow_Fast1")
                If Table_Version >= 5 Then SetScondPressureDeviceCombo(dg_display)
            End If
            FuncRes = True
        Catch ex As Exception
            ' Any exception while building cells ends setup and is reported as False instead of
            ' propagating.
            FuncRes = False
        End Try
        Return (FuncRes)


    End Function
    ''' <summary>
    ''' Sets the availble devices for second pressure device
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub SetScondPressureDeviceCombo(ByRef dg_display As datagridDisplay)
        ' Each item in the loop comes from increase(relay_code) and bIndex only counts passes: 65
        ' to 94 inclusive is 30 passes, which with the leading entry gives 31 items, index 0 for
        ' none and 1 to 30 for devices, the range Get2ndPressureString handles.
        Dim relay_code As Short = Asc("A")
        dg_display.ComboCellList(10, 1) = GetRelayLanguageString(0)
        For bIndex As Short = 65 To 94 'charcter representation for 30 pressure devices
            dg_display.ComboCellList(10, 1) = GetRelayLanguageString(increase(relay_code))
        Next
    End Sub
    Public Overrides Sub SetRowsAndColsNum()
        ' Precision gets 12 rows (0 to 11), standard 11 (0 to 10); conversion and both validators
        ' index rows within these ranges.
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 10
        If m_enumVentMode = VentMode.Precision Then
            m_intTableTotalRows += 2
        Else
            m_intTableTotalRows += 1
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim bIndex As Integer
        If m_enumVentMode = VentMode.Precision Then
            'Set ten rows
            For bIndex = 0 To m_intTableTotalRows - 1
                ' Label keys follow the row: Precision rows 0 to 11 read PP_Set_Points20 to
                ' PP_Set_Points31.
                dg_table(bIndex, 0) = Language("PP_Set_Points" & (bIndex + 20))
            Next
            If Table_Version >= 4 Then
                ' From table version 4, rows 4 and 5 replace their numbered labels with the
                ' incoming-air texts.
                dg_table(4, 0) = Language("Static_pressure_Set_Low_Incoming_Air")
                dg_table(5, 0) = Language("Static_pressure_Set_High_Incoming_Air")
            End If
            dg_table(0, 1) = m_structSysPressure.Wind_Gust
            ' Combo rows show the language text for the stored value; for example, Tunnel_press 1
            ' shows PP_Yes_No1.
            dg_table(1, 1) = Language("PP_Yes_No" & m_structSysPressure.Tunnel_press)
            dg_table(2, 1) = Language("PP_Yes_No" & m_structSysPressure.TransitionTunnel)
            dg_table(3, 1) = Language("PP_Min_Vent_Press_Combo" & m_structSysPressure.SideVent)
            ' These two pass through DiffToView here and back through DiffToTransmit in
            ' UpdateStruct; their validation limits are in the same view units.
            dg_table(4, 1) = DiffToView(m_structSysPressure.Pressure_Low_Temp)
            dg_table(5, 1) = DiffToView(m_structSysPressure.Pressure_Hi_Temp)
            dg_table(6, 1) = m_structSysPressure.PressEmergencyDelay
            dg_table(7, 1) = m_structSysPressure.EmergecyOpen
            dg_table(8, 1) = m_structSysPressure.Min_Level_Low_Press
            dg_table(9, 1) = m_structSysPressure.Tunnel_Low_Press
            dg_table(10, 1) = m_structSysPressure.Press_Produce_Time
            dg_table(11, 1) = m_structSysPressure.AtticAdvanceOpen
            UpdateHelpArray(dg_table)
        Else
            For bIndex = 0 To m_intTableTotalRows - 1
                ' Standard rows 0 to 10 read PP_S_Set_Points4 to PP_S_Set_Points14; from version 5
                ' the row 10 label is replaced below.
                dg_table(bIndex, 0) = Language("PP_S_Set_Points" & (bIndex + 4))
            Next
            dg_table(0, 1) = m_structSysPressure.Wind_Gust
            dg_table(1, 1) = Language("PP_Yes_No" & m_structSysPressure.Tunnel_press)
            dg_table(2, 1) = Language("PP_Yes_No" & m_structSysPressure.TransitionTunnel)
            dg_table(3, 1) = Language("PP_Min_Vent_Press_Combo" & m_structSysPressure.SideVent)
            dg_table(4, 1) = m_structSysPressure.PressEmergencyDelay
            dg_table(5, 1) = m_structSysPressure.EmergecyOpen
            dg_table(6, 1) = m_structSysPressure.STD_MinTunLevel
            dg_table(7, 1) = m_structSysPressure.TR_Start_Fan
            dg_table(8, 1) = Language("PP_Slow_Fast" & m_structSysPressure.Motor)
            dg_table(9, 1) = m_structSysPressure.Press_Produce_Time
            If Table_Version >= 5 Then
                ' Before version 5, row 10 exists but its value cell is left unfilled, and
                ' UpdateStruct does not read it.
                dg_table(10, 1) = Get2ndPressureString()
                dg_table(10, 0) = Language("Sys_StaticPressure_Struct.SecondPressureFan")
            End If
        End If
        ' Runs after every value cell is filled; the validators revert rejected input to
        ' help_array entries.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Row order must mirror ConvertDataFromStructureToDataTable for the same mode. Combo rows
        ' come from dg_display.Item, numeric rows from dg_table, and fields the mode does not show
        ' are left untouched.
        If (m_enumVentMode = VentMode.Precision) Then
            m_structSysPressure.Wind_Gust = dg_table(0, 1)
            m_structSysPressure.Tunnel_press = dg_display.Item(1, 1)
            m_structSysPressure.TransitionTunnel = dg_display.Item(2, 1)
            m_structSysPressure.SideVent = dg_display.Item(3, 1)
            m_structSysPressure.Pressure_Low_Temp = DiffToTransmit(dg_table(4, 1))
            m_structSysPressure.Pressure_Hi_Temp = DiffToTransmit(dg_table(5, 1))
            m_structSysPressure.PressEmergencyDelay = dg_table(6, 1)
            m_structSysPressure.EmergecyOpen = dg_table(7, 1)
            m_structSysPressure.Min_Level_Low_Press = dg_table(8, 1)
            m_structSysPressure.Tunnel_Low_Press = dg_table(9, 1)
            m_structSysPressure.Press_Produce_Time = dg_table(10, 1)
            m_structSysPressure.AtticAdvanceOpen = dg_table(11, 1)
        Else
            m_structSysPressure.Wind_Gust = dg_table(0, 1)
            m_structSysPressure.Tunnel_press = dg_display.Item(1, 1)
            m_structSysPressure.TransitionTunnel = dg_display.Item(2, 1)
            m_structSysPressure.SideVent = dg_display.Item(3, 1)
            m_structSysPressure.PressEmergencyDelay = dg_table(4, 1)
            m_structSysPressure.EmergecyOpen = dg_table(5, 1)
            m_structSysPressure.STD_MinTunLevel = dg_table(6, 1)
            m_structSysPressure.TR_Start_Fan = dg_table(7, 1)
            m_structSysPressure.Motor = dg_display.Item(8, 1)
            m_structSysPressure.Press_Produce_Time = dg_table(9, 1)
            ' SecondPressureFan takes the combo index, 0 for none and 1 to 30 for a device.
            If Table_Version >= 5 Then m_structSysPressure.SecondPressureFan = dg_display.Item(10, 1)
        End If

    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        ' Only SideVent is added to the shared list.
        VariablesList.Add(m_structSysPressure.SideVent)
    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If m_enumVentMode = VentMode.Precision Then
            ValueValidationPrecision(row_num, col_num, dg_table)
        Else
            ValueValidationStandard(row_num, col_num, dg_table)
        End If
    End Sub
    Private Sub ValueValidationStandard(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_limit As Object = 0
        Dim max_limit As Object = 0
        Dim value As Object = dg_table(row_num, col_num)
        Select Case row_num
            ' Rows 1, 2, 3 and 8 are combos, and row 10 is the second-device combo or an unfilled
            ' cell, so none are range checked.
            Case 1, 2, 3, 8, 10
                Exit Sub
        End Select
        ' Empty input restores the last accepted value from help_array.
        If value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' CheckMinus and IsNumeric must both pass; otherwise the cell is reverted without a
        ' message.
        If (Not CheckMinus(value) Or Not IsNumeric(value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            Case 0
                max_limit = 60
                min_limit = 0
            ' Row 4 is PressEmergencyDelay and row 5 EmergecyOpen.
            Case 4
                max_limit = 600
                min_limit = 10
            Case 5 'lo pressure max level high from 1
                max_limit = 100
                min_limit = 0
            ' Row 6 is STD_MinTunLevel and is checked here rather than by the final check.
            Case 6  'hi tunnel level max = 0
                max_limit = 100
                min_limit = 0
                If CheckMinMaxValue(value, min_limit, max_limit) = False Then
                    ShowMinMaxMsg(Language("PB_Message5"), min_limit, max_limit)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                Else
                    help_array(row_num, col_num) = value
                    ' An accepted row 6 caps row 7. With row 7 at 55 and row 6 entered as 40, row
                    ' 7 becomes 40 and its help_array entry follows.
                    If dg_table(row_num + 1, col_num) > dg_table(row_num, col_num) Then
                        dg_table(row_num + 1, col_num) = dg_table(row_num, col_num)
                        help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                    End If
                    Exit Sub
                End If
            Case 7
                ' TR_Start_Fan in row 7 may not exceed the current row 6 value.
                max_limit = dg_table(row_num - 1, col_num)
                min_limit = 0
            Case 9
                ' Row 9 is Press_Produce_Time.
                max_limit = 20
                min_limit = 6
        End Select

        'min_limit And max_limit are set, test if the value is OK
        If CheckMinMaxValue(value, min_limit, max_limit) = False Then
            ShowMinMaxMsg(Language("PB_Message5"), min_limit, max_limit)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If

    End Sub

    Private Sub ValueValidationPrecision(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_limit As Object = 0
        Dim max_limit As Object = 0
        Dim value As Object = dg_table(row_num, col_num)
        Select Case row_num
            ' Only rows 1 to 3 are combos in Precision mode; rows 8 and 10 are numeric here.
            Case 1, 2, 3
                Exit Sub
        End Select
        If value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If (Not CheckMinus(value) Or Not IsNumeric(value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            Case 0
                max_limit = 60
                min_limit = 0


            Case 4, 5
                ' Rows 4 and 5 are checked in view units, from DiffToView(-27.7) up to
                ' DiffToView(0), matching what the grid shows.
                min_limit = DiffToView(-27.7F)
                max_limit = DiffToView(0)

            ' Row 6 is PressEmergencyDelay and row 7 EmergecyOpen.
            Case 6
                max_limit = 600
                min_limit = 10

            Case 7 'lo pressure max level high from 1
                max_limit = 100
                min_limit = 0
            Case 8  'hi tunnel level max = 0
                ' Row 8 is Min_Level_Low_Press. A nonzero First_Tunnel_Level caps it and the final
                ' check applies, which needs m_objSysVentLevelsStruct set by InitializeTable.
                If m_objSysVentLevelsStruct.m_structSysVentLevels.First_Tunnel_Level <> 0 Then
                    max_limit = m_objSysVentLevelsStruct.m_structSysVentLevels.First_Tunnel_Level
                    min_limit = 0
                Else


                    ' Without a tunnel level the cap is 30, and an accepted value pushes row 9 up.
                    ' For example, row 8 set to 12 while row 9 holds 8 makes row 9 12. If row 9 is
                    ' not lower, control falls to the final check with the same limits.
                    max_limit = 30
                    min_limit = 0

                    If CheckMinMaxValue(value, min_limit, max_limit) = False Then
                        ShowMinMaxMsg(Language("PB_Message5"), min_limit, max_limit)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Exit Sub
                    Else
                        help_array(row_num, col_num) = value
                        If Val(dg_table(row_num + 1, col_num)) < Val(dg_table(row_num, col_num)) Then
                            dg_table(row_num + 1, col_num) = dg_table(row_num, col_num)
                            help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                            Exit Sub
                        End If
                    End If
                End If

            Case 9
                ' Row 9 is Tunnel_Low_Press, at most 30. It must be at least First_Tunnel_Level
                ' when that is nonzero, otherwise at least the current row 8 value; an accepted
                ' value is then checked again by the final check.
                If m_objSysVentLevelsStruct.m_structSysVentLevels.First_Tunnel_Level <> 0 Then

                    max_limit = 30
                    min_limit = m_objSysVentLevelsStruct.m_structSysVentLevels.First_Tunnel_Level
                Else
                    max_limit = 30
                    min_limit = dg_table(row_num - 1, col_num)
                    If CheckMinMaxValue(value, min_limit, max_limit) = False Then
                        ShowMinMaxMsg(Language("PB_Message5"), min_limit, max_limit)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Exit Sub
                    End If
                End If
            Case 10
                ' Row 10 is Press_Produce_Time and row 11 AtticAdvanceOpen.
                max_limit = 20
                min_limit = 6
            Case 11
                max_limit = 300
                min_limit = 0
        End Select

        'min_limit And max_limit are set, test if the value is OK
        If CheckMinMaxValue(value, min_limit, max_limit) = False Then
            ShowMinMaxMsg(Language("PB_Message5"), min_limit, max_limit)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Returns the matching attic device pressure according to pressure choice
    ''' </summary>
    ''' <returns>bs2 Pressure device (or none)</returns>
    ''' <remarks></remarks>
    Protected Overridable Function Get2ndPressureString() As String
        Dim sRet As String
        ' 0 means no device, 1 to 20 are tunnel fans and 21 to 30 are exhaust fans, named as
        ' SetScondPressureDeviceCombo lists them (relay 64 + n). A value above 30 matches no case
        ' and Nothing is returned.
        Select Case m_structSysPressure.SecondPressureFan
            Case 0
                ' 0 gives the same relay-0 entry that heads the combo list.
                sRet = GetRelayLanguageString(0)
            Case 1 To 30
                sRet = GetRelayLanguageString(Relays.RADIANT16IGNITION + m_structSysPressure.SecondPressureFan)
        End Select
        Return (sRet)
    End Function

End Class
