' Facade over a relay manager and an analog-output manager. Group definitions, connections, state
' updates and queries are routed to one or both of them, chosen by the IO type carried in each
' device ID or group. The facade itself keeps only the IO numbers passed to connect calls, the
' analog count and the two on/off display strings. It pushes one shared group-name translator down
' to both managers. Lookups by device ID decode the ID with DeviceIDParser each time instead of
' storing parsed fields.
Imports System.ComponentModel
Imports DalnoMex

Public Enum CARD_TYPE
    NOT_AVIALBLE = 0
    NORMALY_OPEN = 1
    NORMALY_CLOSE = 2
    WINTCH = 3
    EMERGENCY = 4
    CURRENT_SENSE = 5

End Enum
''' <summary>
''' Values 0 and 1 also index m_listStrOnOff, so IO_Off maps to the OFF text and IO_On to the ON
''' text; Deactive is an alias of IO_Off.
''' </summary>
Public Enum IO_STATE
    IO_Off = 0
    Deactive = IO_Off
    IO_On = 1
    IO_NotConnect = 2
End Enum
Public Enum RELAY_CARD
    Manual = 0
    Auto = 1
End Enum
Public Enum RELAY_MODE As Byte
    Manual = 0
    Auto = 1
End Enum
''' <summary>
''' Relay, DO and DIGITAL_OUTPUT are one value; ALL serves only as a selector for DeviceMap and
''' IOMap.
''' </summary>
Public Enum enumIOType As Byte
    Relay = 0
    [DO] = Relay
    DIGITAL_OUTPUT = Relay
    AnalogOutput = 1
    ALL = 2
End Enum
Public Structure structDeviceGroupAttribute
    Dim GroupID As Byte
    Dim TotalDevicesInGroup As Short
    Dim GroupIOType As enumIOType

    ''' <summary>
    ''' TotalDevicesInGroup arrives as Integer and is narrowed into the Short field.
    ''' </summary>
    Sub New(ByVal GroupID As Byte, ByVal TotalDevicesInGroup As Integer, ByVal GroupIOType As enumIOType)
        Me.GroupID = GroupID
        Me.TotalDevicesInGroup = TotalDevicesInGroup
        Me.GroupIOType = GroupIOType
    End Sub
End Structure
''' <summary>
''' One row of the device and IO maps returned by DeviceMap and IOMap.
''' </summary>
Public Structure structIOAttribute
    Dim DeviceGroupName As String
    Dim DeviceID As DeviceID
    Dim IONumber As Integer
    Dim IOState As IO_STATE
    Dim IOMode As RELAY_MODE
    Dim CardType As CARD_TYPE
    Dim IOStatus As DeviceStatus

End Structure
Partial Public Class clsDeviceManager

    ''' <summary>
    ''' Counts distinct IO numbers passed to ConnectDeviceToIO for any device type, analog included;
    ''' disconnecting never removes them.
    ''' </summary>
    ReadOnly Property TotalRelays As Integer
        Get
            Return m_listIntRelaysIO.Count
        End Get
    End Property

    Property TotalAnalogOutputs As Integer
        Get
            Return m_intTotalAnalogsOutIO
        End Get
        Set(value As Integer)
            m_intTotalAnalogsOutIO = value
        End Set
    End Property

    Private m_listIntExistGroupIds As New List(Of Integer)
    Private m_objRelaysManager As New clsRelayDeviceManager
    Private m_objAnalogOutManager As New clsAnalogDeviceManager
    Private m_listIntDevicesID As New List(Of Integer)
    Private m_objDeviceInfo As structDeviceAttibute
    Private m_objDevice As IDevice
    Private m_listIntRelaysIO As New List(Of Integer)
    Private m_intTotalAnalogsOutIO As Integer
    Private m_listStrOnOff As New List(Of String)
    Private m_objGroupIDsTranslator As Func(Of Byte, String)

    ''' <summary>
    ''' OFF_str goes to index 0 and ON_Str to index 1, so IO_STATE values can index the list
    ''' directly.
    ''' </summary>
    Sub New(ByVal TotalAnalogs As Integer, ByVal OFF_str As String, ByVal ON_Str As String)
        Me.m_intTotalAnalogsOutIO = TotalAnalogs
        Me.m_listStrOnOff.AddRange({OFF_str, ON_Str})
    End Sub

    ''' <summary>
    ''' Records the group of m_objDevice at most once; m_objDevice has to be set beforehand.
    ''' </summary>
    Private Sub AddDeviceGroup()
        If Not m_listIntExistGroupIds.Contains(m_objDevice.GroupID) Then
            Me.m_listIntExistGroupIds.Add(m_objDevice.GroupID)
        End If
    End Sub

    ''' <summary>
    ''' Setting it hands the same function to both sub-managers, so group names translate the same
    ''' way everywhere; the getter returns the last value set.
    ''' </summary>
    Property DevicesGroupIDsTranslator As Func(Of Byte, String)
        Get
            Return Me.m_objGroupIDsTranslator
        End Get
        Set(value As Func(Of Byte, String))
            Me.m_objGroupIDsTranslator = value
            m_objRelaysManager.DevicesGroupIDsTranslator = value
            m_objAnalogOutManager.DevicesGroupIDsTranslator = value
        End Set
    End Property


    ''' <summary>
    ''' The three lists are parallel by index and the loop length comes from DevicesGroupsID, so
    ''' a shorter list throws ArgumentOutOfRangeException. A relay or analog group that fails to
    ''' add propagates its exception.
    ''' </summary>
    Public Sub CreateDevicesDB(ByVal DevicesGroupsID As List(Of Byte), ByVal TotalDevicesInGroups As List(Of Integer), ByVal DevicesGroupsIOTypes As List(Of enumIOType))
        Dim structGroupAttribute As structDeviceGroupAttribute
        Dim intIndex As Integer
        For intIndex = 0 To DevicesGroupsID.Count - 1
            structGroupAttribute = New structDeviceGroupAttribute(DevicesGroupsID(intIndex), TotalDevicesInGroups(intIndex), DevicesGroupsIOTypes(intIndex))
            ' Every type other than AnalogOutput, including ALL, is handed to the relay manager.
            If structGroupAttribute.GroupIOType = enumIOType.AnalogOutput Then
                m_objAnalogOutManager.AddGroup(structGroupAttribute)
            Else
                Try
                    m_objRelaysManager.AddGroup(structGroupAttribute)
                Catch ex As Exception
                    Throw
                End Try

            End If
        Next
    End Sub

    ''' <summary>
    ''' Both managers are told, because the IO number alone does not say which type holds it.
    ''' </summary>
    Public Sub DisconnectIOFromDevice(ByVal IONumber As Short)
        m_objAnalogOutManager.DisconnectIOFromDevice(IONumber)
        m_objRelaysManager.DisconnectIOFromDevice(IONumber)
    End Sub

    Public Sub ConnectDeviceToIO(ByVal DeviceID As Integer, ByVal IONumber As Integer, Optional ByVal IOState As IO_STATE = IO_STATE.IO_Off)
        ' The guards run before any bookkeeping, so a rejected ID leaves m_listIntRelaysIO
        ' unchanged.
        If DeviceIDParser(DeviceID).GroupID = GROUP_NONE Then Exit Sub
        If (DeviceID = NOT_EXIST_IO) Then Exit Sub


        If Not m_listIntRelaysIO.Contains(IONumber) Then
            m_listIntRelaysIO.Add(IONumber)
        End If


        ' The IO type decoded from the ID picks the manager; IOState reaches only relays and is
        ' not passed for analog outputs.
        If DeviceIDParser(DeviceID).IOType = enumIOType.AnalogOutput Then
            m_objAnalogOutManager.ConnectDeviceToIO(DeviceID, IONumber)
        Else
            m_objRelaysManager.ConnectDeviceToRelay(DeviceID, IONumber, IOState)
        End If
    End Sub

    Public Sub ConnectDevicesToIOs(ByVal IOsDevicesID As List(Of Integer))
        Dim intTotalRelays As Integer = IOsDevicesID.Count
        Dim intIndex As Integer
        ' IO numbers are 1-based list positions: for {A, B, C}, A goes to IO 1, B to IO 2 and C to
        ' IO 3, each with state IO_Off; an entry the guards skip still uses up its number.
        For intIndex = 1 To intTotalRelays
            Call ConnectDeviceToIO(IOsDevicesID(intIndex - 1), intIndex)
        Next
    End Sub

    Public Sub DisconnectDeviceFromIO(ByVal DeviceID As Integer)
        ' Routing mirrors ConnectDeviceToIO: the type inside the ID chooses the manager.
        If DeviceIDParser(DeviceID).IOType = enumIOType.AnalogOutput Then
            m_objAnalogOutManager.DisconnectDeviceFromIO(DeviceID)
        Else
            m_objRelaysManager.DisconnectDeviceFromIO(DeviceID)
        End If
    End Sub

    Public Function DeviceGroupExist(ByVal DeviceGroupID As Byte, Optional ByVal DeviceNumber As Short = -1) As Boolean
        ' -1 means no device was given, so only the group is checked; Or does not short-circuit,
        ' so both managers are always queried.
        If DeviceNumber = -1 Then
            Return (m_objAnalogOutManager.GroupExist(DeviceGroupID) Or m_objRelaysManager.GroupExist(DeviceGroupID))
        Else
            Return (m_objAnalogOutManager.Item(DeviceGroupID, DeviceNumber) Or m_objRelaysManager.Item(DeviceGroupID, DeviceNumber))
        End If
    End Function

    Public Sub UpdateDeviceRelayState(ByVal DeviceID As Integer, ByVal Status As IO_STATE)
        m_objRelaysManager.UpdateDeviceRelayState(DeviceID, Status)
    End Sub

    Public Sub UpdateDeviceRelayMode(ByVal DeviceID As Integer, ByVal Mode As RELAY_MODE)
        m_objRelaysManager.UpdateDeviceRelayMode(DeviceID, Mode)
    End Sub

    Public Function NumberOFActiveDevices(ByVal DeviceGroupID As Integer) As Integer
        ' Only relays are counted; analog outputs never contribute.
        Return m_objRelaysManager.NumberOfActiveRelays(DeviceGroupID)
    End Function

    Public Function GetIONumberByDeviceID(ByVal DeviceID As Integer) As Integer
        ' The two answers are added, so the result equals the device's IO number only when the
        ' manager that does not hold the ID returns 0.
        Return m_objAnalogOutManager.GetDeviceIONumber(DeviceID) + m_objRelaysManager.GetDeviceIONumber(DeviceID)
    End Function

    Public Function NumberOFActiveDevicesString(ByVal DeviceGroupID As Byte) As String
        ' An unknown group gives "- - -"; e.g. 3 active relays gives "3", and none gives the OFF
        ' text from the constructor.
        If Not DeviceGroupExist(DeviceGroupID) Then
            Return "- - -"
        ElseIf NumberOFActiveDevices(DeviceGroupID) > 0 Then
            Return NumberOFActiveDevices(DeviceGroupID).ToString
        Else
            Return m_listStrOnOff(IO_STATE.IO_Off)
        End If
    End Function
    Public Function GetRelayStatusByDeviceID(ByVal DeviceID As Integer) As IO_STATE
        Return m_objRelaysManager.Item(DeviceID)
    End Function

    Public Function GetRelayStrStatusByDeviceID(ByVal DeviceID As Integer) As String
        ' Only the group part of the ID is checked for existence; the relay state is then used
        ' directly as an index into the on/off strings.
        If Not DeviceGroupExist(DeviceIDParser(DeviceID).GroupID) Then
            Return "- - -"
        Else
            Return m_listStrOnOff(m_objRelaysManager.Item(DeviceID))
        End If
    End Function

    Public Function DeviceMap(Optional ByVal IOType As enumIOType = enumIOType.ALL) As List(Of structIOAttribute)
        Dim outputList As New List(Of structIOAttribute)
        ' ALL recurses once per concrete type, so analog entries always come before relay entries
        ' in the result.
        Select Case IOType
            Case enumIOType.ALL
                outputList.AddRange(Me.DeviceMap(enumIOType.AnalogOutput).ToArray)
                outputList.AddRange(Me.DeviceMap(enumIOType.Relay).ToArray)
            Case enumIOType.AnalogOutput
                outputList.AddRange(m_objAnalogOutManager.DeviceMap.ToArray)
            Case enumIOType.Relay
                outputList.AddRange(m_objRelaysManager.DeviceMap().ToArray)
        End Select
        Return outputList
    End Function

    Public Function IOMap(Optional ByVal IOType As enumIOType = enumIOType.ALL) As SortedList(Of Integer, structIOAttribute)
        Dim outputSortedList As New SortedList(Of Integer, structIOAttribute)

        ' Both managers fill the same SortedList, so under ALL the result merges both types in key
        ' order, with the analog manager writing first.
        Select Case IOType
            Case enumIOType.ALL
                m_objAnalogOutManager.IOMap(outputSortedList)
                m_objRelaysManager.IOMap(outputSortedList)
            Case enumIOType.AnalogOutput
                m_objAnalogOutManager.IOMap(outputSortedList)
            Case enumIOType.Relay
                m_objRelaysManager.IOMap(outputSortedList)
        End Select

        Return outputSortedList
    End Function

End Class
