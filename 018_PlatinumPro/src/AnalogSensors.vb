' Builds the analog-input device table for the controller. UpdateStruct walks every analog input
' channel, asks m_objHelper which device is selected for it, and stores one record per channel
' with a zero-based channel number. CopyDataForTransmit later reads those records back in order
' and packs DeviceID and ChannelNumber into conv_buf, but only for channels that have a real
' device, logging each one it packs. UpdateStruct must run before CopyDataForTransmit, because the
' list is filled only there and is read by index up to TotalAnalogInChannels.
Imports DalnoMex
Imports ControllerConfiguration
Imports ControllerConfiguration.clsControllerConfiguratorManager

Public Class AnalogSensors
    Inherits cPlatinumProDevicesTableBaseClass

    Private Structure structAnalogSensors
        Dim DeviceID As Integer
        Dim ChannelNumber As Short
    End Structure

    Private m_structAnalogSensor As structAnalogSensors
    Private m_listObjAnalogSensors As List(Of structAnalogSensors)

    Private Const MIN_VALUE_COLUMM As Byte = 3, MAX_VALUE_COLUMM As Byte = 4

    Protected Overloads Overrides Property CardKind As DalnoMex.CARD_KIND
    Protected Overloads Overrides Property IOType As DalnoMex.DeviceIOType
    Protected Overloads Overrides Property TypeOfIO As DalnoMex.TypeOfIO
    Protected Overloads Overrides Property ListDeviceDataForCard As List(Of Object)
        Get
            Return Nothing
        End Get
        Set(value As List(Of Object))

        End Set
    End Property
    ''' <summary>
    ''' Returns the last record held in m_structAnalogSensor, which UpdateStruct and
    ''' CopyDataForTransmit overwrite as they loop; the setter ignores its value.
    ''' </summary>
    Protected Overloads Overrides Property TableStructData As Object
        Get
            Return m_structAnalogSensor
        End Get
        Set(value As Object)

        End Set
    End Property

    Public Sub New()
        MyBase.New()
        m_listObjAnalogSensors = New List(Of structAnalogSensors)
        CardKind = DalnoMex.CARD_KIND.CARD_AI
        IOType = DalnoMex.DeviceIOType.AIN
        TypeOfIO = DalnoMex.TypeOfIO.NONE
        m_intTableCommandID = 51
        ' The record size comes from Len of the record structure (DeviceID plus ChannelNumber),
        ' not from a fixed number.
        m_intRecordSize = Len(m_structAnalogSensor)
    End Sub

    Protected Overrides Sub CopyDataForTransmit()
        MyBase.CopyDataForTransmit()
        Dim i As Integer, index As Integer = 1
        Dim intTotalIputs As Integer = m_objConfigurator.TotalAnalogInChannels
        Dim strDeviceGroupName As String, strDeviceNumber As String

        For i = 0 To intTotalIputs - 1
            m_structAnalogSensor = m_listObjAnalogSensors(i)
            ' Channels with DeviceID 0 or NONE_DEVICE_ID are skipped, so only channels with a
            ' device put bytes into conv_buf or a log line.
            If m_structAnalogSensor.DeviceID <> 0 And m_structAnalogSensor.DeviceID <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                strDeviceGroupName = m_objDevicesGroupsManager.GroupKeyName(m_structAnalogSensor.DeviceID)
                strDeviceNumber = m_objDevicesGroupsManager.DeviceNumber(m_structAnalogSensor.DeviceID)
                ElementConverterA(conv_buf, m_structAnalogSensor.DeviceID, DataDirection.ToByteArray, index)
                ElementConverterA(conv_buf, m_structAnalogSensor.ChannelNumber, DataDirection.ToByteArray, index)
                ' The log shows the channel one-based, so a stored ChannelNumber of 0 is written
                ' as "Channel: 1".
                WriteLoggerFile("AnalogSensor", "CopyDataForTransmit", CByte(m_intControllerID), 0, "[Group: " + strDeviceGroupName + "],[Number: " & strDeviceNumber.ToString & "],[Channel: " & (m_structAnalogSensor.ChannelNumber + 1).ToString)
            End If
        Next

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        m_listObjAnalogSensors.Clear()

        For i = 1 To m_objConfigurator.TotalAnalogInChannels
            m_structAnalogSensor = Nothing
            m_intChannelNumber = CShort(i)
            ' Channels are counted from 1 in the loop but stored from 0: i = 1 gives ChannelNumber
            ' 0, and i = 8 gives 7.
            m_structAnalogSensor.ChannelNumber = m_intChannelNumber - 1
            ' The helper is asked with the one-based number held in m_intChannelNumber.
            m_structAnalogSensor.DeviceID = m_objHelper.SelectedDeviceIDByChannel(m_intChannelNumber)
            m_listObjAnalogSensors.Add(m_structAnalogSensor)
        Next
    End Sub

End Class
