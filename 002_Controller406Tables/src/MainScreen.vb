' Extends the 405 main screen table for the 406 controller by swapping in a larger record that
' adds static and target pressure, a circuit breaker temperature and four humidity bytes.
' InitializeTable creates that record, CopyDataVer11 moves every field between it and conv_buf in
' one fixed order, and the read-only properties turn the stored values into display strings.
' Values equal to a no-reading marker (-10000 for the breaker temperature, &HFF for humidity) are
' shown as "- - -". Both pressures are also shown as dashes when the unit setting is
' PressureUnits.PRESSURE.
Imports Ralsator
Imports SolnoLio
Imports DalnoMex
Imports Controller_403_Tables.Utilities
Imports Controller_405_Tables


Public Class MainScreen
    Inherits Controller_405_Tables.MainScreen


    ''' <summary>
    ''' A failed pressure card takes priority over the unit setting, because FailString is returned
    ''' before the unit is checked. ZeroPressure is not used here.
    ''' </summary>
    Public Overrides ReadOnly Property StaticPressure(ByVal PressureCardFailed As Boolean, ByVal ZeroPressure As Single, ByVal FailString As String) As String
        Get
            If PressureCardFailed Then
                Return FailString
            Else
                If _PressureUnit = PressureUnits.PRESSURE Then
                    Return "- - -"

                Else

                    ' Pressure is stored as a Short in hundredths, and VB's / gives a Double, so a
                    ' stored 1234 becomes 12.34 before PressureToView converts it.
                    Return PressureToView(m_structMainScreen.Pressure / 100)
                End If

            End If
        End Get
    End Property

    Public ReadOnly Property TargetPressureAsString() As String
        Get
            If _PressureUnit = PressureUnits.PRESSURE Then
                Return "- - -"
            Else

                ' VB names are case-insensitive, so target_Pressure here calls the Target_Pressure
                ' property below rather than the struct field, and returns its already converted
                ' value.
                Return target_Pressure
            End If

        End Get

    End Property

    ''' <summary>
    ''' Declared without a type, so it returns Object, and the result is set by assigning to the
    ''' property name. It uses the same hundredths scaling as StaticPressure but has no unit or
    ''' failure check of its own.
    ''' </summary>
    Public Overrides ReadOnly Property Target_Pressure()
        Get
            Target_Pressure = PressureToView(m_structMainScreen.target_Pressure / 100)
        End Get

    End Property


    ''' <summary>
    ''' Untyped, so it is an Object. It only holds the value last read by CircuitBreaker and is
    ''' overwritten on each read.
    ''' </summary>
    Private breaker_temp

    Public ReadOnly Property CircuitBreaker() As String
        Get
            breaker_temp = m_structMainScreen.circuit_breaker_temp

            ' -10000 marks a missing breaker reading; any other value is formatted by
            ' TempToView_Int.
            If breaker_temp = -10000 Then
                Return "- - -"
            Else
                Return TempToView_Int(breaker_temp)
            End If

        End Get
    End Property


    ''' <summary>
    ''' &amp;HFF in the humidity byte means no sensor value, and any other byte is printed as a
    ''' whole number, so 57 gives "57". Humidity2, Humidity_avg and Humidity_out follow the same
    ''' rule.
    ''' </summary>
    Public ReadOnly Property Humidity1() As String
        Get
            If (m_structMainScreen.Humidity_1 = &HFF) Then
                Return "- - -"
            Else
                Return (String.Format("{0:0}", m_structMainScreen.Humidity_1))
            End If

        End Get
    End Property

    Public ReadOnly Property Humidity2() As String
        Get
            If (m_structMainScreen.Humidity_2 = &HFF) Then
                Return "- - -"
            Else
                Return (String.Format("{0:0}", m_structMainScreen.Humidity_2))
            End If

        End Get
    End Property

    Public ReadOnly Property Humidity_avg() As String
        Get
            If (m_structMainScreen.Humidity_avg = &HFF) Then
                Return "- - -"
            Else
                Return (String.Format("{0:0}", m_structMainScreen.Humidity_avg))
            End If

        End Get
    End Property

    Public ReadOnly Property Humidity_out() As String
        Get
            If (m_structMainScreen.Humidity_out = &HFF) Then
                Return "- - -"
            Else
                Return (String.Format("{0:0}", m_structMainScreen.Humidity_out))
            End If

        End Get
    End Property

    Public Overrides ReadOnly Property HumiditySensorStatus() As EXIST_STATUS()
        Get
            ' sens(2) gives three slots, 0 to 2, which start at the enum's default value. Slot 0
            ' is sensor 1, slot 1 is sensor 2 and slot 2 is the outside sensor. Humidity_avg is
            ' not reported here.
            Dim sens(2) As EXIST_STATUS
            If (m_structMainScreen.Humidity_1 <> &HFF) Then sens(0) = EXIST_STATUS.EXIST
            If (m_structMainScreen.Humidity_2 <> &HFF) Then sens(1) = EXIST_STATUS.EXIST
            If (m_structMainScreen.Humidity_out <> &HFF) Then sens(2) = EXIST_STATUS.EXIST

            Return sens
        End Get
    End Property

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Runs after the base call, so the 406 record replaces whatever record the base set up. It
        ' is sized from m_intNumberOfSilos - 1 as that field stands at this point.
        m_structMainScreen = New MainScreenFor406_Struct(m_intNumberOfSilos - 1)
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        CopyDataVer11(data_direction)
    End Sub

    Private Sub CopyDataVer11(data_direction As DataDirection)
        Dim index As Integer
        ' offset starts at 1 and is passed through GetAlarmsPart and every converter call. The
        ' same sequence serves both directions, so the order of the calls is the buffer layout,
        ' and inserting or reordering one call shifts every later field.
        Dim offset = 1
        Dim NetAlarm As New cNetAlarm

        GetAlarmsPart(offset, NetAlarm)
        ' The alarm info filled by GetAlarmsPart is handed to the record before the field
        ' conversions start.
        m_structMainScreen.SetAlaramInfo(NetAlarm)


        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Status, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Broodin_zone, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Vent_Mode, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Vent_Stage_Pre, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Cycle, data_direction, offset)

        ' Lights and outputs use fixed counts of 4 and 81 entries. Curtains, Temp_sensors and
        ' Feed_Inv follow their array lengths, so the buffer size depends on how the record sizes
        ' those arrays.
        For index = 0 To 3
            Utilities.ElementConverterA(conv_buf, m_structMainScreen.Light(index), data_direction, offset)
        Next

        For index = 0 To m_structMainScreen.Curtains.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structMainScreen.Curtains(index), data_direction, offset)
        Next

        For index = 0 To 80
            Utilities.ElementConverterA(conv_buf, m_structMainScreen.Outputs(index), data_direction, offset)
        Next

        ' The four humidity bytes sit right after the outputs. The pressure pair and the breaker
        ' temperature come later, among the temperature and supply fields.
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Humidity_1, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Humidity_2, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Humidity_avg, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Humidity_out, data_direction, offset)

        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Flock, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Day, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Time, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Cycle_Time, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Temp_Sensor, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Number_Of_Weights, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Temp_Offset, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Set_Temp, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Avg_Temp, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.House_Temp, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Tunnel_Temp, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.OutTemp, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.circuit_breaker_temp, data_direction, offset)
        For index = 0 To m_structMainScreen.Temp_sensors.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structMainScreen.Temp_sensors(index), data_direction, offset)
        Next

        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Emrg_Temp(0), data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Emrg_Temp(1), data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Wind_Child_temp, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.CO2, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.AtticTemperature, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Pressure, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.target_Pressure, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Feed_Suplly, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Water_Suplly, data_direction, offset)

        Utilities.ElementConverterA(conv_buf, m_structMainScreen.Weight, data_direction, offset)

        For index = 0 To m_structMainScreen.Feed_Inv.Length - 1
            Utilities.ElementConverterA(conv_buf, m_structMainScreen.Feed_Inv(index), data_direction, offset)
        Next


    End Sub

    Protected Class MainScreenFor406_Struct
        Inherits Controller_405_Tables.MainScreen.MainScreenFor405_Struct

        ''' <summary>
        ''' Pressure and target_Pressure hold hundredths of the displayed value.
        ''' circuit_breaker_temp uses -10000 and the humidity bytes use &amp;HFF as no-reading
        ''' markers.
        ''' </summary>
        Public Pressure As Short
        Public target_Pressure As Short
        Public circuit_breaker_temp As Short
        Public Humidity_1 As Byte
        Public Humidity_2 As Byte
        Public Humidity_avg As Byte
        Public Humidity_out As Byte

        ''' <summary>
        ''' Only passes NumberOfSilos on to the 405 record; the added fields keep their default zero
        ''' until CopyData fills them.
        ''' </summary>
        Public Sub New(ByVal NumberOfSilos As Integer)
            MyBase.New(NumberOfSilos)


        End Sub
    End Class
End Class
