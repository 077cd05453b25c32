' Backs the grid tables that map each channel of one card kind to a device group (function) and a
' device number, and shows card and channel details for the current row in a one-cell lower grid.
' Derived classes supply the card kind and the I/O direction. InitializeTable must run first: it
' sets PRO_Controllers, filters the group names, creates m_objHelper from the installed devices,
' and fixes the table size. It also builds ScaleCardSublist, which defines the rows when scale
' cards use the per-scale layout. Filling, validation and the lower grid all read the helper and
' these shared fields.
Imports DalnoMex
Imports System.Windows.Forms
Imports ControllerConfiguration

''' <summary>
''' Every channel lookup and every branch on layout depends on the CardKind and TypeOfIO that a
''' subclass returns.
''' </summary>
Public MustInherit Class cPlatinumProDevicesTableBaseClass
    Inherits cPlatinumProIOBaseTable

    ''' <summary>
    ''' Filled and filtered in InitializeTable. PrepareGridForDisplay puts these names into each
    ''' row's function combo, after NONE_STRING. Rows whose scale sub type is 105 get only item 0.
    ''' </summary>
    Protected m_listStrDevicesGroupsNames As List(Of String)
    ''' <summary>
    ''' Passed to GetGroupsNamesByCardKind when the group names are fetched.
    ''' </summary>
    Protected Property ForDisplay As Boolean = False
    ''' <summary>
    ''' Holds the channel-to-group and device-number assignments. It is created in InitializeTable,
    ''' so FillCommonData and SpecailDeviceValidate fail with a null reference if they run before
    ''' it.
    ''' </summary>
    Protected m_objHelper As clsDeviceTablesUIHelper
    Protected m_boolAllGroupNumbersAreOccupied As Boolean = False
    Protected m_enumValidationError As ValidationError
    ''' <summary>
    ''' Card number of the selected row. UpdateRelayStatus computes it, and BuildDownGridString
    ''' makes it one-based for memory version 8 and above.
    ''' </summary>
    Protected m_intCardNumber As Int16
    ''' <summary>
    ''' Channel of the selected row. For per-scale layout rows it is the per-card channel from
    ''' ScaleCardSublist; for other rows it is column 0 of help_array.
    ''' </summary>
    Protected m_intCardChannelNumber As Int16
    ''' <summary>
    ''' Set to the localized card label in InitializeTable. BuildDownGridString overwrites it with
    ''' the scale title on per-scale layout rows.
    ''' </summary>
    Protected CARD_STRING As String
    Protected NONE_STRING As String
    ''' <summary>
    ''' Stays empty unless the card is a relay card. It is the left-hand part of the lower grid
    ''' text.
    ''' </summary>
    Protected RELAY_TYPE_STRING As String = ""
    Protected CHANNEL_STRING As String
    Protected COL_STRING As String

    Protected MustOverride Property CardKind As CARD_KIND
    Protected MustOverride Property IOType As DeviceIOType
    Protected MustOverride Property TypeOfIO As TypeOfIO
    Protected MustOverride Property ListDeviceDataForCard As List(Of Object)
    Protected MustOverride Property TableStructData As Object
    ''' <summary>
    ''' Scratch value that LoadInstalledDevicesData sets to the map entry found for the channel
    ''' being loaded.
    ''' </summary>
    Protected m_obDeviceData As DeviceConfigData
    ''' <summary>
    ''' Scratch channel number, reused by LoadInstalledDevicesData and FillCommonData as they loop.
    ''' </summary>
    Protected m_intChannelNumber As Int16

    Protected m_enumRelayCardType As RelayCardType

    Private m_intDownGridWidth As Int16
    Private m_strDownGridString As String

    ''' <summary>
    ''' The values are negative, so they cannot clash with the positive device numbers that
    ''' AssignChannelAndGetNextDeviceNumber returns through the same Int16.
    ''' </summary>
    Protected Enum ValidationError
        NO_ERROR = -1
        NO_FREE_NUMBER_AVAILABLE = -2
        MAX_NUMBER_OF_GROUP_VIOLATION = -3
        SELECTED_NUMBER_ALREADY_INUSE = -4
    End Enum
    ''' <summary>
    ''' Both delegates are set in PrepareGridForDisplay. BuildDownGridString calls them, so the
    ''' lower grid cannot be built before the grid has been prepared.
    ''' </summary>
    Protected m_objGetStringLengthInPixelFunc As Func(Of String, Int16)
    Protected m_objActualGridWidthFunc As Func(Of Int16)

    ''' <summary>
    ''' Rows listed here get no function combo, and PrepareGridForDisplay marks them as header rows.
    ''' </summary>
    Protected header_rows_list As New List(Of Integer)

    ''' <summary>
    ''' First absolute channel of the relay extension box. When it is 0, FillCommonData derives it
    ''' from the number of main-box cards.
    ''' </summary>
    Protected m_intExtansionFirstChannelNumber As Int16

    ''' <summary>
    ''' One entry per grid row in the per-scale layout. Channel counts 1..n inside one scale card,
    ''' and Title is "Scale" or "RSU" plus a counter.
    ''' </summary>
    Structure StructScaleList
        Dim SubType As Byte
        Dim Channel As Int16
        Dim Title As String
    End Structure

    ''' <summary>
    ''' Total rows of the per-scale layout. SetRowsAndColsNum uses it as the row count.
    ''' </summary>
    Protected ScaleRowNumber As Int16
    ''' <summary>
    ''' Indexed by zero-based grid row, so its order must match the row order of the table.
    ''' </summary>
    Protected ScaleCardSublist As New List(Of StructScaleList)
    ''' <summary>
    ''' Reused as a template while the list is built. Because it is a structure, each Add stores a
    ''' copy, so setting Channel afterwards does not change entries already added.
    ''' </summary>
    Protected ScaleList As StructScaleList
    Protected m_obScaleData As DeviceConfigData

    ''' <summary>
    ''' Overriding table unique properties
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties() As GridProperties
        Get
            ' The lower grid is a single centred cell whose text comes from m_objDtForDownGrid.
            Dim downgrid_prop As New GridProperties

            downgrid_prop.TotalColumns = 1
            downgrid_prop.TotalRows = 1
            downgrid_prop.ColumnsAlignment = New List(Of System.Windows.Forms.DataGridViewContentAlignment)
            downgrid_prop.ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)
            downgrid_prop.Data = m_objDtForDownGrid

            Return downgrid_prop
        End Get
    End Property


    Public Sub New()
        MyBase.New()

        _ShowColumnsHeader = True
        m_boolShowDownGrid = True
        ' A one-column, one-row table is created here so that UpdateRelayStatus can write
        ' Rows(0)(0) without adding a row first.
        m_objDtForDownGrid = New DataTable
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Rows.Add()

        ' Monitoring starts at column 1. Column 0 holds the read-only channel label.
        m_intFirstDataColumnToMonitor = 1

    End Sub


    Friend ReadOnly Property RelayNoneCard(ByVal ChannelNumber As Short) As Boolean
        Get
            If m_objIOMap.OutputDevicesMap.FirstOrDefault(Function(x As DeviceConfigData) x.CardKind = CARD_KIND.RELAY_CARD And x.AbsChannel = ChannelNumber).CardKind = CARD_KIND.NO_CARD Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property


    ''' <summary>
    ''' UpdateRelayStatus is registered for both entering and leaving a cell.
    ''' PerformActionInUpperLevel is False because the handler pushes the lower grid itself through
    ''' m_objUpdateLowerGridMethod.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim event_definition As TableGridEventsHandlerDefinition

        event_definition = New TableGridEventsHandlerDefinition
        event_definition.GridEvent = DataGridViewEvents.CellLeave
        event_definition.EventHandler = AddressOf UpdateRelayStatus
        event_definition.PerformActionInUpperLevel = False
        event_definition.ActionToPerform = ActionToPerformInUpperLevel.ReBuildDownGrid
        TableGridEventListObject.Add(event_definition)

        event_definition = New TableGridEventsHandlerDefinition
        event_definition.GridEvent = DataGridViewEvents.CellEnter
        event_definition.EventHandler = AddressOf UpdateRelayStatus
        event_definition.PerformActionInUpperLevel = False
        event_definition.ActionToPerform = ActionToPerformInUpperLevel.ReBuildDownGrid
        TableGridEventListObject.Add(event_definition)

    End Sub

    ''' <summary>
    ''' Remembers the last row handled, as row index plus one, so that repeated enter and leave
    ''' events on one row do not rebuild the lower grid.
    ''' </summary>
    Private Channel_Num As Short

    ''' <summary>
    ''' Finds the card number and channel for the edited row, then refreshes the lower grid. For
    ''' example, entering row 4 sets Channel_Num to 5 and reads the channel from row 4. A second
    ''' event on row 4 returns at once.
    ''' </summary>
    Protected Overridable Sub UpdateRelayStatus(ByVal GridData As GridProperties)

        If (Channel_Num = (GridData.EditedCellRow + 1)) Then
            Exit Sub
        Else
            Channel_Num = GridData.EditedCellRow + 1

            ' The per-scale layout takes the per-card channel from ScaleCardSublist. Other rows
            ' use the channel number held in column 0 of help_array.
            If CardKind = CARD_KIND.SCALE_CARD And m_intMemoryVersion >= 23 And PRO_Controllers = True Then
                m_intCardChannelNumber = ScaleCardSublist.Item(GridData.EditedCellRow).Channel
            Else
                m_intCardChannelNumber = help_array(GridData.EditedCellRow, 0)
            End If
            ' Memory versions 0 to 7 look up a slot number; later versions look up an enumeration
            ' number by channel. Per-scale layout rows pass Channel_Num instead of the per-card
            ' channel, because per-card channels restart at 1 on every scale card and could not
            ' tell the cards apart.
            Select Case m_intMemoryVersion
                Case 0 To 7
                    m_intCardNumber = m_objConfigurator.CardSlotNumber(CardKind, m_intCardChannelNumber)
                Case 8 To 22
                    m_intCardNumber = m_objConfigurator.CardEnumNumberByChannel(CardKind, m_intCardChannelNumber)
                Case Else
                    If (CardKind = CARD_KIND.SCALE_CARD) And PRO_Controllers = True Then
                        m_intCardNumber = m_objConfigurator.CardEnumNumberByChannel(CardKind, Channel_Num)
                    Else
                        m_intCardNumber = m_objConfigurator.CardEnumNumberByChannel(CardKind, m_intCardChannelNumber)
                    End If
            End Select
            Dim downgrid_prop As GridProperties = New GridProperties
            ' Must run before the cell is written, because it produces m_strDownGridString.
            BuildDownGridString()
            m_objDtForDownGrid.Rows(0)(0) = m_strDownGridString
            downgrid_prop.Data = m_objDtForDownGrid
            m_objUpdateLowerGridMethod.Invoke(downgrid_prop)
        End If

    End Sub


    ''' <summary>
    ''' Turns the card number into display form and builds the lower grid text. For memory version 8
    ''' and above the number is raised by one, so enumeration 0 is shown as "Card:1" and the relay
    ''' type is looked up by slot 1. For versions 0 to 7 the slot number is used unchanged.
    ''' </summary>
    Private Sub BuildDownGridString()
        Dim infoStr As String
        Dim SpaceStr As String = ""
        Dim RelayTypeLength As Int16
        Dim SpaceStringLength As Int16

        Select Case m_intMemoryVersion
            Case 0 To 7
                If CardKind = CARD_KIND.RELAY_CARD Then
                    m_enumRelayCardType = m_objConfigurator.RelayCardTypeBySlotNumber(m_intCardNumber)
                    ' The localized relay type name comes from the key "RelayCardTypeNames_"
                    ' followed by the enum member name.
                    RELAY_TYPE_STRING = Language("RelayCardTypeNames_" & m_enumRelayCardType.ToString)
                End If
            Case 8 To 22
                If CardKind = CARD_KIND.RELAY_CARD Then
                    m_enumRelayCardType = m_objConfigurator.RelayCardTypeBySlotNumber(m_intCardNumber + 1)
                    RELAY_TYPE_STRING = Language("RelayCardTypeNames_" & m_enumRelayCardType.ToString)
                End If
                ' In this version range the increment applies to every card kind, not only relay
                ' cards.
                m_intCardNumber += 1

            Case Else
                If CardKind = CARD_KIND.RELAY_CARD Then
                    m_enumRelayCardType = m_objConfigurator.RelayCardTypeBySlotNumber(m_intCardNumber + 1)
                    RELAY_TYPE_STRING = Language("RelayCardTypeNames_" & m_enumRelayCardType.ToString)
                    m_intCardNumber += 1
                ElseIf CardKind = CARD_KIND.SCALE_CARD Then
                    Dim subType As Byte = ScaleCardSublist.Item(Channel_Num - 1).SubType
                    ' Replaces the card label with the scale title, such as "Scale2" or "RSU1",
                    ' taken from the row's entry.
                    CARD_STRING = ScaleCardSublist.Item(Channel_Num - 1).Title
                    m_intCardNumber += 1
                Else
                    m_intCardNumber += 1
                End If
        End Select

        ' Per-scale layout rows omit the card number, because the title already names the card,
        ' giving for example "Scale1: Channel:2". Other rows read like "Card:3 Channel:5".
        If (CardKind = CARD_KIND.SCALE_CARD And m_intMemoryVersion >= 23 And PRO_Controllers = True) Then
            infoStr = CARD_STRING & ": " & CHANNEL_STRING & ":" & m_objConfigurator.ActualChannelNumber(CardKind, m_intCardChannelNumber)
        Else
            infoStr = CARD_STRING & ":" & m_intCardNumber & " " & CHANNEL_STRING & ":" & m_objConfigurator.ActualChannelNumber(CardKind, m_intCardChannelNumber)
        End If

        ' Padding is measured in pixels. The width of the letter "K" is taken as the width of one
        ' space.
        RelayTypeLength = m_objGetStringLengthInPixelFunc(infoStr & RELAY_TYPE_STRING)
        m_intDownGridWidth = m_objActualGridWidthFunc()
        SpaceStringLength = m_objGetStringLengthInPixelFunc("K")

        If CardKind = CARD_KIND.RELAY_CARD Then
            ' For relay cards only, the space count is the free width divided by the character
            ' width, never below zero. For example, a grid 400 px wide, text 250 px wide and "K"
            ' 10 px wide give 15 spaces.
            SpaceStr = New String(" "c, Math.Max(0, CInt((m_intDownGridWidth - RelayTypeLength) / SpaceStringLength)))
        End If

        ' An alignment width of 1 adds no padding to non-empty text. The result is the relay type,
        ' then the spaces, then the card and channel text.
        m_strDownGridString = String.Format("{0,-1}" & SpaceStr & "{1,1}", RELAY_TYPE_STRING, infoStr)
    End Sub

    ''' <summary>
    ''' CP140234
    ''' </summary>
    Protected Sub LoadInstalledDevicesData(ByVal FirstConnectChannel As Integer, ByVal LastConnectChannel As Integer)
        ' ii is the zero-based row index passed to the helper. It rises for every channel, even
        ' when no device or no map is found, so row n always matches channel FirstConnectChannel +
        ' n. For example, with a first channel of 3, channel 5 goes to row 2.
        Dim ii As Integer = 0
        For dev_index As Integer = FirstConnectChannel To LastConnectChannel
            ' When there is no I/O map, the loop only advances ii and assigns nothing.
            If Not m_objDevicesGroupsManager.IOMap Is Nothing Then
                m_intChannelNumber = dev_index

                ' Input tables search InoutDevicesMap and output tables search OutputDevicesMap.
                ' The first entry matching this card kind and absolute channel is taken.
                If (Me.TypeOfIO = DalnoMex.TypeOfIO.INPUT) Then
                    m_obDeviceData = (From x In m_objDevicesGroupsManager.IOMap.InoutDevicesMap Where x.CardKind = Me.CardKind And x.AbsChannel = m_intChannelNumber).FirstOrDefault
                Else
                    m_obDeviceData = (From x In m_objDevicesGroupsManager.IOMap.OutputDevicesMap Where x.CardKind = Me.CardKind And x.AbsChannel = m_intChannelNumber).FirstOrDefault
                End If

                If Not IsNothing(m_obDeviceData) Then
                    ' Only entries with a positive address are assigned, and the address selects
                    ' the group key name. Entries with address 0 leave the channel unassigned.
                    If m_obDeviceData.DeviceID.Addr > 0 Then
                        m_objHelper.AssignChannel(m_intChannelNumber, m_objDevicesGroupsManager.GroupKeyName(m_obDeviceData.DeviceID.Addr), m_obDeviceData.Number, ii, True)
                    End If
                End If
            End If
            ii += 1
        Next
    End Sub


    ''' <summary>
    ''' The order matters. The base initialization comes first, then PRO_Controllers, the group
    ''' names and the helper, then the installed devices loaded into that helper, and last the table
    ''' size, which depends on the scale layout.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Dim FirstExistChannel As Integer = m_objConfigurator.FirstExistChannelNumber(Me.CardKind)
        Dim LastExistChannel As Integer = m_objConfigurator.LastExistChannelNumber(Me.CardKind)
        Dim Real_Connect As List(Of Integer) = New List(Of Integer)

        ' The listed platinum type values set PRO_Controllers. Together with a scale card kind and
        ' memory version 23 or above, this flag selects the per-scale layout in every method.
        Select Case m_enumPlatinumType
            Case 1103, 1104, 1111, 1113, 1115, 1116, 1117, 1119, 1120
                PRO_Controllers = True
            Case Else
                PRO_Controllers = False
        End Select

        ' Collects each channel in the existing range for which IsRelayActualyConnected returns
        ' False, and hands the list to the helper.
        For CH_Num = FirstExistChannel To LastExistChannel
            If Not m_objConfigurator.IsRelayActualyConnected(CH_Num) Then
                Real_Connect.Add(CH_Num)
            End If
        Next

        m_listStrDevicesGroupsNames = m_objDevicesGroupsManager.GetGroupsNamesByCardKind(Me.TypeOfIO, CType(Language, MyCol).CurrentSelectedLanguage, Me.CardKind, ForDisplay)

        ' Each filter removes only the first name containing the given text. Exit For is required
        ' because the loop bound was fixed before the removal, and continuing would index past the
        ' shortened list.
        If MyBase.VentMode = 1 Then
            If CardKind = CARD_KIND.ANALOG_OUTPUT_CARD Then
                For ind As Int16 = 0 To m_listStrDevicesGroupsNames.Count - 1
                    If m_listStrDevicesGroupsNames(ind).Contains("Variable Heater") Then
                        m_listStrDevicesGroupsNames.RemoveAt(ind)
                        Exit For
                    End If
                Next
            End If
        End If

        If CardKind = CARD_KIND.RTD_INPUT_CARD Then
            If m_enumPlatinumType = 1106 Or m_enumPlatinumType = 1117 Then
                For ind As Int16 = 0 To m_listStrDevicesGroupsNames.Count - 1
                    If m_listStrDevicesGroupsNames(ind).Contains("Light Sensor") Then
                        m_listStrDevicesGroupsNames.RemoveAt(ind)
                        Exit For
                    End If
                Next
            End If
        End If

        If CardKind = CARD_KIND.SCALE_CARD Then
            If m_enumPlatinumType = 1106 Or m_enumPlatinumType = 1117 Then
                For ind As Int16 = 0 To m_listStrDevicesGroupsNames.Count - 1
                    If m_listStrDevicesGroupsNames(ind).Contains("Scale") Then
                        m_listStrDevicesGroupsNames.RemoveAt(ind)
                        Exit For
                    End If
                Next
            End If
        End If

        ' The helper receives the group data, the I/O type, the language, the none-device ID, the
        ' existing channel range and the collected channel list. LoadInstalledDevicesData below
        ' depends on it existing.
        Me.m_objHelper = New clsDeviceTablesUIHelper(m_objDevicesGroupsManager.GetGroupsDataForDisplayByCardKind(Me.TypeOfIO, Me.CardKind),
                                                    Me.IOType, CType(Language, MyCol).CurrentSelectedLanguage,
                                                    m_objDevicesGroupsManager.NONE_DEVICE_ID, FirstExistChannel, LastExistChannel, Real_Connect)

        ' Localized labels: COL_STRING becomes the header of column 0, while the card, channel and
        ' NONE strings feed the lower grid and the empty rows.
        CARD_STRING = Language("PP_Card")
        Select Case CardKind
            Case CARD_KIND.ANALOG_OUTPUT_CARD
                COL_STRING = Language("PP_Out")
            Case CARD_KIND.RELAY_CARD
                COL_STRING = Language("PP_Relay")
            Case Else
                COL_STRING = Language("PP_In")
        End Select
        CHANNEL_STRING = Language("PP_Channel")
        NONE_STRING = Language("PP_NONE")

        LoadInstalledDevicesData(FirstExistChannel, LastExistChannel)

        ' Builds the per-scale rows from each scale channel's sub type. Sub type 1 gives 2 rows on
        ' platinum types 1103 and 1110 and 6 rows elsewhere. Sub types 104 and 105 give 2 rows
        ' each, and other sub types give none. For example, sub types 1, 104, 1 on another
        ' platform give 14 rows titled Scale1 ×6, RSU1 ×2 and Scale2 ×6.
        If CardKind = CARD_KIND.SCALE_CARD And m_intMemoryVersion >= 23 And PRO_Controllers = True Then
            Dim scale_sub_type As Byte
            Dim scale_index, rsu_index, scale_index_new As Byte
            scale_index = 1
            rsu_index = 1
            scale_index_new = 1
            Me.ScaleList = New StructScaleList
            ScaleCardSublist.Clear()
            m_intTotalTableDataSize = 0
            ScaleRowNumber = 0
            For k As Byte = 0 To m_objConfigurator.TotalCardChannels(CARD_KIND.SCALE_CARD) - 1
                scale_sub_type = m_objConfigurator.CardSubType(CARD_KIND.SCALE_CARD, k)
                If scale_sub_type = 1 Then
                    Select Case m_enumPlatinumType
                        Case 1103, 1110
                            m_intTotalTableDataSize += m_intRecordSize * 2
                            ScaleRowNumber += 2
                            ScaleList.SubType = scale_sub_type
                            ScaleList.Title = "Scale" & scale_index
                            For j As Byte = 0 To 1
                                ScaleList.Channel = j + 1
                                ScaleCardSublist.Add(ScaleList)
                            Next
                        Case Else
                            m_intTotalTableDataSize += m_intRecordSize * 6
                            ScaleRowNumber += 6
                            ScaleList.SubType = scale_sub_type
                            ScaleList.Title = "Scale" & scale_index
                            For q As Byte = 0 To 5
                                ScaleList.Channel = q + 1
                                ScaleCardSublist.Add(ScaleList)
                            Next
                    End Select
                    ' Sub types 1 and 105 keep separate counters, so both can produce a "Scale1"
                    ' title.
                    scale_index += 1
                ElseIf scale_sub_type = 104 Then
                    m_intTotalTableDataSize += m_intRecordSize * 2
                    ScaleRowNumber += 2
                    ScaleList.SubType = scale_sub_type
                    ScaleList.Title = "RSU" & rsu_index
                    For j As Byte = 0 To 1
                        ScaleList.Channel = j + 1
                        ScaleCardSublist.Add(ScaleList)
                    Next
                    rsu_index += 1
                ElseIf scale_sub_type = 105 Then
                    m_intTotalTableDataSize += m_intRecordSize * 2
                    ScaleRowNumber += 2
                    ScaleList.SubType = scale_sub_type
                    ScaleList.Title = "Scale" & scale_index_new
                    For j As Byte = 0 To 1
                        ScaleList.Channel = j + 1
                        ScaleCardSublist.Add(ScaleList)
                    Next
                    scale_index_new += 1
                End If
            Next
        Else
            ' Without the per-scale layout, the data size is one record per card channel.
            m_intTotalTableDataSize = m_objConfigurator.TotalCardChannels(Me.CardKind) * m_intRecordSize
        End If

    End Sub


    ''' <summary>
    ''' Column 0 is the read-only channel label, column 1 the function combo and column 2 the device
    ''' number. Each non-header row's combo lists NONE_STRING first, then the group names.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim row_num As Integer
        Dim cur_index As Int16 = 0

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = COL_STRING
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Function")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Device") & " " & Language("PP_Number")
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        For row_num = 0 To m_intTableTotalRows - 1
            If Not header_rows_list.Contains(row_num) Then
                dg_display.CellPresentation(row_num, 1) = New DataGridViewComboBoxCell()
                dg_display.ComboCellList(row_num, 1) = NONE_STRING
                If CardKind = CARD_KIND.SCALE_CARD And m_intMemoryVersion >= 23 And PRO_Controllers = True Then
                    Dim sub_type As Byte = ScaleCardSublist.Item(row_num).SubType

                    If sub_type = 105 Then
                        dg_display.ComboCellList(row_num, 1) = m_listStrDevicesGroupsNames.Item(0)
                    Else
                        For cur_index = 0 To m_listStrDevicesGroupsNames.Count - 1
                            dg_display.ComboCellList(row_num, 1) = m_listStrDevicesGroupsNames.Item(cur_index)
                        Next
                    End If
                Else
                    For cur_index = 0 To m_listStrDevicesGroupsNames.Count - 1
                        dg_display.ComboCellList(row_num, 1) = m_listStrDevicesGroupsNames.Item(cur_index)
                    Next
                End If
            End If
        Next

        ' The parameter is copied to a local because a VB lambda cannot capture a ByRef parameter.
        ' The delegates keep measuring this display after the call returns.
        Dim display As datagridDisplay = dg_display
        m_objGetStringLengthInPixelFunc = Function(a As String) CShort(display.GetStringLengthInPixel(a))
        m_objActualGridWidthFunc = Function() CShort(display.ActualGridWidth)

        For ind As Int16 = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list.Item(ind), 0)
        Next

        Return True
    End Function

    ''' <summary>
    ''' FillCommonData writes the rows first. SpecailDeviceValidate reads help_array as the last
    ''' accepted value of each cell, so help_array is refreshed from the table only after that fill.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        FillCommonData(dg_table)
        MyBase.UpdateHelpArray(dg_table)
        UpdateChangesMonitorTracker(dg_table)
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        If CardKind = CARD_KIND.SCALE_CARD And m_intMemoryVersion >= 23 And PRO_Controllers = True Then
            ' The per-scale layout has its own row count, which can differ from the number of
            ' scale card channels.
            m_intTableTotalRows = ScaleRowNumber
        Else
            m_intTableTotalRows = m_objConfigurator.TotalCardChannels(CardKind)
        End If
        m_intTableTotalColumns = 3
    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If col_num <= 2 Then
            SpecailDeviceValidate(row_num, col_num, dg_table)
        End If
        ' CheckChange runs after every edit, including edits that validation has reverted.
        CheckChange(row_num, dg_table)
    End Sub

    ''' <summary>
    ''' Writes a label, a group name and a device number into each assigned channel's row. Every row
    ''' still empty in column 1 then gets a label, NONE_STRING and "0". Memory versions up to 19 use
    ''' this plain pattern for all card kinds. Later versions add extension-box labels for relay
    ''' cards and per-card channel labels for the per-scale layout.
    ''' </summary>
    Protected Sub FillCommonData(ByRef dg_table As datagridTable)
        Dim row_num As Int16
        Dim row_data As DataRow
        Dim LastIndex As Int16 = 0
        Dim CardBox As Byte = 0
        Dim LastCardBox As Byte = 0
        Dim tempRowIndex As Byte = 1
        Dim NonExCount As Int16 = 0
        Dim TotalNoneChannelSameCard As Int16 = 0
        Dim RelayIndex As Byte = 0

        m_intChannelNumber = 0
        Select Case m_intMemoryVersion
            Case 0 To 19
                For ccc = 0 To m_objHelper.NumberOfConnectedChannels - 1
                    m_intChannelNumber = m_objHelper.ConnectedChannels(ccc)
                    row_num = m_objHelper.ChannelRowNumber(m_intChannelNumber)
                    dg_table.AddData(m_intChannelNumber, row_num, 0)

                    dg_table.AddData(m_objHelper.SelectedGroupNameByChennel(m_intChannelNumber), row_num, 1)
                    dg_table.AddData(m_objHelper.SelectedDeviceNumberByChannel(m_intChannelNumber), row_num, 2)
                Next

                ' LastIndex follows the row index during the For Each, so an empty row n is
                ' labelled n + 1. For example, empty row 3 shows 4.
                For Each row_data In dg_table.GetDataTable.Rows
                    If IsDBNull(row_data.ItemArray(1)) Then
                        dg_table.AddData(LastIndex + 1, LastIndex, 0)
                        dg_table.AddData(NONE_STRING, LastIndex, 1)
                        dg_table.AddData("0", LastIndex, 2)
                    End If
                    LastIndex += 1
                Next
            Case Else
                Select Case CardKind
                    Case CARD_KIND.RELAY_CARD
                        ' Counts installed relay cards by box. Box 0 adds to LastCardBox, the
                        ' main-box card count, and box 1 adds to RelayIndex, the extension card
                        ' count. Other box values are not counted.
                        For Each CardSlot In m_objConfigurator.InstalledRelaysCardSlots
                            m_intChannelNumber = m_objConfigurator.FirstAbsChannelsPerRelayCard(CardBox)
                            Select Case CByte(m_objConfigurator.CardBoxByChannel(CARD_KIND.RELAY_CARD, m_intChannelNumber))
                                Case 0
                                    LastCardBox += 1
                                Case 1
                                    RelayIndex += 1
                            End Select
                            CardBox += 1
                        Next
                        ' With no first extension card in the setup, the extension box's channels
                        ' follow the main box's cards.
                        If m_intExtansionFirstChannelNumber = 0 Then m_intExtansionFirstChannelNumber = LastCardBox * m_objConfigurator.NumberOfChannelsPerCard(CARD_KIND.RELAY_CARD) + 1

                        ' Places main-box channels, scanning at most main cards × channels per
                        ' card positions of ConnectedChannels. It stops at a channel in the
                        ' extension range or a 0 entry. NonExCount ends as the index where the
                        ' extension channels begin. For example, 2 main cards of 8 channels give
                        ' up to 16 positions, and the extension starts at 17.
                        For cc = 0 To LastCardBox * m_objConfigurator.NumberOfChannelsPerCard(CARD_KIND.RELAY_CARD) - 1
                            m_intChannelNumber = m_objHelper.ConnectedChannels(cc)

                            If m_intChannelNumber >= m_intExtansionFirstChannelNumber Or m_intChannelNumber = 0 Then
                                Exit For
                            Else
                                row_num = m_objHelper.ChannelRowNumber(m_intChannelNumber)
                                dg_table.AddData(m_intChannelNumber, row_num, 0)

                                dg_table.AddData(m_objHelper.SelectedGroupNameByChennel(m_intChannelNumber), row_num, 1)
                                dg_table.AddData(m_objHelper.SelectedDeviceNumberByChannel(m_intChannelNumber), row_num, 2)
                                NonExCount += 1
                            End If
                        Next

                        ' Extension channels go to row channel − 1 and are labelled "E1- n". With
                        ' the extension starting at 17, channel 19 goes to row 18 as "E1- 3". The
                        ' else branch subtracts the main channel count instead; with 16 main
                        ' channels this gives the same "E1- 3".
                        If RelayIndex > 0 Then
                            TotalNoneChannelSameCard = LastCardBox * m_objConfigurator.NumberOfChannelsPerCard(CARD_KIND.RELAY_CARD)

                            ' Runs once per relay beyond the main-box channels, reading
                            ' ConnectedChannels from NonExCount onwards. Entries of 0 are skipped
                            ' but still move the index on.
                            For ii = TotalNoneChannelSameCard To m_objConfigurator.TotalRelays - 1
                                m_intChannelNumber = m_objHelper.ConnectedChannels(NonExCount)
                                If m_intChannelNumber > 0 Then
                                    If TotalNoneChannelSameCard < m_objConfigurator.TotalRelays - 1 Then
                                        row_num = m_intChannelNumber - 1
                                        dg_table.AddData("E1- " & m_intChannelNumber - m_intExtansionFirstChannelNumber + 1, row_num, 0)
                                    Else
                                        row_num = m_intChannelNumber - 1
                                        dg_table.AddData("E1- " & m_intChannelNumber - TotalNoneChannelSameCard, row_num, 0)
                                    End If

                                    dg_table.AddData(m_objHelper.SelectedGroupNameByChennel(m_intChannelNumber), row_num, 1)
                                    dg_table.AddData(m_objHelper.SelectedDeviceNumberByChannel(m_intChannelNumber), row_num, 2)
                                End If

                                NonExCount += 1
                                tempRowIndex += 1
                            Next
                        End If

                        ' With an extension present, empty rows past the main-box channels get
                        ' "E1- " labels. With 16 main channels, empty row 18 shows "E1- 3".
                        If RelayIndex > 0 Then
                            For Each row_data In dg_table.GetDataTable.Rows
                                If IsDBNull(row_data.ItemArray(1)) Then
                                    If LastIndex > TotalNoneChannelSameCard - 1 Then
                                        dg_table.AddData("E1- " & LastIndex - TotalNoneChannelSameCard + 1, LastIndex, 0)
                                    Else
                                        dg_table.AddData(LastIndex + 1, LastIndex, 0)
                                    End If
                                    dg_table.AddData(NONE_STRING, LastIndex, 1)
                                    dg_table.AddData("0", LastIndex, 2)
                                End If
                                LastIndex += 1
                            Next
                        Else
                            For Each row_data In dg_table.GetDataTable.Rows
                                If IsDBNull(row_data.ItemArray(1)) Then
                                    dg_table.AddData(LastIndex + 1, LastIndex, 0)
                                    dg_table.AddData(NONE_STRING, LastIndex, 1)
                                    dg_table.AddData("0", LastIndex, 2)
                                End If
                                LastIndex += 1
                            Next
                        End If

                    Case CARD_KIND.SCALE_CARD
                        ' Here channel numbers act as one-based per-scale row numbers. Column 0
                        ' shows the per-card channel, so with layout rows of 6 and then 2, channel
                        ' 8 is labelled 2.
                        If CardKind = CARD_KIND.SCALE_CARD And m_intMemoryVersion >= 23 And PRO_Controllers = True Then
                            For cc = 0 To m_objHelper.NumberOfConnectedChannels - 1
                                m_intChannelNumber = m_objHelper.ConnectedChannels(cc)

                                row_num = m_objHelper.ChannelRowNumber(m_intChannelNumber)

                                dg_table.AddData(ScaleCardSublist(m_intChannelNumber - 1).Channel, row_num, 0)

                                dg_table.AddData(m_objHelper.SelectedGroupNameByChennel(m_intChannelNumber), row_num, 1)
                                dg_table.AddData(m_objHelper.SelectedDeviceNumberByChannel(m_intChannelNumber), row_num, 2)
                            Next

                            For Each row_data In dg_table.GetDataTable.Rows
                                If IsDBNull(row_data.ItemArray(1)) Then
                                    dg_table.AddData(ScaleCardSublist(LastIndex).Channel, LastIndex, 0)
                                    dg_table.AddData(NONE_STRING, LastIndex, 1)
                                    dg_table.AddData("0", LastIndex, 2)
                                End If
                                LastIndex += 1
                            Next

                        Else
                            For cc = 0 To m_objHelper.NumberOfConnectedChannels - 1
                                m_intChannelNumber = m_objHelper.ConnectedChannels(cc)

                                row_num = m_objHelper.ChannelRowNumber(m_intChannelNumber)
                                dg_table.AddData(m_intChannelNumber, row_num, 0)

                                dg_table.AddData(m_objHelper.SelectedGroupNameByChennel(m_intChannelNumber), row_num, 1)
                                dg_table.AddData(m_objHelper.SelectedDeviceNumberByChannel(m_intChannelNumber), row_num, 2)
                            Next

                            For Each row_data In dg_table.GetDataTable.Rows
                                If IsDBNull(row_data.ItemArray(1)) Then
                                    dg_table.AddData(LastIndex + 1, LastIndex, 0)
                                    dg_table.AddData(NONE_STRING, LastIndex, 1)
                                    dg_table.AddData("0", LastIndex, 2)
                                End If
                                LastIndex += 1
                            Next
                        End If

                    ' All other card kinds use the plain pattern: label = channel, and empty rows
                    ' are labelled row + 1.
                    Case Else
                        For cc = 0 To m_objHelper.NumberOfConnectedChannels - 1
                            m_intChannelNumber = m_objHelper.ConnectedChannels(cc)

                            row_num = m_objHelper.ChannelRowNumber(m_intChannelNumber)
                            dg_table.AddData(m_intChannelNumber, row_num, 0)

                            dg_table.AddData(m_objHelper.SelectedGroupNameByChennel(m_intChannelNumber), row_num, 1)
                            dg_table.AddData(m_objHelper.SelectedDeviceNumberByChannel(m_intChannelNumber), row_num, 2)
                        Next

                        For Each row_data In dg_table.GetDataTable.Rows
                            If IsDBNull(row_data.ItemArray(1)) Then
                                dg_table.AddData(LastIndex + 1, LastIndex, 0)
                                dg_table.AddData(NONE_STRING, LastIndex, 1)
                                dg_table.AddData("0", LastIndex, 2)
                            End If
                            LastIndex += 1
                        Next
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' input / output
    ''' </summary>
    Protected Sub SpecailDeviceValidate(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' Checks an edit of the function (column 1) or the device number (column 2) against the
        ' helper. Accepted values are written to help_array, and rejected ones are restored from
        ' it.
        Dim dev_num As Int16
        Dim dev_group As String = ""
        Dim dev_channel As Int16 = dg_table(row_num, 0)
        Dim dev_index As Int16 = 0
        Dim tempstr As String = ""

        ' A non-numeric entry, or one outside the Int16 range such as 40000, which makes CShort
        ' throw, is replaced by the last accepted value and ends validation.
        If Not IsDBNull(dg_table(row_num, 2)) Then
            If Not IsNumeric(dg_table(row_num, 2)) Then
                dg_table(row_num, 2) = help_array(row_num, 2)
                Exit Sub
            Else
                Try
                    dev_num = CShort(dg_table(row_num, 2))
                Catch ex As Exception
                    dg_table(row_num, 2) = help_array(row_num, 2)
                    Exit Sub
                End Try

            End If
        End If


        If Not IsDBNull(dg_table(row_num, 1)) Then
            dev_group = dg_table(row_num, 1)
        End If

        ' A row with a real group whose group and number both equal the last accepted values needs
        ' no work. This keeps a plain cell leave from assigning again. NONE rows pass on so that
        ' unassigning still runs.
        If Not IsDBNull(dg_table(row_num, 2)) Then
            If dev_group <> NONE_STRING Then
                If dg_table(row_num, 2) = help_array(row_num, 2) And dg_table(row_num, 1) = help_array(row_num, 1) Then
                    Exit Sub
                End If
            End If
        End If

        If CardKind = CARD_KIND.SCALE_CARD And m_intMemoryVersion >= 23 And PRO_Controllers = True Then
            Dim sub_type As Byte = ScaleCardSublist.Item(row_num).SubType
            If sub_type = 104 Or sub_type = 1 Or sub_type = 105 Then
                ' Scale rows take the channel from row number plus one, because column 0
                ' holds only the per-card channel.
                dev_channel = row_num + 1
            End If
        End If

        ' Picking NONE unassigns the channel and zeroes the number. Any other pick assigns the
        ' channel and takes the next free number for that group. A positive result is written to
        ' the row. NO_FREE_NUMBER_AVAILABLE restores the previous group. NO_ERROR changes nothing.
        Select Case col_num
            Case 1
                If dev_group = NONE_STRING AndAlso m_objHelper.UnAssignChannel(dev_channel) Then
                    dg_table(row_num, 2) = "0"
                    help_array(row_num, 2) = "0"
                Else
                    dev_num = m_objHelper.AssignChannelAndGetNextDeviceNumber(dev_channel, dev_group, row_num)
                    Select Case dev_num
                        Case Is > 0
                            dg_table(row_num, 2) = dev_num
                            help_array(row_num, 2) = dev_num
                        Case ValidationError.NO_FREE_NUMBER_AVAILABLE
                            ' The message text is localized, and the group name in quotes replaces
                            ' its "#" marker.
                            MessageBox.Show(Language("NO_FREE_NUMBER_AVAILABLE").ToString.Replace("#", "'" & dev_group & "'"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            dg_table(row_num, 1) = help_array(row_num, 1)
                        Case ValidationError.NO_ERROR
                    End Select
                End If

            ' dev_num is still 0 when the cell held 0 or was empty, and then the old number is
            ' restored. A NONE group forces 0. An empty group asks the user to pick a device
            ' first.
            Case 2
                If dev_num = 0 Then
                    dg_table(row_num, 2) = help_array(row_num, 2)
                Else
                    If dev_group = NONE_STRING Then
                        dg_table(row_num, 2) = "0"
                        help_array(row_num, 2) = "0"
                        Exit Sub
                    End If
                    If (dev_group = "") Then
                        MessageBox.Show(Language("NO_DEVICE_SELECTED"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        dg_table(row_num, 2) = help_array(row_num, 2)
                    Else
                        ' The helper decides whether the number can be used. A maximum-count
                        ' violation shows the allowed range 1..GroupMaxDevices for the channel.
                        ' Every rejection restores the previous number.
                        Dim re As ValidationError = m_objHelper.ReplaceChannelDeviceNumber(dev_channel, dev_num)
                        Select Case re
                            Case ValidationError.NO_ERROR
                                help_array(row_num, 2) = dg_table(row_num, 2)
                            Case ValidationError.MAX_NUMBER_OF_GROUP_VIOLATION
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), 1, m_objHelper.GroupMaxDevices(dev_channel))
                                dg_table(row_num, 2) = help_array(row_num, 2)
                            Case ValidationError.NO_FREE_NUMBER_AVAILABLE
                                MessageBox.Show(Language("NO_FREE_NUMBER_AVAILABLE"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                dg_table(row_num, 2) = help_array(row_num, 2)
                            Case Else
                                dg_table(row_num, 2) = help_array(row_num, 2)
                                ' The message key is the enum member name, for example
                                ' "SELECTED_NUMBER_ALREADY_INUSE".
                                MessageBox.Show(Language(re.ToString), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Select
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Stays False until InitializeTable sets it, so no per-scale branch is taken before
    ''' initialization.
    ''' </summary>
    Private PRO_Controllers As Boolean

End Class
