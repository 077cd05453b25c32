' Converts measurement values in both directions between the units a controller stores and the
' units the user selected. Seven unit selections are held in protected fields behind public
' properties, and the conversion methods read them at call time, so a selection must be set before
' the matching conversion is called. View methods return formatted strings or Singles rounded
' through a format string. Transmit methods apply the inverse factor to produce the stored value.
' Several pressure and wind conversions come in variants that use different scale constants.
Imports System.ComponentModel.TypeConverter
Imports DalnoMex
Public Class cUnits

    ''' <summary>
    ''' The backing fields are Protected so derived classes can read and set the selections
    ''' directly; conversion methods read these fields or the matching property on every call
    ''' instead of caching them.
    ''' </summary>
    Protected temp_unit As TempUnits
    Protected weight_unit As WeightUnits
    Protected _PressureUnit As PressureUnits
    Protected capacity_unit As CapcityUnits
    Protected length_unit As LengthUnits
    Protected speed_unit As SpeedUnits
    Protected rain_unit As RainUnits

    Public Property TemperatureUnit As TempUnits
        Get
            Return temp_unit
        End Get
        Set(value As TempUnits)
            temp_unit = value
        End Set
    End Property
    Public Property WeightUnit As WeightUnits
        Get
            Return weight_unit
        End Get
        Set(value As WeightUnits)
            weight_unit = value
        End Set
    End Property
    Public Property PressureUnit As PressureUnits
        Get
            Return _PressureUnit
        End Get
        Set(value As PressureUnits)
            _PressureUnit = value
        End Set
    End Property
    Public Property CapacityUnit As CapcityUnits
        Get
            Return capacity_unit
        End Get
        Set(value As CapcityUnits)
            capacity_unit = value
        End Set
    End Property
    ''' <summary>
    ''' This property is Overridable, but LengthConvert, PsiToView and PsiToTransmit read
    ''' length_unit directly, so an override of this getter does not change what they use.
    ''' </summary>
    Public Overridable Property LengthUnit As LengthUnits
        Get
            Return length_unit
        End Get
        Set(value As LengthUnits)
            length_unit = value
        End Set
    End Property
    Public Property SpeedUnit As SpeedUnits
        Get
            Return speed_unit
        End Get
        Set(value As SpeedUnits)
            speed_unit = value
        End Set
    End Property
    Public Property RainUnit As RainUnits
        Get
            Return rain_unit
        End Get
        Set(value As RainUnits)
            rain_unit = value
        End Set
    End Property

    Public Function TempToView(ByVal temp As Single, Optional ByVal ShowFZero As Boolean = False) As String
        '' 0 = Celsius  1= Fahrenheit
        If temp_unit = TempUnits.Fahrenhait And temp = 0 Then
            If ShowFZero Then
                Return "32.0"
            Else
                Return String.Format("{0:0.0}", 0)
            End If
        Else
            ' 10000 and 10100 are sentinels for the two placeholder texts, and they are tested on
            ' the raw value before any conversion.
            If temp = 10000 Then
                Return "- - -"
            ElseIf temp = 10100 Then
                Return "N/A"
            Else
                ' temp_unit as a Byte (0 or 1) switches the formula: 0 leaves temp unchanged and 1
                ' gives 1.8 * temp + 32. Example: 25 with Fahrenheit gives 1.8 * 25 + 32 = 77,
                ' shown as "77.0".
                Return String.Format("{0:0.0}", (1 + 0.8 * CType(temp_unit, Byte)) * temp + 32 * CType(temp_unit, Byte))
            End If
        End If
    End Function

    ''' <summary>
    ''' Works like TempToView except that the input is in hundredths of a degree; the sentinels are
    ''' compared before the division, so they are still 10000 and 10100 in raw units.
    ''' </summary>
    Public Function TempToViewNew(ByVal temp As Single, Optional ByVal ShowFZero As Boolean = False) As String
        '' 0 = Celsius  1= Fahrenheit
        If temp_unit = TempUnits.Fahrenhait And temp = 0 Then
            If ShowFZero Then
                Return "32.0"
            Else
                Return String.Format("{0:0.0}", 0)
            End If
        Else
            If temp = 10000 Then
                Return "- - -"
            ElseIf temp = 10100 Then
                Return "N/A"
            Else
                ' Example: 2500 becomes 25, which is shown as "77.0" in Fahrenheit.
                temp = temp / 100
                Return String.Format("{0:0.0}", (1 + 0.8 * CType(temp_unit, Byte)) * temp + 32 * CType(temp_unit, Byte))
            End If
        End If
    End Function

    ''' <summary>
    ''' The parameter is untyped, so the comparisons and the division run late-bound on whatever
    ''' numeric value is passed; the input is in hundredths of a degree.
    ''' </summary>
    Public Function TempToView_Int(ByVal temp) As String
        If temp = 10000 Then
            Return "- - -"
        ElseIf temp = 10100 Then
            Return "N/A"
        Else
            Dim view_temp As Single
            Dim degrees
            degrees = temp / 100
            If temp_unit = 1 Then
                view_temp = 1.8 * degrees + 32
                ' A Fahrenheit result of exactly 32 or below 0 is shown as 0.0. Example: -1800
                ' gives -18, then 1.8 * -18 + 32 = -0.4, which becomes 0.0.
                If view_temp = 32 Or view_temp < 0 Then
                    view_temp = 0
                End If
            Else
                view_temp = degrees
            End If
            Return String.Format("{0:0.0}", view_temp)
        End If
    End Function

    ''' <summary>
    ''' Unlike TempToView, there is no zero or sentinel handling. ShowZero drops the 32 offset, so
    ''' in Fahrenheit only the 1.8 scale is applied: 20 shows "36.0" with ShowZero and "68.0"
    ''' without.
    ''' </summary>
    Public Function ACTempToView(ByVal temp As Single, Optional ByVal ShowZero As Boolean = False) As String
        Dim FZeroVal As Int16 = 32
        If ShowZero Then FZeroVal = 0
        Return String.Format("{0:0.0}", (1 + 0.8 * CType(temp_unit, Byte)) * temp + FZeroVal * CType(temp_unit, Byte))
    End Function

    ''' <summary>
    ''' Inverse of TempToView: it subtracts the offset, then divides by the scale. Example: 77 in
    ''' Fahrenheit gives (77 - 32) / 1.8 = 25. A Fahrenheit 0 is sent as 0, which matches how
    ''' TempToView shows a stored 0.
    ''' </summary>
    Public Function TempToTransmit(ByVal temp As Single) As Single
        If temp_unit = TempUnits.Fahrenhait And temp = 0 Then
            Return 0
        Else
            Return (temp - 32 * CType(temp_unit, Byte)) / (1 + 0.8 * CType(temp_unit, Byte))
        End If

    End Function
    ''' <summary>
    ''' Differences are scaled but get no 32 offset: 3.6 in Fahrenheit is sent as 2, and DiffToView
    ''' turns 2 back into "3.6".
    ''' </summary>
    Public Function DiffToTransmit(ByVal temp As Single) As Single

        Return temp / (1 + 0.8 * CType(temp_unit, Byte))

    End Function
    Public Function DiffToView(ByVal Diff As Single) As String
        Return String.Format("{0:0.0}", Diff * (1 + 0.8 * CType(temp_unit, Byte)))
    End Function

    ''' <summary>
    ''' Uses the same scaling as DiffToView, but shows two decimals instead of one.
    ''' </summary>
    Public Function ACDiffToView(ByVal Diff As Single) As String
        Return String.Format("{0:0.00}", Diff * (1 + 0.8 * CType(temp_unit, Byte)))
    End Function

    ''' <summary>
    ''' To_Bord_Data multiplies inch input by 2.54 and From_Bord_Data divides by it. Example: 10 in
    ''' inches goes to the board as 25.4; other rain units pass through unchanged.
    ''' </summary>
    Public Function RainConvert(ByVal rain As Int16, ByVal data_direction As DataDirection) As Single
        Select Case data_direction
            Case DataDirection.To_Bord_Data
                If rain_unit = DalnoMex.RainUnits.RainInch Then
                    Return rain * 2.54
                Else
                    Return rain
                End If
            Case DataDirection.From_Bord_Data
                If rain_unit = DalnoMex.RainUnits.RainInch Then
                    Return rain / 2.54
                Else
                    Return rain
                End If
        End Select
    End Function

    ''' <summary>
    ''' Pressure_Convert
    ''' </summary>
    ''' <param name="Pressure"></param>
    ''' <param name="convert_direction">0/1</param>
    ''' <returns></returns>
    Public Function PressureConvertHP(ByVal Pressure As Single, convert_direction As Byte) As String
        Dim ret_val As String
        Dim Prs As Double
        Dim num_digit As Integer
        Dim num_format As String = "#0.00"
        ' Each unit picks a scale Prs, a display format and a digit count; -1 marks the
        ' whole-number unit, which is floored instead of cut as text.
        Select Case PressureUnit
            Case PressureUnits.PressurePSI
                Prs = 1.245
                num_format = "0.00"
                num_digit = 4
            Case PressureUnits.PressureInHg
                Prs = 0.5
                num_format = "0.00"
                num_digit = 4
            Case PressureUnits.PressurepKa
                Prs = 124.5
                num_format = "0"
                num_digit = -1
            Case PressureUnits.PressureBar
                Prs = 1.27
                num_format = "0.00"
                num_digit = 4
            Case PressureUnits.PressureKgCm2
                Prs = 12.7
                num_format = "0.0"
                num_digit = 3
        End Select
        Dim Prs2 As Single
        ' Direction 0 converts a displayed value to the raw one: 912 * Pressure / Prs, plus 0.99.
        ' Example: 1 in PSI gives 912 / 1.245 + 0.99, about 733.52, returned as text.
        If convert_direction = 0 Then
            Prs2 = (912 * Pressure / Prs) + 0.99
            ret_val = Prs2
        Else
            ' Any other direction converts raw to displayed with Prs * Pressure / 912. Example:
            ' 733 in PSI gives about 1.00064.
            Prs2 = (Prs * Pressure) / 912.0
            Dim p = Str(Prs2).Trim
            If num_digit = -1 Then

                ret_val = Math.Floor(Prs2)
            Else
                If p.StartsWith(".") Then p = "0" & p
                ' The text is cut, not rounded: the kept length is the larger of num_digit and the
                ' dot position plus the decimals in num_format. Example: "1.000641" has its dot at
                ' index 1, so max(4, 1 + 3) = 4 characters remain, giving "1.00".
                num_digit = Math.Max(num_digit, p.IndexOf(".") + num_format.Length - 1)
                ' When Str gives no dot, IndexOf returns -1 and the kept length can exceed the
                ' text, so Remove throws and the Catch formats with num_format instead; for
                ' example, 2 becomes "2.00".
                Try
                    ret_val = p.Remove(num_digit, p.Length - num_digit)
                Catch ex As Exception
                    ret_val = Format(Prs2, num_format)

                End Try

            End If
        End If
        Return ret_val


    End Function
    ''' <summary>
    ''' Converts raw to displayed with the divisor 228, using the same per-unit scales and the same
    ''' text cutting as PressureConvertHP.
    ''' </summary>
    Public Function Pressure_Convert_AC2000(ByVal Pressure As Integer) As String
        Dim ret_val As String
        Dim num_format As String = "0.00"
        Dim Prs As Single, Prs2 As Single
        Dim num_digit As Integer
        Select Case PressureUnit
            Case PressureUnits.PressurePSI
                Prs = 1.245
                num_format = "0.00"
                num_digit = 4
            Case PressureUnits.PressureInHg
                Prs = 0.5
                num_format = "0.00"
                num_digit = 4
            Case PressureUnits.PressurepKa
                Prs = 124.5
                num_format = "0"
                num_digit = -1
            Case PressureUnits.PressureBar
                Prs = 1.27
                num_format = "0.00"
                num_digit = 4
            Case PressureUnits.PressureKgCm2
                Prs = 12.7
                num_format = "0.0"
                num_digit = 3
        End Select
        ' Scales the value, then Fix drops everything past two decimals. Example: 228 in PSI gives
        ' 1.245 * 100 = 124.5, which Fix turns into 124, so the result is 1.24.
        Prs2 = (Pressure * Prs) / 228 * 100
        Prs2 = Fix(Prs2) / 100
        If num_digit = -1 Then
            ret_val = Math.Floor(Prs2)
        Else
            Dim p = Str(Prs2).Trim
            If p.StartsWith(".") Then p = "0" & p
            num_digit = Math.Max(num_digit, p.IndexOf(".") + num_format.Length - 1)
            Try
                ret_val = p.Remove(num_digit, p.Length - num_digit)
            Catch ex As Exception
                ret_val = Format(Prs2, num_format)

            End Try

        End If
        Return ret_val
    End Function

    ''' <summary>
    ''' Pressures the convert.
    ''' </summary>
    ''' <param name="Pressure">The pressure.</param>
    ''' <param name="Zero_Press">The zero_ press.</param>
    ''' <param name="convert">The convert.</param>
    ''' <returns></returns>
    Public Overridable Function Pressure_Convert(ByVal Pressure As Single, ByVal Zero_Press As Single, ByVal convert As Single)
        Dim Change As Single
        Dim PressureFormat As String = "{0:0}"

        Select Case _PressureUnit
            Case PressureUnits.PressurePSI
                Change = 2.49
                PressureFormat = "{0:0.000}"
            Case PressureUnits.PressureInHg
                Change = 1
                PressureFormat = "{0:0.000}"
            Case PressureUnits.pressurePka
                Change = 249.08
                PressureFormat = "{0:0}"
            Case PressureUnits.PressureBar
                Change = 2.54
                PressureFormat = "{0:0.000}"
            Case PressureUnits.PressureKgCm2
                Change = 25.4
                PressureFormat = "{0:0.00}"
        End Select

        ' convert selects the path: 1 is raw to displayed, 2 passes the value through unchanged,
        ' and any other value is displayed to raw.
        If convert = 1 Then
            ' The raw value is clamped to 0..(1023 - Zero_Press) before scaling. Example: 890 in
            ' PSI gives 890 * 0.41 / 890 * 2.49, about 1.021, shown as "1.021".
            If Pressure < 0 Then
                Pressure = 0
            ElseIf Pressure > (1023 - Zero_Press) Then
                Pressure = 1023 - Zero_Press
            End If
            Pressure_Convert = Pressure * 0.41 / 890 * Change
        ElseIf convert = 2 Then
            Pressure_Convert = Pressure
        Else
            ' The displayed value is clamped so that Pressure / Change is at most 0.41, which
            ' keeps the raw result at most 890. Example: 1.0209 in PSI gives 0.41 * 890 / 0.41 =
            ' 890.
            If Pressure < 0 Then
                Pressure = 0
            ElseIf (Pressure / Change) > 0.41 Then
                Pressure = (0.41 * Change)
            End If
            Pressure_Convert = Pressure / Change * 890 / 0.41
        End If
        ' Formats the result with the unit's pattern, so every path returns text.
        Pressure_Convert = String.Format(PressureFormat, Pressure_Convert)
        Return Pressure_Convert
    End Function
    Public Function PressureConvert_AC2000PLUS_SE(pressure As Single, data_direction As DalnoMex.DataDirection) As Single
        Dim change As Single, pressure_format As String = "0.00", num_digit As Integer
        Select Case PressureUnit
            Case PressureUnits.PressurePSI
                change = 2.49
                num_digit = 4
                pressure_format = "0.00"
            Case PressureUnits.PressureInHg
                change = 1.0
                num_digit = 4
                pressure_format = "0.00"
            Case PressureUnits.pressurePka
                change = 249.08
                num_digit = -1
                pressure_format = "0"
            Case PressureUnits.PressureBar
                change = 2.54
                num_digit = 4
                pressure_format = "0.00"
            Case PressureUnits.PressureKgCm2
                change = 25.4
                num_digit = 3
                pressure_format = "0.0"
        End Select
        Dim ret_val As Single = 0
        ' From the board: pressure * 0.5 / 548 * change. Example: 548 in PSI gives 1.245.
        If data_direction = DalnoMex.DataDirection.From_Bord_Data Then
            ret_val = (pressure * 0.5 / 548.0) * change
        Else
            ' To the board: pressure * 1096 / change + 0.95, capped at 613 and returned before any
            ' formatting. Example: 1 in PSI gives about 441.11.
            ret_val = (pressure * 548 * 2 / change) + 0.95
            If ret_val > 613 Then ret_val = 613
            Return ret_val
        End If
        ' The whole-number unit is floored. The other units are formatted with pressure_format,
        ' and the text converts back to Single on return, so the value is rounded to that many
        ' decimals.
        If num_digit = -1 Then
            Return Math.Floor(ret_val)
        Else
            Dim temp = Str(ret_val).Trim
            If temp.StartsWith(".") Then temp = "0" & temp
            Try
                temp = Format(ret_val, pressure_format)
            Catch ex As Exception
                temp = Format(ret_val, pressure_format)
            End Try
            Return temp
        End If
    End Function
    Public Function PressureConvert_NEW_FOR_AC2000(pressure As Single) As Single
        ' Both arrays are indexed by the numeric value of _PressureUnit, and a value above 5
        ' throws IndexOutOfRangeException. The formatted string converts back to Single on return,
        ' which rounds the result. Example: index 2 uses factor 1.0 and "{0:0}", so 12.6 returns
        ' 13.
        Dim change() As Single = {0.00999F, 0.0040147F, 1.0F, 0.010197F, 0.10197F, 0.0F}
        Dim formats() As String = {"{0:0.000}", "{0:0.00}", "{0:0}", "{0:0.000}", "{0:0.00}", "{0:0}"}
        Dim ret_val As Single = 0
        ret_val = (pressure * change(_PressureUnit))
        Return String.Format(formats(_PressureUnit), ret_val)

    End Function

    Public Function PressureTransmit_NEW_FOR_AC2000(pressure As Single) As Single
        ' Divides by the same table entry, which inverts PressureConvert_NEW_FOR_AC2000 without
        ' rounding.
        Dim change() As Single = {0.00999F, 0.0040147F, 1.0F, 0.010197F, 0.10197F, 0.0F}
        Dim ret_val As Single = 0
        ret_val = (pressure / change(_PressureUnit))
        Return ret_val
    End Function
    Public Function PressureConvertArm(pressure As Single, data_direction As DalnoMex.DataDirection) As Single
        ' Indexed by the numeric value of _PressureUnit. The five factors equal the Change values
        ' in Pressure_Convert, and a value above 4 throws IndexOutOfRangeException.
        Dim change() As Single = {2.49F, 1.0F, 249.08F, 2.54F, 25.4F}

        Dim ret_val As Single = 0
        If data_direction = DalnoMex.DataDirection.From_Bord_Data Then
            ' Raw input is clamped to 0..830 before scaling by pressure * 0.5 / 830 * change.
            ' Example: 830 in PSI gives 1.245.
            If pressure < 0 Then
                pressure = 0
            ElseIf (pressure > 830) Then
                pressure = 830
            End If
            ret_val = (pressure * 0.5 / 830.0) * change(_PressureUnit)
        Else
            ' The displayed value is clamped so that pressure / change is at most 0.5, which keeps
            ' the raw result at most 830. Example: 1.245 in PSI gives 0.5 * 830 / 0.5 = 830.
            If pressure < 0 Then
                pressure = 0
            ElseIf (pressure / change(_PressureUnit)) > 0.5 Then
                pressure = (0.5 * change(_PressureUnit))
            End If
            ret_val = pressure / change(_PressureUnit) * 830 / 0.5
        End If
        Return ret_val
    End Function
    Public Function Pressure_Convert_Transmit_AC2000(Pressure As Single) As String
        Dim Prs As Single
        Select Case PressureUnit
            Case PressureUnits.PressurePSI
                Prs = 1.245
            Case PressureUnits.PressureInHg
                Prs = 0.5
            Case PressureUnits.PressurepKa
                Prs = 124.5
            Case PressureUnits.PressureBar
                Prs = 1.27
            Case PressureUnits.pressureKgCm2
                Prs = 12.7
        End Select

        ' Inverts the scaling of Pressure_Convert_AC2000, adds 0.5 and returns the result as text.
        ' Example: 1.24 in PSI gives 228 * 1.24 / 1.245 + 0.5, about 227.58.
        Return (228 * Pressure / Prs) + 0.5

    End Function
    ''' <summary>
    ''' Lengths the convert.
    ''' </summary>
    ''' <param name="length">The length.</param>
    ''' <param name="data_direction">The convert.</param>
    ''' <returns></returns>
    Public Function LengthConvert(ByVal length As Single, ByVal data_direction As DalnoMex.DataDirection, Optional ByVal SQURE As Boolean = False) As Single
        ' length_unit 0 passes values through. Any other unit uses the factor 3.281, applied twice
        ' when SQURE is set. Example: 10 from the board becomes 32.81, or 107.65 with SQURE. A
        ' direction that matches neither case returns 0, the function's default.
        Select Case data_direction
            Case DalnoMex.DataDirection.From_Bord_Data
                If Me.length_unit = 0 Then
                    LengthConvert = length
                Else
                    LengthConvert = length * 3.281
                    If SQURE Then LengthConvert = LengthConvert * 3.281
                End If
            Case DalnoMex.DataDirection.To_Bord_Data
                If Me.length_unit = 0 Then
                    LengthConvert = length
                Else
                    LengthConvert = length / 3.281
                    If SQURE Then LengthConvert = LengthConvert / 3.281
                End If
        End Select

        Return LengthConvert

    End Function
    Public Function WeightToView(ByVal weight As Single, Optional ByVal CompleteNumber As Boolean = False) As String
        ' The pattern is three decimals for Kilo and two otherwise, and whole numbers when
        ' CompleteNumber is set. Example: 1 with Pound gives 1 * 2.2026, shown as "2.20".
        Dim err = "{0:0.000}"
        If weight_unit = WeightUnits.Pound Then
            err = "{0:0.00}"
        End If
        If CompleteNumber Then
            err = "{0:0}"
        End If
        '' 0 = Kilo  1= Pound
        If weight_unit = WeightUnits.Kilo Then
            Return String.Format(err, weight)
        Else
            Return String.Format(err, weight * 2.2026)
        End If
    End Function

    ''' <summary>
    ''' Works like WeightToView but always shows one decimal.
    ''' </summary>
    Public Function WeightToViewHotKey(ByVal weight As Single) As String
        Dim err = "{0:0.0}"
        '' 0 = Kilo  1= Pound
        If weight_unit = WeightUnits.Kilo Then
            Return String.Format(err, weight)
        Else
            Return String.Format(err, weight * 2.2026)
        End If
    End Function

    Public Function WeightToViewNoFormat(ByVal weight As Single) As Single
        '' 0 = Kilo  1= Pound
        If weight_unit = WeightUnits.Kilo Then
            Return weight
        Else
            Return weight * 2.2026
        End If
    End Function

    ''' <summary>
    ''' Inverse of WeightToViewNoFormat: 2.2026 in Pound is sent as 1.
    ''' </summary>
    Public Function WeightToTransmit(ByVal weight As Single) As Single
        '' 0 = Kilo  1= Pound
        If weight_unit = WeightUnits.Kilo Then
            Return weight
        Else
            Return weight / 2.2026
        End If
    End Function


    ''' <summary>
    ''' Converts toward the selected unit from the other one: with Kilo the input is divided by
    ''' 2.2026, otherwise it is multiplied. Unit is passed ByRef but is not changed.
    ''' </summary>
    Public Function Convert_KG_LB(ByRef Unit As Single)
        Dim Change As Single = 2.2026F
        If weight_unit = WeightUnits.Kilo Then
            Return String.Format("{0:0.000}", Unit / Change)
        Else
            Return String.Format("{0:0.00}", Unit * Change)
        End If
    End Function

    ''' <summary>
    ''' Gpl passes through; any other selection divides by 1.699, and CapacityToTransmit multiplies
    ''' by the same factor.
    ''' </summary>
    Public Function CapacityToView(ByVal Cap As Single) As Single
        If capacity_unit = CapcityUnits.Gpl Then
            Return Cap
        Else
            Return Cap / 1.699
        End If
    End Function
    Public Function CapacityToTransmit(ByVal Cap As Single) As Single
        If capacity_unit = CapcityUnits.Gpl Then
            Return Cap
        Else
            Return Cap * 1.699
        End If
    End Function

    ''' <summary>
    ''' The selection is read from length_unit and compared with LengthUnits.Psi. The formatted
    ''' string is assigned to the Single result, so the value is rounded: 100000 gives 14.50377,
    ''' kept as 14.5, and the other branch gives 1.0.
    ''' </summary>
    Public Overridable Function PsiToView(ByVal PSI As Single) As Single
        '' 0 = Bar  1= PSI
        If length_unit = LengthUnits.Psi Then
            PsiToView = PSI * 0.0001450377378
            PsiToView = String.Format("{0:0.00}", PsiToView)
        Else
            PsiToView = PSI * 0.00001
            PsiToView = String.Format("{0:0.0}", PsiToView)
        End If
    End Function

    ''' <summary>
    ''' Inverse of PsiToView, without rounding.
    ''' </summary>
    Public Overridable Function PsiToTransmit(ByVal PSI As Single) As Single
        '' 0 = Bar  1= PSI
        If length_unit = LengthUnits.Psi Then
            Return PSI / 0.0001450377378
        Else
            Return PSI / 0.00001
        End If
    End Function

    ''' <summary>
    ''' Input is in the MetersPerSecond unit, which passes through; the other units multiply by
    ''' their factor. Example: 10 shows "36.0" in KilometerPerHour, "22.4" in MilesPerHour and
    ''' "1968" in FeetPerMinute, the only unit with no decimal.
    ''' </summary>
    Public Function WindSpeedView(ByVal Wind As Single) As String
        '' 0 = km/h  1= mil/h  2= m/i  
        Select Case speed_unit
            Case SpeedUnits.KilometerPerHour
                Return String.Format("{0:0.0}", Wind * 3.6)
            Case SpeedUnits.MilesPerHour
                Return String.Format("{0:0.0}", Wind * 2.2369)
            Case SpeedUnits.MetersPerSecond
                Return String.Format("{0:0.0}", Wind)
            Case SpeedUnits.FeetPerSecond
                Return String.Format("{0:0.0}", Wind * 3.2808)
            Case SpeedUnits.FeetPerMinute
                Return String.Format("{0:0}", Wind * 196.848)
            Case Else
                Return String.Format("{0:0.0}", Wind)
        End Select

    End Function
    ''' <summary>
    ''' Uses KilometerPerHour as the base instead: miles divide by 1.6965 and meters per second by
    ''' 3.6, while the two feet units fall to Case Else and pass through unchanged.
    ''' </summary>
    Public Function WindSpeedViewOld(ByVal Wind As Single) As String
        '' 0 = km/h  1= mil/h  2= m/i  
        Select Case speed_unit
            Case SpeedUnits.KilometerPerHour
                Return String.Format("{0:0.0}", Wind)
            Case SpeedUnits.MilesPerHour
                Return String.Format("{0:0.0}", Wind / 1.6965)
            Case SpeedUnits.MetersPerSecond
                Return String.Format("{0:0.0}", Wind / 3.6)
            Case Else
                Return String.Format("{0:0.0}", Wind)
        End Select


    End Function
    ''' <summary>
    ''' Inverse of WindSpeedView: it divides by the same factors, so 36 in KilometerPerHour is sent
    ''' as 10.
    ''' </summary>
    Public Function WindSpeedTransmit(ByVal Wind As Single) As Single
        '' 0 = km/h  1= mil/h  2= m/i  
        Select Case speed_unit
            Case SpeedUnits.KilometerPerHour
                Return Wind / 3.6
            Case SpeedUnits.MilesPerHour
                Return Wind / 2.2369
            Case SpeedUnits.MetersPerSecond
                Return Wind
            Case SpeedUnits.FeetPerSecond
                Return Wind / 3.2808
            Case SpeedUnits.FeetPerMinute
                Return (Wind / 196.848)
            Case Else
                Return Wind
        End Select
    End Function
    ''' <summary>
    ''' Inverse of WindSpeedViewOld, with km/h as the base.
    ''' </summary>
    Public Function WindSpeedTransmitOld(ByVal Wind As Single) As Single
        '' 0 = km/h  1= mil/h  2= m/i  
        Select Case speed_unit
            Case SpeedUnits.KilometerPerHour
                Return Wind
            Case SpeedUnits.MilesPerHour
                Return Wind * 1.6965
            Case SpeedUnits.MetersPerSecond
                Return Wind * 3.6
            Case Else
                Return Wind
        End Select

    End Function
    ''' <summary>
    ''' Uses the same factors as WindSpeedView but rounds to whole numbers; the string converts back
    ''' to Single, so 10 in KilometerPerHour returns 36. Case Else returns the input unrounded.
    ''' </summary>
    Public Function WindSpeedValidation(ByVal Wind As Single) As Single
        '' 0 = km/h  1= mil/h  2= m/i  
        Select Case speed_unit
            Case SpeedUnits.KilometerPerHour
                Return String.Format("{0:0}", Wind * 3.6)
            Case SpeedUnits.MilesPerHour
                Return String.Format("{0:0}", Wind * 2.2369)
            Case SpeedUnits.MetersPerSecond
                Return String.Format("{0:0}", Wind)
            Case SpeedUnits.FeetPerSecond
                Return String.Format("{0:0}", Wind * 3.2808)
            Case SpeedUnits.FeetPerMinute
                Return String.Format("{0:0}", (Wind * 196.848))
            Case Else
                Return Wind
        End Select


    End Function
    Public Function A_D_Temp(ByVal atd As Single) As Single
        ' On Error Resume Next makes a failing step continue with the next line instead of
        ' throwing.
        On Error Resume Next
        ' The count is scaled by 5 / 1024, then a fifth-degree polynomial in nested form gives
        ' degrees. Example: 0 gives volt 0 and 114.761218991, rounded to 114.8 through the format
        ' string.
        Dim volt As Single = (5 * atd) / 1024.0
        Dim degrees As Single = ((((((-0.2248721909) * volt + (2.9909486759)) * volt + (-16.6217229506)) * volt + (48.5398038616)) * volt + (-92.1811366151)) * volt + (114.761218991))
        A_D_Temp = degrees
        A_D_Temp = String.Format("{0:0.0}", A_D_Temp)
        Return A_D_Temp

    End Function
    Public Function A_D_Temp_AC2000HP(ByVal atd As Single) As Single
        On Error Resume Next
        ' Linear mapping: 0 gives -20, 1024 gives 50 and 2048 gives 120.
        Return (atd * (140.0 / 2048)) - 20

    End Function
    Public Function A_D_Convert_Thai(ByVal Temp As Single, ByVal A_D_multiplier As Single) As Single

        On Error Resume Next
        Dim converted As Single

        ' Divides by the multiplier, then applies the same Celsius or Fahrenheit formula as
        ' TempToView. Example: 250 with multiplier 10 gives 25, or 77 in Fahrenheit. A 0 input in
        ' Fahrenheit is reset to 0 afterwards.
        converted = Temp / A_D_multiplier * (1 + 0.8 * CType(temp_unit, Byte)) + 32 * CType(temp_unit, Byte)

        If Temp = 0 And temp_unit = TempUnits.Fahrenhait Then
            converted = 0
        End If

        Return converted

    End Function
    Public Function A_D_Convert(ByVal Temp As Single, ByVal A_D_multiplier As Single) As Single

        On Error Resume Next
        ' Example: 300 with multiplier 10 gives 30 - 10 = 20.
        Return (Temp / A_D_multiplier) - 10

    End Function
    ''' <summary>
    ''' Reads the value as a 16-bit two's complement number, subtracting 65536 from anything above
    ''' 32767. So 65535 becomes -1, 32768 becomes -32768 and 100 stays 100. Zero returns at once
    ''' with the function's default 0.
    ''' </summary>
    Public Function UnSign_to_Unsign_Int(sign As Long) As Integer
        On Error Resume Next
        If sign = 0 Then
            Return UnSign_to_Unsign_Int
        End If
        Dim Diff As Long = &H10000
        If sign > (Diff / 2) - 1 Then
            UnSign_to_Unsign_Int = CType((sign - Diff), Int32)
        Else
            UnSign_to_Unsign_Int = sign
        End If
        Return UnSign_to_Unsign_Int
    End Function

    ''' <summary>
    ''' Adds half a unit of the Fraction-th decimal place in the direction of the input's sign.
    ''' Example: 2.34 with Fraction 1 gives scale 10 and returns 2.34 + 0.05 = 2.39.
    ''' </summary>
    Protected Function RoundNumber(ByVal InputNumber As Double, ByVal Fraction As Integer) As Double
        Dim magnitude As Double
        magnitude = InputNumber
        If (magnitude < 0) Then
            magnitude = (magnitude * -1)
        End If
        Dim direction As Integer = sgn(CType(InputNumber, Single))
        Dim scale As Long = 1
        Do While (Fraction > 0)
            scale = (scale * 10)
            Fraction = (Fraction - 1)
        Loop
        ' Magnitudes below 0.99 / scale are zeroed first, but direction was already taken from the
        ' original input, so 0.05 with Fraction 1 returns 0 + 0.05 = 0.05. An input of exactly 0
        ' has direction 0 and returns 0.
        If magnitude < 0.99 / scale Then
            InputNumber = 0
        End If
        Return (InputNumber + ((direction * 0.5) / scale))
    End Function

    Private Function sgn(ByVal number As Single) As Integer
        If (number < 0) Then
            Return -1
        ElseIf (number > 0) Then
            Return 1
        End If
        Return 0
    End Function


    Public Function HumToView(ByVal HumData As Single) As String
        ' -1 is the sentinel for a missing reading; other values are rounded to a whole number, so
        ' 45.6 shows "46".
        If HumData = -1 Then
            Return "- - -"
        Else
            Return String.Format("{0:0}", HumData)
        End If
    End Function


End Class
