' Lays out the water-and-feed schedule tables: how many device columns each row has, the byte size
' of each record exchanged with the controller, and the order of column headers. WaterAndFeedNew
' reads device counts from the devices-group manager and then inserts extra columns into the base
' class's four parallel column lists before building column templates. WaterAndFeedBreeder keeps
' its own column lists and 20 rows. It reads each record from conv_buf as a start time, an end
' time and one (device, value) pair per device, and writes records back in the same order. Its
' cells show fan-mode images, and clicking a cell cycles the mode.
Imports System.Drawing
Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMex.Constants
Imports DalnoMex.DATA_START_BYTE
Imports DalnoMex.MEMORY_POSITIONS


Partial Public Class WaterAndFeedNew
    Inherits WaterFeedLightBaseClassNew

    Private m_listIntFeedTarget As List(Of Single)
    Private m_IntFeedTarget As Single
    ''' <summary>
    ''' Silo count, used in place of augers when feeding by quantity.
    ''' </summary>
    Private m_intTotalSilo As Short
    ''' <summary>
    ''' Auger count. It is left unset when augers are excluded for scale-fed controllers.
    ''' </summary>
    Private m_intTotalAuger As Short
    Private m_intTotalFeeder As Short
    Private m_intTotalWater As Short

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Only devices connected as relative-control outputs are counted. Each counted device adds
        ' one (DeviceInfo, Value) pair to every record.
        m_intTotalWater = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Water", TypeOfIO.RelativeControl)
        m_intTotalFeeder = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Feed", TypeOfIO.RelativeControl)

        ' Feeding not by quantity adds augers to the record. Feeding by quantity adds silos
        ' instead, so the record layout depends on this setting.
        If m_objProgramSetup.FeedByQuantity = FeedTypeByQuantity.NotByQuantity Then
            If m_intMemoryVersion >= 18 Then
                Select Case m_enumPlatinumType
                    ' On these four controller types with memory version 18 or later, augers are
                    ' counted only when no feed scale is used. With a scale, augers add no bytes
                    ' to the record.
                    Case ControllerType.Platinum_40ai_24ao_8aux1_sil, ControllerType.Platinum_80ai_24ao_8aux1_sil, _
                        ControllerType.Platinum_120ai_24ao_8aux1_sil, ControllerType.Platinum_80ai_40ao_8aux1_sil
                        If m_objProgramSetup.FeedScaleFlag = False Then
                            m_intTotalAuger = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Auger", TypeOfIO.RelativeControl)
                        End If
                    Case Else
                        m_intTotalAuger = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Auger", TypeOfIO.RelativeControl)
                End Select
            Else
                m_intTotalAuger = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Auger", TypeOfIO.RelativeControl)
            End If
            m_intTotalConectedDevices = m_intTotalAuger + m_intTotalWater + m_intTotalFeeder
            ' Example: 2 water, 1 feed and 1 auger give 4 devices, so this part of the record is 4
            ' times the combined size of DeviceInfo and Value.
            m_intRecordSize = (Utilities.sizeof(m_structDeviceData.DeviceInfo) + Utilities.sizeof(m_structDeviceData.Value)) * m_intTotalConectedDevices
        Else
            ' Silos use the group's maximum device count as input-only devices, not the number
            ' connected. Every possible silo slot therefore takes space in the record.
            m_intTotalSilo = m_objDevicesGroupsManager.MaxDevicesInGroup("Silo", TypeOfIO.InputOnly)
            m_intTotalConectedDevices = m_intTotalSilo + m_intTotalWater + m_intTotalFeeder
            m_intRecordSize = (Utilities.sizeof(m_structDeviceData.DeviceInfo) + Utilities.sizeof(m_structDeviceData.Value)) * m_intTotalConectedDevices
        End If
        ' Each record ends with a fixed header: the Day, StartTime and EndTime fields. The table
        ' holds 50 such records, which is why the total data size is 50 times the record size.
        m_intRecordSize = m_intRecordSize + Utilities.sizeof(m_structDeviceData.Day) + Utilities.sizeof(m_structDeviceData.StartTime) + Utilities.sizeof(m_structDeviceData.EndTime)
        m_intTotalTableDataSize = m_intRecordSize * 50


        ''''' FEED BY QUANITY IS FALSE: INSERT THE AUGER COLUMN IN W&F TABLE, ELSE INSERT LIST OF SILOS    
        If m_objProgramSetup.FeedByQuantity <> FeedTypeByQuantity.NotByQuantity Then

            ' In quantity mode a TO_TIME column goes in at position 2. The same index is used in
            ' all four parallel lists so they stay aligned column by column.
            m_intEndTimeColumn = 2
            m_listStrTableDevicesGroup.Insert(m_intEndTimeColumn, "TO_TIME")
            m_listenumTableDevicesGroup.Insert(m_intEndTimeColumn, COLUMN_TYPE.TO_TIME)
            m_listenumTableGroupsTypeOfIO.Insert(m_intEndTimeColumn, TypeOfIO.NotAssigned)
            m_listenumTableGroupsCardsKind.Insert(m_intEndTimeColumn, CARD_KIND.NONE)


            ' "Feed" is looked up after the TO_TIME insert, so the index already reflects that
            ' shift. If "Feed" is absent, IndexOf returns -1 and the silos go in at position 0.
            m_intIndex = m_listStrTableDevicesGroup.IndexOf("Feed") + 1
            ' Every silo is inserted at the same index, so the silo columns end up together,
            ' directly after Feed. Because they are identical, their order does not matter.
            For iIndex As Short = 1 To m_intTotalSilo
                m_listStrTableDevicesGroup.Insert(m_intIndex, "Silo")
                m_listenumTableDevicesGroup.Insert(m_intIndex, COLUMN_TYPE.SILO)
                m_listenumTableGroupsTypeOfIO.Insert(m_intIndex, TypeOfIO.InputOnly)
                m_listenumTableGroupsCardsKind.Insert(m_intIndex, CARD_KIND.ANALOG_INPUT)
            Next
        Else
            m_intIndex = m_listStrTableDevicesGroup.IndexOf("Feed") + 1
            If m_intMemoryVersion >= 18 Then
                Select Case m_enumPlatinumType
                    Case ControllerType.Platinum_40ai_24ao_8aux1_sil, ControllerType.Platinum_80ai_24ao_8aux1_sil, _
                        ControllerType.Platinum_120ai_24ao_8aux1_sil, ControllerType.Platinum_80ai_40ao_8aux1_sil
                        If m_objProgramSetup.FeedScaleFlag = False Then
                            m_listStrTableDevicesGroup.Insert(m_intIndex, "Auger")
                            m_listenumTableDevicesGroup.Insert(m_intIndex, COLUMN_TYPE.AUGER)
                        End If
                    Case Else
                        m_listStrTableDevicesGroup.Insert(m_intIndex, "Auger")
                        m_listenumTableDevicesGroup.Insert(m_intIndex, COLUMN_TYPE.AUGER)
                End Select
            Else
                m_listStrTableDevicesGroup.Insert(m_intIndex, "Auger")
                m_listenumTableDevicesGroup.Insert(m_intIndex, COLUMN_TYPE.AUGER)
            End If
            ' The IO type and card kind for the auger slot are given as relay outputs, matching
            ' how augers were counted above.
            m_listenumTableGroupsTypeOfIO.Insert(m_intIndex, TypeOfIO.RelativeControl)
            m_listenumTableGroupsCardsKind.Insert(m_intIndex, CARD_KIND.RELAY)
        End If


        ' The row count matches the 50 records used for the data size.
        m_intTableTotalRows = 50
        m_listRowsData.Clear()

        ' Column templates are built only after all the column lists have their final order.
        CreateColumnsTemplates()

    End Sub

End Class

Public Class WaterAndFeedBreeder
    Inherits WaterFeedLightBaseClassNew

    ''' <summary>
    ''' Feed-target fields carried alongside the per-group device counts.
    ''' </summary>
    Private m_listIntFeedTarget As List(Of Single)
    Private m_IntFeedTarget As Single
    Private m_intTotalSilo As Short
    Private m_intTotalAuger As Short
    Private m_intTotalFeeder As Short
    Private m_intTotalWater As Short

    ''' <summary>
    ''' Row count of the breeder table. It is used by the display and conversion loops, while other
    ''' methods use the literal 20.
    ''' </summary>
    Protected Const TOTAL_ROWS As Short = 20
    ''' <summary>
    ''' Group names that drive CreateColumnsTemplates. They are filled in InitializeTable according
    ''' to whether advance feed is on.
    ''' </summary>
    Protected m_listStrTableDevicesGroupBreeder As List(Of String)
    Private m_listStrColumnsForamtBreeder As Dictionary(Of COLUMN_TYPE, String)
    Protected m_listenumTableDevicesGroupBreeder As List(Of COLUMN_TYPE)
    ''' <summary>
    ''' Headers for the time columns, looked up by the same index as the group list.
    ''' </summary>
    Protected m_strDayTimeColumnsHeadersBreeder As List(Of String)

    ''' <summary>
    ''' Image list indexed by fan-mode value in PutImages. Mode 0, 1 or 2 picks the image at that
    ''' position.
    ''' </summary>
    Private FanModeImages As ImageList
    Private m_structWF_DeviceData As DeviceDataStruct
    Private m_listData As SortedList(Of Integer, Short)
    Private m_intFirstImagesColumnNumber As Integer
    ''' <summary>
    ''' The caller's event list, kept so ChangeImages can write its result into the definition
    ''' registered here.
    ''' </summary>
    Private m_objTableGridEventListObject As List(Of TableGridEventsHandlerDefinition)
    Private mFanValuePerRow As List(Of Byte)
    Private FanModeIcons As Icon()

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Without advance feed, Auger is a table group and augers are counted. With advance feed
        ' they are left out of both the columns and the record.
        If m_objProgramSetup.AdvanceFeed = False Then
            m_listStrTableDevicesGroupBreeder.AddRange(New String() {"Water", "Feed", "Auger"})
        Else
            m_listStrTableDevicesGroupBreeder.AddRange(New String() {"Water", "Feed"})
        End If

        m_strDayTimeColumnsHeadersBreeder.AddRange(New String() {Language("PP_FromTime"), Language("PP_ToTime")})

        m_intTotalWater = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Water", TypeOfIO.RelativeControl)
        m_intTotalFeeder = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Feed", TypeOfIO.RelativeControl)

        If m_objProgramSetup.AdvanceFeed = False Then
            m_intTotalAuger = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("Auger", TypeOfIO.RelativeControl)
        Else
            ' Forced to zero so that no auger pairs are expected in the record.
            m_intTotalAuger = 0
        End If
        m_intTotalConectedDevices = m_intTotalAuger + m_intTotalWater + m_intTotalFeeder
        m_intRecordSize = (Utilities.sizeof(m_structDeviceData.DeviceInfo) + Utilities.sizeof(m_structDeviceData.Value)) * m_intTotalConectedDevices

        ' Unlike WaterAndFeedNew, the breeder record has no Day field. Each record is a start
        ' time, an end time, then the device pairs.
        m_intRecordSize = m_intRecordSize + Utilities.sizeof(m_structDeviceData.StartTime) + Utilities.sizeof(m_structDeviceData.EndTime)
        m_intTotalTableDataSize = 20 * m_intRecordSize
        m_intTableTotalRows = 20

        m_listRowsData.Clear()
        ' Both row stores are emptied so that receiving again does not add duplicate keys to
        ' m_listRowsData.
        m_listStruct_DeviceData.Clear()
        CreateColumnsTemplates()

    End Sub

    ''' <summary>
    ''' Registers a single cell-click handler that calls ChangeImages and asks the upper level to
    ''' perform a click action. The action lists start with one zero entry each: New Integer(0) {}
    ''' is a one-element array.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim objTableGridEventsHandleDefinition As New TableGridEventsHandlerDefinition
        objTableGridEventsHandleDefinition.GridEvent = DataGridViewEvents.CellClick
        objTableGridEventsHandleDefinition.EventHandler = AddressOf ChangeImages
        objTableGridEventsHandleDefinition.PerformActionInUpperLevel = True
        objTableGridEventsHandleDefinition.ActionToPerform = ActionToPerformInUpperLevel.Click
        objTableGridEventsHandleDefinition.ActionColumns = New List(Of Integer)(New Integer(0) {})
        objTableGridEventsHandleDefinition.ActionRows = New List(Of Integer)(New Integer(0) {})
        objTableGridEventsHandleDefinition.ActionData = New List(Of Object)(New Object() {0})
        ' ChangeImages always reads Item(0) of this list, so it assumes this definition is the
        ' first one in it.
        m_objTableGridEventListObject = TableGridEventListObject
        TableGridEventListObject.Add(objTableGridEventsHandleDefinition)
    End Sub

    ''' <summary>
    ''' Builds one template per time column and one per connected device. Columns are numbered in
    ''' order of the group list.
    ''' </summary>
    Protected Sub CreateColumnsTemplates()

        m_intTableTotalColumns = 0

        Dim intStartTimeColumnNumber As Byte = 0
        Dim iIndex As Integer
        For iIndex = 0 To m_listStrTableDevicesGroupBreeder.Count - 1
            m_structColumnTemplate = New ColumnTemplate
            m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroupBreeder.Item(iIndex)
            m_structColumnTemplate.mColumnNumber = m_intTableTotalColumns
            m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroupBreeder.Item(iIndex)
            m_structColumnTemplate.mDeviceNumber = -1
            ' Time columns take their header from the day/time header list and use the column
            ' format for their type. They advance m_intTableTotalColumns and skip the device
            ' lookup.
            Select Case m_listenumTableDevicesGroupBreeder.Item(iIndex)

                Case COLUMN_TYPE.DAY, COLUMN_TYPE.TO_TIME

                    m_structColumnTemplate.mDeviceDisplayName = m_strDayTimeColumnsHeadersBreeder.Item(iIndex)
                    m_listColumnTemplate.Add(m_intTableTotalColumns, m_structColumnTemplate)
                    m_structColumnTemplate.mFormat = m_listStrColumnsForamtBreeder.Item(m_listenumTableDevicesGroupBreeder.Item(iIndex))
                    m_intTableTotalColumns += 1
                    Continue For

                Case Else

            End Select
            ' Groups with no connected device add no columns.
            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(m_listStrTableDevicesGroupBreeder.Item(iIndex), m_listenumTableGroupsTypeOfIO.Item(iIndex)) = True Then
                m_listGroupConnectedDevices = m_objDevicesGroupsManager.GroupDevicesNumbers(m_listStrTableDevicesGroupBreeder.Item(iIndex), m_listenumTableGroupsCardsKind.Item(iIndex), True)
                For Each itmGroupDevice As Short In m_listGroupConnectedDevices
                    m_structColumnTemplate = New ColumnTemplate
                    m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroupBreeder.Item(iIndex)
                    ' Device columns are numbered after the time columns using a running offset,
                    ' since m_intTableTotalColumns is not advanced here. Example: with two time
                    ' columns, 2 water and 1 feed device, the device columns are 2, 3 and 4.
                    m_structColumnTemplate.mColumnNumber = m_intTableTotalColumns + intStartTimeColumnNumber
                    m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroupBreeder.Item(iIndex)
                    m_structColumnTemplate.mDeviceID = m_objDevicesGroupsManager.GroupDeviceIDByDeviceNumber(m_structColumnTemplate.mDeviceName, itmGroupDevice, m_listenumTableGroupsTypeOfIO.Item(iIndex))
                    m_structColumnTemplate.mDeviceDisplayName = m_objDevicesGroupsManager.GroupNameForDisplay(m_structColumnTemplate.mDeviceID)
                    ' The header is the group's display name followed by the device number, for
                    ' example "Water 1".
                    m_structColumnTemplate.mDeviceDisplayName &= " " & itmGroupDevice
                    m_structColumnTemplate.mDeviceNumber = itmGroupDevice
                    m_listColumnTemplate.Add(m_intTableTotalColumns + intStartTimeColumnNumber, m_structColumnTemplate)
                    intStartTimeColumnNumber += 1
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads 20 records from conv_buf in transmit order, starting at offset 1. m_intIndex is the
    ''' running position passed to each conversion call.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        m_intIndex = 1
        Dim intRowIndex As Integer
        Dim iDevicesIndex As Integer
        For intRowIndex = 0 To 19
            m_structRowLayout = New RowLayout(m_listColumnTemplate)
            Try
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.StartTime, DataDirection.ByteArrayToDataType, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.EndTime, DataDirection.ByteArrayToDataType, m_intIndex)

                ' The start and end times are stored under keys -2 and -1, separate from the
                ' device keys.
                m_structRowLayout.AddColumn(-2, Utilities.FromNumToTime(m_structDeviceData.StartTime))
                m_structRowLayout.AddColumn(-1, Utilities.FromNumToTime(m_structDeviceData.EndTime))

                For iDevicesIndex = 1 To m_intTotalConectedDevices
                    Utilities.ElementConverterA(conv_buf, m_structDeviceData.DeviceInfo, DataDirection.ByteArrayToDataType, m_intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structDeviceData.Value, DataDirection.ByteArrayToDataType, m_intIndex)

                    ' A device pair that cannot be added is dropped, but the rest of the row is
                    ' kept.
                    Try
                        m_structRowLayout.AddColumn(m_structDeviceData.DeviceInfo, m_structDeviceData.Value)
                    Catch ex As Exception
                    End Try
                Next iDevicesIndex
                ' If reading a row fails before this line, that row key is not added. The display
                ' and transmit loops then fail on their lookups of that row.
                m_listRowsData.Add(intRowIndex, m_structRowLayout)
            Catch ex As Exception

            End Try
        Next intRowIndex
    End Sub

    ''' <summary>
    ''' Fixes the row count at 20 and keeps the column count as it is.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 20
        m_intTableTotalColumns = m_intTableTotalColumns
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            Dim intColIndex, intRowIndex As Integer


            ' This runs before the header loop. Each grid column it adds also raises
            ' m_intTableTotalColumns, so the loops below use the enlarged count.
            AddImageCellsToGrid(dg_display)
            For intColIndex = 0 To m_intTableTotalColumns - 1

                dg_display.ColumnAlignment(intColIndex) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns.Item(intColIndex).HeaderText = m_listColumnTemplate.Item(intColIndex).mDeviceDisplayName
            Next


            For intRowIndex = 0 To TOTAL_ROWS - 1
                ' Columns 0 and 1 hold times. Every later cell becomes an image chosen by the
                ' cell's fan-mode value.
                For intColIndex = 2 To m_intTableTotalColumns - 1
                    dg_display.TheDataGrid.Rows.Item(intRowIndex).Cells(intColIndex) = PutImages(CByte(m_listRowsData.Item(intRowIndex).mRowColumnsData.Item(intColIndex).mValue))
                Next intColIndex
            Next intRowIndex
        Catch ex As Exception
        End Try
        dg_display.TheDataGrid.Visible = True
        Return True
    End Function

    ''' <summary>
    ''' Wraps the fan-mode image in a new image cell. A value outside the image list's range raises
    ''' an error from the Images indexer.
    ''' </summary>
    Protected Function PutImages(ByVal FanMode As Byte) As DataGridViewImageCell
        Dim ImageList1 As New ImageList
        Dim ImageCell As New DataGridViewImageCell
        ImageCell.Value = FanModeImages.Images(FanMode)
        Return ImageCell
    End Function

    ''' <summary>
    ''' Handles a click by cycling the clicked cell's fan mode. The new image is passed back through
    ''' event definition 0 so the upper level can apply it.
    ''' </summary>
    Protected Sub ChangeImages(ByVal GridData As GridProperties)
        Dim iRowIndex As Integer = GridData.EditedCellRow
        Dim intColnIndex As Integer = GridData.EditedCellColumn
        ' The previous click's column, row and image are cleared first, so the upper level only
        ' sees the current click.
        If Not m_objTableGridEventListObject.Item(0).ActionColumns Is Nothing Then
            m_objTableGridEventListObject.Item(0).ActionColumns.Clear()
        End If
        If Not m_objTableGridEventListObject.Item(0).ActionRows Is Nothing Then
            m_objTableGridEventListObject.Item(0).ActionRows.Clear()
        End If
        If Not m_objTableGridEventListObject.Item(0).ActionData Is Nothing Then
            m_objTableGridEventListObject.Item(0).ActionData.Clear()
        End If

        ' Clicks on the two time columns (0 and 1) change nothing and leave the action lists
        ' empty.
        If intColnIndex > 1 Then
            Dim ActionValue As DeviceFanMode = CInt(m_listRowsData.Item(iRowIndex).mRowColumnsData.Item(intColnIndex).mValue)
            m_structRowLayout = m_listRowsData.Item(iRowIndex)
            ' The row is taken out of the sorted list and added back under the same key once its
            ' value is updated.
            m_listRowsData.Remove(iRowIndex)
            ActionValue = ActionValue + 1
            ' Modes cycle None, Continues, Cycle, then back to None. Example: mode 2 plus 1 gives
            ' 3, which is above 2 and wraps to None.
            If ActionValue > 2 Then
                ActionValue = DeviceFanMode.None
            End If
            m_structRowLayout.mRowColumnsData.Item(intColnIndex).mValue = ActionValue
            m_listRowsData.Add(iRowIndex, m_structRowLayout)

            m_listRowsData.Item(iRowIndex).mRowColumnsData.Item(intColnIndex).mValue = ActionValue
            ' Column, row and image cell are given together so the upper level can replace that
            ' one grid cell.
            m_objTableGridEventListObject.Item(0).ActionColumns.Add(intColnIndex)
            m_objTableGridEventListObject.Item(0).ActionRows.Add(iRowIndex)
            m_objTableGridEventListObject.Item(0).ActionData.add(PutImages(ActionValue))
        End If

    End Sub

    ''' <summary>
    ''' Writes the 20 rows back into conv_buf in the same order that CopyDataForReceive reads them:
    ''' start, end, then an ID and a mode for each device.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim iFanMode As Short
        ' Device i sits at column 1 + i. For example, the first device is at column 2, just after
        ' the two time columns.
        Dim intActualColumnInGrid As Short = 1

        m_intIndex = 1
        Try
            For intRowIndex As Integer = 0 To 19
                m_structRowLayout = m_listRowsData.Item(intRowIndex)
                m_structDeviceData.StartTime = Utilities.FromTimeToNum(m_structRowLayout.GetColumsData("FROM_TIME", 0))
                m_structDeviceData.EndTime = Utilities.FromTimeToNum(m_structRowLayout.GetColumsData("TO_TIME", 1))
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.StartTime, DataDirection.DataTypeToByteArray, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.EndTime, DataDirection.DataTypeToByteArray, m_intIndex)

                For iDevicesIndex As Integer = 1 To m_intTotalConectedDevices
                    Utilities.ElementConverterA(conv_buf, m_listRowsData.Item(intRowIndex).mRowColumnsData(intActualColumnInGrid + iDevicesIndex).mDeviceID, DataDirection.DataTypeToByteArray, m_intIndex)
                    ' The mode is written as a Short, which sets how many bytes each value takes
                    ' in the record.
                    iFanMode = CShort(m_listRowsData.Item(intRowIndex).mRowColumnsData(intActualColumnInGrid + iDevicesIndex).mValue)
                    Utilities.ElementConverterA(conv_buf, iFanMode, DataDirection.DataTypeToByteArray, m_intIndex)
                Next iDevicesIndex
            Next intRowIndex
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies every stored cell value into the data table at the same row and column.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim Rowindex As Integer
        For rowIndex = 0 To TOTAL_ROWS - 1
            Try
                m_structRowLayout = m_listRowsData.Item(rowIndex)
                For ColIndex As Integer = 0 To m_structRowLayout.mRowColumnsData.Count - 1
                    m_structColumnTemplate = m_structRowLayout.mRowColumnsData.Item(ColIndex)
                    m_structColumnTemplate.mValue = m_structRowLayout.mRowColumnsData.Item(ColIndex).mValue
                    dg_table.AddData(m_structColumnTemplate.mValue, rowIndex, ColIndex)
                Next ColIndex
            Catch ex As Exception

            End Try
        Next
        ' The base class updates its help array after all rows have been copied.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Adds one grid column per water, feed and auger device, in that order. Columns are named like
    ''' "Water0" and take the device's zero-based index as their header text.
    ''' </summary>
    Private Sub AddImageCellsToGrid(ByRef dg_display As datagridDisplay)
        Try
            Dim intIndex As Integer
            For intIndex = 0 To m_intTotalWater - 1
                dg_display.TheDataGrid.Columns.Add("Water" & intIndex, CStr(intIndex))
                m_intTableTotalColumns += 1
            Next
            For intIndex = 0 To m_intTotalFeeder - 1
                dg_display.TheDataGrid.Columns.Add("Feed" & intIndex, CStr(intIndex))
                m_intTableTotalColumns += 1
            Next
            For intIndex = 0 To m_intTotalAuger - 1
                dg_display.TheDataGrid.Columns.Add("Auger" & intIndex, CStr(intIndex))
                m_intTableTotalColumns += 1
            Next
        Catch ex As Exception
            ' A failure is shown in a message box, and any columns added before it stay in the
            ' grid.
            MessageBox.Show(ex.Message, "Water::CreateNewGrid")
        End Try
    End Sub

#Region "*********************LOCAL CLASSES****************************"

    ''' <summary>
    ''' Holds one device's ID, name, start and end times, and its fan mode for each row.
    ''' </summary>
    Private Class DeviceDataStruct
        Private mDevice As UInteger
        Private mFanModePerRow As List(Of DeviceFanMode)
        Private mDeviceName As String
        Private mStartTime As Short
        Private mEndTime As Short

        Sub New(ByVal Device As UInteger, ByVal WFDataType As DataType, ByVal Name As String)
            mDeviceName = Name
            mDevice = Device
            mFanModePerRow = New List(Of DeviceFanMode)
            mStartTime = StartTime
            mEndTime = EndTime
        End Sub

        Property Device As UInteger
            Get
                Return mDevice
            End Get
            Set(ByVal value As UInteger)
                mDevice = value
            End Set
        End Property

        Property StartTime As Short
            Get
                Return mStartTime
            End Get
            Set(ByVal value As Short)
                mStartTime = value
            End Set
        End Property

        Property EndTime As Short
            Get
                Return mEndTime
            End Get
            Set(Value As Short)
                mEndTime = Value
            End Set
        End Property

        ''' <summary>
        ''' Row-indexed default property that reads and writes the fan mode as a Byte. The row must
        ''' already exist in the list.
        ''' </summary>
        Default Property Data(ByVal Row As Byte) As Byte
            Get
                Return mFanModePerRow.Item(Row)
            End Get
            Set(ByVal value As Byte)
                mFanModePerRow(Row) = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Fan-mode values. They are also the image positions in FanModeImages and the values cycled by
    ''' ChangeImages.
    ''' </summary>
    Protected Enum DeviceFanMode
        None = 0
        [Continues] = 1
        [Cycle] = 2
    End Enum


    Private Enum DataType As Byte
        FanMode
    End Enum

#End Region

End Class

''' <summary>
''' A water-and-feed table sent with command ID 216. Its table layout comes unchanged from
''' WaterAndFeedNew.
''' </summary>
Public Class WaterAndFeedQuantityNew
    Inherits WaterAndFeedNew

    Public Sub New()
        ' The command ID is set in the constructor so it is in place before the table is
        ' initialized or transmitted.
        MyBase.m_intTableCommandID = 216
    End Sub

End Class
