' Presents and edits a controller's humidity-treatment settings as a two-column grid, using one of
' three table layouts picked by Table_Version. InitializeTable must run first. It creates the
' matching settings object in m_structHumidty and, for versions 2 and 3, builds parallel lists of
' fan display names and device IDs. CopyData moves fields between that object and conv_buf in a
' fixed per-version order, and when reading in it rebuilds the selected-treatment text.
' ConvertDataFromStructureToDataTable fills the grid, ValueValidation checks edits and records the
' row-2 choice, and UpdateStruct writes the grid back by turning the chosen combo position into a
' device ID.
Imports DalnoMex

Public Class Sys_Humidity
    Inherits ConnectDeviceToDeviceTableBaseClass

#Region "Members"

    ''' <summary>
    ''' Holds a HumidityTreatmentSetPoint, HumidityTreatment_ExtVer2 or HumidityTreatment_ExtVer3
    ''' chosen by Table_Version. It is Nothing until InitializeTable assigns it. The
    ''' version-specific properties below downcast it, so they throw InvalidCastException when it
    ''' holds an older version's class.
    ''' </summary>
    Private m_structHumidty As HumidityTreatmentSetPoint
    ''' <summary>
    ''' Addr is loaded from the Fan field after every copy, and DeviceNumber is then read back to
    ''' build the row-2 display name.
    ''' </summary>
    Private FanId As DeviceID
    ''' <summary>
    ''' Display texts for the row-2 combo. Position i here must correspond to position i in
    ''' m_intComboList, because UpdateStruct uses the selected combo position to pick the device ID.
    ''' </summary>
    Private m_strComboList As New List(Of String)
    ''' <summary>
    ''' Device IDs parallel to m_strComboList. The first two entries are NONE_DEVICE_ID, standing
    ''' for the two non-fan choices.
    ''' </summary>
    Private m_intComboList As New List(Of Integer)
    ''' <summary>
    ''' Text of the current row-2 choice. CopyDataVer2/3 set it when reading in, ValueValidation
    ''' sets it when row 2 is edited, and UpdateStruct parses it to derive Humidity_Treatment.
    ''' </summary>
    Private m_strSelectedDevice As String
#End Region

    Public Sub New()
        MyBase.New()
        ' Table command ID 108; headers stay hidden and row labels are written into column 0 by
        ' ConvertDataFromStructureToDataTable.
        m_intTableCommandID = 108
        _ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub

#Region "Properties"

    Public Property HumidityHyst() As Byte
        Get
            Return m_structHumidty.Humidity_Hyst
        End Get
        Set(ByVal Value As Byte)
            m_structHumidty.Humidity_Hyst = Value
        End Set
    End Property

    Public Property HumidityBelowheat() As Byte
        Get
            Return m_structHumidty.Humidity_Below_heat
        End Get
        Set(ByVal Value As Byte)
            m_structHumidty.Humidity_Below_heat = Value
        End Set
    End Property

    ''' <summary>
    ''' Needs a version 2 or 3 table. Values 0 and 1 are the two fixed non-fan choices, and 2 and 3
    ''' are an exhaust or tunnel fan, as assigned in UpdateStruct.
    ''' </summary>
    Public Property HumidityTreatment() As Byte
        Get
            Return DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment
        End Get
        Set(ByVal Value As Byte)
            DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment = Value
        End Set
    End Property

    ''' <summary>
    ''' Device ID taken from m_intComboList by UpdateStruct; needs a version 2 or 3 table.
    ''' </summary>
    Public Property Fan() As Integer
        Get
            Return DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Fan
        End Get
        Set(ByVal Value As Integer)
            DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Fan = Value
        End Set
    End Property

    Public Property StrComboList() As List(Of String)
        Get
            Return m_strComboList
        End Get
        Set(ByVal Value As List(Of String))
            m_strComboList = Value
        End Set
    End Property
    Public Property IntComboList() As List(Of Integer)
        Get
            Return m_intComboList
        End Get
        Set(ByVal Value As List(Of Integer))
            m_intComboList = Value
        End Set
    End Property

    Property strSelectedDevice() As String
        Set(ByVal Value As String)
            m_strSelectedDevice = Value
        End Set
        Get
            Return m_strSelectedDevice
        End Get
    End Property

    ' Ver 3 - humidity via heaters
    Public Property HumidityOutsideTempByHeater() As Single
        Get
            ' These three cast to HumidityTreatment_ExtVer3 (CType on a class does the same
            ' checked downcast as DirectCast), so they throw for version 1 or 2 tables.
            Return CType(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_outside_temp_by_heater
        End Get
        Set(ByVal value As Single)
            CType(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_outside_temp_by_heater = value
        End Set
    End Property
    Public Property HumidityDiffforHeat() As Single
        Get
            Return CType(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_diff_for_heat
        End Get
        Set(ByVal value As Single)
            CType(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_diff_for_heat = value
        End Set
    End Property
    Public Property HumidityByHeater() As Byte
        Get
            Return CType(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_by_heater
        End Get
        Set(ByVal value As Byte)
            CType(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_by_heater = value
        End Set
    End Property

#End Region

#Region "Methods"


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' Base initialization runs before the version branches, which read Table_Version and
        ' m_objDevicesGroupsManager.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' For a version other than 1, 2 or 3 no new settings object is created.
        If Table_Version = 1 Then
            m_structHumidty = New HumidityTreatmentSetPoint
        ElseIf Table_Version = 2 Then
            m_structHumidty = New HumidityTreatment_ExtVer2
            ' Clearing first keeps a repeated initialization from appending the entries twice.
            m_strComboList.Clear()
            m_intComboList.Clear()
            ' The two fixed choices take combo positions 0 and 1, matching the two NONE_DEVICE_ID
            ' entries added to m_intComboList below.
            m_strComboList.AddRange(New String() {Language("PP_TreatmentBy0"), _
                                                  Language("PP_Level")})
            ' Each name is the group's display name followed by the device number. Exhaust fans on
            ' DO8, RO12 and RO16_8A_8B cards come first, then tunnel fans on the same three card
            ' kinds.
            m_strComboList.AddRange(From x As Short In m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.DO8, True) _
                                    Select (m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.DO8) + x.ToString))
            m_strComboList.AddRange(From x As Short In m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.RO12, True) _
                                    Select (m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.RO12) + x.ToString))
            m_strComboList.AddRange(From x As Short In m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.RO16_8A_8B, True) _
                                    Select (m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.RO16_8A_8B) + x.ToString))
            m_strComboList.AddRange(From x As Short In m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.DO8, True) _
                                    Select (m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.DO8) + x.ToString))
            m_strComboList.AddRange(From x As Short In m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.RO12, True) _
                                    Select (m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.RO12) + x.ToString))
            m_strComboList.AddRange(From x As Short In m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.RO16_8A_8B, True) _
                                    Select (m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.RO16_8A_8B) + x.ToString))

            m_intComboList.AddRange(New Integer() {m_objDevicesGroupsManager.NONE_DEVICE_ID, _
                                                   m_objDevicesGroupsManager.NONE_DEVICE_ID})
            ' Level-device IDs are appended exhaust fans first, then tunnel fans, the same group
            ' order as the names above. The two lists line up only if the manager returns matching
            ' order and counts.
            m_intComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", TypeOfIO.LEVEL_DEVICE, True))
            m_intComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", TypeOfIO.LEVEL_DEVICE, True))
        ElseIf Table_Version = 3 Then
            ' Version 3 builds the same combo lists as version 2; only the settings object
            ' differs.
            m_structHumidty = New HumidityTreatment_ExtVer3
            m_strComboList.Clear()
            m_intComboList.Clear()
            m_strComboList.AddRange(New String() {Language("PP_TreatmentBy0"), _
                                                  Language("PP_Level")})
            m_strComboList.AddRange(From x As Short In m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.DO8, True) _
                                    Select (m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.DO8) + x.ToString))
            m_strComboList.AddRange(From x As Short In m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.RO12, True) _
                                    Select (m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.RO12) + x.ToString))
            m_strComboList.AddRange(From x As Short In m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.RO16_8A_8B, True) _
                                    Select (m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.RO16_8A_8B) + x.ToString))
            m_strComboList.AddRange(From x As Short In m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.DO8, True) _
                                    Select (m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.DO8) + x.ToString))
            m_strComboList.AddRange(From x As Short In m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.RO12, True) _
                                    Select (m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.RO12) + x.ToString))
            m_strComboList.AddRange(From x As Short In m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.RO16_8A_8B, True) _
                                    Select (m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.RO16_8A_8B) + x.ToString))

            m_intComboList.AddRange(New Integer() {m_objDevicesGroupsManager.NONE_DEVICE_ID, _
                                                   m_objDevicesGroupsManager.NONE_DEVICE_ID})
            m_intComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", TypeOfIO.LEVEL_DEVICE, True))
            m_intComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", TypeOfIO.LEVEL_DEVICE, True))
        End If

        ' Taken after the object is chosen, so the size follows the selected version.
        m_intTotalTableDataSize = sizeof(m_structHumidty)
    End Sub

    Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Dispatch by version; any other version copies nothing.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        ElseIf Table_Version = 2 Then
            CopyDataVer2(data_direction)
        ElseIf Table_Version = 3 Then
            CopyDataVer3(data_direction)
        End If
    End Sub
    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' Every field is passed with the same length value. The call order fixes each field's
        ' place in conv_buf, so reordering these calls changes the layout exchanged with the
        ' device.
        Dim copy_params_length As Integer = 1

        Call ElementConverterA(conv_buf, m_structHumidty.Humidity_Hyst, data_direction, copy_params_length)

        Call ElementConverterA(conv_buf, m_structHumidty.Humidity_Below_heat, data_direction, copy_params_length)
    End Sub
    Public Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Dim copy_params_length As Integer = 1

        Call ElementConverterA(conv_buf, m_structHumidty.Humidity_Hyst, data_direction, copy_params_length)
        Call ElementConverterA(conv_buf, m_structHumidty.Humidity_Below_heat, data_direction, copy_params_length)
        Call ElementConverterA(conv_buf, DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment, data_direction, copy_params_length)
        Call ElementConverterA(conv_buf, DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Fan, data_direction, copy_params_length)
        ' Runs in both directions, so FanId always reflects the Fan field just copied.
        Me.FanId.Addr = DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Fan

        ' The row-2 text is rebuilt only when reading into the object, so the grid shows the
        ' device's current choice.
        If data_direction = DataDirection.IntoStruct Then
            ' Example: a value of 0 yields the text for key PP_TreatmentBy0, the first combo
            ' entry. A value of 2 or 3, or any other value outside 0 and 1, yields the group
            ' display name for the fan's address followed by DeviceNumber + 1, so device number 0
            ' shows as 1.
            Select Case DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment
                Case 0, 1
                    m_strSelectedDevice = Language("PP_TreatmentBy" & DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment)
                Case Else
                    m_strSelectedDevice = m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(Me.FanId.Addr)) & (Me.FanId.DeviceNumber + 1)
            End Select
        End If
    End Sub
    Public Sub CopyDataVer3(ByVal data_direction As DataDirection)
        Dim copy_params_length As Integer = 1

        ' Version 3 puts the two Single heater values first, then the version-1 and version-2
        ' bytes, with Humidity_by_heater placed between Humidity_Treatment and Fan. This order
        ' differs from CopyDataVer2 and defines the version-3 buffer layout.
        Call ElementConverterA(conv_buf, DirectCast(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_diff_for_heat, data_direction, copy_params_length)
        Call ElementConverterA(conv_buf, DirectCast(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_outside_temp_by_heater, data_direction, copy_params_length)
        Call ElementConverterA(conv_buf, m_structHumidty.Humidity_Hyst, data_direction, copy_params_length)
        Call ElementConverterA(conv_buf, m_structHumidty.Humidity_Below_heat, data_direction, copy_params_length)

        ' Casting to HumidityTreatment_ExtVer2 succeeds here because HumidityTreatment_ExtVer3
        ' inherits from it.
        Call ElementConverterA(conv_buf, DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment, data_direction, copy_params_length)
        Call ElementConverterA(conv_buf, DirectCast(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_by_heater, data_direction, copy_params_length)

        Call ElementConverterA(conv_buf, DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Fan, data_direction, copy_params_length)

        Me.FanId.Addr = DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Fan

        If data_direction = DataDirection.IntoStruct Then
            Select Case DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment
                Case 0, 1
                    m_strSelectedDevice = Language("PP_TreatmentBy" & DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment)
                Case Else
                    m_strSelectedDevice = m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(Me.FanId.Addr)) & (Me.FanId.DeviceNumber + 1)
            End Select
        End If
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' First column should appear centered
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Column 0 carries the row labels, so it is not editable.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        If Table_Version = 1 Then
            ' Row 1 becomes a Yes/No combo. The texts pair with stored values through the key
            ' suffix used in ConvertDataFromStructureToDataTable: 0 with PP_Yes_No0 and 1 with
            ' PP_Yes_No1.
            dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(1, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(1, 1) = Language("PP_Yes_No1")

        ElseIf Table_Version = 2 Then
            dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(1, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(1, 1) = Language("PP_Yes_No1")

            ' Row 2 receives every entry of m_strComboList in list order, so a selected position
            ' matches the same position in m_intComboList in UpdateStruct.
            dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
            For i As Short = 0 To m_strComboList.Count - 1
                dg_display.ComboCellList(2, 1) = DirectCast(m_strComboList(i), String)
            Next

        ElseIf Table_Version = 3 Then
            dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(1, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(1, 1) = Language("PP_Yes_No1")

            dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
            For i As Short = 0 To m_strComboList.Count - 1
                dg_display.ComboCellList(2, 1) = DirectCast(m_strComboList(i), String)
            Next
            ' Heater rows exist only for these five controller types. The same list appears in
            ' SetRowsAndColsNum, ConvertDataFromStructureToDataTable and UpdateStruct, and all
            ' four must stay identical.
            Select Case m_enumPlatinumType
                Case ControllerType.Platinum_1101,
                     ControllerType.Platinum_1102,
                     ControllerType.Platinum_1103,
                     ControllerType.Platinum_1104,
                     ControllerType.Platinum_1116

                    dg_display.CellPresentation(4, 1) = New DataGridViewComboBoxCell
                    dg_display.ComboCellList(4, 1) = Language("PP_Yes_No0")
                    dg_display.ComboCellList(4, 1) = Language("PP_Yes_No1")
                    ' The heater temperature rows 5 and 6 show one decimal; row 3 is made a header
                    ' row for the heater section.
                    dg_display.CellFormat(5, 1) = "{0:0.0}"
                    dg_display.CellFormat(6, 1) = "{0:0.0}"
                    dg_display.SetRowAsHeader(3, 0)
            End Select

        End If
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Two columns: label and value.
        m_intTableTotalColumns = 2

        If Table_Version = 1 Then
            m_intTableTotalRows = 2
        ElseIf Table_Version = 2 Then
            m_intTableTotalRows = 3
        ElseIf Table_Version = 3 Then
            ' Version 3 has 7 rows on the listed types (3 base rows, a heater header and three
            ' heater rows) and only the 3 base rows otherwise.
            Select Case m_enumPlatinumType
                Case ControllerType.Platinum_1101,
                     ControllerType.Platinum_1102,
                     ControllerType.Platinum_1103,
                     ControllerType.Platinum_1104,
                     ControllerType.Platinum_1116
                    m_intTableTotalRows = 7
                Case Else
                    m_intTableTotalRows = 3
            End Select
        End If

    End Sub

    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Default labels use key PP_Set_Points with i + 14, so row 0 gets PP_Set_Points14 and row
        ' 2 gets PP_Set_Points16. The version branches below overwrite some or all of these.
        For i As Integer = 0 To m_intTableTotalRows - 1
            dg_table(i, 0, -1) = Language("PP_Set_Points" & CStr(i + 14))
        Next

        If Table_Version = 1 Then
            For i As Integer = 0 To m_intTableTotalRows - 1
                dg_table(i, 0, -1) = Language("PP_Set_Points" & CStr(i + 14))
            Next
            dg_table(0, 1, -1) = m_structHumidty.Humidity_Hyst
            ' Humidity_Below_heat is shown as text chosen by key suffix, so a stored 1 shows
            ' PP_Yes_No1.
            dg_table(1, 1, -1) = Language("PP_Yes_No" & CStr(m_structHumidty.Humidity_Below_heat))
        ElseIf Table_Version = 2 Then
            For i As Integer = 0 To m_intTableTotalRows - 1
                dg_table(i, 0, -1) = Language("PP_Set_Points" & CStr(i + 14))
            Next
            dg_table(2, 0, -1) = Language("Sys_Humidity_Treatment")
            dg_table(0, 1, -1) = m_structHumidty.Humidity_Hyst
            dg_table(1, 1, -1) = Language("PP_Yes_No" & CStr(m_structHumidty.Humidity_Below_heat))
            ' Row 2 shows the text kept in m_strSelectedDevice rather than a number read from the
            ' object.
            dg_table(2, 1, -1) = m_strSelectedDevice

        ElseIf Table_Version = 3 Then

            dg_table(0, 0, -1) = Language("Sys_Humidity_struct.Humidity_Hyst")
            dg_table(1, 0, -1) = Language("Sys_Humidity_struct.Humidity_Below_heat")
            dg_table(2, 0, -1) = Language("Sys_Humidity_Treatment")

            dg_table(0, 1, -1) = m_structHumidty.Humidity_Hyst
            dg_table(1, 1, -1) = Language("PP_Yes_No" & CStr(m_structHumidty.Humidity_Below_heat))
            dg_table(2, 1, -1) = m_strSelectedDevice
            Select Case m_enumPlatinumType
                Case ControllerType.Platinum_1101,
                     ControllerType.Platinum_1102,
                     ControllerType.Platinum_1103,
                     ControllerType.Platinum_1104,
                     ControllerType.Platinum_1116

                    dg_table(3, 0, -1) = Language("Sys_Param_Humidity_Heater_Header")
                    dg_table(4, 0, -1) = Language("Sys_Humidity_New.Treatment_By_Heaters")
                    dg_table(5, 0, -1) = Language("Sys_Humidity_New.Treatment_Out_Temp")
                    dg_table(6, 0, -1) = Language("Sys_Humidity_New.Diff_to_Stop_Treat_By_Heaters")

                    ' Row 3 is the heater header, so its value cell stays empty.
                    dg_table(3, 1, -1) = ""
                    dg_table(4, 1, -1) = Language("PP_Yes_No" & (CType(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_by_heater))
                    ' The stored Singles go through DiffToView for display; UpdateStruct reverses
                    ' this with DiffToTransmit.
                    dg_table(5, 1, -1) = Me.DiffToView(CType(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_outside_temp_by_heater)
                    dg_table(6, 1, -1) = Me.DiffToView(CType(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_diff_for_heat)
            End Select
        End If
        ' Called after every cell is written. ValueValidation restores rejected entries from
        ' help_array.
        UpdateHelpArray(dg_table)
    End Sub

    Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Case Else handles version 3 as well as any other version.
        Select Case Table_Version
            Case 1
                m_structHumidty.Humidity_Hyst = dg_table(0, 1, -1)
                ' Below_heat is read from the combo cell through dg_display, not from the text in
                ' dg_table.
                m_structHumidty.Humidity_Below_heat = CType(dg_display.Item(1, 1), Byte)

            Case 2
                m_structHumidty.Humidity_Hyst = dg_table(0, 1, -1)
                m_structHumidty.Humidity_Below_heat = CType(dg_display.Item(1, 1), Byte)

                ' Cases are tried in order and the first match wins. The two fixed texts give 0
                ' and 1. Otherwise a text containing the exhaust-fan label gives 2 and one
                ' containing the tunnel-fan label gives 3, since InStr returns 0 when the label is
                ' absent. If nothing matches, Humidity_Treatment keeps its previous value.
                Select Case m_strSelectedDevice
                    Case Language("PP_TreatmentBy0")
                        DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment = 0
                    Case Language("PP_Level")
                        DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment = 1

                    Case Else
                        If InStr(m_strSelectedDevice, Language("Relay_layout_ExhFan")) <> 0 Then
                            DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment = 2
                        ElseIf (InStr(m_strSelectedDevice, Language("Relay_layout_TunnelFan")) <> 0) Then
                            DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment = 3
                        End If
                End Select
                ' The combo's selected position indexes m_intComboList. Positions 0 and 1 store
                ' NONE_DEVICE_ID, and position 2 stores the first ID appended from the fan groups.
                ' A position past the list's end throws ArgumentOutOfRangeException.
                DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Fan = CType(m_intComboList(CType(dg_display.Item(2, 1), Integer)), Integer)
            Case Else
                m_structHumidty.Humidity_Hyst = dg_table(0, 1, -1)
                m_structHumidty.Humidity_Below_heat = CType(dg_display.Item(1, 1), Byte)

                Select Case m_strSelectedDevice
                    Case Language("PP_TreatmentBy0")
                        DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment = 0
                    Case Language("PP_Level")
                        DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment = 1

                    Case Else
                        If InStr(m_strSelectedDevice, Language("Relay_layout_ExhFan")) <> 0 Then
                            DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment = 2
                        ElseIf (InStr(m_strSelectedDevice, Language("Relay_layout_TunnelFan")) <> 0) Then
                            DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Humidity_Treatment = 3
                        End If

                End Select
                DirectCast(m_structHumidty, HumidityTreatment_ExtVer2).Fan = CType(m_intComboList(CType(dg_display.Item(2, 1), Integer)), Integer)

                ' On other controller types the heater fields are left alone and keep the values
                ' last copied from conv_buf.
                Select Case m_enumPlatinumType
                    Case ControllerType.Platinum_1101,
                         ControllerType.Platinum_1102,
                         ControllerType.Platinum_1103,
                         ControllerType.Platinum_1104,
                         ControllerType.Platinum_1116

                        DirectCast(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_by_heater = CType(dg_display.Item(4, 1), Byte)
                        ' Grid values are converted back with DiffToTransmit, the reverse of the
                        ' DiffToView used for display.
                        DirectCast(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_outside_temp_by_heater = Me.DiffToTransmit(dg_table(5, 1, -1))

                        DirectCast(m_structHumidty, HumidityTreatment_ExtVer3).Humidity_diff_for_heat = Me.DiffToTransmit(dg_table(6, 1, -1))
                End Select
        End Select
    End Sub

    Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim value As Object
        Dim min_value, max_value As Object

        min_value = 0
        max_value = 0

        ' The just-edited cell; help_array holds the last accepted value used for restoring.
        value = dg_table(row_num, col_num, -1)

        ' Row 2 is the treatment combo. Its text is kept so UpdateStruct can map it to
        ' Humidity_Treatment.
        If row_num = 2 Then
            m_strSelectedDevice = value
        End If
        ' Rows 1, 2 and 4 offer only fixed combo choices and skip the checks below.
        If row_num = 1 Or row_num = 2 Or row_num = 4 Then Return
        ' An emptied cell reverts to the last accepted value.
        If value.ToString = "" Then
            dg_table(row_num, col_num, -1) = (CType(help_array, Object(,)))(row_num, col_num)
            Return
        End If

        Select Case row_num
            Case 0
                ' Hysteresis input must pass both CheckMinus and IsNumeric or it reverts with no
                ' message. Input that passes must then lie between 1 and 10.
                If Not CheckMinus(value) Or Not IsNumeric(value) Then
                    dg_table(row_num, col_num, -1) = (CType(help_array, Object(,)))(row_num, col_num)
                    Return
                Else
                    min_value = 1
                    max_value = 10
                End If

            Case 5
                ' The limits are ±55 passed through DiffToView, so they are in the same display
                ' units as the cell being checked.
                min_value = Me.DiffToView(-55)
                max_value = Me.DiffToView(55)
            Case 6
                min_value = Me.DiffToView(-55)
                max_value = Me.DiffToView(55)
        End Select

        ' An out-of-range value shows the limits and reverts. An in-range value is stored in
        ' help_array, so later reversions return to it. Rows with no case keep both limits at 0.
        If Not CheckMinMaxValue(value, min_value, max_value) Then
            ShowMinMaxMsg(Language("PP_Message5"), min_value, max_value)
            dg_table(row_num, col_num, -1) = (CType(help_array, Object(,)))(row_num, col_num)
        Else
            CType(help_array, Object(,))(row_num, col_num) = value
        End If
    End Sub

#End Region

#Region "inner class"
    ''' <summary>
    ''' Version-1 payload. Each later version inherits the one before, so m_structHumidty can hold
    ''' any of them and version-1 fields need no cast.
    ''' </summary>
    Private Class HumidityTreatmentSetPoint
        Public Humidity_Hyst As Byte
        Public Humidity_Below_heat As Byte
    End Class

    Private Class HumidityTreatment_ExtVer2
        Inherits HumidityTreatmentSetPoint
        Public Humidity_Treatment As Byte
        ''' <summary>
        ''' Device ID copied from m_intComboList by UpdateStruct; also loaded into FanId.Addr after
        ''' each copy.
        ''' </summary>
        Public Fan As Integer
    End Class

    Private Class HumidityTreatment_ExtVer3
        Inherits HumidityTreatment_ExtVer2
        ''' <summary>
        ''' The two Singles are kept in transmit form; the grid shows them through DiffToView.
        ''' </summary>
        Public Humidity_diff_for_heat As Single
        Public Humidity_outside_temp_by_heater As Single
        Public Humidity_by_heater As Byte
    End Class

#End Region
End Class
