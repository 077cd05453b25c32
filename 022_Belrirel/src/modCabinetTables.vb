' Defines two editable tables, both based on cTable, and a per-level device record. ControlMode
' holds six byte settings shown as two columns, labels and choices. CO2Treatment holds 21
' five-field rows. Each table follows the same path: CopyData moves fields between conv_buf and
' its structure, ConvertDataFromStructureToDataTable fills the grid, and UpdateStruct reads edited
' cells back before CopyData runs the other way. SetRowsAndColsNum must run before the grid is
' filled, and ControlMode also needs InitializeTable to receive a Setup before
' PrepareGridForDisplay. LevelData_Struct keeps one level's totals and parallel per-device arrays.
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class ControlMode
    Inherits cTable

    ''' <summary>
    ''' Six byte settings, exchanged with conv_buf in CopyDataVer3 and with column 1 of the grid.
    ''' </summary>
    Private m_objControlMode As ControlMode_Struct
    Private m_objInstallSetup As Setup
    ''' <summary>
    ''' Paired by position with m_enumArrayLevelControl, so the string at index i names the
    ''' LevelControl at index i; both hold five entries, as many as the five level choices offered
    ''' in grid row 5.
    ''' </summary>
    Private m_strArrayLevelControlStrings As New List(Of String) From {"LevelControlByDays", "LevelControlByTime", "LevelControlSoftMin", "LevelControlWeight", "LevelControlFlexWeight"}
    Private m_enumArrayLevelControl As New List(Of LevelControl) From {LevelControl.CM_ByDay,
                                                                       LevelControl.CM_ByTime,
                                                                       LevelControl.CM_SoftMin,
                                                                       LevelControl.CM_ByWeight,
                                                                       LevelControl.CM_ByFlexWeight}

    Public Sub New()
        m_intTableCommandID = 39
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' Min_Max is a raw byte, so a value outside the defined LevelControl members still converts to
    ''' a LevelControl.
    ''' </summary>
    Public ReadOnly Property MinMaxLevel As LevelControl
        Get
            Return CType(m_objControlMode.Min_Max, LevelControl)
        End Get
    End Property

    Public ReadOnly Property EmptyHouseMode As Byte
        Get
            Return m_objControlMode.Empty_House
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Go over all dependencies and assign values to variables accordingly
        For index = 0 To _RelatedObjects.Count - 1
            ' Matching compares short type names, so only an object whose own type is named Setup
            ' is picked up, not a subclass; if none is given, m_objInstallSetup stays Nothing.
            Select Case _RelatedObjects(index).GetType.Name
                Case GetType(Setup).Name : m_objInstallSetup = CType(_RelatedObjects(index), Setup)
            End Select
        Next
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Only table version 3 has a layout here; any other version leaves the structure and
        ' buffer untouched.
        If (table_version = 3) Then CopyDataVer3(data_direction)
    End Sub
    Private Sub CopyDataVer3(ByVal data_direction As DalnoMex.DataDirection)
        ' One index is shared by all six calls, so their order fixes the buffer layout; note that
        ' this order differs from the grid row order used in UpdateDataGridVer3.
        Dim index As Integer = 1

        With m_objControlMode
            Utilities.ElementConverter(conv_buf, .House_Mode, data_direction, index, IsBigEndian)
            Utilities.ElementConverter(conv_buf, .Temp_Curve, data_direction, index, IsBigEndian)
            Utilities.ElementConverter(conv_buf, .Min_Vent, data_direction, index, IsBigEndian)
            Utilities.ElementConverter(conv_buf, .Min_Max_Curve, data_direction, index, IsBigEndian)
            Utilities.ElementConverter(conv_buf, .Min_Max, data_direction, index, IsBigEndian)
            Utilities.ElementConverter(conv_buf, .Empty_House, data_direction, index, IsBigEndian)
        End With

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Any version other than 3 prepares nothing and reports False.
        If (table_version = 3) Then Return DisplayDataGridVer3(dg_display)
        Return False
    End Function
    Public Function DisplayDataGridVer3(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Column 0 holds fixed row labels, while column 1 becomes drop-down cells whose options
        ' are set row by row below.
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell

        dg_display.ComboCellList(0, 1) = Language.Item("PPE_Control_Mode_H_Combo0")

        ' Row 0 offers H_Combo0 up to H_Combo(GrowingZones - 1), e.g. GrowingZones = 3 gives keys
        ' 0, 1 and 2; with 1 or fewer zones only H_Combo0 is assigned. This reads
        ' m_objInstallSetup, so InitializeTable must have supplied a Setup.
        For i = 1 To (m_objInstallSetup.GrowingZones - 1)
            dg_display.ComboCellList(0, 1) = Language.Item("PPE_Control_Mode_H_Combo" & i)
        Next

        ' Rows 1 to 4 each get On_Off0 and then On_Off1, matching the 0/1 byte values of those
        ' four switches.
        For index = 0 To 1
            dg_display.ComboCellList(1, 1) = Language.Item("PPE_On_Off" & index)
            dg_display.ComboCellList(2, 1) = Language.Item("PPE_On_Off" & index)
            dg_display.ComboCellList(3, 1) = Language.Item("PPE_On_Off" & index)
            dg_display.ComboCellList(4, 1) = Language.Item("PPE_On_Off" & index)
        Next

        ' Row 5 gets the five level-control keys in suffix order 0 to 4, the same suffixes
        ' UpdateDataGridVer3 builds from Min_Max.
        dg_display.ComboCellList(5, 1) = Language.Item("PPE_Control_Mode_L_Combo0")
        dg_display.ComboCellList(5, 1) = Language.Item("PPE_Control_Mode_L_Combo1")
        dg_display.ComboCellList(5, 1) = Language.Item("PPE_Control_Mode_L_Combo2")
        dg_display.ComboCellList(5, 1) = Language.Item("PPE_Control_Mode_L_Combo3")
        dg_display.ComboCellList(5, 1) = Language.Item("PPE_Control_Mode_L_Combo4")

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If (table_version = 3) Then SetRowsAndColsNumVer3()
    End Sub
    Private Sub SetRowsAndColsNumVer3()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 6
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If table_version = 3 Then UpdateDataGridVer3(dg_table)
    End Sub
    Private Sub UpdateDataGridVer3(ByRef dg_table As DalnoMex.datagridTable)
        Dim index As Integer

        ' Row count comes from SetRowsAndColsNumVer3 (6), so labels PPE_Control_Mode0 to
        ' PPE_Control_Mode5 are used.
        For index = 0 To (m_intTableTotalRows - 1)
            dg_table.Item(index, 0) = Language.Item("PPE_Control_Mode" & index)
        Next

        With m_objControlMode
            ' Each cell text is the language key whose suffix is the stored byte, e.g. House_Mode
            ' = 2 shows PPE_Control_Mode_H_Combo2.
            dg_table.Item(0, 1) = Language.Item("PPE_Control_Mode_H_Combo" & .House_Mode)
            dg_table.Item(1, 1) = Language.Item("PPE_On_Off" & .Empty_House)
            dg_table.Item(2, 1) = Language.Item("PPE_On_Off" & .Temp_Curve)
            dg_table.Item(3, 1) = Language.Item("PPE_On_Off" & .Min_Max_Curve)
            dg_table.Item(4, 1) = Language.Item("PPE_On_Off" & .Min_Vent)

            dg_table.Item(5, 1) = Language.Item("PPE_Control_Mode_L_Combo" & .Min_Max)
        End With

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If (table_version = 3) Then UpdateStructVer3(dg_table, dg_display)
    End Sub
    ''' <summary>
    ''' Reads the display grid, not dg_table; the row-to-field mapping must stay the same as in
    ''' UpdateDataGridVer3. CByte throws InvalidCastException on non-numeric text and
    ''' OverflowException above 255.
    ''' </summary>
    Public Sub UpdateStructVer3(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        With m_objControlMode
            .House_Mode = CByte(dg_display.Item(0, 1))
            .Empty_House = CByte(dg_display.Item(1, 1))
            .Temp_Curve = CByte(dg_display.Item(2, 1))
            .Min_Max_Curve = CByte(dg_display.Item(3, 1))
            .Min_Vent = CByte(dg_display.Item(4, 1))
            .Min_Max = CByte(dg_display.Item(5, 1))
        End With

    End Sub

    ''' <summary>
    ''' No per-cell checks for this table; values are limited only by the drop-down choices.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal col_num As Integer, ByVal row_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        ' Exactly two values are appended, Empty_House first and then Min_Max.
        VariablesList.Add(m_objControlMode.Empty_House)
        VariablesList.Add(m_objControlMode.Min_Max)
    End Sub

End Class

Public Class CO2Treatment
    Inherits cTable

    ''' <summary>
    ''' Row count of the table; CopyDataVer1 and UpdateDataGridVer1 loop to a literal 20, which must
    ''' stay equal to ARRAY_SIZE - 1.
    ''' </summary>
    Const ARRAY_SIZE As Short = 21

    Private m_structCO2Treatment(ARRAY_SIZE - 1) As CO2Treatment_Struct

    Public Sub New()
        m_intTableCommandID = 138
        _ShowColumnsHeader = True
        m_strTableName = "Menu_1_10P"
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Layout does not depend on table_version here, unlike SetRowsAndColsNum.
        CopyDataVer1(data_direction)
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim index As Integer
        ' Starts one record-size past position 1 (Len gives the structure's byte size), so a block
        ' of that size at the start of conv_buf is skipped before record 0.
        Dim offset As Integer = Len(m_structCO2Treatment(0)) + 1

        ' Records are processed in row order, five fields each, all sharing the single offset.
        For index = 0 To 20
            With m_structCO2Treatment(index)
                Utilities.ElementConverter(conv_buf, .Day, data_direction, offset, IsBigEndian)
                Utilities.ElementConverter(conv_buf, .StartCo2, data_direction, offset, IsBigEndian)
                Utilities.ElementConverter(conv_buf, .StopCo2, data_direction, offset, IsBigEndian)
                Utilities.ElementConverter(conv_buf, .Delay, data_direction, offset, IsBigEndian)
                Utilities.ElementConverter(conv_buf, .Duration, data_direction, offset, IsBigEndian)
            End With
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return DisplayDataGridVer1(dg_display)
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim index As Integer

        dg_display.CaptionText = m_strTableCaption

        ' m_intTableTotalColumns is 5 only after SetRowsAndColsNum ran with version 1.
        For index = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(index) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("Day").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("StartValue").ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("StopValue").ToString
        ' Builds headers such as "Delay(" + the Second text + ")" to show the unit.
        dg_display.TheDataGrid.Columns(3).HeaderText = CStr((Language.Item("Delay").ToString & "(") + Language.Item("Second") + ")")
        dg_display.TheDataGrid.Columns(4).HeaderText = CStr((Language.Item("Duration").ToString & "(") + Language.Item("Second") + ")")

        ' "{0:0}" shows each value as a whole number.
        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.ColumnFormat(1) = "{0:0}"
        dg_display.ColumnFormat(2) = "{0:0}"
        dg_display.ColumnFormat(3) = "{0:0}"
        dg_display.ColumnFormat(4) = "{0:0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Other versions leave the row and column counts as they were.
        If (table_version = 1) Then
            m_intTableTotalRows = 21
            m_intTableTotalColumns = 5
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        UpdateDataGridVer1(dg_table)
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim index As Integer

        For index = 0 To 20
            dg_table.AddData(m_structCO2Treatment(index).Day, index, 0)
            dg_table.AddData(m_structCO2Treatment(index).StartCo2, index, 1)
            dg_table.AddData(m_structCO2Treatment(index).StopCo2, index, 2)
            dg_table.AddData(m_structCO2Treatment(index).Delay, index, 3)
            dg_table.AddData(m_structCO2Treatment(index).Duration, index, 4)
        Next
        ' help_array, which ValueValidationVer1 restores from and writes to, is updated only after
        ' all 105 cells are filled.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        UpdateStructVer1(dg_table)
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable)
        Dim index As Integer

        For index = 0 To (ARRAY_SIZE - 1)
            m_structCO2Treatment(index).Day = CShort(dg_table.Item(index, 0))
            ' Converting through Single first lets decimal text pass; CShort then rounds to
            ' nearest even, e.g. "12.5" becomes 12 and "13.5" becomes 14.
            m_structCO2Treatment(index).StartCo2 = CShort(CSng(dg_table.Item(index, 1)))
            m_structCO2Treatment(index).StopCo2 = CShort(CSng(dg_table.Item(index, 2)))
            m_structCO2Treatment(index).Delay = CShort(CSng(dg_table.Item(index, 3)))
            m_structCO2Treatment(index).Duration = CShort(CSng(dg_table.Item(index, 4)))
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ValueValidationVer1(row_num, col_num, dg_table)
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim minValue As Object = 0
        Dim maxValue As Object = 0
        Dim obj As Object

        obj = dg_table.Item(row_num, col_num)

        '------------------------------- Check if Number ----------------------------
        If obj.ToString = "" Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Both checks are evaluated, and a failure of either restores the previous value.
        If (CheckMinus(obj) = False) Or (IsNumeric(obj) = False) Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        '----------------------------------------------------------------------------

        Select Case col_num
            Case 0 : minValue = 0 : maxValue = 999
            Case 1 : minValue = 0 : maxValue = 5000
            ' Stop may not exceed the Start value in the same row, e.g. with Start 800, entering
            ' 900 fails with range 0 to 800.
            Case 2 : minValue = 0 : maxValue = dg_table.Item(row_num, 1)
            Case 3 : minValue = 0 : maxValue = 9999
            Case 4 : minValue = 0 : maxValue = 9999
        End Select

        If CheckMinMaxValue(obj, minValue,
                            maxValue) = False Then
            ' The message shows the exact bounds used, then the cell reverts.
            ShowMinMaxMsg(CStr(Language.Item("PPE_Message3")),
                          minValue, maxValue)
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' An accepted value becomes the new fallback for later rejected edits of this cell.
        help_array(row_num, col_num) = obj
    End Sub

End Class

''' <summary>
''' Groups one level's totals with three per-device arrays; entry i of DeviceID, DeviceFanModes and
''' DevicesAirCapacity describes the same device.
''' </summary>
Friend Structure LevelData_Struct
    Public LevelDiffTemperature As Single   '-> Current Temperature From Temperature Table.
    Public LevelOnSeconds As Short          '-> OnSeconds of the device which represent the level.
    Public LevelOffSeconds As Short         '-> OffSeconds of the device which represent the level.
    Public LevelExhaustTotalMode As Integer '-> how many Exhausts need to operate according to CM
    Public LevelTunnelTotalMode As Integer  '-> how many Tunnel Flaps need to operate according to CM
    Public LevelContainsDevicesInRotateMode As Boolean  '-> True as long as the level represent more then 1 device
    Public LevelTotalRotatesCapacity As Single  '-> total Rotates Capacity
    Public LevelTotalCapacity As Single  '-> total Capacity
    Public LevelTotalDeviceInRotateMode As Integer  '-> Total devices in Rotate Mode on this level
    Public LevelChillRangeMin As Single   '-> Min temperature for chill devices
    Public LevelChillRangeMax As Single   '-> Max temperature for chill device 
    Public DeviceID() As Integer
    Public DeviceFanModes() As FanWorkingMode   '-> How much FanModes on Current Level (used for 2,3,4 speed control)
    Public DevicesAirCapacity() As Single   '-> Capacity per all devices in the level.
    Public IsTunnelLevel As Boolean '-> True As Long As the level contains device of Tunnel type.
    Public IsNaturalLevel As Boolean
    ''' <summary>
    ''' Sizes each array to numOfDevice entries, indices 0 to numOfDevice - 1; 0 gives empty arrays.
    ''' The default structure value leaves all three arrays Nothing.
    ''' </summary>
    Public Sub New(ByVal numOfDevice As Integer)
        ReDim DeviceFanModes(numOfDevice - 1)   '-> How much FanModes on Current Level (used for 2,3,4 speed control)
        ReDim DevicesAirCapacity(numOfDevice - 1) '-> Capacity per all devices in the level.
        ReDim DeviceID(numOfDevice - 1)
    End Sub

End Structure
