Imports DalnoMex
''' <summary>
''' Breeder water and feed table with a fixed TOTAL_ROWS rows. Each device cell holds a
''' DeviceFanMode, shown as an image, and a double-click steps it to the next mode.
''' </summary>
Public Class WaterAndFeedBreederVer24
    Inherits WaterFeedLightBaseClassVer24

    'Feeder for Breeder operate with Cycle or continuous feeding
    'Data structure Version 24 has been changed 

    'FeedByWeight:
    'Feed Device and water

    'FeedByQuantity:
    'Silo and feed plus water

    Private m_listIntFeedTarget As List(Of Single)
    Private m_IntFeedTarget As Single
    Private m_intTotalSilo As Int16
    Private m_intTotalAuger As Int16
    Private m_intTotalFeeder As Int16
    Private m_intTotalWater As Int16

    ''' <summary>
    ''' 20 rows. Row keys 0 to 19 are used for the buffer, the grid and m_listRowsData.
    ''' </summary>
    Protected Const TOTAL_ROWS As Int16 = 20
    Protected m_listStrTableDevicesGroupBreeder As List(Of String)
    Private m_listStrColumnsForamtBreeder As Dictionary(Of COLUMN_TYPE, String)
    Protected m_listenumTableDevicesGroupBreeder As List(Of COLUMN_TYPE)
    Protected m_strDayTimeColumnsHeadersBreeder As List(Of String)

    'Breeder data structure below
    'The data is constructed from all water devices, feed devices and auger devices
    'each device is signed with its number (water : <= 12 , feed <= 2 and auger <=12)


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        'Calls the Common Base Objects Initialize
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        'Specific Initialization Done in this class:
        If Not (m_objProgramSetup.AdvanceFeed) Then
            ' The Auger group is listed only without AdvanceFeed. The auger count below is forced
            ' to 0 in the same case, so the record size matches the columns.
            m_listStrTableDevicesGroupBreeder.AddRange({"Water", "Feed", "Auger"})
        Else
            m_listStrTableDevicesGroupBreeder.AddRange({"Water", "Feed"})
        End If
        ' CreateColumnsTemplates reads these headers by the same index as the group list, so the
        ' time columns must sit at positions 0 and 1.
        m_strDayTimeColumnsHeadersBreeder.AddRange({CStr(Language("PP_FromTime")), CStr(Language("PP_ToTime"))})
        m_intTotalWater = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Water", TypeOfIO.Output)
        m_intTotalFeeder = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Feed", TypeOfIO.Output)
        If Not (m_objProgramSetup.AdvanceFeed) Then
            m_intTotalAuger = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Auger", TypeOfIO.Output)
        Else
            m_intTotalAuger = 0
        End If

        'Calculation of Connected devices
        '----------------------------------------------
        m_intTotalConectedDevices = CShort(m_intTotalAuger + m_intTotalWater + m_intTotalFeeder)

        'The columns needed for the spread table
        m_intRecordSize = (Utilities.sizeof(m_structDeviceData.DeviceInfo) + Utilities.sizeof(m_structDeviceData.Value)) * m_intTotalConectedDevices
        ' Unlike the base layout, this record has no Day field: start time, end time, then one
        ' DeviceInfo/Value pair per device. With 3 water, 2 feed and 4 augers that is 9 pairs.
        m_intRecordSize += Utilities.sizeof(m_structDeviceData.StartTime) + Utilities.sizeof(m_structDeviceData.EndTime)
        'Table Global Values
        '-----------------------------------------------
        'Total Record Size
        m_intTotalTableDataSize = m_intRecordSize * CInt(TOTAL_ROWS)
        m_intTableTotalRows = TOTAL_ROWS

        'Define the Members Used for Maintain and Update the Grid Structure
        '-----------------------------------------------------------------------------
        'Initialize Data Array
        m_listRowsData.Clear()
        ' Both lists are cleared so that a repeated initialize does not append to old rows.
        m_listStruct_DeviceData.Clear()

        'Create all template columns that are lead to the feedtime column
        CreateColumnsTemplates()

    End Sub
    ''' <summary>
    ''' Registers one double-click handler. ChangeImages always reads element 0 of the stored list,
    ''' so this handler must be the first one in it.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        'Listen to Grid Events (Enter key for cell properties form...)
        Dim objEventHandler As TableGridEventsHandlerDefinition
        objEventHandler = New TableGridEventsHandlerDefinition
        objEventHandler.GridEvent = DataGridViewEvents.CellDblClicked
        objEventHandler.EventHandler = AddressOf Me.ChangeImages
        objEventHandler.PerformActionInUpperLevel = True
        objEventHandler.ActionToPerform = ActionToPerformInUpperLevel.FireEvent
        ' One-entry placeholder lists. ChangeImages clears them and refills them with the edited
        ' cell and its new image.
        objEventHandler.ActionColumns = New List(Of Integer)({0})
        objEventHandler.ActionRows = New List(Of Integer)({0})
        objEventHandler.ActionData = New List(Of Object)({0})
        'hold also for the object with table commandID
        m_objTableGridEventListObject = TableGridEventListObject
        TableGridEventListObject.Add(objEventHandler)
    End Sub
    ''' <summary>
    ''' Makes one template per time column and one per connected device number in each group. Device
    ''' columns advance byteDevicesCounter, not m_intTableTotalColumns. AddImageCellsToGrid adds the
    ''' device counts to the total later.
    ''' </summary>
    Protected Sub CreateColumnsTemplates()

        ' Never reset between groups, so device column numbers run on across water, feed and
        ' auger. As a Byte it overflows at more than 255 device columns.
        Dim byteDevicesCounter As Byte = 0

        'Init Total Table Columns
        m_intTableTotalColumns = 0

        For byteIndex As Integer = 0 To m_listStrTableDevicesGroupBreeder.Count - 1

            '----------------------------------------------------------------------------------------------------------
            ' *** Step 2: Create the Table Column Information Object For All of the Day and Time Columns  ***
            '----------------------------------------------------------------------------------------------------------

            'Replace also the new ColumnTemplate and enter the struct values
            m_structColumnTemplate = New ColumnTemplate

            m_structColumnTemplate.mColumnType = CType(m_listenumTableDevicesGroupBreeder(byteIndex), COLUMN_TYPE)
            m_structColumnTemplate.mColumnNumber = CShort(m_intTableTotalColumns)
            m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroupBreeder(byteIndex)
            m_structColumnTemplate.mDeviceNumber = -1

            Select Case m_listenumTableDevicesGroupBreeder(byteIndex)
                Case COLUMN_TYPE.FROM_TIME, COLUMN_TYPE.TO_TIME
                    m_structColumnTemplate.mDeviceDisplayName = m_strDayTimeColumnsHeadersBreeder(byteIndex)
                    m_listColumnTemplate.Add(CShort(m_intTableTotalColumns), m_structColumnTemplate)
                    m_structColumnTemplate.mFormat = m_listStrColumnsForamtBreeder(m_listenumTableDevicesGroupBreeder(byteIndex))
                    'count column
                    m_intTableTotalColumns += 1
                Case Else

                    ' A group with no connected device gets no columns at all.
                    If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(m_listStrTableDevicesGroupBreeder(byteIndex), m_listenumTableGroupsTypeOfIO(byteIndex)) Then
                        'create a list of device group
                        m_listGroupConnectedDevices = m_objDevicesGroupsManager.GroupDevicesNumbers(m_listStrTableDevicesGroupBreeder(byteIndex), m_listenumTableGroupsCardsKind(byteIndex), True)

                        For Each devNumber In m_listGroupConnectedDevices
                            m_structColumnTemplate = New ColumnTemplate()
                            m_structColumnTemplate.mColumnType = CType(m_listenumTableDevicesGroupBreeder(byteIndex), COLUMN_TYPE)
                            m_structColumnTemplate.mColumnNumber = CShort(m_intTableTotalColumns + byteDevicesCounter)
                            m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroupBreeder(byteIndex)
                            m_structColumnTemplate.mDeviceID = CInt(m_objDevicesGroupsManager.GroupDeviceIDByDeviceNumber(m_structColumnTemplate.mDeviceName, devNumber, m_listenumTableGroupsTypeOfIO(byteIndex)))
                            ' Display name is the group display name, a space, then the device
                            ' number, for example "<group name> 3".
                            m_structColumnTemplate.mDeviceDisplayName = m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(m_structColumnTemplate.mDeviceID))
                            m_structColumnTemplate.mDeviceDisplayName &= " " & CStr(devNumber)
                            m_structColumnTemplate.mDeviceNumber = devNumber
                            m_listColumnTemplate.Add(CShort(m_intTableTotalColumns + byteDevicesCounter), m_structColumnTemplate)
                            'count column
                            byteDevicesCounter += 1

                        Next


                    End If
            End Select

        Next

    End Sub
    ''' <summary>
    ''' Reads TOTAL_ROWS records in the order CopyDataForTransmit writes them: start time, end time,
    ''' then DeviceInfo/Value for each connected device.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        'Receive data from ddb
        'get the data from the RX buffer
        m_intIndex = 1

        Dim byteRowIndex As Byte

        For byteRowIndex = 0 To TOTAL_ROWS - 1


            'Replace also the new ColumnTemplate and enter the struct values
            m_structRowLayout = New RowLayout(m_listColumnTemplate)
            ' If reading a row throws, the exception is passed on to the caller.
            Try
                'Do special RowLayour handling to 
                'Copy the times from  rx buffer to Data Structure
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.StartTime, DataDirection.FromDDBToObject, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.EndTime, DataDirection.FromDDBToObject, m_intIndex)

                'Create row but pass over the first place of the row for the item (with 0)
                m_structRowLayout.AddColumn(COLUMN_TYPE.FROM_TIME, Utilities.FromNumToTime(m_structDeviceData.StartTime))
                m_structRowLayout.AddColumn(COLUMN_TYPE.TO_TIME, Utilities.FromNumToTime(m_structDeviceData.EndTime))

                'start index is 1 because first column for the item
                For i = 1 To m_intTotalConectedDevices
                    'convert device num from the buffer and enter it to the data structure
                    Utilities.ElementConverterA(conv_buf, m_structDeviceData.DeviceInfo, DataDirection.FromDDBToObject, m_intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structDeviceData.Value, DataDirection.FromDDBToObject, m_intIndex)
                    ' Each device column is keyed by the DeviceInfo read from the buffer.
                    Try
                        m_structRowLayout.AddColumn(m_structDeviceData.DeviceInfo, m_structDeviceData.Value)
                    Catch ex As Exception
                    End Try
                Next
                'Add the row to the data array
                m_listRowsData(byteRowIndex) = m_structRowLayout
            Catch ex As Exception
                Throw
            End Try
        Next byteRowIndex

    End Sub

    ''' <summary>
    ''' The column count is kept as built by CreateColumnsTemplates and AddImageCellsToGrid.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        'Set the correct num of rows and columns
        m_intTableTotalRows = TOTAL_ROWS
        m_intTableTotalColumns = m_intTableTotalColumns

    End Sub
    ''' <summary>
    ''' Adds the image columns first, which raises m_intTableTotalColumns, then sets headers and
    ''' fills the cells. An exception stops the filling, but the grid is still made visible and True
    ''' is returned.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        'Add Cell to Display Grid
        Try
            Dim intColIndex As Integer
            Dim intColIndex2 As Integer
            'For byear presentation you have to add images cells
            AddImageCellsToGrid(dg_display)

            For intColIndex = 0 To m_intTableTotalColumns - 1
                'align to middle
                dg_display.ColumnAlignment(intColIndex) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(intColIndex).HeaderText = m_listColumnTemplate(CShort(intColIndex)).mDeviceDisplayName
            Next

            'Fill the datagrid with images

            For intRowIndex = 0 To TOTAL_ROWS - 1
                ' Columns 0 and 1 are the start and end times. Image cells start at column 2.
                For intColIndex2 = 2 To m_intTableTotalColumns - 1
                    'images are starting after the time cells
                    dg_display.TheDataGrid.Rows(intRowIndex).Cells(intColIndex2) = PutImages(CByte(m_listRowsData(CShort(intRowIndex)).mRowColumnsData(CShort(intColIndex2)).mValue))
                Next

            Next

        Catch ex As Exception

        End Try
        'Make the Grid Visible
        dg_display.TheDataGrid.Visible = True
        Return True

    End Function
    ''' <summary>
    ''' The mode value is used as an index into FanModeImages, so modes 0 to 2 need images at those
    ''' indexes.
    ''' </summary>
    Protected Function PutImages(ByVal FanMode As Byte) As DataGridViewImageCell
        Dim tempImagelist As New ImageList
        Dim ImageCell As New DataGridViewImageCell
        ImageCell.Value = FanModeImages.Images(FanMode)
        Return ImageCell
    End Function
    ''' <summary>
    ''' Steps a device cell None -&gt; Continues -&gt; Cycle -&gt; None, stores the new mode and
    ''' reports the cell and its image through handler 0. For example, Cycle (2) + 1 = 3 is past
    ''' Cycle and wraps to None.
    ''' </summary>
    Protected Sub ChangeImages(ByVal GridData As GridProperties)
        Dim intFeedRowIndex As Integer = GridData.EditedCellRow
        Dim intColumnIndex As Integer = GridData.EditedCellColumn
        Dim feedfanmode As DeviceFanMode
        'Delete old data from the list
        If m_objTableGridEventListObject(0).ActionColumns IsNot Nothing Then
            m_objTableGridEventListObject(0).ActionColumns.Clear()
        End If
        If m_objTableGridEventListObject(0).ActionRows IsNot Nothing Then
            m_objTableGridEventListObject(0).ActionRows.Clear()
        End If
        If CType(m_objTableGridEventListObject(0).ActionData, List(Of Object)) IsNot Nothing Then
            CType(m_objTableGridEventListObject(0).ActionData, List(Of Object)).Clear()
        End If
        'Change the array member
        If intColumnIndex < 2 Then Exit Sub
        feedfanmode = m_listRowsData(CShort(intFeedRowIndex)).mRowColumnsData(CShort(intColumnIndex)).mValue
        m_structRowLayout = m_listRowsData(CShort(intFeedRowIndex))
        ' The row is removed before it is re-added under the same key.
        m_listRowsData.Remove(CShort(intFeedRowIndex))
        feedfanmode += 1
        If feedfanmode > DeviceFanMode.Cycle Then
            feedfanmode = DeviceFanMode.None
        End If
        'change the data
        m_structRowLayout.mRowColumnsData(CShort(intColumnIndex)).mValue = feedfanmode
        m_listRowsData.Add(CShort(intFeedRowIndex), m_structRowLayout)
        'change the grid
        m_listRowsData(CShort(intFeedRowIndex)).mRowColumnsData(CShort(intColumnIndex)).mValue = feedfanmode
        'Updating the Data In The Grid:
        m_objTableGridEventListObject(0).ActionColumns.Add(intColumnIndex)
        m_objTableGridEventListObject(0).ActionRows.Add(intFeedRowIndex)
        'put images
        CType(m_objTableGridEventListObject(0).ActionData, List(Of Object)).Add(PutImages(CByte(feedfanmode)))

    End Sub

    ''' <summary>
    ''' Writes the same record layout that CopyDataForReceive reads. Device values come from column
    ''' keys Feed + n, that is 2 to N+1, skipping the two time columns. With 9 devices that is keys
    ''' 2 to 10.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        'create the data buffer and copy the data buffer to the string
        Dim Feed As Int16 = 1
        Dim intDevicesUpdatedInRow As Integer
        m_intIndex = 1
        ' Any exception stops the writing and is passed on to the caller.
        Try
            For intRowIndex = 0 To TOTAL_ROWS - 1
                m_structRowLayout = m_listRowsData(CShort(intRowIndex))

                'convert the days and time and put it in the ddb
                m_structDeviceData.StartTime = Utilities.FromTimeToNum(m_structRowLayout.GetColumsData("FROM_TIME", 0))
                m_structDeviceData.EndTime = Utilities.FromTimeToNum(m_structRowLayout.GetColumsData("TO_TIME", 1))

                ' Start time is written before end time. This order must match CopyDataForReceive.
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.StartTime, DataDirection.FromObjectToDDB, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.EndTime, DataDirection.FromObjectToDDB, m_intIndex)

                'run between all devices
                For intDevicesUpdatedInRow = 1 To m_intTotalConectedDevices
                    'convert device num from the buffer and enter it to the data structure
                    Utilities.ElementConverterA(conv_buf, m_listRowsData(CShort(intRowIndex)).mRowColumnsData(CShort(Feed + intDevicesUpdatedInRow)).mDeviceID, DataDirection.FromObjectToDDB, m_intIndex)
                    m_structDeviceData.Value = CInt(m_listRowsData(CShort(intRowIndex)).mRowColumnsData(CShort(Feed + intDevicesUpdatedInRow)).mValue)
                    Utilities.ElementConverterA(conv_buf, m_structDeviceData.Value, DataDirection.FromObjectToDDB, m_intIndex)

                Next
            Next intRowIndex
        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Copies every cell value to dg_table at the same row and column position. A row that throws
    ''' is skipped, then the help array is updated.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim intRowIndex As Integer = 0
        Dim intColumnIndex As Integer = 0
        '----MASTER + SLAVE---
        For intRowIndex = 0 To m_listRowsData.Count - 1
            Try

                'Updatuing the DataTable:
                '------------------------
                m_structRowLayout = m_listRowsData(CShort(intRowIndex))
                'Adding and/or Updating the Columns Information:
                '-------------------------------------------
                For intColumnIndex = 0 To m_structRowLayout.mRowColumnsData.Count - 1
                    m_structColumnTemplate = m_structRowLayout.mRowColumnsData(CShort(intColumnIndex))
                    m_structColumnTemplate.mValue = m_structRowLayout.mRowColumnsData(CShort(intColumnIndex)).mValue
                    dg_table.AddData(m_structColumnTemplate.mValue, intRowIndex, intColumnIndex)
                Next intColumnIndex
            Catch

            End Try
        Next intRowIndex
        MyBase.UpdateHelpArray(dg_table)


    End Sub
    ''' <summary>
    ''' One grid column per connected water, feed and auger device, in the same group order as the
    ''' templates. Names are the group name plus a zero-based index, for example "Water0".
    ''' </summary>
    Private Sub AddImageCellsToGrid(ByRef dg_display As datagridDisplay)
        'Add Image cells to the grid
        Try
            Dim intIndex As Integer
            For intIndex = 0 To m_intTotalWater - 1
                dg_display.TheDataGrid.Columns.Add("Water" & CStr(intIndex), CStr(intIndex))
                m_intTableTotalColumns += 1
            Next
            For intIndex = 0 To m_intTotalFeeder - 1
                dg_display.TheDataGrid.Columns.Add("Feed" & CStr(intIndex), CStr(intIndex))
                m_intTableTotalColumns += 1
            Next
            For intIndex = 0 To m_intTotalAuger - 1
                dg_display.TheDataGrid.Columns.Add("Auger" & CStr(intIndex), CStr(intIndex))
                m_intTableTotalColumns += 1
            Next


        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Water::CreateNewGrid")
        End Try
    End Sub


    ''' <summary>
    ''' Per-device mode list and times. Data reads and writes mFanModePerRow by row index, so a row
    ''' must exist in the list before it is used.
    ''' </summary>
    Private Class DeviceDataStruct
        Private mDevice As UInt32
        Private mFanModePerRow As List(Of DeviceFanMode)
        Private mDeviceName As String
        Private mStartTime As Integer
        Private mEndTime As Integer

        Public Sub New(Device As UInt32, WFDataType As DataType, Name As String)
            mDeviceName = Name
            mDevice = Device
            mFanModePerRow = New List(Of DeviceFanMode)
            mStartTime = StartTime
            mEndTime = EndTime
        End Sub

        Public Property Data(Optional ByVal Row As Byte = 0) As Byte
            Get
                Return mFanModePerRow(Row)
            End Get
            Set(ByVal value As Byte)
                mFanModePerRow(Row) = value
            End Set
        End Property

        Public Property Device As UInt32
            Get
                Return mDevice
            End Get
            Set(value As UInt32)
                mDevice = value
            End Set
        End Property

        Public Property StartTime As Integer
            Get
                Return mStartTime
            End Get
            Set(value As Integer)
                mStartTime = value
            End Set
        End Property

        Public Property EndTime As Integer
            Get
                Return mEndTime
            End Get
            Set(value As Integer)
                mEndTime = value
            End Set
        End Property

    End Class
    Private FanModeImages As ImageList

    Private m_structWF_DeviceData As DeviceDataStruct
    Private m_listData As SortedList(Of Integer, Short)
    Private m_intFirstImagesColumnNumber As Integer

    Private m_objTableGridEventListObject As List(Of TableGridEventsHandlerDefinition)
    Private mFanValuePerRow As List(Of Byte)
    Private FanModeIcons() As Icon

    Private Enum DataType As Byte
        FanMode = 0
    End Enum

    ''' <summary>
    ''' These values are stored in the buffer Value field and used as image indexes. ChangeImages
    ''' wraps after Cycle, so a new mode needs both the wrap check and the image list updated.
    ''' </summary>
    Protected Enum DeviceFanMode
        None = 0
        Continues = 1
        Cycle = 2
    End Enum

End Class
