' Edits a controller's curtain, attic and zone inlet settings as a single record in a two-column
' grid of labels and values. InitializeTable builds the option lists and the fan lookup and sizes
' the record. CopyData moves the record between the shared conversion buffer and the two
' structures, zone inlet part first. ConvertDataFromStructureToDataTable writes the grid rows and
' fills the header, combo and decimal row lists. PrepareGridForDisplay reads those lists, so it
' must run after that conversion, and UpdateStruct then reads the edited values back by each row's
' key name.
Imports System.Windows.Forms

Imports DalnoMex
Imports DalnoMex.Utilities

''' <summary>
''' Each grid row stores its label in column 0, its value in column 1, a key name in column 2 and
''' its row number in column 3. The UpdateStruct paths look rows up by that key name, so a key
''' written here must match the one read back character for character.
''' </summary>
Public Class Sys_VentAndCurtainLevelsTableVer5
    Inherits cPlatinumProTable

    ''' <summary>
    ''' The zone inlet part of the record. Its fields are converted ahead of the curtain fields in
    ''' CopyDataVer5.
    ''' </summary>
    Public m_structZoneInletSet As StructZoneInletSet
    Protected m_strListZoneInletOperationMode As New List(Of String)
    Protected m_strListPowerUp As New List(Of String)
    Protected m_strListTempChoice As New List(Of String)
    ''' <summary>
    ''' Declared without a type, so it is an Object and its members are reached by late binding. It
    ''' holds a Sys_CurtainsSetup only after InitializeTable has run, and the properties below rely
    ''' on that.
    ''' </summary>
    Protected m_structSysCurtain


    Protected header_rows() As Byte
    Protected header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Filled by define_grid_cell_combo while rows are written, then read in PrepareGridForDisplay
    ''' to turn those cells into combo boxes.
    ''' </summary>
    Protected combo_rows As New List(Of Object)
    ''' <summary>
    ''' Grid rows whose value cell is shown with one decimal place.
    ''' </summary>
    Protected Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Maps a device ID to its display text. The entries are added in the order none, tunnel fans,
    ''' exhaust fans, and the position of an entry among the keys is also its index in the
    ''' Attic_Stop_Fan combo.
    ''' </summary>
    Private m_listFans As New Dictionary(Of Integer, String)

    Protected m_strCurtainsTunnelStepDisplayString As String

    ''' <summary>
    ''' Sets up a table with command ID 110 that hides its column header and allows send-to.
    ''' </summary>
    Sub New()
        MyBase.New()
        m_intTableCommandID = 110
        MyBase._ShowColumnsHeader = False
        MyBase.enable_send_to = True
        m_strTableName = ""
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Each property reads or writes one field of m_structSysCurtain, so none of them can be used
    ''' before InitializeTable has created that structure.
    ''' </summary>
    Public Property StepSize() As Byte
        Get
            Return m_structSysCurtain.Step_Size
        End Get
        Set(value As Byte)
            m_structSysCurtain.Step_Size = value
        End Set
    End Property

    Public Property StageDelay() As Byte
        Get
            Return m_structSysCurtain.Stage_Delay
        End Get
        Set(value As Byte)
            m_structSysCurtain.Stage_Delay = value
        End Set
    End Property
    Public Property CurtRelayLock() As Byte
        Get
            Return m_structSysCurtain.Curt_Relay_Lock
        End Get
        Set(value As Byte)
            m_structSysCurtain.Curt_Relay_Lock = value
        End Set
    End Property
    Public Property AtticToLevel() As Byte
        Get
            Return m_structSysCurtain.Attic_To_Level
        End Get
        Set(value As Byte)
            m_structSysCurtain.Attic_To_Level = value
        End Set
    End Property
    Public Property Inlet2Level() As Byte
        Get
            Return m_structSysCurtain.Inlet2_Level
        End Get
        Set(value As Byte)
            m_structSysCurtain.Inlet2_Level = value
        End Set
    End Property
    Public Property Inlet2Day() As Int16
        Get
            Return m_structSysCurtain.Inlet2_Day
        End Get
        Set(value As Int16)
            m_structSysCurtain.Inlet2_Day = value
        End Set
    End Property

    Public Property CurtStopFan() As Int16
        Get
            Return m_structSysCurtain.Curt_Stop_Fan
        End Get
        Set(value As Int16)
            m_structSysCurtain.Curt_Stop_Fan = value
        End Set
    End Property
    Public Property AtticFromTime() As Int16
        Get
            Return m_structSysCurtain.Attic_From_Time
        End Get
        Set(value As Int16)
            m_structSysCurtain.Attic_From_Time = value
        End Set
    End Property
    Public Property AtticToTime() As Int16
        Get
            Return m_structSysCurtain.Attic_To_Time
        End Get
        Set(value As Int16)
            m_structSysCurtain.Attic_To_Time = value
        End Set
    End Property
    Public Property AtticMinTemp() As Single
        Get
            Return m_structSysCurtain.Attic_Min_Temp
        End Get
        Set(value As Single)
            m_structSysCurtain.Attic_Min_Temp = value
        End Set
    End Property
    Public Property AtticMaxTemp() As Single
        Get
            Return m_structSysCurtain.Attic_Max_Temp
        End Get
        Set(value As Single)
            m_structSysCurtain.Attic_Max_Temp = value
        End Set
    End Property
    Public Property AtticStopFanNew() As Integer
        Get
            Return m_structSysCurtain.Attic_Stop_Fan_New
        End Get
        Set(value As Integer)
            m_structSysCurtain.Attic_Stop_Fan_New = value
        End Set
    End Property
    Public Property TempChoice() As Byte
        Get
            Return m_structSysCurtain.Temp_Choice
        End Get
        Set(value As Byte)
            m_structSysCurtain.Temp_Choice = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Rebuilds the lists on every call, which keeps repeated initialization from adding duplicate
    ''' entries. It then creates an empty curtain structure and sets the record size.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_strListZoneInletOperationMode.Clear()
        m_strListPowerUp.Clear()
        m_strListTempChoice.Clear()
        ' List position equals the stored value. A stored 0 shows the first entry of each list and
        ' 1 shows the second, and the combo index is read back as that same value.
        m_strListZoneInletOperationMode.AddRange(New String() {Language("ZoneInletOperationMode_ByPressure"), Language("ZoneInletOperationMode_ByPosition")})
        m_strListPowerUp.AddRange(New String() {Language("PP_Yes_No0"), Language("PP_Yes_No1")})
        m_strListTempChoice.AddRange(New String() {Language("PP_AVG"), Language("PP_ATTIC")})

        ' Dictionary.Add throws on a repeated key, so the none ID must differ from every fan ID
        ' and no fan may appear in both groups.
        m_listFans.Clear()
        m_listFans.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, Language("PP_NONE"))
        Dim TunnelFans = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", TypeOfIO.DigitalOutput, True))
        For i As Integer = 0 To TunnelFans.Count - 1
            ' The display text is the group's display name, a space, then the device number, for
            ' example a tunnel fan numbered 3 gets the group name followed by " 3".
            m_listFans.Add(TunnelFans(i), m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.DX) & " " & m_objDevicesGroupsManager.DeviceNumber(TunnelFans(i)))
        Next

        Dim ExhaustFans = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", TypeOfIO.DigitalOutput, True))
        For i As Integer = 0 To ExhaustFans.Count - 1
            m_listFans.Add(ExhaustFans(i), m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.DX) & " " & m_objDevicesGroupsManager.DeviceNumber(ExhaustFans(i)))
        Next

        m_structSysCurtain = New Sys_CurtainsSetup
        ' The record is the curtain structure plus the zone inlet structure. Their declared fields
        ' add up to 26 and 9 bytes, and the whole table is one such record.
        m_intRecordSize = DalnoMex.Utilities.sizeof(m_structSysCurtain)

        m_intRecordSize += DalnoMex.Utilities.sizeof(m_structZoneInletSet)
        m_intTotalTableDataSize = m_intRecordSize

        m_strCurtainsTunnelStepDisplayString = "Sys_CurtainsSetup_Struct.Curtain_Step"
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        ' Five columns are kept (label, value, key name, row number and one more), and only the
        ' first two are shown.
        MyBase.m_intTableTotalColumns = 5
        MyBase.m_intNumberOFColumnsToDisplay = 2
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' The direction must be stored before conversion, because CopyZoneInletData reads
        ' m_enumDataDirection and not a parameter.
        m_enumDataDirection = data_direction
        CopyDataVer5(data_direction)
    End Sub

    Protected Sub CopyDataVer5(ByVal data_direction As DataDirection)
        ' The running buffer position is handed by reference to every converter call, so the
        ' curtain fields land right after the zone inlet fields. The order of the calls below
        ' follows the field order of Sys_CurtainsSetup and must stay in step with the controller's
        ' layout.
        Dim index As Integer = 1
        CopyZoneInletData(index)

        ElementConverterA(conv_buf, m_structSysCurtain.Attic_Min_Temp, data_direction, index)
        ElementConverterA(conv_buf, m_structSysCurtain.Attic_Max_Temp, data_direction, index)
        ElementConverterA(conv_buf, m_structSysCurtain.Attic_Stop_Fan_New, data_direction, index)
        ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Day, data_direction, index)
        ElementConverterA(conv_buf, m_structSysCurtain.Curt_Stop_Fan, data_direction, index)
        ElementConverterA(conv_buf, m_structSysCurtain.Attic_From_Time, data_direction, index)
        ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Time, data_direction, index)
        ElementConverterA(conv_buf, m_structSysCurtain.Step_Size, data_direction, index)
        ElementConverterA(conv_buf, m_structSysCurtain.Stage_Delay, data_direction, index)
        ElementConverterA(conv_buf, m_structSysCurtain.Curt_Relay_Lock, data_direction, index)
        ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Level, data_direction, index)
        ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Level, data_direction, index)
        ElementConverterA(conv_buf, m_structSysCurtain.Temp_Choice, data_direction, index)
    End Sub

    Private Sub CopyZoneInletData(ByRef index As Integer)
        ' The fields are converted in declaration order, ending with NumStepsToCalib. That field
        ' is not shown in the grid, so its loaded value is simply carried back on transmit.
        ElementConverterA(conv_buf, m_structZoneInletSet.Hysteresis, m_enumDataDirection, index)
        ElementConverterA(conv_buf, m_structZoneInletSet.IsByPosition, m_enumDataDirection, index)
        ElementConverterA(conv_buf, m_structZoneInletSet.Compensation, m_enumDataDirection, index)
        ElementConverterA(conv_buf, m_structZoneInletSet.CompensationDelay, m_enumDataDirection, index)
        ElementConverterA(conv_buf, m_structZoneInletSet.MaxCompnsationOpening, m_enumDataDirection, index)
        ElementConverterA(conv_buf, m_structZoneInletSet.NumStepsToCalib, m_enumDataDirection, index)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' The label column is read-only and left-aligned, and the value column is centred.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Dim combo_row As combo_def
        Dim i As Integer

        ' All combo cells are created first and their option lists are filled in the next loop.
        For i = 0 To combo_rows.Count - 1
            combo_row = combo_rows(i)

            dg_display.CellPresentation(combo_row.grid_row, 1) = New DataGridViewComboBoxCell

        Next

        For i = 0 To combo_rows.Count - 1
            combo_row = combo_rows(i)

            ' The loop includes nof_combo_rows itself, so that value is the highest option index.
            ' It is 1 for the two-option lists, and for fans it is m_listFans.Count - 1: with
            ' none, two tunnel fans and three exhaust fans, j runs from 0 to 5.
            For j As Integer = 0 To combo_row.nof_combo_rows
                If combo_row.name = "ZoneInletOperationMode" Then
                    dg_display.ComboCellList(combo_row.grid_row, 1) = m_strListZoneInletOperationMode(j)
                ElseIf combo_row.name = "Power_Up_Calib" Then
                    dg_display.ComboCellList(combo_row.grid_row, 1) = m_strListPowerUp(j)
                ElseIf combo_row.name = "TempChoice" Then
                    dg_display.ComboCellList(combo_row.grid_row, 1) = m_strListTempChoice(j)
                ElseIf combo_row.name = "Attic_Stop_Fan" Then
                    ' Option j is the text for the j-th key, in insertion order, so the selected
                    ' index maps back to a device ID through the same Keys lookup.
                    dg_display.ComboCellList(combo_row.grid_row, 1) = m_listFans(m_listFans.Keys(j))
                End If

            Next
        Next

        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next

        For i = 0 To Decimal_rows.Count - 1
            ' Applies the format "{0:0.0}", for example a value of 25 shows as 25.0.
            dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
        Next

        Return True

    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' The row lists are cleared first because every conversion rebuilds them and
        ' PrepareGridForDisplay reads whatever they hold.
        header_rows_list.Clear()
        combo_rows.Clear()
        Decimal_rows.Clear()
        ' UpdateStruct makes the same vent-mode test, so the key names read back always match the
        ' layout written here.
        If m_enumVentMode = DalnoMex.VentMode.Precision Then
            ConvertDataPrecision(dg_table)
        Else
            ConvertDataStandard(dg_table)
        End If
    End Sub
    Protected Overridable Sub ConvertDataPrecision(ByRef dg_table As datagridTable)

        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim Decimal_row_index As Integer = 0

        ' The counters are passed by reference, so the zone inlet rows continue right after the
        ' nine curtain rows.
        UpdateCurtainSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)

        ' Only the Control32 family gets the six zone inlet rows. Other controller types show the
        ' curtain rows alone, and UpdateTunnelCurtainsStruct reads the zone inlet keys for that
        ' same family only.
        Select Case m_enumPlatinumType
            Case ControllerType.Control32, ControllerType.Control32Wifi, ControllerType.Control32R2, ControllerType.Control32R2Wifi
                UpdateZoneInletSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
            Case Else

        End Select

        ' row_num now holds the number of rows written and becomes the table's row count.
        m_intTableTotalRows = row_num

        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Protected Overridable Sub ConvertDataStandard(ByRef dg_table As datagridTable)

        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim Decimal_row_index As Integer = 0

        UpdateCurtainSetInGridStandard(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)

        m_intTableTotalRows = row_num

        MyBase.UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Writes ten rows in a fixed order: curtain header, Inlet2_Calib, Power_Up_Calib, attic
    ''' header, min temp, max temp, from time, to time, Attic_Stop_Fan and Temp_Choice.
    ''' UpdateStructStandard reads the fan choice from display row 8, so any row inserted above the
    ''' fan row breaks that read.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGridStandard(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)

        With dg_table

            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Curtains_Header")
            .Item(increase(row_num), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib")
            .Item(row_num, 1) = m_structSysCurtain.Inlet2_Calib
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
            ' The shown text comes from the key "PP_Yes_No" joined with the stored value, for
            ' example 1 gives PP_Yes_No1. That matches entry 1 of m_strListPowerUp.
            .Item(row_num, 1) = Language("PP_Yes_No" & m_structSysCurtain.Power_Up_Calib)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
            .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "Power_Up_Calib", combo_rows)

            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Attic_Header")
            .Item(increase(row_num), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp_STD")
            .Item(row_num, 1) = TempToView(m_structSysCurtain.Attic_Min_Temp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp_STD"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMaxTemp_STD")
            .Item(row_num, 1) = TempToView(m_structSysCurtain.Attic_Max_Temp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMaxTemp_STD"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time_STD")
            .Item(row_num, 1) = FromNumToTime(m_structSysCurtain.Attic_From_Time)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time_STD"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time_STD")
            .Item(row_num, 1) = FromNumToTime(m_structSysCurtain.Attic_To_Time)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time_STD"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")
            ' When the stored ID is not among the listed fans, the none entry is shown.
            .Item(row_num, 1) = If(m_listFans.ContainsKey(m_structSysCurtain.Attic_Stop_Fan_New), m_listFans(m_structSysCurtain.Attic_Stop_Fan_New), m_listFans(m_objDevicesGroupsManager.NONE_DEVICE_ID))
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD"
            .Item(row_num, 3) = row_num
            ' The upper option index passed here is the last index of the fan list, and
            ' PrepareGridForDisplay uses it as the inclusive loop bound.
            define_grid_cell_combo(increase(row_num), m_listFans.Count - 1, "Attic_Stop_Fan", combo_rows)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Temp_Choice")
            ' The stored value is used directly as the list index, so 0 shows the PP_AVG text and
            ' 1 the PP_ATTIC text. Any value above 1 throws, because the list holds only two
            ' entries.
            .Item(row_num, 1) = m_strListTempChoice(m_structSysCurtain.Temp_Choice)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Temp_Choice"
            .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "TempChoice", combo_rows)

        End With

    End Sub

    ''' <summary>
    ''' For an ID of zero or below the text is relay 0. For a positive ID, the relay number is the
    ''' device number.
    ''' </summary>
    Protected Overridable Function GetAtticStopFanDeviceString() As String
        Dim bit_num As UInteger = 0
        If (m_structSysCurtain.Attic_Stop_Fan_New > 0) Then
            bit_num = m_objDevicesGroupsManager.DeviceNumber(m_structSysCurtain.Attic_Stop_Fan_New)
        End If
        Return GetRelayLanguageString(bit_num)
    End Function

    ''' <summary>
    ''' Writes nine rows for precision mode: curtain header, Inlet2_Day, Inlet2_Level, attic header,
    ''' min temp, Attic_To_Level, from time, to time and max temp. Their key names differ from the
    ''' standard layout's _STD keys.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)

        With dg_table

            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            ' Memory versions 0 to 21 show the older header text, and any later version shows the
            ' _New header.
            Select Case m_intMemoryVersion
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21
                    .Item(row_num, 0) = Language("Sys_Param_Curtains_Header")
                    ' when head change only here
                Case Else
                    .Item(row_num, 0) = Language("Sys_Param_Curtains_Header_New")

            End Select
            .Item(increase(row_num), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
            .Item(row_num, 1) = m_structSysCurtain.Inlet2_Day
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
            .Item(row_num, 1) = m_structSysCurtain.Inlet2_Level
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
            .Item(increase(row_num), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
            .Item(row_num, 1) = TempToView(m_structSysCurtain.Attic_Min_Temp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
            .Item(row_num, 1) = m_structSysCurtain.Attic_To_Level
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            .Item(row_num, 1) = FromNumToTime(m_structSysCurtain.Attic_From_Time)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            .Item(row_num, 1) = FromNumToTime(m_structSysCurtain.Attic_To_Time)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
            .Item(row_num, 3) = increase(row_num)


            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            .Item(row_num, 1) = TempToView(m_structSysCurtain.Attic_Max_Temp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)
        End With
    End Sub

    ''' <summary>
    ''' Writes six rows: a header, the operation mode combo, compensation, compensation delay,
    ''' maximum compensation opening and hysteresis. The maxCompnsationOpening key starts with a
    ''' lower-case m, and UpdateTunnelCurtainsStruct reads it back with that same spelling.
    ''' </summary>
    Protected Overridable Sub UpdateZoneInletSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)

        ' The stored byte is cast to the enum and then used as an index into the mode list. A
        ' value of 0 shows the by-pressure text and 1 the by-position text.
        Dim ZoneInletOperationModeRow As ZoneInletOperationMode = m_structZoneInletSet.IsByPosition

        With dg_table

            dg_table.AddRow()

            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("ZoneInlet").ToString.ToUpper
            .Item(increase(row_num), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("m_structZoneInletSet.IsByPosition")
            .Item(row_num, 1) = m_strListZoneInletOperationMode(ZoneInletOperationModeRow)
            .Item(row_num, 2) = "m_structZoneInletSet.IsByPosition"
            .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "ZoneInletOperationMode", combo_rows)


            dg_table.AddRow()
            .Item(row_num, 0) = Language("m_structZoneInletSet.Compensation")
            .Item(row_num, 1) = m_structZoneInletSet.Compensation
            .Item(row_num, 2) = "m_structZoneInletSet.Compensation"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("m_structZoneInletSet.CompensationDelay")
            .Item(row_num, 1) = m_structZoneInletSet.CompensationDelay
            .Item(row_num, 2) = "m_structZoneInletSet.CompensationDelay"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("m_structZoneInletSet.maxCompnsationOpening")
            .Item(row_num, 1) = m_structZoneInletSet.MaxCompnsationOpening
            .Item(row_num, 2) = "m_structZoneInletSet.maxCompnsationOpening"
            .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("m_structZoneInletSet.Hysteresis")
            ' Hysteresis is shown through DiffToView, converted back with DiffToTransmit on save,
            ' and shown with one decimal.
            .Item(row_num, 1) = DiffToView(m_structZoneInletSet.Hysteresis)
            .Item(row_num, 2) = "m_structZoneInletSet.Hysteresis"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = increase(row_num)

        End With
    End Sub

    ''' <summary>
    ''' Writes the edited grid back into the structures. Only fields that have a grid row in the
    ''' current layout change, and all other fields keep the values last copied from the buffer.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If m_enumVentMode = DalnoMex.VentMode.Precision Then
            UpdateTunnelCurtainsStruct(dg_table, dg_display)
        Else
            UpdateStructStandard(dg_table, dg_display)
        End If

    End Sub

    ''' <summary>
    ''' Step_Size, Stage_Delay, Curt_Relay_Lock, Curt_Stop_Fan, Attic_Stop_Fan_New and Temp_Choice
    ''' are not read here, so they keep their loaded values.
    ''' </summary>
    Protected Overridable Sub UpdateTunnelCurtainsStruct(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        m_structSysCurtain.Inlet2_Day = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day"))
        m_structSysCurtain.Inlet2_Level = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level"))
        m_structSysCurtain.Attic_Min_Temp = Me.TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp"))
        m_structSysCurtain.Attic_To_Level = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level"))

        ' Times go back through FromTimeToNum, the reverse of the FromNumToTime used when the rows
        ' were written.
        m_structSysCurtain.Attic_From_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time"))
        m_structSysCurtain.Attic_To_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time"))

        m_structSysCurtain.Attic_Max_Temp = Me.TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic"))

        Select Case m_enumPlatinumType
            Case ControllerType.Control32, ControllerType.Control32Wifi, ControllerType.Control32R2, ControllerType.Control32R2Wifi
                m_structZoneInletSet.Compensation = GetValueFromGridByName(dg_table, "m_structZoneInletSet.Compensation")
                m_structZoneInletSet.CompensationDelay = GetValueFromGridByName(dg_table, "m_structZoneInletSet.CompensationDelay")
                m_structZoneInletSet.Hysteresis = DiffToTransmit(GetValueFromGridByName(dg_table, "m_structZoneInletSet.Hysteresis"))
                m_structZoneInletSet.MaxCompnsationOpening = GetValueFromGridByName(dg_table, "m_structZoneInletSet.maxCompnsationOpening")
                ' The mode is read from the display grid and not the data table, because the table
                ' holds the shown text. The display value is taken as the option index, 0 for by
                ' pressure and 1 for by position.
                m_structZoneInletSet.IsByPosition = dg_display.Item(GetRowNumFromGridByName(dg_table, "m_structZoneInletSet.IsByPosition"), 1)
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Reads back the standard layout's _STD keys.
    ''' </summary>
    Private Sub UpdateStructStandard(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        m_structSysCurtain.Inlet2_Calib = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib"))
        m_structSysCurtain.Attic_Min_Temp = Me.TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp_STD"))
        m_structSysCurtain.Attic_Max_Temp = Me.TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMaxTemp_STD"))

        m_structSysCurtain.Attic_From_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time_STD"))
        m_structSysCurtain.Attic_To_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time_STD"))

        ' Display row 8 is the fan combo in the standard layout. Its selected index picks the key
        ' at that position in m_listFans, so index 0 stores the none ID.
        m_structSysCurtain.Attic_Stop_Fan_New = m_listFans.Keys(dg_display.Item(8, 1))
        ' The Temp_Choice row is found by its key name, and the selected index, 0 or 1, is stored
        ' as the byte.
        m_structSysCurtain.Temp_Choice = CByte(dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Temp_Choice"), 1))

    End Sub

    ''' <summary>
    ''' Fills a combo with relay texts. Option 0 is the text for relay 0, followed by one option for
    ''' every possible exhaust fan and tunnel fan position.
    ''' </summary>
    Protected Overridable Sub SetAtticStopFanDeviceCombo(ByVal AtticStopFanRow As Integer, ByRef dg_display As datagridDisplay)

        dg_display.ComboCellList(AtticStopFanRow, 1) = GetRelayLanguageString(0)
        ' The upper bound is the exhaust maximum plus the tunnel maximum. For example, 4 and 6
        ' give options 1 to 10 after option 0, eleven in all.
        For i As UInteger = 1 To CShort(m_objDevicesGroupsManager.MaxDevicesInGroup("ExhaustFan", TypeOfIO.DigitalOutput) + m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelFan", TypeOfIO.DigitalOutput))
            dg_display.ComboCellList(AtticStopFanRow, 1) = GetRelayLanguageString(i)
        Next

    End Sub

    ''' <summary>
    ''' Field order matches the order of the conversion calls in CopyZoneInletData.
    ''' </summary>
    Public Structure StructZoneInletSet
        Public Hysteresis As Single '4 bytes
        Public IsByPosition As Byte
        Public Compensation As Byte
        Public CompensationDelay As Byte
        Public MaxCompnsationOpening As Byte
        Public NumStepsToCalib As Byte
    End Structure

    ''' <summary>
    ''' Field order matches the order of the conversion calls in CopyDataVer5: the four-byte fields
    ''' first, then the Int16 fields, then the bytes.
    ''' </summary>
    Public Structure Sys_CurtainsSetup
        Public Attic_Min_Temp As Single
        Public Attic_Max_Temp As Single
        Public Attic_Stop_Fan_New As Integer
        Public Inlet2_Day As Int16
        Public Curt_Stop_Fan As Int16
        Public Attic_From_Time As Int16
        Public Attic_To_Time As Int16
        Public Step_Size As Byte
        Public Stage_Delay As Byte
        Public Curt_Relay_Lock As Byte
        Public Attic_To_Level As Byte
        Public Inlet2_Level As Byte
        Public Temp_Choice As Byte

    End Structure


End Class
