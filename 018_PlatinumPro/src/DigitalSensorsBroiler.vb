' Builds the digital-input device table for the controller. UpdateStruct records, for each digital
' input channel, the device that m_objHelper reports as selected, together with a zero-based
' channel number. CopyDataForTransmit then packs DeviceID and Channel into conv_buf for the
' records that have a real device. UpdateStruct has to run first, because CopyDataForTransmit
' reads the list by index up to TotalDigitalInChannels.
Imports DalnoMex
Imports ControllerConfiguration
Imports ControllerConfiguration.clsControllerConfiguratorManager

Public Class DigitalSensorsBroiler
    Inherits cPlatinumProDevicesTableBaseClass

    Protected Structure structDigitalSensors
        Dim DeviceID As Integer
        Dim Channel As Short
    End Structure

    Protected m_listStructDigitalSensorsData As List(Of structDigitalSensors)
    Protected m_structDigitalSensorsData As structDigitalSensors
    Protected m_intTotalDevicesInstalled As Byte


    Protected Overloads Overrides Property CardKind As DalnoMex.CARD_KIND
    Protected Overloads Overrides Property IOType As DalnoMex.DeviceIOType
    Protected Overloads Overrides Property TypeOfIO As DalnoMex.TypeOfIO
    Protected Overloads Overrides Property ListDeviceDataForCard As List(Of Object)
    Protected Overloads Overrides Property TableStructData As Object

    Public Sub New()
        MyBase.New()
        m_listStructDigitalSensorsData = New List(Of structDigitalSensors)
        CardKind = DalnoMex.CARD_KIND.CARD_DI
        IOType = DalnoMex.DeviceIOType.DIN
        TypeOfIO = DalnoMex.TypeOfIO.NONE
        m_intTableCommandID = 52
        _ShowColumnsHeader = True
        m_intRecordSize = sizeof(m_structDigitalSensorsData)
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    End Sub
    Protected Overrides Sub CopyDataForTransmit()
        Dim i As Integer, index As Integer = 1

        Dim intTotalIputs As Integer = m_objConfigurator.TotalDigitalInChannels
        For i = 0 To intTotalIputs - 1
            ' Position i holds the record UpdateStruct added for loop value i + 1, so its Channel
            ' field is i.
            m_structDigitalSensorsData = m_listStructDigitalSensorsData(i)
            ' DeviceID 0 and NONE_DEVICE_ID mark a channel with no device; such records write
            ' nothing into conv_buf.
            If m_structDigitalSensorsData.DeviceID <> 0 And m_structDigitalSensorsData.DeviceID <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                ElementConverterA(conv_buf, m_structDigitalSensorsData.DeviceID, DataDirection.ToByteArray, index)
                ElementConverterA(conv_buf, m_structDigitalSensorsData.Channel, DataDirection.ToByteArray, index)
            End If
        Next
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        m_listStructDigitalSensorsData.Clear()

        For i = 1 To m_objConfigurator.TotalDigitalInChannels
            m_structDigitalSensorsData = Nothing
            m_intChannelNumber = CShort(i)
            ' Channel is zero-based: loop value 1 becomes Channel 0, and loop value 16 becomes
            ' Channel 15.
            m_structDigitalSensorsData.Channel = m_intChannelNumber - 1
            ' m_intChannelNumber keeps the one-based number, which is the form passed to
            ' SelectedDeviceIDByChannel.
            m_structDigitalSensorsData.DeviceID = m_objHelper.SelectedDeviceIDByChannel(m_intChannelNumber)
            m_listStructDigitalSensorsData.Add(m_structDigitalSensorsData)
        Next
    End Sub

End Class
