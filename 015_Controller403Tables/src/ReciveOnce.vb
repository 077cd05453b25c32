' Maps a controller table, held as a byte buffer, onto a late-bound structure and exposes its unit
' setup, ventilation counts, relay and analog-output functions, card layout and temperatures as
' typed read-only properties. InitializeTable must run first: it sizes conv_buf and picks the
' structure type from Table_Version. CopyData then walks the buffer field by field in a fixed
' order, builds a new PCI block and stores it in the structure, and fills the base-class
' emergency-slot list, vent mode, scale mode, curve selector, feed-cycle flag and, for version 13,
' level control. The properties only read what CopyData last stored.
Imports Ralsator.modConsts
Imports DalnoMex.Utilities
Imports DalnoMex
Imports SolnoLio
Imports System.Runtime.CompilerServices
Imports DalnoMex.WeightUnits
Imports DalnoMex.PressureUnits
Imports DalnoMex.CapcityUnits
Imports DalnoMex.LengthUnits
Imports DalnoMex.TempUnits

Public Class ReciveOnce : Inherits cPlatinumTable
    ''' <summary>
    ''' Holds either a ReceiveOnceLevelControl or a NewReciveOnse_Struct, chosen in InitializeTable;
    ''' because it is typed Object, every member access below is resolved at run time, so a member
    ''' the chosen structure lacks fails only when that line runs.
    ''' </summary>
    Protected m_structReceiveOnce As Object

#Region "Properties"
    ''' <summary>
    ''' Each unit property reads the stored field as a Short and casts it to the matching enum, so a
    ''' value with no named member still comes back as that raw number.
    ''' </summary>
    Public ReadOnly Property TempUnitSetup As TempUnits
        Get
            Dim buff As Short = m_structReceiveOnce.Temp_Unit
            Return CType(buff, DalnoMex.TempUnits)
        End Get
    End Property
    Public ReadOnly Property PressUnitSetup As PressureUnits
        Get
            Dim buff As Short = m_structReceiveOnce.Pressure_Unit
            Return CType(buff, DalnoMex.PressureUnits)
        End Get
    End Property
    Public ReadOnly Property WeightUnitSetup As WeightUnits
        Get
            Dim buff As Short = m_structReceiveOnce.Weight_Unit
            Return CType(buff, DalnoMex.WeightUnits)
        End Get
    End Property
    Public ReadOnly Property CapacityUnitSetup As CapcityUnits
        Get
            Dim buff As Short = m_structReceiveOnce.Capacity_unit
            Return CType(buff, DalnoMex.CapcityUnits)
        End Get
    End Property
    Public ReadOnly Property LengthUnitSetup As LengthUnits
        Get
            Dim buff As Short = m_structReceiveOnce.Length_Unit
            Return CType(buff, DalnoMex.LengthUnits)
        End Get
    End Property
    Public ReadOnly Property GrowingZones As Byte
        Get
            Return m_structReceiveOnce.Growing_Zone
        End Get
    End Property
    Public ReadOnly Property Tunnel As Byte
        Get
            Return m_structReceiveOnce.C_Tunnel
        End Get
    End Property
    Public ReadOnly Property NaturalVent As Byte
        Get
            Return m_structReceiveOnce.C_Natural
        End Get
    End Property
    Public ReadOnly Property MinimumVent As Byte
        Get
            Return m_structReceiveOnce.MinimumVent
        End Get
    End Property
    ''' <summary>
    ''' Valid indexes are 1 to 80, and the index is passed to Relay_Func unchanged; any other index
    ''' shows a message box and returns Relays.NONE instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Relay(ByVal index As Integer) As Relays
        Get
            If index > 0 And index < 81 Then
                Dim buff As Short = m_structReceiveOnce.Relay_Func(index)
                Return CType(buff, Relays)
            Else
                MessageBox.Show("No relay number " & index)
                Return Relays.NONE
            End If
        End Get
    End Property
    ''' <summary>
    ''' No range check here: the index goes straight to ana_out_func, and the Integer read is cast
    ''' to Analog_Outputs.
    ''' </summary>
    Public ReadOnly Property AnalogOut(ByVal index As Integer) As Analog_Outputs
        Get
            Dim buff As Integer = m_structReceiveOnce.ana_out_func(index)
            Return CType(buff, Analog_Outputs)
        End Get
    End Property
    Public ReadOnly Property EmptyHouseMode As Byte
        Get
            Return m_structReceiveOnce.empte_house
        End Get
    End Property
    Public ReadOnly Property Zero_Pressure As Single
        Get
            Return m_structReceiveOnce.zero_pressure
        End Get
    End Property
    ''' <summary>
    ''' Cards are numbered 1 to 16 and stored from element 0, so card 3 reads relay_cards(2); out of
    ''' range shows a message and returns Nothing, which for Byte is 0.
    ''' </summary>
    Public ReadOnly Property RelayCard(ByVal index As Integer) As Byte
        Get
            If index > 0 And index < 17 Then
                Return m_structReceiveOnce.relay_cards(index - 1)
            Else
                MessageBox.Show("No relay card " & index)
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' True as soon as any of elements 8 through 16 is nonzero; if all nine are zero the result is
    ''' False.
    ''' </summary>
    Public ReadOnly Property RelayExtentionExist As Boolean
        Get
            For i As Integer = 8 To 16
                If m_structReceiveOnce.relay_cards(i) <> 0 Then Return True
            Next
            Return False
        End Get
    End Property
    ''' <summary>
    ''' The byte is converted to Boolean at run time, so any nonzero value in element 6 counts as
    ''' present.
    ''' </summary>
    Public ReadOnly Property RelayEmergencySlot6Exist As Boolean
        Get
            If m_structReceiveOnce.relay_cards(6) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property RelayEmergencySlot7Exist As Boolean
        Get
            If m_structReceiveOnce.relay_cards(7) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property Reminder As Single
        Get
            Return m_structReceiveOnce.reminder
        End Get
    End Property
    ''' <summary>
    ''' Version 9 tables read temp, which CopyData sets equal to thermostat_temp; all other versions
    ''' read thermostat_temp directly.
    ''' </summary>
    Public ReadOnly Property Temp As Short
        Get
            If Table_Version = 9 Then
                Return m_structReceiveOnce.temp
            Else
                Return m_structReceiveOnce.thermostat_temp
            End If

        End Get
    End Property
    ''' <summary>
    ''' Returns a freshly constructed PCI when the structure has none yet, for example before
    ''' CopyData has run, so callers never receive Nothing.
    ''' </summary>
    Public ReadOnly Property PCI As Ralsator.modConsts.PCI
        Get
            Dim buff As Object = m_structReceiveOnce.pci

            If buff Is Nothing Then
                Dim emptyPci As New Ralsator.modConsts.PCI
                Return emptyPci
            Else
                Return CType(buff, Ralsator.modConsts.PCI)
            End If
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Base setup runs first because the buffer size comes from it; version 13 gets the structure
    ''' that carries LevelControl, every other version the structure without it.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' VB array bounds are inclusive, so a total size of 200 gives 201 bytes, indexes 0 to 200;
        ' CopyData starts at index 1.
        conv_buf = New Byte(m_intTotalTableDataSize) {}

        'לקריאה השנייה והלאה ( החזקה )
        If Table_Version = 13 Then m_structReceiveOnce = New ReceiveOnceLevelControl Else m_structReceiveOnce = New NewReciveOnse_Struct
    End Sub

    ''' <summary>
    ''' The buffer layout is defined purely by the order of these calls, with one shared startIndex;
    ''' inserting, removing or reordering a call shifts every field after it.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim startIndex As Integer = 1
        '-------------pi.io.emek -----------------------

        ElementConverterA(conv_buf, m_structReceiveOnce.Temp_Unit, data_direction, startIndex)
        ElementConverterA(conv_buf, m_structReceiveOnce.Weight_Unit, data_direction, startIndex)
        ElementConverterA(conv_buf, m_structReceiveOnce.Length_Unit, data_direction, startIndex)
        ElementConverterA(conv_buf, m_structReceiveOnce.Capacity_unit, data_direction, startIndex)
        ElementConverterA(conv_buf, m_structReceiveOnce.Pressure_Unit, data_direction, startIndex)
        ElementConverterA(conv_buf, m_structReceiveOnce.Vent_Mode, data_direction, startIndex)
        ElementConverterA(conv_buf, m_structReceiveOnce.Growing_Zone, data_direction, startIndex)
        ElementConverterA(conv_buf, m_structReceiveOnce.MinimumVent, data_direction, startIndex)
        ElementConverterA(conv_buf, m_structReceiveOnce.C_Natural, data_direction, startIndex)
        ElementConverterA(conv_buf, m_structReceiveOnce.C_Tunnel, data_direction, startIndex)
        For i As Integer = 0 To m_structReceiveOnce.Relay_Func.Length - 1
            ElementConverterA(conv_buf, m_structReceiveOnce.Relay_Func(i), data_direction, startIndex)
        Next
        For i As Integer = 0 To m_structReceiveOnce.ana_out_func.Length - 1
            ElementConverterA(conv_buf, m_structReceiveOnce.ana_out_func(i), data_direction, startIndex)
        Next
        ElementConverterA(conv_buf, m_structReceiveOnce.empte_house, data_direction, startIndex)
        ' Whatever data_direction is, FeedCycle, ScaleMode and CurveSelector are converted with
        ' DataDirection.Read, so they are taken from the buffer but never written into it.
        ElementConverterA(conv_buf, m_structReceiveOnce.FeedCycle, DataDirection.Read, startIndex)

        ElementConverterA(conv_buf, m_structReceiveOnce.ScaleMode, DataDirection.Read, startIndex)
        ElementConverterA(conv_buf, m_structReceiveOnce.CurveSelector, DataDirection.Read, startIndex)

        '------25/12/2018-------
        'pci 
        Dim pcib As New Ralsator.modConsts.PCI
        ' A new PCI is built on every call and filled in buffer order: the LBus card fields, then
        ' 16 relay-card bytes, the extension card and both emergency slots.
        pcib.init(TableVersion.CURRENT)
        ElementConverterA(conv_buf, pcib.LBus.RAIC11(0), data_direction, startIndex)
        ElementConverterA(conv_buf, pcib.LBus.RAIC11(1), data_direction, startIndex)
        ElementConverterA(conv_buf, pcib.LBus.RAOC8, data_direction, startIndex)
        ElementConverterA(conv_buf, pcib.LBus.RDIC8, data_direction, startIndex)
        ElementConverterA(conv_buf, pcib.LBus.RLCC4, data_direction, startIndex)
        ElementConverterA(conv_buf, pcib.LBus.RALC2, data_direction, startIndex)

        ElementConverterA(conv_buf, pcib.LBus.RPS, data_direction, startIndex)
        'BUS
        ElementConverterA(conv_buf, pcib.LBus.BUS, data_direction, startIndex)

        '-------
        'io box

        For i As Integer = 0 To 15
            ElementConverterA(conv_buf, pcib.IBus.Relays_Cards(i), data_direction, startIndex)
        Next
        ElementConverterA(conv_buf, pcib.IBus.Extension_Card, data_direction, startIndex)
        ElementConverterA(conv_buf, pcib.IBus.Emergency_1, data_direction, startIndex)
        ElementConverterA(conv_buf, pcib.IBus.Emergency_2, data_direction, startIndex)

        ' Stored only after all its fields are converted, so the PCI property and the slot list
        ' below see this call's values.
        m_structReceiveOnce.pci = pcib

        '-------------pi.io.emek END -----------------------

        If Table_Version = 13 Then ElementConverterA(conv_buf, m_structReceiveOnce.LevelControl, data_direction, startIndex)
        ' LevelControl, converted only for version 13, sits before thermostat_temp, so the offset
        ' of this and later fields depends on the version.
        ElementConverterA(conv_buf, m_structReceiveOnce.thermostat_temp, data_direction, startIndex)
        ' Mirrors the value so the Temp property returns the same number for version 9.
        If Table_Version = 9 Then m_structReceiveOnce.temp = m_structReceiveOnce.thermostat_temp
        ElementConverterA(conv_buf, m_structReceiveOnce.zero_pressure, data_direction, startIndex)
        ElementConverterA(conv_buf, m_structReceiveOnce.reminder, data_direction, startIndex)

        'Emergency Card Slot Location
        m_intArrayEmergencyCardSlotLocation.Clear()
        ' The list is cleared first and only positive slot numbers are added, so 0 means no card;
        ' Emergency_1 = 6 and Emergency_2 = 0 gives a list holding just 6.
        If m_structReceiveOnce.pci.IBus.Emergency_1 > 0 Then
            m_intArrayEmergencyCardSlotLocation.Add(m_structReceiveOnce.pci.IBus.Emergency_1)
        End If
        If m_structReceiveOnce.pci.IBus.Emergency_2 > 0 Then
            m_intArrayEmergencyCardSlotLocation.Add(m_structReceiveOnce.pci.IBus.Emergency_2)
        End If

        'enum
        Me.m_enumVentMode = m_structReceiveOnce.Vent_Mode
        ' VB names are case-insensitive, so scalemode reaches the same ScaleMode field converted
        ' above.
        Me.m_enumScaleMode = CType(m_structReceiveOnce.scalemode, ScaleMode)
        Me.m_enumCurveSelector = CType(m_structReceiveOnce.CurveSelector, Integer)

        ' Any nonzero FeedCycle value sets the flag to True; only 0 gives False.
        Me.m_boolFeedCycleInCycle = IIf(m_structReceiveOnce.FeedCycle = 0, False, True)
        ' Only version 13 structures have LevelControl, so the level-control enum is left
        ' unchanged for other versions.
        If Table_Version = 13 Then Me.m_enumLevelControl = CType(m_structReceiveOnce.LevelControl, Integer)
    End Sub
#End Region

    Public Sub New()
        ' Sets the base-class command ID identifying this table; the instance still needs
        ' InitializeTable before CopyData.
        m_intTableCommandID = 144
    End Sub

End Class
