' Base logic for schedule tables of up to 50 rows, where each row holds a day, a start time, an
' optional end time and one value per connected device, moved between the card buffer conv_buf and
' a grid. InitializeTable sets the cell formats, the day and time headers and the first two group
' entries; once further groups are appended, CreateColumnsTemplates turns each group entry into
' one or more numbered column templates. CopyDataForReceive reads each row into a RowLayout keyed
' by those column numbers, ConvertDataFromStructureToDataTable and PrepareGridForDisplay fill and
' format the grid, UpdateStruct copies edits back, and CopyDataForTransmit writes the rows out in
' the same field order they were read. The column number is the one key shared by templates, row
' cells and grid columns, so all three must stay aligned.
Option Explicit On

Imports DalnoMex
Imports System.Windows.Forms

Public Class WaterFeedLightBaseClassVer24
    Inherits cPlatinumProTable
    ' CONST
    Protected Const TABLE_TOTAL_ROWS As Short = 50
    ''' <summary>
    ''' Column numbers of the day and start time cells, passed to GetColumsData together with the
    ''' names "DAY" and "FROM_TIME" when transmitting.
    ''' </summary>
    Protected Const DAY_COLUMN As Byte = 0
    Protected Const FROM_TIME_COLUMN As Byte = 1
    Protected Const TO_TIME_COLUMN As Byte = 2

    ' Field
    '-------

    Public Structure structDeviceData
        ''' <summary>
        ''' Scratch record reused for every row: the three header fields are filled once per row,
        ''' and DeviceInfo and Value are refilled for each device pair.
        ''' </summary>
        Dim Day As Short
        Dim StartTime As Integer
        Dim EndTime As Integer
        Dim DeviceInfo As Integer
        Dim Value As Short
    End Structure

    ''' <summary>
    ''' The negative values let RowLayout.AddColumn find the day and time templates by column type
    ''' when given a negative id, while device columns are matched by their non-negative device ID;
    ''' DAY = -3 makes FROM_TIME -2, TO_TIME -1 and WATER 0.
    ''' </summary>
    Protected Enum COLUMN_TYPE As Short
        DAY = -3S
        FROM_TIME
        TO_TIME
        WATER
        FEED
        AUGER
        LIGHT
        SILO
        LIGHT_DIMMER
    End Enum

    ''' <summary>
    ''' Column number of the TO_TIME cell that CopyDataForTransmit reads the end time from.
    ''' </summary>
    Protected m_intEndTimeColumn As Byte
    ''' <summary>
    ''' Rows keyed 0 to 49 by row index, filled by CopyDataForReceive and read by display,
    ''' UpdateStruct and transmit; transmit expects every key to be present.
    ''' </summary>
    Protected m_listRowsData As New Dictionary(Of Short, RowLayout)
    Protected m_listStruct_DeviceData As New Dictionary(Of Short, RowLayout)
    Protected m_structRowLayout As RowLayout
    Protected m_strDayTimeColumnsHeaders As New List(Of String)
    Protected m_enumDeviceByColumn As SortedList(Of Short, UInteger)
    Protected m_intTableTotalDevices As Short
    Protected m_listTableConnectedDevices As Dictionary(Of String, List(Of Short))
    Protected m_listGroupConnectedDevices As List(Of Short)
    ''' <summary>
    ''' Scratch slot for building templates; since ColumnTemplate is a class, each template needs
    ''' its own New or every dictionary entry would share one object.
    ''' </summary>
    Protected m_structColumnTemplate As ColumnTemplate
    ''' <summary>
    ''' Column templates keyed by column number, numbered 0, 1, 2, ... in the order
    ''' CreateColumnsTemplates adds them.
    ''' </summary>
    Protected m_listColumnTemplate As New Dictionary(Of Short, ColumnTemplate)
    ''' <summary>
    ''' The four group lists below are parallel: index i gives one group's name, column type, IO
    ''' type and card kind, and CreateColumnsTemplates walks them by that shared index.
    ''' </summary>
    Protected m_listStrTableDevicesGroup As New List(Of String)
    Protected m_listenumTableDevicesGroup As New List(Of COLUMN_TYPE)
    Protected m_listenumTableGroupsTypeOfIO As New List(Of TypeOfIO)
    Protected m_listenumTableGroupsCardsKind As New List(Of CARD_KIND)
    Protected m_intIndex As Short
    Protected m_listDevicesValues As Object

    ''' <summary>
    ''' Display format per column type; each type is added once, so InitializeTable can fill it only
    ''' once per instance, as a repeated Add throws.
    ''' </summary>
    Private m_listStrColumnsForamt As New Dictionary(Of COLUMN_TYPE, String)

    Protected m_structDeviceData As structDeviceData
    ''' <summary>
    ''' Number of device value pairs in each buffered row, used by both receive and transmit.
    ''' </summary>
    Protected m_intTotalConectedDevices As Short

    ' Methods
    '--------
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' The PX3 family tables with command 216 or 208 and no feed by quantity show start and end
        ' times with three digit pairs; a cell value of 123045 formats as "12:30:45", while the
        ' two-pair format shows 930 as "09:30".
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Select Case m_enumPlatinumType
            Case ControllerType.PX3, ControllerType.PX3_Plus, ControllerType.PX3_Lite
                If m_intTableCommandID = 216S Or m_intTableCommandID = 208S Then
                    If m_objProgramSetup.FeedByQuantity = 0 Then
                        m_listStrColumnsForamt.Add(COLUMN_TYPE.FROM_TIME, "{0:00:00:00}")
                        m_listStrColumnsForamt.Add(COLUMN_TYPE.TO_TIME, "{0:00:00:00}")
                    Else
                        m_listStrColumnsForamt.Add(COLUMN_TYPE.FROM_TIME, "{0:00:00}")
                        m_listStrColumnsForamt.Add(COLUMN_TYPE.TO_TIME, "{0:00:00}")
                    End If
                Else
                    m_listStrColumnsForamt.Add(COLUMN_TYPE.FROM_TIME, "{0:00:00}")
                    m_listStrColumnsForamt.Add(COLUMN_TYPE.TO_TIME, "{0:00:00}")
                End If

            Case Else
                m_listStrColumnsForamt.Add(COLUMN_TYPE.FROM_TIME, "{0:00:00}")
                m_listStrColumnsForamt.Add(COLUMN_TYPE.TO_TIME, "{0:00:00}")

        End Select

        ' Gen2 gets only two headers, so on Gen2 no TO_TIME group entry may follow, since its
        ' header would be looked up past the end of this list.
        If m_enumPlatinumType = ControllerType.Gen2 Then
            m_strDayTimeColumnsHeaders.AddRange({Language("PP_Day"), Language("PP_FromTime")})
        Else
            m_strDayTimeColumnsHeaders.AddRange({Language("PP_Day"), Language("PP_FromTime"), Language("PP_ToTime")})
        End If

        ' The group lists start with the day and start time columns, before the TO_TIME column
        ' and the device groups each table adds; the day and the devices' values show as whole
        ' numbers.
        m_listStrTableDevicesGroup.AddRange({"DAY", "FROM_TIME"})
        m_listenumTableDevicesGroup.AddRange({COLUMN_TYPE.DAY, COLUMN_TYPE.FROM_TIME})
        m_listenumTableGroupsTypeOfIO.AddRange({TypeOfIO.None, TypeOfIO.None})
        m_listenumTableGroupsCardsKind.AddRange({CARD_KIND.ABS_NO_CARD, CARD_KIND.ABS_NO_CARD})
        ' One format per remaining type, so every type found in the group list has an entry when
        ' CreateColumnsTemplates looks it up.
        For Each enumColumnType As COLUMN_TYPE In {COLUMN_TYPE.DAY, COLUMN_TYPE.WATER, COLUMN_TYPE.FEED, COLUMN_TYPE.AUGER, COLUMN_TYPE.LIGHT, COLUMN_TYPE.SILO, COLUMN_TYPE.LIGHT_DIMMER}
            m_listStrColumnsForamt.Add(enumColumnType, "{0:0}")
        Next
    End Sub

    ''' <summary>
    ''' Builds one template per day or time entry, one per silo entry when feeding by quantity, and
    ''' one per connected device for other groups. For example, DAY 0, FROM_TIME 1, TO_TIME 2 and
    ''' two connected water devices give columns 3 and 4. The counter restarts at 0 while the
    ''' template dictionary is never cleared, so this expects it to be empty.
    ''' </summary>
    Protected Sub CreateColumnsTemplates()
        Dim intDeviceColumnsIndex As Integer
        m_intTableTotalColumns = 0
        Dim intCurrnetSiloNumbmer As Byte = 1
        'DEVICE TYPE 0 = water/1=feed/2=auger/3=light/4=silo

        For intDeviceColumnsIndex = 0 To m_listStrTableDevicesGroup.Count - 1
            m_structColumnTemplate = New ColumnTemplate
            m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroup(intDeviceColumnsIndex)
            m_structColumnTemplate.mColumnNumber = CShort(m_intTableTotalColumns)
            m_structColumnTemplate.mFormat = m_listStrColumnsForamt(m_listenumTableDevicesGroup(intDeviceColumnsIndex))
            m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroup(intDeviceColumnsIndex)
            m_structColumnTemplate.mDeviceNumber = -1
            ' Only the first branch adds a column unconditionally; the others may add none, so the
            ' column count can be smaller than the group count.
            Select Case m_listenumTableDevicesGroup(intDeviceColumnsIndex)
                Case COLUMN_TYPE.DAY, COLUMN_TYPE.FROM_TIME, COLUMN_TYPE.TO_TIME
                    ' The header is taken at the same index as the group entry, so day and time
                    ' groups must come first and in the same order as the headers.
                    m_structColumnTemplate.mDeviceDisplayName = m_strDayTimeColumnsHeaders(intDeviceColumnsIndex)
                    m_listColumnTemplate.Add(CShort(m_intTableTotalColumns), m_structColumnTemplate)
                    m_intTableTotalColumns += 1

                Case COLUMN_TYPE.SILO
                    ' at first we create a column for each existing silo, if the controller is feed by quantity
                    If m_objProgramSetup.FeedByQuantity Then
                        ' Each SILO entry in the group list yields exactly one column, numbered by
                        ' the running silo counter, so two SILO entries give "<group display name>
                        ' 1" and "<group display name> 2".
                        m_structColumnTemplate = New ColumnTemplate
                        m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroup(intDeviceColumnsIndex)
                        m_structColumnTemplate.mColumnNumber = CShort(m_intTableTotalColumns)
                        m_structColumnTemplate.mFormat = m_listStrColumnsForamt(m_listenumTableDevicesGroup(intDeviceColumnsIndex))
                        m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroup(intDeviceColumnsIndex)
                        m_structColumnTemplate.mDeviceID = CInt(m_objDevicesGroupsManager.ToDeviceID(m_structColumnTemplate.mDeviceName, intCurrnetSiloNumbmer, DeviceIOType.CONVERTER))
                        m_structColumnTemplate.mDeviceDisplayName = m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(m_structColumnTemplate.mDeviceID))
                        m_structColumnTemplate.mDeviceDisplayName &= " " & intCurrnetSiloNumbmer.ToString
                        m_structColumnTemplate.mDeviceNumber = intCurrnetSiloNumbmer
                        m_listColumnTemplate.Add(CShort(m_intTableTotalColumns), m_structColumnTemplate)
                        m_intTableTotalColumns += 1
                        intCurrnetSiloNumbmer += CByte(1)
                    End If
                Case COLUMN_TYPE.LIGHT_DIMMER
                    If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(m_listStrTableDevicesGroup(intDeviceColumnsIndex), m_listenumTableGroupsTypeOfIO(intDeviceColumnsIndex)) Then
                        m_listGroupConnectedDevices = m_objDevicesGroupsManager.GroupDevicesNumbers(m_listStrTableDevicesGroup(intDeviceColumnsIndex), _
                                                                                                     m_listenumTableGroupsCardsKind(intDeviceColumnsIndex), True)
                        ' Converter-card devices of the same group are appended, and the sort
                        ' orders the columns by device number across both card kinds, e.g. card
                        ' devices 1 and 3 with converter device 2 give columns for 1, 2, 3.
                        m_listGroupConnectedDevices.AddRange(m_objDevicesGroupsManager.GroupDevicesNumbers(m_listStrTableDevicesGroup(intDeviceColumnsIndex), _
                                                            CARD_KIND.CONVERTER, True))
                        m_listGroupConnectedDevices.Sort()
                        For Each DeviceNumber As Short In m_listGroupConnectedDevices
                            m_structColumnTemplate = New ColumnTemplate
                            m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroup(intDeviceColumnsIndex)
                            m_structColumnTemplate.mColumnNumber = CShort(m_intTableTotalColumns)
                            m_structColumnTemplate.mFormat = m_listStrColumnsForamt(m_listenumTableDevicesGroup(intDeviceColumnsIndex))
                            m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroup(intDeviceColumnsIndex)
                            m_structColumnTemplate.mDeviceID = CInt(m_objDevicesGroupsManager.GroupDeviceIDByDeviceNumber(m_structColumnTemplate.mDeviceName, DeviceNumber, m_listenumTableGroupsTypeOfIO(intDeviceColumnsIndex)))
                            m_structColumnTemplate.mDeviceDisplayName = m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(m_structColumnTemplate.mDeviceID))
                            m_structColumnTemplate.mDeviceDisplayName &= " " & CInt(DeviceNumber).ToString
                            m_structColumnTemplate.mDeviceNumber = DeviceNumber
                            m_listColumnTemplate.Add(CShort(m_intTableTotalColumns), m_structColumnTemplate)
                            m_intTableTotalColumns += 1
                        Next
                    End If
                Case Else
                    ' we add columns only if the group is consist of connected devices
                    If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(m_listStrTableDevicesGroup(intDeviceColumnsIndex), m_listenumTableGroupsTypeOfIO(intDeviceColumnsIndex)) = True Then
                        ' Only connected devices are listed, so the columns match the devices that
                        ' send value pairs.
                        m_listGroupConnectedDevices = m_objDevicesGroupsManager.GroupDevicesNumbers(m_listStrTableDevicesGroup(intDeviceColumnsIndex), _
                                                                            m_listenumTableGroupsCardsKind(intDeviceColumnsIndex), True)

                        For Each DeviceNumber As Short In m_listGroupConnectedDevices
                            m_structColumnTemplate = New ColumnTemplate
                            m_structColumnTemplate.mColumnType = m_listenumTableDevicesGroup(intDeviceColumnsIndex)
                            m_structColumnTemplate.mColumnNumber = CShort(m_intTableTotalColumns)
                            m_structColumnTemplate.mFormat = m_listStrColumnsForamt(m_listenumTableDevicesGroup(intDeviceColumnsIndex))
                            m_structColumnTemplate.mDeviceName = m_listStrTableDevicesGroup(intDeviceColumnsIndex)
                            m_structColumnTemplate.mDeviceID = CInt(m_objDevicesGroupsManager.GroupDeviceIDByDeviceNumber(m_structColumnTemplate.mDeviceName, DeviceNumber, m_listenumTableGroupsTypeOfIO(intDeviceColumnsIndex)))
                            m_structColumnTemplate.mDeviceDisplayName = m_objDevicesGroupsManager.GroupNameForDisplay(CUInt(m_structColumnTemplate.mDeviceID))
                            m_structColumnTemplate.mDeviceDisplayName &= " " & CInt(DeviceNumber).ToString
                            m_structColumnTemplate.mDeviceNumber = DeviceNumber
                            m_listColumnTemplate.Add(CShort(m_intTableTotalColumns), m_structColumnTemplate)
                            m_intTableTotalColumns += 1
                        Next

                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Applies each template's header, centred alignment and format to the grid column with the
    ''' same index; the grid must already have at least m_intTableTotalColumns columns. Returns True
    ''' in all cases.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim intColumnIndex As Integer
        For intColumnIndex = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(intColumnIndex).HeaderText = m_listColumnTemplate(CShort(intColumnIndex)).mDeviceDisplayName
            dg_display.ColumnAlignment(intColumnIndex) = DataGridViewContentAlignment.MiddleCenter
            ' A template format of "CheckBox" makes the column show check boxes instead of
            ' formatted text.
            If m_listColumnTemplate(CShort(intColumnIndex)).mFormat = "CheckBox" Then
                dg_display.ColumnPresentation(intColumnIndex) = New DataGridViewCheckBoxCell
            Else
                dg_display.ColumnFormat(intColumnIndex) = m_listColumnTemplate(CShort(intColumnIndex)).mFormat
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Takes the grid's values into the rows' columns, which CopyDataForTransmit sends.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Rows are read by keys 0 to Count - 1, so the row keys must be contiguous from 0.
        For intRowIndex As Integer = 0 To m_listRowsData.Count - 1
            ' The keys are copied with ToList because UpdateColumnValue removes and re-adds the
            ' key, which would break a live enumeration of the dictionary's Keys.
            For Each intColIndex As Short In m_listRowsData(CShort(intRowIndex)).mRowColumnsData.Keys.ToList
                ' The grid column index is the cell's column number, the same key used by the
                ' templates.
                m_listRowsData(CShort(intRowIndex)).UpdateColumnValue(intColIndex, dg_table(intRowIndex, intColIndex))
            Next
        Next
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = TABLE_TOTAL_ROWS
    End Sub


    ''' <summary>
    ''' Copies every cell of the 50 rows into the table cell with the same row and column number,
    ''' then lets the base class refresh its help array.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim intRowIndex As Integer
        Dim intColIndex As Integer


        For intRowIndex = 0 To TABLE_TOTAL_ROWS - 1
            Try
                ' A missing row or column key throws and is swallowed, so the rest of that row is
                ' left out of the table.
                m_structRowLayout = m_listRowsData(CShort(intRowIndex))
                ' Cells are fetched by keys 0 to Count - 1, which assumes the row holds a
                ' contiguous run of column numbers.
                For intColIndex = 0 To m_structRowLayout.mRowColumnsData.Count - 1
                    m_structColumnTemplate = m_structRowLayout.mRowColumnsData(CShort(intColIndex))
                    If m_structColumnTemplate.mDeviceName.Contains("Silo") Then
                        ' The converted weight is written back into the row's own cell object, so
                        ' from here on the row holds view units until CopyDataForTransmit converts
                        ' them with WeightToTransmit.
                        m_structColumnTemplate.mValue = WeightToViewNoFormat(CSng(m_structColumnTemplate.mValue))
                    End If
                    dg_table.AddData(m_structColumnTemplate.mValue, intRowIndex, intColIndex)
                Next

            Catch ex As Exception
            End Try


        Next

        MyBase.UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Rebuilds all 50 rows from conv_buf, starting at position 1. Each record is day, start time,
    ''' end time, then one device ID and value pair per connected device; this order must match
    ''' CopyDataForTransmit.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        Dim intCurrentRow As Integer
        m_intIndex = 1
        For intCurrentRow = 0 To TABLE_TOTAL_ROWS - 1
            ' read the day column
            m_structRowLayout = New RowLayout(m_listColumnTemplate)
            m_listDevicesValues = New List(Of Single)
            Try
                ' All three header fields are read even when the table has no TO_TIME column,
                ' because each record always carries them; transmit writes 0 as the end time in
                ' that case.
                ElementConverterA(conv_buf, m_structDeviceData.Day, DataDirection.FromCardToMatrix, m_intIndex)

                ElementConverterA(conv_buf, m_structDeviceData.StartTime, DataDirection.FromCardToMatrix, m_intIndex)
                ElementConverterA(conv_buf, m_structDeviceData.EndTime, DataDirection.FromCardToMatrix, m_intIndex)
                ' The Day colum always on -3
                m_structRowLayout.AddColumn(COLUMN_TYPE.DAY, m_structDeviceData.Day)

                ' Now FromTime
                Select Case m_enumPlatinumType
                    Case ControllerType.PX3, ControllerType.PX3_Plus, ControllerType.PX3_Lite
                        If m_intTableCommandID = 216 Or m_intTableCommandID = 208 Then
                            If m_objProgramSetup.FeedByQuantity = 0 Then
                                ' The seconds converter here pairs with FromTimeHHMMSS_ToNumNew in
                                ' CopyDataForTransmit, under the same PX3 family, command 216 or
                                ' 208, and no feed by quantity conditions.
                                m_structRowLayout.AddColumn(COLUMN_TYPE.FROM_TIME, FromNumToTimesecNew(m_structDeviceData.StartTime))
                            Else
                                m_structRowLayout.AddColumn(COLUMN_TYPE.FROM_TIME, FromNumToTime(m_structDeviceData.StartTime))
                            End If
                        Else
                            m_structRowLayout.AddColumn(COLUMN_TYPE.FROM_TIME, FromNumToTime(m_structDeviceData.StartTime))
                        End If
                    Case Else
                        m_structRowLayout.AddColumn(COLUMN_TYPE.FROM_TIME, FromNumToTime(m_structDeviceData.StartTime))
                End Select

                ' And finally TOTime if needed
                If m_objProgramSetup.FeedByQuantity <> 0 Then
                    ' The end time cell is kept only for feed by quantity and classes other than
                    ' these three; CopyDataForTransmit uses the same names to set its device key
                    ' offset, so both lists must stay in step.
                    If Not Me.GetType.Name = "LightForFeedDaysVer24" And Not Me.GetType.Name = "LightForNoFeedDaysVer24" And Not Me.GetType.Name = "WaterAndFeedVer24" Then
                        m_structRowLayout.AddColumn(COLUMN_TYPE.TO_TIME, FromNumToTime(m_structDeviceData.EndTime))
                    End If
                End If

                ' All the other devices
                For intCurrentDevice As Integer = 1 To m_intTotalConectedDevices
                    ' Each pair names the device by ID, and AddColumn places the value in the
                    ' column whose template has that ID; an ID with no template is silently
                    ' dropped.
                    ElementConverterA(conv_buf, m_structDeviceData.DeviceInfo, DataDirection.FromCardToMatrix, m_intIndex)
                    ElementConverterA(conv_buf, m_structDeviceData.Value, DataDirection.FromCardToMatrix, m_intIndex)

                    Try
                        ' A second value for a column already in the row throws on the duplicate
                        ' key and is skipped here, keeping the first value.
                        m_structRowLayout.AddColumn(m_structDeviceData.DeviceInfo, m_structDeviceData.Value)
                    Catch ex As Exception
                    End Try
                Next

                ' If this row key already exists, Add throws and the whole row is dropped by the
                ' outer Catch, so m_listRowsData must be empty beforehand for new data to land.
                m_listRowsData.Add(CShort(intCurrentRow), m_structRowLayout)

            Catch ex As Exception

            End Try

        Next
    End Sub

    ''' <summary>
    ''' Writes all 50 rows back to conv_buf in the receive order: day, start time, end time, then
    ''' device ID and value pairs. Every row key 0 to 49 must exist, and no exception is caught
    ''' here.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim intDeviceNoFromList As Short
        Dim intDeviceIndex As Integer
        Dim intTransmitPosition As Integer

        intDeviceNoFromList = 1
        m_intIndex = 1
        ' These three class names have no TO_TIME column, nor has any table without feed by
        ' quantity, so device columns start one key earlier.
        ' With intDeviceNoFromList left at 1 the first device is at key 2; raised to 2 it is at
        ' key 3. Renaming any of these classes changes this silently, and CopyDataForReceive tests
        ' the same names and feed by quantity.
        If m_objProgramSetup.FeedByQuantity <> 0 And Me.GetType.Name <> "LightForFeedDaysVer24" And Me.GetType.Name <> "LightForNoFeedDaysVer24" And Me.GetType.Name <> "WaterAndFeedVer24" Then
            intDeviceNoFromList += CShort(1)
        End If
        For intTransmitPosition = 0 To TABLE_TOTAL_ROWS - 1
            m_structRowLayout = m_listRowsData(CShort(intTransmitPosition))
            ' GetColumsData needs both the name and the column number to match; a missing cell
            ' makes it fail with a NullReferenceException.
            m_structDeviceData.Day = CShort(m_structRowLayout.GetColumsData("DAY", DAY_COLUMN))
            Select Case m_enumPlatinumType
                Case ControllerType.PX3, ControllerType.PX3_Plus, ControllerType.PX3_Lite
                    If m_intTableCommandID = 216 Or m_intTableCommandID = 208 Then
                        If m_objProgramSetup.FeedByQuantity <> 0 Then
                            m_structDeviceData.StartTime = FromTimeToNum(CStr(m_structRowLayout.GetColumsData("FROM_TIME", FROM_TIME_COLUMN)))
                        Else
                            ' The inverse of the receive branch: with no feed by quantity these
                            ' tables hold times with seconds.
                            m_structDeviceData.StartTime = CInt(FromTimeHHMMSS_ToNumNew(CStr(m_structRowLayout.GetColumsData("FROM_TIME", FROM_TIME_COLUMN))))
                        End If
                    Else
                        m_structDeviceData.StartTime = FromTimeToNum(CStr(m_structRowLayout.GetColumsData("FROM_TIME", FROM_TIME_COLUMN)))
                    End If
                Case Else
                    m_structDeviceData.StartTime = FromTimeToNum(CStr(m_structRowLayout.GetColumsData("FROM_TIME", FROM_TIME_COLUMN)))
            End Select

            If m_objProgramSetup.FeedByQuantity <> 0 Then
                ' Light tables here are recognised by command ID, whereas receive recognises them
                ' by class name; both must describe the same tables.
                If m_intTableCommandID <> CommandIDRelatedToTables.LightNoFeedDays And m_intTableCommandID <> CommandIDRelatedToTables.LightFeedDays Then
                    m_structDeviceData.EndTime = FromTimeToNum(CStr(m_structRowLayout.GetColumsData("TO_TIME", m_intEndTimeColumn)))
                Else
                    m_structDeviceData.EndTime = 0
                End If
            Else
                m_structDeviceData.EndTime = 0
            End If

            ElementConverterA(conv_buf, m_structDeviceData.Day, DataDirection.FromMatrixToCard, m_intIndex)

            ElementConverterA(conv_buf, m_structDeviceData.StartTime, DataDirection.FromMatrixToCard, m_intIndex)
            ElementConverterA(conv_buf, m_structDeviceData.EndTime, DataDirection.FromMatrixToCard, m_intIndex)

            ' now All the Device
            For intDeviceIndex = 1 To m_intTotalConectedDevices
                ' first check if we need to convert value
                If m_structRowLayout.mRowColumnsData(CShort(intDeviceNoFromList + intDeviceIndex)).mDeviceName.Contains("Silo") Then
                    m_structDeviceData.Value = CShort(WeightToTransmit(CSng(m_structRowLayout.mRowColumnsData(CShort(intDeviceNoFromList + intDeviceIndex)).mValue)))
                Else
                    ' Values outside the Short range throw an OverflowException here.
                    m_structDeviceData.Value = CShort(m_structRowLayout.mRowColumnsData(CShort(intDeviceNoFromList + intDeviceIndex)).mValue)
                End If

                ' The device ID is the one AddColumn stored when the row was received, so each
                ' pair is sent back under the same ID.
                m_structDeviceData.DeviceInfo = m_structRowLayout.mRowColumnsData(CShort(intDeviceNoFromList + intDeviceIndex)).mDeviceID
                ElementConverterA(conv_buf, m_structDeviceData.DeviceInfo, DataDirection.FromMatrixToCard, m_intIndex)
                ElementConverterA(conv_buf, m_structDeviceData.Value, DataDirection.FromMatrixToCard, m_intIndex)

            Next
        Next
    End Sub

    ' Sub Classes' Fields And Methods
    '--------------------------------
    Protected Class ColumnTemplate
        ''' <summary>
        ''' One class serves both as a column template and as a cell in a row, where mValue holds
        ''' the cell's value.
        ''' </summary>
        Public mDeviceName As String
        Public mDeviceID As Integer
        Public mDeviceDisplayName As String
        Public mDeviceNumber As Short
        Public mValue As Object
        Public mColumnType As COLUMN_TYPE
        Public mColumnNumber As Short ' Starting From 0
        Public mFormat As String

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copies the descriptive fields and the value but not mDeviceID or mFormat, which stay at
        ''' their defaults; a source that is Nothing or has an empty device name yields an
        ''' all-default object.
        ''' </summary>
        Public Sub New(existObj As ColumnTemplate)
            If existObj Is Nothing OrElse existObj.mDeviceName = "" Then
            Else
                Me.mDeviceName = existObj.mDeviceName
                Me.mDeviceDisplayName = existObj.mDeviceDisplayName
                Me.mDeviceNumber = existObj.mDeviceNumber
                Me.mValue = existObj.mValue
                Me.mColumnType = existObj.mColumnType
                Me.mColumnNumber = existObj.mColumnNumber
            End If
        End Sub
    End Class

    ''' <summary>
    ''' One table row: its cells keyed by column number, plus the first group name seen per column
    ''' type, which GetDeviceGroupData uses.
    ''' </summary>
    Protected Class RowLayout
        Public mRowColumnsData As Dictionary(Of Short, ColumnTemplate)
        Public mlistRawGroupsLayout As New Dictionary(Of String, Short)
        Public mlistRawParsedGroupsLayout As New Dictionary(Of String, Byte())
        Public mbyteGroupDevicesLayoutAndValue As Byte()

        Private mColumnData As ColumnTemplate
        Private mlistDevicesColumnsTemplate As Dictionary(Of Short, ColumnTemplate)
        Private mColumnTypeGroupName As Dictionary(Of COLUMN_TYPE, String)

        Public Sub New(ByVal DevicesColumnsTemplate As Dictionary(Of Short, ColumnTemplate))
            ' The table's template dictionary is held by reference, not copied, so every row sees
            ' the same templates.
            mlistDevicesColumnsTemplate = DevicesColumnsTemplate
            mColumnTypeGroupName = New Dictionary(Of COLUMN_TYPE, String)
            mRowColumnsData = New Dictionary(Of Short, ColumnTemplate)
        End Sub

        ''' <summary>
        ''' A negative DeviceID is matched against the column type (-3 finds DAY), any other against
        ''' the template's device ID; the first match wins and no match adds nothing. The new cell
        ''' takes the template's number, type, name and format, the given value and DeviceID, and
        ''' Add throws if that column is already filled in this row.
        ''' </summary>
        Public Sub AddColumn(ByVal DeviceID As Integer, ByVal RawData As Object)
            Dim currentColumnTemplate As ColumnTemplate
            Dim currentColumnType As COLUMN_TYPE

            If DeviceID < 0 Then
                currentColumnTemplate = (From it As ColumnTemplate In mlistDevicesColumnsTemplate.Values Where CType(it.mColumnType, Integer) = DeviceID).FirstOrDefault
            Else
                currentColumnTemplate = (From it As ColumnTemplate In mlistDevicesColumnsTemplate.Values Where it.mDeviceID = DeviceID).FirstOrDefault
            End If


            If IsNothing(currentColumnTemplate) Then
                Exit Sub
            End If
            currentColumnType = currentColumnTemplate.mColumnType

            If Not mColumnTypeGroupName.ContainsKey(currentColumnType) Then
                mColumnTypeGroupName.Add(currentColumnType, currentColumnTemplate.mDeviceName)
            End If

            mColumnData = New ColumnTemplate
            mColumnData.mColumnNumber = currentColumnTemplate.mColumnNumber
            mColumnData.mColumnType = currentColumnType
            mColumnData.mDeviceName = currentColumnTemplate.mDeviceName
            mColumnData.mFormat = currentColumnTemplate.mFormat
            mColumnData.mValue = RawData
            mColumnData.mDeviceID = DeviceID
            mRowColumnsData.Add(currentColumnTemplate.mColumnNumber, mColumnData)
        End Sub

        ''' <summary>
        ''' Finds the cell whose name and column number both match, e.g. "DAY" and 0; with no match
        ''' the mValue access throws.
        ''' </summary>
        Public Function GetColumsData(ByVal DeviceName As String, ByVal ColumnNumber As Short) As Object
            mColumnData = (From it As ColumnTemplate In mRowColumnsData.Values Where it.mDeviceName = DeviceName And it.mColumnNumber = ColumnNumber).FirstOrDefault
            Return mColumnData.mValue
        End Function

        ''' <summary>
        ''' Returns a group's data for one row: for water, feed, auger and light, the raw layout
        ''' stored under the group name, or 0 if this row has no such column; for silos, a list of
        ''' the cell values; for dimmers, a dictionary keyed by each cell's mDeviceNumber. Silo and
        ''' dimmer return Nothing when the row has no such cells, as do all other types.
        ''' </summary>
        Public Function GetDeviceGroupData(ByVal columnType As COLUMN_TYPE) As Object
            Dim columnsList As List(Of ColumnTemplate)
            Dim output As Object = Nothing

            Select Case columnType
                Case COLUMN_TYPE.WATER, COLUMN_TYPE.FEED, COLUMN_TYPE.AUGER, COLUMN_TYPE.LIGHT
                    output = 0
                    If mColumnTypeGroupName.ContainsKey(columnType) Then
                        ' The group name must be a key in mlistRawGroupsLayout or this lookup
                        ' throws.
                        Return mlistRawGroupsLayout(mColumnTypeGroupName(columnType))
                    End If
                Case COLUMN_TYPE.SILO
                    columnsList = (From it As ColumnTemplate In mRowColumnsData.Values Where it.mColumnType = columnType).ToList
                    If columnsList.Count > 0 Then
                        output = New List(Of Object)
                        For intCounter As Integer = 0 To columnsList.Count - 1
                            output.Add(columnsList(intCounter).mValue)
                        Next
                    End If
                Case COLUMN_TYPE.LIGHT_DIMMER
                    Dim listDimmer = (From it As ColumnTemplate In mRowColumnsData.Values Where it.mColumnType = columnType).ToList
                    If listDimmer.Count > 0 Then
                        output = New Dictionary(Of Short, Byte)
                        For intCounter = 0 To listDimmer.Count - 1
                            output.Add(listDimmer(intCounter).mDeviceNumber, CByte(listDimmer(intCounter).mValue))
                        Next
                    End If

            End Select

            Return output
        End Function

        ''' <summary>
        ''' Replaces the value of the cell with the given column number, keeping it under the same
        ''' key; the key must already exist or the lookup throws.
        ''' </summary>
        Public Sub UpdateColumnValue(ByVal ColumnNumber As Short, ByVal value As Object)
            mColumnData = mRowColumnsData(ColumnNumber)
            mRowColumnsData.Remove(ColumnNumber)
            mColumnData.mValue = value
            mRowColumnsData.Add(ColumnNumber, mColumnData)
        End Sub

        ''' <summary>
        ''' Tests the cell in mColumnData, which holds whichever cell AddColumn, GetColumsData or
        ''' UpdateColumnValue last touched; True only for water, feed, auger and light.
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

End Class
