' Presents and edits the controller's emergency settings table as a five-column grid, with one row
' per channel of every emergency card. CopyDataForReceive unpacks each fixed-size record from the
' shared conversion buffer into a TableRowData and classifies its device as heat, fan, cool, other
' or none. ConvertDataFromStructureToDataTable and PrepareGridForDisplay then fill the grid, and
' lock cells or turn them into combo boxes according to that group. ValueValidation checks each
' edit against group-specific ranges and writes accepted values back into the row list.
' CopyDataForTransmit then packs the list into the buffer in the same field order, and every
' method works through the shared scratch row m_structRowsData.
Imports DalnoMex.CommandsNames
Imports DalnoMex

Public Class EmergencySetting
    Inherits cPlatinumProTable

#Region "   --> Parameters"

    ''' <summary>
    ''' Grid column indices; PrepareGridForDisplay, ConvertDataFromStructureToDataTable and
    ''' ValueValidation all address cells through these, so they must stay in step with each other.
    ''' </summary>
    Private Const RELAY_COLUMN As Byte = 0      'Relay number column
    Private Const DEVICE_NAME_COLUMN As Byte = 1        'Device name column
    Private Const DIFF_COLUMN As Byte = 2       'diff column
    Private Const DAY_COLUMN As Byte = 3        'day column
    Private Const OPERATE_COLUMN As Byte = 4        'operate column
    ''' <summary>
    ''' Reported to the base class by SetRowsAndColsNum; it must equal the number of column indices
    ''' above.
    ''' </summary>
    Private Const TOTAL_COLUMNS As Byte = 5     'number of columns

    ''' <summary>
    ''' One entry per table row in controller order, so the list index equals the grid row index
    ''' used by the validation and display methods.
    ''' </summary>
    Private m_listStructRowsData As New List(Of TableRowData)
    ''' <summary>
    ''' Shared scratch row. The Is...Group helpers read its DeviceName, so it must hold the row in
    ''' question before they are called. Because it is a structure, changes to it reach the list
    ''' only when written back.
    ''' </summary>
    Private m_structRowsData As TableRowData        'structure for data at the grid
    ''' <summary>
    ''' Taken from the related objects in InitializeTable; PrepareGridForDisplay reads its LowDiff
    ''' and HighDiff for the info label, so it must have been found there first.
    ''' </summary>
    Private m_objSysEmergencySet As Sys_EmergencySet    'containing general emergency set data
    Private m_objEmergencyDevices As Dictionary(Of Short, EmergencyDevicesData)

    Private m_listIntEmergencySlotAndRelaysNumbers As Dictionary(Of Short, List(Of Short))





    'list containing the relay groups name
    Private m_listStrobjRelayGroupName As New Dictionary(Of RelayGroup, List(Of String))

    'the relay group
    Private m_enumRelayGroup As RelayGroup

    ''' <summary>
    ''' NONE marks a channel with no device (ID 0 or the manager's none ID); OTHER is any device
    ''' whose key name is in none of the heat, fan or cool lists.
    ''' </summary>
    Private Enum RelayGroup
        NONE = 0
        FAN
        HEAT
        COOL
        CLIMATE 'not include min vent
        OTHER       'Other group
    End Enum


#End Region


    ''' <summary>
    ''' The table command ID depends on the controller memory version: 291 from V19 on, otherwise
    ''' 60. The record size comes from the size of structEmergencySetting, so that structure's
    ''' layout decides how the buffer is split into rows.
    ''' </summary>
    Public Sub New(ByVal memory_version As DalnoMex.Memory_Version)
        If (memory_version >= DalnoMex.Memory_Version.V19) Then
            m_intTableCommandID = 291
        Else
            m_intTableCommandID = 60
        End If
        _ShowColumnsHeader = True
        enable_send_to = True
        m_boolShowUpLabel = True
        m_boolReadTableSizeFromController = True
        m_intRecordSize = sizeof(m_structRowsData.EmergencyData)

        m_listStrobjRelayGroupName.Add(RelayGroup.CLIMATE, New List(Of String)({"Heat", "RadiantLow", "RadiantHigh", "RadiantIgnition", "TunnelFan", "ExhaustFan", "StirFan", "Cool", "CoolPad", "Fogger"}))
        m_listStrobjRelayGroupName.Add(RelayGroup.HEAT, New List(Of String)({"Heat", "RadiantLow", "RadiantHigh", "RadiantIgnition"}))
        m_listStrobjRelayGroupName.Add(RelayGroup.FAN, New List(Of String)({"TunnelFan", "ExhaustFan", "StirFan"}))
        m_listStrobjRelayGroupName.Add(RelayGroup.COOL, New List(Of String)({"Cool", "CoolPad", "Fogger"}))


    End Sub


#Region "   --> Overriden functions"

    ''' <summary>
    ''' Row count is cards times channels per card, for example 2 emergency cards of 8 channels give
    ''' 16 rows, and the total data size is that row count times the record size.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Dim i As Integer
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case GetType(Sys_EmergencySet).Name
                    m_objSysEmergencySet = _RelatedObjects(i)
            End Select
        Next

        m_intTableTotalRows = m_objConfigurator.TotalEmergencyCard * m_objConfigurator.NumberOfChannelsPerCard(CARD_KIND.EMERGENCY)
        m_intTotalTableDataSize = m_intRecordSize * m_intTableTotalRows

        m_objEmergencyDevices = m_objDevicesGroupsManager.EmergencyCardDevices()
    End Sub


    ''' <summary>
    ''' Reads each record's six fields from conv_buf in declaration order, all through the one byte
    ''' index starting at 1. This order must match CopyDataForTransmit and the controller layout.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        Dim byte_index As Integer = 1
        For i As Integer = 1 To m_intTableTotalRows
            m_structRowsData = New TableRowData
            ElementConverterA(conv_buf, m_structRowsData.EmergencyData.mDeviceID, DataDirection.FromVelvonoToWin, byte_index)
            ElementConverterA(conv_buf, m_structRowsData.EmergencyData.mDiff, DataDirection.FromVelvonoToWin, byte_index)
            ElementConverterA(conv_buf, m_structRowsData.EmergencyData.mRelayNumber, DataDirection.FromVelvonoToWin, byte_index)
            ElementConverterA(conv_buf, m_structRowsData.EmergencyData.mDay, DataDirection.FromVelvonoToWin, byte_index)
            ElementConverterA(conv_buf, m_structRowsData.EmergencyData.mSlotNumber, DataDirection.FromVelvonoToWin, byte_index)
            ElementConverterA(conv_buf, m_structRowsData.EmergencyData.mOperation, DataDirection.FromVelvonoToWin, byte_index)
            ' The raw controller diff is kept in NonConvertDiff so it can be sent back unchanged,
            ' while mDiff is converted to display units.
            m_structRowsData.NonConvertDiff = m_structRowsData.EmergencyData.mDiff
            m_structRowsData.EmergencyData.mDiff = DiffToView(m_structRowsData.EmergencyData.mDiff)
            m_structRowsData.mRelayGroup = RelayGroup.NONE
            m_structRowsData.mDay = m_structRowsData.EmergencyData.mDay.ToString
            m_structRowsData.mOperate = ""
            ' Rows with no device keep group NONE, an empty operate text and only the day number
            ' as text.
            If m_structRowsData.EmergencyData.mDeviceID <> 0 And m_structRowsData.EmergencyData.mDeviceID <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                m_structRowsData.DeviceName = m_objDevicesGroupsManager.GroupKeyName(m_structRowsData.EmergencyData.mDeviceID)
                m_structRowsData.DisplayName = m_objDevicesGroupsManager.GroupNameForDisplay(m_structRowsData.EmergencyData.mDeviceID) & m_objDevicesGroupsManager.DeviceNumber(m_structRowsData.EmergencyData.mDeviceID)
                m_structRowsData.mRelayGroup = GetDeviceGroup()
                ' Heat and cool rows show no day or operate text. Heat rows also have their
                ' displayed diff sign flipped.
                If m_structRowsData.mRelayGroup = RelayGroup.HEAT Or _
                    m_structRowsData.mRelayGroup = RelayGroup.COOL Then
                    m_structRowsData.mDay = ""
                    m_structRowsData.mOperate = ""
                    If m_structRowsData.mRelayGroup = RelayGroup.HEAT Then
                        m_structRowsData.EmergencyData.mDiff = m_structRowsData.EmergencyData.mDiff * -1
                    End If
                End If
                ' For fan and other rows the stored operation byte is used as an index into the
                ' matching option list, so 0 shows the first option and 1 the second.
                If m_structRowsData.mRelayGroup = RelayGroup.FAN Then
                    m_structRowsData.mOperate = m_listStrMinVentTemp(m_structRowsData.EmergencyData.mOperation)
                End If
                If m_structRowsData.mRelayGroup = RelayGroup.OTHER Then
                    m_structRowsData.mOperate = m_listStrOnOff(m_structRowsData.EmergencyData.mOperation)
                End If
            End If
            m_listStructRowsData.Add(m_structRowsData)
        Next
    End Sub


    ''' <summary>
    ''' Writes every row back to conv_buf in the same field order CopyDataForReceive read them. The
    ''' change to mDiff only affects this local copy of the row, not the list.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim array_byte_index As Integer = 1
        For i As Short = 0 To m_intTableTotalRows - 1
            m_structRowsData = m_listStructRowsData(i)

            ElementConverterA(conv_buf, m_structRowsData.EmergencyData.mDeviceID, DataDirection.FromWinToVelvono, array_byte_index)
            ' Sends the diff in controller units. After an accepted edit ValueValidation sets both
            ' mDiff and NonConvertDiff to the converted value, and otherwise NonConvertDiff still
            ' holds the value received.
            If m_structRowsData.NonConvertDiff <> m_structRowsData.EmergencyData.mDiff Then
                m_structRowsData.EmergencyData.mDiff = m_structRowsData.NonConvertDiff
            End If
            ElementConverterA(conv_buf, m_structRowsData.EmergencyData.mDiff, DataDirection.FromWinToVelvono, array_byte_index)
            ElementConverterA(conv_buf, m_structRowsData.EmergencyData.mRelayNumber, DataDirection.FromWinToVelvono, array_byte_index)
            ElementConverterA(conv_buf, m_structRowsData.EmergencyData.mDay, DataDirection.FromWinToVelvono, array_byte_index)
            ElementConverterA(conv_buf, m_structRowsData.EmergencyData.mSlotNumber, DataDirection.FromWinToVelvono, array_byte_index)
            ElementConverterA(conv_buf, m_structRowsData.EmergencyData.mOperation, DataDirection.FromWinToVelvono, array_byte_index)
        Next
    End Sub

    ''' <summary>
    ''' Preparing image grid presentation
    ''' </summary>
    ''' <param name="dg_display"></param>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Header texts come from language keys. Relay and device name columns are made read-only
        ' below because they describe the channel rather than a setting.
        dg_display.TheDataGrid.Columns(RELAY_COLUMN).HeaderText = Language("PP_R_Layout0")     'Relay or channel number
        dg_display.TheDataGrid.Columns(DEVICE_NAME_COLUMN).HeaderText = Language("PP_R_Layout1")        'Device name
        dg_display.TheDataGrid.Columns(DIFF_COLUMN).HeaderText = Language("PP_P_Venets_Levels2")
        dg_display.TheDataGrid.Columns(DAY_COLUMN).HeaderText = Language("PP_Install_Setup_His_Res12")
        dg_display.TheDataGrid.Columns(OPERATE_COLUMN).HeaderText = Language("PP_Backup_Caption2")

        'setting up column display alignment 
        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.ColumnAlignment(DEVICE_NAME_COLUMN) = DataGridViewContentAlignment.MiddleLeft
        'setting the diff column format
        dg_display.ColumnFormat(DIFF_COLUMN) = "{0:0.0}"

        dg_display.TheDataGrid.Columns(RELAY_COLUMN).ReadOnly = True
        dg_display.TheDataGrid.Columns(DEVICE_NAME_COLUMN).ReadOnly = True

        Try

            ' Per-row cell rules by group. NONE locks and greys diff, day and operate. FAN and
            ' OTHER get a two-option combo box for operate. HEAT and COOL lock day and operate but
            ' leave diff editable. OTHER also locks diff and day.
            For i As Integer = 0 To m_listStructRowsData.Count - 1
                m_structRowsData = m_listStructRowsData(i)
                Select Case m_structRowsData.mRelayGroup
                    Case RelayGroup.NONE
                        dg_display.TheDataGrid.Rows(i).Cells(DIFF_COLUMN).ReadOnly = True
                        dg_display.TheDataGrid.Rows(i).Cells(DAY_COLUMN).ReadOnly = True
                        dg_display.TheDataGrid.Rows(i).Cells(OPERATE_COLUMN).ReadOnly = True
                        dg_display.TheDataGrid.Rows(i).Cells(DIFF_COLUMN).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(i).Cells(DAY_COLUMN).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(i).Cells(OPERATE_COLUMN).Style.BackColor = Color.LightGray
                    Case RelayGroup.FAN
                        dg_display.CellPresentation(i, OPERATE_COLUMN) = New DataGridViewComboBoxCell
                        dg_display.ComboCellList(i, OPERATE_COLUMN) = m_listStrMinVentTemp(0)
                        dg_display.ComboCellList(i, OPERATE_COLUMN) = m_listStrMinVentTemp(1)
                    Case RelayGroup.HEAT
                        dg_display.TheDataGrid.Rows(i).Cells(OPERATE_COLUMN).ReadOnly = True
                        dg_display.TheDataGrid.Rows(i).Cells(DAY_COLUMN).ReadOnly = True
                        dg_display.TheDataGrid.Rows(i).Cells(DAY_COLUMN).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(i).Cells(OPERATE_COLUMN).Style.BackColor = Color.LightGray
                    Case RelayGroup.COOL
                        dg_display.TheDataGrid.Rows(i).Cells(OPERATE_COLUMN).ReadOnly = True
                        dg_display.TheDataGrid.Rows(i).Cells(DAY_COLUMN).ReadOnly = True
                        dg_display.TheDataGrid.Rows(i).Cells(DAY_COLUMN).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(i).Cells(OPERATE_COLUMN).Style.BackColor = Color.LightGray
                    Case RelayGroup.OTHER
                        dg_display.CellPresentation(i, OPERATE_COLUMN) = New DataGridViewComboBoxCell
                        dg_display.ComboCellList(i, OPERATE_COLUMN) = m_listStrOnOff(0)
                        dg_display.ComboCellList(i, OPERATE_COLUMN) = m_listStrOnOff(1)
                        dg_display.TheDataGrid.Rows(i).Cells(DIFF_COLUMN).ReadOnly = True
                        dg_display.TheDataGrid.Rows(i).Cells(DAY_COLUMN).ReadOnly = True
                        dg_display.TheDataGrid.Rows(i).Cells(DIFF_COLUMN).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(i).Cells(DAY_COLUMN).Style.BackColor = Color.LightGray

                End Select
            Next

        Catch ex As Exception
            ' Any failure while styling rows aborts the preparation with False, before the info
            ' label is built.
            Return False
        End Try


        ' The label shows the system low and high diff limits, each formatted to one decimal
        ' place.
        m_strUpperInfoLabelText = Language("PP_Message_Backup") & " - " & Language("PP_Message_Backup1")     'must be a asingle highest value and asingle lowest value
        m_strUpperInfoLabelText &= "  " & String.Format("{0:0.0}", m_objSysEmergencySet.LowDiff) & "  " & Language("PP_Message_Backup2")
        m_strUpperInfoLabelText &= "  " & String.Format("{0:0.0}", m_objSysEmergencySet.HighDiff)

        Return True
    End Function


    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = TOTAL_COLUMNS
    End Sub

    ''' <summary>
    ''' Diff and day are shown only for climate devices, so other and empty rows get blank cells
    ''' there; IsClimateDevicesGroup works on the row just loaded into m_structRowsData.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Try
            Dim iRows As Integer
            For iRows = 0 To m_intTableTotalRows - 1

                m_structRowsData = m_listStructRowsData(iRows)

                dg_table.AddData(m_structRowsData.EmergencyData.mRelayNumber, iRows, RELAY_COLUMN)
                dg_table.AddData(m_structRowsData.DisplayName, iRows, DEVICE_NAME_COLUMN)
                If IsClimateDevicesGroup() Then
                    dg_table.AddData(m_structRowsData.EmergencyData.mDiff, iRows, DIFF_COLUMN)
                    dg_table.AddData(m_structRowsData.mDay, iRows, DAY_COLUMN)
                Else
                    dg_table.AddData("", iRows, DIFF_COLUMN)
                    dg_table.AddData("", iRows, DAY_COLUMN)
                End If
                dg_table.AddData(m_structRowsData.mOperate, iRows, OPERATE_COLUMN)

            Next

        Catch ex As Exception
            ' Errors are logged rather than raised, so a failure leaves the table partly filled.
            WriteErrorToFile("Emergency Setting", "ConvertDataFromStructureToDataTable", 0, 0, ex.ToString)
        End Try

        ' The base class is then given the filled table; ValueValidation restores rejected entries
        ' from help_array.
        MyBase.UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Rejected input is undone by copying the help_array value back into the cell. Accepted input
    ''' is stored in help_array and, where the row's group allows it, in the row record.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim value_min As Object = 0
        Dim value_max As Object = 0
        Dim value_in_place As Object = dg_table(row_num, col_num)
        Dim value_sign As Short = 1

        If value_in_place.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Diff and day must also pass CheckMinus and IsNumeric before any range check is done.
        If (col_num = DIFF_COLUMN Or col_num = DAY_COLUMN) Then
            If CheckMinus(value_in_place) = False Or IsNumeric(value_in_place) = False Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        End If

        m_structRowsData = m_listStructRowsData(row_num)

        Select Case col_num
            Case DIFF_COLUMN    'diff column
                ' Heat diffs are entered as negative values, from DiffToView(-25) up to 0, and
                ' stored with the sign flipped. For example, entering 1.0 on a heat row is out of
                ' range and the previous value comes back. Other groups accept DiffToView(0) to
                ' DiffToView(25).
                If m_structRowsData.mRelayGroup = RelayGroup.HEAT Then
                    value_sign = -1
                    value_max = 0
                    value_min = DiffToView(-25)
                Else
                    value_max = DiffToView(25)
                    value_min = DiffToView(0)
                End If
                If (CheckMinMaxValue(value_in_place, value_min, value_max)) = False Then
                    ShowMinMaxMsg(Language("PB_Message5"), value_min, value_max)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                Else
                    help_array(row_num, col_num) = value_in_place
                    ' Only climate devices store the diff. Both mDiff and NonConvertDiff get the
                    ' transmit-unit value so CopyDataForTransmit sends it as is.
                    If IsClimateDevicesGroup() Then
                        m_structRowsData.EmergencyData.mDiff = DiffToTransmit(value_in_place) * value_sign
                        m_structRowsData.NonConvertDiff = m_structRowsData.EmergencyData.mDiff
                    End If

                End If

            ' Days accept 0 to 999, so 1000 is rejected and 30 is accepted. Only fan rows store
            ' the value, and every fan name is in the climate list, so that check always passes
            ' for them.
            Case DAY_COLUMN 'day column
                value_min = 0
                value_max = 999
                If (CheckMinMaxValue(value_in_place, value_min, value_max)) = False Then
                    ShowMinMaxMsg(Language("PB_Message5"), value_min, value_max)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                Else
                    help_array(row_num, col_num) = value_in_place
                    If (m_structRowsData.mRelayGroup = RelayGroup.FAN And IsClimateDevicesGroup()) Then
                        m_structRowsData.EmergencyData.mDay = value_in_place * value_sign
                    End If

                End If

            ' The operation stored is the chosen text's position in the same list
            ' CopyDataForReceive indexes, so the byte round-trips to the same option.
            Case OPERATE_COLUMN
                If (m_structRowsData.mRelayGroup = RelayGroup.FAN) Then
                    m_structRowsData.EmergencyData.mOperation = m_listStrMinVentTemp.IndexOf(dg_table(row_num, col_num))
                End If
                If (m_structRowsData.mRelayGroup = RelayGroup.OTHER) Then
                    m_structRowsData.EmergencyData.mOperation = m_listStrOnOff.IndexOf(dg_table(row_num, col_num))
                End If

        End Select
        ' m_structRowsData is a copy of the list element, so the edited row must be written back
        ' here or the change would be lost.
        m_listStructRowsData.RemoveAt(row_num)
        m_listStructRowsData.Insert(row_num, m_structRowsData)
    End Sub


    ''' <summary>
    ''' These helpers test the DeviceName of the current scratch row against the group name lists.
    ''' </summary>
    Protected Function IsClimateDevicesGroup() As Boolean
        Return m_listStrobjRelayGroupName.Item(RelayGroup.CLIMATE).Contains(m_structRowsData.DeviceName)
    End Function

    Protected Function IsHeateGroup() As Boolean
        Return m_listStrobjRelayGroupName.Item(RelayGroup.HEAT).Contains(m_structRowsData.DeviceName)
    End Function

    Protected Function IsFanGroup() As Boolean
        Return m_listStrobjRelayGroupName.Item(RelayGroup.FAN).Contains(m_structRowsData.DeviceName)
    End Function

    Protected Function IsCoolGroup() As Boolean
        Return m_listStrobjRelayGroupName.Item(RelayGroup.COOL).Contains(m_structRowsData.DeviceName)
    End Function


    ''' <summary>
    ''' Checks heat, then fan, then cool; any named device found in none of those lists is classed
    ''' OTHER.
    ''' </summary>
    Private Function GetDeviceGroup() As RelayGroup
        If IsHeateGroup() Then Return RelayGroup.HEAT
        If IsFanGroup() Then Return RelayGroup.FAN
        If IsCoolGroup() Then Return RelayGroup.COOL

        Return RelayGroup.OTHER
    End Function


#End Region


    ''' <summary>
    ''' Per-row grid data that wraps the raw record with its group, names and display texts. mDay
    ''' and mOperate hold the texts shown, while EmergencyData keeps the numbers sent.
    ''' </summary>
    Private Structure TableRowData
        Dim EmergencyData As structEmergencySetting      'holding a record for screen
        Dim mRelayGroup As RelayGroup        'holds the relay devices group
        Dim DeviceName As String            'the device name
        Dim DisplayName As String            'the device name for display
        Dim mDay As String                  'day's screen name vary 
        Dim mOperate As String              'operate condition screen name base on control type
        Dim NonConvertDiff As Single        'Holds the original diff value
    End Structure


    ''' <summary>
    ''' Raw record layout. Its size sets m_intRecordSize, and its field order is the order both
    ''' conversion methods read and write.
    ''' </summary>
    Structure structEmergencySetting
        Dim mDeviceID As Integer
        Dim mDiff As Single
        Dim mRelayNumber As Short
        Dim mDay As Short
        Dim mSlotNumber As Byte
        Dim mOperation As Byte
    End Structure

End Class
