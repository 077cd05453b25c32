' Holds a receive-once settings table that is copied to or from the shared conversion buffer in a
' fixed field order and then decoded into the inherited enum state. InitializeTable must run
' before anything else: it picks the per-group array size from the table version and creates the
' raw record. CopyData then dispatches on the version, and Ver2 appends the temperature unit and
' fan fields after the Ver1 layout. After every copy, ParseReceiveOnceData folds each "_V" smart
' type onto its base type and rebuilds the analog output list. Properties hand out copies of the
' record's arrays and lists.
Imports SolnoLio
Imports DalnoMex
Imports DeviceManager

Public Class ReceiveOnce
    Inherits cSmartTable

#Region " Struct "

    ''' <summary>
    ''' Raw record whose arrays have fixed sizes: 10 relay IDs, 4 analog output functions, and
    ''' TOTAL_DEVICES_GROUPS group counts.
    ''' </summary>
    Private Class structReceiveOnce

        Public RelaysDevicesID(9) As Integer

        ''' <summary>
        ''' Sized when the record is constructed, so it has 11 entries under Ver1 and 12 under Ver2
        ''' only if TOTAL_DEVICES_GROUPS was set first.
        ''' </summary>
        Public TotalDevicesInGroup(TOTAL_DEVICES_GROUPS - 1) As Integer

        Public AnalogOutputFunction(3) As Short

        Public SmartType As Byte

        Public SmartCurve As Byte

        Public VentMode As Byte

        Public TemperatureSensor3Functionality As Byte

        Public AllowNatural As Byte

        Public EmptyHouse As Byte

        Public IsHumEnable As Byte

        ''' <summary>
        ''' Only the Ver2 layout fills this and the next field; under Ver1 both stay 0.
        ''' </summary>
        Public Temp_Unit As Byte

        Public Var_Fan_By As Byte

    End Class

#End Region ' Struct

    ''' <summary>
    ''' Nothing until InitializeTable creates it, so InitializeTable must precede CopyData and the
    ''' properties.
    ''' </summary>
    Private m_structReceiveOnce As structReceiveOnce

    Public Sub New()

        m_intTableCommandID = 12

        ' Adds one zero IO type per DevicesGroups value, independent of the table version.
        For Each groupenum As DevicesGroups In [Enum].GetValues(GetType(DevicesGroups))
            m_intDevicesGroupIOType.Add(0)
        Next

        ' Each "_V" variant gets the same relay count as its base type, e.g. SmartDX and SmartDX_V
        ' both map to 6.
        m_listIntNOFRelayForType.Add(SmartType.SmartCool, 4)
        m_listIntNOFRelayForType.Add(SmartType.SmartCool_V, 4)
        m_listIntNOFRelayForType.Add(SmartType.SmartDX, 6)
        m_listIntNOFRelayForType.Add(SmartType.SmartDX_V, 6)
        m_listIntNOFRelayForType.Add(SmartType.SmartViewA, 8)
        m_listIntNOFRelayForType.Add(SmartType.SmartViewA_V, 8)
        m_listIntNOFRelayForType.Add(SmartType.VSDV, 10)
        m_listIntNOFRelayForType.Add(SmartType.VSDV_V, 10)

    End Sub

#Region " Properties "

    Public ReadOnly Property TempUnitSetup() As TempUnits
        Get
            ' Converts the raw byte to TempUnits; under Ver1 this is the default 0.
            TempUnitSetup = m_structReceiveOnce.Temp_Unit
        End Get
    End Property

    Public ReadOnly Property TotalDevicesInGroup() As List(Of Integer)
        Get
            ' A new list is built from the array, so callers cannot write back into the record.
            TotalDevicesInGroup = New List(Of Integer)(m_structReceiveOnce.TotalDevicesInGroup)
        End Get
    End Property

    Private m_intDevicesGroupIOType As New List(Of enumIOType)
    Public ReadOnly Property DevicesGroupIOType() As List(Of enumIOType)
        Get
            DevicesGroupIOType = New List(Of enumIOType)(m_intDevicesGroupIOType)
        End Get
    End Property

    Public ReadOnly Property RelaysDevicesID() As List(Of Integer)
        Get
            RelaysDevicesID = New List(Of Integer)(m_structReceiveOnce.RelaysDevicesID)
        End Get
    End Property

#End Region ' Properties

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Must come before the record is created, because the record reads TOTAL_DEVICES_GROUPS to
        ' size its group array.
        Select Case m_enumTableVersion

            Case TableVersion.Ver1
                TOTAL_DEVICES_GROUPS = 11
            Case TableVersion.Ver2
                TOTAL_DEVICES_GROUPS = 12

        End Select

        ' A fresh record discards values from any earlier copy.
        m_structReceiveOnce = New structReceiveOnce

    End Sub

    Private Sub ParseReceiveOnceData()
        m_enumSmartType = m_structReceiveOnce.SmartType
        ' Keeps the raw type before the "_V" fold below changes m_enumSmartType.
        m_enumOriginalSmartType = m_structReceiveOnce.SmartType

        Select Case m_enumSmartType
            Case DalnoMex.SmartType.VSDV_V, DalnoMex.SmartType.SmartViewA_V, DalnoMex.SmartType.SmartDX_V, DalnoMex.SmartType.SmartCool_V
                ' Subtracting 1 requires each "_V" value to sit directly after its base value,
                ' e.g. VSDV_V becomes VSDV.
                m_enumSmartType -= 1
        End Select

        m_enumSmartCurve = m_structReceiveOnce.SmartCurve
        m_enumVentMode = m_structReceiveOnce.VentMode
        m_enumTemperatureSensor3Function = m_structReceiveOnce.TemperatureSensor3Functionality
        m_enumAllowNatural = m_structReceiveOnce.AllowNatural
        m_enumEmptyHouse = m_structReceiveOnce.EmptyHouse
        m_enumIsHumEnable = m_structReceiveOnce.IsHumEnable
        ' Ver1 records carry no unit or fan fields, so the current values are left as they were.
        If Table_Version = TableVersion.Ver2 Then
            temp_unit = m_structReceiveOnce.Temp_Unit
            m_enumTempUnit = m_structReceiveOnce.Temp_Unit
            m_enumVarFanBy = m_structReceiveOnce.Var_Fan_By
        End If

        ' Clearing the list and the TRIAC flag first stops a previous parse from leaving stale
        ' entries; the flag ends True if any of the 4 outputs is TRIAC.
        m_listEnumAnalogOutputsFunctions.Clear()
        m_boolIsTriac = False
        For i As Integer = 0 To m_structReceiveOnce.AnalogOutputFunction.Length - 1
            Dim AOType = CType(m_structReceiveOnce.AnalogOutputFunction(i), Analog_Outputs)
            If AOType = Analog_Outputs.TRIAC Then m_boolIsTriac = True
            m_listEnumAnalogOutputsFunctions.Add(AOType)
        Next


    End Sub

    ''' <summary>
    ''' For any version other than Ver1 or Ver2, nothing is copied and nothing is parsed.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = TableVersion.Ver1 Then
            CopyDataVer1(data_direction)
        ElseIf Table_Version = TableVersion.Ver2 Then
            CopyDataVer2(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim i As Integer
        ' Every call gets the same index with no increment here, so the order of the calls fixes
        ' the field order in conv_buf.
        Dim ci As Integer = 1   'Conv Index

        For i = 0 To m_structReceiveOnce.RelaysDevicesID.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.RelaysDevicesID(i), data_direction, ci)
        Next

        For i = 0 To m_structReceiveOnce.TotalDevicesInGroup.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.TotalDevicesInGroup(i), data_direction, ci)
        Next

        For i = 0 To m_structReceiveOnce.AnalogOutputFunction.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.AnalogOutputFunction(i), data_direction, ci)
        Next

        ' Scalars follow the three arrays in this exact order, and reordering them changes the
        ' buffer layout.
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.SmartType, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.SmartCurve, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.VentMode, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.TemperatureSensor3Functionality, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.AllowNatural, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.EmptyHouse, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.IsHumEnable, data_direction, ci)

        ' Parsing runs after every copy, whatever the data direction.
        ParseReceiveOnceData()

    End Sub

    ''' <summary>
    ''' Matches the Ver1 layout up to IsHumEnable, but with the 12-entry group array and two
    ''' trailing bytes.
    ''' </summary>
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)

        Dim i As Integer
        Dim ci As Integer = 1   'Conv Index

        For i = 0 To m_structReceiveOnce.RelaysDevicesID.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.RelaysDevicesID(i), data_direction, ci)
        Next

        For i = 0 To m_structReceiveOnce.TotalDevicesInGroup.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.TotalDevicesInGroup(i), data_direction, ci)
        Next

        For i = 0 To m_structReceiveOnce.AnalogOutputFunction.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.AnalogOutputFunction(i), data_direction, ci)
        Next

        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.SmartType, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.SmartCurve, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.VentMode, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.TemperatureSensor3Functionality, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.AllowNatural, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.EmptyHouse, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.IsHumEnable, data_direction, ci)
        ' Ver2-only fields come after all Ver1 fields, so Ver1 offsets stay unchanged.
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.Temp_Unit, data_direction, ci)
        Utilities.ElementConverterA(conv_buf, m_structReceiveOnce.Var_Fan_By, data_direction, ci)

        ParseReceiveOnceData()

    End Sub


End Class
