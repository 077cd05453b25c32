' Builds a hardware checklist from the card presence bytes in a PCI record's LBus and IBus.
' CopyData moves those bytes through conv_buf with ElementConverterA. CopyData and InitializeTable
' then rebuild three derived lists from the bytes, in this order: card status, slot position, and
' relay card info grouped by type. SetRowsAndColsNum, PrepareGridForDisplay and
' ConvertDataFromStructureToDataTable read these lists to lay out and fill a three-column grid:
' row labels, existence, and relay card counts with switch totals.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class PCI_Info
    Inherits cPlatinumTable

    ''' <summary>
    ''' PrepareGridForDisplay loops 0 To ARRAY_SIZE, so six rows (0 to 5) get checkbox cells.
    ''' </summary>
    Private ARRAY_SIZE As Short = 5
    
    Sub New(ByVal pci As PCI)
        _PCI = pci
        MyBase.m_intTableCommandID = 20
    End Sub
    ''' <summary>
    ''' Without a supplied PCI, the record is set up for table version SVL_103 before any data is
    ''' copied.
    ''' </summary>
    Sub New()
        MyBase.m_intTableCommandID = 20
        _PCI.init(TableVersion.SVL_103)
    End Sub
   
    ''' <summary>
    ''' Each analog input entry counts on its own when nonzero, so the result is 0, 1 or 2; RAIC11 =
    ''' {0, 3} gives 1.
    ''' </summary>
    Public ReadOnly Property NumberOfAnalogInputCards() As Byte
        Get
            NumberOfAnalogInputCards = 0

            If _PCI.LBus.RAIC11(0) <> 0 Then NumberOfAnalogInputCards += 1
            If _PCI.LBus.RAIC11(1) <> 0 Then NumberOfAnalogInputCards += 1

        End Get
    End Property
    ''' <summary>
    ''' Indexes _CardsSlotPosition by the card's numeric value, in the order built by
    ''' UpdateCardsSlotPostion; an empty or short list raises an index error instead of returning
    ''' Card_Not_Exist.
    ''' </summary>
    Default Public ReadOnly Property CardSlutPosition(ByVal card As CARDS_NAMES) As CARD_POSITION_IN_SLOT
        Get
            Return _CardsSlotPosition.Item(card)
        End Get
    End Property
    ''' <summary>
    ''' _cardsStatus holds eight entries once built, the eighth being the extension card, which has
    ''' no slot position entry.
    ''' </summary>
    Public ReadOnly Property CardExist(ByVal Card As CARDS_NAMES) As CARD_STATUS
        Get
            If _cardsStatus Is Nothing Then Return CARD_STATUS.NOT_EXIST
            If _cardsStatus.Count = 0 Then Return CARD_STATUS.NOT_EXIST
            Return _cardsStatus.Item(Card)
        End Get
    End Property
    ''' <summary>
    ''' Returns the live list, not a copy, so its contents change on the next CopyData or
    ''' InitializeTable.
    ''' </summary>
    Public ReadOnly Property GetCardsStatusList() As List(Of Object)
        Get
            Return _cardsStatus
        End Get
    End Property
    Public ReadOnly Property GetRelayCardsInfoList() As List(Of Object)
        Get
            Return _relayCardsInfo
        End Get
    End Property

    ''' <summary>
    ''' Gives the first relay entry whose type is EMERGENCY_CARD, or Nothing when no relay byte
    ''' carried that type.
    ''' </summary>
    Public ReadOnly Property EmergencyCardData() As Object
        Get
            Dim oRelay_card_info As Relay_Card_Info
            For Each o As Object In _relayCardsInfo
                oRelay_card_info = o
                If oRelay_card_info.type = SWITCHED_CARD_TYPE.EMERGENCY_CARD Then
                    Return oRelay_card_info
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' Base initialization runs first, so the derived lists are rebuilt from whatever PCI state
        ' it leaves.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        UpdateCardsStatus()
        UpdateCardsSlotPostion()
        ParseRelayCardsInfoFromBuffer()

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim len As Integer
        Dim i As Integer
        Dim temp As Object

        ' len starts at 1 and is handed to every conversion in turn, so the sequence of calls
        ' below has to match the layout of conv_buf; in the buffer, analog output comes before
        ' digital input.
        len = 1
        ElementConverterA(conv_buf, _PCI.LBus.RAIC11(0), data_direction, len)
        ElementConverterA(conv_buf, _PCI.LBus.RAIC11(1), data_direction, len)

        ElementConverterA(conv_buf, _PCI.LBus.RAOC8, data_direction, len)
        ElementConverterA(conv_buf, _PCI.LBus.RDIC8, data_direction, len)

        ElementConverterA(conv_buf, _PCI.LBus.RLCC4, data_direction, len)
        ElementConverterA(conv_buf, _PCI.LBus.RALC2, data_direction, len)
        ElementConverterA(conv_buf, _PCI.LBus.RPS, data_direction, len)
        ElementConverterA(conv_buf, _PCI.LBus.BUS, data_direction, len)

        ' Each of the 16 relay card bytes goes through the Object temp and is assigned back, so
        ' whatever the conversion writes into temp reaches the array.
        For i = 0 To 15
            temp = _PCI.IBus.Relays_Cards(i)
            ElementConverterA(conv_buf, temp, data_direction, len)
            _PCI.IBus.Relays_Cards(i) = temp
        Next

        temp = _PCI.IBus.Extension_Card
        ElementConverterA(conv_buf, temp, data_direction, len)
        _PCI.IBus.Extension_Card = temp
        ' The lists are rebuilt in either direction, so display code always reads the bytes that
        ' were just copied.
        UpdateCardsStatus()
        UpdateCardsSlotPostion()
        ParseRelayCardsInfoFromBuffer()
    End Sub
   
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Integer


        ' Relies on SetRowsAndColsNum having set three columns; headers come from keys
        ' PP_HardwareChecklistTableHeader0 to 2.
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = CStr(Language("PP_HardwareChecklistTableHeader" & CStr(i)))
        Next

        dg_display.TheDataGrid.ReadOnly = True
       
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

        For i = 0 To ARRAY_SIZE
            dg_display.CellPresentation(i, 1) = New DataGridViewCheckBoxCell
        Next

        Return True

    End Function
    Public Overrides Sub SetRowsAndColsNum()
        ' Eleven label rows with one analog input card; the second analog input label adds a
        ' twelfth.
        m_intTableTotalRows = If(NumberOfAnalogInputCards = 2, 12, 11)
        m_intTableTotalColumns = 3

    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim idx As Short
        Dim i As Short
        Dim numOfSwitches, numOfCards As Integer
        Dim row As Short = 0


        ' Labels go into column 0 in a fixed order; the second analog input label appears only
        ' with two cards, which shifts every later label down one row.
        dg_table.AddData(Language("PP_AnalogInput") & " - 1", increase(idx), 0)
        If NumberOfAnalogInputCards = 2 Then
            dg_table.AddData(Language("PP_AnalogInput") & " - 2", increase(idx), 0)
        End If

        dg_table.AddData(Language("PP_DigitalInput"), increase(idx), 0)
        dg_table.AddData(Language("PP_AnalogOutput"), increase(idx), 0)
        dg_table.AddData(Language("PP_Scales"), increase(idx), 0)
        dg_table.AddData(Language("PP_StaticPressure"), increase(idx), 0)

        dg_table.AddData(Language("PP_Alarm"), increase(idx), 0)
        dg_table.AddData(Language("PP_NC_EmergencyCard"), increase(idx), 0)
        dg_table.AddData(Language("PP_NO_SwitchCard"), increase(idx), 0)
        dg_table.AddData(Language("PP_NC_SwitchCard"), increase(idx), 0)
        dg_table.AddData(Language("PP_VentBoard_CurtainCard"), increase(idx), 0)
        dg_table.AddData(Language("PP_CurrentSenseCard"), increase(idx), 0)

        ' After this loop idx is the row after the last status row, so relay card counts and
        ' switch totals continue from that row.
        For idx = 0 To 6
            ' Status indices 0 to 6 run in the order AI1, AI2, DI, AO, RLCC4, RPS, RALC2; skipping
            ' index 1 with one analog card keeps row packed, so six rows (0 to 5) are written
            ' instead of seven.
            If idx = 1 AndAlso NumberOfAnalogInputCards <> 2 Then Continue For
            ' Needs at least seven entries in _cardsStatus; a list left short by a swallowed
            ' exception in UpdateCardsStatus makes this index fail.
            Dim ss As CARD_STATUS = _cardsStatus(idx)
            dg_table.AddData(ss, row, 1)
            row += 1

        Next
        idx = row

        ' Relay rows start at row 6 with one analog input card or 7 with two, and follow
        ' _cardOrder; each row gets the card count in column 1 and the switch total in column 2.
        For i = 0 To _cardOrder.Length - 1
            numOfCards = NumberOfCardsExist(_cardOrder(i))
            numOfSwitches = NumberOfSwitches(_cardOrder(i))
            dg_table.AddData(numOfCards, idx, 1)
            dg_table.AddData(numOfSwitches, increase(idx), 2)
        Next


    End Sub

#Region "Parse Buffer Data "
    ''' <summary>
    ''' A nonzero presence byte means EXIST; the eight entries follow AI1, AI2, DI, AO, RLCC4, RPS,
    ''' RALC2, extension card.
    ''' </summary>
    Private Sub UpdateCardsStatus()

        _cardsStatus.Clear()

        ' Any exception is swallowed, leaving the list holding only the entries added before it.
        Try
            _cardsStatus.Add(IIf(_PCI.LBus.RAIC11(0) = &H0, CARD_STATUS.NOT_EXIST, CARD_STATUS.EXIST))
            _cardsStatus.Add(IIf(_PCI.LBus.RAIC11(1) = &H0, CARD_STATUS.NOT_EXIST, CARD_STATUS.EXIST))

            _cardsStatus.Add(IIf(_PCI.LBus.RDIC8 = &H0, CARD_STATUS.NOT_EXIST, CARD_STATUS.EXIST))
            _cardsStatus.Add(IIf(_PCI.LBus.RAOC8 = &H0, CARD_STATUS.NOT_EXIST, CARD_STATUS.EXIST))
            _cardsStatus.Add(IIf(_PCI.LBus.RLCC4 = &H0, CARD_STATUS.NOT_EXIST, CARD_STATUS.EXIST))
            _cardsStatus.Add(IIf(_PCI.LBus.RPS = &H0, CARD_STATUS.NOT_EXIST, CARD_STATUS.EXIST))
            _cardsStatus.Add(IIf(_PCI.LBus.RALC2 = &H0, CARD_STATUS.NOT_EXIST, CARD_STATUS.EXIST))

            _cardsStatus.Add(IIf(_PCI.IBus.Extension_Card = &H0, CARD_STATUS.NOT_EXIST, CARD_STATUS.EXIST))

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The raw byte is kept as the slot position for the analog, digital and RLCC4 cards, while RPS
    ''' and RALC2 get fixed First_Slot and Seventh_slot values when present.
    ''' </summary>
    Private Sub UpdateCardsSlotPostion()
        _CardsSlotPosition.Clear()
        Try

            _CardsSlotPosition.Add(IIf(_PCI.LBus.RAIC11(0) = &H0, CARD_POSITION_IN_SLOT.Card_Not_Exist, _PCI.LBus.RAIC11(0)))
            _CardsSlotPosition.Add(IIf(_PCI.LBus.RAIC11(1) = &H0, CARD_POSITION_IN_SLOT.Card_Not_Exist, _PCI.LBus.RAIC11(1)))

            _CardsSlotPosition.Add(IIf(_PCI.LBus.RDIC8 = &H0, CARD_POSITION_IN_SLOT.Card_Not_Exist, _PCI.LBus.RDIC8))
            _CardsSlotPosition.Add(IIf(_PCI.LBus.RAOC8 = &H0, CARD_POSITION_IN_SLOT.Card_Not_Exist, _PCI.LBus.RAOC8))
            _CardsSlotPosition.Add(IIf(_PCI.LBus.RLCC4 = &H0, CARD_POSITION_IN_SLOT.Card_Not_Exist, _PCI.LBus.RLCC4))
            _CardsSlotPosition.Add(IIf(_PCI.LBus.RPS = &H0, CARD_POSITION_IN_SLOT.Card_Not_Exist, CARD_POSITION_IN_SLOT.First_Slot))
            _CardsSlotPosition.Add(IIf(_PCI.LBus.RALC2 = &H0, CARD_POSITION_IN_SLOT.Card_Not_Exist, CARD_POSITION_IN_SLOT.Seventh_slot))
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ParseRelayCardsInfoFromBuffer()
        Dim i As Short
        _relayCardsInfo.Clear()
        Dim card_data As Byte
        Try
            ' Relay locations are 1-based, so byte i is recorded as location i + 1.
            For i = 0 To _PCI.IBus.Relays_Cards.Length - 1
                card_data = _PCI.IBus.Relays_Cards(i)
                UpdateRelayCardsInfo(card_data, i + 1)
            Next

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Keeps one entry per card type in _relayCardsInfo, each with parallel arrays of location,
    ''' status and connected flag that grow together. Example: &amp;H81 at location 1 and &amp;H01
    ''' at location 3 give one type-1 entry with count 2, locations {1, 3} and connected {True,
    ''' False}.
    ''' </summary>
    Private Sub UpdateRelayCardsInfo(ByVal card_data As Byte, ByVal index As Byte)
        Dim oRelayCardInfo As Relay_Card_Info
        Dim i As Short
        Dim found As Boolean
        found = False
        With oRelayCardInfo
            ' The type is the low three bits of the byte, giving 0 to 7.
            .type = CType(card_data And &H7, SWITCHED_CARD_TYPE)
            For i = 0 To _relayCardsInfo.Count - 1

                If CType(_relayCardsInfo.Item(i), Relay_Card_Info).type = .type Then

                    ' Bytes whose low three bits are zero are never merged into an existing entry.
                    If (card_data And &H7) <> 0 Then
                        oRelayCardInfo = _relayCardsInfo.Item(i)


                        ReDim Preserve oRelayCardInfo.card_location(oRelayCardInfo.count)
                        oRelayCardInfo.card_location(oRelayCardInfo.count) = index

                        ReDim Preserve oRelayCardInfo.status(oRelayCardInfo.count)
                        oRelayCardInfo.status(oRelayCardInfo.count) = CARD_STATUS.EXIST

                        ReDim Preserve oRelayCardInfo.relay_card_conected(oRelayCardInfo.count)
                        ' Bit 7 marks the card as connected: &H81 And &H80 is &H80, and dividing
                        ' by &H80 gives 1.
                        oRelayCardInfo.relay_card_conected(oRelayCardInfo.count) = IIf((card_data And &H80) / &H80 = 1, True, False)

                        oRelayCardInfo.count += 1

                        ' The updated record is written back with RemoveAt and then Insert at the
                        ' same index, keeping its position in the list.
                        _relayCardsInfo.RemoveAt(i)
                        _relayCardsInfo.Insert(i, oRelayCardInfo)
                        found = True
                    End If

                End If

            Next
            If found = False And .type <> SWITCHED_CARD_TYPE.NOT_USED Then


                .count = 1
                ReDim Preserve oRelayCardInfo.card_location(0)
                oRelayCardInfo.card_location(0) = index

                ReDim Preserve oRelayCardInfo.status(0)
                ' The first entry of a type records NOT_EXIST when the low three bits are zero.
                oRelayCardInfo.status(0) = IIf((card_data And &H7) <> 0, CARD_STATUS.EXIST, CARD_STATUS.NOT_EXIST)

                ReDim Preserve oRelayCardInfo.relay_card_conected(0)
                oRelayCardInfo.relay_card_conected(0) = IIf((card_data And &H80) / &H80 = 1, True, False)
                _relayCardsInfo.Add(oRelayCardInfo)

            End If
        End With
    End Sub
#End Region
#Region "Hellper Function"

    ''' <summary>
    ''' Returns the count of the first entry of the given type, which is the number of relay bytes
    ''' of that type, or 0 when none were seen.
    ''' </summary>
    Private Function NumberOfCardsExist(ByVal relay_card_type As SWITCHED_CARD_TYPE) As Integer
        Dim o As Object
        Dim i As Relay_Card_Info
        For Each o In _relayCardsInfo
            i = o
            If i.type = relay_card_type Then
                Return i.count
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Counts connected flags across entries of the type and multiplies by five; one connected card
    ''' of two yields 5.
    ''' </summary>
    Private Function NumberOfSwitches(ByVal relay_card_type As SWITCHED_CARD_TYPE) As Integer
        Dim co As Integer = 0


        For Each o As Object In _relayCardsInfo
            Dim i As Relay_Card_Info = o
            If i.type = relay_card_type Then
                ' status and relay_card_conected are grown in step, so status.Length bounds both
                ' arrays.
                For j As Integer = 0 To i.status.Length - 1
                    If i.relay_card_conected(j) Then
                        co += 1
                    End If
                Next
            End If
        Next

        Return co * 5


    End Function

#End Region
#Region " Decleration"
    Private _PCI As PCI
    ''' <summary>
    ''' Holds boxed CARD_STATUS values in the fixed card order used by CardExist and the grid.
    ''' </summary>
    Private _cardsStatus As New List(Of Object)
    Private _relayCardsInfo As New List(Of Object)
    Private _CardsSlotPosition As New List(Of Object)
    ''' <summary>
    ''' Fixes the order of the relay count rows in ConvertDataFromStructureToDataTable.
    ''' </summary>
    Private _cardOrder() As SWITCHED_CARD_TYPE = {SWITCHED_CARD_TYPE.ALARM,
                                              SWITCHED_CARD_TYPE.NC_EMERGENCY_CARD,
                                              SWITCHED_CARD_TYPE.NO_SWITCH_CARD,
                                              SWITCHED_CARD_TYPE.NC_SWITCH_CARD}
#End Region

End Class
