' Presents the controller's installed hardware as a read-only checklist table with command ID 20.
' CopyData exchanges the PCI structure's LBus card bytes, sixteen relay card bytes and extension
' card byte through conv_buf, and reads the two emergency slot bytes. It then rebuilds three
' derived lists: card presence, card slot position, and relay cards grouped by switched type.
' InitializeTable runs the same rebuild after the base setup. The display and the per-switch type
' list read only these derived lists, so the rebuild has to follow every data transfer; edits in
' the grid are never written back.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities
Imports Ralsator
Imports Ralsator.modConsts

Public Class PCI_Info
    Inherits cPlatinumTable
    ''' <summary>
    ''' Used as the inclusive upper bound of a For loop, so it covers indexes 0 through 5, six in
    ''' all.
    ''' </summary>
    Private ARRAY_SIZE As Short = 5
    Private _PCI As Ralsator.modConsts.PCI
    ''' <summary>
    ''' Holds one CARD_STATUS per card, keyed by list position. The order of the Adds in
    ''' UpdateCardsStatus therefore decides which card a CARDS_NAMES value or display row reads.
    ''' </summary>
    Private _cardsStatus As New List(Of Object)
    ''' <summary>
    ''' Holds one Relay_Card_Info per switched card type, built by UpdateRelayCardsInfo; it is
    ''' cleared and refilled on every rebuild.
    ''' </summary>
    Private _relayCardsInfo As New List(Of Object)
    Private _CardsSlotPosition As New List(Of Object)
    ''' <summary>
    ''' Fixes the order in which switched card types are written to the last rows of the display
    ''' table.
    ''' </summary>
    Private _SwitchCardOrder() As SWITCHED_CARD_TYPE = {SWITCHED_CARD_TYPE.DIGITAL_OUT, SWITCHED_CARD_TYPE.DIGITAL_IN, SWITCHED_CARD_TYPE.EMERGENCY, SWITCHED_CARD_TYPE.CURTAIN, SWITCHED_CARD_TYPE.CURRENT_SENCE}

    Public Sub New(ByVal pci As Ralsator.modConsts.PCI)
        _PCI = pci
        ' Both constructors set the same command ID, so the table is identified the same way
        ' whether the PCI data is supplied or freshly initialized.
        m_intTableCommandID = 20
    End Sub

    Public Sub New()
        m_intTableCommandID = 20
        ' With no structure supplied, _PCI is initialized for the current table version before any
        ' transfer uses it.
        _PCI.init(TableVersion.CURRENT)
    End Sub

    ''' <summary>
    ''' Counts the nonzero entries among the two RAIC11 bytes, so the result is 0, 1 or 2.
    ''' </summary>
    Public ReadOnly Property NumberOfAnalogInputCards() As Byte
        Get
            Dim i As Byte = 0
            If _PCI.LBus.RAIC11(0) <> 0 Then
                i += 1
            End If
            If _PCI.LBus.RAIC11(1) <> 0 Then
                i += 1
            End If
            Return i
        End Get
    End Property

    Default Public ReadOnly Property CardSlutPosition(ByVal card As CARDS_NAMES) As CARD_POSITION_IN_SLOT
        Get
            ' Indexes the slot list by the enum's numeric value, so the enum order must match the
            ' Add order in UpdateCardsSlotPostion.
            Return _CardsSlotPosition(card)
        End Get
    End Property


    Public ReadOnly Property CardExist(ByVal Card As CARDS_NAMES) As CARD_STATUS
        Get
            ' An empty list, for example when UpdateCardsStatus failed on its first Add, is
            ' reported as a missing card instead of indexing into it.
            If _cardsStatus Is Nothing Then
                Return CARD_STATUS.CARD_NOT_EXISTS
            ElseIf _cardsStatus.Count = 0 Then
                Return CARD_STATUS.CARD_NOT_EXISTS
            Else
                Return _cardsStatus(Card)
            End If
        End Get
    End Property


    Public ReadOnly Property GetCardsStatusList As List(Of Object)
        Get
            ' Returns the field itself, which is only cleared and refilled and never replaced, so
            ' a caller's reference reflects later rebuilds.
            Return _cardsStatus
        End Get
    End Property

    Public ReadOnly Property GetRelayCardsInfoList As List(Of Object)
        Get
            Return _relayCardsInfo
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        UpdateCardsStatus()
        UpdateCardsSlotPostion()
        ParseRelayCardsInfoFromBuffer()
        UpdateSwitchCardType()
        ' Adds 2 to the data size after the base class has computed it.
        m_intTotalTableDataSize += 2
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Every transfer below receives len, and the order of the calls fixes the order in which
        ' fields are exchanged with conv_buf.
        Dim len As Integer = 1
        ElementConverterA(conv_buf, _PCI.LBus.RAIC11(0), data_direction, len)
        ElementConverterA(conv_buf, _PCI.LBus.RAIC11(1), data_direction, len)
        ElementConverterA(conv_buf, _PCI.LBus.RAOC8, data_direction, len)
        ElementConverterA(conv_buf, _PCI.LBus.RDIC8, data_direction, len)
        ElementConverterA(conv_buf, _PCI.LBus.RLCC4, data_direction, len)
        ElementConverterA(conv_buf, _PCI.LBus.RALC2, data_direction, len)
        ElementConverterA(conv_buf, _PCI.LBus.RPS, data_direction, len)
        ElementConverterA(conv_buf, _PCI.LBus.BUS, data_direction, len)

        For i = 0 To 15
            ElementConverterA(conv_buf, _PCI.IBus.Relays_Cards(i), data_direction, len)
        Next

        ElementConverterA(conv_buf, _PCI.IBus.Extension_Card, data_direction, len)

        ' The two emergency bytes are always read buffer-to-variable, whatever data_direction is,
        ' so this method never writes them into the buffer.
        ElementConverterA(conv_buf, _PCI.IBus.Emergency_1, DataDirection.BUFFER_TO_VARIABLE, len)
        ElementConverterA(conv_buf, _PCI.IBus.Emergency_2, DataDirection.BUFFER_TO_VARIABLE, len)

        ' A zero emergency byte means no card, so the list ends up with 0, 1 or 2 slot numbers.
        m_intArrayEmergencyCardSlotLocation.Clear()

        If _PCI.IBus.Emergency_1 <> 0 Then
            m_intArrayEmergencyCardSlotLocation.Add(_PCI.IBus.Emergency_1)
        End If

        If _PCI.IBus.Emergency_2 <> 0 Then
            m_intArrayEmergencyCardSlotLocation.Add(_PCI.IBus.Emergency_2)
        End If

        ' UpdateSwitchCardType reads _relayCardsInfo, so it must run after
        ' ParseRelayCardsInfoFromBuffer, as it does here and in InitializeTable.
        UpdateCardsStatus()
        UpdateCardsSlotPostion()
        ParseRelayCardsInfoFromBuffer()
        UpdateSwitchCardType()
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        For i = 0 To m_intTableTotalColumns - 1
            ' Header text comes from language keys suffixed with the column index,
            ' PP_HardwareChecklistTableHeader0 through 2 for the three columns.
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_HardwareChecklistTableHeader" & i)
        Next

        dg_display.TheDataGrid.ReadOnly = True

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

        ' Gives cells (i, 1) for i from 0 through 5 a checkbox presentation.
        For i = 0 To ARRAY_SIZE
            dg_display.CellPresentation(i, 1) = New DataGridViewCheckBoxCell
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Twelve rows match the twelve labels written in column 0, and three columns match the
        ' header keys.
        m_intTableTotalRows = 12
        m_intTableTotalColumns = 3
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim i As Short
        Dim row As Short
        Dim num_of_cards As Integer
        Dim num_of_switches As Integer

        dg_table.AddData(Language("PP_AnalogInput") & " - 1", 0, 0)
        dg_table.AddData(Language("PP_AnalogInput") & " - 2", 1, 0)
        dg_table.AddData(Language("PP_DigitalInput"), 2, 0)
        dg_table.AddData(Language("PP_AnalogOutput"), 3, 0)
        dg_table.AddData(Language("PP_Scales"), 4, 0)
        dg_table.AddData(Language("PP_StaticPressure"), 5, 0)
        dg_table.AddData(Language("PP_Alarm"), 6, 0)
        dg_table.AddData(Language("PP_NC_EmergencyCard"), 7, 0)
        dg_table.AddData(Language("PP_NO_SwitchCard"), 8, 0)
        dg_table.AddData(Language("PP_NC_SwitchCard"), 9, 0)
        dg_table.AddData(Language("PP_VentBoard_CurtainCard"), 10, 0)
        dg_table.AddData(Language("PP_CurrentSenseCard"), 11, 0)

        ' Rows 0 to 6 follow the _cardsStatus order: two analog input cards, digital input, analog
        ' output, RLCC4, RPS, RALC2. Extension card entry 7 is not displayed.
        For row = 0 To 6
            Dim status As CARD_STATUS = _cardsStatus(row)
            If status = CARD_STATUS.CARD_EXISTS Then
                dg_table.AddData(Language("CARD_STATUS_EXIST"), row, 1)
            Else
                dg_table.AddData(Language("CARD_STATUS_NOT_EXIST"), row, 1)
            End If
        Next

        ' for switches type set the last 5 rows display cards quantity and switches quantity
        For i = 0 To _SwitchCardOrder.Length - 1
            ' After the previous For loop ends, row holds 7, so the switched-type rows start at
            ' the first row after the status rows. Column 1 gets the card count and column 2 the
            ' switch count, both of which are 0 for a type with no cards.
            num_of_cards = NumberOfCardsExist(_SwitchCardOrder(i))
            num_of_switches = NumberOfSwitches(_SwitchCardOrder(i))
            dg_table.AddData(num_of_cards, row, 1)
            dg_table.AddData(num_of_switches, increase(row), 2)
        Next

    End Sub


#Region "structure can be updated with data from DataGridView"
    ''' <summary>
    ''' Left empty because the grid is read-only, so nothing flows from the table back into _PCI.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub
#End Region


    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

    Private Sub UpdateCardsStatus()
        _cardsStatus.Clear()
        Try
            ' Any byte other than the CARD_NOT_EXISTS value counts as present. The first seven
            ' Adds must keep this order because rows and CARDS_NAMES indexes depend on it. An
            ' exception leaves the list partly filled.
            _cardsStatus.Add(IIf(_PCI.LBus.RAIC11(0) = CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_EXISTS))
            _cardsStatus.Add(IIf(_PCI.LBus.RAIC11(1) = CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_EXISTS))
            _cardsStatus.Add(IIf(_PCI.LBus.RDIC8 = CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_EXISTS))
            _cardsStatus.Add(IIf(_PCI.LBus.RAOC8 = CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_EXISTS))
            _cardsStatus.Add(IIf(_PCI.LBus.RLCC4 = CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_EXISTS))
            _cardsStatus.Add(IIf(_PCI.LBus.RPS = CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_EXISTS))
            _cardsStatus.Add(IIf(_PCI.LBus.RALC2 = CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_EXISTS))
            _cardsStatus.Add(IIf(_PCI.IBus.Extension_Card = 0, CARD_STATUS.CARD_NOT_EXISTS, CARD_STATUS.CARD_EXISTS))

        Catch ex As Exception

        End Try
    End Sub

    Private Sub UpdateCardsSlotPostion()
        _CardsSlotPosition.Clear()
        Try
            ' Most entries store the raw byte as the slot position. RPS always maps to SLOT_8 and
            ' RALC2 to SLOT_SOUND_ALARM_SWITCH when present. There is no entry for the extension
            ' card.
            _CardsSlotPosition.Add(IIf(_PCI.LBus.RAIC11(0) = CARD_POSITION_IN_SLOT.EMPTY_SLOT, CARD_POSITION_IN_SLOT.EMPTY_SLOT, _PCI.LBus.RAIC11(0)))
            _CardsSlotPosition.Add(IIf(_PCI.LBus.RAIC11(1) = CARD_POSITION_IN_SLOT.EMPTY_SLOT, CARD_POSITION_IN_SLOT.EMPTY_SLOT, _PCI.LBus.RAIC11(1)))
            _CardsSlotPosition.Add(IIf(_PCI.LBus.RDIC8 = CARD_POSITION_IN_SLOT.EMPTY_SLOT, CARD_POSITION_IN_SLOT.EMPTY_SLOT, _PCI.LBus.RDIC8))
            _CardsSlotPosition.Add(IIf(_PCI.LBus.RAOC8 = CARD_POSITION_IN_SLOT.EMPTY_SLOT, CARD_POSITION_IN_SLOT.EMPTY_SLOT, _PCI.LBus.RAOC8))
            _CardsSlotPosition.Add(IIf(_PCI.LBus.RLCC4 = CARD_POSITION_IN_SLOT.EMPTY_SLOT, CARD_POSITION_IN_SLOT.EMPTY_SLOT, _PCI.LBus.RLCC4))
            _CardsSlotPosition.Add(IIf(_PCI.LBus.RPS = CARD_POSITION_IN_SLOT.EMPTY_SLOT, CARD_POSITION_IN_SLOT.EMPTY_SLOT, CARD_POSITION_IN_SLOT.SLOT_8))
            _CardsSlotPosition.Add(IIf(_PCI.LBus.RALC2 = CARD_POSITION_IN_SLOT.EMPTY_SLOT, CARD_POSITION_IN_SLOT.EMPTY_SLOT, CARD_POSITION_IN_SLOT.SLOT_SOUND_ALARM_SWITCH))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ParseRelayCardsInfoFromBuffer()
        Dim relay_card_data As Byte
        _relayCardsInfo.Clear()

        Try

            ' Relay card positions are passed 1-based, so Relays_Cards(0) becomes location 1. This
            ' is the numbering that GetCardTypeByRelayNumber multiplies by 5.
            For i As Short = 0 To _PCI.IBus.Relays_Cards.Length - 1
                relay_card_data = _PCI.IBus.Relays_Cards(i)
                Call UpdateRelayCardsInfo(relay_card_data, i + 1)
            Next

        Catch ex As Exception

        End Try

    End Sub

    ' for display only
    Private Sub UpdateSwitchCardType()
        m_enumListRelaySwitchCardType = New List(Of SWITCHED_CARD_TYPE)
        ' Switches 1 to 80 cover sixteen relay card locations of five switches each.
        For switch As Integer = 1 To 80
            m_enumListRelaySwitchCardType.Add(GetCardTypeByRelayNumber(switch))
        Next
    End Sub

    Private Function GetCardTypeByRelayNumber(ByVal switch_number As Integer) As SWITCHED_CARD_TYPE
        Dim low As Integer
        Dim high As Integer

        ' The first type group with a location covering the switch decides the result. An absent
        ' card, or a switch outside every location, yields DEFAULT.
        For Each rci As Relay_Card_Info In _relayCardsInfo
            For index As Integer = 0 To rci.status.Length - 1

                ' Location n covers switches 5n-4 to 5n; for example, location 3 gives low 11 and
                ' high 15.
                low = rci.card_location(index) * 5 - 4
                high = rci.card_location(index) * 5

                If CheckMinMaxValue(switch_number, low, high) Then
                    If rci.status(index) = CARD_STATUS.CARD_NOT_EXISTS Then
                        Return SWITCHED_CARD_TYPE.DEFAULT
                    Else
                        Return rci.type
                    End If
                End If
            Next
        Next
        Return SWITCHED_CARD_TYPE.DEFAULT
    End Function

    ' relay info is saved internally as a list ordered by type (each type contains an array of relay cards that use this type)
    Private Sub UpdateRelayCardsInfo(ByVal card_data As Byte, ByVal index As Byte)
        Dim new_relay_card_info As New Relay_Card_Info
        Dim i As Short
        Dim added As Boolean = False

        ' The low three bits of the byte give the switched card type, and bit 7 gives the
        ' connected flag.
        new_relay_card_info.type = CType(card_data And &H7, SWITCHED_CARD_TYPE)

        For i = 0 To _relayCardsInfo.Count - 1

            'check if card with same type is already in list
            If CType(_relayCardsInfo(i), Relay_Card_Info).type = new_relay_card_info.type Then

                ' Appends this location to the existing group of the same type. The updated record
                ' is written back by removing and reinserting it at index i, so list order stays
                ' stable.
                If (card_data And &H7) <> 0 Then
                    ' add to end of list the location of the relay card
                    new_relay_card_info = CType(_relayCardsInfo(i), Relay_Card_Info)
                    ReDim Preserve new_relay_card_info.card_location(new_relay_card_info.count)
                    new_relay_card_info.card_location(new_relay_card_info.count) = index

                    ReDim Preserve new_relay_card_info.status(new_relay_card_info.count)
                    new_relay_card_info.status(new_relay_card_info.count) = CARD_STATUS.CARD_EXISTS

                    ReDim Preserve new_relay_card_info.relay_card_conected(new_relay_card_info.count)
                    ' (card_data And 128) / 128 equals 1 only when bit 7 is set; for example, &H83
                    ' gives type 3 and connected True.
                    new_relay_card_info.relay_card_conected(new_relay_card_info.count) = IIf((card_data And 128) / 128 = 1, True, False)

                    new_relay_card_info.count += 1
                    _relayCardsInfo.RemoveAt(i) ' update list with card new info
                    _relayCardsInfo.Insert(i, new_relay_card_info)
                    added = True

                End If

            End If

        Next

        ' A type not yet grouped starts a new group with count 1. DEFAULT types are never grouped,
        ' so they never appear in the list.
        If Not added And new_relay_card_info.type <> SWITCHED_CARD_TYPE.DEFAULT Then
            ' add new type to the list
            new_relay_card_info.count = 1
            ReDim Preserve new_relay_card_info.card_location(0)
            new_relay_card_info.card_location(0) = index

            ReDim Preserve new_relay_card_info.status(0)
            new_relay_card_info.status(0) = IIf((card_data And &H7) <> 0, CARD_STATUS.CARD_EXISTS, CARD_STATUS.CARD_NOT_EXISTS)

            ReDim Preserve new_relay_card_info.relay_card_conected(0)
            new_relay_card_info.relay_card_conected(0) = IIf((card_data And 128) / 128 = 1, True, False)
            _relayCardsInfo.Add(new_relay_card_info)
        End If

    End Sub

    ''' <summary>
    ''' Returns count from the first group of that type, or 0 when the type has no cards.
    ''' </summary>
    Private Function NumberOfCardsExist(ByVal relay_card_type As SWITCHED_CARD_TYPE) As Integer
        For Each rci As Relay_Card_Info In _relayCardsInfo
            If rci.type = relay_card_type Then
                Return rci.count
            End If
        Next
        Return 0
    End Function

    Private Function NumberOfSwitches(ByVal relay_card_type As SWITCHED_CARD_TYPE) As Integer
        Dim number_of_switches As Integer = 0
        For Each rci As Relay_Card_Info In _relayCardsInfo
            If rci.type = relay_card_type Then
                For i = 0 To rci.status.Length - 1
                    If rci.relay_card_conected(i) Then
                        number_of_switches += 1
                    End If
                Next
            End If
        Next

        ' Each connected card contributes five switches; for example, three cards of a type with
        ' two connected give 10.
        Return number_of_switches * 5

    End Function
End Class
