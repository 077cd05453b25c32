' Relay device that keeps its on/off state, relay mode and card type in enum-typed fields, and
' exposes mode and card type through the base class's Byte properties.
Imports DalnoMex

Public Class clsRelay
    Inherits clsDevice

    Private m_enumRelayMode As RELAY_MODE
    Private m_enumCardType As CARD_TYPE
    Private m_enumRelayStatus As IO_STATE = IO_STATE.IO_Off


    Sub New(ByVal DeviceID As Integer)
        MyBase.New(DeviceID)
        Me.m_enumRelayStatus = IO_STATE.IO_Off
    End Sub


    Friend Overrides Property IOState As IO_STATE
        Get
            Return Me.m_enumRelayStatus
        End Get
        Set(ByVal value As IO_STATE)
            Me.m_enumRelayStatus = value
        End Set
    End Property
    Friend Overrides Property IOMODE As Byte
        Get
            Return m_enumRelayMode
        End Get
        Set(ByVal value As Byte)
            ' The Byte value goes into the RELAY_MODE field without any range check, so reading it
            ' back returns the same number.
            Me.m_enumRelayMode = value
        End Set
    End Property

    Friend Overrides Property CardType As Byte
        Get
            Return m_enumCardType
        End Get
        Set(ByVal value As Byte)
            Me.m_enumCardType = value
        End Set
    End Property

End Class
