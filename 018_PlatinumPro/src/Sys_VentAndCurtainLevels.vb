' Exchanges one table (command ID 110) with a controller: a record of zone inlet settings followed
' by curtain and attic settings. The record can also be shown and edited as a two-column grid.
' InitializeTable must run first. It fills the combo lists and the fan list, picks the curtain
' structure class for Table_Version, and sizes the record. CopyData moves the record between
' conv_buf and the structures in the field order of that version.
' ConvertDataFromStructureToDataTable builds grid rows and records which rows are headers, combos
' and one-decimal values, and PrepareGridForDisplay then formats those rows. UpdateStruct reads
' edited values back by row name, branching on the same vent mode, memory version, table version
' and controller type, so the names it looks up exist.
Imports System.Windows.Forms
Imports DalnoMex

Public Class Sys_VentAndCurtainLevels
    Inherits cPlatinumProTable


    ''' <summary>
    ''' Zone inlet settings, serialized by CopyZoneInletData in this declaration order at the start
    ''' of the record for every table version; its size is added to the record size in
    ''' InitializeTable.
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

    Protected m_strListZoneInletOperationMode As New List(Of String)
    Protected m_strListPowerUp As New List(Of String)

    ''' <summary>
    ''' Declared without a type, so it is an Object that InitializeTable sets to the curtain setup
    ''' class for the table version; every field access on it is late-bound and resolved at run time
    ''' against that class.
    ''' </summary>
    Protected m_structSysCurtain
    Protected header_rows() As Byte
    ''' <summary>
    ''' Grid row numbers to be drawn as section headers, filled during grid conversion and applied
    ''' in PrepareGridForDisplay.
    ''' </summary>
    Protected header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' combo_def entries registered through define_grid_cell_combo; PrepareGridForDisplay reads
    ''' their grid_row, name and nof_combo_rows to build the combo cells.
    ''' </summary>
    Protected combo_rows As New List(Of Object)
    ''' <summary>
    ''' Grid row numbers whose value cell is formatted with one decimal place, which the temperature
    ''' rows use.
    ''' </summary>
    Protected Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Maps a fan device ID to its display label. The entry at each position of Keys is also the
    ''' combo position, so the none entry is position 0, followed by the tunnel fans and then the
    ''' exhaust fans.
    ''' </summary>
    Private m_listFans As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Used both as the language key for the curtain step label and as the row lookup name in
    ''' column 2, so the converter and UpdateTunnelCurtainsStruct stay in step.
    ''' </summary>
    Protected m_strCurtainsTunnelStepDisplayString As String

    Public Sub New()
        m_intTableCommandID = 110
        _ShowColumnsHeader = False
        enable_send_to = True
        m_strTableName = ""
    End Sub
    'FOR BACKWARD COMPATIBILITY
    Public Property StepSize As Byte
        Get
            ' Late-bound read: this works only after InitializeTable has created the structure,
            ' and only if the class chosen for the table version has a field of this name.
            Return m_structSysCurtain.Step_Size
        End Get
        Set(value As Byte)
            m_structSysCurtain.Step_Size = value
        End Set
    End Property
    Public Property CurtainStep As Byte
        Get
            Return m_structSysCurtain.Curtain_Step
        End Get
        Set(value As Byte)
            m_structSysCurtain.Curtain_Step = value
        End Set
    End Property
    Public Property StageDelay As Byte
        Get
            Return m_structSysCurtain.Stage_Delay
        End Get
        Set(value As Byte)
            m_structSysCurtain.Stage_Delay = value
        End Set
    End Property
    Public Property CurtRelayLock As Byte
        Get
            Return m_structSysCurtain.Curt_Relay_Lock
        End Get
        Set(value As Byte)
            m_structSysCurtain.Curt_Relay_Lock = value
        End Set
    End Property
    Public Property AtticToLevel As Byte
        Get
            Return m_structSysCurtain.Attic_To_Level
        End Get
        Set(value As Byte)
            m_structSysCurtain.Attic_To_Level = value
        End Set
    End Property
    Public Property Inlet2Level As Byte
        Get
            Return m_structSysCurtain.Inlet2_Level
        End Get
        Set(value As Byte)
            m_structSysCurtain.Inlet2_Level = value
        End Set
    End Property
    Public Property Inlet2Calib As Byte
        Get
            Return m_structSysCurtain.Inlet2_Calib
        End Get
        Set(value As Byte)
            m_structSysCurtain.Inlet2_Calib = value
        End Set
    End Property
    Public Property AtticStopFan As Byte
        Get
            Return m_structSysCurtain.Attic_Stop_Fan
        End Get
        Set(value As Byte)
            m_structSysCurtain.Attic_Stop_Fan = value
        End Set
    End Property
    Public Property PowerUpCalib As Byte
        Get
            Return m_structSysCurtain.Power_Up_Calib
        End Get
        Set(value As Byte)
            m_structSysCurtain.Power_Up_Calib = value
        End Set
    End Property
    Public Property Inlet2Day As Short
        Get
            Return m_structSysCurtain.Inlet2_Day
        End Get
        Set(value As Short)
            m_structSysCurtain.Inlet2_Day = value
        End Set
    End Property
    Public Property TRCurtStopFan As Short
        Get
            Return m_structSysCurtain.TR_Curt_Stop_Fan
        End Get
        Set(value As Short)
            m_structSysCurtain.TR_Curt_Stop_Fan = value
        End Set
    End Property
    Public Property CurtStopFan As Short
        Get
            Return m_structSysCurtain.Curt_Stop_Fan
        End Get
        Set(value As Short)
            m_structSysCurtain.Curt_Stop_Fan = value
        End Set
    End Property
    Public Property AtticFromTime As Short
        Get
            Return m_structSysCurtain.Attic_From_Time
        End Get
        Set(value As Short)
            m_structSysCurtain.Attic_From_Time = value
        End Set
    End Property
    Public Property AtticToTime As Short
        Get
            Return m_structSysCurtain.Attic_To_Time
        End Get
        Set(value As Short)
            m_structSysCurtain.Attic_To_Time = value
        End Set
    End Property
    Public Property AtticMinTemp As Single
        Get
            Return m_structSysCurtain.Attic_Min_Temp
        End Get
        Set(value As Single)
            m_structSysCurtain.Attic_Min_Temp = value
        End Set
    End Property
    Public Property AtticMaxTemp As Single
        Get
            Return m_structSysCurtain.Attic_Max_Temp
        End Get
        Set(value As Single)
            m_structSysCurtain.Attic_Max_Temp = value
        End Set
    End Property
    Public Property MaxTempForAttic As Single
        Get
            Return m_structSysCurtain.Max_Temp_For_Attic
        End Get
        Set(value As Single)
            m_structSysCurtain.Max_Temp_For_Attic = value
        End Set
    End Property
    ''' <summary>
    ''' Attic_Stop_Fan_New is the stop fan field serialized by table versions 2 and 3 and edited in
    ''' the standard layout, while the byte AtticStopFan is serialized only by version 1.
    ''' </summary>
    Public Property AtticStopFanNew As Integer
        Get
            Return m_structSysCurtain.Attic_Stop_Fan_New
        End Get
        Set(value As Integer)
            m_structSysCurtain.Attic_Stop_Fan_New = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds everything that depends on language, device groups or table version, so it must run
    ''' before CopyData, the grid conversion or any of the properties above.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Clearing first lets a repeated initialization refill the lists without doubling the
        ' combo entries.
        m_strListZoneInletOperationMode.Clear()
        m_strListPowerUp.Clear()

        m_strListZoneInletOperationMode.AddRange({Language.Item("ZoneInletOperationMode_ByPressure"), Language.Item("ZoneInletOperationMode_ByPosition")})
        m_strListPowerUp.AddRange({Language.Item("PP_Yes_No0"), Language.Item("PP_Yes_No1")})
        m_listFans.Clear()
        ' Dictionary.Add throws when a key is already present, so a device ID that equals
        ' NONE_DEVICE_ID or appears in both fan groups stops initialization here.
        m_listFans.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, Language.Item("PP_NONE"))

        ' The label joins the group display name and the device number, e.g. a tunnel fan with
        ' device number 3 is listed as that group name followed by " 3".
        Dim Tunnel_Fan_list As List(Of Integer) = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", TypeOfIO.Output, True))
        For i As Integer = 0 To Tunnel_Fan_list.Count - 1
            m_listFans.Add(Tunnel_Fan_list(i), m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.DO_VELVONO) & " " & m_objDevicesGroupsManager.DeviceNumber(Tunnel_Fan_list(i)))
        Next
        Dim Exhaust_Fan_list As List(Of Integer) = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", TypeOfIO.Output, True))
        For i As Integer = 0 To Exhaust_Fan_list.Count - 1
            m_listFans.Add(Exhaust_Fan_list(i), m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.DO_VELVONO) & " " & m_objDevicesGroupsManager.DeviceNumber(Exhaust_Fan_list(i)))
        Next

        ' Table versions 1 and 65 share the version 1 layout; CopyData and the grid code branch on
        ' the same values.
        Select Case Table_Version
            Case 1, 65
                m_structSysCurtain = New Sys_CurtainsSetup_ver1
            Case 2
                m_structSysCurtain = New Sys_CurtainsSetup_ver2
            Case 3
                m_structSysCurtain = New Sys_CurtainsSetup_ver3
        End Select

        ' The record is the curtain structure followed by the zone inlet structure, and the whole
        ' table is one such record.
        m_intRecordSize = Utilities.sizeof(m_structSysCurtain)
        m_intRecordSize += Utilities.sizeof(m_structZoneInletSet)
        m_intTotalTableDataSize = m_intRecordSize

        m_strCurtainsTunnelStepDisplayString = "Sys_CurtainsSetup_Struct.Curtain_Step"

    End Sub

    ''' <summary>
    ''' Columns 0 and 1 hold the label and the value that are displayed; the converters also write
    ''' the row lookup name into column 2 and the row number into column 3.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2

    End Sub
    ''' <summary>
    ''' Stores the direction before dispatching, because CopyZoneInletData reads m_enumDataDirection
    ''' rather than taking the direction as an argument.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)
        m_enumDataDirection = data_direction

        Select Case Table_Version
            Case 1, 65
                CopyDataVer1(data_direction)
            Case 2
                CopyDataVer2(data_direction)
            Case 3
                CopyDataVer3(data_direction)
        End Select
    End Sub
    ''' <summary>
    ''' Serializes the version 1 layout. The index starts at 1 and is passed by reference through
    ''' CopyZoneInletData, so the curtain fields continue where the zone inlet fields end.
    ''' Reordering these calls changes the byte layout.
    ''' </summary>
    Protected Sub CopyDataVer1(data_direction As DataDirection)
        Dim i As Integer
        i = 1
        CopyZoneInletData(i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Step_Size, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Curtain_Step, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Stage_Delay, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Curt_Relay_Lock, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Level, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Level, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Calib, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Stop_Fan, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Power_Up_Calib, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Day, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.TR_Curt_Stop_Fan, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Curt_Stop_Fan, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_From_Time, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Time, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Min_Temp, data_direction, i)
        ' Version 1 carries Max_Temp_For_Attic and the byte Attic_Stop_Fan, and has no
        ' Attic_Max_Temp or Attic_Stop_Fan_New.
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Max_Temp_For_Attic, data_direction, i)
    End Sub
    ''' <summary>
    ''' Version 2 layout: the attic temperatures and the Integer stop fan ID come first, then the
    ''' day, fan and time fields, then the curtain step and calibration bytes.
    ''' </summary>
    Protected Sub CopyDataVer2(data_direction As DataDirection)
        Dim i As Integer
        i = 1
        CopyZoneInletData(i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Min_Temp, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Max_Temp, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Stop_Fan_New, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Day, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.TR_Curt_Stop_Fan, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Curt_Stop_Fan, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_From_Time, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Time, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Step_Size, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Curtain_Step, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Stage_Delay, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Curt_Relay_Lock, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Level, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Level, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Calib, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Power_Up_Calib, data_direction, i)
    End Sub
    ''' <summary>
    ''' Version 3 matches version 2 without Curtain_Step, Inlet2_Calib and Power_Up_Calib, so those
    ''' fields are left untouched by a copy in either direction.
    ''' </summary>
    Protected Sub CopyDataVer3(data_direction As DataDirection)
        Dim i As Integer
        i = 1
        CopyZoneInletData(i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Min_Temp, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Max_Temp, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Stop_Fan_New, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Day, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.TR_Curt_Stop_Fan, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Curt_Stop_Fan, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_From_Time, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Time, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Step_Size, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Stage_Delay, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Curt_Relay_Lock, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Level, data_direction, i)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Level, data_direction, i)
    End Sub
    ''' <summary>
    ''' Shared prefix of every layout. It advances the caller's index by reference and uses the
    ''' direction stored by CopyData.
    ''' </summary>
    Private Sub CopyZoneInletData(ByRef index As Integer)
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.Hysteresis, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.IsByPosition, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.Compensation, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.CompensationDelay, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.MaxCompnsationOpening, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.NumStepsToCalib, m_enumDataDirection, index)
    End Sub

    ''' <summary>
    ''' Applies the grid metadata gathered by the last conversion, so it must follow
    ''' ConvertDataFromStructureToDataTable. Column 0 holds labels and is read-only, and column 1
    ''' holds the values.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        Dim combo_row_data As combo_def
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Every registered combo row first gets a combo cell, and the second loop then fills its
        ' item list.
        For i = 0 To combo_rows.Count - 1
            combo_row_data = combo_rows(i)
            dg_display.CellPresentation(combo_row_data.grid_row, 1) = New DataGridViewComboBoxCell
        Next

        For i = 0 To combo_rows.Count - 1
            Dim j As Integer
            combo_row_data = combo_rows(i)
            ' The upper bound is inclusive, so nof_combo_rows acts as the last index: a value of 1
            ' gives entries 0 and 1, which is both items of m_strListPowerUp.
            For j = 0 To combo_row_data.nof_combo_rows
                If combo_row_data.name = "ZoneInletOperationMode" Then
                    dg_display.ComboCellList(combo_row_data.grid_row, 1) = m_strListZoneInletOperationMode(j)
                ElseIf combo_row_data.name = "Power_Up_Calib" Then
                    dg_display.ComboCellList(combo_row_data.grid_row, 1) = m_strListPowerUp(j)
                ElseIf combo_row_data.name = "Attic_Stop_Fan" Then
                    ' Items are added in the order of m_listFans.Keys, so the position chosen in
                    ' the combo identifies the key that UpdateStructStandard reads back.
                    dg_display.ComboCellList(combo_row_data.grid_row, 1) = m_listFans(m_listFans.Keys.ElementAtOrDefault(j))
                End If
            Next
        Next
        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next

        For i = 0 To Decimal_rows.Count - 1
            ' With this format 21.5 shows as "21.5" and 21 shows as "21.0".
            dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
        Next
        Return True
    End Function

    ''' <summary>
    ''' The precision vent mode uses the precision layout and every other mode uses the standard
    ''' layout. UpdateStruct makes the same split, so the row names it looks up exist.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' The lists are rebuilt on every conversion so that rows from an earlier layout, such as a
        ' different vent mode, are not formatted again.
        header_rows_list.Clear()
        combo_rows.Clear()
        Decimal_rows.Clear()
        If m_enumVentMode = VentMode.Precision Then
            ConvertDataPrecision(dg_table)
        Else
            ConvertDataStandard(dg_table)
        End If
    End Sub
    ''' <summary>
    ''' Builds the precision layout and then records how many rows were added.
    ''' </summary>
    Protected Overridable Sub ConvertDataPrecision(ByRef dg_table As datagridTable)
        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim decimal_row_index As Integer = 0

        UpdateCurtainSetInGrid(dg_table, row_num, combo_row_index, header_row_index, decimal_row_index)

        ' row_num now equals the number of rows added, e.g. 13 for memory versions 1 to 10 on a
        ' controller that shows the tunnel stop fan row.
        m_intTableTotalRows = row_num
        UpdateHelpArray(dg_table)
    End Sub
    ''' <summary>
    ''' Builds the standard layout; the row total is 9, or 6 for table version 3.
    ''' </summary>
    Protected Overridable Sub ConvertDataStandard(ByRef dg_table As datagridTable)
        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim decimal_row_index As Integer = 0

        UpdateCurtainSetInGridStandard(dg_table, row_num, combo_row_index, header_row_index, decimal_row_index)

        m_intTableTotalRows = row_num
        UpdateHelpArray(dg_table)
    End Sub


    ''' <summary>
    ''' Standard layout rows: 0 curtains header, 1 Inlet2_Calib, 2 Power_Up_Calib, 3 attic header, 4
    ''' min temp, 5 max temp, 6 from time, 7 to time, 8 stop fan. Table version 3, whose structure
    ''' holds no Inlet2_Calib or Power_Up_Calib, has no curtain rows and starts at the attic header.
    ''' UpdateStructStandard finds the stop fan row by its name.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGridStandard(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, _
                                 ByRef Decimal_row_index As Integer)

        With dg_table
            'Standard
            If Table_Version <> 3 Then
                dg_table.AddRow()
                ' The header position is recorded before row_num moves on, and the empty value
                ' cell keeps the header row free of data.
                header_rows_list.Insert(header_row_index.increase(), row_num)
                .Item(row_num, 0) = Language.Item("Sys_Param_Curtains_Header")
                .Item(row_num.increase(), 1) = ""


                dg_table.AddRow()
                .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Inlet2_Calib")
                ' Each data row keeps its lookup name in column 2 and its own row number in column
                ' 3, which is how UpdateStruct finds it again.
                .Item(row_num, 1) = m_structSysCurtain.Inlet2_Calib
                .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
                .Item(row_num, 3) = row_num.increase()


                dg_table.AddRow()
                .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Power_Up_Calib")
                ' The stored value picks the language key, so 0 shows "PP_Yes_No0" and 1 shows
                ' "PP_Yes_No1", matching combo positions 0 and 1.
                .Item(row_num, 1) = Language.Item("PP_Yes_No" & m_structSysCurtain.Power_Up_Calib)
                .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
                .Item(row_num, 3) = row_num
                ' Registers a combo on this row with a last index of 1, giving the two yes or no
                ' entries.
                utilities.define_grid_cell_combo(row_num.increase(), 1, "Power_Up_Calib", combo_rows, Nothing, Nothing)
            End If

            dg_table.AddRow()
            header_rows_list.Insert(header_row_index.increase(), row_num)
            .Item(row_num, 0) = Language.Item("Sys_Param_Attic_Header")
            .Item(row_num.increase(), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.AtticMinTemp_STD")
            ' Temperatures are converted for display here and converted back with TempToTransmit
            ' in UpdateStructStandard.
            .Item(row_num, 1) = TempToView(m_structSysCurtain.Attic_Min_Temp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp_STD"
            Decimal_rows.Insert(Decimal_row_index.increase(), row_num)
            .Item(row_num, 3) = row_num.increase()


            dg_table.AddRow()
            .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.AtticMaxTemp_STD")
            .Item(row_num, 1) = TempToView(m_structSysCurtain.Attic_Max_Temp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMaxTemp_STD"
            Decimal_rows.Insert(Decimal_row_index.increase(), row_num)
            .Item(row_num, 3) = row_num.increase()

            dg_table.AddRow()
            .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_From_Time_STD")
            ' Times are stored as numbers and shown through FromNumToTime; FromTimeToNum reverses
            ' this when saving.
            .Item(row_num, 1) = FromNumToTime(m_structSysCurtain.Attic_From_Time)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time_STD"
            .Item(row_num, 3) = row_num.increase()


            dg_table.AddRow()
            .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_To_Time_STD")
            .Item(row_num, 1) = FromNumToTime(m_structSysCurtain.Attic_To_Time)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time_STD"
            .Item(row_num, 3) = row_num.increase()


            dg_table.AddRow()
            .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")
            ' When the stored ID is not among the listed fans, the none entry is shown.
            .Item(row_num, 1) = If(m_listFans.ContainsKey(m_structSysCurtain.Attic_Stop_Fan_New), m_listFans.Item(m_structSysCurtain.Attic_Stop_Fan_New), m_listFans.Item(m_objDevicesGroupsManager.NONE_DEVICE_ID))
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD"
            .Item(row_num, 3) = row_num
            ' Count - 1 is the last combo index, so every entry of m_listFans, including none,
            ' becomes a choice.
            utilities.define_grid_cell_combo(row_num.increase(), m_listFans.Count() - 1, "Attic_Stop_Fan", combo_rows, Nothing, Nothing)

        End With
    End Sub

    ''' <summary>
    ''' Converts the byte Attic_Stop_Fan into a relay label. A positive ID is mapped to its device
    ''' number, and 0 stays 0, which is the same value used for the first entry in
    ''' SetAtticStopFanDeviceCombo.
    ''' </summary>
    Protected Overridable Function GetAtticStopFanDeviceString() As String
        Dim device_number As UInteger = 0
        If m_structSysCurtain.Attic_Stop_Fan > 0 Then
            device_number = m_objDevicesGroupsManager.DeviceNumber(m_structSysCurtain.Attic_Stop_Fan)
        Else
            device_number += m_structSysCurtain.Attic_Stop_Fan
        End If
        Return GetRelayLanguageString(device_number)
    End Function

    ''' <summary>
    ''' Precision layout, in two forms. Memory versions 1 to 10 show curtain step, calibration and
    ''' power-up rows and use Max_Temp_For_Attic, while later versions show fewer curtain rows and
    ''' use Attic_Max_Temp. UpdateTunnelCurtainsStruct follows the same split.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, _
                                                   ByRef Decimal_row_index As Integer)

        Select Case m_intMemoryVersion
            Case 1 To 10
                With dg_table
                    dg_table.AddRow()
                    header_rows_list.Insert(header_row_index.increase(), row_num)
                    .Item(row_num, 0) = Language.Item("Sys_Param_Curtains_Header")
                    .Item(row_num.increase(), 1) = ""


                    dg_table.AddRow()
                    ' The label and the lookup name both come from
                    ' m_strCurtainsTunnelStepDisplayString.
                    .Item(row_num, 0) = Language.Item(m_strCurtainsTunnelStepDisplayString)
                    .Item(row_num, 1) = m_structSysCurtain.Curtain_Step
                    .Item(row_num, 2) = m_strCurtainsTunnelStepDisplayString
                    .Item(row_num, 3) = row_num.increase()

                    ' The tunnel stop fan row is left out for the 1107 and 1115 controllers, and
                    ' UpdateTunnelCurtainsStruct skips reading it under the same condition, which
                    ' leaves 12 rows instead of 13.
                    If m_enumPlatinumType <> ControllerType.PLTN_1107 And _
                       m_enumPlatinumType <> ControllerType.PLTN_1115 Then
                        dg_table.AddRow()
                        .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
                        .Item(row_num, 1) = m_structSysCurtain.TR_Curt_Stop_Fan
                        .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
                        .Item(row_num, 3) = row_num.increase()
                    End If

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Inlet2_Day")
                    .Item(row_num, 1) = m_structSysCurtain.Inlet2_Day
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
                    .Item(row_num, 3) = row_num.increase()

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Inlet2_Level")
                    .Item(row_num, 1) = m_structSysCurtain.Inlet2_Level
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
                    .Item(row_num, 3) = row_num.increase()

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Inlet2_Calib")
                    .Item(row_num, 1) = m_structSysCurtain.Inlet2_Calib
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
                    .Item(row_num, 3) = row_num.increase()

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Power_Up_Calib")
                    .Item(row_num, 1) = Language.Item("PP_Yes_No" & m_structSysCurtain.Power_Up_Calib)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
                    .Item(row_num, 3) = row_num
                    utilities.define_grid_cell_combo(row_num.increase(), 1, "Power_Up_Calib", combo_rows, Nothing, Nothing)

                    dg_table.AddRow()
                    header_rows_list.Insert(header_row_index.increase(), row_num)
                    ' The attic header is shown in upper case in the precision layout, but in its
                    ' normal case in the standard layout.
                    .Item(row_num, 0) = Language.Item("Sys_Param_Attic_Header").ToString().ToUpper()
                    .Item(row_num.increase(), 1) = ""

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.AtticMinTemp")
                    .Item(row_num, 1) = TempToView(m_structSysCurtain.Attic_Min_Temp, False)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
                    Decimal_rows.Insert(Decimal_row_index.increase(), row_num)
                    .Item(row_num, 3) = row_num.increase()


                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_To_Level")
                    .Item(row_num, 1) = m_structSysCurtain.Attic_To_Level
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
                    .Item(row_num, 3) = row_num.increase()


                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_From_Time")
                    .Item(row_num, 1) = FromNumToTime(m_structSysCurtain.Attic_From_Time)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
                    .Item(row_num, 3) = row_num.increase()


                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_To_Time")
                    .Item(row_num, 1) = FromNumToTime(m_structSysCurtain.Attic_To_Time)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
                    .Item(row_num, 3) = row_num.increase()


                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.MaxTempForAttic")
                    .Item(row_num, 1) = TempToView(m_structSysCurtain.Max_Temp_For_Attic, False)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
                    Decimal_rows.Insert(Decimal_row_index.increase(), row_num)
                    .Item(row_num, 3) = row_num.increase()
                End With

            ' Memory versions above 10 use 10 rows: two headers and eight values, with no curtain
            ' step, calibration or power-up rows.
            Case Else

                With dg_table
                    dg_table.AddRow()
                    header_rows_list.Insert(header_row_index.increase(), row_num)
                    .Item(row_num, 0) = Language.Item("Sys_Param_Curtains_Header")
                    .Item(row_num.increase(), 1) = ""

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
                    .Item(row_num, 1) = m_structSysCurtain.TR_Curt_Stop_Fan
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
                    .Item(row_num, 3) = row_num.increase()


                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Inlet2_Day")
                    .Item(row_num, 1) = m_structSysCurtain.Inlet2_Day
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
                    .Item(row_num, 3) = row_num.increase()

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Inlet2_Level")
                    .Item(row_num, 1) = m_structSysCurtain.Inlet2_Level
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
                    .Item(row_num, 3) = row_num.increase()

                    dg_table.AddRow()
                    header_rows_list.Insert(header_row_index.increase(), row_num)
                    .Item(row_num, 0) = Language.Item("Sys_Param_Attic_Header").ToString().ToUpper()
                    .Item(row_num.increase(), 1) = ""

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.AtticMinTemp")
                    .Item(row_num, 1) = TempToView(m_structSysCurtain.Attic_Min_Temp, False)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
                    Decimal_rows.Insert(Decimal_row_index.increase(), row_num)
                    .Item(row_num, 3) = row_num.increase()


                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_To_Level")
                    .Item(row_num, 1) = m_structSysCurtain.Attic_To_Level
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
                    .Item(row_num, 3) = row_num.increase()


                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_From_Time")
                    .Item(row_num, 1) = FromNumToTime(m_structSysCurtain.Attic_From_Time)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
                    .Item(row_num, 3) = row_num.increase()


                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_To_Time")
                    .Item(row_num, 1) = FromNumToTime(m_structSysCurtain.Attic_To_Time)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
                    .Item(row_num, 3) = row_num.increase()


                    dg_table.AddRow()
                    .Item(row_num, 0) = Language.Item("Sys_CurtainsSetup_Struct.MaxTempForAttic")
                    ' This row keeps the MaxTempForAttic name but shows Attic_Max_Temp, and that
                    ' same field is where the saved value goes.
                    .Item(row_num, 1) = TempToView(m_structSysCurtain.Attic_Max_Temp, False)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
                    Decimal_rows.Insert(Decimal_row_index.increase(), row_num)
                    .Item(row_num, 3) = row_num.increase()
                End With

        End Select
    End Sub

    ''' <summary>
    ''' Chooses the reader that matches the layout built by ConvertDataFromStructureToDataTable for
    ''' the same vent mode.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If m_enumVentMode = VentMode.Precision Then
            UpdateTunnelCurtainsStruct(dg_table, dg_display)
        Else
            UpdateStructStandard(dg_table, dg_display)
        End If

    End Sub
    ''' <summary>
    ''' Reads each precision row back by its column 2 name under the same memory version and
    ''' controller conditions that created the rows.
    ''' </summary>
    Protected Overridable Sub UpdateTunnelCurtainsStruct(dg_table As datagridTable, dg_display As datagridDisplay)

        Select Case m_intMemoryVersion
            Case 1 To 10
                ' CByte raises an overflow exception for values outside 0 to 255, such as 300, and
                ' rounds halves to even, so 2.5 is stored as 2.
                m_structSysCurtain.Curtain_Step = CByte(GetValueFromGridByName(dg_table, m_strCurtainsTunnelStepDisplayString, 0, 0, Nothing))
                If m_enumPlatinumType <> ControllerType.PLTN_1107 And _
                   m_enumPlatinumType <> ControllerType.PLTN_1115 Then
                    m_structSysCurtain.TR_Curt_Stop_Fan = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan", 0, 0, Nothing))
                End If
                m_structSysCurtain.Inlet2_Day = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day", 0, 0, Nothing))
                m_structSysCurtain.Inlet2_Level = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level", 0, 0, Nothing))
                m_structSysCurtain.Inlet2_Calib = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib", 0, 0, Nothing))
                ' Power up is read as the combo position from the display grid rather than as the
                ' shown text. Position 1 is saved as 1 and later displayed as "PP_Yes_No1".
                m_structSysCurtain.Power_Up_Calib = CByte(dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Power_Up_Calib", 0, Nothing), 1))
                ' TempToTransmit reverses the TempToView conversion done by the converter.
                m_structSysCurtain.Attic_Min_Temp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp", 0, 0, Nothing))
                m_structSysCurtain.Attic_To_Level = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level", 0, 0, Nothing))
                m_structSysCurtain.Attic_From_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time", 0, 0, Nothing))
                m_structSysCurtain.Attic_To_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time", 0, 0, Nothing))
                m_structSysCurtain.Max_Temp_For_Attic = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic", 0, 0, Nothing))
            Case Else
                m_structSysCurtain.TR_Curt_Stop_Fan = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan", 0, 0, Nothing))
                m_structSysCurtain.Inlet2_Day = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day", 0, 0, Nothing))
                m_structSysCurtain.Inlet2_Level = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level", 0, 0, Nothing))
                m_structSysCurtain.Attic_Min_Temp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp", 0, 0, Nothing))
                m_structSysCurtain.Attic_To_Level = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level", 0, 0, Nothing))
                m_structSysCurtain.Attic_From_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time", 0, 0, Nothing))
                m_structSysCurtain.Attic_To_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time", 0, 0, Nothing))
                ' For memory versions above 10 the MaxTempForAttic row is saved to Attic_Max_Temp,
                ' which matches the field this row displays.
                m_structSysCurtain.Attic_Max_Temp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic", 0, 0, Nothing))
        End Select
    End Sub

    ''' <summary>
    ''' Saves the standard layout by row name. The temperature and time conversions mirror
    ''' UpdateCurtainSetInGridStandard.
    ''' </summary>
    Private Sub UpdateStructStandard(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        ' Same table version test as the converter, so the calibration and power-up rows are
        ' looked up only when they were created.
        If Table_Version <> 3 Then
            m_structSysCurtain.Inlet2_Calib = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib", 0, 0, Nothing))
            m_structSysCurtain.Power_Up_Calib = CByte(dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Power_Up_Calib", 0, Nothing), 1))
        End If
        m_structSysCurtain.Attic_Min_Temp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp_STD", 0, 0, Nothing))
        m_structSysCurtain.Attic_Max_Temp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMaxTemp_STD", 0, 0, Nothing))
        m_structSysCurtain.Attic_From_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time_STD", 0, 0, Nothing))
        m_structSysCurtain.Attic_To_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time_STD", 0, 0, Nothing))
        ' The stop fan row is found by name (row 8, or 5 in table version 3). A combo position past
        ' the end of m_listFans makes ElementAtOrDefault return 0.
        m_structSysCurtain.Attic_Stop_Fan_New = m_listFans.Keys.ElementAtOrDefault(dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD", 0, Nothing), 1))
    End Sub

    ''' <summary>
    ''' Fills a combo with relay labels from 0 up to the combined maximum exhaust and tunnel fan
    ''' counts, with entry 0 first.
    ''' </summary>
    Protected Overridable Sub SetAtticStopFanDeviceCombo(AtticStopFanRow As Integer, ByRef dg_display As datagridDisplay)
        Dim i As UInteger

        dg_display.ComboCellList(AtticStopFanRow, 1) = GetRelayLanguageString(0)

        ' For example, 4 exhaust and 2 tunnel outputs give 6, so the combo holds 7 entries,
        ' numbered 0 to 6.
        Dim amount_of_none_exists_relays As UInteger = m_objDevicesGroupsManager.MaxDevicesInGroup("ExhaustFan", TypeOfIO.Output) + m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelFan", TypeOfIO.Output)

        ' When both groups allow no devices the range 1 to 0 is empty, and only entry 0 is listed.
        For i = 1 To amount_of_none_exists_relays
            dg_display.ComboCellList(AtticStopFanRow, 1) = GetRelayLanguageString(i)
        Next
    End Sub
End Class
