' Holds the controller's card map, one CardAttribute per installed card with its kind, slot, enum
' number, box, subtype, first absolute channel and channel count, and answers lookups over it. The
' constructor loads the saved map through the base configuration class. When the signature is
' unchanged, it adopts the map and calls ParseConfigData to build per-kind card counts and
' per-card channel counts. UpdateConfiguration replaces the map, rebuilds those counts and saves.
' Many lookups first check the per-kind count dictionary and return a default when the kind is
' absent. Several write their result into the shared field m_objCardAttribute, so that field is
' only meaningful right after the property that set it.
Imports DalnoMex


Friend Class clsCardsHardwareConfiguration
    Inherits clsConfiguration


    ''' <summary>
    ''' The card list that every lookup queries; it starts empty and is replaced only in the
    ''' constructor (when the signature is unchanged) and in UpdateConfiguration.
    ''' </summary>
    Private m_ObjCardsMap As New CardsConfigData
    ''' <summary>
    ''' Card count per installed kind, filled by ParseConfigData; a kind missing here is treated as
    ''' not installed by most lookups.
    ''' </summary>
    Private m_listIntNofCardsForType As New Dictionary(Of CARD_KIND, Short)
    ''' <summary>
    ''' Channel count per card for each kind, taken from the first card of that kind in the map.
    ''' </summary>
    Private m_listIntNofChannelsInOneCard As New Dictionary(Of CARD_KIND, Short)
    Private m_listIntNofChannelsInOneSubCard As New Dictionary(Of CARD_KIND, Short)
    ''' <summary>
    ''' Scratch result shared by GetCardByAttribute and several properties; each call overwrites it.
    ''' </summary>
    Private m_objCardAttribute As CardAttribute
    Private m_listEnumInstalledCard As List(Of CARD_KIND)


    ''' <summary>
    ''' Builds the file name as prefix, signature and suffix, for example CardsMap_ followed by the
    ''' signature, before Load so the base class reads the right file.
    ''' </summary>
    Public Sub New(ConfigFolder As String, FarmName As String, HouseInfo As ControllerInfo, Signature As String)
        MyBase.New(ConfigFolder, FarmName, HouseInfo, Signature)


        m_strConfigFileNamePrefix = "CardsMap_"
        m_strConfigFileName = m_strConfigFileNamePrefix & Signature & CONFIG_FILE_NAME_SUFFIX

        '----------------------------------------------------------------------------------
        '   m_pstCardsMap should be initialized in that stage
        ' this is the easy way that all other classes can fill their own consts
        '------------------------------------------------------------------------------------
        m_objConfig = New CardsConfigData


        Load()

        ' init last config Unless the Farm Data file doesn't exist.
        If Not SignatureChanged Then
            ' When the signature changed, this step is skipped, so the map stays empty and every
            ' kind-gated lookup returns its default until UpdateConfiguration is called.
            m_ObjCardsMap = m_objConfig
            ParseConfigData()
        End If
    End Sub


    ''' <summary>
    ''' Finds the card of this kind whose channel range contains the absolute channel, for example
    ''' channel 12 on a card with first channel 9 and 8 channels (range 9 to 16); returns Nothing
    ''' when the kind is not installed.
    ''' </summary>
    Default Friend ReadOnly Property GetCardAttributeByAbsChannel(CardType As CARD_KIND, AbsChannelNumber As Integer) As CardAttribute
        Get
            If m_listIntNofCardsForType.ContainsKey(CardType) = False Then
                Return Nothing
            End If


            GetCardByAttribute(CardType, AbsChannelNumber, Attribs.Channels)
            Return m_objCardAttribute
        End Get
    End Property


    ''' <summary>
    ''' Looks the card up by its enum number within the kind, through the shared GetCardByAttribute
    ''' result.
    ''' </summary>
    Friend ReadOnly Property GetCardAttributeByCardEnumNumber(CardType As CARD_KIND, CardEnumNumer As Integer) As CardAttribute
        Get
            If m_listIntNofCardsForType.ContainsKey(CardType) = False Then
                Return Nothing
            End If


            GetCardByAttribute(CardType, CardEnumNumer, Attribs.CardEnumNumber)
            Return m_objCardAttribute
        End Get
    End Property


    ''' <summary>
    ''' Looks the card up by its stored slot number within the kind, through the shared
    ''' GetCardByAttribute result.
    ''' </summary>
    Friend ReadOnly Property GetCardAttributeByCardSlotNumber(CardType As CARD_KIND, CardSlotNumer As Integer) As CardAttribute
        Get
            If m_listIntNofCardsForType.ContainsKey(CardType) = False Then
                Return Nothing
            End If


            GetCardByAttribute(CardType, CardSlotNumer, Attribs.CardSlot)
            Return m_objCardAttribute
        End Get
    End Property


    ''' <summary>
    ''' The second argument is compared with the card's subtype converted to Integer, not with a
    ''' slot.
    ''' </summary>
    Friend ReadOnly Property GetCardAttributeByCardSubType(CardType As CARD_KIND, CardSlotNumer As Integer) As CardAttribute
        Get
            If m_listIntNofCardsForType.ContainsKey(CardType) = False Then
                Return Nothing
            End If


            GetCardByAttribute(CardType, CardSlotNumer, Attribs.CardSubType)
            Return m_objCardAttribute
        End Get
    End Property


    ''' <summary>
    ''' Uses the first card of the kind in map order, not the lowest channel; FirstAbsChannel gives
    ''' the minimum.
    ''' </summary>
    Friend ReadOnly Property CardFirstAbsChannel(CardType As CARD_KIND) As Short
        Get
            If m_listIntNofCardsForType.ContainsKey(CardType) = False Then
                Return 0
            End If

            m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                  Where x.CardKind = CardType).FirstOrDefault

            ' This check guards against the default element that FirstOrDefault yields when
            ' nothing matches.
            If m_objCardAttribute.CardKind = CardType Then
                Return m_objCardAttribute.CardFirstAbsChannel
            End If

            Return 0
        End Get
    End Property


    ''' <summary>
    ''' Highest stored slot number among cards of this kind; it is 0 when the kind is not installed.
    ''' </summary>
    Friend ReadOnly Property LastConnectedSlot(CardType As CARD_KIND) As Short
        Get
            If m_listIntNofCardsForType.ContainsKey(CardType) = False Then
                Return 0
            End If


            Return (From x In m_ObjCardsMap.CardsMap
                    Where x.CardKind = CardType).Max(Function(y) y.CardSlotNumber)
        End Get
    End Property


    ''' <summary>
    ''' Enum number of the first card of this kind in map order, or 0.
    ''' </summary>
    Friend ReadOnly Property CardEnumNumber(CardType As CARD_KIND) As Short
        Get
            If m_listIntNofCardsForType.ContainsKey(CardType) = False Then
                Return 0
            End If


            m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                  Where x.CardKind = CardType).FirstOrDefault

            If m_objCardAttribute.CardKind = CardType Then
                Return m_objCardAttribute.CardEnumNum
            End If

            Return 0
        End Get
    End Property


    ''' <summary>
    ''' Box of the first card of this kind in map order, or 0.
    ''' </summary>
    Friend ReadOnly Property CardBox(CardType As CARD_KIND) As Short
        Get
            If m_listIntNofCardsForType.ContainsKey(CardType) = False Then
                Return 0
            End If


            m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                  Where x.CardKind = CardType).FirstOrDefault

            If m_objCardAttribute.CardKind = CardType Then
                Return m_objCardAttribute.CardBox
            End If

            Return 0
        End Get
    End Property


    Friend ReadOnly Property TotalCards(CardType As CARD_KIND) As Short
        Get
            If m_listIntNofCardsForType.ContainsKey(CardType) = False Then
                Return 0
            End If

            Return m_listIntNofCardsForType(CardType)
        End Get
    End Property


    ''' <summary>
    ''' True when at least one card of this kind was counted by ParseConfigData.
    ''' </summary>
    Friend ReadOnly Property CardExist(CardType As CARD_KIND) As Boolean
        Get
            Return m_listIntNofCardsForType.ContainsKey(CardType)
        End Get
    End Property


    Friend ReadOnly Property CardExist(CardType As CARD_KIND, CardSlotNumber As Byte) As Boolean
        Get
            If m_listIntNofCardsForType.ContainsKey(CardType) = False Then
                ' Nothing converts to False for a Boolean result.
                Return Nothing
            End If

            m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                  Where x.CardKind = CardType And x.CardSlotNumber = CardSlotNumber).FirstOrDefault

            If m_objCardAttribute.CardKind = CardType Then
                Return True
            End If

            Return False
        End Get
    End Property


    ''' <summary>
    ''' Subtypes of all relay cards in map order; this list, InstalledRelaysCardSlots,
    ''' FirstAbsChannelsPerCard and TotalChannelsPerCard use the same filter and order, so equal
    ''' indexes refer to the same card.
    ''' </summary>
    Friend ReadOnly Property InstalledRelaysCard() As List(Of RelayCardType)
        Get
            Return (From x In m_ObjCardsMap.CardsMap
                    Where x.CardKind = CARD_KIND.RELAY_CARD).Select(Function(x) x.CardSubType).ToList
        End Get
    End Property


    ''' <summary>
    ''' Returns the subtype of the card at this kind and stored slot, or the enum default when none
    ''' matches.
    ''' </summary>
    Friend ReadOnly Property GetCardSubType(CardType As CARD_KIND, CardSlotNumber As Byte) As RelayCardType
        Get
            Return (From x In m_ObjCardsMap.CardsMap
                    Where x.CardKind = CardType And x.CardSlotNumber = CardSlotNumber).Select(Function(x) x.CardSubType).FirstOrDefault
        End Get
    End Property


    ''' <summary>
    ''' Lowest first absolute channel among cards of this kind, or 0 when there are none; unlike
    ''' most lookups it does not consult the count dictionary.
    ''' </summary>
    Friend ReadOnly Property FirstAbsChannel(CardType As CARD_KIND) As Integer
        Get
            Dim CardsForType = From x In m_ObjCardsMap.CardsMap
                               Where x.CardKind = CardType

            If CardsForType.Count > 0 Then
                Return (From x In m_ObjCardsMap.CardsMap
                        Where x.CardKind = CardType).Min(Function(y) y.CardFirstAbsChannel)
            End If

            Return 0
        End Get
    End Property


    ''' <summary>
    ''' A relay exists when its number falls inside some relay card's inclusive range, first to
    ''' first plus total minus 1, for example 9 to 16 for first 9 and 8 channels.
    ''' </summary>
    Friend ReadOnly Property IsRelayFisicalyExistAtTheRequestedChannel(RelayNumber As Integer) As Boolean
        Get
            Dim RelaysAttributes As List(Of CardAttribute) = (From x In m_ObjCardsMap.CardsMap
                                                              Where x.CardKind = CARD_KIND.RELAY_CARD).ToList

            For Each relayAttrib As CardAttribute In RelaysAttributes
                If RelayNumber >= relayAttrib.CardFirstAbsChannel AndAlso RelayNumber <= relayAttrib.CardFirstAbsChannel + relayAttrib.CardTotalChannels - 1 Then
                    Return True
                End If
            Next

            Return False
        End Get
    End Property


    ''' <summary>
    ''' With no card of this kind, Min on the empty sequence throws InvalidOperationException.
    ''' </summary>
    Friend ReadOnly Property FirstExistChannelNumber(CardType As CARD_KIND) As Integer
        Get
            Dim intFirstAbsChannel As Integer = (From x In m_ObjCardsMap.CardsMap
                                                 Where x.CardKind = CardType).Min(Function(y) y.CardFirstAbsChannel)


            ' In case of DPU-480 there is an option that the card slot is invalid
            ' firstAbsChannel will be 0
            ' currently that's happened just in DPU-480 so incase of invalid slot number we will return 1
            If intFirstAbsChannel = 0 Then

                Dim bytCardSlot = (From x In m_ObjCardsMap.CardsMap
                                  Where x.CardKind = CardType).Min(Function(y) y.CardSlotNumber)

                ' The result is 1 only when both the lowest first channel and the lowest slot are
                ' 0; a lowest first channel of 0 with a nonzero slot still returns 0.
                If bytCardSlot = 0 Then
                    Return 1
                End If
            End If

            Return intFirstAbsChannel
        End Get
    End Property


    ''' <summary>
    ''' Takes the card with the highest first channel and adds its channel count, for example 17
    ''' plus 8 gives 25, one past that card's last channel 24; with no card of the kind, Max throws.
    ''' </summary>
    Friend ReadOnly Property LastExistChannelNumber(CardType As CARD_KIND) As Integer
        Get
            Dim intFirstAbsChannel As Integer

            intFirstAbsChannel = (From x In m_ObjCardsMap.CardsMap
                                  Where x.CardKind = CardType).Max(Function(y) y.CardFirstAbsChannel)

            intFirstAbsChannel += (From x In m_ObjCardsMap.CardsMap
                                  Where x.CardKind = CardType And x.CardFirstAbsChannel = intFirstAbsChannel).FirstOrDefault.CardTotalChannels

            Return intFirstAbsChannel
        End Get
    End Property


    Friend ReadOnly Property InstalledRelaysCardSlots() As List(Of Byte)
        Get
            Return (From x In m_ObjCardsMap.CardsMap
                    Where x.CardKind = CARD_KIND.RELAY_CARD).Select(Function(x) x.CardSlotNumber).ToList
        End Get
    End Property


    Friend ReadOnly Property FirstAbsChannelsPerCard() As List(Of Integer)
        Get
            Return (From x In m_ObjCardsMap.CardsMap
                    Where x.CardKind = CARD_KIND.RELAY_CARD).Select(Function(x) x.CardFirstAbsChannel).ToList
        End Get
    End Property


    Friend ReadOnly Property TotalChannelsPerCard() As List(Of Byte)
        Get
            Return (From x In m_ObjCardsMap.CardsMap
                    Where x.CardKind = CARD_KIND.RELAY_CARD).Select(Function(x) x.CardTotalChannels).ToList
        End Get
    End Property


    ''' <summary>
    ''' The count comes from the first card of the kind, so every card of that kind is treated as
    ''' having this many channels.
    ''' </summary>
    Friend ReadOnly Property NumberOfChannelsPerCard(CardType As CARD_KIND) As Short
        Get
            ' Validate that the requested card is installed
            If m_listIntNofChannelsInOneCard.ContainsKey(CardType) = False Then
                Return 0
            End If

            Return m_listIntNofChannelsInOneCard(CardType)
        End Get
    End Property


    Friend ReadOnly Property TotalCardKindChannels(CardType As CARD_KIND) As Short
        Get
            ' For example, 3 cards of 8 channels give 24; either factor is 0 for an absent kind,
            ' so the result is then 0.
            Return TotalCards(CardType) * NumberOfChannelsPerCard(CardType)
        End Get
    End Property


    ''' <summary>
    ''' Maps a channel to a 1-based card slot, assuming equal-sized cards; with 8 per card, 5 gives
    ''' 1, 16 gives 2 (exact multiple) and 19 gives Fix(2.375)+1 = 3. An absent kind makes the
    ''' dictionary indexer throw KeyNotFoundException.
    ''' </summary>
    Friend ReadOnly Property CardSlotNumber(CardType As CARD_KIND, Channel As Short) As Short
        Get
            If Channel <= m_listIntNofChannelsInOneCard(CardType) Then
                Return 1
            End If

            If Channel Mod m_listIntNofChannelsInOneCard(CardType) = 0 Then
                Return Channel / m_listIntNofChannelsInOneCard(CardType)
            End If

            Return Fix(Channel / m_listIntNofChannelsInOneCard(CardType)) + 1
        End Get
    End Property


    ''' <summary>
    ''' Takes a 1-based slot and compares it with the stored slot minus 1. If the found subtype is
    ''' 0, it retries the lookup by enum number.
    ''' </summary>
    Friend ReadOnly Property RelayCardType(RelayCardSlotNumber As Short) As RelayCardType
        Get
            ' Default is for NGH
            m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                  Where x.CardKind = CARD_KIND.RELAY_CARD And x.CardSlotNumber = RelayCardSlotNumber - 1).FirstOrDefault

            If m_objCardAttribute.CardSubType = 0 Then
                ' No card found, let's try by EnumNum
                m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                      Where x.CardKind = CARD_KIND.RELAY_CARD And x.CardEnumNum = RelayCardSlotNumber - 1).FirstOrDefault
            End If

            ' Returns the subtype of the attribute found, or Nothing, which is the enum default.
            If Not IsNothing(m_objCardAttribute) Then
                Return m_objCardAttribute.CardSubType
            Else
                Return Nothing
            End If

        End Get
    End Property


    ''' <summary>
    ''' Converts a relay number to a 1-based slot with CardSlotNumber, for example relay 12 with 8
    ''' per card gives slot 2, and RelayCardType then looks up stored slot 1.
    ''' </summary>
    Friend ReadOnly Property RelayCardTypeByRelayNumber(RelayNumber As Short) As RelayCardType
        Get
            Dim bytCardSlotNumer As Byte = CardSlotNumber(CARD_KIND.RELAY_CARD, RelayNumber)

            Return RelayCardType(bytCardSlotNumer)
        End Get
    End Property


    ''' <summary>
    ''' Counts the relay cards of the given subtype in the loaded map, returning 0 when none match.
    ''' </summary>
    Friend ReadOnly Property TotalRelayCards(RelayCardType As RelayCardType) As Short
        Get
            'Not like the others, this function returns the number of type in the select configuration instead of the hardware limits.

            m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                  Where x.CardKind = CARD_KIND.RELAY_CARD And x.CardSubType = RelayCardType).FirstOrDefault

            Dim intNofChannels As Integer = (From x In m_ObjCardsMap.CardsMap
                                             Where x.CardKind = CARD_KIND.RELAY_CARD And x.CardSubType = RelayCardType).Count

            If Not IsNothing(m_objCardAttribute) Then
                Return (From x In m_ObjCardsMap.CardsMap
                        Where x.CardKind = CARD_KIND.RELAY_CARD And x.CardSubType = RelayCardType).Count
            Else
                Return 0
            End If

        End Get
    End Property


    ''' <summary>
    ''' Counts the RLED cards in the map, returning 0 when there are none.
    ''' </summary>
    Friend ReadOnly Property TotalRledsCards(CardType As CARD_KIND) As Short
        Get
            m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                  Where x.CardKind = CARD_KIND.RLED_CARD).FirstOrDefault

            Dim RledsCards = From x In m_ObjCardsMap.CardsMap
                             Where x.CardKind = CARD_KIND.RLED_CARD

            If Not IsNothing(m_objCardAttribute) Then
                Return (From x In m_ObjCardsMap.CardsMap
                        Where x.CardKind = CARD_KIND.RLED_CARD).Count
            Else
                Return 0
            End If

        End Get
    End Property


    ''' <summary>
    ''' Position of a channel within its card, 1-based; with 8 per card, 16 gives 8 and 19 gives 3.
    ''' An absent kind throws KeyNotFoundException.
    ''' </summary>
    Friend ReadOnly Property ActualChannelNumber(CardType As CARD_KIND, Channel As Short) As Short
        Get
            If Channel Mod m_listIntNofChannelsInOneCard(CardType) = 0 Then
                Return m_listIntNofChannelsInOneCard(CardType)
            Else
                Return Channel Mod m_listIntNofChannelsInOneCard(CardType)
            End If
        End Get
    End Property


    ''' <summary>
    ''' Emergency relay cards' stored slots plus 1, giving 1-based slot numbers in map order.
    ''' </summary>
    Friend ReadOnly Property EmergencyCardsSlots() As List(Of Short)
        Get
            Dim EmergencyCardsAttributes = (From x In m_ObjCardsMap.CardsMap
                                            Where x.CardKind = CARD_KIND.RELAY_CARD And x.CardSubType = DalnoMex.RelayCardType.Emergency).ToList

            Return (From x In EmergencyCardsAttributes Select CShort(x.CardSlotNumber + 1)).ToList
        End Get
    End Property


    ''' <summary>
    ''' RSU sub-cards are those with kind SUB_CARD and subtype RSU; their stored slots are returned
    ''' plus 1.
    ''' </summary>
    Friend ReadOnly Property InstalledRSUCard() As List(Of Short)
        Get
            Dim RSUCardsAttributes = (From x In m_ObjCardsMap.CardsMap
                                Where x.CardKind = CARD_KIND.SUB_CARD And x.CardSubType = DalnoMex.RelayCardType.RSU).ToList

            Return (From x In RSUCardsAttributes Select CShort(x.CardSlotNumber + 1)).ToList
        End Get
    End Property


    Friend ReadOnly Property EmergencyCardsRelays() As Dictionary(Of Short, List(Of Short))
        Get
            ' Build up a list of relays for every emergency card
            Dim EmergencySlots As List(Of Short) = EmergencyCardsSlots()
            Dim TempRelayList As List(Of Short)
            Dim TempRelayNumber As Short
            ' The count of emergency cards serves as the number of relays per card; with two
            ' emergency cards at 1-based slots 3 and 5, slot 3 gets relays (3-1)*2+1 and +2, that
            ' is 5 and 6.
            Dim TotalNumOfEmergencyRelaysForOneCard As Short = TotalRelayCards(DalnoMex.RelayCardType.Emergency)
            Dim ReturnValue As New Dictionary(Of Short, List(Of Short))

            For Each slot In EmergencySlots
                TempRelayList = New List(Of Short)
                For i = 1 To TotalNumOfEmergencyRelaysForOneCard
                    TempRelayNumber = (slot - 1) * TotalNumOfEmergencyRelaysForOneCard + i
                    TempRelayList.Add(TempRelayNumber)
                Next

                ' Each slot becomes a key; two emergency cards reporting the same stored slot
                ' would make Add throw ArgumentException.
                ReturnValue.Add(slot, TempRelayList)
            Next

            Return ReturnValue
        End Get
    End Property


    ''' <summary>
    ''' Sets m_objCardAttribute to the first card of the kind whose chosen attribute equals the
    ''' value, or to the default element when none matches; callers read the field right after
    ''' calling.
    ''' </summary>
    Private Sub GetCardByAttribute(CardType As CARD_KIND, AttribValue As Integer, Attrib As Attribs)

        Select Case Attrib

            Case Attribs.CardBox
                m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                      Where x.CardKind = CardType And x.CardBox = AttribValue).FirstOrDefault()

            Case Attribs.CardEnumNumber
                m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                      Where x.CardKind = CardType And x.CardEnumNum = AttribValue).FirstOrDefault()

            Case Attribs.CardFirstAbsChannel
                m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                      Where x.CardKind = CardType And x.CardFirstAbsChannel = AttribValue).FirstOrDefault()

            Case Attribs.CardSlot
                m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                      Where x.CardKind = CardType And x.CardSlotNumber = AttribValue).FirstOrDefault()

            Case Attribs.CardTotalChannels
                m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                      Where x.CardKind = CardType And x.CardTotalChannels = AttribValue).FirstOrDefault()

            Case Attribs.CardSubType
                m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                      Where x.CardKind = CardType And CInt(x.CardSubType) = AttribValue).FirstOrDefault()

            Case Attribs.Channels
                ' Channels matches a range, not an equal value: the value must lie between the
                ' card's first channel and first plus total minus 1.
                m_objCardAttribute = (From x In m_ObjCardsMap.CardsMap
                                      Where x.CardKind = CardType And AttribValue >= x.CardFirstAbsChannel And AttribValue <= x.CardFirstAbsChannel + x.CardTotalChannels - 1).FirstOrDefault()

        End Select

    End Sub


    '********************************************************************************
    'Fill up all the other structures
    '********************************************************************************
    Friend Overrides Sub ParseConfigData()
        ' Rebuilds both dictionaries from the current map; it must run after m_ObjCardsMap is
        ' replaced, or lookups keep the old counts.
        Dim objEnumCard As CARD_KIND

        Try

            m_listEnumInstalledCard = (From x In m_ObjCardsMap.CardsMap
                                       Select x.CardKind).Distinct.ToList

            ' Clearing first lets Add run without duplicate keys on repeated calls; the sub-card
            ' dictionary is not touched here.
            m_listIntNofCardsForType.Clear()
            m_listIntNofChannelsInOneCard.Clear()

            For Each objEnumCard In m_listEnumInstalledCard
                m_listIntNofCardsForType.Add(objEnumCard, (From x In m_ObjCardsMap.CardsMap
                                                           Where x.CardKind = objEnumCard).ToList.Count)

                m_listIntNofChannelsInOneCard.Add(objEnumCard, (From x In m_ObjCardsMap.CardsMap
                                                                Where x.CardKind = objEnumCard).First.CardTotalChannels)
            Next

        Catch objEx As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The new object is assigned to both the lookup map and the base config field, so later saves
    ''' and lookups see the same data.
    ''' </summary>
    Public Overrides Sub UpdateConfiguration(NewConfiguration As Object)
        '---------------------------------------
        ' write down the new values, first to the class,
        ' the the file
        '----------------------------------------


        m_ObjCardsMap = NewConfiguration


        m_objConfig = NewConfiguration

        ParseConfigData()

        '------------------------------------------------------------------------
        ' update the name of the configuration to this farm, this cabinet,
        ' as this is the new save name
        '------------------------------------------------------------------------
        m_strConfigFileName = m_strConfigFileNamePrefix & Signature & CONFIG_FILE_NAME_SUFFIX
        ' The name is rebuilt from the current signature before saving, so the data is written
        ' under this controller's signature.
        Save()

    End Sub


#Region "Private Definitions"

    ''' <summary>
    ''' Selects which CardAttribute field GetCardByAttribute compares; Channels alone is a range
    ''' match.
    ''' </summary>
    Private Enum Attribs As Integer
        CardEnumNumber
        CardBox
        CardSlot
        CardFirstAbsChannel
        CardTotalChannels
        Channels
        CardSubType
    End Enum

#End Region

End Class
