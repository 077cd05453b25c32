Imports System.Management
Imports System.IO
Imports System.IO.Ports
Imports System.Data.SqlClient

Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports System.Drawing

Imports System

Public Class DateTimePickerCell
    Private datagrid As DataGridView
    Private datatable As DataTable
    Private combocount As Integer
    Private comboCellRow() As Integer
    Private comboCellColumn() As Integer
    Private combo As New DateTimePicker

    Public Sub New()

    End Sub

    Public Sub InitializeEmpty()
        datagrid = New DataGridView
        datatable = New DataTable
    End Sub

    Public Sub initialize(ByVal datagrid As DataGridView, ByVal datatable As DataTable)
        Me.datagrid = datagrid
        Me.datatable = datatable
        ' ReDim takes an upper bound, so these arrays hold Rows.Count+1 and Columns.Count+1
        ' slots. combocount indexes both, and CreatePicker grows them when more pickers are
        ' recorded.
        ReDim comboCellRow(datatable.Rows.Count)
        ReDim comboCellColumn(datatable.Columns.Count)
    End Sub

    Public Sub CreatePicker(ByVal row As Integer, ByVal column As Integer)
        Dim width As Integer = datagrid.Rows(row).Cells(column).Size.Width
        Dim height As Integer = datagrid.Rows(row).Cells(column).Size.Height
        ' Every call reuses the single picker instance, so the tag, size and position are
        ' overwritten. Only the row/column arrays remember earlier cells.
        combo.Tag = "c" & combocount.ToString
        If combocount > UBound(comboCellRow) Then ReDim Preserve comboCellRow(combocount)
        If combocount > UBound(comboCellColumn) Then ReDim Preserve comboCellColumn(combocount)
        comboCellRow(combocount) = row
        comboCellColumn(combocount) = column
        combocount += 1
        combo.Size = New Size(width, height)
        datagrid.Controls.Add(combo)
        DrawPicker(combo, row, column)
    End Sub

    Public Sub DrawPicker(ByRef combo As DateTimePicker, ByVal row As Integer, ByVal column As Integer)
        ' A cell whose top has scrolled above the header band is hidden instead of drawn over
        ' the headers.
        If CellY(row, column) < datagrid.ColumnHeadersHeight Then
            combo.Hide()
        Else
            combo.Refresh()
            combo.Show()
            If CellX(row, column) > 0 Then
                combo.Size = New Size(datagrid.Columns(column).Width, datagrid.Rows(row).Height)
                combo.Location = New Point(CellX(row, column) + datagrid.RowHeadersWidth, CellY(row, column))
            End If
            If CellX(row, column) <= 0 Then
                ' This reduces to CellX of the next column, i.e. the still-visible part of a
                ' cell scrolled off to the left. With width 100 and the next column starting
                ' at x=30, the picker is 30 wide.
                combo.Size = New Size(datagrid.Columns(column).Width - (datagrid.Columns(column).Width - CellX(row, column + 1)), datagrid.Rows(row).Height)
                combo.Location = New Point(datagrid.RowHeadersWidth, CellY(row, column))
            End If
            combo.Refresh()
            combo.Show()
        End If
    End Sub

    Private Function CellX(ByVal row As Integer, ByVal column As Integer) As Integer
        Dim x As Integer
        Dim index As Integer = 0
        Dim scrollOffset As Integer
        Dim controlText As String = datagrid.Controls(index).ToString
        'find the horizontal scrollbar and read its value
        Do While InStr(controlText, "HScr") = 0
            controlText = datagrid.Controls(index).ToString
            index += 1
        Loop
        index = InStr(controlText, "Value:") + 7
        ' Reads the scrollbar position by parsing its ToString text. InStr finds the "V" of
        ' "Value:", and +7 skips the six characters of "Value:" plus the following space. Mid
        ' then takes the rest, so the text must end in the number, e.g. "...Value: 40" gives
        ' 40.
        scrollOffset = CInt(Mid(controlText, index))
        If column > 0 Then
            For index = 0 To column - 1
                x += datagrid.Columns(index).Width
            Next
        End If
        x -= scrollOffset
        Return x
    End Function

    Private Function CellY(ByVal row As Integer, ByVal column As Integer) As Integer
        Dim y As Integer
        Dim index As Integer = 0
        Dim scrollOffset As Integer
        Dim controlText As String = datagrid.Controls(index).ToString
        'find the vertical scrollbar and read its value
        Do While InStr(controlText, "VScr") = 0
            controlText = datagrid.Controls(index).ToString
            index += 1
        Loop
        index = InStr(controlText, "Value:") + 7
        scrollOffset = CInt(Mid(controlText, index))
        ' The y position starts below the column headers, so it can be compared with
        ' ColumnHeadersHeight in DrawPicker.
        y = datagrid.Columns(0).HeaderCell.Size.Height
        If row > 0 Then
            For index = 0 To row - 1
                y += datagrid.Rows(index).Height
            Next
        End If
        y -= scrollOffset
        Return y
    End Function

    Public Function comboInControls(ByVal combotag As String) As DateTimePicker
        Dim index As Integer
        Dim searching As Boolean = True
        Dim picker As New DateTimePicker
        While searching
            ' Stops only on a control whose Tag matches. A tag not present among the grid's
            ' controls leaves no exit.
            If datagrid.Controls(index).Tag <> Nothing Then
                If datagrid.Controls(index).Tag.ToString = combotag Then
                    searching = False
                    picker = CType(datagrid.Controls(index), DateTimePicker)
                Else
                    index += 1
                End If
            Else
                index += 1
            End If
        End While
        Return picker
    End Function

    Public Function GetComboCellRow(ByVal number As Integer) As Integer
        Return comboCellRow(number)
    End Function

    Public Function GetComboCellColumn(ByVal number As Integer) As Integer
        Return comboCellColumn(number)
    End Function

    ''' <summary>
    ''' Returns the picker count as text.
    ''' </summary>
    Public ReadOnly Property Count As String
        Get
            Return CStr(combocount)
        End Get
    End Property

    Public Property TheDateTimePicker As DateTimePicker
        Get
            Return combo
        End Get
        Set(ByVal value As DateTimePicker)
            combo = value
        End Set
    End Property
End Class

Public Class datagridFormat
    Private table(,) As String
    Private rowcount As Integer
    Private colcount As Integer

    Public Sub New()

    End Sub

    Public Sub Initialize(ByVal datatable As DataTable)
        rowcount = datatable.Rows.Count
        colcount = datatable.Columns.Count
        ' Upper bounds, so the table has one more row and column than the DataTable.
        ReDim table(rowcount, colcount)
    End Sub

    Default Public Property ColumnFormat(ByVal colnum As Integer) As String
        Get
            ' Reads row 0 only. Use CellFormat when rows may differ.
            Return table(0, colnum)
        End Get
        Set(ByVal value As String)
            Try
                Dim i As Integer
                ' The table bounds are inclusive, so 0 To rowcount covers every row. An
                ' out-of-range colnum throws at the first write and is swallowed, leaving
                ' nothing set.
                For i = 0 To rowcount
                    table(i, colnum) = value
                Next
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public Property RowFormat(ByVal rownum As Integer) As String
        Get
            Return table(rownum, 0)
        End Get
        Set(ByVal value As String)
            Try
                Dim i As Integer
                ' Same as ColumnFormat, across all columns of one row.
                For i = 0 To colcount
                    table(rownum, i) = value
                Next
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public Property CellFormat(ByVal rownum As Integer, ByVal colnum As Integer) As String
        Get
            Return table(rownum, colnum)
        End Get
        Set(ByVal value As String)
            table(rownum, colnum) = value
        End Set
    End Property

    Public Sub Reset()
        ReDim table(0, 0)
    End Sub
End Class

Public Class datagridTable
    Private dt As DataTable

    Public Sub New()

    End Sub

    Public Sub Initialize(ByRef table As DataTable)
        ' Keeps the caller's table reference, so every edit here changes the caller's
        ' DataTable.
        dt = table
    End Sub

    Public Sub AcceptChanges()
        dt.AcceptChanges()
    End Sub

    Public Sub Copy(ByVal table As DataTable)
        ' Merge adds or updates rows by primary key rather than replacing the table's
        ' contents.
        dt.Merge(table)
    End Sub

    Public Sub Reset()
        dt.Reset()
    End Sub

    Public Sub AddRow()
        Try
            Dim newRow As DataRow = dt.NewRow
            dt.Rows.Add(newRow)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub AddRows(ByVal num_of_rows As Integer)
        Dim i As Integer = 0
        For i = 0 To num_of_rows - 1
            AddRow()
        Next
    End Sub

    Public Sub AddColumn(ByVal caption As String)
        Try
            ' A duplicate column name throws DuplicateNameException, which is swallowed and
            ' leaves the column not added.
            dt.Columns.Add(caption)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub AddColumns(ByVal num_of_columns As Integer)
        Try
            Dim i As Integer
            For i = 0 To num_of_columns - 1
                dt.Columns.Add()
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Sub AddData(ByVal data As Object, ByVal row As Integer, Optional ByVal column As Integer = 0)
        Try
            dt.Rows(row)(column) = data
        Catch ex As Exception
        End Try
    End Sub

    Public Sub RemoveRow(ByVal rowNumber As Integer)
        Try
            ' Delete removes a newly added row at once. Otherwise it marks the row Deleted
            ' until AcceptChanges, and reading its values before then throws.
            dt.Rows(rowNumber).Delete()
        Catch ex As Exception
        End Try
    End Sub

    Public Property GetDataTable As DataTable
        Get
            Return dt
        End Get
        Set(ByVal value As DataTable)
            dt = New DataTable
            ' Stores the given reference; the new DataTable on the line above is discarded.
            dt = value
        End Set
    End Property

    Default Public Property Item(ByVal rownum As Integer, Optional ByVal colnum As Integer = 0, Optional ByVal InsertPos As Integer = -1) As Object
        Get
            Return dt.Rows(rownum)(colnum)
        End Get
        Set(ByVal value As Object)
            Try
                ' A non-negative InsertPos inserts a blank row there and writes the value into
                ' it; rownum is then not used.
                If InsertPos >= 0 Then
                    Dim newRow As DataRow = dt.NewRow
                    dt.Rows.InsertAt(newRow, InsertPos)
                    AddData(value, InsertPos, colnum)
                ElseIf dt.Rows(rownum)(colnum).GetType.ToString = "System.DBNull" Then
                    AddData(value, rownum, colnum)
                Else
                    AddData(value, rownum, colnum)
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    ' Other names the tables use for Item.
    Public Property Cell(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As Object
        Get
            Return Item(rownum, colnum, InsertPos)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property Cells(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As Object
        Get
            Return Item(rownum, colnum, InsertPos)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property SetCell(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As Object
        Get
            Return Item(rownum, colnum, InsertPos)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property [Set](ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As Object
        Get
            Return Item(rownum, colnum, InsertPos)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property Value(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As Object
        Get
            Return Item(rownum, colnum, InsertPos)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property Data(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As Object
        Get
            Return Item(rownum, colnum, InsertPos)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property D(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As Object
        Get
            Return Item(rownum, colnum, InsertPos)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property rc(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As Object
        Get
            Return Item(rownum, colnum, InsertPos)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property CellValue(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As Object
        Get
            Return Item(rownum, colnum, InsertPos)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property CellValueVariantAsIs(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As Object
        Get
            Return Item(rownum, colnum, InsertPos)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property ItemFromTable(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As Object
        Get
            Return Item(rownum, colnum, InsertPos)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property TheCellString(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As String
        Get
            Return Item(rownum, colnum, InsertPos).ToString
        End Get
        Set(ByVal value As String)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property CellTextValue(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As String
        Get
            Return Item(rownum, colnum, InsertPos).ToString
        End Get
        Set(ByVal value As String)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    Public Property FromString(ByVal rownum As Integer, ByVal colnum As Integer, Optional ByVal InsertPos As Integer = -1) As String
        Get
            Return Item(rownum, colnum, InsertPos).ToString
        End Get
        Set(ByVal value As String)
            Item(rownum, colnum, InsertPos) = value
        End Set
    End Property

    ''' <summary>
    ''' The lookup name of the value in (rownum, colnum), kept in the next column, where
    ''' GetValueFromGridByName searches (Column3).
    ''' </summary>
    Public Property CellRelatedProperty(ByVal rownum As Integer, ByVal colnum As Integer) As Object
        Get
            Return Item(rownum, colnum + 1)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum + 1) = value
        End Set
    End Property

    ''' <summary>
    ''' The row number of the value in (rownum, colnum), kept two columns on, where
    ''' GetValueFromGridByName reads it.
    ''' </summary>
    Public Property CellRelatedPropertyRowNum(ByVal rownum As Integer, ByVal colnum As Integer) As Object
        Get
            Return Item(rownum, colnum + 2)
        End Get
        Set(ByVal value As Object)
            Item(rownum, colnum + 2) = value
        End Set
    End Property

    Public Function GetValueFromGridByName(ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByRef param_row_number As Integer = 0, Optional ByVal DefaultValue As Object = Nothing) As Object
        Return Utilities.GetValueFromGridByName(Me, param_name, param_index, param_row_number, DefaultValue)
    End Function

    Public Function GetRowNumFromGridByName(ByVal param_name As String, Optional ByVal param_index As Integer = 0, Optional ByVal DefaultValue As Object = Nothing) As Object
        Return Utilities.GetRowNumFromGridByName(Me, param_name, param_index, DefaultValue)
    End Function
End Class

Public Class clsDeviceTablesUIHelper
'helper class used to manipulate data displayed in datagrid and combobox in the treetable-ui control
'clsDeviceIOConfiguration is helper for clsDevicesConfiguration and it's for configuration data
'and hardware devices specific data and settings
'clsDeviceTablesUIHelper is for for clsDevicesConfiguration and used only for UI data purposes
'it's sole porpose is to display specific devices/gorups/item that are available/unavailable
'but it doesn't save connected devices, it's the job of clsDevicesConfiguration
'clsDeviceTablesUIHelper can find missing numbers, validate numbers for devices/gorups/item, person for connection

'implement class logic, for example take gorup X make sure that the gorup did not reached the max allowed device number
'the same for item number, make sure the Y item number is available and not occupied by another item
Private m_objRowData As RowStruct 'used to avoid lots of new objects creation
    'structure to save DeviceID and a bit extra info to be returned
    Private Class RowStruct
        Public ChannelNumber As Short '1 based index
        Public SelectedDeviceNumber As Short '1 based index
        Public DisplayedGroupName As String 'by this you can view group in UI
        Public DeviceID As DeviceID
        Public KeyName As String 'the language independent name
        'for example: Pakal1, Pakal2 will have the haf group name
        Public RowNumber As Integer 'the row of the device relay number in the gui

        Public Sub New()

        End Sub

        Public Sub SetDeviceID(ByVal GroupID As Short, ByVal IOType As DeviceIOType)
            DeviceID.GroupID = GroupID
            DeviceID.IOType = IOType
            DeviceID.DeviceNumber = SelectedDeviceNumber - 1 '0 based as is required by DeviceID
        End Sub
    End Class

    'the main data structure, sorted list of structures by channel
    Private m_listStructRow As New SortedList(Of Short, RowStruct) '<ALeadChannel1,clsGroupStruct>

    'key for this dict is the groupname from configuration, structure is used extensivly by clsDeviceTablesUIHelper
Private m_listGroupsData As Dictionary(Of String, GroupDataForDisplay)

    Private Enum ValidationError
        NO_ERROR = -1
        NO_FREE_NUMBER_AVAILABLE = -2
        MAX_NUMBER_OF_GROUP_VIOLATION = -3
        SELECTED_NUMBER_ALREADY_OCCUPIED = -4
    End Enum

'key = group name(from config), item = sorted set(list) of device numbers in use by connected channels
Public m_listIntNumbersSelected As New SortedList(Of String, SortedSet(Of Short))
    Private m_enumIOType As DeviceIOType

Private m_enumLanguageForDisplay As Lang

Private m_listIntUnAssignChannels As New SortedList(Of Short, Short) 'list of unassigned channels, also keep the row in the datagrid(value)
Private m_listIntFreedChannels As New SortedSet(Of Short) 'list of channels that where freed from the original assigned channels from config
Private m_listIntOriginalAssignChannels As New SortedSet(Of Short) 'list of real original assign channels from config
    Private NONE_DEVICE_ID As Integer
    Private m_intExtansionFirstChannelNumber As Short

Public Sub New(ByVal GroupsData As Dictionary(Of String, GroupDataForDisplay), _
                   ByVal IOType As DeviceIOType, ByVal LanguageForDisplay As Lang, _
                   ByVal NoneDeviceID As Integer, ByVal FirstExistChannel As Integer, ByVal LastExistChannel As Integer, _
                   ByVal NotExistRelays As List(Of Integer))

    'default values for the device and the group the 1st item
    Dim channelNumber As Short = 1
    Dim index As Integer = 0
    'copy so the changes will not affect original data
    Me.CopyGroupDataForDisplay(GroupsData)

    Me.m_enumIOType = IOType
    m_enumLanguageForDisplay = LanguageForDisplay

    ' Group key names, ordered by GroupID.
    AllGroupsName = (From x In m_listGroupsData.Values Order By x.GroupID Select x.GroupKeyName).ToList

    'all existing channels start as unassigned, the missing relays are skipped
    index = 0
    ' Gives existing channels consecutive grid rows, skipping missing relays. With channels
    ' 1..5 and NotExistRelays {3}, the rows are 1->0, 2->1, 4->2, 5->3.
    For i As Integer = FirstExistChannel To LastExistChannel Step 1
        If NotExistRelays.Contains(i) = False Then
            m_listIntUnAssignChannels.Add(i, index)
            index += 1
        End If
    Next

    ' Returned by SelectedDeviceIDByChannel for channels freed from the configured assignment.
    Me.NONE_DEVICE_ID = NoneDeviceID 'for IsNothing() checks
End Sub

Private Sub CopyGroupDataForDisplay(ByVal GroupsData As Dictionary(Of String, GroupDataForDisplay))
    'key = group name(from config), item = GroupData(ID/Language/MaxDevices/AvailableNumbersS/... )
    Me.m_listGroupsData = New Dictionary(Of String, GroupDataForDisplay)

    Dim NewGroupContainer As GroupDataForDisplay
    For Each item As KeyValuePair(Of String, GroupDataForDisplay) In GroupsData
        'add new group list,hashset,strings
        NewGroupContainer = New GroupDataForDisplay
        NewGroupContainer.GroupAvialableNumbersForConnect.AddRange(item.Value.GroupAvialableNumbersForConnect)
        NewGroupContainer.GroupID = item.Value.GroupID
        NewGroupContainer.GroupKeyName = item.Value.GroupKeyName
        NewGroupContainer.GroupLangaugeNames.AddRange(item.Value.GroupLangaugeNames)
        NewGroupContainer.GroupMaxDevices = item.Value.GroupMaxDevices
        'add the new instance to the new dictionary under the originary device name
        Me.m_listGroupsData.Add(item.Key, NewGroupContainer)
    Next
End Sub

Public Sub AssignChannel(ByVal Channel As Integer, ByVal GroupName As String, _
                         ByVal DeviceNumber As Short, ByVal RowNumber As Short, _
                         Optional ByVal FromConfig As Boolean = False)

    'note: device id groupid saved in config starting at 0
    'if data is comming from the config file then, then no to assume order of activation in config is
    'organized by either relay number or serial number... so orgaqnize it our self!

    m_objRowData = New RowStruct

    ' SortedSet.Add ignores a duplicate number. The sorted-list Add further down throws if
    ' Channel is already assigned, so callers must remove the channel first.
    If Me.m_listIntNumbersSelected.ContainsKey(GroupName) Then
        Me.m_listIntNumbersSelected(GroupName).Add(DeviceNumber)
    Else 'add list of items
        Me.m_listIntNumbersSelected.Add(GroupName, New SortedSet(Of Short)(New Short() {DeviceNumber}))
    End If

    Me.m_listGroupsData(GroupName).GroupAvialableNumbersForConnect.Remove(DeviceNumber) 'change the available numbers
    ' The display language is used as an index into GroupLangaugeNames. A group with too few
    ' names switches the field to Lang.KEY, and that sticks for all later lookups too.
    If Me.m_listGroupsData(GroupName).GroupLangaugeNames.Count <= Me.m_enumLanguageForDisplay Then
        Me.m_enumLanguageForDisplay = Lang.KEY
    End If
    m_objRowData.DisplayedGroupName = Me.m_listGroupsData(GroupName).GroupLangaugeNames(Me.m_enumLanguageForDisplay)

    ' An empty name in the chosen language falls back to entry 0.
    If m_objRowData.DisplayedGroupName = "" Then
        m_objRowData.DisplayedGroupName = Me.m_listGroupsData(GroupName).GroupLangaugeNames(0)
    End If

    m_objRowData.KeyName = GroupName
    m_objRowData.ChannelNumber = Channel
    m_objRowData.RowNumber = RowNumber
    m_objRowData.SelectedDeviceNumber = DeviceNumber
    m_objRowData.SetDeviceID(Me.m_listGroupsData(GroupName).GroupID, Me.m_enumIOType)

    'leave the sorting to the sortedlist
    Me.m_listStructRow.Add(Channel, m_objRowData)
    'remove the channel from the list of unassigned channels
    Me.m_listIntUnAssignChannels.Remove(Channel)

    If FromConfig = True Then
        ' Only channels assigned from configuration are tracked, so unassigning them later
        ' marks them as freed.
        Me.m_listIntOriginalAssignChannels.Add(Channel)
    End If
End Sub

Public Function UnAssignChannel(ByVal Channel As Integer) As Boolean
    Dim GroupName As String
    Dim DeviceNumber As Short = 0
    If Me.m_listStructRow.ContainsKey(Channel) Then
        'sanity - if for some reason the key is correct then both values comming from
        'the config file
        GroupName = Me.m_listStructRow(Channel).KeyName
        ' DeviceID holds the number 0 based, so +1 restores the 1-based number that is put
        ' back as available.
        DeviceNumber = Me.m_listStructRow(Channel).DeviceID.DeviceNumber + 1
        'update avaialbe list and device count
        Me.m_listIntNumbersSelected(GroupName).Remove(DeviceNumber)
        Me.m_listGroupsData(GroupName).GroupAvialableNumbersForConnect.Add(DeviceNumber)
        ' Re-sorting keeps index 0 as the lowest free number for
        ' GetGroupNextAvailableDeviceNumber.
        Me.m_listGroupsData(GroupName).GroupAvialableNumbersForConnect.Sort()
        ' Restores the channel's original grid row, which was kept on assignment.
        Me.m_listIntUnAssignChannels.Add(Channel, Me.m_listStructRow(Channel).RowNumber)
        'if this channel was one of the original assigned then add to the m_listIntFreedChannels list
        'note: remove and add to gui will be outside code managed by ShortGroupAndRelay_Event
        If Me.m_listIntOriginalAssignChannels.Contains(Channel) Then
            Me.m_listIntFreedChannels.Add(Channel)
        End If
        Me.m_listStructRow.Remove(Channel)
        Return True
    Else
        'sanity test failed
        Return False
    End If
End Function


''' <summary>
''' Returns either a 1-based device number (positive) or a negative ValidationError code.
''' Callers tell them apart by sign.
''' </summary>
Public Function AssignChannelAndGetNextDeviceNumber(ByVal RequestedChannel As Short, _
                                ByVal DisplayedGroupName As String, ByVal RowNumber As Integer) As Short
    Dim NextDeviceNumber As Short = 0
    Dim GroupName As String
    If Me.m_listStructRow.ContainsKey(RequestedChannel) Then
        'if the channel exists but the we are switching groups b/w channels
        'then we get again the name to avoid channel jumbling
        GroupName = Me.m_listStructRow(RequestedChannel).KeyName
    Else
        GroupName = GetGroupKeyNameByGroupDisplayName(DisplayedGroupName)
    End If
    'we check if the group key belong to the displayed name, it's important when switching
    'between items or groups
    If GroupName <> DisplayedGroupName Then
        GroupName = GetGroupKeyNameByGroupDisplayName(DisplayedGroupName)
    End If
    'note: the key name keep the connection b/w the gorup and the ios control, if the dispalyed name cange, doesn't matter
    '1 based index!!!
    If Me.m_listGroupsData(GroupName).GroupAvialableNumbersForConnect.Count = 0 Then
        'error code = max number of group reached
        Return ValidationError.NO_FREE_NUMBER_AVAILABLE
    End If
    'test if channel is in use, if so this it's either not an switching of item but change of group
    'or a change of selected device number from the deivce combobox
    If ChannelInuse(RequestedChannel) = True Then
        'remove the channel from the existing list, unless the group did not change
        m_objRowData = Me.m_listStructRow(RequestedChannel)
        ' Same group on an already assigned channel returns NO_ERROR (-1) and leaves the
        ' device number unchanged.
        If m_objRowData.DisplayedGroupName = DisplayedGroupName Then
            Return ValidationError.NO_ERROR
        End If
        ' The row is removed here so that AssignChannel can add the channel again without a
        ' duplicate-key error.
        Me.m_listStructRow.Remove(RequestedChannel)
        Me.m_listIntNumbersSelected(m_objRowData.KeyName).Remove(m_objRowData.SelectedDeviceNumber)
        Me.m_listGroupsData(m_objRowData.KeyName).GroupAvialableNumbersForConnect.Add(m_objRowData.SelectedDeviceNumber)
        Me.m_listGroupsData(m_objRowData.KeyName).GroupAvialableNumbersForConnect.Sort()
    End If

    NextDeviceNumber = Me.GetGroupNextAvailableDeviceNumber(GroupName)
    'now re-assign the channel with the new group/item/device number
    Me.AssignChannel(RequestedChannel, GroupName, NextDeviceNumber, RowNumber)
    Return NextDeviceNumber
End Function

''' <summary>
''' NewDeviceNumber arrives as text and is converted to Short for the set and list lookups.
''' </summary>
Public Function ReplaceChannelDeviceNumber(ByVal Channel As Short, ByVal NewDeviceNumber As String) As Short
    m_objRowData = Me.m_listStructRow(Channel)
    If Me.m_listIntNumbersSelected(m_objRowData.KeyName).Contains(NewDeviceNumber) = True Then
        'validate the new device number is not in use
        Return ValidationError.SELECTED_NUMBER_ALREADY_OCCUPIED
    ElseIf DeviceNumberOfGroupIsAvailable(m_objRowData.KeyName, NewDeviceNumber) = False Then
        Return ValidationError.SELECTED_NUMBER_ALREADY_OCCUPIED
    ElseIf Me.m_listGroupsData(m_objRowData.KeyName).GroupMaxDevices < NewDeviceNumber Then
        Return ValidationError.MAX_NUMBER_OF_GROUP_VIOLATION
    Else
        'remove the odl one from the used list and entry from mains sortedlist
        Me.m_listStructRow.Remove(Channel)
        Me.m_listIntNumbersSelected(m_objRowData.KeyName).Add(NewDeviceNumber)
        Me.m_listIntNumbersSelected(m_objRowData.KeyName).Remove(m_objRowData.SelectedDeviceNumber)
        'move the avaialabel device numbers from the new selected number to the old selected number
        'and sort list of available numbers
        Me.m_listGroupsData(m_objRowData.KeyName).GroupAvialableNumbersForConnect.Remove(NewDeviceNumber)
        Me.m_listGroupsData(m_objRowData.KeyName).GroupAvialableNumbersForConnect.Add(m_objRowData.SelectedDeviceNumber)
        Me.m_listGroupsData(m_objRowData.KeyName).GroupAvialableNumbersForConnect.Sort()
        'save values, recalc DeviceID and add entry back to sorted list
        m_objRowData.SelectedDeviceNumber = NewDeviceNumber
        ' Recomputes the 0-based DeviceNumber from the new selection and keeps the group and
        ' IO type.
        m_objRowData.SetDeviceID(m_objRowData.DeviceID.GroupID, m_objRowData.DeviceID.IOType)
        Me.m_listStructRow.Add(Channel, m_objRowData)
        Return ValidationError.NO_ERROR
    End If
End Function

''' <summary>
''' Throws if the group has no free numbers. AssignChannelAndGetNextDeviceNumber checks Count =
''' 0 before calling.
''' </summary>
Public Function GetGroupNextAvailableDeviceNumber(ByVal GroupName As String) As Short
    'there's no overflow test here, the caller must test answer < GroupMaxDevices
    'along with ValidationError.NO_FREE_NUMBER_AVAILABLE
    Return Me.m_listGroupsData(GroupName).GroupAvialableNumbersForConnect(0)
End Function

Public Function ChannelInuse(ByVal Channel As Short) As Boolean
    Return Me.m_listStructRow.Keys.Contains(Channel)
End Function

Public Function GroupMaxDevices(ByVal GroupName As String) As Short
    Return Me.m_listGroupsData(GroupName).GroupMaxDevices
End Function

Public Function GroupMaxDevices(ByVal Channel As Short) As Short
    Return Me.m_listGroupsData(Me.m_listStructRow(Channel).KeyName).GroupMaxDevices
End Function

Public Function SelectedGroupNameByChennel(ByVal Channel As Short) As String
    Return Me.m_listStructRow(Channel).DisplayedGroupName
End Function

Public Function SelectedDeviceNumberByChannel(ByVal Channel As Short) As Short
    Return Me.m_listStructRow(Channel).SelectedDeviceNumber
End Function

''' <summary>
''' A channel that is neither assigned nor freed falls through and returns the default 0.
''' </summary>
Public Function SelectedDeviceIDByChannel(ByVal Channel As Short) As Integer
    If Me.m_listStructRow.ContainsKey(Channel) Then
        Return Me.m_listStructRow(Channel).DeviceID.GetRealNumberID()
    ElseIf Me.m_listIntFreedChannels.Contains(Channel) Then
        Return Me.NONE_DEVICE_ID
    End If
End Function

Public Function SelectedRelayNCValueByChannel(ByVal Channel As Short) As Byte
End Function


Public Function NumberOfConnectedChannels() As Short
    Return Me.m_listStructRow.Count
End Function

Public Function ConnectedChannels() As SortedSet(Of Short)
    Return New SortedSet(Of Short)(Me.m_listStructRow.Keys)
End Function

''' <summary>
''' Keys are ascending, so Index is the position in channel order, not a channel number.
''' </summary>
Public Function Channel(ByVal Index As Short) As Short
    Return Me.m_listStructRow.Keys(Index)
End Function

Public Function ChannelRowNumber(ByVal Channel As Short) As Short
    Return Me.m_listStructRow(Channel).RowNumber
End Function

Public Function DeviceNumberOfGroupIsAvailable(ByVal GroupName As String, ByVal DeviceNumber As Short) As Boolean
    ' A group with no selected numbers yet treats every number as available.
    If Me.m_listIntNumbersSelected.ContainsKey(GroupName) = False Then
        Return True
    ElseIf Me.m_listIntNumbersSelected(GroupName).Contains(DeviceNumber) = False Then
        Return True
    Else
        Return False
    End If
End Function

Public Function GetGroupKeyNameByGroupDisplayName(ByVal GroupDisplayName As String) As String
    ' Looks up the current display language first, then entry 1. Returns "" when neither
    ' matches.
    Dim GroupStruct As GroupDataForDisplay = (From groupitem In Me.m_listGroupsData.Values Where groupitem.GroupLangaugeNames(Me.m_enumLanguageForDisplay) = GroupDisplayName).FirstOrDefault
    'makes sure the first match is taken regardless of language. it's important that the group DisplayedGroupName names
    'remains unique in all languages
    If IsNothing(GroupStruct) Then
        GroupStruct = (From groupitem In Me.m_listGroupsData.Values Where groupitem.GroupLangaugeNames(1) = GroupDisplayName).FirstOrDefault
    End If
    If IsNothing(GroupStruct) = True Then
        Return ""
    Else
        Return GroupStruct.GroupKeyName
    End If
End Function

Public Function GetUnAssignChannels() As SortedSet(Of Short)
    Return New SortedSet(Of Short)(Me.m_listIntUnAssignChannels.Keys)
End Function

Public Function GetUnAssignChannelRowNumber(ByVal channel As Short) As Short
    ' Throws if the channel is currently assigned, because only unassigned channels are keys
    ' here.
    Return Me.m_listIntUnAssignChannels.Item(channel)
End Function

Public Property AllGroupsName As List(Of String)


End Class
