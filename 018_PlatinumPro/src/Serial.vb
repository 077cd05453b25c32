' Holds the communication settings, a baud rate count and an identity, and shows them in a
' two-column grid. Where the memory version and controller type allow it, the grid also gets four
' light dimmer channel rows. InitializeTable must run first: it finds the related LightDimmerComm
' object and builds the address-to-name map of dimmers and the list of unconnected ones.
' ConvertDataFromStructureToDataTable then takes over LightDimmerComm's ID list, and
' PrepareGridForDisplay keeps the grid and fills the channel combo boxes. ValueValidation edits
' that shared list as the user picks dimmers, and TransmitData sends it through LightDimmerComm.
Imports DalnoMex
Imports SolnoLio

Public Class Serial
    Inherits cPlatinumProTable


    ''' <summary>
    ''' Raw settings packed by CopyData; Baud_Rate holds a doubling count that
    ''' ConvertDataFromStructureToDataTable turns into a rate.
    ''' </summary>
    Private serial_com As Serial_Struct
    ''' <summary>
    ''' Found among the related objects by type name and stays Nothing if none is passed.
    ''' </summary>
    Private m_objLightDimmerComm As LightDimmerComm
    ''' <summary>
    ''' Maps each dimmer device address to its display name, plus NONE_DEVICE_ID to "NONE".
    ''' ValueValidation also searches it by name to get an address back.
    ''' </summary>
    Public m_strListLightDimmer As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Chosen dimmer address per channel, where index = grid row - 3. After
    ''' ConvertDataFromStructureToDataTable it is the same List object as
    ''' LightDimmerComm.LightDimmers, so edits here are what gets sent.
    ''' </summary>
    Dim m_listIntLightDimmerID As New List(Of Integer)
    ''' <summary>
    ''' Addresses offered in the channel combo boxes: the dimmers that were unconnected at
    ''' initialization, minus each one ValueValidation has accepted for a channel.
    ''' </summary>
    Dim m_intAvalableLightDimmers As New List(Of Integer)
    ''' <summary>
    ''' Grid kept by PrepareGridForDisplay so that ValueValidation can rebuild the combo cells; it
    ''' must be set before the first edit.
    ''' </summary>
    Dim m_dgDisplay As datagridDisplay


    Public Sub New()

        m_intTableCommandID = 23
        _ShowColumnsHeader = False
        m_strTableName = "TableName_Communication"


    End Sub

    Public ReadOnly Property ID() As Integer
        Get
            Return serial_com.Identity
        End Get
    End Property

    Public ReadOnly Property Baudrate() As Integer
        Get
            Return serial_com.Baud_Rate
        End Get
    End Property

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Versions 1 to 7 build nothing. For versions 8 to 15 both branches do the same work, so
        ' every controller type builds the dimmer lists. For any other version, the controller
        ' types listed there build nothing.
        Select Case m_intMemoryVersion

            Case 1 To 7

            Case 8 To 15 'light dimmer cfg

                Select Case PlatinumType
                    Case ControllerType.PP_USA_400A, ControllerType.PP_USA_400B, ControllerType.PP_MID_EAST_400B, _
                         ControllerType.PP_USA_4000B_4_2, ControllerType.PP_UK_4000, ControllerType.PP_UK_4000B, _
                         ControllerType.PP_UK_4000C, ControllerType.PP_UK_4000D
                        If m_intMemoryVersion >= 8 AndAlso m_intMemoryVersion <= 16 Then

                            For i As Integer = 0 To _RelatedObjects.Count - 1
                                Select Case _RelatedObjects(i).GetType.Name
                                    Case "LightDimmerComm"
                                        m_objLightDimmerComm = _RelatedObjects(i)

                                End Select
                            Next

                            ' Dictionary.Add throws on a duplicate key, so these lists can be
                            ' filled only once per instance.
                            m_strListLightDimmer.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, "NONE")
                            m_listIntLightDimmerID.Clear()

                            ' Walks device numbers 0 to max-1 of the output LightDimmer group.
                            ' Every address gets a name, but only unconnected ones become
                            ' selectable; for example, device number 2 is named with the group's
                            ' display name followed by " 3".
                            For i = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("LightDimmer", TypeOfIO.Output)
                                Dim iChannelNum As DeviceID
                                iChannelNum.GroupID = m_objDevicesGroupsManager.GetGroupID("LightDimmer", TypeOfIO.Output)
                                iChannelNum.DeviceNumber = i - 1
                                iChannelNum.IOType = DeviceIOType.light_dimmers
                                If m_objDevicesGroupsManager.IsDeviceConnected(iChannelNum.Addr) = False Then
                                    m_intAvalableLightDimmers.Add(iChannelNum.Addr)
                                End If
                                m_strListLightDimmer.Add(iChannelNum.Addr, m_objDevicesGroupsManager.GroupNameForDisplay("LightDimmer", TypeOfIO.Output) & " " & i)
                            Next
                        End If

                    Case Else
                        For i As Integer = 0 To _RelatedObjects.Count - 1
                            Select Case _RelatedObjects(i).GetType.Name
                                Case "LightDimmerComm"
                                    m_objLightDimmerComm = _RelatedObjects(i)

                            End Select
                        Next

                        m_strListLightDimmer.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, "NONE")
                        m_listIntLightDimmerID.Clear()

                        For i = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("LightDimmer", TypeOfIO.Output)
                            Dim iChannelNum As DeviceID
                            iChannelNum.GroupID = m_objDevicesGroupsManager.GetGroupID("LightDimmer", TypeOfIO.Output)
                            iChannelNum.DeviceNumber = i - 1
                            iChannelNum.IOType = DeviceIOType.light_dimmers
                            If m_objDevicesGroupsManager.IsDeviceConnected(iChannelNum.Addr) = False Then
                                m_intAvalableLightDimmers.Add(iChannelNum.Addr)
                            End If
                            m_strListLightDimmer.Add(iChannelNum.Addr, m_objDevicesGroupsManager.GroupNameForDisplay("LightDimmer", TypeOfIO.Output) & " " & i)
                        Next

                End Select

            Case Else

                Select Case PlatinumType
                    Case ControllerType.PP_USA_400, ControllerType.PP_USA_400A, ControllerType.PP_MID_EAST_400A, ControllerType.PP_USA_400B, _
                         ControllerType.PP_MID_EAST_400B, ControllerType.PP_USA_4000B_4_2, ControllerType.PP_UK_4000, _
                         ControllerType.PP_UK_4000B, ControllerType.PP_UK_4000C, ControllerType.PP_UK_4000D
                    Case Else
                        For i As Integer = 0 To _RelatedObjects.Count - 1
                            Select Case _RelatedObjects(i).GetType.Name
                                Case "LightDimmerComm"
                                    m_objLightDimmerComm = _RelatedObjects(i)

                            End Select
                        Next

                        m_strListLightDimmer.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, "NONE")
                        m_listIntLightDimmerID.Clear()

                        For i = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("LightDimmer", TypeOfIO.Output)
                            Dim iChannelNum As DeviceID
                            iChannelNum.GroupID = m_objDevicesGroupsManager.GetGroupID("LightDimmer", TypeOfIO.Output)
                            iChannelNum.DeviceNumber = i - 1
                            iChannelNum.IOType = DeviceIOType.light_dimmers
                            If m_objDevicesGroupsManager.IsDeviceConnected(iChannelNum.Addr) = False Then
                                m_intAvalableLightDimmers.Add(iChannelNum.Addr)
                            End If
                            m_strListLightDimmer.Add(iChannelNum.Addr, m_objDevicesGroupsManager.GroupNameForDisplay("LightDimmer", TypeOfIO.Output) & " " & i)
                        Next

                End Select


        End Select

    End Sub

    ''' <summary>
    ''' The same two calls, in the same order, serve both send and receive, so swapping them would
    ''' swap the fields in the buffer.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim i As Integer = 1

        Utilities.ElementConverterA(conv_buf, serial_com.Baud_Rate, data_direction, i)
        Utilities.ElementConverterA(conv_buf, serial_com.Identity, data_direction, i)

    End Sub

    ''' <summary>
    ''' Only the dimmer table is sent from here. It gets this table's ID list, packs it in send
    ''' direction and transmits at the same Primery and offset. Returns False only if that transmit
    ''' fails, and True when no LightDimmerComm is linked.
    ''' </summary>
    Public Overrides Function TransmitData(Primery As Byte, offset As UInt16) As Boolean
        If m_objLightDimmerComm IsNot Nothing Then
            m_objLightDimmerComm.LightDimmers = m_listIntLightDimmerID
            m_objLightDimmerComm.CopyData(DataDirection.send)
            If m_objLightDimmerComm.TransmitData(Primery, offset) = False Then Return False
        End If


        Return True
    End Function

    ''' <summary>
    ''' Rows 0 and 1 hold baud rate and identity and are read-only. The whole grid is read-only
    ''' wherever SetRowsAndColsNum gives two rows; otherwise row 2 becomes a header and rows 3 to 6
    ''' get dimmer combo boxes in column 1.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        m_dgDisplay = dg_display
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Rows(0).ReadOnly = True
        dg_display.TheDataGrid.Rows(1).ReadOnly = True

        Select Case m_intMemoryVersion

            Case 1 To 7
                dg_display.TheDataGrid.ReadOnly = True

            Case 8 To 15
                Select Case PlatinumType
                    Case ControllerType.PP_USA_400, ControllerType.PP_MID_EAST_400A
                        dg_display.TheDataGrid.ReadOnly = True
                    Case Else

                        dg_display.ColumnSpecialPresentation(1, m_objDevicesGroupsManager.GroupNameForDisplay("LightDimmer", TypeOfIO.Output) & " 1") = Column_Special_Presentation.HeaderText
                        dg_display.TheDataGrid.Rows(2).ReadOnly = True
                        dg_display.SetRowAsHeader(2, 0)

                        ' Each of the four channel cells is given NONE first, then every
                        ' still-available dimmer name in m_intAvalableLightDimmers order.
                        ' ValueValidation repeats this rebuild after each change.
                        For i As Byte = 0 To 3
                            dg_display.CellPresentation(i + 3, 1) = New DataGridViewComboBoxCell
                            dg_display.ComboCellList(i + 3, 1) = m_strListLightDimmer.Item(m_objDevicesGroupsManager.NONE_DEVICE_ID)

                            For ii As Byte = 1 To m_intAvalableLightDimmers.Count
                                dg_display.ComboCellList(i + 3, 1) = m_strListLightDimmer.Item(m_intAvalableLightDimmers(ii - 1))
                            Next
                        Next
                End Select

            Case Else
                Select Case PlatinumType
                    Case ControllerType.PP_USA_400, ControllerType.PP_USA_400A, ControllerType.PP_MID_EAST_400A, ControllerType.PP_USA_400B, _
                         ControllerType.PP_MID_EAST_400B, ControllerType.PP_USA_4000B_4_2, ControllerType.PP_UK_4000, _
                         ControllerType.PP_UK_4000B, ControllerType.PP_UK_4000C, ControllerType.PP_UK_4000D
                        dg_display.TheDataGrid.ReadOnly = True
                    Case Else

                        dg_display.ColumnSpecialPresentation(1, m_objDevicesGroupsManager.GroupNameForDisplay("LightDimmer", TypeOfIO.Output) & " 1") = Column_Special_Presentation.HeaderText
                        dg_display.TheDataGrid.Rows(2).ReadOnly = True
                        dg_display.SetRowAsHeader(2, 0)

                        For i As Byte = 0 To 3
                            dg_display.CellPresentation(i + 3, 1) = New DataGridViewComboBoxCell
                            dg_display.ComboCellList(i + 3, 1) = m_strListLightDimmer.Item(m_objDevicesGroupsManager.NONE_DEVICE_ID)

                            For ii As Byte = 1 To m_intAvalableLightDimmers.Count
                                dg_display.ComboCellList(i + 3, 1) = m_strListLightDimmer.Item(m_intAvalableLightDimmers(ii - 1))
                            Next
                        Next

                End Select

        End Select

        Return True

    End Function


    ''' <summary>
    ''' Seven rows are two settings, one header and four channel rows (3 to 6). These version and
    ''' type cases must stay matched to PrepareGridForDisplay and
    ''' ConvertDataFromStructureToDataTable, which index those rows directly.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2

        Select Case m_intMemoryVersion

            Case 1 To 7
                m_intTableTotalRows = 2

            Case 8 To 15
                Select Case PlatinumType
                    Case ControllerType.PP_USA_400, ControllerType.PP_MID_EAST_400A
                        m_intTableTotalRows = 2
                    Case Else
                        m_intTableTotalRows = 7
                End Select

            Case Else
                Select Case PlatinumType
                    Case ControllerType.PP_USA_400, ControllerType.PP_USA_400A, ControllerType.PP_MID_EAST_400A, ControllerType.PP_USA_400B, _
                         ControllerType.PP_MID_EAST_400B, ControllerType.PP_USA_4000B_4_2, ControllerType.PP_UK_4000, _
                         ControllerType.PP_UK_4000B, ControllerType.PP_UK_4000C, ControllerType.PP_UK_4000D
                        m_intTableTotalRows = 2
                    Case Else
                        m_intTableTotalRows = 7
                End Select

        End Select

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


        Dim i As Integer

        Dim port_baudrate As Integer = 1200
        dg_table(0, 0, -1) = Language("PP_Communication0")
        dg_table(1, 0, -1) = Language("PP_Communication1")

        ' Baud_Rate counts doublings from 1200: a value of 3 gives 1200*2*2*2 = 9600, and 0 leaves
        ' 1200.
        For i = 0 To serial_com.Baud_Rate - 1
            port_baudrate *= 2
        Next
        dg_table(0, 1, -1) = port_baudrate

        dg_table(1, 1, -1) = serial_com.Identity

        Select Case m_intMemoryVersion

            Case 1 To 7

            Case 8 To 15
                Select Case PlatinumType
                    Case ControllerType.PP_USA_400, ControllerType.PP_MID_EAST_400A
                    Case Else

                        If m_intMemoryVersion >= 8 And PlatinumType <> ControllerType.PP_USA_400 And PlatinumType <> ControllerType.PP_MID_EAST_400A Then
                            ' From here both tables share one ID list. This needs InitializeTable
                            ' to have found a LightDimmerComm, and the list must already hold at
                            ' least four IDs.
                            m_listIntLightDimmerID = m_objLightDimmerComm.LightDimmers
                            dg_table(2, 0, -1) = Language("PP_Communication2")

                            For i = 0 To 3
                                dg_table(3 + i, 0, -1) = Language("PP_Channel" & i.ToString)
                                ' Item throws if a stored ID is missing from the name map, so each
                                ' received ID must be NONE_DEVICE_ID or an address added by
                                ' InitializeTable.
                                dg_table(3 + i, 1, -1) = m_strListLightDimmer.Item(m_listIntLightDimmerID(i))
                            Next
                        End If
                End Select

            Case Else

                Select Case PlatinumType
                    Case ControllerType.PP_USA_400, ControllerType.PP_USA_400A, ControllerType.PP_MID_EAST_400A, ControllerType.PP_USA_400B, _
                         ControllerType.PP_MID_EAST_400B, ControllerType.PP_USA_4000B_4_2, ControllerType.PP_UK_4000, _
                         ControllerType.PP_UK_4000B, ControllerType.PP_UK_4000C, ControllerType.PP_UK_4000D
                    Case Else

                        If m_intMemoryVersion >= 8 And PlatinumType <> ControllerType.PP_USA_400 And PlatinumType <> ControllerType.PP_MID_EAST_400A Then
                            m_listIntLightDimmerID = m_objLightDimmerComm.LightDimmers
                            dg_table(2, 0, -1) = Language("PP_Communication2")

                            For i = 0 To 3
                                dg_table(3 + i, 0, -1) = Language("PP_Channel" & i.ToString)
                                dg_table(3 + i, 1, -1) = m_strListLightDimmer.Item(m_listIntLightDimmerID(i))
                            Next
                        End If
                End Select

        End Select

        ' ValueValidation later reads help_array as each cell's last accepted text.
        UpdateHelpArray(dg_table) 'save help

    End Sub

    ''' <summary>
    ''' Only channel rows 3 to 6 are handled; row r edits channel r - 3, so row 4 sets entry 1 of
    ''' the shared ID list.
    ''' </summary>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        If row_num > 2 Then
            Dim sTextValue As String = dg_table(row_num, col_num, -1)
            Dim iNum As New DeviceID
            ' Choosing NONE is always accepted and stores NONE_DEVICE_ID for the channel. The
            ' lookup of the previous name needs help_array to hold a name present in the map,
            ' since indexing an empty result throws.
            If sTextValue = "NONE" Then
                iNum.Addr = (From x In m_strListLightDimmer Where x.Value = help_array(row_num, col_num)).Select(Function(u) u.Key)(0)
                help_array(row_num, col_num) = sTextValue
                m_listIntLightDimmerID(row_num - 3) = m_objDevicesGroupsManager.NONE_DEVICE_ID
            Else
                ' Reverse lookup from display name to address; the first matching entry supplies
                ' the key.
                iNum.Addr = (From x In m_strListLightDimmer Where x.Value = sTextValue).Select(Function(u) u.Key)(0)

                ' A dimmer is accepted only while it is still available, and removing it keeps it
                ' out of the other channels' combo lists. Otherwise the cell reverts to its last
                ' accepted text and the ID list stays unchanged.
                If m_intAvalableLightDimmers.Contains(iNum.Addr) Then
                    help_array(row_num, col_num) = sTextValue
                    m_intAvalableLightDimmers.Remove(iNum.Addr)
                    m_listIntLightDimmerID(row_num - 3) = iNum.Addr
                Else
                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                End If
            End If

            ' Old combo cells are disposed, then all four are rebuilt from the updated
            ' availability list; this uses m_dgDisplay from PrepareGridForDisplay.
            For i As Byte = 0 To 3
                Utilities.DisposeObject(m_dgDisplay.CellPresentation(i + 3, 1))
                m_dgDisplay.CellPresentation(i + 3, 1) = New DataGridViewComboBoxCell
                m_dgDisplay.ComboCellList(i + 3, 1) = m_strListLightDimmer.Item(m_objDevicesGroupsManager.NONE_DEVICE_ID)

                For ii As Byte = 1 To m_intAvalableLightDimmers.Count
                    m_dgDisplay.ComboCellList(i + 3, 1) = m_strListLightDimmer.Item(m_intAvalableLightDimmers(ii - 1))
                Next
            Next
        End If

    End Sub

End Class
