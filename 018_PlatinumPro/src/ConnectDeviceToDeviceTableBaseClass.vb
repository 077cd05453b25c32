' Maps each master device to at most one slave device from one slave group, and keeps the table's
' records in step with an editable three-column grid. CopyDataForReceive fills
' m_listStructTableSetup from the conversion buffer through ReadChaneData, and CopyDataForTransmit
' writes it back through WriteChaneData. ConvertDataFromStructureToDataTable and UpdateStruct
' carry the same list to and from the grid. Three collections hold shared state: the existing
' slave numbers, the numbers already chosen and the numbers still free. The read and validation
' steps keep chosen and free apart, so that no slave number can be given to two rows.
' InitializeTable must run before the copy methods, because it sets the row count and the existing
' slave set.
Imports DalnoMex
Imports SolnoLio
Public Class ConnectDeviceToDeviceTableBaseClass
    Inherits cPlatinumProTable
    ''' <summary>
    ''' One entry per table row, in row order; every per-row loop indexes it from 0 to
    ''' m_intTableTotalRows - 1.
    ''' </summary>
    Protected m_listStructTableSetup As New List(Of structChaneDevicesSetup)
    Protected m_structTableSetup As structChaneDevicesSetup
    ''' <summary>
    ''' Slave numbers currently in use by some row, filled on receive and changed by the grid
    ''' validation handlers.
    ''' </summary>
    Protected m_listintSelecteSelaveDeviceNumbers As New List(Of Short)
    Protected m_listExistSlaveDevicesNumber As SortedSet(Of Short)
    ''' <summary>
    ''' Existing slave numbers not yet used by any row; being sorted, its first element is the
    ''' lowest free number.
    ''' </summary>
    Protected m_listAvailbleSlaveDevicesNumber As SortedSet(Of Short)

    Protected Const MASTER_DEVICE_COLUMN As Byte = 0 'we use col zero for setting masters information

    Protected Const SLAVE_DEVICE_SELECT_COLUMN As Byte = 1
    Protected Const SLAVE_DEVICE_NUMBER_COLUMN As Byte = 2
    Protected MASTER_DEVICE_COLUMN_HEADER_TEXT As String
    Protected SLAVE_DEVICE_SELECT_COLUMN_HEADER_TEXT As String
    Protected DEVICE_NUMBER_COLUMN_HEADER_TEXT As String = ""
    Protected NONE_STRING As String
    ''' <summary>
    ''' Delegate that decides whether a slave-select cell value means a slave is chosen; it is bound
    ''' to IsSlaveSelected in the constructor.
    ''' </summary>
    Protected SlaveSelected As Func(Of Object, Boolean)
    Protected m_listStrMasterDevicesGroups As New List(Of String)
    Protected m_strSlaveDeviceGroupName As String
    Protected m_strSlaveDeviceGroupDisplayName As String
    Protected m_enumSlaveDeviceCardKind As CARD_KIND
    ''' <summary>
    ''' When True, each master group contributes its maximum device count to the row count, rather
    ''' than its connected digital-output count.
    ''' </summary>
    Protected m_boolDisplayMasterMaxDevices As Boolean = False
    Public Sub New()
        Me.m_objDtForDownGrid = Nothing
        Me.m_boolShowDownGrid = False
        SlaveSelected = AddressOf IsSlaveSelected

        ' The record holds two Integer fields, so each row takes 8 bytes; for example, 3 rows give
        ' a total data size of 24.
        m_intRecordSize = Len(m_structTableSetup.mStructDatacesChangeData)

    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Reads the slave group's device numbers once per initialisation, then starts with every
        ' one of them free.
        m_listExistSlaveDevicesNumber = New SortedSet(Of Short)(m_objDevicesGroupsManager.GroupDevicesNumbers(m_strSlaveDeviceGroupName, m_enumSlaveDeviceCardKind, True))
        m_listAvailbleSlaveDevicesNumber = New SortedSet(Of Short)(m_listExistSlaveDevicesNumber)
        NONE_STRING = Language.Item("PP_NONE")

        Me.m_intTotalTableDataSize = 0
        ' The row count is the sum over all master groups, for example 4 + 2 devices gives 6 rows.
        For Each strMasterGroup In Me.m_listStrMasterDevicesGroups
            If Me.m_boolDisplayMasterMaxDevices Then
                Me.m_intTableTotalRows += Me.m_objDevicesGroupsManager.MaxDevicesInGroup(strMasterGroup, TypeOfIO.Regular)
            Else

                Me.m_intTableTotalRows += Me.m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup(strMasterGroup, TypeOfIO.Digital_Outputs)
            End If
        Next strMasterGroup


        m_intTotalTableDataSize = Me.m_intTableTotalRows * m_intRecordSize

    End Sub
    Protected Overrides Sub CopyDataForReceive()
        ' devNo is passed ByRef to every element conversion, so the buffer position it carries
        ' runs on from field to field and from row to row.
        Dim devNo As Integer = 1
        m_listStructTableSetup.Clear()
        m_listintSelecteSelaveDeviceNumbers.Clear()
        ' Rebuilding the free set from the existing set, after clearing the chosen list, lets a
        ' repeated receive start from a clean state.
        m_listAvailbleSlaveDevicesNumber = New SortedSet(Of Short)(m_listExistSlaveDevicesNumber)
        For i = 0 To Me.m_intTableTotalRows - 1
            m_structTableSetup = New structChaneDevicesSetup
            ReadChaneData(m_structTableSetup, devNo)
            m_listStructTableSetup.Add(m_structTableSetup)
        Next i
    End Sub
    ''' <summary>
    ''' Fills the master and slave IDs of one record, and records any real slave as chosen.
    ''' </summary>
    Protected Sub ReadChaneData(ByRef ChaneDataStruct As structChaneDevicesSetup, ByRef index As Integer)

        ElementConverterA(conv_buf, ChaneDataStruct.mStructDatacesChangeData.mMasterDeviceID, DataDirection.FromPCtoCard, index)
        ElementConverterA(conv_buf, ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID, DataDirection.FromPCtoCard, index)

        Debug.WriteLine("Master Device:" & m_objDevicesGroupsManager.GroupKeyName(ChaneDataStruct.mStructDatacesChangeData.mMasterDeviceID))
        If ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID <> Me.m_objDevicesGroupsManager.NONE_DEVICE_ID Then Debug.WriteLine("Slave Device:" & m_objDevicesGroupsManager.GroupKeyName(ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID))
        ' A slave counts only when the slave group has devices and the ID is positive and not
        ' NONE_DEVICE_ID. Otherwise mSlaveDeviceNumber stays 0, which the grid shows as the none
        ' entry.
        If m_listExistSlaveDevicesNumber.Count > 0 Then
            If ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID > 0 And ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID <> Me.m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                Me.m_listintSelecteSelaveDeviceNumbers.Add(m_objDevicesGroupsManager.DeviceNumber(ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID))
                m_listAvailbleSlaveDevicesNumber.Remove(m_objDevicesGroupsManager.DeviceNumber(ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID))
                ChaneDataStruct.mSlaveDeviceNumber = Me.m_objDevicesGroupsManager.DeviceNumber(ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes a zero slave ID as NONE_DEVICE_ID, so the outgoing record never carries 0 as a slave.
    ''' </summary>
    Protected Sub WriteChaneData(ChaneDataStruct As structChaneDevicesSetup, ByRef index As Integer)

        If ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID <> 0 And ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
            ElementConverterA(conv_buf, ChaneDataStruct.mStructDatacesChangeData.mMasterDeviceID, DataDirection.FromCardToPC, index)
            ElementConverterA(conv_buf, ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID, DataDirection.FromCardToPC, index)
        Else
            ElementConverterA(conv_buf, ChaneDataStruct.mStructDatacesChangeData.mMasterDeviceID, DataDirection.FromCardToPC, index)
            ElementConverterA(conv_buf, m_objDevicesGroupsManager.NONE_DEVICE_ID, DataDirection.FromCardToPC, index)
        End If


    End Sub
    Protected Overrides Sub CopyDataForTransmit()
        Dim devNo As Integer = 1
        Dim i As Integer = 0
        ' The rows are written in list order with a single running devNo, which mirrors the layout
        ' that CopyDataForReceive reads.
        For i = 0 To Me.m_intTableTotalRows - 1
            m_structTableSetup = m_listStructTableSetup.Item(i)
            WriteChaneData(m_structTableSetup, devNo)

        Next i
    End Sub

    ''' <summary>
    ''' Sets headers and alignment, fills the slave combo choices, and locks the columns that must
    ''' not be edited.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(MASTER_DEVICE_COLUMN).HeaderText = MASTER_DEVICE_COLUMN_HEADER_TEXT
        dg_display.TheDataGrid.Columns(SLAVE_DEVICE_SELECT_COLUMN).HeaderText = SLAVE_DEVICE_SELECT_COLUMN_HEADER_TEXT
        dg_display.TheDataGrid.Columns(SLAVE_DEVICE_NUMBER_COLUMN).HeaderText = DEVICE_NUMBER_COLUMN_HEADER_TEXT
        dg_display.ColumnAlignment(MASTER_DEVICE_COLUMN) = DataGridViewContentAlignment.MiddleLeft
        For j = 1 To Me.m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
        Next j
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
        ' Extra yes/no combo columns depend on the memory version and, for command 54, on the
        ' table version and controller type.
        If MemoryVersion >= 17 Then
            If Me.m_intTableCommandID = 54 Then
                If Table_Version = 3 And PlatinumType <> PlatinumControllerTypes.TWINVIEW Then
                    dg_display.ColumnPresentation(6) = New DataGridViewComboBoxCell
                    For i = 0 To m_intTableTotalRows - 1
                        dg_display.ComboCellList(i, 6) = Language.Item("PP_Yes_No0")
                        dg_display.ComboCellList(i, 6) = Language.Item("PP_Yes_No1")
                    Next i
                Else
                    dg_display.ColumnPresentation(5) = New DataGridViewComboBoxCell
                    For i = 0 To m_intTableTotalRows - 1
                        dg_display.ComboCellList(i, 5) = Language.Item("PP_Yes_No0")
                        dg_display.ComboCellList(i, 5) = Language.Item("PP_Yes_No1")
                    Next i
                End If
            End If
        Else
            dg_display.ColumnPresentation(6) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(0, 6) = Language.Item("PP_Yes_No0")
            dg_display.ComboCellList(0, 6) = Language.Item("PP_Yes_No1")
        End If

        ' Each row's combo offers the none text, and it also offers the slave group name when that
        ' group has any devices.
        For i = 0 To Me.m_intTableTotalRows - 1
            dg_display.ComboCellList(i, 1) = NONE_STRING
            If m_listExistSlaveDevicesNumber.Count > 0 Then dg_display.ComboCellList(i, 1) = Me.m_strSlaveDeviceGroupDisplayName
        Next i

        ' The master column is always read-only. The slave-number column is locked when no slave
        ' in the group is connected, checked as digital outputs for the universal power relay kind
        ' and as regular IO otherwise.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        If Me.m_enumSlaveDeviceCardKind = CARD_KIND.UNVERSAL_POWER_RELAY_IO Then
            If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(m_strSlaveDeviceGroupName, TypeOfIO.Digital_Outputs) Then dg_display.TheDataGrid.Columns(2).ReadOnly = True
        Else
            If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(m_strSlaveDeviceGroupName, TypeOfIO.Regular) Then dg_display.TheDataGrid.Columns(2).ReadOnly = True
        End If

        Return True
    End Function


    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 3
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        For i = 0 To Me.m_intTableTotalRows - 1
            m_structTableSetup = m_listStructTableSetup.Item(i)

            AddChaneDataToTable(m_structTableSetup, dg_table, i)
        Next i

        ' The help array snapshots the grid, so validation can restore the last accepted value of
        ' a rejected cell.
        Me.UpdateHelpArray(dg_table)
    End Sub
    Protected Sub AddChaneDataToTable(ChaneDataStruct As structChaneDevicesSetup, ByRef dg_table As datagridTable, row As Short)


        ' The master cell is the group's display name followed directly by its device number, with
        ' no separator.
        dg_table.AddData(m_objDevicesGroupsManager.GroupNameForDisplay(ChaneDataStruct.mStructDatacesChangeData.mMasterDeviceID) & m_objDevicesGroupsManager.DeviceNumber(ChaneDataStruct.mStructDatacesChangeData.mMasterDeviceID), row, MASTER_DEVICE_COLUMN)
        If ChaneDataStruct.mSlaveDeviceNumber = 0 Then
            dg_table.AddData(NONE_STRING, row, SLAVE_DEVICE_SELECT_COLUMN)
        Else
            dg_table.AddData(m_strSlaveDeviceGroupDisplayName, row, SLAVE_DEVICE_SELECT_COLUMN)
        End If
        dg_table.AddData(ChaneDataStruct.mSlaveDeviceNumber, row, SLAVE_DEVICE_NUMBER_COLUMN)
    End Sub
    ''' <summary>
    ''' Pushes the grid edits back into the record list.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        For i = 0 To Me.m_intTableTotalRows - 1
            m_structTableSetup = m_listStructTableSetup.Item(i)
            ' List items of a structure type come back as copies, so each row is taken out,
            ' updated ByRef and inserted again at the same index.
            m_listStructTableSetup.RemoveAt(i)
            Me.UpdateStructWithChaneData(m_structTableSetup, dg_table, dg_display, i)
            m_listStructTableSetup.Insert(i, m_structTableSetup)
        Next i
    End Sub
    Protected Sub UpdateStructWithChaneData(ByRef ChaneDataStruct As structChaneDevicesSetup, ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, row As Short)
        ChaneDataStruct.mSlaveDeviceNumber = dg_table.Data(row, SLAVE_DEVICE_NUMBER_COLUMN)
        ' The slave ID is reset to NONE first, so a slave number of 0 always leaves the row with
        ' no slave.
        ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID = m_objDevicesGroupsManager.NONE_DEVICE_ID
        If ChaneDataStruct.mSlaveDeviceNumber > 0 Then
            ' The universal power relay kind resolves the slave number to its combined power-relay
            ' ID; every other kind uses the relay-feedback IO type.
            If Me.m_enumSlaveDeviceCardKind = CARD_KIND.UNVERSAL_POWER_RELAY_IO Then
                ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID = m_objDevicesGroupsManager.ToDeviceID(m_strSlaveDeviceGroupName, ChaneDataStruct.mSlaveDeviceNumber, DeviceIOType.POWER_RELAY_COMBINED)
            Else
                ChaneDataStruct.mStructDatacesChangeData.mSlaveDeviceID = m_objDevicesGroupsManager.ToDeviceID(m_strSlaveDeviceGroupName, ChaneDataStruct.mSlaveDeviceNumber, DeviceIOType.RelayFeedback)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks one edited cell and, on failure, restores it from help_array; on success it stores
    ''' the new value there.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim lMinimum_Value, lMaximum_Value As Object
        lMinimum_Value = 0
        lMaximum_Value = 0
        Dim changed_value = dg_table.Data(row_num, col_num)
        Dim rowData = dg_table.Data(row_num, SLAVE_DEVICE_NUMBER_COLUMN)

        ' Changes to the slave-select combo go through a separate path and skip the numeric checks
        ' below.
        If col_num = SLAVE_DEVICE_SELECT_COLUMN Then
            ValidateSlaveComboSelection(row_num, col_num, dg_table)
            Exit Sub
        End If


        ' An empty cell, or text that fails CheckMinus or IsNumeric, is reverted at once.
        If changed_value.ToString = "" Then
            dg_table.Data(row_num, col_num) = Me.help_array(row_num, col_num)
            Exit Sub
        End If
        If CheckMinus(changed_value) = False Or IsNumeric(changed_value) = False Then
            dg_table.Data(row_num, col_num) = Me.help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case col_num

            Case SLAVE_DEVICE_NUMBER_COLUMN
                lMinimum_Value = 0
                ' For a slave group named "Auger", the upper limit is its connected digital-output
                ' count; for any other group it is the group's maximum device count.
                If m_strSlaveDeviceGroupName = "Auger" Then
                    lMaximum_Value = Me.m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup(m_strSlaveDeviceGroupName, (TypeOfIO.Digital_Outputs))
                Else
                    lMaximum_Value = Me.m_objDevicesGroupsManager.MaxDevicesInGroup(m_strSlaveDeviceGroupName, TypeOfIO.Regular)
                End If
                ' A number already in use is rejected. Re-entering the row's own current number
                ' also lands here, and the cell is simply restored.
                If m_listintSelecteSelaveDeviceNumbers.Contains(changed_value) Then
                    MsgBox(m_strSlaveDeviceGroupName & " device is already assign")
                    dg_table.Data(row_num, col_num) = Me.help_array(row_num, col_num)
                    Exit Sub
                End If
                If Not m_listExistSlaveDevicesNumber.Contains(changed_value) Then
                    MsgBox("Device is not Defined")
                    dg_table.Data(row_num, col_num) = Me.help_array(row_num, col_num)
                    Exit Sub
                End If
                If CheckMinMaxValue(changed_value, lMinimum_Value, lMaximum_Value) = False Then
                    ShowMinMaxMsg(Language.Item("PP_Message5"), lMinimum_Value, lMaximum_Value)
                    dg_table.Data(row_num, col_num) = Me.help_array(row_num, col_num)
                    Exit Sub
                End If
                ' The sets are updated here, once the number has passed the min/max check.
                m_listintSelecteSelaveDeviceNumbers.Add(changed_value)
                m_listAvailbleSlaveDevicesNumber.Remove(changed_value)
                If help_array(row_num, col_num) <> 0 And help_array(row_num, col_num) <> changed_value Then
                    m_listintSelecteSelaveDeviceNumbers.Remove(help_array(row_num, col_num))
                    m_listAvailbleSlaveDevicesNumber.Add(help_array(row_num, col_num))
                End If

            Case Else
                lMinimum_Value = 0
                lMaximum_Value = 999

        End Select

        ' This check runs for every column, so the accepted value is written to help_array only
        ' here.
        If CheckMinMaxValue(changed_value, lMinimum_Value, lMaximum_Value) = False Then
            ShowMinMaxMsg(Language.Item("PP_Message5"), lMinimum_Value, lMaximum_Value)
            dg_table.Data(row_num, col_num) = Me.help_array(row_num, col_num)

        Else

            Me.help_array(row_num, col_num) = changed_value

        End If

    End Sub
    ''' <summary>
    ''' A numeric value means chosen only when it equals 1; any other value must match the slave
    ''' group's display name.
    ''' </summary>
    Private Function IsSlaveSelected(ByVal value As Object) As Boolean
        If IsNumeric(value) Then Return value = 1
        Return value = Me.m_strSlaveDeviceGroupDisplayName
    End Function
    ''' <summary>
    ''' Keeps the slave-select combo and the slave-number cell in step, and moves numbers between
    ''' the chosen and free sets.
    ''' </summary>
    Private Sub ValidateSlaveComboSelection(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim selection As Object = dg_table.Data(row_num, col_num)
        Dim capturedSlave As Object = dg_table.Data(row_num, SLAVE_DEVICE_NUMBER_COLUMN)
        If SlaveSelected(selection) Then
            ' A row that already has a slave number keeps it when the combo is set again.
            If capturedSlave <> 0 Then Exit Sub 'nothing to do.
            ' With no free number left, an error is shown and the combo goes back to its previous
            ' value.
            If m_listAvailbleSlaveDevicesNumber.Count = 0 Then
                MessageBox.Show(Language.Item("NO_FREE_NUMBER_AVAILABLE").ToString.Replace("#", m_strSlaveDeviceGroupDisplayName), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                dg_table.Data(row_num, col_num) = Me.help_array(row_num, col_num)
            Else
                ' Gives the row the lowest free number and records it in help_array, so later
                ' validation treats it as accepted.
                dg_table.Data(row_num, SLAVE_DEVICE_NUMBER_COLUMN) = m_listAvailbleSlaveDevicesNumber(0)
                help_array(row_num, SLAVE_DEVICE_NUMBER_COLUMN) = m_listAvailbleSlaveDevicesNumber(0)
                help_array(row_num, SLAVE_DEVICE_SELECT_COLUMN) = m_strSlaveDeviceGroupDisplayName
                m_listintSelecteSelaveDeviceNumbers.Add(m_listAvailbleSlaveDevicesNumber(0))
                ' col_num + 1 is the slave-number column, so this removes the number that was just
                ' assigned from the free set.
                m_listAvailbleSlaveDevicesNumber.Remove(dg_table.Data(row_num, col_num + 1))
            End If
        Else
            ' A slave is released only when the combo was previously chosen and the row held a
            ' number; the number returns to the free set and the row is set to 0 and none.
            If SlaveSelected(help_array(row_num, col_num)) And capturedSlave <> 0 Then
                m_listintSelecteSelaveDeviceNumbers.Remove(capturedSlave)
                m_listAvailbleSlaveDevicesNumber.Add(capturedSlave)
                dg_table.Data(row_num, SLAVE_DEVICE_NUMBER_COLUMN) = 0
                help_array(row_num, SLAVE_DEVICE_NUMBER_COLUMN) = 0
                help_array(row_num, col_num) = NONE_STRING
            End If
        End If
    End Sub

    ''' <summary>
    ''' One table row: the IDs sent to and from the card plus the slave number shown in the grid,
    ''' where 0 means no slave.
    ''' </summary>
    Public Structure structChaneDevicesSetup
        Public mStructDatacesChangeData As structDevicesChangeData
        Public mSlaveDeviceNumber As Byte
    End Structure
    Public Structure structDevicesChangeData
        Public mMasterDeviceID As Integer
        Public mSlaveDeviceID As Integer
    End Structure

End Class
