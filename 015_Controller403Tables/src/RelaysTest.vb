' Decodes a 40-byte relay table into 80 per-relay records. It combines these with relay card
' information, looked up by slot, to produce image codes, indicator values and label texts for
' Windows Forms labels. CopyData moves the raw bytes through conv_buf in the requested direction,
' then clears and rebuilds _RelaysInfo with ConvertRawDataToInfoStruct, which splits each byte
' into a low and a high nibble through GetRelayInfo. The relay properties take 1-based relay
' numbers and read _RelaysInfo, so CopyData must run first; before that the list is empty and any
' relay lookup throws ArgumentOutOfRangeException. Card-based properties resolve their slot
' through GetCardInfoByCardSlot and fall back to 0, None or an empty string when no card lists the
' slot.
Imports System.Windows.Forms
Imports Ralsator
Public Class RelaysTest
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' One entry per relay nibble, low before high for each byte, so list position p holds relay
    ''' p+1; rebuilt by every CopyData call.
    ''' </summary>
    Protected _RelaysInfo As New List(Of Relay_Info)
    ''' <summary>
    ''' Raw relay table: 40 bytes (indices 0 to 39), each packing two relays, one per nibble, for 80
    ''' relays in all.
    ''' </summary>
    Protected _RelaysData(39) As Byte

    ''' <summary>
    ''' Decoded state of one relay: type from nibble bit 3, status from its low three bits, function
    ''' from _RelaysLayout.
    ''' </summary>
    Protected Structure Relay_Info
        Dim relay_type As DalnoMex.SWITCHED_CARD_TYPE
        Dim relay_status As modConsts.SWITCH_STATUS
        Dim relay_function As modConsts.Relays
    End Structure

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 72
    End Sub

    ''' <summary>
    ''' Default property, so an instance can be indexed directly. The 1-based index becomes 0-based,
    ''' and the result is True exactly when the stored relay_type is NO, which happens when bit 3 of
    ''' that relay's nibble was set.
    ''' </summary>
    Default Public ReadOnly Property IsNormallyClosed(index As Integer) As Boolean
        Get
            Return If((_RelaysInfo(index - 1).relay_type = DalnoMex.SWITCHED_CARD_TYPE.NO), True, False)
        End Get
    End Property

    ''' <summary>
    ''' Returns the type of the card found for the slot, or None when no card lists it; CardInfo is
    ''' typed Object, so .type is resolved late at run time.
    ''' </summary>
    Public ReadOnly Property SwitchCardType(card_slot As Integer) As DalnoMex.SWITCHED_CARD_TYPE
        Get
            Dim CardInfo As Object = GetCardInfoByCardSlot(card_slot)
            Return If(CardInfo IsNot Nothing, CardInfo.type, DalnoMex.SWITCHED_CARD_TYPE.None)
        End Get
    End Property

    ''' <summary>
    ''' _RelaysLayout is filled from slot 1 for relay 1, so the 1-based index is used without
    ''' adjustment; a layout value of 0 gives an empty name instead of a language lookup.
    ''' </summary>
    Public ReadOnly Property RelayName(index As Integer) As String
        Get
            Return If(_RelaysLayout(index) = 0, "", GetRelayLanguageString(_RelaysLayout(index)))
        End Get
    End Property

    ''' <summary>
    ''' Maps a relay's status to an image code from 0 to 3, according to the type of the card in
    ''' card_slot. The card is looked up independently of index, so callers must pass the slot that
    ''' holds that relay. A missing card, a None card, an unlisted card type or an unlisted status
    ''' all give 0.
    ''' </summary>
    Public ReadOnly Property RelayImage(index As Integer, card_slot As Integer) As Integer
        Get
            Dim bytResult As Integer
            ' Switches to 0-based for _RelaysInfo; the NC_NO branch adds 1 back to recover the
            ' relay number.
            index -= 1
            Dim CardInfo As Object = GetCardInfoByCardSlot(card_slot)
            If CardInfo Is Nothing Then
                bytResult = 0
            Else

                Select Case CardInfo.type
                    Case DalnoMex.SWITCHED_CARD_TYPE.None
                        bytResult = 0

                    ' NC and UNKNOWN cards share one mapping: AUTO_OPEN gives 1, OPEN gives 2,
                    ' CLOSE or MANUAL_CLOSE_OPEN gives 3.
                    Case DalnoMex.SWITCHED_CARD_TYPE.NC
                        Select Case (_RelaysInfo(index).relay_status)
                            Case modConsts.SWITCH_STATUS.AUTO_OPEN
                                bytResult = 1

                            Case modConsts.SWITCH_STATUS.CLOSE, modConsts.SWITCH_STATUS.MANUAL_CLOSE_OPEN
                                bytResult = 3

                            Case modConsts.SWITCH_STATUS.OPEN
                                bytResult = 2

                            Case Else
                                bytResult = 0
                        End Select

                    ' Heater and NO cards map AUTO_OPEN to 2 and both OPEN and MANUAL_CLOSE_OPEN
                    ' to 1, unlike the NC mapping.
                    Case DalnoMex.SWITCHED_CARD_TYPE.Heater, DalnoMex.SWITCHED_CARD_TYPE.NO

                        Select Case (_RelaysInfo(index).relay_status)
                            Case modConsts.SWITCH_STATUS.AUTO_OPEN
                                bytResult = 2

                            Case modConsts.SWITCH_STATUS.MANUAL_CLOSE_OPEN
                                bytResult = 1

                            Case modConsts.SWITCH_STATUS.CLOSE
                                bytResult = 3

                            Case modConsts.SWITCH_STATUS.OPEN
                                bytResult = 1

                            Case Else
                                bytResult = 0
                        End Select

                    Case DalnoMex.SWITCHED_CARD_TYPE.NC_NO
                        ' The relay number's position within each group of five picks the mapping.
                        ' For example, relay 7 gives 7 Mod 5 = 2, so it shows 2 unless its status
                        ' is MANUAL_OPEN, while relay 10 gives 0 and uses the NC-style mapping.
                        Select Case (index + 1) Mod 5

                            Case 1, 3
                                Select Case (_RelaysInfo(index).relay_status)
                                    Case modConsts.SWITCH_STATUS.OPEN, modConsts.SWITCH_STATUS.AUTO_OPEN
                                        bytResult = 1

                                    Case modConsts.SWITCH_STATUS.CLOSE, modConsts.SWITCH_STATUS.MANUAL_CLOSE_OPEN
                                        bytResult = 3

                                    Case Else
                                        bytResult = 0
                                End Select

                            Case 2, 4
                                Select Case (_RelaysInfo(index).relay_status)
                                    Case modConsts.SWITCH_STATUS.MANUAL_OPEN
                                        bytResult = 0

                                    Case Else
                                        bytResult = 2
                                End Select

                            Case 0
                                Select Case (_RelaysInfo(index).relay_status)
                                    Case modConsts.SWITCH_STATUS.CLOSE, modConsts.SWITCH_STATUS.MANUAL_CLOSE_OPEN
                                        bytResult = 3

                                    Case modConsts.SWITCH_STATUS.OPEN
                                        bytResult = 2

                                    Case modConsts.SWITCH_STATUS.AUTO_OPEN
                                        bytResult = 1

                                    Case Else
                                        bytResult = 0
                                End Select
                        End Select

                    Case DalnoMex.SWITCHED_CARD_TYPE.UNKNOWN
                        Select Case (_RelaysInfo(index).relay_status)
                            Case modConsts.SWITCH_STATUS.AUTO_OPEN
                                bytResult = 1

                            Case modConsts.SWITCH_STATUS.CLOSE, modConsts.SWITCH_STATUS.MANUAL_CLOSE_OPEN
                                bytResult = 3

                            Case modConsts.SWITCH_STATUS.OPEN
                                bytResult = 2

                            Case Else
                                bytResult = 0
                        End Select

                End Select
            End If

            Return bytResult
        End Get
    End Property
    ''' <summary>
    ''' Returns 1 only for AUTO_OPEN or MANUAL_CLOSE_OPEN, with the same 1-based index and the same
    ''' need for a prior CopyData as the other relay properties.
    ''' </summary>
    Public ReadOnly Property RelayLight(index As Integer) As Byte
        Get
            Select Case (_RelaysInfo(index - 1).relay_status)
                Case modConsts.SWITCH_STATUS.AUTO_OPEN, modConsts.SWITCH_STATUS.MANUAL_CLOSE_OPEN
                    Return 1
            End Select

            Return 0
        End Get
    End Property

    ''' <summary>
    ''' True only for NC_NO cards. The inner Select covers every remainder from 0 to 4, so any
    ''' non-negative relay_num qualifies, while a negative one gives a negative Mod result in VB (-1
    ''' Mod 5 = -1) and returns False.
    ''' </summary>
    Public ReadOnly Property ShowRelayLabels(relay_num As Integer, card_slot As Integer) As Boolean
        Get
            Dim CardInfo As Object = GetCardInfoByCardSlot(card_slot)
            If CardInfo Is Nothing Then Return False

            Select Case CardInfo.type
                Case DalnoMex.SWITCHED_CARD_TYPE.NC_NO
                    Select Case relay_num Mod 5
                        Case 0, 1, 2, 3, 4
                            Return True
                    End Select
            End Select

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Text depends only on relay_num Mod 5, matching the NC_NO positions in RelayImage: relay 8
    ''' gives 3 and shows Manual, and a multiple of five gives an empty string.
    ''' </summary>
    Public ReadOnly Property RelayUpperLabel(relay_num As Integer) As String
        Get
            Select Case relay_num Mod 5
                Case 1, 3
                    Return "Manual"

                Case 2, 4
                    Return "Close"
            End Select

            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Pairs with RelayUpperLabel: positions 1 and 3 read Manual over Auto, positions 2 and 4 read
    ''' Close over Open, and position 0 has neither.
    ''' </summary>
    Public ReadOnly Property RelayLowerLabel(relay_num As Integer) As String
        Get
            Select Case relay_num Mod 5
                Case 1, 3
                    Return "Auto"
                Case 2, 4
                    Return "Open"
            End Select

            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Heater and NO cards label the top Off and the NC family On, while CardLabelMiddle gives the
    ''' opposite word. A missing card or any other type, such as None, gives an empty string.
    ''' </summary>
    Public ReadOnly Property CardLabelUpper(card_slot As Integer) As String
        Get
            Dim CardInfo As Object = GetCardInfoByCardSlot(card_slot)
            If CardInfo Is Nothing Then Return ""

            Select Case CardInfo.type
                Case DalnoMex.SWITCHED_CARD_TYPE.Heater, DalnoMex.SWITCHED_CARD_TYPE.NO
                    Return "Off"

                Case DalnoMex.SWITCHED_CARD_TYPE.NC, DalnoMex.SWITCHED_CARD_TYPE.NC_NO, DalnoMex.SWITCHED_CARD_TYPE.UNKNOWN
                    Return "On"
            End Select
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Mirror of CardLabelUpper, so for the five listed card types the two words are opposite, and
    ''' for any other type both are empty.
    ''' </summary>
    Public ReadOnly Property CardLabelMiddle(card_slot As Integer) As String
        Get
            Dim CardInfo As Object = GetCardInfoByCardSlot(card_slot)
            If CardInfo Is Nothing Then Return ""

            Select Case CardInfo.type
                Case DalnoMex.SWITCHED_CARD_TYPE.Heater, DalnoMex.SWITCHED_CARD_TYPE.NO
                    Return "On"

                Case DalnoMex.SWITCHED_CARD_TYPE.NC, DalnoMex.SWITCHED_CARD_TYPE.NC_NO, DalnoMex.SWITCHED_CARD_TYPE.UNKNOWN
                    Return "Off"
            End Select
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Every found card except a None card shows Auto, including types that the other two card
    ''' label properties do not list.
    ''' </summary>
    Public ReadOnly Property CardLabelLower(card_slot As Integer) As String
        Get
            Dim CardInfo As Object = GetCardInfoByCardSlot(card_slot)
            If CardInfo Is Nothing Then Return ""

            Select Case CardInfo.type
                Case DalnoMex.SWITCHED_CARD_TYPE.None
                    Return ""
            End Select
            Return "Auto"
        End Get
    End Property

    Public Overrides Function ReadData(Primary As Byte, offset As UShort) As Boolean
        Return MyBase.ReadData(Primary, offset)
    End Function

    Public Overrides Function ReadData(Primary As Byte, bytes_to_read As UShort, offset As UShort) As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Moves each of the 40 bytes of _RelaysData through conv_buf with ElementConverterA in the
    ''' given direction, passing a buffer position that starts at 1. It then rebuilds _RelaysInfo
    ''' from _RelaysData, whichever direction was used.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim conv_buf_indx As Int32 = 1
        Dim idx As Integer = 0

        For idx = 0 To _RelaysData.Length - 1
            DalnoMex.Utilities.ElementConverterA(conv_buf, _RelaysData(idx), data_direction, conv_buf_indx)
        Next

        ' ConvertRawDataToInfoStruct only appends, so without this Clear each call would add
        ' another 80 entries and the 1-based lookups would keep reading the first, stale set.
        _RelaysInfo.Clear()
        ConvertRawDataToInfoStruct()
    End Sub

    ''' <summary>
    ''' Returns the first card in _RelaysCardInfo whose card_location array contains the slot, or
    ''' Nothing when none does. A caller's Integer slot is narrowed to Short, which throws
    ''' OverflowException outside -32768 to 32767 before the search starts.
    ''' </summary>
    Public Function GetCardInfoByCardSlot(card_slot As Short) As Ralsator.modConsts.Relay_Card_Info
        Try
            For Each card As Ralsator.modConsts.Relay_Card_Info In _RelaysCardInfo
                Try
                    For idx2 As Short = 0 To card.card_location.Length - 1
                        If card.card_location(idx2) = card_slot Then
                            Return card
                        End If
                    Next
                Catch ex As Exception

                    ' An exception while scanning one card, such as a card_location of Nothing,
                    ' ends the whole search with Nothing rather than moving on to the next card.
                    Return Nothing
                End Try
            Next

            Return Nothing
        Catch ex As Exception
            ' Catches failures of the outer loop itself, for example when _RelaysCardInfo is
            ' Nothing.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' For each raw byte, decodes the low nibble and then the high nibble, so byte 0 yields relays
    ''' 1 and 2 and byte 39 yields relays 79 and 80; the list ends with 80 entries in relay order.
    ''' </summary>
    Protected Overridable Sub ConvertRawDataToInfoStruct()
        Dim idx As Integer = 1

        For idx1 As Integer = 0 To _RelaysData.Length - 1
            ' idx starts at this byte's first relay's layout slot: byte k holds relays 2k+1, 2k+2.
            idx = idx1 * 2 + 1
            For Each part As String In New String() {"Low", "High"}
                Dim relay_info As New Relay_Info
                GetRelayInfo(_RelaysData(idx1), part, relay_info)

                ' If the layout lookup throws, the failure is ignored and the entry is still added
                ' with the default relay_function.
                Try
                    relay_info.relay_function = _RelaysLayout(DalnoMex.Utilities.increase(idx))
                Catch ex As Exception

                End Try

                _RelaysInfo.Add(relay_info)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Fills relay_info in place (ByRef) from one nibble: the low three bits give the status, and
    ''' bit 3 chooses NO over NC. For &amp;H9B, the Low part &amp;HB (1011) gives status 3 and NO,
    ''' and the High part &amp;H9 (1001) gives status 1 and NO. Any from_part other than "Low" reads
    ''' the high nibble.
    ''' </summary>
    Protected Sub GetRelayInfo(input_data As Byte, from_part As String, ByRef relay_info As Relay_Info)
        Dim nibble As Byte

        If from_part = "Low" Then
            nibble = GetLowPartOfByte(input_data)
        Else
            nibble = GetHighPartOfByte(input_data)
        End If


        ' Masking with 7 keeps bits 0 to 2, so the stored status always lies between 0 and 7.
        relay_info.relay_status = nibble And 7
        ' (nibble And 8) / 8 is 0 or 1. / is floating division, and the result is converted back
        ' to Byte.
        Dim res As Byte = (nibble And 8) / 8
        ' Starts as NC so that a clear bit 3 needs no branch.
        relay_info.relay_type = DalnoMex.SWITCHED_CARD_TYPE.NC

        If (res = 1) Then
            relay_info.relay_type = DalnoMex.SWITCHED_CARD_TYPE.NO
        End If


    End Sub

    ''' <summary>
    ''' For example, &amp;H9B And &amp;HF gives &amp;HB.
    ''' </summary>
    Private Function GetLowPartOfByte(input_data As Byte) As Byte
        Dim out_byte As Byte
        out_byte = input_data And &HF
        Return out_byte
    End Function

    ''' <summary>
    ''' For example, &amp;H9B And &amp;HF0 gives &amp;H90, and shifting right by 4 gives &amp;H9.
    ''' </summary>
    Private Function GetHighPartOfByte(input_byte As Byte) As Byte
        Dim out_byte As Byte
        out_byte = ((input_byte And &HF0) >> 4)
        Return out_byte
    End Function
    ''' <summary>
    ''' Both labels share ShowRelayLabels for visibility, and their texts are set even when hidden;
    ''' card_num is passed on as the card slot.
    ''' </summary>
    Public Sub SetRelayLabels(relay_num As Integer, card_num As Integer, ByRef Lowerlbl As Label, ByRef Upperlbl As Label)
        Upperlbl.Visible = ShowRelayLabels(relay_num, card_num)
        Lowerlbl.Visible = ShowRelayLabels(relay_num, card_num)

        Upperlbl.Text = RelayUpperLabel(relay_num)
        Lowerlbl.Text = RelayLowerLabel(relay_num)
    End Sub

    ''' <summary>
    ''' Returns the three card label texts through the ByRef strings; all three are empty when no
    ''' card lists the slot.
    ''' </summary>
    Public Sub SetCardLabels(card_num As Integer, ByRef Upperlbl As String, ByRef MiddleLabel As String, ByRef Lowerlbl As String)
        Upperlbl = CardLabelUpper(card_num)
        MiddleLabel = CardLabelMiddle(card_num)
        Lowerlbl = CardLabelLower(card_num)
    End Sub


End Class
