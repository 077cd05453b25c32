' Keeps a 50-row nest table for a controller and converts it between the raw byte buffer, per-row
' column maps and the display grid. InitializeTable sizes each record from the connected NestOpen
' inputs, adds the NestOpen group and builds the column templates: 0 for the row number, 1 for the
' time, then one column for each connected nest. CopyDataForReceive then parses conv_buf into
' RowLayout objects held in m_listRowsData. ConvertDataFromStructureToDataTable and
' PrepareGridForDisplay show those rows, UpdateStruct writes grid edits back into them, and
' CopyDataForTransmit serializes them in the order they were parsed. NestMode, read from the
' buffer head, decides whether nest cells are check boxes or, when NestOpen and NestClose both
' have connected inputs, three-choice combos.
Imports System.Windows.Forms
Imports DalnoMex

Public Class NestsVer24
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Read from the buffer head by CopyDataForReceive and written back unchanged by
    ''' CopyDataForTransmit. The display and UpdateStruct compare the whole byte to 1 or 0.
    ''' </summary>
    Private NestMode As Byte 'bit0 - open(1)/close(0)
    Private m_intTotalNest As Byte
    Protected m_listIntDevicesID As List(Of Integer)
    Private TABLE_TOTAL_ROWS As Integer
    Private m_ListNestCoulmns As Dictionary(Of Int16, Integer)
    ''' <summary>
    ''' Format string for each column type. CreateColumnsTemplates looks up every group's type here,
    ''' so a group type with no entry throws KeyNotFound.
    ''' </summary>
    Private m_listStrColumnsForamt As Dictionary(Of COLUMN_TYPE, String)
    Protected m_structColumnTemplate As ColumnTemplate
    ''' <summary>
    ''' Maps column number to template. Every RowLayout gets this same dictionary and searches it to
    ''' place parsed values.
    ''' </summary>
    Protected m_listColumnTemplate As Dictionary(Of Int16, ColumnTemplate)
    Protected m_listStrTableDevicesGroup As List(Of String)
    Protected m_listenumTableDevicesGroup As List(Of COLUMN_TYPE)
    Protected m_listenumTableGroupsTypeOfIO As List(Of DalnoMex.TypeOfIO)
    Protected m_listenumTableGroupsCardsKind As List(Of DalnoMex.CARD_KIND)
    Protected m_listGroupConnectedDevices As List(Of Int16)
    ''' <summary>
    ''' Maps row index (0 to 49) to that row's columns. InitializeTable clears it,
    ''' CopyDataForReceive fills it, and transmit, display and UpdateStruct look rows up by index.
    ''' </summary>
    Protected m_listRowsData As Dictionary(Of Int16, RowLayout)

    Protected m_structRowLayout As RowLayout
    Protected Const ROW_COLUMN As Byte = 0
    Protected Const TIME_COLUMN As Byte = 1
    Protected m_structDeviceData As structDeviceData

    ''' <summary>
    ''' Count of connected NestOpen inputs. It fixes how many (ID, value) pairs each record holds,
    ''' both when parsing and when serializing.
    ''' </summary>
    Protected m_intTotalConectedDevices As Int16
    ''' <summary>
    ''' Position in the four parallel group lists at which InitializeTable inserts the NestOpen
    ''' group.
    ''' </summary>
    Protected m_intIndex As Int16


    Private m_listConnectedNestOpen As List(Of Short)
    Private m_listConnectedNestClose As List(Of Short)


    ''' <summary>
    ''' The fixed columns have negative values so RowLayout.AddColumn can match them by type
    ''' whenever the ID it gets is below zero. Any other ID is matched against device IDs.
    ''' </summary>
    Protected Enum COLUMN_TYPE As Int16
        ROW = -2
        TO_TIME = -1
        NESTOPEN = 0
    End Enum

    ''' <summary>
    ''' The nest table (75, as Nest's): 50 rows, each its row number and time columns, then the
    ''' NestOpen columns InitializeTable inserts after them (at m_intIndex).
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 75
        TABLE_TOTAL_ROWS = 50
        m_listStrColumnsForamt = New Dictionary(Of COLUMN_TYPE, String) From {{COLUMN_TYPE.ROW, "{0:0}"}, {COLUMN_TYPE.TO_TIME, "{0:00:00}"}, {COLUMN_TYPE.NESTOPEN, "{0:0}"}}
        m_listColumnTemplate = New Dictionary(Of Int16, ColumnTemplate)
        ' These four lists are parallel: index i gives one group's name, column type, IO type and
        ' card kind, and CreateColumnsTemplates reads all four at the same i. Any insert must
        ' therefore touch all four lists.
        m_listStrTableDevicesGroup = New List(Of String)({"ROW", "TO_TIME"})
        m_listenumTableDevicesGroup = New List(Of COLUMN_TYPE)({COLUMN_TYPE.ROW, COLUMN_TYPE.TO_TIME})
        m_listenumTableGroupsTypeOfIO = New List(Of DalnoMex.TypeOfIO)({TypeOfIO.None, TypeOfIO.None})
        m_listenumTableGroupsCardsKind = New List(Of DalnoMex.CARD_KIND)({CARD_KIND.ABS_NO_CARD, CARD_KIND.ABS_NO_CARD})
        m_listRowsData = New Dictionary(Of Int16, RowLayout)
        m_intIndex = 2
    End Sub

    ''' <summary>
    ''' Numbers columns consecutively from 0 through m_intTableTotalColumns, walking the groups in
    ''' list order. For example, ROW becomes 0 and TO_TIME becomes 1; if nests 1 and 3 are
    ''' connected, they become columns 2 and 3, each carrying its device ID. A group with no
    ''' connected device adds no columns.
    ''' </summary>
    Protected Sub CreateColumnsTemplates() 'Create columns configuration according to table relevant Device/Groups
        Dim byteColumnNumber As Byte = 1 'Column number 0 reserved for ROW number
        m_intTableTotalColumns = 0 'Table total columns
        For i = 0 To m_listStrTableDevicesGroup.Count - 1
            m_structColumnTemplate = New ColumnTemplate
            With m_structColumnTemplate
                'Columns that contains single column data
                'a- device name, device number, value comes empty, only description of column from language table
                'b- insert new structure to columns configuartion list
                .mColumnType = m_listenumTableDevicesGroup(i)
                .mColumnNumber = m_intTableTotalColumns
                .mFormat = m_listStrColumnsForamt(m_listenumTableDevicesGroup(i))
                .mDeviceName = m_listStrTableDevicesGroup(i)
                ' Fixed columns have no device, so they get device number -1 and keep the default
                ' mDeviceID.
                .mDeviceNumber = -1
                Select Case m_listenumTableDevicesGroup(i)
                    Case COLUMN_TYPE.ROW, COLUMN_TYPE.TO_TIME
                        m_listColumnTemplate.Add(m_intTableTotalColumns, m_structColumnTemplate)
                        m_intTableTotalColumns += 1
                    Case Else
                        'Check if at least one device in group is connected
                        If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(m_listStrTableDevicesGroup(i), m_listenumTableGroupsTypeOfIO(i)) Then
                            'Columns with single data per device
                            'a- find all devices in group 
                            m_listGroupConnectedDevices = m_objDevicesGroupsManager.GroupDevicesNumbers(m_listStrTableDevicesGroup(i), m_listenumTableGroupsCardsKind(i), True)
                            'b- for every device a new column created
                            'c- device name, device number inserted to column configuration
                            'd- insert new structure to columns configuartion list
                            For Each shortDeviceNumber In m_listGroupConnectedDevices
                                m_structColumnTemplate = New ColumnTemplate
                                With m_structColumnTemplate
                                    .mColumnType = m_listenumTableDevicesGroup(i)
                                    .mColumnNumber = m_intTableTotalColumns
                                    .mFormat = m_listStrColumnsForamt(m_listenumTableDevicesGroup(i))
                                    .mDeviceName = m_listStrTableDevicesGroup(i)
                                    ' The device ID is stored so that AddColumn can route each
                                    ' parsed (ID, value) pair to this column.
                                    .mDeviceID = m_objDevicesGroupsManager.GroupDeviceIDByDeviceNumber(.mDeviceName, shortDeviceNumber, m_listenumTableGroupsTypeOfIO(i))
                                    .mDeviceNumber = shortDeviceNumber
                                    m_listColumnTemplate.Add(m_intTableTotalColumns, m_structColumnTemplate)
                                    m_intTableTotalColumns += 1
                                End With
                            Next
                        End If
                End Select
            End With
        Next
    End Sub


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        ' The base call runs first. The sizing that follows needs m_objDevicesGroupsManager, and
        ' CreateColumnsTemplates must come after the group inserts below.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_intTotalConectedDevices = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("NestOpen", TypeOfIO.Input)
        m_structDeviceData = New structDeviceData
        ' If sizeof gives 4 for the Integer and 2 for each Int16, three connected nests make a
        ' record of (4+2)*3+2 = 20 bytes.
        m_intRecordSize = (Utilities.sizeof(m_structDeviceData.DeviceData) + (Utilities.sizeof(m_structDeviceData.DeviceValue))) * m_intTotalConectedDevices
        m_intRecordSize += Utilities.sizeof(m_structDeviceData.NestTime)

        ' NestMode's size is added once because the mode precedes all rows rather than repeating
        ' in each record.
        m_intTotalTableDataSize = TABLE_TOTAL_ROWS * m_intRecordSize + Utilities.sizeof(NestMode)


        ' Inserting at m_intIndex (2) keeps ROW and TO_TIME at columns 0 and 1, so nest columns
        ' start at 2.
        m_listStrTableDevicesGroup.Insert(m_intIndex, "NestOpen")
        m_listenumTableDevicesGroup.Insert(m_intIndex, COLUMN_TYPE.NESTOPEN)
        m_listenumTableGroupsTypeOfIO.Insert(m_intIndex, TypeOfIO.Input)
        m_listenumTableGroupsCardsKind.Insert(m_intIndex, CARD_KIND.AnalogSensor)

        m_intTableTotalRows = TABLE_TOTAL_ROWS
        ' Emptied so that CopyDataForReceive can Add row keys 0 to 49 again without duplicate-key
        ' errors.
        m_listRowsData.Clear()
        CreateColumnsTemplates()
    End Sub


    Protected Overrides Sub CopyDataForReceive()

        ' Shared cursor into conv_buf, starting at 1. Nothing here advances it, so successive
        ' elements are read only through what ElementConverterA does with it.
        Dim bytip As Integer = 1
        m_structRowLayout = New RowLayout(m_listColumnTemplate)
        ' Buffer layout is the mode once, then for each row the time followed by one (device ID,
        ' value) pair per connected nest.
        Utilities.ElementConverterA(conv_buf, NestMode, DataDirection.DataSending, bytip)

        For irowNum As Integer = 0 To TABLE_TOTAL_ROWS - 1
            m_structRowLayout = New RowLayout(m_listColumnTemplate)
            Try
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.NestTime, DataDirection.DataSending, bytip)
                ' Row numbers are shown 1-based while dictionary keys stay 0-based.
                m_structRowLayout.AddColumn(COLUMN_TYPE.ROW, irowNum + 1)
                m_structRowLayout.AddColumn(COLUMN_TYPE.TO_TIME, Utilities.FromNumToTime(m_structDeviceData.NestTime))
                For inestNumer = 1 To m_intTotalConectedDevices
                    Utilities.ElementConverterA(conv_buf, m_structDeviceData.DeviceData, DataDirection.DataSending, bytip)
                    Utilities.ElementConverterA(conv_buf, m_structDeviceData.DeviceValue, DataDirection.DataSending, bytip)
                    ' DeviceData is used as the device ID. The value lands in the column whose
                    ' template has that ID; an ID with no template is dropped, but its bytes are
                    ' still consumed, so later fields stay aligned.
                    m_structRowLayout.AddColumn(m_structDeviceData.DeviceData, m_structDeviceData.DeviceValue)
                Next


                ' The row is added only after all its fields parse. A throw anywhere in the row
                ' logs it and skips the row, and bytip stays wherever the failed read left it.
                m_listRowsData.Add(irowNum, m_structRowLayout)
            Catch ex As Exception
                Utilities.WriteErrorToFile("Nest Table", "CopyDataForReceive", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
            End Try

        Next

    End Sub

    Protected Overrides Sub CopyDataForTransmit()

        Dim bytip As Integer = 1
        ' Writes in the same order CopyDataForReceive reads: the mode, then each row's time and
        ' its pairs.
        Utilities.ElementConverterA(conv_buf, NestMode, DataDirection.DataFromFileToTable, bytip)

        For irowNum As Integer = 0 To TABLE_TOTAL_ROWS - 1

            m_structRowLayout = m_listRowsData(irowNum)

            ' Finds the TO_TIME column by both name and number 1. If none matches, GetColumsData
            ' throws, and nothing in this method catches it.
            m_structDeviceData.NestTime = Utilities.FromTimeToNum(m_structRowLayout.GetColumsData("TO_TIME", 1))
            Utilities.ElementConverterA(conv_buf, m_structDeviceData.NestTime, DataDirection.DataFromFileToTable, bytip)

            For inestNumer = 1 To m_intTotalConectedDevices
                'device data
                m_structDeviceData.DeviceData = m_structRowLayout.mRowColumnsData(1 + inestNumer).mDeviceID
                'device value
                m_structDeviceData.DeviceValue = m_structRowLayout.mRowColumnsData(1 + inestNumer).mValue
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.DeviceData, DataDirection.DataFromFileToTable, bytip)
                Utilities.ElementConverterA(conv_buf, m_structDeviceData.DeviceValue, DataDirection.DataFromFileToTable, bytip)
            Next inestNumer
        Next irowNum

    End Sub


    Protected Class ColumnTemplate
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Copies the name, device number, value, type and column number, but not mDeviceID or
        ''' mFormat. A missing source, or one with an empty name, yields a blank template.
        ''' </summary>
        Public Sub New(ByVal existObj As ColumnTemplate)
            If existObj Is Nothing OrElse existObj.mDeviceName = "" Then Exit Sub
            mDeviceName = existObj.mDeviceName
            mDeviceNumber = existObj.mDeviceNumber
            mValue = existObj.mValue
            mColumnType = existObj.mColumnType
            mColumnNumber = existObj.mColumnNumber
        End Sub

        Public mDeviceName As String
        Public mDeviceID As Integer
        Public mDeviceNumber As Int16
        Public mValue As Object

        Public mColumnType As COLUMN_TYPE
        Public mColumnNumber As Int16
        Public mFormat As String

    End Class

    ''' <summary>
    ''' Holds one row's cells keyed by column number, plus the first group name seen for each column
    ''' type.
    ''' </summary>
    Protected Class RowLayout
        Public Sub New(ByVal DevicesColumnsTemplate As Dictionary(Of Int16, ColumnTemplate))
            mlistDevicesColumnsTemplate = DevicesColumnsTemplate
            mColumnTypeGroupName = New Dictionary(Of COLUMN_TYPE, String)
            mRowColumnsData = New Dictionary(Of Int16, ColumnTemplate)
        End Sub
        ''' <summary>
        ''' A negative DeviceID matches a template by column type (ROW -2, TO_TIME -1); any other ID
        ''' matches by mDeviceID. When nothing matches, the value is ignored.
        ''' </summary>
        Public Sub AddColumn(ByVal DeviceID As Integer, ByVal RawData As Object)
            Dim ColumnType As COLUMN_TYPE
            Dim ColumnTemp As ColumnTemplate = If(DeviceID < 0, mlistDevicesColumnsTemplate.Values.FirstOrDefault(Function(x) x.mColumnType = DeviceID),
                                                                mlistDevicesColumnsTemplate.Values.FirstOrDefault(Function(x) x.mDeviceID = DeviceID))
            If IsNothing(ColumnTemp) Then Exit Sub
            ColumnType = ColumnTemp.mColumnType
            If Not mColumnTypeGroupName.ContainsKey(ColumnType) Then
                mColumnTypeGroupName.Add(ColumnType, ColumnTemp.mDeviceName)
            End If
            mColumnData = New ColumnTemplate
            mColumnData.mColumnNumber = ColumnTemp.mColumnNumber
            mColumnData.mColumnType = ColumnType
            mColumnData.mDeviceName = ColumnTemp.mDeviceName
            mColumnData.mFormat = ColumnTemp.mFormat
            mColumnData.mDeviceID = DeviceID
            mColumnData.mValue = RawData
            ' Adding the same column number twice throws; in CopyDataForReceive that drops the
            ' whole row through its Catch.
            mRowColumnsData.Add(ColumnTemp.mColumnNumber, mColumnData)

        End Sub
        Public Function GetColumsData(ByVal DeviceName As String, ByVal ColumnNumber As Int16) As Object
            ' Both name and number must match. When none does, mColumnData becomes Nothing and the
            ' next line throws.
            mColumnData = mRowColumnsData.Values.FirstOrDefault(Function(x) x.mDeviceName = DeviceName And x.mColumnNumber = ColumnNumber)
            Return mColumnData.mValue
        End Function
        Public Overloads Function GetDeviceGroupData(ByVal columnType As COLUMN_TYPE) As Object
            Dim result As Object = Nothing
            ' Returns 0 unless AddColumn has recorded this column type. Otherwise it returns the
            ' entry in mlistRawGroupsLayout under that type's group name, which throws if that
            ' name is absent.
            result = 0
            If mColumnTypeGroupName.ContainsKey(columnType) Then
                result = mlistRawGroupsLayout(mColumnTypeGroupName(columnType))
            End If
            Return result
        End Function

        Public Sub UpdateColumnValue(ByVal ColumnNumber As Int16, ByVal value As Object)
            ' Throws KeyNotFound if the row has no such column. The cell is re-added under the
            ' same key with its other fields kept.
            mColumnData = mRowColumnsData(ColumnNumber)
            mRowColumnsData.Remove(ColumnNumber)
            mColumnData.mValue = value
            mRowColumnsData.Add(ColumnNumber, mColumnData)

        End Sub


        Public mRowColumnsData As Dictionary(Of Int16, ColumnTemplate)
        Public mlistRawGroupsLayout As New Dictionary(Of String, Int16)
        Public mlistRawParsedGroupsLayout As New Dictionary(Of String, Byte())
        Public mbyteGroupDevicesLayoutAndValue As Byte()
        Public mColumnData As ColumnTemplate


        Private mlistDevicesColumnsTemplate As Dictionary(Of Int16, ColumnTemplate)
        Private mColumnTypeGroupName As Dictionary(Of COLUMN_TYPE, String)
    End Class

    ''' <summary>
    ''' These field types fix the width of each element in the buffer. NestTime is the numeric form
    ''' that FromNumToTime and FromTimeToNum convert.
    ''' </summary>
    Public Class structDeviceData
        Public NestTime As Int16
        Public DeviceData As Integer
        Public DeviceValue As Int16

    End Class

    Public Overrides Sub SetRowsAndColsNum()
        ' Sets only the row count; columns come from CreateColumnsTemplates.
        m_intTableTotalRows = TABLE_TOTAL_ROWS
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Dim bycolNum As Byte = 1

        ' Column 0 holds the generated row number, so it is not editable.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        For icol = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(icol) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_Nest0")
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("History_Time"))
        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.ColumnFormat(1) = "{0:00:00}"
        ' bycolNum starts at 1 and is incremented before use, so the first connected nest lands in
        ' column 2. Unconnected nest numbers are skipped, so with nests 1 and 3 connected, columns
        ' 2 and 3 get headers 1 and 3.
        For NestNumber As Int16 = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("NestOpen", TypeOfIO.Input)
            If (m_objDevicesGroupsManager.IsDeviceConnected("NestOpen", NestNumber, TypeOfIO.Input)) Then
                bycolNum += 1
                If NestMode = 1 Then
                    'Nest Mode transmit
                    dg_display.ColumnPresentation(bycolNum) = New DataGridViewCheckBoxCell
                Else
                    ' The combo is used only when both the NestOpen and NestClose groups have a
                    ' connected input; And evaluates both calls.
                    If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("NestOpen", TypeOfIO.Input) And _
                        m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("NestClose", TypeOfIO.Input) Then
                        'Nest Mode receive
                        dg_display.ColumnPresentation(bycolNum) = New DataGridViewComboBoxCell
                        For irow As Int16 = 0 To m_intTableTotalRows - 1
                            ' Each row's combo cell is given the three language items NestCol0,
                            ' NestCol1 and NestCol2.
                            dg_display.ComboCellList(irow, bycolNum) = Language.Item("NestCol0")
                            dg_display.ComboCellList(irow, bycolNum) = Language.Item("NestCol1")
                            dg_display.ComboCellList(irow, bycolNum) = Language.Item("NestCol2")
                        Next
                    Else
                        ' Without both groups connected, the nest column is shown but locked.
                        dg_display.TheDataGrid.Columns(bycolNum).ReadOnly = True
                    End If

                End If
                ' The header is the nest number itself, not the column position.
                dg_display.TheDataGrid.Columns(bycolNum).HeaderText = NestNumber
            End If
        Next
        Return True
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim icol As Integer
        For irow = 0 To m_listRowsData.Count - 1
            Try
                m_structRowLayout = m_listRowsData(irow)
                For icol = 0 To m_structRowLayout.mRowColumnsData.Count - 1
                    ' In NestMode 0, a nest cell shows language text keyed by its value. For
                    ' example, value 2 becomes "NestCol2", the same keys the combo uses.
                    If NestMode = 0 And icol > 1 Then
                        If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("NestOpen", TypeOfIO.Input) And _
                            m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("NestClose", TypeOfIO.Input) Then
                            If m_structRowLayout.mRowColumnsData.ContainsKey(icol) Then
                                m_structColumnTemplate = m_structRowLayout.mRowColumnsData(icol)
                                dg_table.AddData(Language.Item("NestCol" & m_structColumnTemplate.mValue), irow, icol)
                            End If
                        Else
                            ' If either group lacks a connected input, every nest cell shows the
                            ' "---" language entry instead of its value.
                            dg_table.AddData(Language.Item("---"), irow, icol)
                        End If
                    Else
                        ' Columns 0 and 1, and every nest cell in NestMode 1, show the stored
                        ' value as is. Columns the row lacks are skipped.
                        If m_structRowLayout.mRowColumnsData.ContainsKey(icol) Then
                            m_structColumnTemplate = m_structRowLayout.mRowColumnsData(icol)
                            dg_table.AddData(m_structColumnTemplate.mValue, irow, icol)
                        End If
                    End If
                Next icol
            Catch ex As Exception
                ' Errors are caught per row, so one bad row does not stop the rows after it.
                Utilities.WriteErrorToFile("NestVer24", "ConvertDataFromStructureToDataTable", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
            End Try
        Next irow
        ' Runs once, after all rows are written into dg_table.
        MyBase.UpdateHelpArray(dg_table)


    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Try
            For icol As Integer = 0 To m_intTableTotalColumns - 1
                ' In NestMode 1, a nest column comes from check boxes. Every other case reads the
                ' cell row by row below.
                If NestMode = 1 And icol > 1 Then
                    'transmit nest value
                    For irow As Integer = 0 To m_intTableTotalRows - 1
                        Dim value = dg_table.Item(irow, icol, -1)
                        ' Check-box text "True" becomes 1; anything else becomes 0.
                        If value = "True" Then value = 1 Else value = 0
                        m_listRowsData(irow).UpdateColumnValue(icol, value)
                    Next
                Else
                    'receive nest value
                    For irow As Integer = 0 To m_intTableTotalRows - 1
                        Dim value
                        If icol > 1 Then
                            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("NestOpen", TypeOfIO.Input) And _
                                m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("NestClose", TypeOfIO.Input) Then
                                ' The combo value is taken from the display grid rather than
                                ' dg_table.
                                value = dg_display.Item(irow, icol)
                            Else
                                ' With either group lacking a connected input, the nest value is
                                ' forced to 0.
                                value = 0
                            End If
                        Else
                            ' The row number and time come from dg_table. CopyDataForTransmit
                            ' later turns the time back into a number with FromTimeToNum.
                            value = dg_table.Item(irow, icol, -1)
                        End If
                        m_listRowsData(irow).UpdateColumnValue(icol, value)
                    Next
                End If
            Next
        Catch ex As Exception
            Utilities.WriteErrorToFile("Device", "UpdateStruct", 0, 0, ex.Message, 0, False, "", False)
            ' Any failure while copying grid values sets the ByRef AbortTransmit flag to True
            ' after logging.
            AbortTransmit = True
        End Try

    End Sub


End Class
