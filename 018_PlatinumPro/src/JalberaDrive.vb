' Keeps the controller table for command 257 as a list of fan records, each with an ID, a device
' address and a drive type. CopyDataForReceive decodes conv_buf into the list, one record per AI
' card channel, and CopyDataForTransmit encodes the list back in the same field order.
' ConvertDataFromStructureToDataTable fills a four-column grid from the list, and UpdateStruct
' writes grid edits back into it. ValueValidation checks a chosen group or fan number against fans
' already connected in that group and numbers used by other rows. The helper lists it uses are
' shared fields, filled at the start of each validation and cleared at its end.
Imports DalnoMex

Public Class JalberaDrive
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Working record reused by every method that walks the list; it holds whichever record was
    ''' last read or written, not a stable value.
    ''' </summary>
    Private m_structMDF As JalberaDriveStruct
    ' Declaration for a LIST that will contain all the data of the records
    Private m_listStructJalberaDrive As List(Of JalberaDriveStruct)

    ''' <summary>
    ''' Display names for FanType, indexed directly by the stored type value.
    ''' </summary>
    Private m_strJalberaDriveType As String()
    ''' <summary>
    ''' These four lists hold fan numbers for ValueValidation: the connected lists come from
    ''' GetConnectedDevices, the Dt lists from other grid rows via GetDtJalberaDriveDevices, and all
    ''' are cleared at the end of each validation.
    ''' </summary>
    Private m_listConnectedTunnelFans As List(Of Short)
    Private m_listDtJalberaDriveTunnelFans As List(Of Short)
    Private m_listDtJalberaDriveExhaustFans As List(Of Short)
    Private m_listConnectedExhaustFans As List(Of Short)
    ''' <summary>
    ''' Connected-fan counts from the devices manager, compared against the number limits in
    ''' ValueValidation.
    ''' </summary>
    Private NumberOfTunnelFansConnectedInGroup As Short
    Private NumberOfExhaustFansConnectedInGroup As Short

    ''' <summary>
    ''' Returns the live list object, so adding or removing entries through it changes what
    ''' CopyDataForTransmit sends.
    ''' </summary>
    ReadOnly Property JalberaDriveList
        Get
            Return m_listStructJalberaDrive
        End Get
    End Property

    Protected Property TableStructData() As Object
        Get
            Return m_structMDF
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    Public Sub New()
        m_listStructJalberaDrive = New List(Of JalberaDriveStruct)
        m_listConnectedTunnelFans = New List(Of Short)
        m_listDtJalberaDriveTunnelFans = New List(Of Short)
        m_listDtJalberaDriveExhaustFans = New List(Of Short)
        m_listConnectedExhaustFans = New List(Of Short)
        m_intTableCommandID = 257
        _ShowColumnsHeader = True
        enable_send_to = True
        m_boolReadTableSizeFromController = True
        ' Record size is measured from the structure layout, so adding or reordering a field in
        ' JalberaDriveStruct changes the size, and the conversion calls must follow the same
        ' order.
        m_intRecordSize = Len(m_structMDF)

        ' ReDim(5) gives six entries, index 0 to 5, matching the 0 to 5 loop over
        ' JalberaDriveTypes in PrepareGridForDisplay.
        ReDim m_strJalberaDriveType(5)
        m_strJalberaDriveType(0) = "VX51HR"
        m_strJalberaDriveType(1) = "VX51HO"
        m_strJalberaDriveType(2) = "VX51HE"
        m_strJalberaDriveType(3) = "VX55HO"
        m_strJalberaDriveType(4) = "VX55HR"
        m_strJalberaDriveType(5) = "VX55HE"
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Protected Overrides Sub CopyDataForReceive()
        Dim i As Integer
        Dim offset As Integer

        ' offset starts at 1 and is passed to each conversion call in turn; the three fields are
        ' read in the same order CopyDataForTransmit writes them.
        offset = 1
        ' Row count equals the number of AI card channels; the list is cleared first so repeated
        ' receives do not accumulate records.
        m_intTableTotalRows = m_objConfigurator.TotalCardChannels(DalnoMex.CARD_KIND.AI)
        m_listStructJalberaDrive.Clear()

        For i = 0 To m_intTableTotalRows - 1
            ' Resetting to Nothing zeroes every field before decoding, so no value carries over
            ' from the previous row.
            m_structMDF = Nothing

            Utilities.ElementConverterA(conv_buf, m_structMDF.FanID, DataDirection.FROM_PC_TO_VARIABLE, offset)
            Utilities.ElementConverterA(conv_buf, m_structMDF.FanDev, DataDirection.FROM_PC_TO_VARIABLE, offset)
            Utilities.ElementConverterA(conv_buf, m_structMDF.FanType, DataDirection.FROM_PC_TO_VARIABLE, offset)

            ' Add stores a copy of the structure, so reusing m_structMDF for the next row leaves
            ' this entry unchanged.
            m_listStructJalberaDrive.Add(m_structMDF)
        Next
    End Sub

    Protected Overrides Sub CopyDataForTransmit()
        Dim i As Integer
        Dim offset As Integer

        offset = 1

        ' Expects the list to hold at least m_intTableTotalRows entries, which CopyDataForReceive
        ' provides by adding one per row; otherwise Item(i) throws ArgumentOutOfRangeException.
        For i = 0 To m_intTableTotalRows - 1
            m_structMDF = m_listStructJalberaDrive.Item(i)

            Utilities.ElementConverterA(conv_buf, m_structMDF.FanID, DataDirection.FROM_VARIABLE_TO_PC, offset)
            Utilities.ElementConverterA(conv_buf, m_structMDF.FanDev, DataDirection.FROM_VARIABLE_TO_PC, offset)
            Utilities.ElementConverterA(conv_buf, m_structMDF.FanType, DataDirection.FROM_VARIABLE_TO_PC, offset)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Dim i As Integer, j As Integer

        ' Column 0 shows FanID and cannot be edited; columns 1 and 3 become combo boxes below,
        ' while column 2 stays a plain cell for the fan number.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_JalberaDrive_FanID")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_JalberaDrive1") & "/" & Language("PP_JalberaDrive2")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_StirFanNumber")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Type")

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.ColumnHeadersHeight = 25

        For i = 0 To m_intTableTotalRows - 1
            dg_display.CellPresentation(i, 1) = New DataGridViewComboBoxCell()
            dg_display.CellPresentation(i, 3) = New DataGridViewComboBoxCell()
        Next

        'Filling the combobox 1 with values
        For i = 0 To m_intTableTotalRows - 1
            ' Each row gets the items PP_JalberaDrive0 to PP_JalberaDrive2. Item 0 is the
            ' "none" text that ConvertDataFromStructureToDataTable shows.
            For j = 0 To 2
                dg_display.Set_ComboCellList(i, 1, Language("PP_JalberaDrive" & j))
            Next
        Next


        For i = 0 To m_intTableTotalRows - 1
            ' Type items are the enum names, while ConvertDataFromStructureToDataTable shows text
            ' from m_strJalberaDriveType, so both must agree in order and spelling for a cell
            ' value to match a combo item.
            For t As DalnoMex.JalberaDriveTypes = 0 To 5
                dg_display.Set_ComboCellList(i, 3, t.ToString)
            Next

        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Only the column count is set here; rows come from the channel count in
        ' CopyDataForReceive.
        m_intTableTotalColumns = 4
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1

            m_structMDF = m_listStructJalberaDrive.Item(i)

            dg_table.AddData(m_structMDF.FanID, i, 0)

            ' A record with no device shows the item 0 text and fan number 0; otherwise the group
            ' name and device number come from the devices manager.
            If m_structMDF.FanDev <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                dg_table.AddData(m_objDevicesGroupsManager.GroupNameForDisplay(m_structMDF.FanDev), i, 1)
                dg_table.AddData(m_objDevicesGroupsManager.DeviceNumber(m_structMDF.FanDev), i, 2)
            Else ' id for none device
                dg_table.AddData(Language("PP_JalberaDrive" & 0), i, 1)
                dg_table.AddData(0, i, 2)
            End If
            ' FanType indexes m_strJalberaDriveType directly, so a received type outside 0 to
            ' 5 throws IndexOutOfRangeException.
            dg_table.AddData(m_strJalberaDriveType(m_structMDF.FanType), i, 3)
        Next
        ' UpdateHelpArray receives the filled table; ValueValidation later reads help_array as the
        ' last accepted value to restore after a rejected edit.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        Dim device_id As DalnoMex.DeviceID

        For i = 0 To m_intTableTotalRows - 1
            ' Items of a List(Of Structure) come back as copies, so the record is edited in
            ' m_structMDF and put back with RemoveAt and Insert at the same index, keeping row
            ' order.
            m_structMDF = m_listStructJalberaDrive.Item(i)
            ' device_id starts from the current address; its group and number are then overwritten
            ' and the combined Addr is written back to FanDev.
            device_id.Addr = m_structMDF.FanDev
            m_listStructJalberaDrive.RemoveAt(i)

            ' The literal "None" marks an unassigned row; it clears the device and resets the type
            ' to 0.
            If (dg_table(i, 1).ToString = "None") Then
                m_structMDF.FanDev = m_objDevicesGroupsManager.NONE_DEVICE_ID
                m_structMDF.FanType = 0
            Else ' an actual device
                ' Spaces are stripped before lookup, e.g. "Tunnel Fan" becomes "TunnelFan", the
                ' same form GetConnectedDevices passes to the devices manager.
                device_id.GroupID = m_objDevicesGroupsManager.GetGroupID(dg_table(i, 1).ToString.Replace(" ", ""), 1)
                ' The grid shows fan numbers from 1 and one is subtracted before storing, e.g. fan
                ' 4 is stored as device number 3.
                device_id.DeviceNumber = CShort(dg_table(i, 2) - 1)
                m_structMDF.FanDev = device_id.Addr
                m_structMDF.FanType = dg_display(i, 3)
            End If
            m_listStructJalberaDrive.Insert(i, m_structMDF)
        Next

    End Sub

    Protected Sub GetConnectedDevices()

        ' Counts and lists are rebuilt from the devices manager on each call; the lists are only
        ' appended to, so they rely on the clear at the end of ValueValidation.
        NumberOfTunnelFansConnectedInGroup = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("TunnelFan", 1)
        NumberOfExhaustFansConnectedInGroup = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("ExhaustFan", 1)

        For i As Integer = 0 To NumberOfTunnelFansConnectedInGroup - 1
            m_listConnectedTunnelFans.Add(m_objDevicesGroupsManager.ConnectedDeviceNumber("TunnelFan", i))
        Next

        For i As Integer = 0 To NumberOfExhaustFansConnectedInGroup - 1
            m_listConnectedExhaustFans.Add(m_objDevicesGroupsManager.ConnectedDeviceNumber("ExhaustFan", i))
        Next
    End Sub

    ''' <summary>
    ''' Collects fan numbers other rows of this grid already use, split by group; the edited row is
    ''' skipped so its own current number does not count as taken.
    ''' </summary>
    Protected Sub GetDtJalberaDriveDevices(ByVal row_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        For i As Integer = 0 To m_intTableTotalRows - 1
            If dg_table(i, 1) = "Tunnel Fan" AndAlso (Not i = row_num) Then
                m_listDtJalberaDriveTunnelFans.Add(dg_table(i, 2))
            ElseIf dg_table(i, 1) = "Exhaust Fan" AndAlso (Not i = row_num) Then
                m_listDtJalberaDriveExhaustFans.Add(dg_table(i, 2))
            End If
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim MinValue = 1
        Dim MaxRow = 0
        ' Exhaust fans are numbered 1 to 20; the tunnel limit depends on the platinum type, 20 for
        ' PT1103 and 30 otherwise.
        Dim MaxValue As Short = 20
        Dim MaxTunnelValue As Short

        Dim index_in_connected_tunnel_fans_list As Short = 0
        Dim index_in_tunnel_fans_list As Short = 0

        If m_enumPlatinumType = DalnoMex.PLATINUM_TYPES.PT1103 Then
            MaxTunnelValue = 20
        Else
            MaxTunnelValue = 30
        End If

        ' Must run before the Select so the lookups see current connections and the other rows'
        ' choices.
        GetConnectedDevices()
        GetDtJalberaDriveDevices(row_num, dg_table)

        Select Case col_num
            ' Choosing a group fills column 2 with the lowest free number; "None" sets it to 0.
            Case 1 ' tunnel or exhaust fan
                Select Case CStr(dg_table(row_num, 1))
                    Case "Exhaust Fan"
                        MaxRow = MaxValue
                        ' When the group already holds MaxValue or more connected fans, only the
                        ' range message is shown and column 2 keeps its value.
                        If NumberOfExhaustFansConnectedInGroup < MaxValue Then
                            For i As Integer = 1 To MaxValue
                                ' List.Find returns the matching element, or 0 when absent, so 0
                                ' from both lists means number i is free. Example: connected
                                ' exhaust fans 1 and 2 plus another row using 3 make i = 1, 2, 3
                                ' taken, so 4 is written. If every number is taken the loop ends
                                ' without changing the cell.
                                index_in_connected_tunnel_fans_list = m_listConnectedExhaustFans.Find(Function(x) x = i)
                                index_in_tunnel_fans_list = m_listDtJalberaDriveExhaustFans.Find(Function(x) x = i)
                                If index_in_connected_tunnel_fans_list = 0 AndAlso index_in_tunnel_fans_list = 0 Then
                                    dg_table(row_num, 2) = i
                                    help_array(row_num, col_num) = i
                                    Exit For
                                End If
                            Next
                        Else
                            Utilities.ShowMinMaxMsg(Language("PP_Message5"), MinValue, MaxRow)
                        End If
                    Case "Tunnel Fan"
                        MaxRow = MaxTunnelValue
                        If NumberOfTunnelFansConnectedInGroup < MaxTunnelValue Then
                            For i As Integer = 1 To MaxTunnelValue
                                index_in_connected_tunnel_fans_list = m_listConnectedTunnelFans.Find(Function(x) x = i)
                                index_in_tunnel_fans_list = m_listDtJalberaDriveTunnelFans.Find(Function(x) x = i)
                                If index_in_connected_tunnel_fans_list = 0 AndAlso index_in_tunnel_fans_list = 0 Then
                                    dg_table(row_num, 2) = i
                                    help_array(row_num, col_num) = i
                                    Exit For
                                End If
                            Next
                        Else
                            Utilities.ShowMinMaxMsg(Language("PP_Message5"), MinValue, MaxRow)
                        End If
                    Case "None"
                        dg_table(row_num, 2) = 0
                End Select


            ' A typed number is checked against the range, then against taken numbers; a rejected
            ' value is replaced by help_array, the last accepted number for this cell.
            Case 2  ' fan number for tunnel or exhaust fan
                Dim value_ As Object = dg_table(row_num, col_num)
                Select Case CStr(dg_table(row_num, 1))
                    Case "Exhaust Fan"
                        MaxRow = MaxValue
                        If value_ <= MaxValue AndAlso value_ >= MinValue Then
                            index_in_connected_tunnel_fans_list = m_listConnectedExhaustFans.Find(Function(x) x = value_)
                            index_in_tunnel_fans_list = m_listDtJalberaDriveExhaustFans.Find(Function(x) x = value_)
                            If index_in_connected_tunnel_fans_list = 0 AndAlso index_in_tunnel_fans_list = 0 Then
                                dg_table(row_num, 2) = value_
                                help_array(row_num, col_num) = value_
                            Else
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                            End If
                        Else
                            Utilities.ShowMinMaxMsg(Language("PP_Message5"), MinValue, MaxRow)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        End If
                    Case "Tunnel Fan"
                        MaxRow = MaxTunnelValue
                        ' Example: on a non-PT1103 type, typing 31 exceeds 30, so the 1 to 30
                        ' message is shown and the previous value is restored.
                        If value_ <= MaxTunnelValue AndAlso value_ >= MinValue Then
                            index_in_connected_tunnel_fans_list = m_listConnectedTunnelFans.Find(Function(x) x = value_)
                            index_in_tunnel_fans_list = m_listDtJalberaDriveTunnelFans.Find(Function(x) x = value_)
                            If index_in_connected_tunnel_fans_list = 0 AndAlso index_in_tunnel_fans_list = 0 Then
                                dg_table(row_num, 2) = value_
                                help_array(row_num, col_num) = value_
                            Else
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                            End If
                        Else
                            Utilities.ShowMinMaxMsg(Language("PP_Message5"), MinValue, MaxRow)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        End If
                    ' A "None" row accepts only 0; any larger value shows a 0 to 0 range message,
                    ' and the cell is forced to 0 either way.
                    Case "None"
                        MaxRow = 0
                        MinValue = 0
                        If value_ > MaxRow Then
                            Utilities.ShowMinMaxMsg(Language("PP_Message5"), MinValue, MaxRow)
                        End If
                        dg_table(row_num, 2) = 0
                End Select
        End Select

        ' GetConnectedDevices and GetDtJalberaDriveDevices only append, so the lists must be
        ' emptied after every validation. Otherwise the next call would see stale numbers.
        m_listConnectedTunnelFans.Clear()
        m_listDtJalberaDriveTunnelFans.Clear()
        m_listDtJalberaDriveExhaustFans.Clear()
        m_listConnectedExhaustFans.Clear()
    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))

    End Sub

    ''' <summary>
    ''' Field order and types set the record layout in conv_buf and the size measured by Len in the
    ''' constructor.
    ''' </summary>
    Private Structure JalberaDriveStruct
        Dim FanID As Short
        Dim FanDev As Integer
        Dim FanType As Short
    End Structure

End Class
