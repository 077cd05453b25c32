' Holds controller settings and live state for the derived controller tables as plain fields
' behind properties, and converts air weight and pressure between controller values and display
' text. Setters for list properties copy the incoming elements into the table's own list and
' ignore a null or empty value, so the previous contents stay. InitializeTable runs the base
' initialization before it builds localized on/off and temperature/min-vent text lists from
' Language. The pressure helpers take their unit from _PressureUnit and the air-weight helper from
' weight_unit, and both round by formatting the result as text.
Imports DalnoMex

Public Class cPlatinumTable
    Inherits cEmptyTable
#Region "Properties"

    Protected m_objDtForDownGrid As DataTable
    Protected m_enumVentMode As DalnoMex.VentMode
    Protected m_intSetTemperature As Single

    '<------ ALARM CONDITION
    Protected m_enumPressureCardFailed As YES_NO
    Protected m_snlZeroPressure As Single


    Protected m_snlTargetPressure As Single
    ''' <summary>
    ''' Starts as an empty list, so the getter returns an empty list rather than Nothing before any
    ''' assignment; m_intArrayEmergencyCardSlotLocation below starts the same way.
    ''' </summary>
    Protected m_intArrayTemperatureSensors As New List(Of Short)

    Protected m_snlArrayFeedInventory() As Single

    Protected m_enumArrayRelayStatus() As RelayStatus

    Protected m_arrayAnalogOutputs() As Object

    Protected m_intArrayEmergencyCardSlotLocation As List(Of Integer) = New List(Of Integer)

    Protected m_boolPlatinumVersion301AndUp As Boolean
    Protected m_boolArmControllerType As Boolean

    Protected m_arrayEnumHumiditySensorsStatus() As EXIST_STATUS

    Protected _NofAnalogInputCards As Integer

    Protected _RelaysCardInfo As List(Of Object)

    Protected m_boolFeedCycleInCycle As Boolean
    Protected m_enumCurveSelector As Integer
    Protected m_enumCurveSelectorBre As Integer


    Protected m_boolIsFeedScale As Boolean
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
    ''' Factors for PressureToView, PressureToViewWithoutNone and PressureToTransmit, indexed by
    ''' _PressureUnit. Entry i pairs with entry i of m_arrayStrPressureDisplayFormat, so both arrays
    ''' must keep the same six-entry order and the unit value must stay within 0 to 5.
    ''' </summary>
    Protected m_arraySngPressureFactor() As Single = New Single() {0.00999F, 0.0040147F, 1.0F, 0.010197F, 0.10197F, 0.0101975F}
    Protected m_arrayStrPressureDisplayFormat() As String = New String() {"{0:0.000}", "{0:0.000}", "{0:0}", "{0:0.000}", "{0:0.00}", "{0:0}"}
    ''' <summary>
    ''' Holds the last unformatted result of the pressure helpers below; each call overwrites it.
    ''' </summary>
    Protected m_objConvertedValue As Object
    Protected m_enumProductionType As PP_ProductionType = 0
    Protected m_enumPlatinumType As ControllerType
    Protected m_enumFeedScale As FeedScale
    Protected m_FeedByQuantity As YES_NO

    Protected m_listStrOnOff As List(Of String) = New List(Of String)
    Protected m_listStrMinVentTemp As List(Of String) = New List(Of String)

#End Region ' !--- Properties ---!

    Protected m_enumByWeightCurvePoint As CurvePoint
    'Added socket properties in order to Support Platinum & platinum bre
    Protected m_enumWinSpeedUnit As SpeedUnits 'speed unit
    Protected m_objActiveObject As cPlatinumTable
    Protected m_enumHeatMode As VarHeatMode
    Protected m_enumHeatCycle As YES_NO

    Protected m_sngWodReduce As Single

    Protected m_intExtintionFirstCardNumber As Byte
    Protected m_initBirds As Single
    Protected m_intSwitchChangeFlag As Byte
    Protected m_intTempReminderFlag As Byte
    Protected m_intFirstTunnelLevel As Byte
    Protected m_boolFeedArea As Boolean
    Protected m_boolEnableChill As Boolean
    Protected m_boolAdvanecFeed As Boolean
    Public Property PlatinumType() As ControllerType
        Get
            Return m_enumPlatinumType
        End Get
        Set(value As ControllerType)
            m_enumPlatinumType = value
        End Set
    End Property

    Public Property FeedScale() As FeedScale
        Get
            Return m_enumFeedScale
        End Get
        Set(value As FeedScale)
            m_enumFeedScale = value
        End Set
    End Property

    Public Property HeatMode As VarHeatMode
        Get
            Return m_enumHeatMode
        End Get
        Set(value As VarHeatMode)
            m_enumHeatMode = value
        End Set
    End Property

    Property ByWeightCurvePoint As CurvePoint
        Get
            Return m_enumByWeightCurvePoint
        End Get
        Set(ByVal Value As CurvePoint)
            m_enumByWeightCurvePoint = Value
        End Set
    End Property

    Public Property ProductionType As PP_ProductionType
        Get
            Return m_enumProductionType
        End Get
        Set(value As PP_ProductionType)
            m_enumProductionType = value
        End Set
    End Property
    Public Property RePaint() As Boolean
        Get
            Return m_boolRePaint
        End Get
        Set(value As Boolean)
            m_boolRePaint = value
        End Set
    End Property

    Public Property ListRelaySwitchCardType() As List(Of SWITCHED_CARD_TYPE)
        Get
            Return m_enumListRelaySwitchCardType
        End Get
        Set(value As List(Of SWITCHED_CARD_TYPE))
            ' A null or empty list leaves the stored list untouched, so this setter cannot clear
            ' it. Any other list has its elements copied, so later changes to the caller's list do
            ' not reach this table, although the getter hands out the stored list itself.
            If value Is Nothing OrElse value.Count = 0 Then Exit Property
            If m_enumListRelaySwitchCardType Is Nothing Then m_enumListRelaySwitchCardType = New List(Of SWITCHED_CARD_TYPE)
            m_enumListRelaySwitchCardType.Clear()
            For intIndex As Integer = 0 To value.Count - 1
                m_enumListRelaySwitchCardType.Add(value(intIndex))
            Next intIndex
        End Set
    End Property

    Public Property SiloSelected() As Boolean
        Get
            Return m_boolSiloSelected
        End Get
        Set(value As Boolean)
            m_boolSiloSelected = value
        End Set
    End Property

    Property NumberOfSilos() As Byte
        Get
            Return m_intNumberOfSilos
        End Get
        Set(ByVal Value As Byte)
            m_intNumberOfSilos = Value
        End Set
    End Property

    Property GrowingZone() As Byte
        Get
            Return m_intGrowingZone
        End Get
        Set(ByVal Value As Byte)
            m_intGrowingZone = Value
        End Set
    End Property

    Property LevelControl() As Integer
        Get
            Return m_enumLevelControl
        End Get
        Set(ByVal Value As Integer)
            m_enumLevelControl = Value
        End Set
    End Property

    Property MinimumVentilation() As YES_NO
        Get
            Return m_enumMinimumVentilation
        End Get
        Set(ByVal Value As YES_NO)
            m_enumMinimumVentilation = Value
        End Set
    End Property

    Property NaturalVentilation() As YES_NO
        Get
            Return m_enumNaturalVentilation
        End Get
        Set(ByVal Value As YES_NO)
            m_enumNaturalVentilation = Value
        End Set
    End Property

    Property TunnelVentilation() As YES_NO
        Get
            Return m_enumTunnelVentilation
        End Get
        Set(ByVal Value As YES_NO)
            m_enumTunnelVentilation = Value
        End Set
    End Property

    Public Property FeedCycleInCycle() As Boolean
        Get
            Return m_boolFeedCycleInCycle
        End Get
        Set(ByVal Value As Boolean)
            m_boolFeedCycleInCycle = Value
        End Set
    End Property

    Public Property FeedScaleFlag() As Boolean
        Get
            Return m_boolIsFeedScale
        End Get
        Set(ByVal Value As Boolean)
            m_boolIsFeedScale = Value
        End Set
    End Property

    Property AdvanceFeed() As Boolean
        Get
            Return m_boolAdvanecFeed
        End Get
        Set(ByVal Value As Boolean)
            m_boolAdvanecFeed = Value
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

    Public Property ArmControllerType() As Boolean
        Get
            Return m_boolArmControllerType
        End Get
        Set(value As Boolean)
            m_boolArmControllerType = value
        End Set
    End Property

    Property VentMode() As VentMode
        Get
            Return m_enumVentMode
        End Get
        Set(ByVal Value As VentMode)
            m_enumVentMode = Value
        End Set
    End Property

    Property SetTemperature() As Short
        Get
            Return m_intSetTemperature
        End Get
        Set(ByVal Value As Short)
            m_intSetTemperature = Value
        End Set
    End Property

    Public Property PressureCardFailed As YES_NO
        Get
            Return m_enumPressureCardFailed
        End Get
        Set(value As YES_NO)
            m_enumPressureCardFailed = value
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

    Property WodReduce() As Single
        Get
            Return m_sngWodReduce
        End Get
        Set(value As Single)
            m_sngWodReduce = value
        End Set
    End Property
    'Pressure was unified together in all platinum controllers
    Public Overridable Property TargetPressure() As Single
        Get
            Return m_snlTargetPressure
        End Get
        Set(ByVal Value As Single)
            m_snlTargetPressure = Value
        End Set
    End Property

    Public Property TemperatureSensors As List(Of Short)
        Get
            Return m_intArrayTemperatureSensors
        End Get
        Set(value As List(Of Short))
            ' Same rule as ListRelaySwitchCardType: null or empty is ignored, and anything else is
            ' copied element by element.
            If value Is Nothing OrElse value.Count = 0 Then Exit Property
            If m_intArrayTemperatureSensors Is Nothing Then m_intArrayTemperatureSensors = New List(Of Short)
            m_intArrayTemperatureSensors.Clear()
            For intIndex As Integer = 0 To value.Count - 1
                m_intArrayTemperatureSensors.Add(value(intIndex))
            Next intIndex
        End Set
    End Property

    'Same as target pressure
    Public Overridable Property FeedInventory() As List(Of Single)
        Get
            ' Builds a fresh list from the array on each call, so editing the returned list does
            ' not change the stored inventory.
            Dim lstReturn As New List(Of Single)(m_snlArrayFeedInventory)
            Return lstReturn
        End Get
        Set(value As List(Of Single))
            ' Only null is ignored here; an empty list is stored as an empty array, unlike the
            ' other list setters.
            If value Is Nothing Then Exit Property
            m_snlArrayFeedInventory = value.ToArray
        End Set
    End Property

    Public Property RelayStatus() As RelayStatus()
        Get
            Return m_enumArrayRelayStatus
        End Get
        Set(value As RelayStatus())
            m_enumArrayRelayStatus = value
        End Set
    End Property

    Public Property AnalogOutputs() As Object()
        Get
            Return m_arrayAnalogOutputs
        End Get
        Set(value As Object())
            m_arrayAnalogOutputs = value
        End Set
    End Property

    Public Overridable Property EmergencyCardSlotLocation As List(Of Integer)
        Get
            Return m_intArrayEmergencyCardSlotLocation
        End Get
        Set(value As List(Of Integer))
            ' Null or empty keeps the slot locations already held, including the empty list the
            ' field starts with.
            If value Is Nothing OrElse value.Count = 0 Then Exit Property
            If m_intArrayEmergencyCardSlotLocation Is Nothing Then m_intArrayEmergencyCardSlotLocation = New List(Of Integer)
            m_intArrayEmergencyCardSlotLocation.Clear()
            For intIndex As Integer = 0 To value.Count - 1
                m_intArrayEmergencyCardSlotLocation.Add(value(intIndex))
            Next intIndex
        End Set
    End Property


    Public Property PlatinumVersion301AndUp() As Object
        Get
            Return m_boolPlatinumVersion301AndUp
        End Get
        Set(value As Object)
            ' Stores whatever CBool makes of the value, for example 1 or "True" becomes True; a
            ' value CBool cannot convert throws here.
            m_boolPlatinumVersion301AndUp = CBool(value)
        End Set
    End Property


    Public Property HumiditySensorsStatus() As EXIST_STATUS()
        Get
            Return m_arrayEnumHumiditySensorsStatus
        End Get
        Set(value As EXIST_STATUS())
            m_arrayEnumHumiditySensorsStatus = value
        End Set
    End Property

    Public Property NofAnalogInputCards() As Integer
        Get
            Return _NofAnalogInputCards
        End Get
        Set(value As Integer)
            _NofAnalogInputCards = value
        End Set
    End Property


    Public Property RelaysCardInfo As List(Of Object)
        Get
            Return _RelaysCardInfo
        End Get
        Set(value As List(Of Object))
            ' This list is created on the first non-empty assignment; until then the getter
            ' returns Nothing.
            If value Is Nothing OrElse value.Count = 0 Then Exit Property
            If _RelaysCardInfo Is Nothing Then _RelaysCardInfo = New List(Of Object)

            _RelaysCardInfo.Clear()
            For intIndex As Integer = 0 To value.Count - 1
                _RelaysCardInfo.Add(value(intIndex))
            Next intIndex
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object,
                                         Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' With no Language loaded the method returns right after base initialization, and both
        ' text lists stay as they were.
        If Language Is Nothing Then Exit Sub

        ' Off text goes at index 0 and on text at index 1, so a 0/1 value can index the list
        ' directly.
        m_listStrOnOff.AddRange(New String() {Language("PP_OFF"), Language("PP_ONN")})
        ' Index 0 is the temperature label and index 1 the min-vent label, built from two keys
        ' joined by a space.
        m_listStrMinVentTemp.AddRange(New String() {Language("PP_Temperature"), Language("PP_Min") & " " & Language("PP_Vent")})
    End Sub

    ''' <summary>
    ''' Transfer runs the value through CapacityToView, Receive through CapacityToTransmit.
    ''' Kilograms then pass unchanged, while pounds are divided by 2.2026 on Transfer and multiplied
    ''' by it on Receive. Each result is rounded by formatting it with FractionFormat and parsing
    ''' the text back to Single.
    ''' </summary>
    Protected Function AirWeightConvertor(value As Single, dataDirection As DataDirection,
                                          Optional FractionFormat As String = "{0:0.00}") As Single
        Dim sngValue As Single

        Select Case dataDirection
            Case DataDirection.Transfer 'Airweight convertor = C
                sngValue = CapacityToView(value)
                Select Case weight_unit
                    Case WeightUnits.Kg
                        ' Example with the default format: 1.236 becomes "1.24" and comes back as
                        ' 1.24.
                        Return CSng(String.Format(FractionFormat, sngValue))
                    Case WeightUnits.Lb
                        ' Example with the default format: 10 from CapacityToView gives 10 /
                        ' 2.2026 = 4.5401..., returned as 4.54.
                        Return CSng(String.Format(FractionFormat, sngValue / 2.2026))
                End Select
            Case DataDirection.Receive 'Airweight convertor = A
                sngValue = CapacityToTransmit(value)
                Select Case weight_unit
                    Case WeightUnits.Kg
                        Return CSng(String.Format(FractionFormat, sngValue))
                    Case WeightUnits.Lb
                        Return CSng(String.Format(FractionFormat, (sngValue * 2.2026)))
                End Select
        End Select
    End Function


    ''' <summary>
    ''' Convert picks the direction: 1 scales a raw reading for display, 2 only formats the value,
    ''' and any other value scales a display value back to a raw one. _PressureUnit picks both the
    ''' multiplier and the number of decimals, and the result comes back as formatted text, not as a
    ''' number.
    ''' </summary>
    Public Overrides Function Pressure_Convert(Pressure As Single, Zero_Press As Single, convert As Single) As Object
        Dim sngConvert As Single
        Dim tmpPressure As Object
        Dim Format As String = "{0:0}"
        Dim tempStr = "0"
        Dim div As Integer = 890
        ' The raw-scale divisor is 890, or 679 when ArmControllerType is set.
        If m_boolArmControllerType = True Then
            div = 679
        End If

        Select Case _PressureUnit
            Case PressureUnits.PSI
                Format = "{0:0.000}"
                sngConvert = 2.49F
            Case PressureUnits.BAR
                Format = "{0:0.000}"
                sngConvert = 1
            Case PressureUnits.mmHg
                Format = "{0:0}"
                sngConvert = 249.08F
            Case PressureUnits.Kpa
                Format = "{0:0.000}"
                sngConvert = 2.54F
            Case PressureUnits.inchHG
                Format = "{0:0.00}"
                sngConvert = 25.4F
        End Select
        If convert = 1 Then 'view
            ' The reading is clamped to 0 through 1023 - Zero_Press before scaling. Example:
            ' Pressure 100, Zero_Press 23, BAR: 100 is under the 1000 limit, and 100 * 0.41 / 890
            ' * 1 = 0.04607, formatted as "0.046".
            If Pressure < 0 Then
                Pressure = 0
            ElseIf Pressure > 1023 - Zero_Press Then
                Pressure = (1023 - Zero_Press)
            End If
            tmpPressure = Pressure * 0.41 / div * sngConvert
        ElseIf convert = 2 Then
            tmpPressure = Pressure
        Else 'transfer
            ' The display value is clamped to 0 through 0.41 * sngConvert, then put through the
            ' view formula in reverse. Example: BAR, 0.5 is over 0.41 and becomes 0.41, and 0.41 /
            ' 1 * 890 / 0.41 = 890, formatted as "890.000".
            If Pressure < 0 Then
                Pressure = 0
            Else
                If Pressure / sngConvert > 0.41 Then
                    Pressure = 0.41 * sngConvert
                End If
            End If
            tmpPressure = Pressure / sngConvert * div / 0.41
        End If

        tmpPressure = String.Format(Format, tmpPressure)
        Return tmpPressure
    End Function

    ''' <summary>
    ''' Multiplies by the factor for _PressureUnit and formats with the matching pattern. Example:
    ''' with unit 0, 100 * 0.00999 = 0.999, shown as "0.999"; with unit 2, 100 stays 100 and is
    ''' shown as "100".
    ''' </summary>
    Public Overridable Function PressureToView(Pressure As Single) As Object
        m_objConvertedValue = Pressure * m_arraySngPressureFactor(_PressureUnit)
        Return String.Format(m_arrayStrPressureDisplayFormat(_PressureUnit), m_objConvertedValue)
    End Function

    Public Overridable Function PressureToViewWithoutNone(Pressure As Single) As Object
        ' A None unit is replaced by BAR in _PressureUnit itself, so the change persists for later
        ' calls of the other pressure helpers.
        If _PressureUnit = PressureUnits.None Then _PressureUnit = PressureUnits.BAR
        m_objConvertedValue = Pressure * m_arraySngPressureFactor(_PressureUnit)
        Return String.Format(m_arrayStrPressureDisplayFormat(_PressureUnit), m_objConvertedValue)
    End Function

    Public Overridable Function PressureToTransmit(Pressure As Single) As Object
        ' Zero returns the number 0 at once, without formatting. Other values are divided by the
        ' unit factor and come back as formatted text, for example 50 with unit 2 (factor 1.0)
        ' gives "50".
        If Pressure = 0 Then Return 0
        m_objConvertedValue = Pressure / m_arraySngPressureFactor(_PressureUnit)
        Return String.Format(m_arrayStrPressureDisplayFormat(_PressureUnit), m_objConvertedValue)
    End Function


End Class
