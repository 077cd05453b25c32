' Shows the controller's digital input channels as a read-only grid, in one of two layouts chosen
' by the base table version. InitializeTable sizes the buffers for that version. CopyData then
' fills them from conv_buf, SetRowsAndColsNum sets the grid shape, and PrepareGridForDisplay and
' ConvertDataFromStructureToDataTable hand off to the matching version's header setup and cell
' filling. In version 2 each channel record gets a device name from the devices-groups manager. A
' snapshot of the first read backs a lower grid, which shows the card and channel of the selected
' row when the grid is entered or left. A version other than 1 or 2 falls through every Select
' with no action.
Imports DalnoMex

Public Class DigitalSensorsTest
    Inherits cPlatinumProTable

    Private DigitalSensors As DigitalSensorsStruct
    ''' <summary>
    ''' One channel record read in version 2: Pulse is shown as the state and Count as the counter,
    ''' and DeviceName holds the PP_NONE text when the channel has no group.
    ''' </summary>
    Public Structure DigitalSensorsStruct
        Dim Absolute_Channel As Integer
        Dim Pulse As Byte
        Dim Count As Integer
        Dim DeviceName As String
        Dim GroupName As String
    End Structure

    Protected m_listStructDigital As New List(Of Int16)
    ''' <summary>
    ''' Keyed by the shifted Absolute_Channel and rebuilt on every version-2 read;
    ''' UpdateDataGridVer2 expects keys 1 through the channel count.
    ''' </summary>
    Private m_listStructDigitalVer2 As New Dictionary(Of Int16, DigitalSensorsStruct)
    ''' <summary>
    ''' Working record reused for each channel read in CopyDataVer2.
    ''' </summary>
    Protected m_StructDigitalVer2


    ''' <summary>
    ''' Snapshot of the first version-2 read; InitializeTable resets it to Nothing so the next read
    ''' refills it.
    ''' </summary>
    Private m_listForGrid2 As Dictionary(Of Int16, DigitalSensorsStruct)
    Protected m_intChannelNumber As Int16
    Protected m_intCardNumber As Int16
    Protected m_intSlotNumber As Int16
    ''' <summary>
    ''' Absolute channel last shown in the lower grid; UpdateRelayStatus skips the refresh when the
    ''' selected row maps to this same channel.
    ''' </summary>
    Protected m_intCardChannelNumber As Integer
    Private m_intDownGridWidth As Int16
    Private m_strDownGridString As String
    Protected m_objGetStringLengthInPixelFunc As Func(Of String, Int16)
    Protected m_objActualGridWidthFunc As Func(Of Int16)
    ''' <summary>
    ''' Version 1 buffer holding one byte per digital input channel, sized in InitializeTable.
    ''' </summary>
    Private digital() As Byte
    Private Num_DigitalInChannels As Byte

    Public Sub New()
        m_intTableCommandID = 123
        _ShowColumnsHeader = True
        m_boolRefreshTable = True
        m_boolReadTableSizeFromController = True

        m_boolShowDownGrid = True
        ' The lower grid starts as one column and one row, and UpdateRelayStatus overwrites that
        ' single cell with the card and channel text.
        m_objDtForDownGrid = New DataTable
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Rows.Add()
    End Sub

    ''' <summary>
    ''' Describes the lower grid as one centred cell backed by the DataTable built in the
    ''' constructor; each read of the property makes a new GridProperties.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties() As GridProperties
        Get
            DownGridProperties = New GridProperties
            DownGridProperties.TotalColumns = 1
            DownGridProperties.TotalRows = 1
            DownGridProperties.ColumnsAlignment = New List(Of DataGridViewContentAlignment)
            DownGridProperties.ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)
            DownGridProperties.Data = m_objDtForDownGrid
        End Get
    End Property

#Region "Functions"
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Runs after the base initialisation, so memory versions 0 through 7 hide the lower grid
        ' even though the constructor turned it on.
        Select Case m_intMemoryVersion
            Case 0 To 7
                m_boolShowDownGrid = False
            Case Else
                m_boolShowDownGrid = True
        End Select

        Select Case MyBase.Table_Version
            Case 1
                ' Example: 16 channels give digital(0) to digital(15) and a data size of 16 times
                ' the sizeof result for one element.
                Num_DigitalInChannels = m_objConfigurator.TotalDigitalInChannels
                ReDim digital(Num_DigitalInChannels - 1)
                m_intTotalTableDataSize = Num_DigitalInChannels * sizeof(digital(0))
            Case 2 'Version 2 is using after implementing the periodic update of the table and the controller version has increased from 1.2 to 1.3.

                ' Dropping the snapshot here is what lets the next CopyDataVer2 rebuild it for the
                ' current channel set.
                m_listStructDigital.Clear()
                m_listStructDigitalVer2.Clear()
                m_listForGrid2 = Nothing

        End Select
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        Select Case MyBase.Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case 2
                CopyDataVer2(data_direction)
        End Select
    End Sub
    ''' <summary>
    ''' Moves each channel byte in the given direction, in channel order from the first.
    ''' </summary>
    Public Sub CopyDataVer1(data_direction As DataDirection)
        Dim index As Int32
        For index = 0 To Num_DigitalInChannels - 1
            ElementConverter(conv_buf, digital(index), data_direction, index + 1)
        Next
    End Sub
    ''' <summary>
    ''' Reads three fields per channel, always in the Receive direction whatever data_direction
    ''' asks, and passes the same channel value of 1 on every call.
    ''' </summary>
    Public Sub CopyDataVer2(data_direction As DataDirection)
        Dim index As Int32
        Dim channel As Integer = 1
        m_listStructDigitalVer2.Clear()

        Try
            For index = 0 To m_objConfigurator.TotalDigitalInChannels - 1
                m_StructDigitalVer2 = New DigitalSensorsStruct
                ElementConverterA(conv_buf, m_StructDigitalVer2.Absolute_Channel, DataDirection.Receive, channel)
                ElementConverterA(conv_buf, m_StructDigitalVer2.Pulse, DataDirection.Receive, channel)
                ElementConverterA(conv_buf, m_StructDigitalVer2.Count, DataDirection.Receive, channel)
                ' Shifts the read number up by one, so a raw 0 becomes key 1, which is the key
                ' UpdateDataGridVer2 looks up for grid row 0.
                m_StructDigitalVer2.Absolute_Channel += 1
                Dim grp As String
                grp = m_objDevicesGroupsManager.GetGroupsNamesByChannelNumber(TypeOfIO.IN, Lang.English, CARD_KIND.AIO, m_StructDigitalVer2.Absolute_Channel)
                ' An empty group name marks a channel with no assigned device.
                If grp <> "" Then
                    Dim t As DeviceID
                    ' Each lookup has its own Try, so a failure in one leaves that field unset
                    ' without stopping the others.
                    Try
                        t.Addr = m_objDevicesGroupsManager.GetDeviceIDByChannel(TypeOfIO.IN, CARD_KIND.AIO, m_StructDigitalVer2.Absolute_Channel)
                    Catch ex As Exception

                    End Try

                    Try
                        ' The device number is shown shifted up by one, so device number 0 appears
                        ' as the group name followed by 1.
                        m_StructDigitalVer2.DeviceName = m_objDevicesGroupsManager.GroupNameForDisplay(t.Addr) & " " & t.DeviceNumber + 1
                    Catch ex As Exception

                    End Try

                    Try
                        m_StructDigitalVer2.GroupName = m_objDevicesGroupsManager.GroupKeyName(t.Addr)
                    Catch ex As Exception
                    End Try
                Else
                    m_StructDigitalVer2.DeviceName = Language("PP_NONE")
                End If

                ' If a channel number repeats, the first record read is kept and later ones are
                ' dropped.
                If m_listStructDigitalVer2.ContainsKey(m_StructDigitalVer2.Absolute_Channel) = False Then
                    m_listStructDigitalVer2.Add(m_StructDigitalVer2.Absolute_Channel, m_StructDigitalVer2)
                End If
            Next

            ' Filled only on the first read after InitializeTable. Later reads never update it, and
            ' UpdateRelayStatus reads channels from it.
            If m_listForGrid2 Is Nothing Then
                m_listForGrid2 = New Dictionary(Of Short, DigitalSensorsStruct)
                For Each element In m_listStructDigitalVer2
                    m_listForGrid2.Add(element.Key, element.Value)
                Next
            End If

        Catch ex As Exception
            ' Any failure stops the loop and is logged, and the records read so far stay in the
            ' dictionary; if the failure comes before the snapshot step, the snapshot stays
            ' unfilled.
            Utilities.WriteErrorToFile("Pro-Test-Digital", "CopyDataVer2", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' A version other than 1 or 2 adds no formatting and still reports success.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case MyBase.Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case 2
                Return DisplayDataGridVer2(dg_display)
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Numbers the column headers from 1, one per channel, and centres every column.
    ''' </summary>
    Public Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = i + 1
            dg_display.ColumnAlignment(i) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    ''' <summary>
    ''' Four columns: input number, left-aligned sensor name, state and counter, in the same order
    ''' UpdateDataGridVer2 fills them.
    ''' </summary>
    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Analog_Test.In")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Analog_Test.Sensor")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Digital_Test.State")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Digital_Test.Counter")

        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    ''' <summary>
    ''' Version 1 lays the channels across one row, and version 2 gives each channel its own
    ''' four-field row; for example, 8 channels give 1 by 8 in version 1 and 8 by 4 in version 2.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        Select Case MyBase.Table_Version
            Case 1
                m_intTableTotalRows = 1
                m_intTableTotalColumns = Num_DigitalInChannels
            Case 2
                m_intTableTotalRows = m_objConfigurator.TotalDigitalInChannels
                m_intTableTotalColumns = 4
        End Select
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case MyBase.Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case 2
                UpdateDataGridVer2(dg_table)
        End Select
    End Sub
    ''' <summary>
    ''' Depends on SetRowsAndColsNum having set the column count to the buffer length.
    ''' </summary>
    Public Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalColumns - 1
            dg_table.AddData(digital(i), 0, i)
        Next
    End Sub
    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)

        For index As Int32 = 0 To m_intTableTotalRows - 1
            ' Row index maps to key index + 1, so every key from 1 through m_intTableTotalRows
            ' must be present or the lookup throws.
            dg_table.AddData(m_listStructDigitalVer2(index + 1).Absolute_Channel, index, 0)
            dg_table.AddData(m_listStructDigitalVer2(index + 1).DeviceName, index, 1)
            dg_table.AddData(m_listStructDigitalVer2(index + 1).Pulse, index, 2)
            dg_table.AddData(m_listStructDigitalVer2(index + 1).Count, index, 3)
        Next
    End Sub

    ''' <summary>
    ''' Registers the same UpdateRelayStatus handler for both entering and leaving the grid, each
    ''' handled at this level and pointing at cell (0,0).
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))

        Dim TestFileName As New TableGridEventsHandlerDefinition
        TestFileName.GridEvent = DataGridViewEvents.DataGridEnter
        TestFileName.EventHandler = Sub(a) UpdateRelayStatus(CType(a, GridProperties))
        TestFileName.PerformActionInUpperLevel = False
        TestFileName.ActionToPerform = ActionToPerformInUpperLevel.GetDataAndNotifyParent
        TestFileName.ActionColumns = New List(Of Integer)(New Integer() {0})
        TestFileName.ActionRows = New List(Of Integer)(New Integer() {0})
        TestFileName.ActionData = New List(Of Object)(New Object() {0})
        TableGridEventListObject.Add(TestFileName)

        Dim TestFileName2 As New TableGridEventsHandlerDefinition
        TestFileName2.GridEvent = DataGridViewEvents.DataGridLeave
        TestFileName2.EventHandler = Sub(a) UpdateRelayStatus(CType(a, GridProperties))
        TestFileName2.PerformActionInUpperLevel = False
        TestFileName2.ActionToPerform = ActionToPerformInUpperLevel.GetDataAndNotifyParent
        TestFileName2.ActionColumns = New List(Of Integer)(New Integer() {0})
        TestFileName2.ActionRows = New List(Of Integer)(New Integer() {0})
        TestFileName2.ActionData = New List(Of Object)(New Object() {0})
        TableGridEventListObject.Add(TestFileName2)

    End Sub

    Protected Overridable Sub UpdateRelayStatus(GridData As GridProperties)
        ' Only version 2 builds the channel list; a version 1 table has none to show.
        If m_listForGrid2 Is Nothing Then Exit Sub
        ' Selecting row 2 twice looks up key 3 both times, and the lower grid is refreshed only
        ' the first time.
        If m_intCardChannelNumber = m_listForGrid2(GridData.EditedCellRow + 1).Absolute_Channel Then Exit Sub
        m_intCardChannelNumber = m_listForGrid2(GridData.EditedCellRow + 1).Absolute_Channel
        m_intCardNumber = m_objConfigurator.CardEnumNumberByChannel(CARD_KIND.AIO, m_listForGrid2(GridData.EditedCellRow + 1).Absolute_Channel)
        Dim m_objDownGridProperties As New GridProperties
        ' For example, card index 0 and channel 5 give the text "Card: 1  Channel: 5".
        m_strDownGridString = "Card: " & m_intCardNumber + 1 & "  Channel: " & m_intCardChannelNumber
        Me.m_objDtForDownGrid.Rows(0).Item(0) = m_strDownGridString
        m_objDownGridProperties.Data = Me.m_objDtForDownGrid
        Me.m_objDtForDownGrid.Rows(0).Item(0) = m_strDownGridString
        ' The lower-grid callback must be assigned before the grid raises enter or leave.
        Me.m_objUpdateLowerGridMethod(m_objDownGridProperties)
    End Sub

#End Region

End Class
