' Holds a controller table's settings and readings, and converts pressure and air weight between
' controller values and display text. Most properties are plain field wrappers. List setters
' ignore Nothing or empty input and copy the items into a list of their own, while array setters
' keep the caller's array. Pressure_Convert scales raw readings through a fixed range that depends
' on ARM controller type. PressureToView and PressureToTransmit use two parallel six-slot tables
' indexed by the pressure unit. The grid and copy overrides have empty bodies.
Imports DalnoMex

Public Class cPlatinumPigsTable : Inherits cTable

#Region " MEMBERS "

    '
    ' MEMBERS
    '
    Protected m_objDtForDownGrid As System.Data.DataTable
    Protected m_enumVentMode As DalnoMex.VentMode
    Protected m_intSetTemperature As Short
    Protected m_enumPressureCardFailed As YES_NO
    Protected m_snlZeroPressure As Single
    Protected m_snlTargetPressure As Single
    Protected m_intArrayTemperatureSensors As New System.Collections.Generic.List(Of Int16)
    Protected m_snlArrayFeedInventory As Single()
    Protected m_enumArrayRelayStatus As DalnoMex.RelayStatus()
    Protected m_arrayAnalogOutputs As Object()
    Protected m_intArrayEmergencyCardSlotLocation As New System.Collections.Generic.List(Of Integer)
    Protected m_boolPlatinumVersion301AndUp As Boolean
    Protected m_boolArmControllerType As Boolean

    Protected _HumiditySensorsStatus() As DalnoMex.EXIST_STATUS

    Protected _NofAnalogInputCards As Integer

    Protected _RelaysCardInfo As List(Of Object)
    Protected m_boolFeedCycleInCycle As Boolean

    Protected m_enumCurveSelector As Integer
    Protected m_enumCurveSelectorBre As Integer

    '
    ' Platinum phase 2
    '
    Protected m_enumMinimumVentilation As YES_NO
    Protected m_enumNaturalVentilation As YES_NO
    Protected m_enumTunnelVentilation As YES_NO
    Protected m_enumLevelControl As Integer
    Protected m_intGrowingZone As Byte
    Protected m_intNumberOfSilos As Byte
    Protected m_boolSiloSelected As Boolean
    Protected m_enumListRelaySwitchCardType As List(Of SWITCHED_CARD_TYPE)
    Protected m_boolRePaint As Boolean

    ''' <summary>
    ''' Parallel to the format array below: the integer value of _PressureUnit picks one factor and
    ''' one format, so both arrays need six slots in matching order. A unit value outside 0 to 5
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Protected m_arraySngPressureFactor As Single() = {0.00999, 0.0040147, 1, 0.010197, 0.10197, 0}
    Protected m_arrayStrPressureDisplayFormat As String() = {"{0:0.000}", "{0:0.000}", "{0:0}", "{0:0.000}", "{0:0.00}", "{0:0}"}

    ''' <summary>
    ''' Holds the last result of PressureToView or PressureToTransmit; each call overwrites it.
    ''' </summary>
    Protected m_objConvertedValue As Object

#End Region

#Region " PROPERTIES "

    Public Property RePaint() As Boolean
        Get
            Return m_boolRePaint
        End Get
        Set(ByVal intValue As Boolean)
            m_boolRePaint = intValue
        End Set
    End Property

    Public Property ListRelaySwitchCardType() As List(Of SWITCHED_CARD_TYPE)
        Get
            Return m_enumListRelaySwitchCardType
        End Get
        Set(value As List(Of SWITCHED_CARD_TYPE))
            ' Nothing or an empty list leaves the current list as it is, so this setter cannot
            ' clear it. Items are copied into this object's own list, so later changes to the
            ' caller's list do not show here.
            If (value Is Nothing OrElse value.Count = 0) Then Return

            If (m_enumListRelaySwitchCardType Is Nothing) Then m_enumListRelaySwitchCardType = New List(Of SWITCHED_CARD_TYPE)

            m_enumListRelaySwitchCardType.Clear()

            For intCardIndex As Integer = 0 To value.Count - 1
                m_enumListRelaySwitchCardType.Add(value(intCardIndex))
            Next
        End Set
    End Property

    '
    ' Platinum phase 2
    '
    Public Property SiloSelected() As Boolean
        Get
            Return m_boolSiloSelected
        End Get
        Set(ByVal enumValue As Boolean)
            m_boolSiloSelected = enumValue
        End Set

    End Property
    Public Property NumberOfSilos() As Byte
        Get
            Return m_intNumberOfSilos
        End Get
        Set(ByVal enumValue As Byte)
            m_intNumberOfSilos = enumValue
        End Set
    End Property

    Public Property GrowingZone() As Byte
        Get
            Return m_intGrowingZone
        End Get
        Set(ByVal enumValue As Byte)
            m_intGrowingZone = enumValue
        End Set
    End Property
    Public Property LevelControl() As Integer
        Get
            Return m_enumLevelControl
        End Get
        Set(ByVal enumValue As Integer)
            m_enumLevelControl = enumValue
        End Set
    End Property

    Public Property MinimumVentilation() As YES_NO
        Get
            Return m_enumMinimumVentilation
        End Get
        Set(ByVal enumValue As YES_NO)
            m_enumMinimumVentilation = enumValue
        End Set
    End Property

    Public Property NaturalVentilation() As YES_NO
        Get
            Return m_enumNaturalVentilation
        End Get
        Set(ByVal enumValue As YES_NO)
            m_enumNaturalVentilation = enumValue
        End Set
    End Property

    Public Property TunnelVentilation() As YES_NO
        Get
            Return m_enumTunnelVentilation
        End Get
        Set(ByVal enumValue As YES_NO)
            m_enumTunnelVentilation = enumValue
        End Set
    End Property

    Public Property FeedCycleInCycle() As Boolean
        Get
            Return m_boolFeedCycleInCycle
        End Get
        Set(ByVal enumValue As Boolean)
            m_boolFeedCycleInCycle = enumValue
        End Set
    End Property

    Public Property CurveSelector() As Integer
        Get
            Return m_enumCurveSelector
        End Get
        Set(ByVal enumValue As Integer)
            m_enumCurveSelector = enumValue
        End Set
    End Property

    Public Property CurveSelectorBre() As Integer
        Get
            Return m_enumCurveSelectorBre
        End Get
        Set(ByVal enumValue As Integer)
            m_enumCurveSelectorBre = enumValue
        End Set
    End Property

    Public Property ArmControllerType() As Boolean
        Get
            Return m_boolArmControllerType
        End Get
        Set(ByVal enumValue As Boolean)
            m_boolArmControllerType = enumValue
        End Set
    End Property
    ''' <summary>
    ''' Stored as the imported enum but exposed as Byte. The setter casts without a range check, so
    ''' any byte value is kept.
    ''' </summary>
    Public Property VentMode() As Byte
        Get
            Return m_enumVentMode
        End Get
        Set(ByVal value As Byte)
            m_enumVentMode = CType(value, DalnoMex.VentMode)
        End Set
    End Property

    Public Property SetTemperature() As Int16
        Get
            Return m_intSetTemperature
        End Get
        Set(ByVal value As Int16)
            m_intSetTemperature = value
        End Set
    End Property

    Public Property PressureCardFailed() As YES_NO
        Get
            Return m_enumPressureCardFailed
        End Get
        Set(ByVal value As YES_NO)
            m_enumPressureCardFailed = value
        End Set
    End Property

    Public Property ZeroPressure() As Single
        Get
            Return m_snlZeroPressure
        End Get
        Set(ByVal value As Single)
            m_snlZeroPressure = value
        End Set
    End Property

    Public Overridable Property TargetPressure() As Single
        Get
            Return m_snlTargetPressure
        End Get
        Set(ByVal dblValue As Single)
            m_snlTargetPressure = dblValue
        End Set
    End Property

    Public Property TemperatureSensors() As System.Collections.Generic.List(Of Int16)
        Get
            Return m_intArrayTemperatureSensors
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of Int16))
            ' Same rule as ListRelaySwitchCardType: empty input is ignored, otherwise the list is
            ' cleared and refilled.
            If value Is Nothing OrElse value.Count = 0 Then Return

            If m_intArrayTemperatureSensors Is Nothing Then m_intArrayTemperatureSensors = New System.Collections.Generic.List(Of Int16)

            m_intArrayTemperatureSensors.Clear()

            For intCardIndex As Integer = 0 To value.Count - 1
                m_intArrayTemperatureSensors.Add(value(intCardIndex))
            Next

        End Set
    End Property

    Public Overridable Property FeedInventory() As Single()
        Get
            Return m_snlArrayFeedInventory
        End Get
        Set(ByVal value As Single())
            ' Only Nothing is rejected. The array itself is stored, so the caller and this table
            ' share it, and an empty array is accepted.
            If value Is Nothing Then Return
            m_snlArrayFeedInventory = value
        End Set
    End Property

    Public Property RelayStatus() As DalnoMex.RelayStatus()
        Get
            Return m_enumArrayRelayStatus
        End Get
        Set(ByVal value As DalnoMex.RelayStatus())
            ' Unlike the list properties, RelayStatus, AnalogOutputs and HumiditySensorsStatus
            ' store whatever is passed, including Nothing.
            m_enumArrayRelayStatus = value
        End Set
    End Property

    Public Property AnalogOutputs() As Object()
        Get
            Return m_arrayAnalogOutputs

        End Get
        Set(ByVal value As Object())
            m_arrayAnalogOutputs = value
        End Set
    End Property

    Public Overridable Property EmergencyCardSlotLocation() As System.Collections.Generic.List(Of Integer)
        Get
            Return m_intArrayEmergencyCardSlotLocation
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of Integer))
            If value Is Nothing OrElse value.Count = 0 Then Return

            If m_intArrayEmergencyCardSlotLocation Is Nothing Then m_intArrayEmergencyCardSlotLocation = New System.Collections.Generic.List(Of Integer)

            m_intArrayEmergencyCardSlotLocation.Clear()

            For intCardIndex As Integer = 0 To value.Count - 1
                m_intArrayEmergencyCardSlotLocation.Add(value(intCardIndex))
            Next

        End Set
    End Property

    Public Property PlatinumVersion301AndUp() As Object
        Get
            Return m_boolPlatinumVersion301AndUp
        End Get
        Set(ByVal value As Object)
            ' CBool turns non-zero numbers into True, reads strings such as "True", and turns
            ' Nothing into False. A value it cannot convert throws InvalidCastException.
            m_boolPlatinumVersion301AndUp = CBool(value)
        End Set
    End Property

    Public Property HumiditySensorsStatus() As DalnoMex.EXIST_STATUS()
        Get
            Return _HumiditySensorsStatus
        End Get
        Set(ByVal value As DalnoMex.EXIST_STATUS())
            _HumiditySensorsStatus = value
        End Set
    End Property

    Public Property NofAnalogInputCards() As Integer
        Get
            Return _NofAnalogInputCards
        End Get
        Set(ByVal value As Integer)
            _NofAnalogInputCards = value
        End Set
    End Property

    Public Property RelaysCardInfo() As List(Of Object)
        Get
            Return _RelaysCardInfo
        End Get
        Set(ByVal value As List(Of Object))
            ' The new list holds the same element references as the caller's list; only the list
            ' object is separate.
            If value Is Nothing OrElse value.Count = 0 Then Return

            If _RelaysCardInfo Is Nothing Then _RelaysCardInfo = New List(Of Object)

            _RelaysCardInfo.Clear()

            For intCardIndex As Integer = 0 To value.Count - 1
                _RelaysCardInfo.Add(value(intCardIndex))
            Next
        End Set
    End Property
#End Region

#Region " METHODS "

    ''' <summary>
    ''' ValueToPresent is a Single, so each formatted string is converted back to a number.
    ''' FractionFormat therefore only rounds the value to its digits. Transmit multiplies by
    ''' 2.2046 for Kg and receive divides by it, so the two directions undo each other. Example:
    ''' receive in Kg with CapacityToView giving 10 returns 10 / 2.2046, rounded to 4.54. A
    ''' weight unit other than Lb or Kg returns 0.
    ''' </summary>
    Protected Function AirWeightConvertor(ByVal value As Single, ByVal dataDirection As DataDirection, Optional ByVal FractionFormat As String = "{0:0.00}") As Single

        Dim WeightInLbs As Single
        Dim ValueToPresent As Single

        Select Case dataDirection

            Case DalnoMex.DataDirection.TransmitDirection
                WeightInLbs = CapacityToTransmit(value)

                Select Case Me.Weight_Unit
                    Case WeightUnits.Lb
                        ' Assigning the formatted string to a Single parses it with the current
                        ' culture's number settings, so the value keeps only the digits the format
                        ' allowed.
                        ValueToPresent = String.Format(FractionFormat, WeightInLbs)

                    Case WeightUnits.Kg
                        ValueToPresent = String.Format(FractionFormat, WeightInLbs * 2.2046)

                End Select

            Case DalnoMex.DataDirection.ReceiveDirection
                WeightInLbs = CapacityToView(value)

                Select Case Me.Weight_Unit
                    Case WeightUnits.Lb
                        ValueToPresent = String.Format(FractionFormat, WeightInLbs)

                    Case WeightUnits.Kg
                        ValueToPresent = String.Format(FractionFormat, WeightInLbs / 2.2046)

                End Select

        End Select

        Return ValueToPresent

    End Function

    Public Overrides Function Pressure_Convert(Pressure As Single, Zero_Press As Single, convert As Single) As Object

        Dim converted As Object
        Dim convert_val As Single
        Dim display_format As String = "{0:0}"
        Dim resolution As String = "0"
        ' Raw readings are scaled against this span. ARM controllers use 679, so the same raw
        ' value reads about 1.31 times higher there.
        Dim PressureRange As Integer = 890

        If (m_boolArmControllerType) Then
            PressureRange = 679
        End If


        ' Units not listed keep convert_val at 0 and format "{0:0}", so a device reading for them
        ' comes out as "0".
        Select Case Me._PressureUnit

            Case PressureUnits.psi
                convert_val = 2.49F
                display_format = "{0:0.000}"

            Case PressureUnits.inchWC
                convert_val = 1.0F
                display_format = "{0:0.000}"

            Case PressureUnits.kg_sqCm
                convert_val = 249.08F
                display_format = "{0:0}"

            Case PressureUnits.mbar
                convert_val = 2.54F
                display_format = "{0:0.000}"

            Case PressureUnits.mmHg
                convert_val = 25.4F
                display_format = "{0:0.00}"

        End Select

        If convert = 1 Then     ' device to pc   data from BMS
            ' Device to PC: the raw value is clamped to 0 through 1023 - Zero_Press and then
            ' scaled. With inchWC on a non-ARM controller, raw 445 gives 445 * 0.41 / 890 = 0.205,
            ' shown as "0.205". Zero_Press only lowers the ceiling; it is not subtracted from the
            ' reading.
            If Pressure < 0 Then Pressure = 0 Else If (Pressure > 1023 - Zero_Press) Then Pressure = 1023 - Zero_Press


            converted = Pressure * 0.41 / PressureRange * convert_val

        ElseIf convert = 2 Then ' pressure unit  dont convert 
            ' Passes the value through unchanged, but it is still formatted with the unit's
            ' display format below.
            converted = Pressure

        Else
            ' Any other convert value runs the reverse. The value is capped so that value /
            ' convert_val is at most 0.41, then mapped back to raw: 0.205 inchWC gives 0.205 * 890
            ' / 0.41 = 445. That is shown as "445.000" because the same display format applies.
            If Pressure < 0 Then Pressure = 0 Else If (Pressure / convert_val > 0.41) Then Pressure = CSng(0.41 * convert_val)
            converted = Pressure / convert_val * PressureRange / 0.41

        End If

        ' The result is always formatted text boxed in Object, never a number.
        converted = String.Format(display_format, converted)

        Return converted

    End Function

    Public Overridable Function PressureToView(ByVal Pressure As Single) As Object

        ' Unit slot 0 with 100 gives 100 * 0.00999 = 0.999, shown as "0.999". Slot 2 keeps the
        ' value, and "{0:0}" rounds it to a whole number.
        m_objConvertedValue = Pressure * m_arraySngPressureFactor(CInt(_PressureUnit))
        Return String.Format(m_arrayStrPressureDisplayFormat(CInt(_PressureUnit)), m_objConvertedValue)

    End Function

    Public Overridable Function PressureToTransmit(ByVal Pressure As Single) As Object

        ' Inverse of PressureToView for the same slot, dividing instead of multiplying. Slot 5
        ' holds factor 0, and Single division by zero gives infinity or NaN rather than an
        ' exception.
        m_objConvertedValue = Pressure / m_arraySngPressureFactor(CInt(_PressureUnit))

        Return String.Format(m_arrayStrPressureDisplayFormat(CInt(_PressureUnit)), m_objConvertedValue)
    End Function

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    End Sub

    ''' <summary>
    ''' These overrides have empty bodies, so calling them on this class does nothing.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

    End Sub

    ''' <summary>
    ''' The empty body returns False, the default Boolean value.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub

#End Region

End Class
