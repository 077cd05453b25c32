' Defines a schedule table: each row holds a day, a start time, an optional end time, and one
' value per connected device. The table moves data between the raw buffer conv_buf, per-row
' RowLayout objects, and the display grid. CreateColumnsTemplates must build m_listColumnTemplate
' first, because every RowLayout resolves its cells against that shared template.
' CopyDataForReceive parses the buffer into m_listRowsData, and
' ConvertDataFromStructureToDataTable copies those rows into the grid. CopyDataForTransmit writes
' the rows back into the buffer in the same field order, using m_intIndex as the shared cursor
' from position 1.
Imports System.Windows.Forms
Imports DalnoMex

Public Class WaterFeedLightBaseClassNew
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Both buffer loops handle exactly this many rows. Transmit reads every key from 0 to 49 of
    ''' m_listRowsData with no Try, so a missing row throws KeyNotFoundException there.
    ''' </summary>
    Protected Const TABLE_TOTAL_ROWS As Int16 = 50
    ''' <summary>
    ''' These fixed column keys are passed to GetColumsData, which requires both the device name and
    ''' the column number to match.
    ''' </summary>
    Protected Const DAY_COLUMN As Byte = 0
    Protected Const FROM_TIME_COLUMN As Byte = 1
    Protected Const TO_TIME_COLUMN As Byte = 2
    ''' <summary>
    ''' Used as the column number for every TO_TIME lookup in CopyDataForTransmit.
    ''' </summary>
    Protected m_intEndTimeColumn As Byte
    ''' <summary>
    ''' Maps row index 0-49 to the parsed row. It is filled by CopyDataForReceive and read by the
    ''' grid conversion and by transmit.
    ''' </summary>
    Protected m_listRowsData As Dictionary(Of Int16, RowLayout)
    Protected m_listStruct_DeviceData As Dictionary(Of Int16, RowLayout)
    Protected m_structRowLayout As RowLayout
    Protected m_strDayTimeColumnsHeaders As List(Of String)
    Protected m_enumDeviceByColumn As SortedList(Of Int16, UInt32)
    Protected m_intTableTotalDevices As Int16
    Protected m_listTableConnectedDevices As Dictionary(Of String, List(Of Int16))
    Protected m_listGroupConnectedDevices As List(Of Int16)
    Protected m_structColumnTemplate As ColumnTemplate
    Protected m_listColumnTemplate As Dictionary(Of Int16, ColumnTemplate)

    ''' <summary>
    ''' These four lists are read with the same group index in CreateColumnsTemplates, so they must
    ''' be parallel and the same length.
    ''' </summary>
    Protected m_listStrTableDevicesGroup As List(Of String)
    Protected m_listenumTableDevicesGroup As List(Of COLUMN_TYPE)
    Protected m_listenumTableGroupsTypeOfIO As List(Of TypeOfIO)
    Protected m_listenumTableGroupsCardsKind As List(Of CARD_KIND)

    ''' <summary>
    ''' Cursor into conv_buf, set to 1 before each pass. Every ElementConverterA call receives this
    ''' same variable, and the code never adds to it between fields.
    ''' </summary>
    Protected m_intIndex As Int16
    Protected m_listDevicesValues As Object
    ''' <summary>
    ''' Looked up with Item for every group's column type. A type with no entry throws
    ''' KeyNotFoundException. The value "CheckBox" makes PrepareGridForDisplay use checkbox cells.
    ''' </summary>
    Private m_listStrColumnsForamt As Dictionary(Of COLUMN_TYPE, String)
    Protected m_structDeviceData As structDeviceData
    ''' <summary>
    ''' Number of DeviceInfo/Value pairs stored after the day/time fields of each buffer row.
    ''' </summary>
    Protected m_intTotalConectedDevices As Short

    ''' <summary>
    ''' Header order is Day, From, To; the plug-in table gets no To header. CreateColumnsTemplates
    ''' indexes this list by group index, so day/time groups must come first in the group list and
    ''' in this order.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If m_enumPlatinumType = ePlatinumTableId.Feed_And_Light_PlugIn Then
            m_strDayTimeColumnsHeaders.AddRange(New String() {CType(Language.Item("PP_Day"), String), CType(Language.Item("PP_FromTime"), String)})
        Else
            m_strDayTimeColumnsHeaders.AddRange(New String() {CType(Language.Item("PP_Day"), String), CType(Language.Item("PP_FromTime"), String), CType(Language.Item("PP_ToTime"), String)})
        End If

    End Sub

    ''' <summary>
    ''' Appends one template per displayed column, numbered from 0 in creation order, and leaves
    ''' m_intTableTotalColumns as the count. Dictionary.Add throws on an existing key, so this must
    ''' run against an empty m_listColumnTemplate.
    ''' </summary>
    Protected Sub CreateColumnsTemplates()
        Dim _deviceNumber As System.Int16
        Dim _siloNum As Byte
        m_intTableTotalColumns = 0
        _siloNum = 1

        For _indexConnectedGroup As Integer = 0 To m_listStrTableDevicesGroup.Count - 1
            m_structColumnTemplate = New ColumnTemplate
            m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroup.Item(_indexConnectedGroup)
            m_structColumnTemplate.mColumnNumber = m_intTableTotalColumns
            m_structColumnTemplate.mFormat = m_listStrColumnsForamt.Item(m_listenumTableDevicesGroup.Item(_indexConnectedGroup))
            m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroup.Item(_indexConnectedGroup)
            ' Day and time columns keep number -1 and the default device ID. AddColumn finds them
            ' by their negative column type instead.
            m_structColumnTemplate.mDeviceNumber = -1

            Select Case m_listenumTableDevicesGroup.Item(_indexConnectedGroup)
                Case COLUMN_TYPE.DAY, COLUMN_TYPE.FROM_TIME, COLUMN_TYPE.TO_TIME
                    ' Example: with groups DAY, FROM_TIME, TO_TIME at indexes 0, 1 and 2, they get
                    ' headers PP_Day, PP_FromTime and PP_ToTime.
                    m_structColumnTemplate.mDeviceDisplayName = m_strDayTimeColumnsHeaders.Item(_indexConnectedGroup)
                    m_listColumnTemplate.Add(m_intTableTotalColumns, m_structColumnTemplate)
                    m_intTableTotalColumns += 1

                ' Each SILO group entry adds a single column, and only when feeding by quantity.
                ' _siloNum counts across SILO entries, so three entries become silos 1, 2 and 3,
                ' displayed as "<group name> 1" and so on.
                Case COLUMN_TYPE.SILO
                    If m_objProgramSetup.FeedByQuantity Then
                        m_structColumnTemplate = New ColumnTemplate
                        m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroup.Item(_indexConnectedGroup)
                        m_structColumnTemplate.mColumnNumber = m_intTableTotalColumns
                        m_structColumnTemplate.mFormat = m_listStrColumnsForamt.Item(m_listenumTableDevicesGroup.Item(_indexConnectedGroup))
                        m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroup.Item(_indexConnectedGroup)
                        ' Silo IDs are resolved as Modbus input registers by silo number, unlike
                        ' the other devices, which are resolved through their group's IO type.
                        m_structColumnTemplate.mDeviceID = CInt(m_objDevicesGroupsManager.ToDeviceID(m_structColumnTemplate.mDeviceName, _siloNum, DeviceIOType.MODBUS_INPUT_REGISTER))
                        m_structColumnTemplate.mDeviceDisplayName = m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(m_structColumnTemplate.mDeviceID))
                        m_structColumnTemplate.mDeviceDisplayName += " " & _siloNum
                        m_structColumnTemplate.mDeviceNumber = _siloNum
                        m_listColumnTemplate.Add(m_intTableTotalColumns, m_structColumnTemplate)
                        m_intTableTotalColumns += 1
                        _siloNum += 1
                    End If

                ' Device numbers from the group's own card kind are merged with those from K262
                ' cards. A number returned by both calls gets two columns.
                Case COLUMN_TYPE.LIGHT_DIMMER
                    If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(m_listStrTableDevicesGroup.Item(_indexConnectedGroup), m_listenumTableGroupsTypeOfIO(_indexConnectedGroup)) Then
                        m_listGroupConnectedDevices = m_objDevicesGroupsManager.GroupDevicesNumbers(m_listStrTableDevicesGroup.Item(_indexConnectedGroup), m_listenumTableGroupsCardsKind(_indexConnectedGroup), True)
                        m_listGroupConnectedDevices.AddRange(m_objDevicesGroupsManager.GroupDevicesNumbers(m_listStrTableDevicesGroup.Item(_indexConnectedGroup), CARD_KIND.K262_CARD, True))
                        ' Sorting keeps dimmer columns ordered by device number across both card
                        ' kinds. For example, [3, 1] plus [2] gives columns for 1, 2 and 3.
                        m_listGroupConnectedDevices.Sort()
                        For Each _deviceNumber In m_listGroupConnectedDevices
                            m_structColumnTemplate = New ColumnTemplate
                            m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroup.Item(_indexConnectedGroup)
                            m_structColumnTemplate.mColumnNumber = m_intTableTotalColumns
                            m_structColumnTemplate.mFormat = m_listStrColumnsForamt.Item(m_listenumTableDevicesGroup.Item(_indexConnectedGroup))
                            m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroup.Item(_indexConnectedGroup)
                            m_structColumnTemplate.mDeviceID = CInt(m_objDevicesGroupsManager.GroupDeviceIDByDeviceNumber(m_structColumnTemplate.mDeviceName, _deviceNumber, m_listenumTableGroupsTypeOfIO.Item(_indexConnectedGroup)))
                            m_structColumnTemplate.mDeviceDisplayName = m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(m_structColumnTemplate.mDeviceID))
                            m_structColumnTemplate.mDeviceDisplayName += " " & _deviceNumber
                            m_structColumnTemplate.mDeviceNumber = _deviceNumber

                            m_listColumnTemplate.Add(m_intTableTotalColumns, m_structColumnTemplate)
                            m_intTableTotalColumns += 1
                        Next

                    End If

                ' Every other device type gets one column per connected device number, in the
                ' order the manager returns them, without sorting.
                Case Else
                    If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(m_listStrTableDevicesGroup.Item(_indexConnectedGroup), m_listenumTableGroupsTypeOfIO(_indexConnectedGroup)) Then
                        m_listGroupConnectedDevices = m_objDevicesGroupsManager.GroupDevicesNumbers(m_listStrTableDevicesGroup.Item(_indexConnectedGroup), m_listenumTableGroupsCardsKind(_indexConnectedGroup), True)

                        For Each _deviceNumber In m_listGroupConnectedDevices
                            m_structColumnTemplate = New ColumnTemplate
                            m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroup.Item(_indexConnectedGroup)
                            m_structColumnTemplate.mColumnNumber = m_intTableTotalColumns
                            m_structColumnTemplate.mFormat = m_listStrColumnsForamt.Item(m_listenumTableDevicesGroup.Item(_indexConnectedGroup))
                            m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroup.Item(_indexConnectedGroup)
                            m_structColumnTemplate.mDeviceID = CInt(m_objDevicesGroupsManager.GroupDeviceIDByDeviceNumber(m_structColumnTemplate.mDeviceName, _deviceNumber, m_listenumTableGroupsTypeOfIO.Item(_indexConnectedGroup)))
                            m_structColumnTemplate.mDeviceDisplayName = m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(m_structColumnTemplate.mDeviceID))
                            m_structColumnTemplate.mDeviceDisplayName += " " & _deviceNumber
                            m_structColumnTemplate.mDeviceNumber = _deviceNumber
                            m_listColumnTemplate.Add(m_intTableTotalColumns, m_structColumnTemplate)
                            m_intTableTotalColumns += 1
                        Next
                    End If

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Assumes the grid already has at least m_intTableTotalColumns columns. Grid column i takes
    ''' its header and format from the template with key i.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim _indexColumn As Integer

        For _indexColumn = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(_indexColumn).HeaderText = m_listColumnTemplate.Item(CShort(_indexColumn)).mDeviceDisplayName

            dg_display.ColumnAlignment(_indexColumn) = DataGridViewContentAlignment.MiddleCenter
            ' A "CheckBox" format swaps in a checkbox cell. Any other format string is applied as
            ' the column's display format.
            If m_listColumnTemplate.Item(CShort(_indexColumn)).mFormat = "CheckBox" Then
                dg_display.ColumnPresentation(_indexColumn) = New DataGridViewCheckBoxCell
            Else
                dg_display.ColumnFormat(_indexColumn) = m_listColumnTemplate.Item(CShort(_indexColumn)).mFormat
            End If

        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Only the row count is fixed here; the column count comes from CreateColumnsTemplates.
        m_intTableTotalRows = TABLE_TOTAL_ROWS

    End Sub

    ''' <summary>
    ''' Copies each stored cell into dg_table at (row, column key). Cells are fetched by key 0, 1, 2
    ''' and so on, so a missing key throws. The Catch then drops the rest of that row, and the loop
    ''' continues with the next row.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim _columnIndex As Integer
        Dim _indexColumnList As Integer

        For _indexColumnList = 0 To TABLE_TOTAL_ROWS - 1
            Try
                m_structRowLayout = m_listRowsData.Item(CShort(_indexColumnList))

                For _columnIndex = 0 To m_structRowLayout.mRowColumnsData.Count - 1

                    m_structColumnTemplate = m_structRowLayout.mRowColumnsData.Item(CShort(_columnIndex))
                    ' Silo columns are recognised by the substring "Silo" in the device name.
                    ' ColumnTemplate is a class, so this assignment rewrites the stored cell. The
                    ' row then holds display weights, which CopyDataForTransmit converts back with
                    ' WeightToTransmit.
                    If m_structColumnTemplate.mDeviceName.Contains("Silo") Then
                        m_structColumnTemplate.mValue = WeightToViewNoFormat(CSng(m_structColumnTemplate.mValue))
                    End If

                    dg_table.AddData(m_structColumnTemplate.mValue, _indexColumnList, _columnIndex)

                Next
            Catch ex As Exception

            End Try
        Next

        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Each buffer row is read as Day, StartTime and EndTime, then m_intTotalConectedDevices pairs
    ''' of DeviceInfo and Value. EndTime is always read, even when no TO_TIME column is added, so
    ''' the cursor stays aligned with the buffer layout.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        Dim _indexRows As Integer
        Dim _indexConnectedDevices As Integer


        m_intIndex = 1 'index for the DATA array - not including the main header and the length bytes
        For _indexRows = 0 To TABLE_TOTAL_ROWS - 1
            ' Each row gets its own cell dictionary but shares the class-wide template dictionary
            ' by reference.
            m_structRowLayout = New RowLayout(m_listColumnTemplate)
            m_listDevicesValues = New List(Of Single)
            Try

                Utilities.ElementConverterA(conv_buf, m_structDeviceData.Day, DataDirection.FromByteArrayToElement, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.StartTime, DataDirection.FromByteArrayToElement, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.EndTime, DataDirection.FromByteArrayToElement, m_intIndex)
                Try
                    ' The enum is passed as a negative ID (DAY = -3), so AddColumn matches it by
                    ' column type rather than by device ID. If the template has no such column,
                    ' the call does nothing.
                    m_structRowLayout.AddColumn(COLUMN_TYPE.DAY, m_structDeviceData.Day)
                    m_structRowLayout.AddColumn(COLUMN_TYPE.FROM_TIME, Utilities.FromNumToTime(m_structDeviceData.StartTime))
                    If m_objProgramSetup.FeedByQuantity = 1 Then
                        ' The check uses the runtime class name, so only these three exact class
                        ' names skip TO_TIME. Any other subclass gets it when FeedByQuantity is 1.
                        If (Me.GetType.Name <> "LightForFeedDaysNew" And Me.GetType.Name <> "LightForNoFeedDaysNew" And Me.GetType.Name <> "WaterAndFeedNew") Then
                            m_structRowLayout.AddColumn(COLUMN_TYPE.TO_TIME, Utilities.FromNumToTime(m_structDeviceData.EndTime))
                        End If
                    End If
                Catch ex As Exception
                End Try

                ' Pairs are always consumed from the buffer. A DeviceInfo with no matching
                ' template is dropped by AddColumn, and a duplicate column key is absorbed by the
                ' inner Try.
                For _indexConnectedDevices = 1 To m_intTotalConectedDevices
                    Utilities.ElementConverterA(conv_buf, m_structDeviceData.DeviceInfo, DataDirection.FromByteArrayToElement, m_intIndex)
                    Utilities.ElementConverterA(conv_buf, m_structDeviceData.Value, DataDirection.FromByteArrayToElement, m_intIndex)

                    Try
                        m_structRowLayout.AddColumn(m_structDeviceData.DeviceInfo, m_structDeviceData.Value)
                    Catch ex As Exception
                    End Try
                Next

                ' Rows are stored even when some cells were skipped. Add throws if the row key
                ' already exists, and the outer Catch swallows it, so any earlier row under that
                ' key stays.
                m_listRowsData.Add(CShort(_indexRows), m_structRowLayout)
            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Writes the receive layout back: three Short header fields per row, then DeviceInfo/Value
    ''' pairs. Device k of a row is read from cell key _indexColumn + k.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim _indexRows As Integer
        Dim _indexConnectedDevices As Integer
        Dim _indexColumn As Short = 1

        m_intIndex = 1

        If (Me.GetType.Name <> "LightForFeedDaysNew" And Me.GetType.Name <> "LightForNoFeedDaysNew" And Me.GetType.Name <> "WaterAndFeedNew") Then
            If m_objProgramSetup.FeedByQuantity = 1 AndAlso m_intTableCommandID <> CommandIDRelatedToTables.LightNoFeedDays AndAlso m_intTableCommandID <> CommandIDRelatedToTables.LightFeedDays AndAlso m_listRowsData.ContainsKey(CShort(0)) Then
                m_structDeviceData.EndTime = Utilities.FromTimeToNum(CStr(m_listRowsData.Item(CShort(0)).GetColumsData("TO_TIME", m_intEndTimeColumn)))
            End If

            ' The offset becomes 2 for tables with a TO_TIME column, so device 1 is cell 3 (Day 0,
            ' From 1, To 2). For the three named classes it stays 1, and device 1 is cell 2.
            _indexColumn += 1

        End If

        For _indexRows = 0 To TABLE_TOTAL_ROWS - 1
            m_structRowLayout = m_listRowsData.Item(CType(_indexRows, Int16))

            ' The literal names "DAY", "FROM_TIME" and "TO_TIME" must equal the group names used
            ' when the columns were built. If a cell is absent, GetColumsData throws.
            m_structDeviceData.Day = CShort(m_structRowLayout.GetColumsData("DAY", DAY_COLUMN))
            m_structDeviceData.StartTime = Utilities.FromTimeToNum(CStr(m_structRowLayout.GetColumsData("FROM_TIME", FROM_TIME_COLUMN)))
            ' EndTime is always written, as 0 when unused, so every row has the same width in the
            ' buffer.
            If m_objProgramSetup.FeedByQuantity = 1 Then
                If (m_intTableCommandID <> CommandIDRelatedToTables.LightNoFeedDays And m_intTableCommandID <> CommandIDRelatedToTables.LightFeedDays) Then
                    m_structDeviceData.EndTime = Utilities.FromTimeToNum(CStr(m_structRowLayout.GetColumsData("TO_TIME", m_intEndTimeColumn)))
                Else
                    m_structDeviceData.EndTime = 0
                End If
            Else
                m_structDeviceData.EndTime = 0
            End If


            Utilities.ElementConverterA(conv_buf, m_structDeviceData.Day, DataDirection.FromElementToByteArray, m_intIndex)
            Utilities.ElementConverterA(conv_buf, m_structDeviceData.StartTime, DataDirection.FromElementToByteArray, m_intIndex)
            Utilities.ElementConverterA(conv_buf, m_structDeviceData.EndTime, DataDirection.FromElementToByteArray, m_intIndex)


            For _indexConnectedDevices = 1 To m_intTotalConectedDevices
                ' Silo weights go through WeightToTransmit before the narrowing to Short. CShort
                ' rounds to the nearest even value on a tie (2.5 becomes 2) and throws when the
                ' value is outside the Short range.
                If m_structRowLayout.mRowColumnsData.Item(CShort(_indexColumn + _indexConnectedDevices)).mDeviceName.Contains("Silo") Then
                    m_structDeviceData.Value = CShort(WeightToTransmit(CSng(m_structRowLayout.mRowColumnsData.Item(CShort(_indexColumn + _indexConnectedDevices)).mValue)))
                Else
                    m_structDeviceData.Value = CShort(m_structRowLayout.mRowColumnsData.Item(CShort(_indexColumn + _indexConnectedDevices)).mValue)
                End If

                ' The ID sent is whatever AddColumn stored for the cell; for received rows, that
                ' is the DeviceInfo read from the buffer.
                m_structDeviceData.DeviceInfo = m_structRowLayout.mRowColumnsData.Item(CShort(_indexColumn + _indexConnectedDevices)).mDeviceID
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.DeviceInfo, DataDirection.FromElementToByteArray, m_intIndex)
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.Value, DataDirection.FromElementToByteArray, m_intIndex)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Serves both as a column definition in the template and as a single cell in a row, where
    ''' mValue carries the data.
    ''' </summary>
    Protected Class ColumnTemplate
        Public mDeviceName As String
        Public mDeviceID As Integer
        Public mDeviceDisplayName As String
        Public mDeviceNumber As Int16
        Public mValue As Object
        Public mColumnType As COLUMN_TYPE
        Public mColumnNumber As Int16
        Public mFormat As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies everything except mDeviceID and mFormat. A Nothing source, or one with an empty
        ''' device name, yields a blank instance.
        ''' </summary>
        Public Sub New(ByVal existObj As ColumnTemplate)
            If existObj Is Nothing OrElse existObj.mDeviceName = "" Then Exit Sub

            mDeviceName = existObj.mDeviceName
            mDeviceDisplayName = existObj.mDeviceDisplayName
            mDeviceNumber = existObj.mDeviceNumber
            mValue = existObj.mValue
            mColumnType = existObj.mColumnType
            mColumnNumber = existObj.mColumnNumber
        End Sub
    End Class

    ''' <summary>
    ''' One table row. Its cells are keyed by the template column number, so each key appears at
    ''' most once.
    ''' </summary>
    Protected Class RowLayout
        Public mRowColumnsData As Dictionary(Of Int16, ColumnTemplate)
        ''' <summary>
        ''' GetDeviceGroupData reads this by group name for output device types. Item throws if a
        ''' recorded group name has no entry here.
        ''' </summary>
        Public mlistRawGroupsLayout As Dictionary(Of String, Int16)
        Public mlistRawParsedGroupsLayout As Dictionary(Of String, Byte())

        Public mbyteGroupDevicesLayoutAndValue As Byte()
        Private mColumnData As ColumnTemplate
        Private mlistDevicesColumnsTemplate As Dictionary(Of Int16, ColumnTemplate)
        ''' <summary>
        ''' Holds the first device name seen for each column type, recorded by AddColumn and used by
        ''' GetDeviceGroupData.
        ''' </summary>
        Private mColumnTypeGroupName As Dictionary(Of COLUMN_TYPE, String)

        Public Sub New(ByVal DevicesColumnsTemplate As Dictionary(Of Int16, ColumnTemplate))
            mlistRawGroupsLayout = New Dictionary(Of String, Int16)
            mlistRawParsedGroupsLayout = New Dictionary(Of String, Byte())
            mlistDevicesColumnsTemplate = DevicesColumnsTemplate
            mColumnTypeGroupName = New Dictionary(Of COLUMN_TYPE, String)
            mRowColumnsData = New Dictionary(Of Int16, ColumnTemplate)
        End Sub

        ''' <summary>
        ''' A negative ID selects the template whose column type equals it (-3 Day, -2 From, -1 To).
        ''' Any other value selects the template with that device ID. The cell is stored under the
        ''' template's column number, and Add throws if that number is already filled.
        ''' </summary>
        Public Sub AddColumn(ByVal DeviceID As Integer, ByVal RawData As Object)
            Dim _structDevice As ColumnTemplate
            Dim _enumColType As COLUMN_TYPE

            If DeviceID < 0 Then
                _structDevice = mlistDevicesColumnsTemplate.Values.FirstOrDefault(Function(x) CShort(x.mColumnType) = DeviceID)
            Else
                _structDevice = mlistDevicesColumnsTemplate.Values.FirstOrDefault(Function(x) x.mDeviceID = DeviceID)
            End If

            ' An unknown ID is ignored, leaving a gap at that column key.
            If IsNothing(_structDevice) Then Exit Sub

            _enumColType = _structDevice.mColumnType
            If Not mColumnTypeGroupName.ContainsKey(_enumColType) Then
                mColumnTypeGroupName.Add(_enumColType, _structDevice.mDeviceName)
            End If
            mColumnData = New ColumnTemplate
            mColumnData.mColumnNumber = _structDevice.mColumnNumber
            mColumnData.mColumnType = _enumColType
            mColumnData.mDeviceName = _structDevice.mDeviceName
            mColumnData.mFormat = _structDevice.mFormat
            mColumnData.mValue = RawData
            mColumnData.mDeviceID = DeviceID
            mRowColumnsData.Add(_structDevice.mColumnNumber, mColumnData)
        End Sub

        ''' <summary>
        ''' A cell matches only if both its name and its number match. With no match, FirstOrDefault
        ''' gives Nothing and reading mValue throws NullReferenceException.
        ''' </summary>
        Public Function GetColumsData(ByVal DeviceName As String, ByVal ColumnNumber As Short) As Object
            mColumnData = mRowColumnsData.Values.FirstOrDefault(Function(x) ((x.mDeviceName = DeviceName) And (x.mColumnNumber = ColumnNumber)))
            Return mColumnData.mValue
        End Function

        ''' <summary>
        ''' Output types return their raw layout value, or 0 when no column of that type was added.
        ''' SILO returns a list of values in dictionary enumeration order, and LIGHT_DIMMER returns
        ''' device number mapped to value. Other types, and SILO or dimmer with no cells, return
        ''' Nothing.
        ''' </summary>
        Public Function GetDeviceGroupData(ByVal columnType As COLUMN_TYPE) As Object
            Dim _objReturn As Object = Nothing
            Select Case columnType

                Case COLUMN_TYPE.WATER, COLUMN_TYPE.FEED, COLUMN_TYPE.AUGER, COLUMN_TYPE.LIGHT
                    _objReturn = 0
                    If mColumnTypeGroupName.ContainsKey(columnType) Then
                        _objReturn = mlistRawGroupsLayout.Item(mColumnTypeGroupName.Item(columnType))
                    End If

                Case COLUMN_TYPE.SILO

                    Dim _listColmnTemplate As List(Of ColumnTemplate) = mRowColumnsData.Values.Where(Function(x) x.mColumnType = columnType).ToList
                    If _listColmnTemplate.Count > 0 Then
                        _objReturn = New List(Of Object)
                        For indexColumnItem As Integer = 0 To _listColmnTemplate.Count - 1
                            _objReturn.Add(_listColmnTemplate.Item(indexColumnItem).mValue)
                        Next
                    End If

                Case COLUMN_TYPE.LIGHT_DIMMER
                    Dim _listColmnTemplate As List(Of ColumnTemplate) = mRowColumnsData.Values.Where(Function(x) x.mColumnType = columnType).ToList
                    If _listColmnTemplate.Count > 0 Then
                        _objReturn = New Dictionary(Of Short, Byte) 'Dictionary(of Index(DeviceNumber), Value)
                        For indexColumnItem As Integer = 0 To _listColmnTemplate.Count - 1
                            ' _objReturn is typed Object, so this Add is late-bound and the value
                            ' is converted to Byte at run time. A repeated device number throws.
                            _objReturn.Add(_listColmnTemplate.Item(indexColumnItem).mDeviceNumber, _listColmnTemplate.Item(indexColumnItem).mValue)
                        Next
                    End If


            End Select

            Return _objReturn

        End Function

        ''' <summary>
        ''' Throws KeyNotFoundException if the column has no cell. The same object is put back under
        ''' the same key with only mValue changed.
        ''' </summary>
        Public Sub UpdateColumnValue(ByVal ColumnNumber As Short, ByVal value As Object)
            mColumnData = mRowColumnsData.Item(ColumnNumber)
            mRowColumnsData.Remove(ColumnNumber)
            mColumnData.mValue = value
            mRowColumnsData.Add(ColumnNumber, mColumnData)
        End Sub

        ''' <summary>
        ''' Inspects mColumnData, which is whichever cell AddColumn, GetColumsData or
        ''' UpdateColumnValue last touched, not a cell passed in.
        ''' </summary>
        Private Function IsOutputDeviceColumn() As Boolean
            If mColumnData.mColumnType = COLUMN_TYPE.WATER Then
                Return True
            ElseIf mColumnData.mColumnType = COLUMN_TYPE.FEED Then
                Return True
            ElseIf mColumnData.mColumnType = COLUMN_TYPE.AUGER Then
                Return True
            ElseIf mColumnData.mColumnType = COLUMN_TYPE.LIGHT Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class

    ''' <summary>
    ''' The day and time types are negative so they cannot clash with device IDs in AddColumn. The
    ''' device types follow from WATER = 0 up to LIGHT_DIMMER = 5.
    ''' </summary>
    Protected Enum COLUMN_TYPE As Short
        DAY = -3
        FROM_TIME = -2
        TO_TIME = -1
        WATER
        FEED
        AUGER
        LIGHT
        SILO
        LIGHT_DIMMER
    End Enum


    ''' <summary>
    ''' The field types determine what each ElementConverterA call reads or writes: three Short
    ''' header fields, an Int32 device ID and a Short value.
    ''' </summary>
    Public Structure structDeviceData
        Dim Day As Short
        Dim StartTime As Short
        Dim EndTime As Short
        Dim DeviceInfo As Int32
        Dim Value As Short
    End Structure
End Class
