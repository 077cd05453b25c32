' Extends the base ReceiveOnce table from Controller_408_Tables with a structure that carries an
' extra Feed_Scale byte and a relay lookup by index. InitializeTable must run before CopyData,
' because it creates the structure and sizes conv_buf. CopyData passes each field between conv_buf
' and the structure in a fixed order, with ptr shared as the running position. It then fills a
' fresh PCI object in the same pass and derives the cached enums and the emergency slot list from
' the filled fields.
Imports Ralsator
Imports Ralsator.modConsts
Imports Ralsator.modMethods
Imports DalnoMex

Public Class ReceiveOnce
    Inherits Controller_408_Tables.ReceiveOnce


    ''' <summary>
    ''' Gives the function of relays 1 through 80; 0, negatives and anything above 80 return
    ''' Relays.NONE without reaching the array, so Relay(81) is NONE.
    ''' </summary>
    Default ReadOnly Property Relay(ByVal index As Integer) As modConsts.Relays
        Get
            If index > 0 And index < 81 Then
                Return m_structReceiveOnce.Relay_Func(index)
            Else

                Return modConsts.Relays.NONE
            End If
        End Get
    End Property


    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Replaces whatever structure the base call left with the derived type, so Feed_Scale
        ' exists when CopyData fills it.
        m_structReceiveOnce = New ReceiveOnce_Struct
        ' ReDim takes an upper bound, so conv_buf gets m_intTotalTableDataSize + 1 elements, while
        ' CopyData starts ptr at 1.
        ReDim conv_buf(m_intTotalTableDataSize)
    End Sub

    ''' <summary>
    ''' Adds one byte, Feed_Scale, to the inherited fields; CopyData handles it right after
    ''' ProductionType.
    ''' </summary>
    Public Class ReceiveOnce_Struct
        Inherits Controller_408_Tables.ReceiveOnce.ReceiveOnce_Struct

        Public Feed_Scale As Byte

    End Class

    ''' <summary>
    ''' The order of the ElementConverterA calls is the buffer layout: each call handles one field
    ''' at the position in ptr, so inserting, removing or reordering a call shifts every later
    ''' field.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim l As Integer
        Dim ptr As Integer = 1

        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.Temp_Unit, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.Weight_Unit, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.Length_Unit, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.Capacity_unit, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.Pressure_Unit, data_direction, ptr)

        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.Vent_Mode, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.Growing_Zone, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.MinimumVent, data_direction, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.C_Natural, data_direction, ptr)

        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.C_Tunnel, data_direction, ptr)

        ' Runs from index 0 to Length - 2, so the last Relay_Func element is never converted; with
        ' 81 elements that is indices 0 to 79.
        For l = 0 To m_structReceiveOnce.Relay_Func.Length - 2
            Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.Relay_Func(l), data_direction, ptr)
        Next
        For l = 0 To m_structReceiveOnce.ana_out_func.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.ana_out_func(l), data_direction, ptr)
        Next

        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.empte_house, data_direction, ptr)

        ' From here on the direction is fixed to HostWrite whatever data_direction was passed, so
        ' these fields and the PCI block go the same way on every call.
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.FeedCycle, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.ScaleMode, DataDirection.HostWrite, ptr)


        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.CurveSelector, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.ProductionType, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.Feed_Scale, DataDirection.HostWrite, ptr)

        ' A new PCI is built on each call and initialised for TableVersion.V3 before its bus
        ' fields are converted; it then replaces the structure's previous pci.
        Dim pciConfig As New PCI
        pciConfig.init(TableVersion.V3)

        Utilities.ElementConverterA(conv_buf, pciConfig.LBus.RAIC11(0), DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, pciConfig.LBus.RAIC11(1), DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, pciConfig.LBus.RAOC8, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, pciConfig.LBus.RDIC8, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, pciConfig.LBus.RLCC4, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, pciConfig.LBus.RALC2, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, pciConfig.LBus.RPS, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, pciConfig.LBus.BUS, DataDirection.HostWrite, ptr)

        ' Sixteen relay card entries, indices 0 to 15, are converted in order.
        For l = 0 To 15
            Utilities.ElementConverterA(conv_buf, pciConfig.IBus.Relays_Cards(l), DataDirection.HostWrite, ptr)
        Next

        Utilities.ElementConverterA(conv_buf, pciConfig.IBus.Extension_Card, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, pciConfig.IBus.Emergency_1, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, pciConfig.IBus.Emergency_2, DataDirection.HostWrite, ptr)

        m_structReceiveOnce.pci = pciConfig

        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.LevelControl, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.thermostat_temp, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.zero_pressure, DataDirection.HostWrite, ptr)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.reminder, DataDirection.HostWrite, ptr)

        'Special Elements Assignment
        'Case 4.01 -Support for emergency cards slot

        m_intArrayEmergencyCardSlotLocation.Clear()
        ' The list is rebuilt on each call, and only slot values above 0 are kept, so it holds
        ' zero, one or two entries, Emergency_1 first.
        If pciConfig.IBus.Emergency_1 > 0 Then
            m_intArrayEmergencyCardSlotLocation.Add(pciConfig.IBus.Emergency_1)
        End If
        If pciConfig.IBus.Emergency_2 > 0 Then
            m_intArrayEmergencyCardSlotLocation.Add(pciConfig.IBus.Emergency_2)
        End If
        'Case 4.02
        m_enumProductionType = CType(m_structReceiveOnce.ProductionType, PP_ProductionType)
        ' The raw values are cast straight to the enums without range checks, so an unlisted
        ' number passes through as an unnamed enum value.
        m_enumFeedScale = CType(m_structReceiveOnce.Feed_Scale, FeedScale)
        m_enumVentMode = CType(m_structReceiveOnce.Vent_Mode, VentMode)
        m_enumScaleMode = CType(m_structReceiveOnce.scalemode, ScaleMode)

        m_enumCurveSelector = CInt(m_structReceiveOnce.CurveSelector)
        ' Any nonzero FeedCycle counts as in cycle: 2 gives True, 0 gives False.
        m_boolFeedCycleInCycle = IIf(m_structReceiveOnce.FeedCycle = 0, False, True)
        m_enumLevelControl = CInt(m_structReceiveOnce.LevelControl)
    End Sub

End Class
