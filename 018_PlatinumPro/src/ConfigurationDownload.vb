Imports DalnoMex

''' <summary>
''' The byte layouts of the configuration download (command 28/27 device maps, 14 the cards, 33/35
''' the device groups), worked out from the record sizes the tables set. Records follow each other
''' from index 1; the record count is TotalElements (table size / record size). A device ID is the
''' 4-byte DeviceID.Addr. On receive each record is added to the table's list; on send the list is
''' written in the same order.
''' </summary>
Partial Public Class ControllerOutputDeviceMap

    ''' <summary>
    ''' Versions 0 to 7 (17 bytes): device ID, channel, slot, card number, card type, normally
    ''' closed flag, card kind and minimum volt. The input map (6 bytes) holds only the device ID
    ''' and channel.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        CopyDeviceRecords(data_direction, False)
    End Sub

    ''' <summary>
    ''' From version 8 (22 bytes): device ID, channel, slot, card number, box, card type, card kind
    ''' and the analog output's minimum and maximum volt. Normally closed follows the card type.
    ''' </summary>
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        CopyDeviceRecords(data_direction, True)
    End Sub

    Private Sub CopyDeviceRecords(ByVal data_direction As DataDirection, ByVal IsVer2 As Boolean)
        Dim listDevices As List(Of DeviceConfigData) = If(m_boolForOutput, m_listObjOutputConfigData, m_listObjInputConfigData)
        Dim intIndex As Integer = 1
        Dim intCount As Integer = If(data_direction = DataDirection.DATA_TO_PC, m_intTotalElements, listDevices.Count)

        If data_direction = DataDirection.DATA_TO_PC Then listDevices.Clear()
        For i As Integer = 0 To intCount - 1
            If data_direction = DataDirection.DATA_TO_PC Then
                m_structDeviceMap = New DeviceConfigData
            Else
                m_structDeviceMap = listDevices(i)
            End If
            Utilities.ElementConverterA(conv_buf, m_structDeviceMap.DeviceID.Addr, data_direction, intIndex)
            Utilities.ElementConverterA(conv_buf, m_structDeviceMap.AbsChannel, data_direction, intIndex)
            If m_boolForOutput Then
                Utilities.ElementConverterA(conv_buf, m_structDeviceMap.CardSlotNumber, data_direction, intIndex)
                Utilities.ElementConverterA(conv_buf, m_structDeviceMap.CardNumber, data_direction, intIndex)
                If IsVer2 Then Utilities.ElementConverterA(conv_buf, m_structDeviceMap.BoxNumber, data_direction, intIndex)
                Utilities.ElementConverterA(conv_buf, m_structDeviceMap.CardType, data_direction, intIndex)
                If Not IsVer2 Then Utilities.ElementConverterA(conv_buf, m_structDeviceMap.NormalyClose, data_direction, intIndex)
                Utilities.ElementConverterA(conv_buf, m_structDeviceMap.CardKind, data_direction, intIndex)
                Utilities.ElementConverterA(conv_buf, m_structDeviceMap.MinimumVolt_Out, data_direction, intIndex)
                If IsVer2 Then
                    Utilities.ElementConverterA(conv_buf, m_structDeviceMap.MaximumVolt_Out, data_direction, intIndex)
                    m_structDeviceMap.NormalyClose = If(m_structDeviceMap.CardType = RelayCardType.NORMALY_CLOSE, 1, 0)
                End If
            End If
            If data_direction = DataDirection.DATA_TO_PC Then listDevices.Add(m_structDeviceMap)
            ' From version 8 the output map also holds the inputs, which LoadOutputDevicesMap takes
            ' as the input map.
            If data_direction = DataDirection.DATA_TO_PC AndAlso IsVer2 AndAlso m_boolForOutput AndAlso m_structDeviceMap.InputOrOutput = TypeOfIO.Input Then m_listObjInputConfigData.Add(m_structDeviceMap)
        Next
    End Sub

End Class

Partial Public Class ControllerSystemConfigurationCommand

    ''' <summary>
    ''' Versions 0 to 7 (4 bytes a card): kind, slot, channels, sub type. The first absolute channel
    ''' is the sum of the channels of the cards before it.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim intIndex As Integer = 1
        Dim intFirstChannel As Integer = 0
        Dim intCount As Integer = If(data_direction = DataDirection.DATA_TO_PC, m_intTotalElements, m_listObjSystemConfigData.TotalCards)

        If data_direction = DataDirection.DATA_TO_PC Then m_listObjSystemConfigData.CardsMap.Clear()
        For i As Integer = 0 To intCount - 1
            If data_direction = DataDirection.DATA_TO_PC Then
                m_structCardConfigData = New CardAttribute
            Else
                m_structCardConfigData = m_listObjSystemConfigData.CardAttribute(CShort(i))
            End If
            Utilities.ElementConverterA(conv_buf, m_structCardConfigData.CardKind, data_direction, intIndex)
            Utilities.ElementConverterA(conv_buf, m_structCardConfigData.CardSlotNumber, data_direction, intIndex)
            Utilities.ElementConverterA(conv_buf, m_structCardConfigData.CardTotalChannels, data_direction, intIndex)
            Utilities.ElementConverterA(conv_buf, m_structCardConfigData.CardSubType, data_direction, intIndex)
            If data_direction = DataDirection.DATA_TO_PC Then
                m_structCardConfigData.CardFirstAbsChannel = intFirstChannel
                intFirstChannel += m_structCardConfigData.CardTotalChannels
                m_listObjSystemConfigData.Add(m_structCardConfigData)
            End If
        Next
    End Sub

    ''' <summary>
    ''' From version 8 (CardAttribute, 11 bytes a card), in the order of its fields.
    ''' </summary>
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Dim intIndex As Integer = 1
        Dim intCount As Integer = If(data_direction = DataDirection.DATA_TO_PC, m_intTotalElements, m_listObjSystemConfigData.TotalCards)

        If data_direction = DataDirection.DATA_TO_PC Then m_listObjSystemConfigData.CardsMap.Clear()
        For i As Integer = 0 To intCount - 1
            If data_direction = DataDirection.DATA_TO_PC Then
                m_structCardConfigData = New CardAttribute
            Else
                m_structCardConfigData = m_listObjSystemConfigData.CardAttribute(CShort(i))
            End If
            Utilities.ElementConverterA(conv_buf, m_structCardConfigData.CardFirstAbsChannel, data_direction, intIndex)
            Utilities.ElementConverterA(conv_buf, m_structCardConfigData.CardKind, data_direction, intIndex)
            Utilities.ElementConverterA(conv_buf, m_structCardConfigData.CardEnumNum, data_direction, intIndex)
            Utilities.ElementConverterA(conv_buf, m_structCardConfigData.CardBox, data_direction, intIndex)
            Utilities.ElementConverterA(conv_buf, m_structCardConfigData.CardSlotNumber, data_direction, intIndex)
            Utilities.ElementConverterA(conv_buf, m_structCardConfigData.CardTotalChannels, data_direction, intIndex)
            Utilities.ElementConverterA(conv_buf, m_structCardConfigData.CardSubType, data_direction, intIndex)
            Utilities.ElementConverterA(conv_buf, m_structCardConfigData.CardError, data_direction, intIndex)
            If data_direction = DataDirection.DATA_TO_PC Then m_listObjSystemConfigData.Add(m_structCardConfigData)
        Next
    End Sub

End Class

Partial Public Class ControllerOutputDevicesGroupsDefinition

    ''' <summary>
    ''' Each group (5 bytes): group ID, most devices in the group, then the output or the input
    ''' device type, as the table is for outputs or inputs.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim intIndex As Integer = 1
        Dim intCount As Integer = If(data_direction = DataDirection.DATA_TO_PC, m_intTotalElements, m_listDeviceGroupDefinition.Count)

        If data_direction = DataDirection.DATA_TO_PC Then m_listDeviceGroupDefinition.Clear()
        For i As Integer = 0 To intCount - 1
            If data_direction = DataDirection.DATA_TO_PC Then
                m_StructDeviceMap = New DeviceGroupDefinition
            Else
                m_StructDeviceMap = m_listDeviceGroupDefinition(i)
            End If
            Utilities.ElementConverterA(conv_buf, m_StructDeviceMap.GroupID, data_direction, intIndex)
            Utilities.ElementConverterA(conv_buf, m_StructDeviceMap.MaxDevicesForGroup, data_direction, intIndex)
            If m_intInputOrOutput = OUTPUT Then
                Utilities.ElementConverterA(conv_buf, m_StructDeviceMap.DeviceTypeForOutputIs, data_direction, intIndex)
            Else
                Utilities.ElementConverterA(conv_buf, m_StructDeviceMap.DeviceTypeForInputIs, data_direction, intIndex)
            End If
            If data_direction = DataDirection.DATA_TO_PC Then m_listDeviceGroupDefinition.Add(m_StructDeviceMap)
        Next
    End Sub

End Class
