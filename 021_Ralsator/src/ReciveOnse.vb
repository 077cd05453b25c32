' Holds the controller's one-time setup table: chosen units, ventilation values, relay and
' analog-output function maps, relay cards and version-specific readings. InitializeTable must run
' first, because it sizes the byte buffer and picks the version 9 or version 10 structure that
' every other member reads through one late-bound field. CopyData then walks that structure in a
' fixed order with a single running buffer index, ends with a version-specific tail, and copies
' the unit and ventilation values into the inherited preference variables. The read-only
' properties expose the structure's fields, turning stored numbers into unit enums and
' range-checking relay and relay-card indexes.
Imports System.Runtime.InteropServices
Imports DalnoMex
Imports SolnoLio
Imports Ralsator.modConsts
Public Class ReciveOnse
    Inherits cPlatinumTable


#Region "Properties"


    ''' <summary>
    ''' Declared without a type, so it is an Object and every member access below is resolved at run
    ''' time against whichever structure InitializeTable created.
    ''' </summary>
    Private m_structReceiveOnce

    Public Sub New()
        ' Identifies this table to the base class; the constructor also empties the emergency card
        ' slot list that CopyDataVer9 appends to.
        m_intTableCommandID = 144
        m_intArrayEmergencyCardSlotLocation.Clear()
    End Sub

    Public ReadOnly Property TempUnitSetup() As TempUnits
        Get
            ' The stored value is narrowed to Short before the enum conversion; the other unit
            ' properties follow the same pattern.
            Dim t As Short = m_structReceiveOnce.Temp_Unit
            Return CType(t, TempUnits)
        End Get
    End Property
    Public ReadOnly Property PressUnitSetup() As PressureUnits
        Get
            Dim pr As Short = m_structReceiveOnce.Pressure_Unit
            Return CType(pr, PressureUnits)
        End Get
    End Property
    Public ReadOnly Property WeightUnitSetup() As WeightUnits
        Get
            Dim wt As Short = m_structReceiveOnce.Weight_Unit
            Return CType(wt, WeightUnits)
        End Get
    End Property
    Public ReadOnly Property CapacityUnitSetup() As CapcityUnits
        Get
            Dim cap As Short = m_structReceiveOnce.Capacity_unit
            Return CType(cap, CapcityUnits)
        End Get
    End Property
    Public ReadOnly Property LengthUnitSetup() As LengthUnits
        Get
            Dim lengt As Short = m_structReceiveOnce.Length_Unit
            Return CType(lengt, LengthUnits)
        End Get
    End Property
    Public ReadOnly Property GrowingZones() As Byte
        Get
            Return m_structReceiveOnce.Growing_Zone
        End Get
    End Property
    Public ReadOnly Property Tunnel() As Byte
        Get
            Return m_structReceiveOnce.C_Tunnel
        End Get
    End Property
    Public ReadOnly Property NaturalVent() As Byte
        Get
            Return m_structReceiveOnce.C_Natural
        End Get
    End Property
    Default Public ReadOnly Property Relay(ByVal index As Integer) As Relays
        Get
            ' Accepts relay numbers 1 through 80 and uses the number itself as the array index.
            ' Because And does not short-circuit, both bounds are always evaluated. Any other
            ' number shows a message box and returns Relays.NONE, so callers get a value instead
            ' of an exception.
            If index > 0 And index < 81 Then
                Return m_structReceiveOnce.Relay_Func(index)
            Else
                MessageBox.Show("No relay number " & index)
                Return Relays.NONE
            End If
        End Get
    End Property
    Public ReadOnly Property AnalogOut(ByVal index As Integer) As Analog_Outputs
        Get
            ' No range check here, so an index outside ana_out_func raises the array's own
            ' exception.
            Return m_structReceiveOnce.ana_out_func(index)
        End Get
    End Property
    Public ReadOnly Property EmptyHouseMode() As Byte
        Get
            Return m_structReceiveOnce.empte_house
        End Get
    End Property
    Public ReadOnly Property Zero_Pressure() As Single
        Get
            Return m_structReceiveOnce.zero_pressure
        End Get
    End Property
    Public ReadOnly Property RelayCard(ByVal index As Integer) As Byte
        Get
            ' Card numbers are one-based: card 1 reads element 0 and card 16 reads element 15.
            ' Out-of-range numbers show a message and return 0.
            If index > 0 And index < 17 Then
                Return m_structReceiveOnce.relay_cards(index - 1)
            Else
                MessageBox.Show("No relay card " & index)
                Return 0
            End If
        End Get
    End Property
    Public ReadOnly Property RelayExtentionExist() As Boolean
        Get
            ' Scans elements 8 through 16 and stops at the first non-zero entry; all zero gives
            ' False.
            For i As Integer = 8 To 16
                If m_structReceiveOnce.relay_cards(i) <> 0 Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    Public ReadOnly Property Reminder() As Single
        Get
            Return m_structReceiveOnce.reminder
        End Get
    End Property
    Public ReadOnly Property Temp() As Short
        Get
            ' Version 9 stores this reading as temp and other versions as thermostat_temp, so the
            ' property picks the field by table version.
            If Table_Version = 9 Then
                Return m_structReceiveOnce.temp
            Else
                Return m_structReceiveOnce.thermostat_temp
            End If

        End Get
    End Property
    Public ReadOnly Property PCI() As PCI
        Get
            ' In version 10 this is the PCI object that CopyDataVer10 builds and stores.
            Dim p As PCI = m_structReceiveOnce.pci
            Return p

        End Get
    End Property
#End Region
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' The base call comes first because the buffer size and Table_Version used below are read
        ' after it.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The 0 To size bounds give one element more than m_intTotalTableDataSize.
        ReDim conv_buf(0 To m_intTotalTableDataSize)
        ' Only versions 9 and 10 create a structure here.
        If Table_Version = 9 Then
            m_structReceiveOnce = New ReciveOnse_Struct
        ElseIf Table_Version = 10 Then
            m_structReceiveOnce = New ReciveOnse_Struct_Ver10(TableVersion.Ver10)
        End If
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' k is the shared buffer cursor, starting at 1, and each ElementConverterA call moves it
        ' past the element it handled. The order of calls below therefore defines the buffer
        ' layout: moving or removing one call shifts every later field.
        Dim k As Integer = 1
        ElementConverterA(conv_buf, m_structReceiveOnce.Temp_Unit, data_direction, k)
        ElementConverterA(conv_buf, m_structReceiveOnce.Weight_Unit, data_direction, k)
        ElementConverterA(conv_buf, m_structReceiveOnce.Length_Unit, data_direction, k)
        ElementConverterA(conv_buf, m_structReceiveOnce.Capacity_unit, data_direction, k)
        ElementConverterA(conv_buf, m_structReceiveOnce.Pressure_Unit, data_direction, k)
        ElementConverterA(conv_buf, m_structReceiveOnce.Vent_Mode, data_direction, k)
        ElementConverterA(conv_buf, m_structReceiveOnce.Growing_Zone, data_direction, k)
        ElementConverterA(conv_buf, m_structReceiveOnce.C_Natural, data_direction, k)
        ElementConverterA(conv_buf, m_structReceiveOnce.C_Tunnel, data_direction, k)
        Dim i As Integer
        ' Each array is walked in full, so the array lengths of the chosen structure decide how
        ' many buffer positions the common part takes.
        For i = 0 To (m_structReceiveOnce.Relay_Func.Length - 1)
            ElementConverterA(conv_buf, m_structReceiveOnce.Relay_Func(i), data_direction, k)
        Next
        For i = 0 To (m_structReceiveOnce.ana_out_func.Length - 1)
            ElementConverterA(conv_buf, m_structReceiveOnce.ana_out_func(i), data_direction, k)
        Next
        ElementConverterA(conv_buf, m_structReceiveOnce.empte_house, data_direction, k)
        ' Everything up to empte_house is shared by both versions; the rest of the layout depends
        ' on the version.
        If Table_Version = 9 Then
            CopyDataVer9(k)
        Else
            CopyDataVer10(k)
        End If
        ' Runs after either tail so the inherited unit and vent settings match the values just
        ' copied.
        UpdateControllerPreferencesVariables()
    End Sub

    ''' <summary>
    ''' index is passed by value; the caller's cursor does not advance, which is harmless because
    ''' nothing in CopyData reads the buffer after this tail.
    ''' </summary>
    Private Sub CopyDataVer9(ByVal index As Integer)
        ElementConverterA(conv_buf, m_structReceiveOnce.Dummy, DataDirection.WindowsToController, index)
        ElementConverterA(conv_buf, m_structReceiveOnce.zero_pressure, DataDirection.WindowsToController, index)
        Dim i As Integer
        For i = 0 To (m_structReceiveOnce.relay_cards.Length - 1)
            ElementConverterA(conv_buf, m_structReceiveOnce.relay_cards(i), DataDirection.WindowsToController, index)
        Next
        ElementConverterA(conv_buf, m_structReceiveOnce.Pressure, DataDirection.WindowsToController, index)
        ElementConverterA(conv_buf, m_structReceiveOnce.reminder, DataDirection.WindowsToController, index)
        ElementConverterA(conv_buf, m_structReceiveOnce.temp, DataDirection.WindowsToController, index)
        ' A non-zero byte counts as True. Elements 6 and 7 are recorded as slots 7 and 8,
        ' one-based like RelayCard. Each call appends again, and this class clears the list only
        ' in its constructor.
        If m_structReceiveOnce.relay_cards(6) Then
            m_intArrayEmergencyCardSlotLocation.Add(7)
        End If
        If m_structReceiveOnce.relay_cards(7) Then
            m_intArrayEmergencyCardSlotLocation.Add(8)
        End If
    End Sub
    Private Sub CopyDataVer10(ByVal index As Integer)
        ' A fresh PCI is set up for version 10, filled in buffer order (local bus entries, 16
        ' relay card entries, the extension card) and only then stored in the structure.
        Dim pci1 As New PCI
        pci1.init(TableVersion.Ver10)
        ElementConverterA(conv_buf, pci1.LBus.RAIC11(0), DataDirection.WindowsToController, index)
        ElementConverterA(conv_buf, pci1.LBus.RAIC11(1), DataDirection.WindowsToController, index)
        ElementConverterA(conv_buf, pci1.LBus.RAOC8, DataDirection.WindowsToController, index)
        ElementConverterA(conv_buf, pci1.LBus.RDIC8, DataDirection.WindowsToController, index)
        ElementConverterA(conv_buf, pci1.LBus.RLCC4, DataDirection.WindowsToController, index)
        ElementConverterA(conv_buf, pci1.LBus.RALC2, DataDirection.WindowsToController, index)
        ElementConverterA(conv_buf, pci1.LBus.RPS, DataDirection.WindowsToController, index)
        ElementConverterA(conv_buf, pci1.LBus.BUS, DataDirection.WindowsToController, index)
        Dim i As Integer
        For i = 0 To 15
            ElementConverterA(conv_buf, pci1.IBus.Relays_Cards(i), DataDirection.WindowsToController, index)
        Next
        ElementConverterA(conv_buf, pci1.IBus.Extension_Card, DataDirection.WindowsToController, index)
        m_structReceiveOnce.pci = pci1
        ElementConverterA(conv_buf, m_structReceiveOnce.thermostat_temp, DataDirection.WindowsToController, index)
        ElementConverterA(conv_buf, m_structReceiveOnce.zero_pressure, DataDirection.WindowsToController, index)
        ElementConverterA(conv_buf, m_structReceiveOnce.reminder, DataDirection.WindowsToController, index)
        ' UpdateControllerPreferencesVariables sets this again after the tail returns.
        m_enumVentMode = m_structReceiveOnce.Vent_Mode

    End Sub

    Private Sub UpdateControllerPreferencesVariables()
        m_enumVentMode = m_structReceiveOnce.Vent_Mode
        m_enumNaturalVentilation = m_structReceiveOnce.C_Natural
        _PressureUnit = m_structReceiveOnce.Pressure_Unit
        capacity_unit = m_structReceiveOnce.Capacity_unit
        length_unit = m_structReceiveOnce.Length_Unit
        weight_unit = m_structReceiveOnce.Weight_Unit
        temp_unit = m_structReceiveOnce.Temp_Unit
    End Sub

    ''' <summary>
    ''' This table supplies no grid view; with an empty body the function returns False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    End Function

    ''' <summary>
    ''' Empty: this table sets up no grid rows or columns.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    ''' <summary>
    ''' Empty: no data table is filled from the structure.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    ''' <summary>
    ''' Empty: grid edits never reach the structure, and AbortTransmit is left as passed.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    ''' <summary>
    ''' Empty: no cell values are checked for this table.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
End Class
