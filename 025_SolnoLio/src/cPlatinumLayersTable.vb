' Holds controller settings and readings such as ventilation modes, set temperature, pressures,
' sensors, relay status and feed inventory. It converts weights and pressures between controller
' values and the user's chosen units. Most members are plain properties; the list-typed setters
' copy items into a list this class keeps, while the array-typed setters store the caller's array.
' AirWeightConvertor and Pressure_Convert choose a factor from the current unit, scale in one
' direction or the other, and round the result by formatting it with a display pattern.
' PressureToView and PressureToTransmit do the same from two parallel lookup arrays indexed by
' _PressureUnit, and the table overrides of cTable do nothing here.
Imports DalnoMex

Public Class cPlatinumLayersTable
    Inherits cTable

#Region "Platinum Variables"
    Protected m_objDtForDownGrid As DataTable
    Protected m_enumVentMode As VentMode
    Protected m_intSetTemperature As Short
    Protected m_enumPressureCardFailed As YES_NO
    Protected m_snlZeroPressure As Single
    Protected m_snlTargetPressure As Single
    ''' <summary>
    ''' Starts as an empty list; the TemperatureSensors setter refills this same instance rather
    ''' than replacing it.
    ''' </summary>
    Protected m_intArrayTemperatureSensors As New List(Of Short)
    ''' <summary>
    ''' Unlike the list fields, this array is stored by reference by its setter.
    ''' </summary>
    Protected m_snlArrayFeedInventory() As Single
    Protected m_enumArrayRelayStatus() As RelayStatus
    Protected m_arrayAnalogOutputs() As Object
    Protected m_intArrayEmergencyCardSlotLocation As New List(Of Integer)
    ''' <summary>
    ''' Backs PlatinumVersion301AndUp, whose Object value is converted to Boolean on assignment.
    ''' </summary>
    Protected m_boolPlatinumVersion301AndUp As Boolean
    Protected m_boolArmControllerType As Boolean
    Protected _HumiditySensorsStatus() As EXIST_STATUS
    Protected _NofAnalogInputCards As Integer
    Protected _RelaysCardInfo As List(Of Object)

    'below is same as Legacy:
    Protected m_boolFeedCycleInCycle As Boolean
    Protected m_enumCurveSelector As Integer
    Protected m_enumCurveSelectorBre As Integer
    Protected m_enumFeedByQuantity As Byte
    Protected m_enumMinimumVentilation As YES_NO
    Protected m_enumNaturalVentilation As YES_NO
    Protected m_enumTunnelVentilation As YES_NO
    Protected m_enumLevelControl As Integer
    Protected m_intGrowingZone As Byte
    Protected m_intNumberOfSilos As Byte
    Protected m_boolSiloSelected As Boolean
    Protected m_enumListRelaySwitchCardType As List(Of SWITCHED_CARD_TYPE)
    Protected m_boolRePaint As Boolean
    'end same as Legacy
#End Region

#Region "Platinum Proparties"
    Public Property RePaint() As Boolean
        Get
            Return m_boolRePaint
        End Get
        Set(ByVal value As Boolean)
            m_boolRePaint = value
        End Set
    End Property

    Public Property ListRelaySwitchCardType() As List(Of SWITCHED_CARD_TYPE)
        Get
            Return m_enumListRelaySwitchCardType
        End Get
        Set(ByVal Values As List(Of SWITCHED_CARD_TYPE))
            ' A null or empty list is ignored and the previous contents stay; otherwise the items
            ' are copied into the existing list, so callers holding the list from the getter see
            ' the new items.
            If Values Is Nothing OrElse Values.Count = 0 Then Exit Property
            If m_enumListRelaySwitchCardType Is Nothing Then m_enumListRelaySwitchCardType = New List(Of SWITCHED_CARD_TYPE)
            m_enumListRelaySwitchCardType.Clear()
            For i As Integer = 0 To Values.Count - 1
                m_enumListRelaySwitchCardType.Add(Values.Item(i))
            Next
        End Set
    End Property

    Public Property SiloSelected() As Boolean
        Get
            Return m_boolSiloSelected
        End Get
        Set(ByVal value As Boolean)
            m_boolSiloSelected = value
        End Set
    End Property

    Public Property NumberOfSilos() As Byte
        Get
            Return m_intNumberOfSilos
        End Get
        Set(ByVal value As Byte)
            m_intNumberOfSilos = value
        End Set
    End Property

    Public Property GrowingZone() As Byte
        Get
            Return m_intGrowingZone
        End Get
        Set(ByVal value As Byte)
            m_intGrowingZone = value
        End Set
    End Property
    Public Property LevelControl() As Integer
        Get
            Return m_enumLevelControl
        End Get
        Set(ByVal value As Integer)
            m_enumLevelControl = value
        End Set
    End Property
    Public Property MinimumVentilation() As YES_NO
        Get
            Return m_enumMinimumVentilation
        End Get
        Set(ByVal value As YES_NO)
            m_enumMinimumVentilation = value
        End Set
    End Property

    Public Property NaturalVentilation() As YES_NO
        Get
            Return m_enumNaturalVentilation
        End Get
        Set(ByVal value As YES_NO)
            m_enumNaturalVentilation = value
        End Set
    End Property

    Public Property TunnelVentilation() As YES_NO
        Get
            Return m_enumTunnelVentilation
        End Get
        Set(ByVal value As YES_NO)
            m_enumTunnelVentilation = value
        End Set
    End Property
    Public Property FeedCycleInCycle() As Boolean
        Get
            Return m_boolFeedCycleInCycle
        End Get
        Set(ByVal value As Boolean)
            m_boolFeedCycleInCycle = value
        End Set
    End Property

    Public Property CurveSelector() As Integer
        Get
            Return m_enumCurveSelector
        End Get
        Set(ByVal Value As Integer)
            m_enumCurveSelector = Value
        End Set
    End Property

    Public Property CurveSelectorBre() As Integer
        Get
            Return m_enumCurveSelectorBre
        End Get
        Set(ByVal Value As Integer)
            m_enumCurveSelectorBre = Value
        End Set
    End Property

    Public Property FeedByQuantity() As Byte
        Get
            Return m_enumFeedByQuantity
        End Get
        Set(ByVal Value As Byte)
            m_enumFeedByQuantity = Value
        End Set
    End Property

    Public Property ArmControllerType() As Boolean
        Get
            Return m_boolArmControllerType
        End Get
        Set(ByVal Value As Boolean)
            m_boolArmControllerType = Value
        End Set
    End Property

    Public Property VentMode() As Byte
        Get
            ' Stored as the VentMode enum but read and written as a Byte through conversion.
            Return CByte(m_enumVentMode)
        End Get
        Set(ByVal Value As Byte)
            m_enumVentMode = Value
        End Set
    End Property
    Public Property SetTemperature() As Short
        Get
            Return m_intSetTemperature
        End Get
        Set(ByVal Value As Short)
            m_intSetTemperature = Value
        End Set
    End Property
    Public Property PressureCardFailed() As YES_NO
        Get
            Return m_enumPressureCardFailed
        End Get
        Set(ByVal Value As YES_NO)
            m_enumPressureCardFailed = Value
        End Set
    End Property
    Public Property ZeroPressure() As Single
        Get
            Return m_snlZeroPressure
        End Get
        Set(ByVal Value As Single)
            m_snlZeroPressure = Value
        End Set
    End Property
    Public Overridable Property TargetPressure() As Single
        Get
            Return m_snlTargetPressure
        End Get
        Set(ByVal Value As Single)
            m_snlTargetPressure = Value
        End Set
    End Property

    Public Property TemperatureSensors() As List(Of Short)
        Get
            Return m_intArrayTemperatureSensors
        End Get
        Set(ByVal Values As List(Of Short))
            If Values Is Nothing OrElse Values.Count = 0 Then Exit Property
            ' Same copy-in rule as ListRelaySwitchCardType: null or empty input leaves the sensor
            ' list unchanged.
            If m_intArrayTemperatureSensors Is Nothing Then m_intArrayTemperatureSensors = New List(Of Short)
            m_intArrayTemperatureSensors.Clear()
            For i As Integer = 0 To Values.Count - 1
                m_intArrayTemperatureSensors.Add(Values.Item(i))
            Next
        End Set
    End Property
    Public Overridable Property FeedInventory() As Single()
        Get
            Return m_snlArrayFeedInventory
        End Get
        Set(ByVal Values() As Single)
            ' Only a null array is ignored; an empty array replaces the current one, and the
            ' caller's array itself is kept.
            If Values Is Nothing Then Exit Property
            m_snlArrayFeedInventory = Values
        End Set
    End Property
    Public Property RelayStatus() As RelayStatus()
        Get
            Return m_enumArrayRelayStatus
        End Get
        Set(ByVal Values() As RelayStatus)
            ' Accepts Nothing, unlike the list setters.
            m_enumArrayRelayStatus = Values
        End Set
    End Property
    Public Property AnalogOutputs() As Object()
        Get
            Return m_arrayAnalogOutputs
        End Get
        Set(ByVal Values() As Object)
            m_arrayAnalogOutputs = Values
        End Set
    End Property
    Public Overridable Property EmergencyCardSlotLocation() As List(Of Integer)
        Get
            Return m_intArrayEmergencyCardSlotLocation
        End Get
        Set(ByVal Values As List(Of Integer))
            ' Same copy-in rule as the other list setters.
            If Values Is Nothing OrElse Values.Count = 0 Then Exit Property
            If m_intArrayEmergencyCardSlotLocation Is Nothing Then m_intArrayEmergencyCardSlotLocation = New List(Of Integer)
            m_intArrayEmergencyCardSlotLocation.Clear()
            For i As Integer = 0 To Values.Count - 1
                m_intArrayEmergencyCardSlotLocation.Add(Values.Item(i))
            Next
        End Set
    End Property
    Public Property PlatinumVersion301AndUp() As Object
        Get
            Return m_boolPlatinumVersion301AndUp
        End Get
        Set(ByVal value As Object)
            ' An Object that cannot be converted to Boolean throws InvalidCastException at this
            ' assignment.
            m_boolPlatinumVersion301AndUp = value
        End Set
    End Property
    Public Property HumiditySensorsStatus() As EXIST_STATUS()
        Get
            Return _HumiditySensorsStatus
        End Get
        Set(ByVal Value As EXIST_STATUS())
            _HumiditySensorsStatus = Value
        End Set
    End Property
    Public Property NofAnalogInputCards() As Integer
        Get
            Return _NofAnalogInputCards
        End Get
        Set(ByVal Value As Integer)
            _NofAnalogInputCards = Value
        End Set
    End Property
    Public Property RelaysCardInfo() As List(Of Object)
        Get
            Return _RelaysCardInfo
        End Get
        Set(ByVal Values As List(Of Object))
            If Values Is Nothing OrElse Values.Count = 0 Then Exit Property
            If _RelaysCardInfo Is Nothing Then _RelaysCardInfo = New List(Of Object)
            _RelaysCardInfo.Clear()
            For i As Integer = 0 To Values.Count - 1
                _RelaysCardInfo.Add(Values.Item(i))
            Next
        End Set
    End Property

#End Region


#Region "Platinum Methods"

    'Platinum Methods
    Protected Function AirWeightConvertor(ByVal value As Single, ByVal data_direction As DataDirection, Optional ByVal FractionFormat As String = "{0:0.00}") As Single

        'BY DEFAULT CONVETER IS KG

        Dim KiloValue As Single 'THE WEIGHT READING CONVERTED(IF NEEDS TO BE, REGARDING THE RESPECTIVE UNIT) INTO KG
        Dim NewValue As Single 'THE WEIGHT READING PASSED FURTHER AFTER BEING UNIT CONVERTED 
        ' The result is built by formatting with FractionFormat and converting the string back to
        ' Single, which rounds it: with the default pattern, 5.678 becomes 5.68.
        Select Case data_direction
            Case DataDirection.CONTROLLER_TO_PC
                ' CapacityToView is applied before any unit change.
                KiloValue = CapacityToView(value)

                ' Any unit other than the two cases below leaves NewValue at 0, so 0 is returned.
                Select Case weight_unit

                    Case WeightUnits.Kilograms
                        'NO NEED FOR UNIT CONVERSION, LEFT DEFAULT TO CONTROLLER0S VALUE

                        'THE KiloValue ARE ALWAYS AT KILO UNIT SINCE THE CONTROLER KEEPS AND TRANSMIT ONLY KILOGRAM VALUES
                        NewValue = String.Format(FractionFormat, KiloValue)

                    Case WeightUnits.PoundsForQuantity
                        'WE CONVERT TARGET TO LB
                        NewValue = String.Format(FractionFormat, (KiloValue / 2.2026))

                End Select

            Case DataDirection.PC_TO_CONTROLLER
                'THE KiloValue(THE TOTAL WEIGHT VALUE TO BE PASSED INTO THE mcu) = SCREEN TARGET WEIGHT 

                KiloValue = CapacityToTransmit(value)

                Select Case weight_unit


                    Case WeightUnits.Kilograms
                        'NO NEED FOR UNIT CONVERSION, LEFT DEFAULT TO CONTROLLER0S VALUE

                        'THE KiloValue ARE ALWAYS AT KILO UNIT SINCE THE CONTROLER KEEPS AND TRANSMIT ONLY KILOGRAM VALUES
                        NewValue = String.Format(FractionFormat, KiloValue)
                    Case WeightUnits.PoundsForQuantity
                        'THE KiloValue ARE ALWAYS AT KILO UNIT SINCE THE CONTROLER KEEPS AND TRANSMIT ONLY KILOGRAM VALUES
                        NewValue = String.Format(FractionFormat, (KiloValue * 2.2026))

                End Select

        End Select

        Return NewValue
    End Function
    Public Overrides Function Pressure_Convert(ByVal Pressure As Single, ByVal Zero_Press As Single, ByVal convert As Single) As Object
        Dim objConvertedPressure As Object
        Dim m_sngFactor As Single
        Dim strDisplayFormat As String = "{0:0}"
        Dim minimum As String = "0"
        ' Divisor used in both directions: 890 by default and 679 when m_boolArmControllerType is
        ' set.
        Dim PT_RL_LENGTH As Integer = 890
        If m_boolArmControllerType Then
            PT_RL_LENGTH = 679
        End If


        ' Each listed unit sets a factor and a display pattern; an unlisted unit leaves the factor
        ' at 0 and the pattern at "{0:0}".
        Select Case _PressureUnit
            Case PressureUnits.mBar
                m_sngFactor = 2.49
                strDisplayFormat = "{0:0.000}"
            Case PressureUnits.InchWg
                m_sngFactor = 1
                strDisplayFormat = "{0:0.000}"
            Case PressureUnits.Pascal
                m_sngFactor = 249.08
                strDisplayFormat = "{0:0}"
            Case PressureUnits.Cmwg
                m_sngFactor = 2.54
                strDisplayFormat = "{0:0.000}"
            Case PressureUnits.MmWg
                m_sngFactor = 25.4
                strDisplayFormat = "{0:0.00}"
        End Select

        ' convert is a Single compared against DataDirection values, so the direction is chosen
        ' numerically.
        If convert = DataDirection.CONTROLLER_TO_PC Then
            'Convert from 10 bit
            If Pressure < 0.0 Then
                Pressure = 0
            ElseIf Pressure > (1023 - Zero_Press) Then
                Pressure = 1023 - Zero_Press
            End If

            ' Readings are first clamped to the range 0 through 1023 minus Zero_Press; Zero_Press
            ' only limits that range and is not subtracted. With InchWg and the default divisor,
            ' 100 gives 100 * 0.41 / 890 = 0.0461, shown as "0.046".
            objConvertedPressure = (Pressure * 0.41 / PT_RL_LENGTH * m_sngFactor)
        ElseIf convert = DataDirection.REAL_BYTERON_VALUE Then
            ' Passes the value through unscaled, though it is still formatted with the unit's
            ' pattern below.
            objConvertedPressure = Pressure
        Else
            'TRANSFORM FROM UNIT TO 10 BIT
            If Pressure < 0.0 Then
                Pressure = 0
            ElseIf Pressure / m_sngFactor > 0.41 Then
                Pressure = 0.41 * m_sngFactor
            End If
            ' The input is clamped to the range 0 through 0.41 times the factor, then scaled the
            ' other way: 0.05 InchWg gives 0.05 * 890 / 0.41 = 108.54, formatted as "108.537" by
            ' the InchWg pattern.
            objConvertedPressure = Pressure / m_sngFactor * PT_RL_LENGTH / 0.41

        End If

        ' Every branch returns a formatted string rather than a number, so callers receive text.
        objConvertedPressure = String.Format(strDisplayFormat, objConvertedPressure)
        Return objConvertedPressure
    End Function

    Public Overridable Overloads Function PressureToView(ByVal Pressure As Single) As Object
        ' Multiplies by the factor at index _PressureUnit and formats with the pattern at the same
        ' index: at index 0, 100 becomes 0.999, shown as "0.999".
        m_objConvertedValue = Pressure * m_arraySngPressureFactor(_PressureUnit)
        Return (String.Format(m_arrayStrPressureDisplayFormat(_PressureUnit), m_objConvertedValue))
    End Function

    Public Overridable Overloads Function PressureToTransmit(ByVal Pressure As Single) As Object
        ' The inverse of PressureToView, dividing by the same factor; both methods overwrite
        ' m_objConvertedValue with their latest result.
        m_objConvertedValue = Pressure / m_arraySngPressureFactor(_PressureUnit)
        Return (String.Format(m_arrayStrPressureDisplayFormat(_PressureUnit), m_objConvertedValue))
    End Function

    ''' <summary>
    ''' Parallel arrays of six entries; a _PressureUnit outside 0 to 5 makes the two methods above
    ''' throw IndexOutOfRangeException.
    ''' </summary>
    Protected m_arraySngPressureFactor() As Single = {0.00999, 0.0040147, 1.0, 0.010197, 0.10197, 0.0}
    Protected m_arrayStrPressureDisplayFormat() As String = {"{0:0.000}", "{0:0.000}", "{0:0}", "{0:0.000}", "{0:0.00}", "{0:0}"}
    Protected m_objConvertedValue As Object
#End Region

#Region "Platinum Overridden Methods"
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' Only the base initialization runs; nothing is added to it here.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects) 'parent first

    End Sub

    ''' <summary>
    ''' This override and the ones below carry no behavior here; PrepareGridForDisplay returns
    ''' False, the default for a Function that sets no value.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
#End Region

End Class
