' Loads, shows, edits and sends back a table of vent and curtain opening percentages, one column
' per device and one row per ventilation level, 30 levels. CopyData reads up to eight 32-byte
' device slots from conv_buf into m_structVentAndCurtain and builds a parallel list of column
' headers. SetRowsAndColsNum must count columns that match that list, because the grid methods use
' list item col-1 for grid column col. Grid edits are checked against help_array, stored back into
' the list by UpdateStruct, and then written to each device's original buffer offset.
Imports System.Drawing
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex

Public Class VentAndCurtainLevels
    Inherits cPlatinumTable

    ''' <summary>
    ''' Held As Object, so FirstTunnelLevel is bound late and resolved at run time.
    ''' </summary>
    Dim m_objSysVentilationLevels As Object
    ''' <summary>
    ''' Bound late in the same way; only its SideVent value is read here.
    ''' </summary>
    Protected m_objSysStaticPressure As Object

    ''' <summary>
    ''' Holds only the slots whose type is not NONE, in buffer order, so an index here is the grid
    ''' column minus one.
    ''' </summary>
    Protected m_structVentAndCurtain As New List(Of VentAndCurtain)
    ''' <summary>
    ''' Runs parallel to m_structVentAndCurtain: entry k is the header for grid column k+1.
    ''' </summary>
    Protected m_strListColumnHeader As New List(Of String)

#Region "Initializations"
    Public Sub New()

        ' Each record is 32 bytes: one type byte, one relays byte and 30 level positions.
        Me.m_intTableCommandID = 55S

        Me._ShowColumnsHeader = True
        Me.enable_send_to = True
        Me.m_intRecordSize = 32
        Me.m_boolShowVentPanel = True
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Objects are matched by run-time type name, so a related object under any other name is
        ' ignored.
        For i = 0 To Me._RelatedObjects.Count - 1
            Select Case Me._RelatedObjects(i).GetType.Name
                Case "Sys_VentilationLevels"
                    Me.m_objSysVentilationLevels = Me._RelatedObjects(i)
                Case "Sys_StaticPressure"
                    Me.m_objSysStaticPressure = Me._RelatedObjects(i)
            End Select

        Next

        m_structVentPanelProperties.TunnelHelperString = Me.Language.Item("PP_TunnelLevel")

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' Direction value 1 means receive; every other value is handled as transmit.
        If data_direction = 1 Then
            'for reading
            CopyDataForReceive(data_direction)

        Else
            'For transmitting
            CopyDataForTransmit(data_direction)

        End If

    End Sub

    Private Sub CopyDataForReceive(ByVal data_direction As DalnoMex.DataDirection)
        Dim start_pos As Integer = 1
        Dim i, j, ind_exist_dev As Integer


        Dim relays_bit As Byte = 0

        Try
            ' Both lists are cleared together so header k still belongs to device k after a new
            ' read.
            Me.m_structVentAndCurtain.Clear()
            Me.m_strListColumnHeader.Clear()

            For i = 0 To 7

                Dim d As New VentAndCurtain
                d = New VentAndCurtain(30)

                ' The slot's offset is kept so CopyDataForTransmit can write this device back to
                ' the same place.
                d.VentTypePositionInBuffer = start_pos

                ut.ElementConverterA(conv_buf, d.VentType, data_direction, start_pos)

                ' Only present devices get a header and a list entry, so empty slots leave no gap
                ' in the list.
                If d.VentType <> Relays.NONE Then

                    ' Read the relays byte of the slot. The value is kept with the device.
                    ut.ElementConverterA(conv_buf, relays_bit, data_direction, start_pos)
                    d.VentRelays = relays_bit

                    'Add Column header
                    m_strListColumnHeader.Add(Me.GetGridColumnHeaderString(d.VentType))

                    ' One byte per level, 30 in all, filling VentPosition(0) to VentPosition(29).
                    For j = 0 To 29
                        ut.ElementConverterA(conv_buf, d.VentPosition(j), data_direction, start_pos)
                    Next

                    'Update vent and curtain list
                    m_structVentAndCurtain.Add(d)

                    ind_exist_dev += 1

                Else
                    'advance to next position
                    start_pos += 31

                End If
            Next

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub CopyDataForTransmit(ByVal data_direction As DalnoMex.DataDirection)
        Dim start_pos As Integer = 1
        Dim i, j As Integer

        Dim relays_bit As Byte = 0
        Dim cur As New VentAndCurtain

        Try
            ' With nothing read there is nothing to write, and the buffer is left as it is.
            If Me.m_structVentAndCurtain.Count = 0 Then Exit Sub

            For i = 0 To 7

                If i < Me.m_structVentAndCurtain.Count Then cur = Me.m_structVentAndCurtain.Item(i)

                ' Writing restarts at the offset recorded on receive, not at a running position,
                ' so devices return to their own slots even though empty slots were never stored.
                start_pos = cur.VentTypePositionInBuffer

                ut.ElementConverterA(conv_buf, cur.VentType, data_direction, start_pos)

                If cur.VentType <> Relays.NONE Then

                    relays_bit = cur.VentRelays
                    ut.ElementConverterA(conv_buf, relays_bit, data_direction, start_pos)

                    For j = 0 To 29
                        ut.ElementConverterA(conv_buf, cur.VentPosition(j), data_direction, start_pos)
                    Next

                Else
                    start_pos += 31

                End If

            Next

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Update Grid"

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' For any other table version the function returns its default value, False.
        If MyBase.Table_Version = 4 Then Return Me.DisplayDataGridVer4(dg_display)
    End Function

    Private Function DisplayDataGridVer4(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        'Display data on the grid
        Dim i As Integer

        Try
            ' Only hides the grid; this method never sets it visible again.
            dg_display.TheDataGrid.Visible = False

            'All the colums are digital
            For i = 0 To Me.m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnFormat(i) = "{0:0}"
            Next

            'Level column
            With dg_display.TheDataGrid.Columns(0)
                .ReadOnly = True
                .HeaderText = Me.Language.Item("PP_Level")
                .Frozen = True
                .DividerWidth = 2
            End With

            ' Needs at least m_intTableTotalColumns-1 headers; otherwise the index fails and the
            ' Catch returns False.
            For i = 1 To Me.m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(i).HeaderText = Me.m_strListColumnHeader(i - 1)
            Next

            If Me.m_objSysVentilationLevels.FirstTunnelLevel() > 0 Then
                m_structVentPanelProperties.ShowTunnelHelper = True
                For i = 0 To Me.m_intTableTotalRows - 1
                    ' FirstTunnelLevel is 1-based and rows are 0-based, e.g. a first tunnel level
                    ' of 25 colours rows 24 to 29, which are levels 25 to 30.
                    If i >= Me.m_objSysVentilationLevels.FirstTunnelLevel - 1 Then
                        dg_display.TheDataGrid.Rows(i).HeaderCell.Style.BackColor = Color.LightSalmon
                    End If
                Next
            End If

            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        'Checked
        Me.m_intTableTotalRows = 30
        ' Starts at one for the level column; each present device below adds one.
        Me.m_intTableTotalColumns = 1

        Dim allDevices As New List(Of Relays)
        Dim inletCounter As Byte = 0
        Dim breakAfterInlet As Boolean = False

        'Devices with the same HR columns
        If Me.m_enumMinimumVentilation = DalnoMex.YES_NO.YES_ Then
            ' Listed only when minimum ventilation is enabled; natural and tunnel ventilation add
            ' their own devices below.
            allDevices.AddRange({Relays.INLET_OP, Relays.INLET_OP_2, Relays.ATTIC_OP})
        End If
        If Me.m_enumNaturalVentilation = DalnoMex.YES_NO.YES_ Then
            allDevices.AddRange({Relays.CURT1_Op, Relays.CURT2_Op, Relays.CURT3_Op, Relays.CURT4_OP})
        End If

        If Me.m_enumTunnelVentilation = DalnoMex.YES_NO.YES_ Then allDevices.AddRange({Relays.TUNNEL_OP})

        'Side vent
        If Me.m_objSysStaticPressure.SideVent = DalnoMex.SIDE_VENT.YES_ And allDevices.Contains(Relays.TUNNEL_OP) = False Then allDevices.AddRange({Relays.TUNNEL_OP})

        'Now
        For Each devi As Relays In allDevices
            breakAfterInlet = False

            If ut.RelayExist(Me._RelaysLayout, devi) Then

                'Inlet and inlet2 only one column
                If devi = Relays.INLET_OP Or devi = Relays.INLET_OP_2 Then
                    inletCounter += 1
                    'First Inlet
                    If inletCounter = 1 Then breakAfterInlet = True
                Else
                    breakAfterInlet = True

                End If

                If breakAfterInlet Then Me.m_intTableTotalColumns += 1
            End If
        Next

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If MyBase.Table_Version = 4 Then Me.UpdateDataGridVer4(dg_table)
    End Sub

    Private Sub UpdateDataGridVer4(ByRef dg_table As DalnoMex.datagridTable)
        'This sub update the Data Table (dg_table) which is connected to the grid
        'with info from the vent and curtain list (which was update by copyData)

        Dim level_index As Integer
        Dim i As Integer = 1
        Dim d As New VentAndCurtain

        Try
            ' A grid with only the level column has no device data to fill.
            If Me.m_intTableTotalColumns = 1 Then Exit Sub

            For i = 1 To (Me.m_intTableTotalColumns - 1)

                ' Needs the device list to hold at least one entry per device column, or the
                ' ArgumentOutOfRange error is rethrown.
                d = Me.m_structVentAndCurtain.Item(i - 1)

                For level_index = 0 To Me.m_intTableTotalRows - 1

                    ' The level number is written only into empty cells, as level_index+1, giving
                    ' levels 1 to 30.
                    If dg_table(level_index, 0) Is DBNull.Value Then dg_table(level_index, 0) = level_index + 1

                    dg_table(level_index, i) = d.VentPosition(level_index)

                Next

            Next

            ' Lets the base refresh help_array, which ValueValidationVer4 uses to restore a
            ' rejected cell.
            MyBase.UpdateHelpArray(dg_table)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        'To update the structure from Grid values
        Dim i, col As Integer
        Dim d As New VentAndCurtain

        Try
            'skip the first item (level)
            For col = 1 To (Me.m_intTableTotalColumns - 1)
                'take if from the collection so if a section is empty it will get the default values
                d = Me.m_structVentAndCurtain.Item(col - 1)

                ' Removing and then inserting at the same index puts the edited copy back without
                ' changing the order that grid columns rely on.
                Me.m_structVentAndCurtain.RemoveAt(col - 1)

                For i = 0 To 29
                    d.VentPosition(i) = dg_table(i, col)
                Next

                'And add it to the collection
                Me.m_structVentAndCurtain.Insert(col - 1, d)

            Next


        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        If MyBase.Table_Version = 4 Then Me.ValueValidationVer4(row_num, col_num, dg_table)
    End Sub

    Private Sub ValueValidationVer4(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim min As Object = 0
        Dim max As Object = 100
        Dim f As Object = dg_table(row_num, col_num)

        Try

            'Blank?
            If f.ToString = "" Then
                ' An empty cell gets back its last accepted value instead of being left blank.
                dg_table(row_num, col_num) = help_array(row_num, col_num)

                Exit Sub
            End If

            If Utilities.CheckMinus(f) = False Or IsNumeric(f) = False Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

            ' Accepted values lie between 0 and 100, e.g. 120 shows the message with those limits
            ' and is reverted.
            If Utilities.CheckMinMaxValue(f, min, max) = False Then
                ut.ShowMinMaxMsg(Me.Language.Item("PB_Message5"), min, max)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If


            'Update help array
            help_array(row_num, col_num) = dg_table(row_num, col_num)

        Catch ex As Exception
            Throw
        End Try


    End Sub

    'Relay Code
    Protected Overridable Function GetGridColumnHeaderString(device As Integer) As String
        ' Both inlet codes get the same header, to match the single shared inlet column; any code
        ' not listed returns Nothing.
        Select Case device
            Case Relays.CURT1_Op
                Return Me.Language.Item("PP_Curtain") & " 1 " & " (%)"
            Case Relays.CURT2_Op
                Return Me.Language.Item("PP_Curtain") & " 2 " & " (%)"
            Case Relays.CURT3_Op
                Return Me.Language.Item("PP_Curtain") & " 3 " & " (%)"
            Case Relays.CURT4_OP
                Return Me.Language.Item("PP_Curtain") & " 4 " & " (%)"
            Case Relays.TUNNEL_OP
                Return Me.Language.Item("RelayCode_TUNNEL") & " (%)"
            Case Relays.ATTIC_OP
                Return Me.Language.Item("Temp_Def_ATTIC") & " (%)"
            Case Relays.INLET_OP, Relays.INLET_OP_2
                Return Me.Language.Item("PP_Curtain_setup_S5") & " (%)"
        End Select

    End Function

#End Region


    Public Structure VentAndCurtain
        ''' <summary>
        ''' Offset of this device's type byte in conv_buf, set on receive and reused on transmit.
        ''' </summary>
        Dim VentTypePositionInBuffer As Integer
        Dim VentType As Byte
        Dim VentRelays As Byte
        Dim VentPosition() As Byte

        Public Sub New(ByVal arraySize As Short)

            ' Size 30 gives indices 0 to 29, one per level row; the default structure constructor
            ' leaves VentPosition as Nothing.
            ReDim VentPosition(arraySize - 1)

        End Sub

    End Structure

End Class
