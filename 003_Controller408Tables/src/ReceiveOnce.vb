' Maps a controller's one-time receive table between a byte buffer and a record object, then
' copies selected values into the base class's fields. InitializeTable must run before CopyData,
' because it creates the record and sizes conv_buf, and CopyData reads and writes both. CopyData
' hands each field to ElementConverterA in a fixed sequence. It then fills a fresh PCI object from
' the buffer, attaches it to the record, and rebuilds the emergency-card slot list. The Relay
' property reads relay functions from the record that InitializeTable created.
Imports SolnoLio
Imports Ralsator.modConsts
Imports Ralsator.cConsts
Imports DalnoMex
Imports DalnoMex.BusFunctions

Public Class ReceiveOnce
    Inherits Controller_403_Tables.ReciveOnce

#Region "Controller Properties"
    ''' <summary>
    ''' Extends the base level-control record with relay functions and a production type. New
    ''' Byte(81) gives 82 elements, indices 0 to 81.
    ''' </summary>
    Public Class ReceiveOnce_Struct
        Inherits Controller_403_Tables.ReceiveOnceLevelControl
        Public Relay_Func As Byte() = New Byte(81) {}
        Public ProductionType As Byte
    End Class

    Default Public ReadOnly Property Relay(index As Integer) As Relays
        Get
            ' Only indices 1 to 80 are read. Index 0, index 81 and anything outside the array
            ' return NONE, so index 81 exists in the array but still yields NONE.
            If index > 0 And index < 81 Then
                ' The byte is widened to Short and converted to the Relays enum, so a stored 3
                ' becomes the Relays member whose value is 3.
                Return CShort(m_structReceiveOnce.Relay_Func(index))
            Else
                Return Relays.NONE
            End If
        End Get
    End Property
#End Region

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object,
                                         Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' A new record replaces any earlier one, so values filled by earlier CopyData calls are
        ' dropped.
        m_structReceiveOnce = New ReceiveOnce_Struct
        ' ReDim takes an upper bound, so the buffer holds m_intTotalTableDataSize + 1 bytes.
        ReDim conv_buf(m_intTotalTableDataSize)
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' Every field below is converted as one element per column.
        Dim ElemntsPerColum As Integer = 1
        Dim intIndex As Integer

        ElementConverterA(conv_buf, m_structReceiveOnce.Temp_Unit, data_direction, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.Weight_Unit, data_direction, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.Length_Unit, data_direction, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.Capacity_unit, data_direction, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.Pressure_Unit, data_direction, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.Vent_Mode, data_direction, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.Growing_Zone, data_direction, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.MinimumVent, data_direction, ElemntsPerColum)

        ElementConverterA(conv_buf, m_structReceiveOnce.C_Natural, data_direction, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.C_Tunnel, data_direction, ElemntsPerColum)

        ' Length - 2 stops at index 80, so entries 0 to 80 are converted (81 of the 82) and index
        ' 81 is left untouched.
        For intIndex = 0 To m_structReceiveOnce.Relay_Func.Length - 2 'All Relays Params
            ElementConverterA(conv_buf, m_structReceiveOnce.Relay_Func(intIndex), data_direction, ElemntsPerColum)
        Next

        For intIndex = 0 To m_structReceiveOnce.ana_out_func.Length - 1
            ElementConverterA(conv_buf, m_structReceiveOnce.ana_out_func(intIndex), data_direction, ElemntsPerColum)
        Next

        ElementConverterA(conv_buf, m_structReceiveOnce.empte_house, data_direction, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.FeedCycle, DataDirection.Table_2_Buffer, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.ScaleMode, DataDirection.Table_2_Buffer, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.CurveSelector, DataDirection.Table_2_Buffer, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.ProductionType, DataDirection.Table_2_Buffer, ElemntsPerColum)

        ' A new PCI object is created on each call and filled from the buffer, then stored on the
        ' record, replacing its previous pci.
        Dim pci As New PCI
        pci.init(TableVersion.V6)

        ElementConverterA(conv_buf, pci.LBus.RAIC11(0), DataDirection.Table_2_Buffer, ElemntsPerColum) 'single byte.
        ElementConverterA(conv_buf, pci.LBus.RAIC11(1), DataDirection.Table_2_Buffer, ElemntsPerColum) 'single byte.
        ElementConverterA(conv_buf, pci.LBus.RAOC8, DataDirection.Table_2_Buffer, ElemntsPerColum)
        ElementConverterA(conv_buf, pci.LBus.RDIC8, DataDirection.Table_2_Buffer, ElemntsPerColum)
        ElementConverterA(conv_buf, pci.LBus.RLCC4, DataDirection.Table_2_Buffer, ElemntsPerColum)
        ElementConverterA(conv_buf, pci.LBus.RALC2, DataDirection.Table_2_Buffer, ElemntsPerColum)
        ElementConverterA(conv_buf, pci.LBus.RPS, DataDirection.Table_2_Buffer, ElemntsPerColum)
        ElementConverterA(conv_buf, pci.LBus.BUS, DataDirection.Table_2_Buffer, ElemntsPerColum)

        ' Sixteen relay-card entries, indices 0 to 15.
        For intIndex = 0 To 15
            ElementConverterA(conv_buf, pci.IBus.Relays_Cards(intIndex), DataDirection.Table_2_Buffer, ElemntsPerColum)
        Next

        ElementConverterA(conv_buf, pci.IBus.Extension_Card, DataDirection.Table_2_Buffer, ElemntsPerColum)
        ElementConverterA(conv_buf, pci.IBus.Emergency_1, DataDirection.Table_2_Buffer, ElemntsPerColum)
        ElementConverterA(conv_buf, pci.IBus.Emergency_2, DataDirection.Table_2_Buffer, ElemntsPerColum)

        m_structReceiveOnce.pci = pci

        ' LevelControl is converted only for V13 tables. For other versions the following fields
        ' are converted with nothing between them and the PCI block.
        If MyBase.Table_Version = TableVersion.V13 Then
            ElementConverterA(conv_buf, m_structReceiveOnce.LevelControl, DataDirection.Table_2_Buffer, ElemntsPerColum)
        End If
        ElementConverterA(conv_buf, m_structReceiveOnce.thermostat_temp, DataDirection.Table_2_Buffer, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.zero_pressure, DataDirection.Table_2_Buffer, ElemntsPerColum)
        ElementConverterA(conv_buf, m_structReceiveOnce.reminder, DataDirection.Table_2_Buffer, ElemntsPerColum)

        ' A slot value of 0 means no emergency card. The list is cleared here, so each
        ' call rebuilds it.
        m_intArrayEmergencyCardSlotLocation.Clear()
        ' Emergency_1 is added before Emergency_2. With slots 3 and 5 the list becomes {3, 5};
        ' with 0 and 5 it becomes {5}.
        If pci.IBus.Emergency_1 > 0 Then _
            m_intArrayEmergencyCardSlotLocation.Add(pci.IBus.Emergency_1)

        If pci.IBus.Emergency_2 > 0 Then _
            m_intArrayEmergencyCardSlotLocation.Add(pci.IBus.Emergency_2)

        m_enumProductionType = m_structReceiveOnce.ProductionType
        m_enumVentMode = m_structReceiveOnce.Vent_Mode
        m_enumScaleMode = m_structReceiveOnce.scalemode
        m_enumCurveSelector = m_structReceiveOnce.CurveSelector
        ' Any nonzero FeedCycle counts as in cycle, so 2 gives True and only 0 gives False.
        m_boolFeedCycleInCycle = IIf(m_structReceiveOnce.FeedCycle = 0, False, True)
        ' For versions other than V13, m_enumLevelControl keeps whatever value it already had.
        If MyBase.Table_Version = TableVersion.V13 Then
            m_enumLevelControl = m_structReceiveOnce.LevelControl
        End If

    End Sub

End Class
