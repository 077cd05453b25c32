' Manages a controller's saved configurations (card hardware, program, IO map and a global
' configuration), each kept by its own clsConfiguration object; the shown ones save under a file
' name made of a type prefix, a signature and a suffix. The constructor builds the configurations
' from the caller's signatures and fills parallel lists of signatures, change flags, update
' delegates and cached data, all indexed by enum value. Callers compare fresh signatures with
' CheckAndUpdateAllSignatures, which stores the changed ones and raises their flags.
' UpdateConfiguration then saves new data under the stored signature, and SaveSignature clears the
' flag. Most read-only properties hand straight on to the card hardware configuration; a few go to
' the IO map, which counts its devices by IO type whenever it loads or takes new data.
Imports DalnoMex
Imports DalnoMex.Utilities
''' <summary>
''' Each list field is indexed by the integer value of SignatureType or ConfigurationType: 0 is
''' hardware, 1 is program and 2 is the IO map, as the Check*Signature functions use them. All
''' lists must hold at least three entries in that order; the configuration lists and the
''' signatures hold a fourth, the global configuration (3).
''' </summary>
Public Class clsControllerConfiguratorManager
  Implements IDisposable

#Region "ClassesAttributes"
  ''' <summary>
  ''' Card hardware configuration: index 0 of the lists and the source for nearly every card and
  ''' channel property below.
  ''' </summary>
  Private m_objCardsConfiguration As clsCardsHardwareConfiguration
  Private m_objProgramConfiguration As clsProgramConfiguration
  Private m_objIOMap As clsIOMap
  ''' <summary>
  ''' Both this field and m_objHouseInfo are set to the same HouseInfo instance in the constructor.
  ''' </summary>
  Private m_objControllerInfo As DalnoMex.ControllerInfo
  Private m_objConfigFolder As IO.DirectoryInfo
  ''' <summary>
  ''' One change flag each for hardware, program and IO map. Seeded from each configuration's
  ''' SignatureChanged at construction, raised by the Check*Signature functions and cleared only by
  ''' SaveSignature; the global configuration has no entry.
  ''' </summary>
  Private m_listBoolSignatureChange As List(Of Boolean)
  ''' <summary>
  ''' Setters for each configuration's own Signature, three entries only.
  ''' </summary>
  Private m_listObjSignatureUpdateFunc As List(Of Action(Of String))
  Private m_listObjConfigurationUpdateFunc As List(Of Action(Of Object))
  ''' <summary>
  ''' Data returned by GetConfiguration, replaced by UpdateConfiguration.
  ''' </summary>
  Private m_listObjConfigurationData As List(Of Object)
  Private m_listObjConfiguration As List(Of clsConfiguration)
  ''' <summary>
  ''' Stored signatures held as Object, so Signature() converts each one back to String on return.
  ''' </summary>
  Private m_listStringSignature As List(Of Object)
  Private m_objHouseInfo As DalnoMex.ControllerInfo

#End Region

#Region "Constructor"

  ''' <summary>
  ''' Loads the three configurations saved under the controller's signatures (hardware, program,
  ''' IO map, in that order) from the farm's folder under ConfigFolder. A configuration that was not
  ''' saved under its signature reads as changed until UpdateConfiguration saves it.
  ''' </summary>
  Public Sub New(ByVal ConfigFolder As String, ByVal FarmName As String, ByVal HouseInfo As DalnoMex.ControllerInfo, ByVal SignaturesList As Generic.List(Of String))
    m_objConfigFolder = New IO.DirectoryInfo(ConfigFolder)
    m_objControllerInfo = HouseInfo
    m_objHouseInfo = HouseInfo
    ' The new list copies the caller's list, so later changes to SignaturesList do not reach the
    ' stored signatures; its order must be hardware, program, IO map to match the indexes.
    m_listStringSignature = New List(Of Object)(SignaturesList)

    m_objCardsConfiguration = New clsCardsHardwareConfiguration(ConfigFolder, FarmName, HouseInfo, SignaturesList(0))
    m_objProgramConfiguration = New clsProgramConfiguration(ConfigFolder, FarmName, HouseInfo, SignaturesList(1))
    m_objIOMap = New clsIOMap(ConfigFolder, FarmName, HouseInfo, SignaturesList(2))

    m_listObjConfiguration = New List(Of clsConfiguration) From {m_objCardsConfiguration, m_objProgramConfiguration, m_objIOMap}
    m_listBoolSignatureChange = New List(Of Boolean)
    m_listObjSignatureUpdateFunc = New List(Of Action(Of String))
    m_listObjConfigurationUpdateFunc = New List(Of Action(Of Object))
    m_listObjConfigurationData = New List(Of Object)
    For Each objConfiguration As clsConfiguration In m_listObjConfiguration
      ' The per-iteration local gives each lambda and AddressOf its own configuration to act on.
      Dim objConfig As clsConfiguration = objConfiguration
      ' The flag is copied as a Boolean value, so later changes to the configuration's
      ' SignatureChanged do not reach this list.
      m_listBoolSignatureChange.Add(objConfig.SignatureChanged)
      m_listObjSignatureUpdateFunc.Add(Sub(NewSignature As String) objConfig.Signature = NewSignature)
      m_listObjConfigurationUpdateFunc.Add(AddressOf objConfig.UpdateConfiguration)
      ' Caches whatever data the configuration holds after construction; GetConfiguration returns
      ' it until UpdateConfiguration replaces it.
      m_listObjConfigurationData.Add(objConfig.m_objConfig)
    Next
    ' The global configuration (ConfigurationType.Global_configuration: the values the house's
    ' global tables hand on) is saved under the program signature and takes no part in the
    ' signature checks.
    Dim objGlobal As New clsGlobalConfiguration(ConfigFolder, FarmName, HouseInfo, SignaturesList(1))
    ' The global configuration gets no signature setter or change flag, so those two lists stay
    ' three long while the configuration, update, data and signature lists reach four.
    m_listObjConfiguration.Add(objGlobal)
    m_listObjConfigurationUpdateFunc.Add(AddressOf objGlobal.UpdateConfiguration)
    ' Nothing is cached for the global configuration, so GetConfiguration(Global_configuration)
    ' returns Nothing until UpdateConfiguration is called for it.
    m_listObjConfigurationData.Add(Nothing)
    m_listStringSignature.Add(SignaturesList(1))
  End Sub

#End Region

#Region "Properties"

  ''' <summary>
  ''' The enum converts to the list index; for example, program (1) returns the stored program
  ''' signature, which CheckAndUpdateProgramSignature may have replaced since construction.
  ''' </summary>
  Default Public ReadOnly Property Signature(ByVal SignatureType As DalnoMex.SignatureType) As String
    Get
      Return m_listStringSignature(SignatureType)
    End Get
  End Property

  Public ReadOnly Property ConfigurationExist As Boolean
    Get
      Return False
    End Get
  End Property

  Public ReadOnly Property CardSlotNumber(ByVal CardType As DalnoMex.CARD_KIND, ByVal Channel As Int16) As Int16
    Get
      Return m_objCardsConfiguration.CardSlotNumber(CardType, Channel)
    End Get
  End Property


  Public ReadOnly Property TotalCards(ByVal CardType As DalnoMex.CARD_KIND) As Int16
    Get
      Return m_objCardsConfiguration.TotalCards(CardType)
    End Get
  End Property

  '********************************************************************************************
  '*
  '* Summary: Get the requested card 'CardEnum' number at the requested location of AbsChannel 
  '*
  '********************************************************************************************

  Public ReadOnly Property CardEnumNumberByChannel(ByVal CardType As DalnoMex.CARD_KIND, ByVal AbsChannelNumber As Int32) As Int16
    Get
      ' Finds the card that holds the absolute channel and returns its enum number; the same
      ' lookup backs CardBoxByChannel, CardFirstAbsChannel, CardNumberbyChannel and
      ' GetCardAttributeByChannel.
      Return m_objCardsConfiguration.GetCardAttributeByAbsChannel(CardType, AbsChannelNumber).CardEnumNum
    End Get
  End Property

  '********************************************************************************************
  '*
  '* Summary: Get the sub type of the requested card by its slot number
  '*
  '********************************************************************************************

  Public ReadOnly Property CardSubType(ByVal CardType As DalnoMex.CARD_KIND, ByVal CardSlotNumber As Byte) As Int16
    Get
      ' The slot number argument is passed as the key of the card enum number lookup, so slot and
      ' enum number are treated as the same value here.
      Return m_objCardsConfiguration.GetCardAttributeByCardEnumNumber(CardType, CardSlotNumber).CardSubType
    End Get
  End Property

  '********************************************************************************************
  '*
  '* Summary: Get the requested card box number by the channel number
  '*
  '********************************************************************************************

  Public ReadOnly Property CardBoxByChannel(ByVal CardType As DalnoMex.CARD_KIND, ByVal AbsChannelNumber As Int32) As Int16
    Get
      Return m_objCardsConfiguration.GetCardAttributeByAbsChannel(CardType, AbsChannelNumber).CardBox
    End Get
  End Property

  '********************************************************************************************
  '*
  '* Summary: Get the requested card box number by the card number in the system
  '*
  '********************************************************************************************

  Public ReadOnly Property CardBoxByCardNumber(ByVal CardType As DalnoMex.CARD_KIND, ByVal CardNumber As Integer) As Int16
    Get
      ' CardNumber is used as the card enum number key, the same lookup CardSubType uses.
      Return m_objCardsConfiguration.GetCardAttributeByCardEnumNumber(CardType, CardNumber).CardBox
    End Get
  End Property

  '********************************************************************************************
  '*
  '* Summary: Get the first absulute channel of the requested card.
  '**
  '********************************************************************************************

  Public ReadOnly Property CardFirstAbsChannel(ByVal CardType As DalnoMex.CARD_KIND, ByVal AbsChannelNumber As Integer) As Int16
    Get
      Return m_objCardsConfiguration.GetCardAttributeByAbsChannel(CardType, AbsChannelNumber).CardFirstAbsChannel
    End Get
  End Property


  Public ReadOnly Property LastConnectedSlot(ByVal CardType As DalnoMex.CARD_KIND) As Int16
    Get
      Return m_objCardsConfiguration.LastConnectedSlot(CardType)
    End Get
  End Property

  '********************************************************************************************
  '*
  '* Summary: Return all the cards which physically installed in the system
  '*          If ExcludeRelaysCard is "TRUE" the relay cards are not counted.
  '*
  '********************************************************************************************

  Public ReadOnly Property TotalCardsInstalled(Optional ByVal ExcludeRelaysCard As Boolean = True) As Int16
    Get
      Dim Total As Int16 = 0

      ' Enum.GetValues yields every declared CARD_KIND value, UNDEFINED_CARD included, so each
      ' kind is summed unless it is removed below.
      Dim ListCardsEnum As List(Of DalnoMex.CARD_KIND) = New List(Of DalnoMex.CARD_KIND)(CType([Enum].GetValues(GetType(DalnoMex.CARD_KIND)), IEnumerable(Of DalnoMex.CARD_KIND)))

      'Excludes relays card from counting.
      If ExcludeRelaysCard Then ListCardsEnum.Remove(CARD_KIND.RELAY_CARD)

      For Each CardKind In ListCardsEnum
        ' Total is Int16, and VB's default checked arithmetic raises OverflowException if the sum
        ' passes 32767.
        Total += m_objCardsConfiguration.TotalCards(CardKind)
      Next

      DisposeObject(ListCardsEnum)

      Return Total
    End Get
  End Property

  '********************************************************************************************
  '*
  '* Summary: Check which card exist in the system
  '*
  '********************************************************************************************

  Public ReadOnly Property CardExist(ByVal CardType As DalnoMex.CARD_KIND) As Boolean
    Get
      Return m_objCardsConfiguration.CardExist(CardType)
    End Get
  End Property

  '********************************************************************************************
  '*
  '* Summary: Check if the specific card number exist
  '*
  '********************************************************************************************
  Public ReadOnly Property CardExist(ByVal CardType As DalnoMex.CARD_KIND, ByVal CardNumber As Byte) As Boolean
    Get
      ' Callers count cards from 1 and the hardware configuration from 0, so card 1 is checked as
      ' 0; a Byte minus the Integer 1 is an Integer, so card 0 passes -1 rather than wrapping.
      Return m_objCardsConfiguration.CardExist(CardType, CardNumber - 1)
    End Get
  End Property


  Public ReadOnly Property ActualChannelNumber(ByVal CardType As DalnoMex.CARD_KIND, ByVal Channel As Int16) As Int16
    Get
      Return m_objCardsConfiguration.ActualChannelNumber(CardType, Channel)
    End Get
  End Property

  Public ReadOnly Property CardNumberbyChannel(ByVal CardType As DalnoMex.CARD_KIND, ByVal Channel As Int16) As Int16
    Get
      ' Channel is Int16 here, but the lookup is the same as CardEnumNumberByChannel.
      Return m_objCardsConfiguration.GetCardAttributeByAbsChannel(CardType, Channel).CardEnumNum
    End Get
  End Property

  Public ReadOnly Property NumberOfChannelsPerCard(ByVal CardType As DalnoMex.CARD_KIND) As Int16
    Get
      Return m_objCardsConfiguration.NumberOfChannelsPerCard(CardType)
    End Get
  End Property

  Public ReadOnly Property TotalCardChannels(ByVal CardType As DalnoMex.CARD_KIND) As Int16
    Get
      Return m_objCardsConfiguration.TotalCardKindChannels(CardType)
    End Get
  End Property

#Region "PublicRelaysParameter"

  ' Returns the total number of the relays in the system.
  Public ReadOnly Property TotalRelays() As Int16
    Get
      Return m_objCardsConfiguration.TotalCardKindChannels(DalnoMex.CARD_KIND.RELAY_CARD)
    End Get
  End Property

  ' Returns list of all the cards which exist in the system
  Public ReadOnly Property InstalledRelaysCard() As List(Of DalnoMex.RelayCardType)
    Get
      Return m_objCardsConfiguration.InstalledRelaysCard
    End Get
  End Property

  ' Returns the first relay number in the system installed which exist in the system
  Public ReadOnly Property FirstExistChannelNumber(ByVal CardType As DalnoMex.CARD_KIND) As Integer
    Get
      ' A positive first absolute channel in the hardware configuration means the cards define
      ' this kind. Otherwise the IO map's output devices answer, giving 0 when they have none of
      ' that kind either.
      If (m_objCardsConfiguration.FirstAbsChannel(CardType)) > 0 Then
        Return m_objCardsConfiguration.FirstExistChannelNumber(CardType)
      Else
        Return m_objIOMap.FirstExistChannelNumber(CardType)
      End If
    End Get
  End Property

  ' Returns the last relay number in the system installed which exist in the system
  Public ReadOnly Property LastExistChannelNumber(ByVal CardType As DalnoMex.CARD_KIND) As Integer
    Get
      'THIS FUNCTION IS NOT RELEVANT FOR RELAYS PLEASE CONSIDER CARD TYPE
      If (m_objCardsConfiguration.FirstAbsChannel(CardType)) > 0 Then
        ' Same fallback as FirstExistChannelNumber, but taking the IO map's highest AbsChannel
        ' instead of its lowest.
        Return m_objCardsConfiguration.LastExistChannelNumber(CardType)
      Else
        Return m_objIOMap.LastExistChannelNumber(CardType)
      End If
    End Get
  End Property
  Public ReadOnly Property InstalledRelaysCardSlots() As List(Of Byte)
    Get
      Return m_objCardsConfiguration.InstalledRelaysCardSlots
    End Get
  End Property
  Public ReadOnly Property FirstAbsChannelsPerRelayCard() As List(Of Int32)
    Get
      Return m_objCardsConfiguration.FirstAbsChannelsPerCard
    End Get
  End Property
  Public ReadOnly Property TotalChannelsPerRelayCard() As List(Of Byte)
    Get
      Return m_objCardsConfiguration.TotalChannelsPerCard
    End Get
  End Property

  Public ReadOnly Property TotalEmergencyCard() As Int16
    Get
      ' This and the relay card totals below each count the relay cards of one RelayCardType.
      Return m_objCardsConfiguration.TotalRelayCards(RelayCardType.EMERGENCY)
    End Get
  End Property

  Public ReadOnly Property EmergencyCardsSlotsAndRelaysNumber() As Dictionary(Of Int16, List(Of Int16))
    Get
      Return m_objCardsConfiguration.EmergencyCardsRelays
    End Get
  End Property

  Public ReadOnly Property TotalNormalyOpenRelaysCard() As Int16
    Get
      Return m_objCardsConfiguration.TotalRelayCards(RelayCardType.NORMALY_OPEN)
    End Get
  End Property
  Public ReadOnly Property TotalNormalyCloseRelaysCard() As Int16
    Get
      Return m_objCardsConfiguration.TotalRelayCards(RelayCardType.NORMALY_CLOSE)
    End Get
  End Property
  Public ReadOnly Property TotalWintchRelaysCard() As Int16
    Get
      Return m_objCardsConfiguration.TotalRelayCards(RelayCardType.WINTCH)
    End Get
  End Property
  Public ReadOnly Property TotalWintchRelaysCurrentCard() As Int16
    Get
      Return m_objCardsConfiguration.TotalRelayCards(RelayCardType.WINTCH_CURRENT)
    End Get
  End Property
  Public ReadOnly Property TotalCurrentSenseRelaysCard() As Int16
    Get
      Return m_objCardsConfiguration.TotalRelayCards(RelayCardType.CURRENT_SENSOR)
    End Get
  End Property

  Public ReadOnly Property TotalRledsCard() As Int16
    Get
      ' Counts through TotalRledsCards with the LIGHT_INTENSITY kind.
      Return m_objCardsConfiguration.TotalRledsCards(CARD_KIND.LIGHT_INTENSITY)
    End Get
  End Property
#End Region

  ' Return the type of the requested relay Card must send the Slot Number of the card not relay number.
  Public ReadOnly Property RelayCardTypeBySlotNumber(ByVal RelayCardSlotNumber As Int16) As RelayCardType
    Get
      ' The argument is the card's slot number; a relay number belongs in
      ' RelayCardTypebyRelayNumber.
      Return m_objCardsConfiguration.RelayCardType(RelayCardSlotNumber)
    End Get
  End Property

  Public ReadOnly Property RelayCardTypebyRelayNumber(ByVal RelayNumber As Int16) As RelayCardType
    Get
      Return m_objCardsConfiguration.RelayCardTypeByRelayNumber(RelayNumber)
    End Get
  End Property

#Region "Analog Card Params"

  Public ReadOnly Property TotalAnalogOutputChannels() As Int16
    Get
      Return m_objCardsConfiguration.TotalCardKindChannels(CARD_KIND.ANALOG_OUTPUT_CARD)
    End Get
  End Property

  Public ReadOnly Property TotalAnalogInChannels() As Int16
    Get
      Return m_objCardsConfiguration.TotalCardKindChannels(CARD_KIND.ANALOG_SENSOR_CARD)
    End Get
  End Property

#End Region

  Public ReadOnly Property TotalDigitalInChannels() As Int16
    Get
      Return m_objCardsConfiguration.TotalCardKindChannels(CARD_KIND.DIGITAL_SENSOR_CARD)
    End Get
  End Property

  Public ReadOnly Property TotalRledInChannels() As Int16
    Get
      Return m_objCardsConfiguration.TotalCardKindChannels(CARD_KIND.LIGHT_INTENSITY)
    End Get
  End Property

  Public ReadOnly Property TotalJalberaDriveChannels() As Int16
    Get
      Return m_objCardsConfiguration.TotalCardKindChannels(CARD_KIND.MUNTERES_DRIVE)
    End Get
  End Property

  ''' <summary>
  ''' Sensors come from the IO map, not the card configuration, so this counts configured devices
  ''' rather than installed cards.
  ''' </summary>
  Public ReadOnly Property TotalSensors(ByVal SensorType As DalnoMex.SensorsTypes) As Int16
    Get
      Return m_objIOMap.TotalSensors(SensorType)
    End Get
  End Property


#End Region

#Region "Functions"

  '********************************************************************************************
  '*
  '* Summary: Check in case the card identification exists and occupy the slot of channel
  '*
  '********************************************************************************************

  Public ReadOnly Property IsRelayActualyConnected(ByVal AbsChannelNumber As Integer) As Boolean
    Get
      ' Takes no card kind, so it answers only for relay channels.
      Return m_objCardsConfiguration.IsRelayFisicalyExistAtTheRequestedChannel(AbsChannelNumber)
    End Get
  End Property

  Public ReadOnly Property GetCardAttributeByChannel(ByVal CardType As DalnoMex.CARD_KIND, ByVal AbsChannelNumber As Integer) As CardAttribute
    Get
      Return m_objCardsConfiguration.GetCardAttributeByAbsChannel(CardType, AbsChannelNumber)
    End Get
  End Property

  Private Function SignatureChange() As Boolean
    Return m_listBoolSignatureChange.Contains(True)
  End Function

  Public Enum DeviceSpecailData
    RelayNCValue
    ''' <summary>
    ''' RelayNC is an alias carrying RelayNCValue's value 0, so either name selects the same Case;
    ''' AnalogOutMin is 1 and AnalogOutMax is 2.
    ''' </summary>
    RelayNC = RelayNCValue
    AnalogOutMin
    AnalogOutMax
  End Enum

  Public Function DeviceSpecailDataValue(ByVal Channel As Int16, ByVal RequestedData As DeviceSpecailData) As Object
    ' Starts as a boxed Integer 0, which is returned as is for a RequestedData outside the three
    ' cases; matched cases return the IO map's Byte or Single instead.
    Dim NormalyCloseValue As Object = 0
    Select Case RequestedData
      Case DeviceSpecailData.RelayNCValue
        ' Looks the channel up among all output devices, whatever their card kind.
        NormalyCloseValue = m_objIOMap.RelayNormalyCloseValue(Channel)
      Case DeviceSpecailData.AnalogOutMin
        NormalyCloseValue = m_objIOMap.AnalogOutMinVoltValue(Channel)
      Case DeviceSpecailData.AnalogOutMax
        NormalyCloseValue = m_objIOMap.AnalogOutMaxVoltValue(Channel)
    End Select
    Return NormalyCloseValue
  End Function

#Region "Signature"

#Region "signature property"

  ''' <summary>
  ''' True when any of the three flags is set. The flags are checked in hardware, program, IO map
  ''' order, and the checks stop at the first one found set.
  ''' </summary>
  Public Function SignatureHasChanged() As Boolean
    Dim anyChanged As Boolean = False
    If m_listBoolSignatureChange(0) = True Then anyChanged = True
    If anyChanged = False Then
      If m_listBoolSignatureChange(1) = True Then anyChanged = True
    End If
    If anyChanged = False Then
      If m_listBoolSignatureChange(2) = True Then anyChanged = True
    End If
    Return anyChanged
  End Function

  Public Function SignatureHasChanged(ByVal SignatureType As DalnoMex.SignatureType) As Boolean
    ' Only indexes 0 to 2 exist, so passing the global value 3 raises ArgumentOutOfRangeException.
    Return m_listBoolSignatureChange(SignatureType)
  End Function

#End Region

#Region "Signature Update property"

  Public Sub UpdateSignature(ByVal SignatureType As DalnoMex.SignatureType, ByVal NewSignature As String)
    ' Changes only the configuration object's Signature. The stored signature stays as it was:
    ' Signature(...) returns it, the checks compare against it, and UpdateConfiguration copies it
    ' back onto the configuration before saving. Only indexes 0 to 2 exist.
    m_listObjSignatureUpdateFunc(SignatureType).Invoke(NewSignature)
  End Sub

#End Region

#Region "Signature Check and Update"

  Public Sub CheckAndUpdateAllSignatures(ByVal SignaturesList As Generic.List(Of String), Optional ByRef SignatureChangeInfo As String = "", Optional ByVal DoUpdate As Boolean = True)
    ' The hardware check must run first because it assigns SignatureChangeInfo rather than
    ' appending. With hardware and IO map changed the text is "[HRADWARE] AND [IO MAP]"; with only
    ' the program changed and empty starting text it is "[INSTALL/PROGRAM]". With DoUpdate False
    ' the text is still filled in, but no flag or stored signature changes. The Boolean results
    ' are discarded.
    CheckAndUpdateSystemSignature(SignaturesList(0), SignatureChangeInfo, DoUpdate)
    CheckAndUpdateProgramSignature(SignaturesList(1), SignatureChangeInfo, DoUpdate)
    CheckAndUpdateIOMapSignature(SignaturesList(2), SignatureChangeInfo, DoUpdate)
  End Sub

#Region "Detailed Check and Update"

  Private Function CheckAndUpdateSystemSignature(ByVal SystemSignature As String, Optional ByRef SignatureChangeInfo As String = "", Optional ByVal DoUpdate As Boolean = True) As Boolean
    ' Compares against the stored signature, so after an update the same new signature reads as
    ' unchanged on the next check while the raised flag stays set.
    If m_listStringSignature(0) <> SystemSignature Then
      If DoUpdate Then
        m_listBoolSignatureChange(0) = True
        m_listStringSignature(0) = SystemSignature
      End If
      ' Assignment replaces any text the caller passed in, even when DoUpdate is False.
      SignatureChangeInfo = "[HRADWARE]"
      Return True
    Else
      Return False
    End If
  End Function

  Private Function CheckAndUpdateProgramSignature(ByVal ProgramSignature As String, Optional ByRef SignatureChangeInfo As String = "", Optional ByVal DoUpdate As Boolean = True) As Boolean
    If m_listStringSignature(1) <> ProgramSignature Then
      ' The separator and tag are added before the DoUpdate check, so a check-only call still
      ' reports the change.
      If SignatureChangeInfo <> "" Then SignatureChangeInfo &= " AND "
      SignatureChangeInfo &= "[INSTALL/PROGRAM]"
      If DoUpdate Then
        ' Raising the flag and storing the new signature together lets UpdateConfiguration save
        ' the new program data under the new name, while SignatureHasChanged still reports the
        ' change until SaveSignature.
        m_listBoolSignatureChange(1) = True
        m_listStringSignature(1) = ProgramSignature
      End If
      Return True
    Else
      Return False
    End If
  End Function

  Private Function CheckAndUpdateIOMapSignature(ByVal IOMapSignature As String, Optional ByRef SignatureChangeInfo As String = "", Optional ByVal DoUpdate As Boolean = True) As Boolean
    If m_listStringSignature(2) <> IOMapSignature Then
      ' Joined like the program tag: with only program and IO map changed the text ends
      ' "[INSTALL/PROGRAM] AND [IO MAP]".
      If SignatureChangeInfo <> "" Then SignatureChangeInfo &= " AND "
      SignatureChangeInfo &= "[IO MAP]"
      If DoUpdate Then
        m_listBoolSignatureChange(2) = True
        m_listStringSignature(2) = IOMapSignature
      End If
      Return True
    Else
      Return False
    End If
  End Function

#End Region

#End Region

#End Region

#Region "Configuration"

  Public Sub UpdateConfiguration(ByVal ConfigType As DalnoMex.ConfigurationType, ByVal NewConfiguration As Object)
    ' The stored signature goes onto the configuration first because each shown
    ' UpdateConfiguration builds its file name from Signature before saving; after the check
    ' stored "B7", the IO map saves as "IOMap_B7" plus the suffix. Index 3 gives the program
    ' signature passed to the constructor. The data is cached last, so if the update throws, such
    ' as the IO map's cast of a non-IOMap, the cache keeps the old data. The change flag is left
    ' set.
    m_listObjConfiguration(ConfigType).Signature = m_listStringSignature(ConfigType)
    m_listObjConfigurationUpdateFunc(ConfigType).Invoke(NewConfiguration)
    m_listObjConfigurationData(ConfigType) = NewConfiguration
  End Sub

  Public Function GetConfiguration(ByVal ConfigType As DalnoMex.ConfigurationType) As Object
    Return m_listObjConfigurationData(ConfigType)
  End Function

#End Region

#Region "Save Configuration"

  Public Sub SaveSignature(ByVal SignatureType As DalnoMex.SignatureType)
    ' Only clears the change flag and writes nothing, since UpdateConfiguration has already saved;
    ' valid for indexes 0 to 2.
    m_listBoolSignatureChange(SignatureType) = False
  End Sub

#End Region

#End Region

#Region "IDisposable Support"
  Private disposedValue As Boolean ' To detect redundant calls

  ' IDisposable
  Protected Overridable Sub Dispose(disposing As Boolean)
    ' The disposedValue guard makes a second call do nothing; the lists are handed to
    ' DisposeObject only on the Dispose() path.
    If Not Me.disposedValue Then
      If disposing Then
        DisposeObject(m_listBoolSignatureChange)
        DisposeObject(m_listObjSignatureUpdateFunc)
        DisposeObject(m_listObjConfigurationUpdateFunc)
        DisposeObject(m_listObjConfigurationData)
        DisposeObject(m_listObjConfiguration)
        DisposeObject(m_listStringSignature)
      End If
    End If
    Me.disposedValue = True
  End Sub


  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class

Friend Class clsIOMap
  Inherits clsConfiguration
  Implements IDisposable

  ''' <summary>
  ''' Starts as an empty IOMap. It is replaced only when the constructor finds the signature
  ''' unchanged, or when UpdateConfiguration supplies new data.
  ''' </summary>
  Private m_ObjIOMap As New DalnoMex.IOMap
  ''' <summary>
  ''' Holds the last device ParseConfigData visited; it serves only as the working variable of the
  ''' counting loops.
  ''' </summary>
  Private m_objDevcieAttribute As DalnoMex.DeviceConfigData
  ''' <summary>
  ''' Device counts keyed by IO type and rebuilt by ParseConfigData; a type with no devices has no
  ''' key.
  ''' </summary>
  Private m_listIntTotalDevices As New Dictionary(Of DalnoMex.DeviceIOType, Int16)

  Public Sub New(ByVal ConfigFolder As String, ByVal FarmName As String, ByVal HouseInfo As DalnoMex.ControllerInfo, ByVal Signature As String)
    MyBase.New(ConfigFolder, FarmName, HouseInfo, Signature)
    m_strConfigFileNamePrefix = "IOMap_"
    ' For example, signature "A1" gives "IOMap_A1" followed by CONFIG_FILE_NAME_SUFFIX.
    m_strConfigFileName = m_strConfigFileNamePrefix & Signature & CONFIG_FILE_NAME_SUFFIX
    m_objConfig = New IOMap


    Load()

    ' When the signature reads as changed, m_ObjIOMap keeps the empty map and nothing is counted,
    ' so lookups give 0 until UpdateConfiguration supplies new data.
    If SignatureChanged = False Then
      m_ObjIOMap = CType(m_objConfig, DalnoMex.IOMap)
      ParseConfigData()
    End If

  End Sub

  ' The highest AbsChannel of the kind's output devices; 0 when the kind has none.
  Friend ReadOnly Property LastExistChannelNumber(ByVal CardKind As DalnoMex.CARD_KIND) As Int16
    Get
      ' Only output devices are searched; input devices never count here.
      Dim CardInfo = From DataFromList As DalnoMex.DeviceConfigData In m_ObjIOMap.OutputDevicesMap
              Where DataFromList.CardKind = CardKind
      ' For example, output devices of this kind on AbsChannels 3, 9 and 5 give 9.
      If CardInfo.Count > 0 Then Return CardInfo.Max(Function(y As DalnoMex.DeviceConfigData) y.AbsChannel)
      Return 0
    End Get
  End Property

  Default Friend ReadOnly Property FirstExistChannelNumber(ByVal CardKind As DalnoMex.CARD_KIND) As Int16
    Get
      Dim CardInfo = From DataFromList As DalnoMex.DeviceConfigData In m_ObjIOMap.OutputDevicesMap
              Where DataFromList.CardKind = CardKind

      If CardInfo.Count > 0 Then
        ' The query runs again to take the minimum; channels 3, 9 and 5 give 3.
        Return (From DataFromList As DalnoMex.DeviceConfigData In m_ObjIOMap.OutputDevicesMap
                    Where DataFromList.CardKind = CardKind).Min(Function(y As DalnoMex.DeviceConfigData) y.AbsChannel)
      Else
        Return 0
      End If
    End Get
  End Property

  Friend ReadOnly Property TotalRelays() As Int16
    Get
      ' Counts every output device whatever its card kind, analog outputs included.
      Return m_ObjIOMap.OutputDevicesMap.Count
    End Get
  End Property

  ''' <summary>
  ''' Counts only the output devices on analog output cards.
  ''' </summary>
  Friend ReadOnly Property TotalAnalogOutput() As Int16
    Get
      Return m_ObjIOMap.OutputDevicesMap.Where(Function(objAnalogDevice As DalnoMex.DeviceConfigData) objAnalogDevice.CardKind = CARD_KIND.ANALOG_OUTPUT_CARD).Count()
    End Get
  End Property

  Friend ReadOnly Property RelayNormalyCloseValue(ByVal RelayNumber As Int16) As Byte
    Get
      ' Matches on AbsChannel alone, taking the first output device of any kind on that channel;
      ' no match gives 0.
      Dim NormaltCloseValue As DalnoMex.DeviceConfigData = m_ObjIOMap.OutputDevicesMap.FirstOrDefault(Function(objRelayDevice As DalnoMex.DeviceConfigData) objRelayDevice.AbsChannel = RelayNumber)

      If IsNothing(NormaltCloseValue) Then Return 0

      Return NormaltCloseValue.NormalyClose
    End Get
  End Property

  Friend ReadOnly Property AnalogOutMinVoltValue(ByVal ChannelNumber As Int16) As Single
    Get
      ' Both card kind and channel must match; a channel with no analog output device gives 0.
      Dim AnalogMinValue As DalnoMex.DeviceConfigData = m_ObjIOMap.OutputDevicesMap.FirstOrDefault(Function(objAnalogDevice As DalnoMex.DeviceConfigData) objAnalogDevice.CardKind = CARD_KIND.ANALOG_OUTPUT_CARD And objAnalogDevice.AbsChannel = ChannelNumber)

      If IsNothing(AnalogMinValue) Then Return 0

      Return AnalogMinValue.MinimumVolt_Out
    End Get
  End Property

  Friend ReadOnly Property AnalogOutMaxVoltValue(ByVal ChannelNumber As Int16) As Single
    Get
      Dim AnalogMaxValue As DalnoMex.DeviceConfigData = m_ObjIOMap.OutputDevicesMap.FirstOrDefault(Function(objAnalogDevice As DalnoMex.DeviceConfigData) objAnalogDevice.CardKind = CARD_KIND.ANALOG_OUTPUT_CARD And objAnalogDevice.AbsChannel = ChannelNumber)

      If AnalogMaxValue.CardKind = CARD_KIND.UNDEFINED_CARD Then Return 0

      Return AnalogMaxValue.MaximumVolt_Out
    End Get
  End Property

  Friend ReadOnly Property TotalSensors(ByVal SensorType As DalnoMex.SensorsTypes) As Int16
    Get
      ' SensorType is compared against Device_IO_TYPE values used as range bounds. Every sensor
      ' type below PumpPressureSensor shares the analog input count, those from PumpPressureSensor
      ' up to SunPradoButton share the digital button count, and the rest share the wind sensor
      ' count, so two sensor types in one range return the same total.
      If SensorType < Device_IO_TYPE.PumpPressureSensor Then
        ' The dictionary only holds IO types that ParseConfigData actually met, so a type with
        ' no devices gives 0.
        Return TotalDevicesOfType(DalnoMex.DeviceIOType.AnalogInput)
      ElseIf SensorType < Device_IO_TYPE.SunPradoButton Then
        Return TotalDevicesOfType(DalnoMex.DeviceIOType.DigitalButton)
      Else
        Return TotalDevicesOfType(DalnoMex.DeviceIOType.WindSensor)
      End If
    End Get
  End Property

  Private ReadOnly Property TotalDevicesOfType(ByVal IOType As DalnoMex.DeviceIOType) As Int16
    Get
      ' Checks ContainsKey instead of indexing, since a missing key would raise
      ' KeyNotFoundException.
      If m_listIntTotalDevices.ContainsKey(IOType) Then Return m_listIntTotalDevices(IOType)
      Return 0
    End Get
  End Property

  Friend Overrides Sub ParseConfigData()

    ' Clearing first makes every call a full recount, so a call after UpdateConfiguration never
    ' adds to old totals.
    m_listIntTotalDevices.Clear()

    ' Input and output devices go into the same dictionary, so an IO type found in both maps
    ' counts the devices of both.
    For ModuleNumber As Integer = 0 To m_ObjIOMap.InoutDevicesMap.Count - 1
      ' The empty Catch skips a device that fails to read or count and moves on to the next, so a
      ' bad entry lowers a count instead of stopping the parse.
      Try
        m_objDevcieAttribute = m_ObjIOMap.InoutDevicesMap.Item(ModuleNumber)
        ' A new type is added at 0 and then incremented, so three devices of one IO type leave 3
        ' under that key.
        If m_listIntTotalDevices.ContainsKey(m_objDevcieAttribute.DeviceID.IOType) = False Then m_listIntTotalDevices.Add(m_objDevcieAttribute.DeviceID.IOType, 0)
        m_listIntTotalDevices(m_objDevcieAttribute.DeviceID.IOType) += 1
      Catch ex As Exception
      End Try
    Next

    For ModuleNumber As Integer = 0 To m_ObjIOMap.OutputDevicesMap.Count - 1
      Try
        m_objDevcieAttribute = m_ObjIOMap.OutputDevicesMap.Item(ModuleNumber)
        If m_listIntTotalDevices.ContainsKey(m_objDevcieAttribute.DeviceID.IOType) = False Then m_listIntTotalDevices.Add(m_objDevcieAttribute.DeviceID.IOType, 0)
        m_listIntTotalDevices(m_objDevcieAttribute.DeviceID.IOType) += 1
      Catch ex As Exception
      End Try
    Next

  End Sub

  Public Overrides Sub UpdateConfiguration(ByVal NewConfiguration As Object)
    ' CType raises InvalidCastException for anything that is not an IOMap, before any state
    ' changes.
    m_ObjIOMap = CType(NewConfiguration, IOMap)
    m_objConfig = NewConfiguration
    ParseConfigData()
    ' Signature is the one the manager copied on just before this call, so the file name follows
    ' the latest stored signature; the save comes after the recount.
    m_strConfigFileName = m_strConfigFileNamePrefix & Signature & CONFIG_FILE_NAME_SUFFIX
    Save()
  End Sub

#Region "IDisposable Support"
  Private disposedValue As Boolean ' To detect redundant calls

  ' IDisposable
  Protected Overridable Sub Dispose(disposing As Boolean)
    ' The disposedValue guard makes a second call do nothing; the fields are handed to
    ' DisposeObject only on the Dispose() path.
    If Not Me.disposedValue Then
      If disposing Then
        DisposeObject(m_ObjIOMap)
        DisposeObject(m_objDevcieAttribute)
        DisposeObject(m_listIntTotalDevices)
      End If
    End If
    Me.disposedValue = True
  End Sub


  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class

Friend Class clsProgramConfiguration
  Inherits clsConfiguration

  Public Sub New(ByVal ConfigFolder As String, ByVal FarmName As String, ByVal HouseInfo As DalnoMex.ControllerInfo, ByVal Signature As String)
    MyBase.New(ConfigFolder, FarmName, HouseInfo, Signature)
    m_strConfigFileNamePrefix = "Program_"
    m_strConfigFileName = m_strConfigFileNamePrefix & Signature & CONFIG_FILE_NAME_SUFFIX
    ' Empty program data is built for the house's memory version before Load runs.
    m_objConfig = New cProgramConfigData(HouseInfo.ControllerMemoryVersion)


    Load()

    ' ParseConfigData has an empty body, so this call changes nothing.
    If SignatureChanged = False Then ParseConfigData()

  End Sub

  Friend Overrides Sub ParseConfigData()

  End Sub

  Public Overrides Sub UpdateConfiguration(ByVal NewConfiguration As Object)
    m_objConfig = NewConfiguration
    ParseConfigData()
    m_strConfigFileName = m_strConfigFileNamePrefix & Signature & CONFIG_FILE_NAME_SUFFIX
    Save()
  End Sub

End Class

''' <summary>
''' The last value a global table (GlobalSetting's scale mode, FanAirCapacity's fans) handed on,
''' saved as Global_ + signature.
''' </summary>
Friend Class clsGlobalConfiguration
  Inherits clsConfiguration

  Public Sub New(ByVal ConfigFolder As String, ByVal FarmName As String, ByVal HouseInfo As DalnoMex.ControllerInfo, ByVal Signature As String)
    MyBase.New(ConfigFolder, FarmName, HouseInfo, Signature)
    ' Only the prefix is set here: no file name is built and Load is not called, so nothing is
    ' read at construction.
    m_strConfigFileNamePrefix = "Global_"
  End Sub

  Friend Overrides Sub ParseConfigData()

  End Sub

  Public Overrides Sub UpdateConfiguration(ByVal NewConfiguration As Object)
    m_objConfig = NewConfiguration
    ' The file name exists only from the first update on; program signature "P2" gives "Global_P2"
    ' plus the suffix.
    m_strConfigFileName = m_strConfigFileNamePrefix & Signature & CONFIG_FILE_NAME_SUFFIX
    Save()
  End Sub

End Class
