' Holds a table of target positions for zone inlet, inlet, attic, tunnel and curtain devices over
' 30 levels, with one 34-byte record per device column. InitializeTable sizes the table from the
' program setup and the connected device groups. CopyDataForReceive parses records from conv_buf
' into m_listStructVentAndCurtain, and SetDevicesColumnIndex copies each one into
' m_SortedstructVentAndCurtain keyed by grid column. Display, table conversion and UpdateStruct
' work through the sorted list, while CopyDataForTransmit writes back from the receive-ordered
' list. Both see the same edits because each structure's position list is a shared reference.
Imports DalnoMex.Utilities

Public Class VentAndCurtainLevelsLayer
    Inherits cPlatinumProTable


    'Columns count is 34 bytes
    Public Structure VentAndCurtain

        ''' <summary>
        ''' The 34 bytes are the 4-byte UInteger device type followed by 30 one-byte target
        ''' positions, one per level row.
        ''' </summary>
        Public VentType As Integer
        Public listTargetPosition As List(Of Byte)
        Public DeviceColumnIndex As Byte
        Public DeviceColumnHeader As String

        ''' <summary>
        ''' Creates the position list, which the default structure value leaves as Nothing, so
        ''' records must be built through this constructor before positions are added.
        ''' </summary>
        Public Sub New(ByVal stam As Byte)
            listTargetPosition = New List(Of Byte)
        End Sub

        Public Sub SetColumnIndex(ByVal ColIndex As Byte)
            DeviceColumnIndex = ColIndex
        End Sub
    End Structure

    Protected m_listStructVentAndCurtain As List(Of VentAndCurtain) = New List(Of VentAndCurtain)
    ''' <summary>
    ''' Keyed by grid column index, so Values and Keys come out in display order. It holds copies of
    ''' the structures in m_listStructVentAndCurtain that share their listTargetPosition lists.
    ''' </summary>
    Protected m_SortedstructVentAndCurtain As SortedList(Of Short, VentAndCurtain) = New SortedList(Of Short, VentAndCurtain)

    Protected m_intNumberOfZoneInlet As Short
    Protected m_intNumberOfCurtains As Short
    Protected m_intNumberOfTunnel As Short
    Protected m_intNumberOfAttic As Short
    Protected m_intNumberOfVent As Short


    Protected Const AVG_VENT As Short = -1
    Protected Const AVG_VENT_COLUMN As Short = 1

    Protected Const DEVICES_START_COLUMN As Byte = 1
    ''' <summary>
    ''' Device number of the first device seen in each group, used by SetDevicesColumnIndex to
    ''' restart its per-group offset. A value of 0 means none has been seen yet.
    ''' </summary>
    Protected m_intFirstZoneDeviceNumber, m_intFirstCurtainDeviceNumber, m_intFirstTunnelDeviceNumber As Short

    ''' <summary>
    ''' One less than the column count, because column 0 holds the level number rather than a device
    ''' record.
    ''' </summary>
    Protected m_intTotalDevicesForRead As Short

    Public Sub New()
        MyBase.New()


        ' Table command 55. Its size is read from the controller, and the vent panel stays hidden
        ' until PrepareGridForDisplay finds a tunnel level.
        m_intTableCommandID = 55
        _ShowColumnsHeader = True
        enable_send_to = True
        m_boolShowVentPanel = False
        m_boolReadTableSizeFromController = True


    End Sub

    ''' <summary>
    ''' Counts one column for the level number plus one per device column. The order of counting
    ''' here does not set column order; SetDevicesColumnIndex does.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_intTableTotalColumns = 1

        m_intRecordSize = 34


        If m_objProgramSetup.MinimumVentilation = YES_NO.YES Then

            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(GroupsKeywordsForSendToMenu.ZoneInletOpen, TypeOfIO.Digital_Output) Then

                ' Zone inlets get one column, plus one per connected zone inlet device in parallel
                ' mode. For example, 2 devices in parallel gives 3 columns.
                m_intNumberOfZoneInlet = 1

                If m_objProgramSetup.ZoneInletOpMode = ZoneInletOperationMode.Parallel Then

                    m_intNumberOfZoneInlet += m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup(GroupsKeywordsForSendToMenu.ZoneInletOpen, TypeOfIO.Digital_Output)

                End If

                m_intTableTotalColumns += m_intNumberOfZoneInlet

            End If

            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(GroupsKeywordsForSendToMenu.InletOpen, TypeOfIO.Digital_Output) Then

                m_intNumberOfVent = 1
                m_intTableTotalColumns += m_intNumberOfVent

            End If

            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(GroupsKeywordsForSendToMenu.AtticOpen, TypeOfIO.Digital_Output) Then

                m_intNumberOfAttic = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup(GroupsKeywordsForSendToMenu.AtticOpen, TypeOfIO.Digital_Output)
                m_intTableTotalColumns += m_intNumberOfAttic

            End If

        End If

        If m_objProgramSetup.NaturalVentilation = YES_NO.YES Or m_objProgramSetup.NaturalVentilation = YES_NO.YES Or m_objProgramSetup.NaturalVentilation = YES_NO.NO_Curt Then

            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(GroupsKeywordsForSendToMenu.CurtainOpen, TypeOfIO.Digital_Output) Then

                m_intNumberOfCurtains = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup(GroupsKeywordsForSendToMenu.CurtainOpen, TypeOfIO.Digital_Output)
                m_intTableTotalColumns += m_intNumberOfCurtains

            End If

        End If

        If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(GroupsKeywordsForSendToMenu.TunnelOpen, TypeOfIO.Digital_Output) Then


            If m_objProgramSetup.TunnelVentilation = YES_NO.YES Or m_objProgramSetup.SideVentSelection = DalnoMex.SIDE_VENT.On Then

                m_intNumberOfTunnel = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup(GroupsKeywordsForSendToMenu.TunnelOpen, TypeOfIO.Digital_Output)
                m_intTableTotalColumns += m_intNumberOfTunnel


            End If

        End If

        ' For example, 1 level column with 3 zone inlet, 1 inlet, 2 attic, 1 curtain and 2 tunnel
        ' columns makes 10 columns, 340 bytes and 9 device records.
        m_intTotalTableDataSize = m_intTableTotalColumns * m_intRecordSize
        m_intTotalDevicesForRead = m_intTableTotalColumns - 1

    End Sub

    ''' <summary>
    ''' Builds a header from the group's display name plus a space and the device number. Groups
    ''' whose key contains INLET but not ZONE get no number, since they fill one shared column.
    ''' </summary>
    Protected Sub GetGridColumnHeaderString(ByVal DeviceID As UInteger, ByRef ColumnHeader As String)

        Dim strDeviceNumberForDisplay As String = " " & m_objDevicesGroupsManager.DeviceNumber(DeviceID)

        If m_objDevicesGroupsManager.GroupKeyName(DeviceID).ToUpper.Contains("INLET") And Not m_objDevicesGroupsManager.GroupKeyName(DeviceID).ToUpper.Contains("ZONE") Then strDeviceNumberForDisplay = ""
        ColumnHeader = m_objDevicesGroupsManager.GroupNameForDisplay(DeviceID) & strDeviceNumberForDisplay

    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        ' 30 rows, one per level, matching the 30 target positions in each device record.
        m_intTableTotalRows = 30

    End Sub

    ''' <summary>
    ''' Reads device records in controller order. Each record is a UInteger type followed by 30
    ''' position bytes, taken from conv_buf through ElementConverterA.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()

        Dim index As Integer = DEVICES_START_COLUMN
        Dim intDevice As Integer

        Dim structDevice As VentAndCurtain
        Dim uintVentCurtainType As UInteger
        Dim strGroup As String = ""
        Dim byte01 As Byte
        Dim bytTargetPosition As Byte

        Try

            For intDevice = 0 To m_intTotalDevicesForRead - 1

                structDevice = New VentAndCurtain(30)

                ElementConverterA(conv_buf, uintVentCurtainType, DataDirection.FromConvBufferToInternalVar, index)

                structDevice.VentType = uintVentCurtainType

                If structDevice.VentType <> NOT_CONNECTED_IO Then strGroup = m_objDevicesGroupsManager.GroupKeyName(structDevice.VentType)

                ' Remembers the device number of the first zone inlet, tunnel and curtain device
                ' met, so SetDevicesColumnIndex can tell where each group starts.
                Select Case strGroup

                    Case GroupsKeywordsForSendToMenu.ZoneInletOpen

                        If m_intFirstZoneDeviceNumber = 0 Then m_intFirstZoneDeviceNumber = m_objDevicesGroupsManager.DeviceNumber(structDevice.VentType)

                    Case GroupsKeywordsForSendToMenu.TunnelOpen

                        If m_intFirstTunnelDeviceNumber = 0 Then m_intFirstTunnelDeviceNumber = m_objDevicesGroupsManager.DeviceNumber(structDevice.VentType)


                    Case GroupsKeywordsForSendToMenu.CurtainOpen

                        If m_intFirstCurtainDeviceNumber = 0 Then m_intFirstCurtainDeviceNumber = m_objDevicesGroupsManager.DeviceNumber(structDevice.VentType)

                End Select


                For byte01 = 1 To 30

                    ElementConverterA(conv_buf, bytTargetPosition, DataDirection.FromConvBufferToInternalVar, index)
                    structDevice.listTargetPosition.Add(bytTargetPosition)

                Next

                ' A not-connected type marks the inlet average record, which gets a fixed header
                ' instead of a group name.
                If structDevice.VentType <> NOT_CONNECTED_IO Then
                    GetGridColumnHeaderString(structDevice.VentType, structDevice.DeviceColumnHeader)
                Else
                    structDevice.DeviceColumnHeader = "Inlet Avg."
                End If

                m_listStructVentAndCurtain.Add(structDevice)

            Next

            ' Runs only after every record is in the list, since it walks the whole list to assign
            ' columns.
            SetDevicesColumnIndex()

        Catch ex As Exception
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Writes records back in the order they were received, each as the device type then its 30
    ''' positions. Grid edits are already in these lists, because UpdateStruct changes the lists
    ''' shared with the sorted copies.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()

        Dim index As Integer = DEVICES_START_COLUMN
        Dim intDevice As Integer
        Dim structDevice As VentAndCurtain

        Try
            For Each structDevice In m_listStructVentAndCurtain

                intDevice = structDevice.VentType
                ElementConverterA(conv_buf, intDevice, DataDirection.FromInternalVarToConvBuffer, index)


                For Each item In structDevice.listTargetPosition

                    ElementConverterA(conv_buf, item, DataDirection.FromInternalVarToConvBuffer, index)

                Next

            Next

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Orders columns as zone inlets, attic, inlet, tunnels, then curtains, after the not-connected
    ''' average record at column 1. With a zone inlet count of 3, 2 attic, 1 inlet, 2 tunnel and 1
    ''' curtain: zone devices get 2 and 3, attic 4 and 5, inlet 6, tunnels 7 and 8, and the curtain
    ''' 9.
    ''' </summary>
    Protected Overridable Sub SetDevicesColumnIndex()

        Dim byte02 As Byte
        Dim structDevice As VentAndCurtain
        Dim bytColIndex As Byte = DEVICES_START_COLUMN
        Dim bytAtticCount As Byte = 0
        Dim strGroup As String = ""


        For Each structDevice In m_listStructVentAndCurtain

            If structDevice.VentType = NOT_CONNECTED_IO Then
                bytColIndex = DEVICES_START_COLUMN
                strGroup = ""
            Else
                strGroup = m_objDevicesGroupsManager.GroupKeyName(structDevice.VentType)
            End If

            Select Case strGroup

                Case GroupsKeywordsForSendToMenu.ZoneInletOpen

                    ' byte02 is shared across the zone inlet, tunnel and curtain groups and
                    ' restarts at each group's first device, so the order of devices within a
                    ' group sets their columns.
                    If m_objDevicesGroupsManager.DeviceNumber(structDevice.VentType) = m_intFirstZoneDeviceNumber Then byte02 = 0
                    bytColIndex = DEVICES_START_COLUMN + 1 + byte02
                    byte02 += 1


                Case GroupsKeywordsForSendToMenu.AtticOpen

                    bytColIndex = DEVICES_START_COLUMN + m_intNumberOfZoneInlet + bytAtticCount
                    bytAtticCount += 1

                Case GroupsKeywordsForSendToMenu.InletOpen

                    bytColIndex = DEVICES_START_COLUMN + m_intNumberOfZoneInlet + m_intNumberOfAttic

                Case GroupsKeywordsForSendToMenu.TunnelOpen

                    If m_objDevicesGroupsManager.DeviceNumber(structDevice.VentType) = m_intFirstTunnelDeviceNumber Then byte02 = 0
                    bytColIndex = DEVICES_START_COLUMN + m_intNumberOfZoneInlet + m_intNumberOfAttic + m_intNumberOfVent + byte02
                    byte02 += 1

                Case GroupsKeywordsForSendToMenu.CurtainOpen

                    If m_objDevicesGroupsManager.DeviceNumber(structDevice.VentType) = m_intFirstCurtainDeviceNumber Then byte02 = 0
                    bytColIndex = DEVICES_START_COLUMN + m_intNumberOfZoneInlet + m_intNumberOfAttic + m_intNumberOfVent + m_intNumberOfTunnel + byte02
                    byte02 += 1

            End Select


            ' structDevice is a copy taken by For Each over a list of structures, so the index is
            ' stored only in the copy added to the sorted list. SortedList.Add throws on a
            ' duplicate column index.
            structDevice.DeviceColumnIndex = bytColIndex
            m_SortedstructVentAndCurtain.Add(bytColIndex, structDevice)

        Next


    End Sub

    ''' <summary>
    ''' Hides the grid while it sets formats, fills headers from the sorted list in column order and
    ''' marks tunnel levels. Returns False if any step throws.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Try

            dg_display.TheDataGrid.Visible = False
            Dim intCol As Integer

            'Set Values columns formats & alignment

            For intCol = 0 To m_intTableTotalColumns - 1

                dg_display.ColumnAlignment(intCol) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnFormat(intCol) = "{0:0}"

            Next

            'sets first column (headers column) properties
            dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
            dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language("PP_Level")
            dg_display.TheDataGrid.Columns.Item(0).Frozen = True
            dg_display.TheDataGrid.Columns.Item(0).DividerWidth = 2

            ' Keys(intCol - 1) picks the device with the intCol-th smallest column index, which
            ' matches intCol when the indexes run from 1 to N without gaps.
            For intCol = 1 To m_listStructVentAndCurtain.Count
                'sets the headers texts
                dg_display.TheDataGrid.Columns.Item(intCol).HeaderText = m_SortedstructVentAndCurtain(m_SortedstructVentAndCurtain.Keys(intCol - 1)).DeviceColumnHeader

            Next


            If m_objProgramSetup.FirstTunnelLevel > 0 Then

                m_boolShowVentPanel = True
                If m_structVentPanelProperties Is Nothing Then

                    m_structVentPanelProperties = New VentPanelProperties
                    m_structVentPanelProperties.TunnelHelperString = Language("PP_TunnelLevel")

                End If

                m_structVentPanelProperties.ShowTunnelHelper = True

                For RowCnt As Integer = 0 To m_intTableTotalRows - 1

                    ' FirstTunnelLevel counts levels from 1. With a value of 5, rows 4 through 29
                    ' (levels 5 to 30) are shaded.
                    If RowCnt >= m_objProgramSetup.FirstTunnelLevel - 1 Then dg_display.TheDataGrid.Rows(RowCnt).HeaderCell.Style.BackColor = Drawing.Color.LightSalmon

                Next

            End If

            Return True

        Catch ex As Exception
            Return False
        End Try


    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim Row, Col As Integer

        Try

            ' There is nothing to fill when only the level column exists.
            If m_intTableTotalColumns = 1 Then Exit Sub


            Col = 1

            For Each structDevice In m_SortedstructVentAndCurtain.Values

                For Row = 0 To m_intTableTotalRows - 1

                    ' Column 0 shows the level numbers 1 to 30, written only into empty cells.
                    If dg_table.Value(Row, 0) Is DBNull.Value Then dg_table.Value(Row, 0) = Row + 1
                    dg_table.Value(Row, structDevice.DeviceColumnIndex) = structDevice.listTargetPosition(Row)

                Next

            Next


            ' Called once the table is filled. ValueValidation restores rejected cells from
            ' help_array.
            MyBase.UpdateHelpArray(dg_table)

        Catch ex As Exception
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Copies each device column's 30 grid cells back into its position list as bytes. The entry is
    ''' removed and re-added under the same key, so the key order that the Keys(intCol - 1) lookup
    ''' relies on stays fixed during the loop.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Try

            Dim intRow, intCol As Integer
            Dim structDevice As VentAndCurtain

            For intCol = 1 To m_intTableTotalColumns - 1

                structDevice = m_SortedstructVentAndCurtain(m_SortedstructVentAndCurtain.Keys(intCol - 1))

                m_SortedstructVentAndCurtain.Remove(structDevice.DeviceColumnIndex)

                For intRow = 0 To 30 - 1
                    structDevice.listTargetPosition(intRow) = CByte(dg_table.Value(intRow, structDevice.DeviceColumnIndex))
                Next

                m_SortedstructVentAndCurtain.Add(structDevice.DeviceColumnIndex, structDevice)

            Next

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Accepts a cell only when it passes CheckMinus, is numeric and lies between 0 and 100. Any
    ''' other entry is replaced by the last accepted value from help_array.
    ''' </summary>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        Dim intValue00 As Integer = 0
        Dim minValue As Object = 0
        Dim maxValue As Object = 100

        Dim value01 As Object = dg_table.Value(row_num, col_num)

        Try

            If value01.ToString = "" Then

                dg_table.Value(row_num, col_num) = help_array(row_num, col_num)

            Else

                If Not CheckMinus(value01) Or Not IsNumeric(value01) Then

                    dg_table.Value(row_num, col_num) = help_array(row_num, col_num)

                Else

                    If CheckMinMaxValue(value01, minValue, maxValue) Then

                        help_array(row_num, col_num) = dg_table.Value(row_num, col_num)

                        ' In parallel zone inlet mode, a value entered in column 1 is copied to
                        ' the next m_intNumberOfZoneInlet - 1 columns. With a count of 3, columns
                        ' 2 and 3 get the same value.
                        If m_objProgramSetup.ZoneInletOpMode = ZoneInletOperationMode.Parallel Then

                            If col_num = 1 Then

                                For intValue00 = 1 To m_intNumberOfZoneInlet - 1

                                    dg_table.Value(row_num, col_num + intValue00) = value01
                                    help_array(row_num, col_num + intValue00) = dg_table.Value(row_num, col_num + intValue00)

                                Next

                            End If

                        End If

                    Else

                        ShowMinMaxMsg(Language("PB_Message5"), minValue, maxValue)
                        dg_table.Value(row_num, col_num) = help_array(row_num, col_num)
                        Exit Sub

                    End If

                End If

            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub


End Class
