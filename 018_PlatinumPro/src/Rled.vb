' Presents ten rows, each binding a slot to one light dimmer output or to none, and moves those
' bindings between the controller structure and a grid. InitializeTable collects the dimmer
' display names and the dimmers not yet connected. CopyData then fills or writes out the
' row-to-dimmer dictionary, ConvertDataFromStructureToDataTable shows it in the table and makes
' the assigned dimmers selectable, and ValueValidation checks each edit against those choices and
' the other rows. That dictionary is the state all these methods share, and help_array keeps the
' last accepted cell text so a refused edit can be rolled back.
Imports System.Windows.Forms
Imports DalnoMex

Public Class Rled
    Inherits cPlatinumProTable
    Private Const L_DIMMER_COMM As Byte = 10 'All Light Dimmer
    Private m_listIntLightDimmerID As New List(Of Integer)
    ''' <summary>
    ''' Row index (0 to 9) to the address of the dimmer bound to that row, or NONE_DEVICE_ID.
    ''' </summary>
    Private m_listIntLightDimmerIDNew As New Dictionary(Of Integer, Integer)
    Private m_intAvalableLightDimmers As New List(Of Integer)
    ''' <summary>
    ''' Starts as the unconnected dimmers and also gains every dimmer already shown in the table;
    ''' ValueValidation accepts only addresses in this list.
    ''' </summary>
    Private m_intAvalableLightDimmersCopy As New List(Of Integer)
    Private notAvalibleLightDimmersTemp As New Dictionary(Of Integer, Integer)

    Private Const COl_0 As Byte = 0
    Private Const COl_1 As Byte = 1
    Protected m_listStrRled As New List(Of String)
    Protected DimmerIDValue As New List(Of KeyValuePair(Of Integer, String))
    ''' <summary>
    ''' Slot index (0 to 9) to a card number, where 0 means no card covers that slot.
    ''' </summary>
    Protected m_listRledCardBox As New Dictionary(Of Integer, Short)
    Public Sub New()
        m_intTableCommandID = 237
        m_boolReadTableSizeFromController = True
        _ShowColumnsHeader = False
    End Sub
    'Property
    Public Property LightDimmers() As List(Of Integer)
        Get
            Return m_listIntLightDimmerID
        End Get
        Set(value As List(Of Integer))
            m_listIntLightDimmerID = value
        End Set
    End Property
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_listIntLightDimmerID.Clear()
        m_listIntLightDimmerIDNew.Clear()
        m_listStrRled.Clear()
        m_listStrRled.Add("NONE")
        Dim LightDimmerID As DeviceID
        Dim I As Integer
        Dim j As Integer
        Dim intMaxDevicesInGroup As Integer = m_objDevicesGroupsManager.MaxDevicesInGroup("LightDimmer", TypeOfIO.Output)
        m_intAvalableLightDimmers.Clear()
        ' Dimmer j is named by its 1-based number, so m_listStrRled holds "NONE" at index 0 and
        ' device j at index j; only unconnected dimmers join the available list.
        For j = 1 To intMaxDevicesInGroup
            LightDimmerID.GroupID = m_objDevicesGroupsManager.GetGroupID("LightDimmer", TypeOfIO.Output)
            LightDimmerID.DeviceNumber = j - 1
            LightDimmerID.IOType = DeviceIOType.L_DIMMER_AO
            If m_objDevicesGroupsManager.IsDeviceConnected(LightDimmerID.Addr) = False Then
                m_intAvalableLightDimmers.Add(LightDimmerID.Addr)
            End If
            m_listStrRled.Add(m_objDevicesGroupsManager.GroupNameForDisplay(LightDimmerID.Addr) & " " & LightDimmerID.DeviceNumber + 1)
        Next

        notAvalibleLightDimmersTemp.Clear()
        m_intAvalableLightDimmersCopy.Clear()
        m_intAvalableLightDimmersCopy.AddRange(m_intAvalableLightDimmers)

        m_listRledCardBox.Clear()
        'for 5 card only now
        For I = 0 To 9
            m_listRledCardBox.Add(I, 0)
        Next I
        ' Each card covers two consecutive slots: with TotalRledsCard = 2, slots 0 and 1 map to 1,
        ' slots 2 and 3 map to 2, and slots 4 to 9 stay 0.
        Dim y As Byte = 0
        For I = 0 To m_objConfigurator.TotalRledsCard - 1
            m_listRledCardBox.Remove(y)
            m_listRledCardBox.Remove(y + 1)
            m_listRledCardBox.Add(y, I + 1)
            m_listRledCardBox.Add(y + 1, I + 1)
            y = y + 2
        Next
    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim i As Byte
        Dim IntLightDimerDeviceID As Integer
        Dim conv_index As Integer = 1
        ' When writing to the structure, each row's address goes out in row order. When reading,
        ' ten values are added with Add, so the dictionary must start empty, as InitializeTable
        ' leaves it, or a duplicate key throws.
        For i = 0 To 9
            If data_direction = DataDirection.To_Struct Then
                IntLightDimerDeviceID = m_listIntLightDimmerIDNew(i)
                Utilities.ElementConverterA(conv_buf, m_listIntLightDimmerIDNew(i), data_direction, conv_index)
            Else
                Utilities.ElementConverterA(conv_buf, IntLightDimerDeviceID, data_direction, conv_index)
                m_listIntLightDimmerIDNew.Add(i, IntLightDimerDeviceID)
            End If
        Next

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(COl_0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(COl_1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(COl_0).ReadOnly = True
        dg_display.TheDataGrid.Columns(COl_1).ReadOnly = True

        For k As Integer = 0 To m_intTableTotalRows - 1
            If m_listIntLightDimmerIDNew(k) <> Utilities.NOT_CONNECTED_IO Then
                dg_display.CellPresentation(k, COl_1) = New DataGridViewComboBoxCell
                ' Fills the list with indices 0 to 10, which are "NONE" followed by the first ten
                ' dimmer names.
                For j As Integer = 0 To 10
                    dg_display.ComboCellList(k, COl_1) = m_listStrRled(j)
                Next
            Else
                ' A row holding NOT_CONNECTED_IO still gets a combo cell, but no choices are put
                ' in it.
                dg_display.CellPresentation(k, COl_1) = New DataGridViewComboBoxCell
            End If
        Next
        Return True

    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 10
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        notAvalibleLightDimmersTemp.Clear()
        For k As Integer = 0 To 9
            dg_table.AddData(Language("LightDimmerRow" & k).ToString, k, COl_0)

            ' A bound row shows the group name and device number; its address is also recorded as
            ' in use.
            If m_listIntLightDimmerIDNew(k) <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                Dim strGroupName As String = m_objDevicesGroupsManager.GroupNameForDisplay(m_listIntLightDimmerIDNew(k))
                Dim shtDeviceNumber As Short = m_objDevicesGroupsManager.DeviceNumber(m_listIntLightDimmerIDNew(k))
                dg_table.AddData(strGroupName & " " & shtDeviceNumber, k, COl_1)
                notAvalibleLightDimmersTemp.Add(k, m_listIntLightDimmerIDNew(k))
                ' Adding the row's own dimmer lets that row keep or reselect it, while the
                ' other-row check in ValueValidation stops a second row from taking it.
                m_intAvalableLightDimmersCopy.Add(m_listIntLightDimmerIDNew(k))
            Else
                dg_table.AddData("NONE", k, COl_1)
            End If
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim valueForDisplay As Object = 0
        Dim valueForStruc As Object = 0
        Dim cellContent As Object = dg_table(row_num, col_num, -1)
        If cellContent = "NONE" Then
            ' Remove then Add replaces the entry, because Add throws when the key already exists.
            m_listIntLightDimmerIDNew.Remove(row_num)
            m_listIntLightDimmerIDNew.Add(row_num, m_objDevicesGroupsManager.NONE_DEVICE_ID)
        Else
            ' Mid is 1-based and Len("Light Dimmer ") is 13, so "Light Dimmer 3" yields " 3". That
            ' text converts to 3, and 3 - 1 gives device number 2.
            Dim stringDeviceNumber As String = Mid(CStr(cellContent), Len("Light Dimmer "))
            'take only the digit as type of int.
            Dim DeviceNumber As Object = stringDeviceNumber
            Dim LightDimmer As DeviceID
            LightDimmer.GroupID = m_objDevicesGroupsManager.GetGroupID("LightDimmer", TypeOfIO.Output)
            LightDimmer.DeviceNumber = DeviceNumber - 1
            LightDimmer.IOType = DeviceIOType.L_DIMMER_AO
            ' Only dimmers found unconnected during InitializeTable or shown in this table, and held
            ' by no other row, are accepted. On refusal the cell is restored from help_array and
            ' help_array is left unchanged.
            If m_intAvalableLightDimmersCopy.Contains(LightDimmer.Addr) AndAlso Not m_listIntLightDimmerIDNew.Any(Function(x) x.Key <> row_num AndAlso x.Value = LightDimmer.Addr) Then
                m_listIntLightDimmerIDNew.Remove(row_num)
                m_listIntLightDimmerIDNew.Add(row_num, LightDimmer.Addr)
            Else
                MsgBox(cellContent & " device is already assign")
                ' Puts back the last accepted text, so the row keeps its previous dimmer.
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If
        End If
        ' Only accepted edits reach this line, so help_array always holds the text that matches
        ' the dictionary.
        help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
    End Sub
End Class
