' Base device implementation. One DeviceID structure, whose Addr is set from the constructor's
' integer, supplies the ID, group, IO type and number. Connection status is derived from whatever
' IO number is assigned. IOState, mode and card type are plain overridable auto-properties, which
' subclasses such as clsRelay replace with typed storage.
Imports DalnoMex

Public Structure structDeviceAttibute
    Dim DeviceID As Integer
    Dim IONumber As Integer
End Structure

Public Class clsDevice
    Implements IDevice

    Protected m_intIONumber As Integer
    Protected m_enumStatus As DeviceStatus
    Protected m_strcutDeviceID As DeviceID
    ''' <summary>
    ''' A new device starts with IO number -1 and Disconnected, the same state the IONumber setter
    ''' gives any value of 0 or less.
    ''' </summary>
    Friend Sub New(ByVal DeviceID As Integer)
        Me.m_strcutDeviceID.Addr = DeviceID
        Me.m_enumStatus = DeviceStatus.Disconnected
        Me.m_intIONumber = -1
    End Sub

    Friend ReadOnly Property ID As Integer Implements IDevice.ID
        Get
            Return Me.m_strcutDeviceID.Addr
        End Get
    End Property

    Friend ReadOnly Property GroupID As Integer Implements IDevice.GroupID
        Get
            Return m_strcutDeviceID.GroupID
        End Get
    End Property
    Friend ReadOnly Property IOType As enumIOType Implements IDevice.IOType
        Get
            Return Me.m_strcutDeviceID.IOType
        End Get
    End Property


    Friend ReadOnly Property IsConnected As Boolean Implements IDevice.IsConnected
        Get
            Return Me.m_enumStatus = DeviceStatus.Connected
        End Get
    End Property


    Friend ReadOnly Property Number As Short Implements IDevice.Number
        Get
            Return Me.m_strcutDeviceID.DeviceNumber
        End Get
    End Property


    Friend Property IONumber As Integer Implements IDevice.IONumber
        Get
            Return Me.m_intIONumber
        End Get
        Set(ByVal value As Integer)

            ' Status is recomputed on every assignment, so IsConnected follows the IO number: e.g.
            ' 5 gives Connected, while 0 or -1 gives Disconnected.
            Me.m_intIONumber = value
            Me.m_enumStatus = DeviceStatus.Disconnected
            If value > 0 Then
                Me.m_enumStatus = DeviceStatus.Connected
            End If
        End Set
    End Property

    Friend Overridable Property IOState As IO_STATE Implements IDevice.IOState
    Friend Overridable Property IOMODE As Byte Implements IDevice.IOMode
    Friend Overridable Property CardType As Byte Implements IDevice.CardType


End Class
