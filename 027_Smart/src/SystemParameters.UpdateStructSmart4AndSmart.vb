' Copies settings edited in a grid into m_structSystemParameters, then copies some of those values
' into the class's own enum fields. Each setting is found by key: GetRowNumFromGridByName gives a
' row in dg_table, and that row number indexes dg_display. The relay loop walks
' m_listIntRelaysRowsIndexes, maps each chosen function to a device address through
' m_objRelayHelper, stores it in Relays, and connects it through m_objDeviceManager. Each variant
' ends by rebuilding m_listEnumAnalogOutputsFunctions from the analog outputs it has just stored.
' The four variants share this sequence and differ only in which extra keys they read.
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits cSmartTable

#Region " Structures "

#End Region

#Region " Variables "

#End Region

#Region " Main Functions "

    ''' <summary>
    ''' Reads the curve, the third sensor function, the relays, both analog outputs, the history
    ''' setting, the clock and the empty-house setting. Temp_Unit and Var_Fan_By are not read here,
    ''' so those struct fields, m_enumTempUnit and m_enumVarFanBy keep whatever values they had
    ''' before.
    ''' </summary>
    Private Sub UpdateStructSmart_4(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim shFunction As Short
        Dim strText As String

        ' The row number comes from dg_table but the value is read from dg_display, so the row
        ' order of dg_display is taken to match dg_table. The value is converted implicitly to the
        ' field's type.
        m_structSystemParameters.Temp_Curve = dg_display(GetRowNumFromGridByName(dg_table, "System.Curve"))
        m_structSystemParameters.Temp3_In_Out = dg_display(GetRowNumFromGridByName(dg_table, "System.Temp3"))

        Dim objDeviceID As DeviceID
        Dim intRelayIndex As Integer = 0
        Dim enumDevice As DevicesGroups

        ' Takes the key and the value at the same position i, so the relay enum and its grid row
        ' are paired by position in the two collections.
        For i = 0 To m_listIntRelaysRowsIndexes.Values.Count - 1
            Dim intRow As Integer = m_listIntRelaysRowsIndexes.Values(i)
            Dim enumRelay As RelaysNames = m_listIntRelaysRowsIndexes.Keys(i)
            ' Column 1 holds the selected function index and column 0 the row's text. The index is
            ' read as Short, so a row with no selection gives -1 and is skipped.
            shFunction = dg_display(intRow, 1)
            strText = dg_display(intRow, 0)
            If shFunction > -1 Then
                ' The device address depends on the relay, the current smart type and the chosen
                ' function index, so the same index can give different devices on different relays
                ' or models.
                objDeviceID.Addr = m_objRelayHelper.GetDeviceIDByIndex(enumRelay, m_enumSmartType, shFunction)
                enumDevice = objDeviceID.GroupID
                m_structSystemParameters.Relays(intRelayIndex).DeviceID.Addr = objDeviceID.Addr
                ' A row whose text contains "&" fills two consecutive Relays slots. The second
                ' slot gets the hidden relay's ID, derived from the first address, or 0 when the
                ' first address is 0. Example: at slot 2, an "&" row writes slots 2 and 3, and the
                ' increment at the end of the loop moves on to slot 4.
                If strText.Contains("&") Then
                    intRelayIndex += 1
                    If objDeviceID.Addr <> 0 Then
                        objDeviceID.Addr = m_objRelayHelper.GetHidenRelayDeviceID(objDeviceID.Addr)
                        m_structSystemParameters.Relays(intRelayIndex).DeviceID.Addr = objDeviceID.Addr
                    Else
                        m_structSystemParameters.Relays(intRelayIndex).DeviceID.Addr = 0
                    End If
                End If
                ' After an "&" row with a nonzero address, objDeviceID.Addr now holds the hidden
                ' relay's ID, so that is the address passed here. The IO argument is the relay
                ' enum value minus one.
                m_objDeviceManager.ConnectDeviceToIO(objDeviceID.Addr, enumRelay - 1, 0)
            End If
            ' The slot index advances even when shFunction is -1. A skipped row therefore leaves
            ' its Relays slot unchanged, and later rows keep their slot positions.
            intRelayIndex += 1
        Next

        ' The displayed selections go through AnalogTransmit1 and AnalogTransmit2 before they are
        ' stored, so the struct holds the converted value and not the grid value.
        m_structSystemParameters.Ana_Output1 = AnalogTransmit1(dg_display(GetRowNumFromGridByName(dg_table, "System.AnalogOutput1")))
        m_structSystemParameters.Ana_Output2 = AnalogTransmit2(dg_display(GetRowNumFromGridByName(dg_table, "System.AnalogOutput2")))


        m_structSystemParameters.History_Res = dg_display(GetRowNumFromGridByName(dg_table, "System.History"))
        ' The time text is split by position: the first two characters become the hour and the
        ' last two the minute. For example, "07:45" gives "07" and "45", which are then converted
        ' to the field types.
        m_structSystemParameters.Sys_Clock.Hour = Microsoft.VisualBasic.Left(dg_display(GetRowNumFromGridByName(dg_table, "System.Time")), 2)
        m_structSystemParameters.Sys_Clock.Minute = Microsoft.VisualBasic.Right(dg_display(GetRowNumFromGridByName(dg_table, "System.Time")), 2)

        m_structSystemParameters.Empty_House = dg_display(GetRowNumFromGridByName(dg_table, "System.Empty.House"))

        ' These copies run after every grid read, so the enum fields match the struct as just
        ' updated.
        m_enumEmptyHouse = m_structSystemParameters.Empty_House
        m_enumSmartCurve = m_structSystemParameters.Temp_Curve
        m_enumTemperatureSensor3Function = m_structSystemParameters.Temp3_In_Out

        ' The list is cleared and rebuilt on each call. With m_boolIsTriac set, TRIAC comes first
        ' and the list holds three entries, so the two analog outputs sit at positions 1 and 2.
        ' Otherwise the list holds two entries, at positions 0 and 1.
        m_listEnumAnalogOutputsFunctions.Clear()
        If m_boolIsTriac Then
            m_listEnumAnalogOutputsFunctions.Add(Analog_Outputs.TRIAC)
        End If
        m_listEnumAnalogOutputsFunctions.Add(m_structSystemParameters.Ana_Output1)
        m_listEnumAnalogOutputsFunctions.Add(m_structSystemParameters.Ana_Output2)
    End Sub

    ''' <summary>
    ''' Same steps as UpdateStructSmart_4, plus Temp_Unit and Var_Fan_By, which are also copied into
    ''' m_enumTempUnit and m_enumVarFanBy.
    ''' </summary>
    Private Sub UpdateStructSmart_4_Ver2(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim shFunction As Short
        Dim strText As String

        m_structSystemParameters.Temp_Curve = dg_display(GetRowNumFromGridByName(dg_table, "System.Curve"))
        m_structSystemParameters.Temp3_In_Out = dg_display(GetRowNumFromGridByName(dg_table, "System.Temp3"))

        Dim objDeviceID As DeviceID
        Dim intRelayIndex As Integer = 0
        Dim enumDevice As DevicesGroups

        ' The relay loop works exactly as in UpdateStructSmart_4: rows with -1 are skipped, and
        ' "&" rows take two slots.
        For i = 0 To m_listIntRelaysRowsIndexes.Values.Count - 1
            Dim intRow As Integer = m_listIntRelaysRowsIndexes.Values(i)
            Dim enumRelay As RelaysNames = m_listIntRelaysRowsIndexes.Keys(i)
            shFunction = dg_display(intRow, 1)
            strText = dg_display(intRow, 0)
            If shFunction > -1 Then
                objDeviceID.Addr = m_objRelayHelper.GetDeviceIDByIndex(enumRelay, m_enumSmartType, shFunction)
                enumDevice = objDeviceID.GroupID
                m_structSystemParameters.Relays(intRelayIndex).DeviceID.Addr = objDeviceID.Addr
                If strText.Contains("&") Then
                    intRelayIndex += 1
                    If objDeviceID.Addr <> 0 Then
                        objDeviceID.Addr = m_objRelayHelper.GetHidenRelayDeviceID(objDeviceID.Addr)
                        m_structSystemParameters.Relays(intRelayIndex).DeviceID.Addr = objDeviceID.Addr
                    Else
                        m_structSystemParameters.Relays(intRelayIndex).DeviceID.Addr = 0
                    End If
                End If
                m_objDeviceManager.ConnectDeviceToIO(objDeviceID.Addr, enumRelay - 1, 0)
            End If
            intRelayIndex += 1
        Next

        m_structSystemParameters.Ana_Output1 = AnalogTransmit1(dg_display(GetRowNumFromGridByName(dg_table, "System.AnalogOutput1")))
        m_structSystemParameters.Ana_Output2 = AnalogTransmit2(dg_display(GetRowNumFromGridByName(dg_table, "System.AnalogOutput2")))


        m_structSystemParameters.History_Res = dg_display(GetRowNumFromGridByName(dg_table, "System.History"))
        ' Strings.Left and Strings.Right are the same functions as Microsoft.VisualBasic.Left and
        ' Right, so the time is split in the same way.
        m_structSystemParameters.Sys_Clock.Hour = Strings.Left(dg_display(GetRowNumFromGridByName(dg_table, "System.Time")), 2)
        m_structSystemParameters.Sys_Clock.Minute = Strings.Right(dg_display(GetRowNumFromGridByName(dg_table, "System.Time")), 2)

        m_structSystemParameters.Empty_House = dg_display(GetRowNumFromGridByName(dg_table, "System.Empty.House"))

        ' These are the two keys this variant adds to the UpdateStructSmart_4 set.
        m_structSystemParameters.Temp_Unit = dg_display(GetRowNumFromGridByName(dg_table, "System.Temp_Unit"))

        m_structSystemParameters.Var_Fan_By = dg_display(GetRowNumFromGridByName(dg_table, "System.Var_Fan_By"))


        ' The new fields are copied together with the existing ones, after all the grid reads.
        m_enumVarFanBy = m_structSystemParameters.Var_Fan_By
        m_enumEmptyHouse = m_structSystemParameters.Empty_House
        m_enumSmartCurve = m_structSystemParameters.Temp_Curve
        m_enumTemperatureSensor3Function = m_structSystemParameters.Temp3_In_Out
        m_enumTempUnit = m_structSystemParameters.Temp_Unit

        m_listEnumAnalogOutputsFunctions.Clear()
        If m_boolIsTriac Then
            m_listEnumAnalogOutputsFunctions.Add(Analog_Outputs.TRIAC)
        End If
        m_listEnumAnalogOutputsFunctions.Add(m_structSystemParameters.Ana_Output1)
        m_listEnumAnalogOutputsFunctions.Add(m_structSystemParameters.Ana_Output2)
    End Sub

    ''' <summary>
    ''' Same as UpdateStructSmart_4_Ver2, except that the converter for the second analog output is
    ''' chosen by m_enumSmartType.
    ''' </summary>
    Private Sub UpdateStructSmart_4_Ver3(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim shFunction As Short
        Dim strText As String
        m_structSystemParameters.Temp_Curve = dg_display(GetRowNumFromGridByName(dg_table, "System.Curve"))
        m_structSystemParameters.Temp3_In_Out = dg_display(GetRowNumFromGridByName(dg_table, "System.Temp3"))

        Dim objDeviceID As DeviceID
        Dim intRelayIndex As Integer = 0
        Dim enumDevice As DevicesGroups

        ' The relay slots are assigned with the same running index and "&" handling as in the
        ' other variants.
        For i = 0 To m_listIntRelaysRowsIndexes.Values.Count - 1
            Dim intRow As Integer = m_listIntRelaysRowsIndexes.Values(i)
            Dim enumRelay As RelaysNames = m_listIntRelaysRowsIndexes.Keys(i)
            shFunction = dg_display(intRow, 1)
            strText = dg_display(intRow, 0)
            If shFunction > -1 Then
                objDeviceID.Addr = m_objRelayHelper.GetDeviceIDByIndex(enumRelay, m_enumSmartType, shFunction)
                enumDevice = objDeviceID.GroupID
                m_structSystemParameters.Relays(intRelayIndex).DeviceID.Addr = objDeviceID.Addr
                If strText.Contains("&") Then
                    intRelayIndex += 1
                    If objDeviceID.Addr <> 0 Then
                        objDeviceID.Addr = m_objRelayHelper.GetHidenRelayDeviceID(objDeviceID.Addr)
                        m_structSystemParameters.Relays(intRelayIndex).DeviceID.Addr = objDeviceID.Addr
                    Else
                        m_structSystemParameters.Relays(intRelayIndex).DeviceID.Addr = 0
                    End If
                End If
                m_objDeviceManager.ConnectDeviceToIO(objDeviceID.Addr, enumRelay - 1, 0)
            End If
            intRelayIndex += 1
        Next

        m_structSystemParameters.Ana_Output1 = AnalogTransmit1(dg_display(GetRowNumFromGridByName(dg_table, "System.AnalogOutput1")))

        ' Only SmartType.Smart5 uses AnalogTransmit2New. Every other type uses AnalogTransmit2, as
        ' the other variants do. The first analog output always uses AnalogTransmit1.
        Select Case m_enumSmartType
            Case SmartType.Smart5
                m_structSystemParameters.Ana_Output2 = AnalogTransmit2New(dg_display(GetRowNumFromGridByName(dg_table, "System.AnalogOutput2")))
            Case Else
                m_structSystemParameters.Ana_Output2 = AnalogTransmit2(dg_display(GetRowNumFromGridByName(dg_table, "System.AnalogOutput2")))
        End Select



        m_structSystemParameters.History_Res = dg_display(GetRowNumFromGridByName(dg_table, "System.History"))
        m_structSystemParameters.Sys_Clock.Hour = Strings.Left(dg_display(GetRowNumFromGridByName(dg_table, "System.Time")), 2)
        m_structSystemParameters.Sys_Clock.Minute = Strings.Right(dg_display(GetRowNumFromGridByName(dg_table, "System.Time")), 2)

        m_structSystemParameters.Empty_House = dg_display(GetRowNumFromGridByName(dg_table, "System.Empty.House"))

        m_structSystemParameters.Temp_Unit = dg_display(GetRowNumFromGridByName(dg_table, "System.Temp_Unit"))

        m_structSystemParameters.Var_Fan_By = dg_display(GetRowNumFromGridByName(dg_table, "System.Var_Fan_By"))


        m_enumVarFanBy = m_structSystemParameters.Var_Fan_By
        m_enumEmptyHouse = m_structSystemParameters.Empty_House
        m_enumSmartCurve = m_structSystemParameters.Temp_Curve
        m_enumTemperatureSensor3Function = m_structSystemParameters.Temp3_In_Out
        m_enumTempUnit = m_structSystemParameters.Temp_Unit

        ' With TRIAC present, the second analog output value chosen above ends up at position 2 of
        ' the list; without it, at position 1.
        m_listEnumAnalogOutputsFunctions.Clear()
        If m_boolIsTriac Then
            m_listEnumAnalogOutputsFunctions.Add(Analog_Outputs.TRIAC)
        End If
        m_listEnumAnalogOutputsFunctions.Add(m_structSystemParameters.Ana_Output1)
        m_listEnumAnalogOutputsFunctions.Add(m_structSystemParameters.Ana_Output2)
    End Sub

    ''' <summary>
    ''' Variant without Temp_Unit and Var_Fan_By. It adds natural ventilation, tunnel fan, digital
    ''' input 2, potentiometer, calibration steps and the open and close values for two curtains.
    ''' </summary>
    Private Sub UpdateStructSmart(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim shFunction As Short
        Dim strText As String

        m_structSystemParameters.Temp_Curve = dg_display(GetRowNumFromGridByName(dg_table, "System.Curve"))
        m_structSystemParameters.Temp3_In_Out = dg_display(GetRowNumFromGridByName(dg_table, "System.Temp3"))

        ' These two are stored before the relay loop. Only Allow_Natural is later copied into an
        ' enum field.
        m_structSystemParameters.Allow_Natural = dg_display(GetRowNumFromGridByName(dg_table, "System.Natural.Vent"))
        m_structSystemParameters.Tunnel_Fan = dg_display(GetRowNumFromGridByName(dg_table, "System.Tunnel.Fan"))


        Dim objDeviceID As DeviceID
        Dim intRelayIndex As Integer = 0
        Dim enumDevice As DevicesGroups

        ' The relay loop is the same as in the other variants.
        For i = 0 To m_listIntRelaysRowsIndexes.Values.Count - 1
            Dim intRow As Integer = m_listIntRelaysRowsIndexes.Values(i)
            Dim enumRelay As RelaysNames = m_listIntRelaysRowsIndexes.Keys(i)
            shFunction = dg_display(intRow, 1)
            strText = dg_display(intRow, 0)
            If shFunction > -1 Then
                objDeviceID.Addr = m_objRelayHelper.GetDeviceIDByIndex(enumRelay, m_enumSmartType, shFunction)
                enumDevice = objDeviceID.GroupID
                m_structSystemParameters.Relays(intRelayIndex).DeviceID.Addr = objDeviceID.Addr
                If strText.Contains("&") Then
                    intRelayIndex += 1
                    If objDeviceID.Addr <> 0 Then
                        objDeviceID.Addr = m_objRelayHelper.GetHidenRelayDeviceID(objDeviceID.Addr)
                        m_structSystemParameters.Relays(intRelayIndex).DeviceID.Addr = objDeviceID.Addr
                    Else
                        m_structSystemParameters.Relays(intRelayIndex).DeviceID.Addr = 0
                    End If
                End If
                m_objDeviceManager.ConnectDeviceToIO(objDeviceID.Addr, enumRelay - 1, 0)
            End If
            intRelayIndex += 1
        Next

        m_structSystemParameters.Ana_Output1 = AnalogTransmit1(dg_display(GetRowNumFromGridByName(dg_table, "System.AnalogOutput1")))
        m_structSystemParameters.Ana_Output2 = AnalogTransmit2(dg_display(GetRowNumFromGridByName(dg_table, "System.AnalogOutput2")))


        ' Dig_In_2 and Pot are stored only in the struct. No enum field is updated from them.
        m_structSystemParameters.Dig_In_2 = dg_display(GetRowNumFromGridByName(dg_table, "System.DigitalIn2"))

        m_structSystemParameters.Pot = dg_display(GetRowNumFromGridByName(dg_table, "System.Potentiometer"))

        ' Read through GetValueFromGridByName by key from dg_table rather than from dg_display.
        ' The field's current value is passed as the last argument.
        m_structSystemParameters.Cal_Steps = GetValueFromGridByName(dg_table, "System.Cal.Steps", , , m_structSystemParameters.Cal_Steps)

        m_structSystemParameters.History_Res = dg_display(GetRowNumFromGridByName(dg_table, "System.History"))
        m_structSystemParameters.Sys_Clock.Hour = Strings.Left(dg_display(GetRowNumFromGridByName(dg_table, "System.Time")), 2)
        m_structSystemParameters.Sys_Clock.Minute = Strings.Right(dg_display(GetRowNumFromGridByName(dg_table, "System.Time")), 2)

        ' Index 0 of each curtain array holds the Open value and index 1 the Close value. Each is
        ' read with its own current value passed in, as Cal_Steps is.
        m_structSystemParameters.Curt_1(0) = GetValueFromGridByName(dg_table, "System.Curt1.Open", , , m_structSystemParameters.Curt_1(0))
        m_structSystemParameters.Curt_1(1) = GetValueFromGridByName(dg_table, "System.Curt1.Close", , , m_structSystemParameters.Curt_1(1))

        m_structSystemParameters.Curt_2(0) = GetValueFromGridByName(dg_table, "System.Curt2.Open", , , m_structSystemParameters.Curt_2(0))
        m_structSystemParameters.Curt_2(1) = GetValueFromGridByName(dg_table, "System.Curt2.Close", , , m_structSystemParameters.Curt_2(1))

        m_structSystemParameters.Empty_House = dg_display(GetRowNumFromGridByName(dg_table, "System.Empty.House"))

        ' Allow_Natural is the only one of this variant's extra fields copied to an enum field;
        ' Tunnel_Fan, Dig_In_2, Pot and the curtain values stay in the struct only.
        m_enumEmptyHouse = m_structSystemParameters.Empty_House
        m_enumAllowNatural = m_structSystemParameters.Allow_Natural
        m_enumSmartCurve = m_structSystemParameters.Temp_Curve
        m_enumTemperatureSensor3Function = m_structSystemParameters.Temp3_In_Out

        ' The output list is rebuilt in the same order as in the other variants, with TRIAC first
        ' when m_boolIsTriac is set.
        m_listEnumAnalogOutputsFunctions.Clear()
        If m_boolIsTriac Then
            m_listEnumAnalogOutputsFunctions.Add(Analog_Outputs.TRIAC)
        End If
        m_listEnumAnalogOutputsFunctions.Add(m_structSystemParameters.Ana_Output1)
        m_listEnumAnalogOutputsFunctions.Add(m_structSystemParameters.Ana_Output2)
    End Sub

#End Region

End Class
