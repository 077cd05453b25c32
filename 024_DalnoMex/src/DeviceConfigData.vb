' Holds per-device records (DeviceConfigData) and per-card records (CardAttribute), each
' classifying itself as input or output from its CARD_KIND.
Imports TeldaRo
Public Structure DeviceConfigData
    Public DeviceID As DeviceID
    Public AbsChannel As Short
    Public CardSlotNumber As Short
    Public CardNumber As Short
    Public BoxNumber As Short
    Public CardType As RelayCardType
    Public NormalyClose As Byte
    Public CardKind As CARD_KIND
    Public MinimumVolt_Out As Single       '0..6.25v
    Public MaximumVolt_Out As Single       '0..6.25v
    Public ReadOnly Property InputOrOutput() As TypeOfIO
        Get
            ' Only analog-out and relay cards count as outputs here; every other kind, including
            ' VIRTUAL_CARD, is reported as input.
            If Me.CardKind = CARD_KIND.ANALOG_OUT_CARD Or Me.CardKind = CARD_KIND.RELAY_CARD Then
                Return TypeOfIO.Output
            Else
                Return TypeOfIO.Input
            End If
        End Get
    End Property
    Public ReadOnly Property Number() As Int16
        Get
            ' Shifts the zero-based DeviceNumber to a one-based number, so device 0 shows as 1.
            Return Me.DeviceID.DeviceNumber + 1
        End Get
    End Property
End Structure


Public Structure CardAttribute
    Public CardFirstAbsChannel As Integer
    Public CardKind As CARD_KIND
    Public CardEnumNum As Byte              '111 = first slot, 112= second slot...
    Public CardBox As Byte                   ' Duplicated 
    Public CardSlotNumber As Byte
    Public CardTotalChannels As Byte        '8.
    Public CardSubType As RelayCardType
    Public CardError As Byte                ' if True-Card is faulty
    Public ReadOnly Property InputOrOutput() As TypeOfIO
        Get
            ' Unlike DeviceConfigData, VIRTUAL_CARD counts as output here, so the two structures
            ' can disagree for a virtual card.
            If Me.CardKind = CARD_KIND.ANALOG_OUT_CARD Or
                Me.CardKind = CARD_KIND.RELAY_CARD Or
                Me.CardKind = CARD_KIND.VIRTUAL_CARD Then
                Return TypeOfIO.Output
            Else
                Return TypeOfIO.Input
            End If
        End Get
    End Property
End Structure
