' Holds the curtain and attic setup record and the zone inlet settings, and moves them between a
' byte buffer and an editable grid. CopyData walks both records field by field in a fixed order
' through UTILITIES.ElementConverterA, with the zone inlet block first.
' ConvertDataFromStructureToDataTable lays the values out as grid rows in either a Precision or a
' Standard layout, chosen by m_enumVentMode. While it does so, it records which rows are headers,
' combos or decimals, and PrepareGridForDisplay then styles those rows. UpdateStruct reads edited
' values back by the name key stored in each row, and it makes the same mode test so that it reads
' the layout that was built. InitializeTable must run first, since it creates the curtain record
' and the option lists and fixes the record size.
Imports DalnoMex

Public Class Sys_VentAndCurtainLevelsNew
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Zone inlet settings. CopyZoneInletData copies them ahead of the curtain fields, and
    ''' InitializeTable adds their size to the record size.
    ''' </summary>
    Structure StructZoneInletSet
        Dim Hysteresis As Single
        Dim IsByPosition As Byte
        Dim Compensation As Byte
        Dim CompensationDelay As Byte
        Dim MaxCompnsationOpening As Byte
        Dim NumStepsToCalib As Byte
    End Structure
    Public m_structZoneInletSet As StructZoneInletSet

    ''' <summary>
    ''' Display texts for the two zone inlet modes, by pressure then by position.
    ''' PrepareGridForDisplay fills combo item i from entry i, so the order of this list is the
    ''' order of the combo.
    ''' </summary>
    Protected m_strListZoneInletOperationMode As New List(Of String)
    ''' <summary>
    ''' The two yes/no texts used to fill the Power_Up_Calib combo, in the order of their key suffix
    ''' 0 and 1.
    ''' </summary>
    Protected m_strListPowerUp As New List(Of String)

    ''' <summary>
    ''' CopyDataVer4 copies these fields in the same order they are declared here, so reordering
    ''' either place changes the buffer layout.
    ''' </summary>
    Structure Sys_CurtainsSetup
        Dim Attic_Min_Temp As Single
        Dim Attic_Max_Temp As Single
        Dim Attic_Stop_Fan_New As Integer
        Dim Inlet2_Day As Short
        Dim Curt_Stop_Fan As Short
        Dim Attic_From_Time As Short
        Dim Attic_To_Time As Short
        Dim Step_Size As Byte
        Dim Stage_Delay As Byte
        Dim Curt_Relay_Lock As Byte
        Dim Attic_To_Level As Byte
        Dim Inlet2_Level As Byte
    End Structure
    ''' <summary>
    ''' Declared as Object, so every member access on it is late-bound and resolved by name at run
    ''' time. It only holds a Sys_CurtainsSetup after InitializeTable has run.
    ''' </summary>
    Protected m_structSysCurtain As Object

    ''' <summary>
    ''' Each property below reads or writes one field of the record through late binding. CType
    ''' turns the Object result back into the declared type.
    ''' </summary>
    Public Property StepSize As Byte
        Get
            Return CType(m_structSysCurtain.Step_Size, Byte)
        End Get
        Set(ByVal value As Byte)
            m_structSysCurtain.Step_Size = value
        End Set
    End Property

    Public Property StageDelay As Byte
        Get
            Return CType(m_structSysCurtain.Stage_Delay, Byte)
        End Get
        Set(ByVal value As Byte)
            m_structSysCurtain.Stage_Delay = value
        End Set
    End Property

    Public Property CurtRelayLock As Byte
        Get
            Return CType(m_structSysCurtain.Curt_Relay_Lock, Byte)
        End Get
        Set(ByVal value As Byte)
            m_structSysCurtain.Curt_Relay_Lock = value
        End Set
    End Property

    Public Property AtticToLevel As Byte
        Get
            Return CType(m_structSysCurtain.Attic_To_Level, Byte)
        End Get
        Set(ByVal value As Byte)
            m_structSysCurtain.Attic_To_Level = value
        End Set
    End Property

    Public Property Inlet2Level As Byte
        Get
            Return CType(m_structSysCurtain.Inlet2_Level, Byte)
        End Get
        Set(ByVal value As Byte)
            m_structSysCurtain.Inlet2_Level = value
        End Set
    End Property

    Public Property Inlet2Day As Short
        Get
            Return CType(m_structSysCurtain.Inlet2_Day, Short)
        End Get
        Set(ByVal value As Short)
            m_structSysCurtain.Inlet2_Day = value
        End Set
    End Property


    Public Property CurtStopFan As Short
        Get
            Return CType(m_structSysCurtain.Curt_Stop_Fan, Short)
        End Get
        Set(ByVal value As Short)
            m_structSysCurtain.Curt_Stop_Fan = value
        End Set
    End Property
    Public Property AtticFromTime As Short
        Get
            Return CType(m_structSysCurtain.Attic_From_Time, Short)
        End Get
        Set(ByVal value As Short)
            m_structSysCurtain.Attic_From_Time = value
        End Set
    End Property

    Public Property AtticToTime As Short
        Get
            Return CType(m_structSysCurtain.Attic_To_Time, Short)
        End Get
        Set(ByVal value As Short)
            m_structSysCurtain.Attic_To_Time = value
        End Set
    End Property

    Public Property AtticMinTemp As Single
        Get
            Return CType(m_structSysCurtain.Attic_Min_Temp, Single)
        End Get
        Set(ByVal value As Single)
            m_structSysCurtain.Attic_Min_Temp = value
        End Set
    End Property

    Public Property AtticMaxTemp As Single
        Get
            Return CType(m_structSysCurtain.Attic_Max_Temp, Single)
        End Get
        Set(ByVal value As Single)
            m_structSysCurtain.Attic_Max_Temp = value
        End Set
    End Property

    ''' <summary>
    ''' This value is a device ID, which is a key of m_listFans, not a position in the fan combo.
    ''' </summary>
    Public Property AtticStopFanNew As Integer
        Get
            Return CType(m_structSysCurtain.Attic_Stop_Fan_New, Integer)
        End Get
        Set(ByVal value As Integer)
            m_structSysCurtain.Attic_Stop_Fan_New = value
        End Set
    End Property


    ''' <summary>
    ''' The command ID is fixed at 110 here. The record and table sizes stay unset until
    ''' InitializeTable measures the structures.
    ''' </summary>
    Sub New()
        m_intTableCommandID = 110
        _ShowColumnsHeader = False
        enable_send_to = True
        m_strTableName = ""
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Clearing first means that calling InitializeTable again rebuilds the lists rather than
        ' appending to them.
        m_strListZoneInletOperationMode.Clear()
        m_strListPowerUp.Clear()

        m_strListZoneInletOperationMode.AddRange(New String() {Language("ZoneInletOperationMode_ByPressure"), Language("ZoneInletOperationMode_ByPosition")})
        m_strListPowerUp.AddRange(New String() {Language("PP_Yes_No0"), Language("PP_Yes_No1")})

        ' m_listFans maps each device ID to its display name. The none entry is added first, then
        ' the tunnel fans, then the exhaust fans. Dictionary.Add throws if the same device ID
        ' turns up twice.
        m_listFans.Clear()
        m_listFans.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, Language("PP_NONE"))
        Dim lstFans As New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", DalnoMex.TypeOfIO.OUTPUT_TYPE, True))
        For iLoopFans As Integer = 0 To lstFans.Count - 1
            ' The display name is the group's display name, a space, and the device number, for
            ' example the group name followed by " 3".
            m_listFans.Add(lstFans(iLoopFans), m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", DalnoMex.CARD_KIND.CURTAIN_MODULE) & " " & CStr(m_objDevicesGroupsManager.DeviceNumber(lstFans(iLoopFans))))
        Next

        Dim lstVents As New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", DalnoMex.TypeOfIO.OUTPUT_TYPE, True))
        For iLoopVents As Integer = 0 To lstVents.Count - 1
            m_listFans.Add(lstVents(iLoopVents), m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", DalnoMex.CARD_KIND.CURTAIN_MODULE) & " " & CStr(m_objDevicesGroupsManager.DeviceNumber(lstVents(iLoopVents))))
        Next

        ' The record size is the size of the curtain structure plus the size of the zone inlet
        ' structure. The whole table is one record of that size.
        m_structSysCurtain = New Sys_CurtainsSetup
        m_intRecordSize = DalnoMex.Utilities.sizeof(m_structSysCurtain)
        m_intRecordSize += DalnoMex.Utilities.sizeof(m_structZoneInletSet)
        m_intTotalTableDataSize = CInt(m_intRecordSize)

        m_strCurtainsTunnelStepDisplayString = "Sys_CurtainsSetup_Struct.Curtain_Step"

    End Sub

    ''' <summary>
    ''' Five columns are filled: the label, the value, the name key, the row number and one more.
    ''' Only the first two are displayed.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' The direction is stored in m_enumDataDirection before copying because CopyZoneInletData
        ' reads this field rather than taking a parameter.
        m_enumDataDirection = data_direction
        CopyDataVer4(data_direction)
    End Sub

    ''' <summary>
    ''' One index variable is threaded through every call, starting at 1: first the zone inlet
    ''' fields, then the curtain fields. The order of the calls therefore is the buffer layout.
    ''' </summary>
    Protected Sub CopyDataVer4(ByVal data_direction As DalnoMex.DataDirection)

        Dim index As Integer = 1

        ' The zone inlet block sits in front of the curtain fields in the buffer.
        CopyZoneInletData(index)

        UTILITIES.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Min_Temp, data_direction, index)
        UTILITIES.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Max_Temp, data_direction, index)


        ' This Integer field sits between the two Singles and the Shorts, as in the structure.
        UTILITIES.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Stop_Fan_New, data_direction, index)

        UTILITIES.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Day, data_direction, index)
        UTILITIES.ElementConverterA(conv_buf, m_structSysCurtain.Curt_Stop_Fan, data_direction, index)
        UTILITIES.ElementConverterA(conv_buf, m_structSysCurtain.Attic_From_Time, data_direction, index)
        UTILITIES.ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Time, data_direction, index)
        UTILITIES.ElementConverterA(conv_buf, m_structSysCurtain.Step_Size, data_direction, index)
        UTILITIES.ElementConverterA(conv_buf, m_structSysCurtain.Stage_Delay, data_direction, index)
        UTILITIES.ElementConverterA(conv_buf, m_structSysCurtain.Curt_Relay_Lock, data_direction, index)
        UTILITIES.ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Level, data_direction, index)

        UTILITIES.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Level, data_direction, index)

    End Sub

    ''' <summary>
    ''' index is passed ByRef so the position reached here carries back into CopyDataVer4 for the
    ''' curtain fields.
    ''' </summary>
    Private Sub CopyZoneInletData(ByRef index As Integer)
        UTILITIES.ElementConverterA(conv_buf, m_structZoneInletSet.Hysteresis, m_enumDataDirection, index)

        UTILITIES.ElementConverterA(conv_buf, m_structZoneInletSet.IsByPosition, m_enumDataDirection, index)

        UTILITIES.ElementConverterA(conv_buf, m_structZoneInletSet.Compensation, m_enumDataDirection, index)
        UTILITIES.ElementConverterA(conv_buf, m_structZoneInletSet.CompensationDelay, m_enumDataDirection, index)
        UTILITIES.ElementConverterA(conv_buf, m_structZoneInletSet.MaxCompnsationOpening, m_enumDataDirection, index)
        UTILITIES.ElementConverterA(conv_buf, m_structZoneInletSet.NumStepsToCalib, m_enumDataDirection, index)
    End Sub

    ''' <summary>
    ''' This depends on combo_rows, header_rows_list and Decimal_rows as filled by the last
    ''' ConvertDataFromStructureToDataTable call, so it must run after that call.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        'not more as 2 columns

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' The label column cannot be edited; only the value column can.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Dim ic As Integer
        ' The first pass turns each recorded combo row's value cell into a combo box cell, and the
        ' second pass fills its item list.
        Dim max_ic As Integer = combo_rows.Count - 1
        With dg_display
            For ic = 0 To max_ic
                Dim comboDef As DalnoMex.combo_def = CType(combo_rows(ic), DalnoMex.combo_def)

                .CellPresentation(comboDef.grid_row, 1) = New DataGridViewComboBoxCell

            Next ic

            For ic = 0 To combo_rows.Count - 1
                Dim comboDef As DalnoMex.combo_def = CType(combo_rows(ic), DalnoMex.combo_def)
                ' The loop bound is inclusive, so nof_combo_rows + 1 items are filled. With
                ' nof_combo_rows of 1, i takes 0 and 1 and covers both yes/no texts.
                For i As Integer = 0 To comboDef.nof_combo_rows
                    If comboDef.name = "ZoneInletOperationMode" Then
                        .ComboCellList(comboDef.grid_row, 1) = m_strListZoneInletOperationMode(i)
                    ElseIf comboDef.name = "Power_Up_Calib" Then
                        .ComboCellList(comboDef.grid_row, 1) = m_strListPowerUp(i)
                    ElseIf comboDef.name = "Attic_Stop_Fan" Then
                        ' Keys(i) takes the i-th key in enumeration order, so item 0 is the none
                        ' entry that InitializeTable added first.
                        .ComboCellList(comboDef.grid_row, 1) = m_listFans(m_listFans.Keys(i))
                    End If
                Next
            Next

            For ic = 0 To header_rows_list.Count - 1
                ' Each recorded header row gets header styling on its label column.
                .SetRowAsHeader(header_rows_list.Item(ic), 0)
            Next
            For ic = 0 To Decimal_rows.Count - 1
                ' Decimal rows show one decimal place. For example, 21.5 displays as "21.5" and 21
                ' displays as "21.0".
                .CellFormat(CType(Decimal_rows(ic), Integer), 1) = "{0:0.0}"
            Next

        End With
        Return True
    End Function
Protected header_rows As Byte()

    ''' <summary>
    ''' These three lists are cleared and rebuilt by each conversion, then read by
    ''' PrepareGridForDisplay.
    ''' </summary>
    Protected header_rows_list As New List(Of Integer)
    Protected combo_rows As New List(Of Object)
    Protected Decimal_rows As New List(Of Object)

    Protected m_strCurtainsTunnelStepDisplayString As String
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ' Clearing first keeps rows recorded for an earlier layout from being styled in the new
        ' one.
        header_rows_list.Clear()
        combo_rows.Clear()
        Decimal_rows.Clear()
        ' UpdateStruct tests the same mode, so the values it reads back come from the layout built
        ' here.
        If m_enumVentMode = DalnoMex.VentMode.Precision Then
            ConvertDataPrecision(dg_table)
        Else
            ConvertDataStandard(dg_table)
        End If
    End Sub
    Protected Overridable Sub ConvertDataPrecision(ByRef dg_table As DalnoMex.datagridTable)
        ' All counters start at zero. After filling, row_num is the number of rows, which becomes
        ' m_intTableTotalRows.
        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim Decimal_row_index As Integer = 0

        UpdateCurtainSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        m_intTableTotalRows = row_num
        ' The help array is updated only after all rows are in place.
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Protected Overridable Sub ConvertDataStandard(ByRef dg_table As DalnoMex.datagridTable)
        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim Decimal_row_index As Integer = 0

        UpdateCurtainSetInGridStandard(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        m_intTableTotalRows = row_num
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Maps device ID to display name. It is built in InitializeTable and holds the none entry plus
    ''' the tunnel and exhaust fans.
    ''' </summary>
    Private m_listFans As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Standard layout. Each data row holds the translated label in column 0, the value in column
    ''' 1, the name key in column 2 (used by GetValueFromGridByName) and the row number in column 3.
    ''' Counting the AddRow calls, the rows are: header, Inlet2_Calib, Power_Up_Calib, attic header,
    ''' min temp, max temp, from time, to time, stop fan. That puts the stop fan at row 8, which
    ''' UpdateStructStandard reads by position.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGridStandard(ByRef dg_table As DalnoMex.datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            .AddRow()
            ' The header row's position is recorded so that PrepareGridForDisplay can style it.
            header_rows_list.Insert(UTILITIES.increase(header_row_index), row_num)
            .Cell(row_num, 0) = Language("Sys_Param_Curtains_Header")
            .Cell(UTILITIES.increase(row_num), 1) = ""

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib")
            .Cell(row_num, 1) = m_structSysCurtain.Inlet2_Calib
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
            .Cell(row_num, 3) = UTILITIES.increase(row_num)

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
            ' The value is the text for "PP_Yes_No" joined with the stored number. A stored 1
            ' therefore shows the PP_Yes_No1 text, the same text that fills combo item 1.
            .Cell(row_num, 1) = Language("PP_Yes_No" & m_structSysCurtain.Power_Up_Calib)
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
            .Cell(row_num, 3) = row_num
            UTILITIES.define_grid_cell_combo(UTILITIES.increase(row_num), 1, "Power_Up_Calib", combo_rows)
            ' This AddRow starts the attic header row, not another curtain row.
            .AddRow()

            header_rows_list.Insert(UTILITIES.increase(header_row_index), row_num)
            .Cell(row_num, 0) = Language("Sys_Param_Attic_Header")
            .Cell(UTILITIES.increase(row_num), 1) = ""

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp_STD")
            ' Temperatures go through TempToView for display, and UpdateStruct turns them back
            ' with TempToTransmit.
            .Cell(row_num, 1) = MyBase.TempToView(m_structSysCurtain.Attic_Min_Temp, False)
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp_STD"
            Decimal_rows.Insert(UTILITIES.increase(Decimal_row_index), row_num)
            .Cell(row_num, 3) = UTILITIES.increase(row_num)

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMaxTemp_STD")
            .Cell(row_num, 1) = MyBase.TempToView(m_structSysCurtain.Attic_Max_Temp, False)
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMaxTemp_STD"
            Decimal_rows.Insert(UTILITIES.increase(Decimal_row_index), row_num)
            .Cell(row_num, 3) = UTILITIES.increase(row_num)

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time_STD")
            ' The stored time number is shown as time text here, and UpdateStruct converts it back
            ' with FromTimeToNum.
            .Cell(row_num, 1) = DalnoMex.Utilities.FromNumToTime(m_structSysCurtain.Attic_From_Time)
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time_STD"
            .Cell(row_num, 3) = UTILITIES.increase(row_num)

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time_STD")
            .Cell(row_num, 1) = DalnoMex.Utilities.FromNumToTime(m_structSysCurtain.Attic_To_Time)
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time_STD"
            .Cell(row_num, 3) = UTILITIES.increase(row_num)

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")
            ' When the stored ID is not among the listed fans, the none entry is shown.
            .Cell(row_num, 1) = If(m_listFans.ContainsKey(m_structSysCurtain.Attic_Stop_Fan_New), m_listFans(m_structSysCurtain.Attic_Stop_Fan_New), m_listFans(m_objDevicesGroupsManager.NONE_DEVICE_ID))
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD"
            .Cell(row_num, 3) = row_num

            ' The combo count is m_listFans.Count - 1. With the inclusive loop in
            ' PrepareGridForDisplay, every fan entry is listed; for example, four entries give
            ' items 0 to 3.
            UTILITIES.define_grid_cell_combo(UTILITIES.increase(row_num), m_listFans.Count - 1, "Attic_Stop_Fan", combo_rows)

        End With
    End Sub

    ''' <summary>
    ''' For a positive ID, the device number looked up for that ID is added to the ID itself.
    ''' Otherwise only the ID is added, so an ID of 0 asks GetRelayLanguageString for 0.
    ''' </summary>
    Protected Overridable Function GetAtticStopFanDeviceString() As String
        Dim Attic_Stop_Fan As UInt32 = 0

        If m_structSysCurtain.Attic_Stop_Fan_New > 0 Then
            Attic_Stop_Fan = CType(m_objDevicesGroupsManager.DeviceNumber(m_structSysCurtain.Attic_Stop_Fan_New), UInt32)
        End If
        Attic_Stop_Fan += m_structSysCurtain.Attic_Stop_Fan_New

        Return MyBase.GetRelayLanguageString(CInt(Attic_Stop_Fan))
    End Function

    ''' <summary>
    ''' Precision layout. The rows are: header, Inlet2_Day, Inlet2_Level, attic header, min temp,
    ''' Attic_To_Level, from time, to time, max temp. No combo rows are recorded here, so the combo
    ''' passes in PrepareGridForDisplay do nothing for this layout.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGrid(ByRef dg_table As DalnoMex.datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            .AddRow()
            header_rows_list.Insert(UTILITIES.increase(header_row_index), row_num)
            .Cell(row_num, 0) = Language("Sys_Param_Curtains_Header")
            .Cell(UTILITIES.increase(row_num), 1) = ""

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
            .Cell(row_num, 1) = m_structSysCurtain.Inlet2_Day
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
            .Cell(row_num, 3) = UTILITIES.increase(row_num)

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
            .Cell(row_num, 1) = m_structSysCurtain.Inlet2_Level
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
            .Cell(row_num, 3) = UTILITIES.increase(row_num)

            .AddRow()
            header_rows_list.Insert(UTILITIES.increase(header_row_index), row_num)
            ' Only this layout upper-cases the attic header text.
            .Cell(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
            .Cell(UTILITIES.increase(row_num), 1) = ""

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
            .Cell(row_num, 1) = MyBase.TempToView(m_structSysCurtain.Attic_Min_Temp, False)
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
            Decimal_rows.Insert(UTILITIES.increase(Decimal_row_index), row_num)
            .Cell(row_num, 3) = UTILITIES.increase(row_num)

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
            .Cell(row_num, 1) = m_structSysCurtain.Attic_To_Level
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
            .Cell(row_num, 3) = UTILITIES.increase(row_num)

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            .Cell(row_num, 1) = DalnoMex.Utilities.FromNumToTime(m_structSysCurtain.Attic_From_Time)
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
            .Cell(row_num, 3) = UTILITIES.increase(row_num)

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            .Cell(row_num, 1) = DalnoMex.Utilities.FromNumToTime(m_structSysCurtain.Attic_To_Time)
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
            .Cell(row_num, 3) = UTILITIES.increase(row_num)

            .AddRow()
            .Cell(row_num, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            .Cell(row_num, 1) = MyBase.TempToView(m_structSysCurtain.Attic_Max_Temp, False)
            .Cell(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
            Decimal_rows.Insert(UTILITIES.increase(Decimal_row_index), row_num)
            .Cell(row_num, 3) = UTILITIES.increase(row_num)
        End With
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' The same mode test as ConvertDataFromStructureToDataTable, so each reader matches the
        ' layout that was built.
        If m_enumVentMode = DalnoMex.VentMode.Precision Then
            UpdateTunnelCurtainsStruct(dg_table, dg_display)
        Else
            UpdateStructStandard(dg_table, dg_display)
        End If
    End Sub
    ''' <summary>
    ''' Each value is looked up by the name key held in column 2. The keys must match those written
    ''' by UpdateCurtainSetInGrid, but the row order does not matter.
    ''' </summary>
    Protected Overridable Sub UpdateTunnelCurtainsStruct(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        'update struct with table data

        With dg_table
            m_structSysCurtain.Inlet2_Day = CShort(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day"))
            m_structSysCurtain.Inlet2_Level = CByte(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level"))
            ' TempToTransmit reverses the TempToView conversion that was applied for display.
            m_structSysCurtain.Attic_Min_Temp = MyBase.TempToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp"))
            m_structSysCurtain.Attic_To_Level = CShort(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level"))
            m_structSysCurtain.Attic_From_Time = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time"))
            m_structSysCurtain.Attic_To_Time = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time"))
            m_structSysCurtain.Attic_Max_Temp = MyBase.TempToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic"))
        End With
    End Sub
    ''' <summary>
    ''' Every value here is found by name except the stop fan. That one comes from the display grid
    ''' at row 8, column 1, which is then used as a position into m_listFans.Keys, so it depends on
    ''' the row count laid out by UpdateCurtainSetInGridStandard.
    ''' </summary>
    Private Sub UpdateStructStandard(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        'update struct with table data

        With dg_table
            m_structSysCurtain.Inlet2_Calib = CByte(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib"))

            m_structSysCurtain.Attic_Min_Temp = MyBase.TempToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp_STD"))
            m_structSysCurtain.Attic_Max_Temp = MyBase.TempToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMaxTemp_STD"))

            m_structSysCurtain.Attic_From_Time = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time_STD"))
            m_structSysCurtain.Attic_To_Time = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time_STD"))

            m_structSysCurtain.Attic_Stop_Fan_New = m_listFans.Keys(dg_display.Item(8, 1))
        End With
    End Sub
    ''' <summary>
    ''' Relay string 0 is supplied first, then strings 1 to MaxDevices. MaxDevices is the exhaust
    ''' group maximum plus the tunnel group maximum. For example, 4 and 4 give 9 assignments,
    ''' covering 0 through 8.
    ''' </summary>
    Protected Overridable Sub SetAtticStopFanDeviceCombo(ByVal AtticStopFanRow As Integer, ByRef dg_display As DalnoMex.datagridDisplay)
        dg_display.ComboCellList(AtticStopFanRow, 1) = MyBase.GetRelayLanguageString(0)
        Dim i As UInt32
        Dim MaxDevices As UInt32 = CType(m_objDevicesGroupsManager.MaxDevicesInGroup("ExhaustFan", DalnoMex.TypeOfIO.OUTPUT_TYPE) + m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelFan", DalnoMex.TypeOfIO.OUTPUT_TYPE), UInt32)
        For i = 1 To MaxDevices
            dg_display.ComboCellList(AtticStopFanRow, 1) = MyBase.GetRelayLanguageString(CInt(i))
        Next
    End Sub

End Class
