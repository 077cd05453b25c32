' Keeps one CO2 parameter table for a controller, whose layout grows with Table_Version: version 1
' holds one byte, version 2 adds a treatment mode and a fan device, and version 3 adds three
' heater fields. InitializeTable must run first, because it creates m_structCO2 as the class
' matching the version and builds the fan selection lists. CopyData then moves fields between
' conv_buf and that object, ConvertDataFromStructureToDataTable and PrepareGridForDisplay fill and
' shape the grid, and UpdateStruct reads the edited grid back. ValueValidation runs on each edit,
' keeps the selected-device text that UpdateStruct relies on, and range-checks the heater
' temperatures.
Imports DalnoMex
Public Class Sys_CO2
    Inherits ConnectDeviceToDeviceTableBaseClass


    ''' <summary>
    ''' Version 1 record. Each later version derives from it, so Treatment_Below can be read without
    ''' a cast whatever the version.
    ''' </summary>
    Private Class CO2TreatmentSetPoint
        Public Treatment_Below As Byte ' CO2TreatmentBelowHeat  
    End Class

    ''' <summary>
    ''' Version 2 record. It adds the treatment mode byte (0 and 1 are fixed modes, 2 and 3 are fan
    ''' kinds, as UpdateStruct sets them) and the fan device value.
    ''' </summary>
    Private Class CO2Treatment_ExtVer2
        Inherits CO2TreatmentSetPoint
        Public CO2_Treatment As Byte
        Public Fan As Integer
    End Class

    ''' <summary>
    ''' Version 3 record. It adds the heater fields, which only controllers outside the Platinum
    ''' Plus family show and edit.
    ''' </summary>
    Private Class CO2Treatment_ExtVer3
        Inherits CO2Treatment_ExtVer2
        Public DiffForHeat As Single
        Public OutTempByHeat As Single
        Public CO2ByHeater As Byte

    End Class

    ''' <summary>
    ''' Stays Nothing until InitializeTable runs. Properties that DirectCast it to
    ''' CO2Treatment_ExtVer2 or CO2Treatment_ExtVer3 throw InvalidCastException when the table
    ''' version created a smaller class, for example reading CO2ByHeater on a version 2 table.
    ''' </summary>
    Private m_structCO2 As CO2TreatmentSetPoint

    ''' <summary>
    ''' Set from the fan value after every copy, in both directions. Its DeviceNumber supplies the
    ''' number shown in the selected-device text.
    ''' </summary>
    Private FanId As DeviceID
    ''' <summary>
    ''' Needs a version 2 or later record, because of the cast.
    ''' </summary>
    Public Property Fan As Integer
        Get
            Return DirectCast(m_structCO2, CO2Treatment_ExtVer2).Fan
        End Get
        Set(ByVal value As Integer)
            DirectCast(m_structCO2, CO2Treatment_ExtVer2).Fan = value
        End Set
    End Property
    ''' <summary>
    ''' Display texts for the row 1 combo. Positions 0 and 1 are the two fixed modes, followed by
    ''' exhaust fan entries and then tunnel fan entries.
    ''' </summary>
    Private m_strComboList As New List(Of String)
    ''' <summary>
    ''' UpdateStruct indexes this list with the combo position chosen in row 1, so it is read as
    ''' running in step with m_strComboList. Its first two entries are NONE_DEVICE_ID, matching the
    ''' two fixed modes.
    ''' </summary>
    Private m_intComboList As New List(Of Integer)

    ''' <summary>
    ''' Sets only the base table identity and flags. The record itself is created later by
    ''' InitializeTable, once the version is known.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 134
        m_strTableName = "Sys_Param_CO2"
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public Property StrComboList() As List(Of String)
        Get
            Return m_strComboList
        End Get
        Set(ByVal value As List(Of String))
            m_strComboList = value
        End Set
    End Property
    Public Property IntComboList() As List(Of Integer)
        Get
            Return m_intComboList
        End Get
        Set(ByVal value As List(Of Integer))
            m_intComboList = value
        End Set
    End Property
    Private m_strSelectedDevice As String
    ''' <summary>
    ''' Text of the row 1 selection. CopyData sets it when loading, ValueValidation sets it when the
    ''' user edits row 1, and UpdateStruct reads it to pick CO2_Treatment.
    ''' </summary>
    Public Property strSelectedDevice() As String
        Get
            Return m_strSelectedDevice
        End Get
        Set(ByVal value As String)
            m_strSelectedDevice = value
        End Set
    End Property
    Public Property CO2Belowheat() As Byte
        Get
            Return m_structCO2.Treatment_Below
        End Get
        Set(ByVal value As Byte)
            m_structCO2.Treatment_Below = value
        End Set
    End Property

    Public Property CO2Treatment() As Byte
        Get
            Return DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment
        End Get
        Set(ByVal value As Byte)
            DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment = value
        End Set
    End Property

    Public Property CO2ByHeater() As Byte
        Get
            Return DirectCast(m_structCO2, CO2Treatment_ExtVer3).CO2ByHeater
        End Get
        Set(ByVal value As Byte)
            DirectCast(m_structCO2, CO2Treatment_ExtVer3).CO2ByHeater = value
        End Set
    End Property

    Public Property OutTempByHeat() As Single
        Get
            Return DirectCast(m_structCO2, CO2Treatment_ExtVer3).OutTempByHeat
        End Get
        Set(ByVal value As Single)
            DirectCast(m_structCO2, CO2Treatment_ExtVer3).OutTempByHeat = value
        End Set
    End Property

    Public Property DiffForHeat() As Single
        Get
            Return DirectCast(m_structCO2, CO2Treatment_ExtVer3).DiffForHeat
        End Get
        Set(ByVal value As Single)
            DirectCast(m_structCO2, CO2Treatment_ExtVer3).DiffForHeat = value
        End Set
    End Property

    ''' <summary>
    ''' The base initialization runs before Table_Version is tested. Version 1 gets only the base
    ''' record and no combo lists. Version 2 gets CO2Treatment_ExtVer2, and any other value falls to
    ''' the Else branch and gets CO2Treatment_ExtVer3, with the same list building.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If (Table_Version = 1) Then
            m_structCO2 = New CO2TreatmentSetPoint
        ElseIf (Table_Version = 2) Then
            m_structCO2 = New CO2Treatment_ExtVer2
            ' Clearing first keeps repeated initialization from adding the entries twice.
            m_strComboList.Clear()
            m_intComboList.Clear()
            m_strComboList.AddRange(New String() {CStr(Language("PP_TreatmentBy0")), CStr(Language("PP_Level"))})
            ' Each entry is the group's display name with a device number appended. If
            ' GroupDevicesNumbers returned 1 and 2, two entries would be added: the name followed
            ' by "1" and the name followed by "2". The order is three card kinds of exhaust fans,
            ' then the same three for tunnel fans.
            m_strComboList.AddRange(From x In m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.CORN_RELAY_CO2, True) Select m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.CORN_RELAY_CO2) + x.ToString)
            m_strComboList.AddRange(From x In m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.CORN_RELAY_6, True) Select m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.CORN_RELAY_6) + x.ToString)
            m_strComboList.AddRange(From x In m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.OUTDOOR_RELAY_12, True) Select m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.OUTDOOR_RELAY_12) + x.ToString)
            m_strComboList.AddRange(From x In m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.CORN_RELAY_CO2, True) Select m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.CORN_RELAY_CO2) + x.ToString)
            m_strComboList.AddRange(From x In m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.CORN_RELAY_6, True) Select m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.CORN_RELAY_6) + x.ToString)
            m_strComboList.AddRange(From x In m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.OUTDOOR_RELAY_12, True) Select m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.OUTDOOR_RELAY_12) + x.ToString)

            ' These two placeholders line up with the two fixed text entries, so picking either
            ' mode stores NONE_DEVICE_ID as the fan.
            m_intComboList.AddRange(New Integer() {m_objDevicesGroupsManager.NONE_DEVICE_ID, m_objDevicesGroupsManager.NONE_DEVICE_ID})
            m_intComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", TypeOfIO.ALL_TYPES_OF_IO, True))
            m_intComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", TypeOfIO.ALL_TYPES_OF_IO, True))
        Else

            ' Reached for every version other than 1 and 2.
            m_structCO2 = New CO2Treatment_ExtVer3
            m_strComboList.Clear()
            m_intComboList.Clear()
            m_strComboList.AddRange(New String() {CStr(Language("PP_TreatmentBy0")), CStr(Language("PP_Level"))})
            m_strComboList.AddRange(From x In m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.CORN_RELAY_CO2, True) Select m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.CORN_RELAY_CO2) + x.ToString)
            m_strComboList.AddRange(From x In m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.CORN_RELAY_6, True) Select m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.CORN_RELAY_6) + x.ToString)
            m_strComboList.AddRange(From x In m_objDevicesGroupsManager.GroupDevicesNumbers("ExhaustFan", CARD_KIND.OUTDOOR_RELAY_12, True) Select m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.OUTDOOR_RELAY_12) + x.ToString)
            m_strComboList.AddRange(From x In m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.CORN_RELAY_CO2, True) Select m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.CORN_RELAY_CO2) + x.ToString)
            m_strComboList.AddRange(From x In m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.CORN_RELAY_6, True) Select m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.CORN_RELAY_6) + x.ToString)
            m_strComboList.AddRange(From x In m_objDevicesGroupsManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.OUTDOOR_RELAY_12, True) Select m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.OUTDOOR_RELAY_12) + x.ToString)

            m_intComboList.AddRange(New Integer() {m_objDevicesGroupsManager.NONE_DEVICE_ID, m_objDevicesGroupsManager.NONE_DEVICE_ID})
            m_intComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", TypeOfIO.ALL_TYPES_OF_IO, True))
            m_intComboList.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", TypeOfIO.ALL_TYPES_OF_IO, True))

        End If
        ' The size comes from the instance just created, so the version decides how many bytes the
        ' table holds.
        m_intTotalTableDataSize = Utilities.sizeof(m_structCO2)
    End Sub

    ''' <summary>
    ''' Same version split as InitializeTable: 1, 2, and anything else.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If (Table_Version = 1) Then
            CopyDataVer1(data_direction)
        ElseIf (Table_Version = 2) Then
            CopyDataVer2(data_direction)
        Else
            CopyDataVer3(data_direction)
        End If

    End Sub
    Public Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim obj_element_size As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_structCO2.Treatment_Below, data_direction, obj_element_size)

    End Sub
    ''' <summary>
    ''' The call order is the buffer layout: Treatment_Below, CO2_Treatment, then Fan. Reordering
    ''' the calls would shift every later field.
    ''' </summary>
    Public Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        Dim obj_element_size As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_structCO2.Treatment_Below, data_direction, obj_element_size)
        Utilities.ElementConverterA(conv_buf,
                                      DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment, data_direction, obj_element_size)
        Utilities.ElementConverterA(conv_buf,
                                      DirectCast(m_structCO2, CO2Treatment_ExtVer2).Fan, data_direction, obj_element_size)
        ' Runs in both directions, so FanId follows the fan value whether it was just loaded or is
        ' about to be sent.
        FanId.Addr = DirectCast(m_structCO2, CO2Treatment_ExtVer2).Fan
        ' The selected-device text is rebuilt when loading from the buffer, as Sys_Humidity and
        ' Sys_Ammonia_Pre do. Modes 0 and 1 use a text key. Any other value names the fan, with
        ' the device number shown starting at 1, so device number 0 appears as the group name
        ' followed by "1".
        If data_direction = DataDirection.IntoStruct Then
            Select Case DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment
                Case 0, 1
                    ' The key is built by appending the mode byte. For example, mode 1 looks up
                    ' "PP_TreatmentBy1".
                    m_strSelectedDevice = Language("PP_TreatmentBy" & DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment)
                Case Else
                    m_strSelectedDevice = m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(FanId.Addr)) & (FanId.DeviceNumber + 1)
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Version 3 does not extend the version 2 layout at the end. The two Single heater values come
    ''' first, CO2ByHeater sits between CO2_Treatment and Fan, and the calls must keep that order.
    ''' </summary>
    Public Sub CopyDataVer3(ByVal data_direction As DalnoMex.DataDirection)
        Dim obj_element_size As Integer = 1
        Utilities.ElementConverterA(conv_buf, DirectCast(m_structCO2, CO2Treatment_ExtVer3).DiffForHeat, data_direction, obj_element_size)
        Utilities.ElementConverterA(conv_buf, DirectCast(m_structCO2, CO2Treatment_ExtVer3).OutTempByHeat, data_direction, obj_element_size)
        Utilities.ElementConverterA(conv_buf, m_structCO2.Treatment_Below, data_direction, obj_element_size)
        Utilities.ElementConverterA(conv_buf, DirectCast(m_structCO2, CO2Treatment_ExtVer3).CO2_Treatment, data_direction, obj_element_size)
        Utilities.ElementConverterA(conv_buf, DirectCast(m_structCO2, CO2Treatment_ExtVer3).CO2ByHeater, data_direction, obj_element_size)
        Utilities.ElementConverterA(conv_buf, DirectCast(m_structCO2, CO2Treatment_ExtVer2).Fan, data_direction, obj_element_size)
        FanId.Addr = DirectCast(m_structCO2, CO2Treatment_ExtVer2).Fan
        ' Rebuilds the selected-device text only on load, the same way as version 2.
        If data_direction = DataDirection.IntoStruct Then
            Select Case DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment
                Case 0, 1
                    m_strSelectedDevice = Language("PP_TreatmentBy" & DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment)
                Case Else
                    m_strSelectedDevice = m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(FanId.Addr)) & (FanId.DeviceNumber + 1)
            End Select

        End If
    End Sub
    ''' <summary>
    ''' Column 0 holds read-only labels and column 1 the values. Each assignment to ComboCellList
    ''' adds one more item, as the loop over m_strComboList shows, so Yes/No items go in at
    ''' positions 0 and 1.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        If Table_Version = 1 Then
            dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(0, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(0, 1) = Language("PP_Yes_No1")
        ElseIf Table_Version = 2 Then
            dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(0, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(0, 1) = Language("PP_Yes_No1")
            dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
            ' The row 1 combo lists the texts in m_strComboList order. That keeps a combo position
            ' usable as an index into m_intComboList in UpdateStruct.
            For iCtr As Short = 0 To m_strComboList.Count - 1
                dg_display.ComboCellList(1, 1) = m_strComboList(iCtr)
            Next
        ElseIf Table_Version = 3 Then
            dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(0, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(0, 1) = Language("PP_Yes_No1")
            dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
            For iCtr As Short = 0 To m_strComboList.Count - 1
                dg_display.ComboCellList(1, 1) = m_strComboList(iCtr)
            Next
            ' Platinum Plus family controllers get only rows 0 and 1. Other controllers also get a
            ' header at row 2, a Yes/No combo at row 3, and one-decimal formatting at rows 4 and
            ' 5, matching the six rows set in SetRowsAndColsNum.
            Select Case m_enumPlatinumType
                Case ControllerType.Platinum_Plus, ControllerType.Platinum_Plus_Pro, ControllerType.Platinum_Plus_Pro_LT, ControllerType.Platinum_Plus_Pro_ST
                Case Else
                    dg_display.SetRowAsHeader(2, 0)
                    dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell
                    dg_display.ComboCellList(3, 1) = Language("PP_Yes_No0")
                    dg_display.ComboCellList(3, 1) = Language("PP_Yes_No1")
                    dg_display.CellFormat(4, 1) = "{0:0.0}"
                    dg_display.CellFormat(5, 1) = "{0:0.0}"
            End Select
        End If

        Return True
    End Function

    ''' <summary>
    ''' Always two columns. Row counts come from the version and, for version 3, the controller
    ''' type. A version other than 1, 2 or 3 leaves m_intTableTotalRows unchanged.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        If Table_Version = 1 Then
            m_intTableTotalRows = 1
        ElseIf Table_Version = 2 Then

            m_intTableTotalRows = 2
        ElseIf Table_Version = 3 Then
            Select Case m_enumPlatinumType
                Case ControllerType.Platinum_Plus, ControllerType.Platinum_Plus_Pro, ControllerType.Platinum_Plus_Pro_LT, ControllerType.Platinum_Plus_Pro_ST

                    m_intTableTotalRows = 2
                Case Else

                    m_intTableTotalRows = 6
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Writes labels into column 0 and values into column 1. Yes/No values are looked up by
    ''' appending the stored byte, so Treatment_Below = 1 shows the text for "PP_Yes_No1".
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table(0, 0, -1) = Language("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
        If Table_Version = 1 Then
            dg_table(0, 1, -1) = Language("PP_Yes_No" & m_structCO2.Treatment_Below)
        ElseIf Table_Version = 2 Then
            dg_table(1, 0, -1) = Language("Sys_CO2_Treatment")
            dg_table(0, 1, -1) = Language("PP_Yes_No" & m_structCO2.Treatment_Below)

            ' Uses the text built during the last load or the last row 1 edit, not a fresh lookup
            ' from CO2_Treatment.
            dg_table(1, 1, -1) = m_strSelectedDevice
        ElseIf Table_Version = 3 Then
            dg_table(1, 0, -1) = Language("Sys_CO2_Treatment")
            dg_table(0, 1, -1) = Language("PP_Yes_No" & m_structCO2.Treatment_Below)

            dg_table(1, 1, -1) = m_strSelectedDevice
            Select Case m_enumPlatinumType
                Case ControllerType.Platinum_Plus, ControllerType.Platinum_Plus_Pro, ControllerType.Platinum_Plus_Pro_LT, ControllerType.Platinum_Plus_Pro_ST
                Case Else

                    dg_table(2, 0, -1) = Language("Sys_Param_CO2_Heater_Header")
                    dg_table(3, 0, -1) = Language("Sys_CO2_New.CO2ByHeater")
                    dg_table(4, 0, -1) = Language("Sys_CO2_New.OutTempByHeat")
                    dg_table(5, 0, -1) = Language("Sys_CO2_New.DiffForHeat")


                    ' The header row carries no value.
                    dg_table(2, 1, -1) = ""
                    dg_table(3, 1, -1) = Language("PP_Yes_No" & DirectCast(m_structCO2, CO2Treatment_ExtVer3).CO2ByHeater)
                    ' The stored heater temperatures pass through DiffToView here and back through
                    ' DiffToTransmit in UpdateStruct.
                    dg_table(4, 1, -1) = DiffToView(DirectCast(m_structCO2, CO2Treatment_ExtVer3).OutTempByHeat)
                    dg_table(5, 1, -1) = DiffToView(DirectCast(m_structCO2, CO2Treatment_ExtVer3).DiffForHeat)


            End Select
        End If
        ' ValueValidation restores rejected cells from help_array, so this call comes after every
        ' cell is filled.
        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Reads column 1 back into the record. Yes/No cells and the row 1 combo are read from
    ''' dg_display, and the heater temperatures are read as text from dg_table.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            m_structCO2.Treatment_Below = dg_display(0, 1)

        ElseIf Table_Version = 2 Then
            m_structCO2.Treatment_Below = dg_display(0, 1)

            ' Exact text matches give modes 0 and 1. Otherwise a substring search gives 2 for an
            ' exhaust fan entry and 3 for a tunnel fan entry. InStr returns 0 when the text is
            ' missing, which tests as False. If neither label is found, CO2_Treatment keeps its
            ' previous value.
            Select Case m_strSelectedDevice
                Case Language("PP_TreatmentBy0")
                    DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment = 0
                Case Language("PP_Level")
                    DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment = 1
                Case Else
                    If InStr(m_strSelectedDevice, Language("Relay_layout_ExhFan")) Then
                        DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment = 2

                    ElseIf InStr(m_strSelectedDevice, Language("Relay_layout_TunnelFan")) Then
                        DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment = 3
                    End If
            End Select
            ' The combo position picks the device value. Positions 0 and 1 give NONE_DEVICE_ID,
            ' and a position past the list's end throws.
            DirectCast(m_structCO2, CO2Treatment_ExtVer2).Fan = Me.m_intComboList(dg_display(1, 1))


        ElseIf Table_Version = 3 Then
            m_structCO2.Treatment_Below = dg_display(0, 1)

            ' Same mode selection as version 2.
            Select Case m_strSelectedDevice
                Case Language("PP_TreatmentBy0")
                    DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment = 0
                Case Language("PP_Level")
                    DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment = 1
                Case Else
                    If InStr(m_strSelectedDevice, Language("Relay_layout_ExhFan")) Then
                        DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment = 2

                    ElseIf InStr(m_strSelectedDevice, Language("Relay_layout_TunnelFan")) Then
                        DirectCast(m_structCO2, CO2Treatment_ExtVer2).CO2_Treatment = 3
                    End If
            End Select
            DirectCast(m_structCO2, CO2Treatment_ExtVer2).Fan = Me.m_intComboList(dg_display(1, 1))
            ' For Platinum Plus family controllers the heater fields are not read from the grid
            ' and keep the values last copied in.
            Select Case m_enumPlatinumType
                Case ControllerType.Platinum_Plus, ControllerType.Platinum_Plus_Pro, ControllerType.Platinum_Plus_Pro_LT, ControllerType.Platinum_Plus_Pro_ST
                Case Else
                    DirectCast(m_structCO2, CO2Treatment_ExtVer3).CO2ByHeater = dg_display(3, 1)

                    ' Read from dg_table text and converted by DiffToTransmit, so the check in
                    ' ValueValidation has already run on the view value.
                    DirectCast(m_structCO2, CO2Treatment_ExtVer3).OutTempByHeat = DiffToTransmit(dg_table(4, 1, -1))


                    DirectCast(m_structCO2, CO2Treatment_ExtVer3).DiffForHeat = DiffToTransmit(dg_table(5, 1, -1))

            End Select
        End If
    End Sub


    ''' <summary>
    ''' Every edit in row 1 updates m_strSelectedDevice, whatever the version or column, so
    ''' UpdateStruct sees the latest choice. Row 3 needs no check.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim o As Object = dg_table(row_num, col_num, -1)
        If row_num = 1 Then
            m_strSelectedDevice = o
        End If
        If Table_Version = 3 Then
            Select Case row_num
                Case 3


                ' Rows 4 and 5 must lie between -55 and 55, converted by DiffToView into the units
                ' the user types. A rejected value gets a message and is replaced by the last
                ' accepted value in help_array, and the sub exits. An accepted value becomes the
                ' new restore point.
                Case 4, 5

                    min_value = DiffToView(-55)
                    max_value = DiffToView(55)
                    If Not Utilities.CheckMinMaxValue(o, min_value, max_value) Then
                        Utilities.ShowMinMaxMsg(Language("PP_Message5"), min_value, max_value)
                        dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                        Exit Sub
                    End If
                    help_array(row_num, col_num) = o
            End Select
        End If
    End Sub

End Class
