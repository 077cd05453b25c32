Imports DalnoMex

''' <summary>
''' Base for the water, feed and light schedule tables. It builds one grid column per day or time
''' field, per silo and per connected device, and converts rows between packed group values and
''' per-column values.
''' </summary>
Public Class WaterFeedLightBaseClass
    Inherits cPlatinumProTable

    ''set the total rows in the table
    Protected Const TABLE_TOTAL_ROWS As Int16 = 50

    Protected Const DAY_COLUMN As Byte = 0
    Protected Const FROM_TIME_COLUMN As Byte = 1
    Protected m_intEndTimeColumn As Byte

    '-- The rows data keyed by row numer
    Protected m_listRowsData As Dictionary(Of Int16, RowLayout)
    Protected m_structRowLayout As RowLayout
    ''' <summary>
    ''' DAY, FROM_TIME and TO_TIME also index the day and time header list, so they must stay 0, 1
    ''' and 2.
    ''' </summary>
    Protected Enum COLUMN_TYPE
        DAY = 0
        FROM_TIME = 1
        TO_TIME = 2
        WATER = 3
        FEED = 4
        AUGER = 5
        LIGHT = 6
        START_OF_INPUT_DEVICES = 7
        SILO = 8
        LIGHT_DIMMER = 9
    End Enum

    ''Keeps the device type enum by columns number
    Protected m_strDayTimeColumnsHeaders As List(Of String)
    Protected m_enumDeviceByColumn As SortedList(Of Int16, UInt32)

    Protected m_intTableTotalDevices As Short
    Protected m_listTableConnectedDevices As Dictionary(Of String, List(Of Short))
    Protected m_listGroupConnectedDevices As List(Of Short)

    Protected Class ColumnTemplate
        Public Sub New()

        End Sub

        Public Sub New(existObj As ColumnTemplate)
            If existObj Is Nothing OrElse existObj.mDeviceName = "" Then
                Exit Sub
            End If
            mDeviceName = existObj.mDeviceName
            mDeviceDisplayName = existObj.mDeviceDisplayName
            mDeviceNumber = existObj.mDeviceNumber
            mValue = existObj.mValue
            mColumnType = existObj.mColumnType
            mColumnNumber = existObj.mColumnNumber
        End Sub

        '' The device name
        Public mDeviceName As String

        '' The device name as definded in the groups table
        Public mDeviceDisplayName As String

        '' The device number if not silo
        Public mDeviceNumber As Short

        '' The value 
        Public mValue As Object

        '' The column type - day\time water light etc
        Public mColumnType As COLUMN_TYPE

        '' The column location in the Displaying Datagrid view
        Public mColumnNumber As Int16

        '' The column format - like curency, etc..
        Public mFormat As String
    End Class

    ''' <summary>
    ''' One table row. Water, feed, auger and light groups are kept as a packed Short where bit i is
    ''' device i+1. Silo and dimmer columns keep their own value per column.
    ''' </summary>
    Protected Class RowLayout

        ''the internal data saving dictionary with the column temlate as values
        Public mRowColumnsData As Dictionary(Of Short, ColumnTemplate)

        ''' <summary>
        ''' Group device name to its packed Short, the form GetDeviceGroupData returns.
        ''' </summary>
        Public mlistRawGroupsLayout As New Dictionary(Of String, Short)

        ''' <summary>
        ''' Group device name to one 0 or 1 byte per device, index 0 being device 1. All columns of
        ''' that group in this row share it.
        ''' </summary>
        Public mlistRawParsedGroupsLayout As New Dictionary(Of String, Byte())

        Public mbyteGroupDevicesLayoutAndValue As Byte()

        Private mColumnData As ColumnTemplate

        Private mlistDevicesColumnsTemplate As Dictionary(Of Short, ColumnTemplate)

        Private mColumnTypeGroupName As Dictionary(Of COLUMN_TYPE, String)

        ''' <summary>
        ''' Repacks the group's byte array into its Short, bit i holding byte i. Example: bytes
        ''' 1,0,1 give 1 + 4 = 5.
        ''' </summary>
        Private Sub ParseDeviceLayoutOutputData()
            Dim byteActivatedDevices As Integer = 0

            '' Update the byte array device layout for this row colum
            '' But first read it from the raw data dictionary
            mbyteGroupDevicesLayoutAndValue = mlistRawParsedGroupsLayout(mColumnData.mDeviceName)

            For i As Integer = 0 To mbyteGroupDevicesLayoutAndValue.Length - 1
                byteActivatedDevices = byteActivatedDevices + (2 ^ i) * mbyteGroupDevicesLayoutAndValue(i)
            Next

            '' Remove the old 
            mlistRawGroupsLayout.Remove(mColumnData.mDeviceName)

            '' Recreate
            mlistRawGroupsLayout.Add(mColumnData.mDeviceName, BitConverter.ToInt16(BitConverter.GetBytes(byteActivatedDevices), 0))
        End Sub

        ''' <summary>
        ''' Reuses the group's byte array when an earlier column of the same group already unpacked
        ''' it, so each group is unpacked once per row.
        ''' </summary>
        Private Sub ParseDeviceLayoutInputData()
            Dim stringGroupLayoutAndData As String
            Dim groupLayoutAndData As Short

            '' Read bytes array from the dictionary
            If mlistRawParsedGroupsLayout.ContainsKey(mColumnData.mDeviceName) Then
                mbyteGroupDevicesLayoutAndValue = mlistRawParsedGroupsLayout(mColumnData.mDeviceName)

                '' Remove it too so it could be added once more
                mlistRawParsedGroupsLayout.Remove(mColumnData.mDeviceName)
            Else
                ' Reached only for the first column of a group, so AddColumn must already have
                ' stored the packed value.
                groupLayoutAndData = mlistRawGroupsLayout(mColumnData.mDeviceName)

                ' Example: 5 becomes "0000000000000101". After the reverse below, index 0 and
                ' index 2 hold 1, so devices 1 and 3 are on.
                stringGroupLayoutAndData = Convert.ToString(groupLayoutAndData, 2)
                stringGroupLayoutAndData = stringGroupLayoutAndData.PadLeft(16, "0")

                '' Convert string to byte array
                mbyteGroupDevicesLayoutAndValue = stringGroupLayoutAndData.Select(Function(x) Byte.Parse(x)).ToArray()
                ' Reversed so index 0 is the least significant bit, which is device 1.
                mbyteGroupDevicesLayoutAndValue = mbyteGroupDevicesLayoutAndValue.AsEnumerable().Reverse().ToArray()
            End If

            '' Update current column date
            '' Customer visable device starts from 1-16 convert to bin to represnt binary array between 0-15 so its minus 1
            mColumnData.mValue = mbyteGroupDevicesLayoutAndValue(mColumnData.mDeviceNumber - 1)

            '' Add updated device layout one more time
            mlistRawParsedGroupsLayout.Add(mColumnData.mDeviceName, mbyteGroupDevicesLayoutAndValue)
        End Sub

        Public Sub New(DevicesColumnsTemplate As Dictionary(Of Short, ColumnTemplate))
            mlistDevicesColumnsTemplate = DevicesColumnsTemplate
            mColumnTypeGroupName = New Dictionary(Of COLUMN_TYPE, String)
            mRowColumnsData = New Dictionary(Of Short, ColumnTemplate)
        End Sub

        ''' <summary>
        ''' A column type with no template adds nothing to the row. Each type may be added only once
        ''' per row, because the group layout and the column number keys both use Dictionary.Add.
        ''' </summary>
        Public Sub AddColumn(columnType As COLUMN_TYPE, RawData As Object)

            '' Get the column template data of this row
            Dim existColumnTemplate As ColumnTemplate = mlistDevicesColumnsTemplate.Values.FirstOrDefault(Function(x) x.mColumnType = columnType)

            If IsNothing(existColumnTemplate) = True Then
                Exit Sub
            End If

            '' Set Group devices
            If mColumnTypeGroupName.ContainsKey(columnType) = False Then mColumnTypeGroupName.Add(columnType, existColumnTemplate.mDeviceName)

            Select Case columnType
                Case COLUMN_TYPE.DAY, COLUMN_TYPE.FROM_TIME, COLUMN_TYPE.TO_TIME
                    mColumnData = New ColumnTemplate
                    mColumnData.mColumnNumber = existColumnTemplate.mColumnNumber
                    mColumnData.mColumnType = columnType
                    mColumnData.mDeviceName = existColumnTemplate.mDeviceName
                    mColumnData.mFormat = existColumnTemplate.mFormat
                    mColumnData.mValue = RawData

                    '' Sava an Update in output format of this row
                    mRowColumnsData.Add(existColumnTemplate.mColumnNumber, mColumnData)

                Case COLUMN_TYPE.WATER, COLUMN_TYPE.FEED, COLUMN_TYPE.AUGER, COLUMN_TYPE.LIGHT
                    ' RawData here is the group's packed Short. It is stored under the group name
                    ' before the loop unpacks it into columns.
                    Dim existColumnTemplateGroup As List(Of ColumnTemplate) = mlistDevicesColumnsTemplate.Values.Where(Function(x) x.mColumnType = columnType).ToList

                    '' Set Group devices layout short value from raw data
                    mlistRawGroupsLayout.Add(existColumnTemplateGroup.Item(0).mDeviceName, RawData)

                    For index As Integer = 0 To existColumnTemplateGroup.Count - 1
                        mColumnData = New ColumnTemplate
                        mColumnData.mColumnNumber = existColumnTemplateGroup.Item(index).mColumnNumber
                        mColumnData.mColumnType = existColumnTemplateGroup.Item(index).mColumnType
                        mColumnData.mDeviceName = existColumnTemplateGroup.Item(index).mDeviceName
                        mColumnData.mDeviceNumber = existColumnTemplateGroup.Item(index).mDeviceNumber
                        mColumnData.mFormat = existColumnTemplateGroup.Item(index).mFormat

                        '' Devices layout handle exception or special cases -
                        '' Get and stoore the correct one after processed for one of group columns
                        Me.ParseDeviceLayoutInputData()

                        '' Update the group row in output format
                        mRowColumnsData.Add(mColumnData.mColumnNumber, mColumnData)
                    Next

                Case COLUMN_TYPE.SILO, COLUMN_TYPE.LIGHT_DIMMER
                    Dim existColumnTemplateGroup As List(Of ColumnTemplate) = mlistDevicesColumnsTemplate.Values.Where(Function(x) x.mColumnType = columnType).ToList

                    For index As Integer = 0 To existColumnTemplateGroup.Count - 1
                        mColumnData = New ColumnTemplate
                        mColumnData.mColumnNumber = existColumnTemplateGroup.Item(index).mColumnNumber
                        mColumnData.mColumnType = existColumnTemplateGroup.Item(index).mColumnType
                        mColumnData.mDeviceName = existColumnTemplateGroup.Item(index).mDeviceName
                        mColumnData.mDeviceNumber = existColumnTemplateGroup.Item(index).mDeviceNumber
                        mColumnData.mFormat = existColumnTemplateGroup.Item(index).mFormat

                        ''if silo
                        If columnType = COLUMN_TYPE.SILO Then
                            ' Silo values are taken by position in the template list and dimmer
                            ' values by device number, so for dimmers RawData must be indexable by
                            ' device number.
                            mColumnData.mValue = RawData(index)
                        Else
                            mColumnData.mValue = RawData(mColumnData.mDeviceNumber)
                        End If

                        '' Update the group row in output format
                        mRowColumnsData.Add(mColumnData.mColumnNumber, mColumnData)
                    Next
            End Select
        End Sub

        Public Function GetColumsData(DeviceName As String, ColumnNumber As Short) As Object
            ' The device name and column number pair must exist in this row. Otherwise mColumnData
            ' is Nothing and reading mValue throws.
            mColumnData = mRowColumnsData.Values.FirstOrDefault(Function(x) x.mDeviceName = DeviceName And x.mColumnNumber = ColumnNumber)
            Return mColumnData.mValue
        End Function

        ''' <summary>
        ''' Returns the packed Short for water, feed, auger and light, or 0 if that group was never
        ''' added. Silo gives a list of values and dimmers a device number to value map. Day and
        ''' time types, or silo and dimmer types with no columns, give Nothing.
        ''' </summary>
        Public Function GetDeviceGroupData(columnType As COLUMN_TYPE) As Object
            Dim listReturnData As Object = Nothing

            Select Case columnType
                Case COLUMN_TYPE.WATER, COLUMN_TYPE.FEED, COLUMN_TYPE.AUGER, COLUMN_TYPE.LIGHT
                    listReturnData = 0
                    '' If mColumnData already contains information for the group return it
                    '' Else initializeit as it does to bw requested for the first time
                    If mColumnTypeGroupName.ContainsKey(columnType) Then
                        listReturnData = mlistRawGroupsLayout(mColumnTypeGroupName(columnType))
                    End If

                Case COLUMN_TYPE.DAY, COLUMN_TYPE.FROM_TIME, COLUMN_TYPE.TO_TIME
                    '' Its also possible to return the data just for the one
                    '' Columns data that probably exists in mColumnData

                Case COLUMN_TYPE.SILO
                    '' If mColumnData already contains information for the group return it
                    '' Else initializeit as it does to bw requested for the first time
                    Dim listColumnsData As List(Of ColumnTemplate) = mRowColumnsData.Values.Where(Function(x) x.mColumnType = columnType).ToList

                    If listColumnsData.Count > 0 Then
                        listReturnData = New List(Of Object)

                        For index As Integer = 0 To listColumnsData.Count - 1
                            listReturnData.Add(listColumnsData.Item(index).mValue)
                        Next
                    End If

                Case COLUMN_TYPE.LIGHT_DIMMER
                    Dim listColumnsData As List(Of ColumnTemplate) = mRowColumnsData.Values.Where(Function(x) x.mColumnType = columnType).ToList

                    If listColumnsData.Count > 0 Then
                        listReturnData = New Dictionary(Of Short, Byte)

                        For index As Integer = 0 To listColumnsData.Count - 1
                            listReturnData.Add(listColumnsData.Item(index).mDeviceNumber, listColumnsData.Item(index).mValue)
                        Next
                    End If
            End Select

            Return listReturnData
        End Function

        ''' <summary>
        ''' Writes the value into the column. For packed groups it also writes the group's byte
        ''' array and repacks it, so GetDeviceGroupData returns the edited Short. For those columns
        ''' the value must be a 0 or 1 byte, and AddColumn must already have unpacked the group.
        ''' </summary>
        Public Sub UpdateColumnValue(ColumnNumber As Short, value As Object)
            mColumnData = mRowColumnsData(ColumnNumber)

            '' Remove old
            mRowColumnsData.Remove(ColumnNumber)

            '' Update
            mColumnData.mValue = value

            '' Add update
            mRowColumnsData.Add(ColumnNumber, mColumnData)

            If Me.IsOutputDeviceColumn Then
                '' Update the byte array device layout for this row colum
                '' But first read it from the raw data dictionary
                mbyteGroupDevicesLayoutAndValue = mlistRawParsedGroupsLayout(mColumnData.mDeviceName)
                mlistRawParsedGroupsLayout.Remove(mColumnData.mDeviceName)

                mbyteGroupDevicesLayoutAndValue(mColumnData.mDeviceNumber - 1) = value

                '' Add device layout one more time
                mlistRawParsedGroupsLayout.Add(mColumnData.mDeviceName, mbyteGroupDevicesLayoutAndValue)

                Me.ParseDeviceLayoutOutputData()
            End If
        End Sub

        ''' <summary>
        ''' Only these four types are packed into bits; silo and dimmer values need no repacking.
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

    ''The connected column template to every column
    '' The column keyed by column number
    '' Holds 16 items all of colmn template even if device is not connected or no silos\diamers at all
    Protected m_structColumnTemplate As ColumnTemplate
    ''' <summary>
    ''' Keyed by column number from 0 with no gaps, since PrepareGridForDisplay reads every key
    ''' below m_intTableTotalColumns.
    ''' </summary>
    Protected m_listColumnTemplate As Dictionary(Of Short, ColumnTemplate)

    ''' <summary>
    ''' These four lists are parallel: index i of each describes the same table group.
    ''' </summary>
    Protected m_listStrTableDevicesGroup As List(Of String)
    Protected m_listenumTableDevicesGroup As List(Of COLUMN_TYPE)
    Protected m_listenumTableGroupsTypeOfIO As List(Of TypeOfIO)
    Protected m_listenumTableGroupsCardsKind As List(Of CARD_KIND)

    Protected m_intIndex As Short
    Protected m_listDevicesValues As Object

    Private m_listStrColumnsForamt As Dictionary(Of COLUMN_TYPE, String)

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' VG tables have no to-time header, so their group list must not hold a TO_TIME column.
        If m_enumPlatinumType = PlatinumTypes.VG Then ''VG table
            m_strDayTimeColumnsHeaders.AddRange({Language.Item("PP_Day"), Language.Item("PP_FromTime")})
        Else
            m_strDayTimeColumnsHeaders.AddRange({Language.Item("PP_Day"), Language.Item("PP_FromTime"), Language.Item("PP_ToTime")})
        End If
    End Sub

    ''Build the columns layout of this table
    Protected Sub CreateColumnsTemplates()
        ' Column numbers run on across all groups, so each group's columns start where the
        ' previous group's ended.
        m_intTableTotalColumns = 0

        For i As Integer = 0 To m_listStrTableDevicesGroup.Count - 1
            m_structColumnTemplate = New ColumnTemplate
            m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroup.Item(i)
            m_structColumnTemplate.mColumnNumber = m_intTableTotalColumns
            ' Every column type used by the table needs an entry in the format list, or Item
            ' throws.
            m_structColumnTemplate.mFormat = m_listStrColumnsForamt.Item(m_listenumTableDevicesGroup.Item(i))
            m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroup.Item(i)
            m_structColumnTemplate.mDeviceNumber = -1

            Select Case m_listenumTableDevicesGroup.Item(i)
                Case COLUMN_TYPE.DAY, COLUMN_TYPE.FROM_TIME, COLUMN_TYPE.TO_TIME
                    ' The header is looked up by the enum value, which relies on DAY, FROM_TIME
                    ' and TO_TIME being 0, 1 and 2.
                    m_structColumnTemplate.mDeviceDisplayName = m_strDayTimeColumnsHeaders.Item(m_listenumTableDevicesGroup.Item(i))
                    m_listColumnTemplate.Add(m_intTableTotalColumns, m_structColumnTemplate)

                    m_intTableTotalColumns += 1

                Case COLUMN_TYPE.SILO
                    ' Silo columns exist only when feeding by quantity. There is one per possible
                    ' silo, from 1 to the group maximum, whether connected or not.
                    If m_objProgramSetup.FeedByQuantity <> 0 Then
                        Dim maxDevicesInGroup As Short = m_objDevicesGroupsManager.MaxDevicesInGroup("Silo", TypeOfIO.Input)

                        For Device As Short = 1 To maxDevicesInGroup
                            m_structColumnTemplate = New ColumnTemplate
                            m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroup.Item(i)
                            m_structColumnTemplate.mColumnNumber = m_intTableTotalColumns
                            m_structColumnTemplate.mFormat = m_listStrColumnsForamt.Item(m_listenumTableDevicesGroup.Item(i))
                            m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroup.Item(i)
                            m_structColumnTemplate.mDeviceDisplayName = m_objDevicesGroupsManager.GroupNameForDisplay(m_listStrTableDevicesGroup(i), m_listenumTableGroupsTypeOfIO(i))

                            m_structColumnTemplate.mDeviceDisplayName += " " & Device
                            m_structColumnTemplate.mDeviceNumber = Device

                            m_listColumnTemplate.Add(m_intTableTotalColumns, m_structColumnTemplate)

                            m_intTableTotalColumns += 1
                        Next
                    End If

                Case Else
                    ' Other groups get a column only for each connected device; a group with none
                    ' connected adds no columns.
                    If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(m_listStrTableDevicesGroup(i), m_listenumTableGroupsTypeOfIO(i)) = True Then
                        m_listGroupConnectedDevices = m_objDevicesGroupsManager.GroupDevicesNumbers(m_listStrTableDevicesGroup(i), m_listenumTableGroupsCardsKind(i), True)

                        For Each deviceNumber As Short In m_listGroupConnectedDevices
                            m_structColumnTemplate = New ColumnTemplate
                            m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroup.Item(i)
                            m_structColumnTemplate.mColumnNumber = m_intTableTotalColumns
                            m_structColumnTemplate.mFormat = m_listStrColumnsForamt.Item(m_listenumTableDevicesGroup.Item(i))
                            m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroup.Item(i)
                            m_structColumnTemplate.mDeviceDisplayName = m_objDevicesGroupsManager.GroupNameForDisplay(m_listStrTableDevicesGroup(i), m_listenumTableGroupsTypeOfIO(i))

                            m_structColumnTemplate.mDeviceDisplayName += " " & deviceNumber
                            m_structColumnTemplate.mDeviceNumber = deviceNumber

                            m_listColumnTemplate.Add(m_intTableTotalColumns, m_structColumnTemplate)

                            m_intTableTotalColumns += 1
                        Next
                    End If
            End Select
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim columnIndex As Integer

        For columnIndex = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns.Item(columnIndex).HeaderText = m_listColumnTemplate.Item(columnIndex).mDeviceDisplayName

            dg_display.ColumnAlignment(columnIndex) = DataGridViewContentAlignment.MiddleCenter

            ' A "CheckBox" format becomes a checkbox cell instead of a display format string.
            If m_listColumnTemplate.Item(columnIndex).mFormat = "CheckBox" Then
                dg_display.ColumnPresentation(columnIndex) = New DataGridViewCheckBoxCell
            Else
                dg_display.ColumnFormat(columnIndex) = m_listColumnTemplate.Item(columnIndex).mFormat
            End If
        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = TABLE_TOTAL_ROWS
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim colIndex As Integer
        Dim rowNumber As Integer

        ' Rows are read by keys 0 to TABLE_TOTAL_ROWS - 1, a missing row's key throwing into the
        ' Catch below, and each row's columns by column number, which must run from 0 with no gaps.
        For rowNumber = 0 To TABLE_TOTAL_ROWS - 1
            ' An exception skips only the rest of that row. Cells already written stay, and later
            ' rows still load.
            Try 'To make sure that the row will be esay to recogized 
                m_structRowLayout = m_listRowsData(rowNumber)

                '' If the layout is not 100% correct at least write the correct data
                '' And in these ways catch at least some error in the layout
                For colIndex = 0 To m_structRowLayout.mRowColumnsData.Count - 1
                    m_structColumnTemplate = m_structRowLayout.mRowColumnsData.Item(colIndex)
                    dg_table.AddData(m_structColumnTemplate.mValue, rowNumber, colIndex)
                Next
            Catch ex As Exception
            End Try
        Next

        ''update the help array
        MyBase.UpdateHelpArray(dg_table)
    End Sub
End Class
