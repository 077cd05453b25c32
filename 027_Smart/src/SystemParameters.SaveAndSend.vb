' Fills the shared m_structSystemParameters from a grid of system settings, rebinds each relay
' row's device to its IO, and copies the results into the enum fields that UpdateVariables later
' writes out. The two UpdateStructSmart versions walk the same rows in the same order. They differ
' only in how the second analog output is converted and in whether a NONE entry holds the first
' slot of the analog-output list. The structure must be initialized before either version runs,
' because both write straight into its arrays. UpdateVariables should run after them, since it
' reads the enum fields they set.
Imports System.Runtime.InteropServices
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits cSmartTable


#Region "Save And Send"

    ''' <summary>
    ''' Snapshot of the system settings taken from the grid; its arrays stay Nothing until
    ''' initialize is called.
    ''' </summary>
    Public Structure structSystemParameters
        ''' <summary>
        ''' Ten slots (0 to 9) after initialize; a relay row whose text contains "&amp;" fills two
        ''' consecutive slots.
        ''' </summary>
        Public Relays() As DeviceManager.structIOAttribute

        ''' <summary>
        ''' Two entries after initialize, index 0 read from the open row and index 1 from the close
        ''' row; Curt_2 is laid out the same way.
        ''' </summary>
        Public Curt_1() As Short
        Public Curt_2() As Short

        ''' <summary>
        ''' Only Hour and Minute are set from the grid; Second and Dummy keep whatever they held
        ''' before.
        ''' </summary>
        Public Sys_Clock As Clock_Struct

        Public Empty_House As Byte
        Public Allow_Natural As Byte

        Public Ana_Output1 As Short
        Public Ana_Output2 As Short

        Public Temp_Curve As Byte
        Public Max_Relay_Number As Byte

        Public Temp3_In_Out As Byte

        Public Dig_In_2 As Byte
        Public Pot As Byte
        Public Cal_Steps As Byte

        Public Unit As Byte
        Public BaudRate As Byte

        Public History_Res As Byte
        Public Tunnel_Fan As Byte
        Public Temp_Unit As Byte
        Public Var_Fan_By As Byte

        ''' <summary>
        ''' Must run before UpdateStructSmart_Ver2 or Ver3, which index Relays, Curt_1 and Curt_2
        ''' directly and would fail on a Nothing array.
        ''' </summary>
        Public Sub initialize()
            ReDim Relays(9)
            ReDim Curt_1(1)
            ReDim Curt_2(1)
        End Sub
    End Structure

    ''' <summary>
    ''' Four single-byte fields holding a time of day.
    ''' </summary>
    Public Structure Clock_Struct
        Public Hour As Byte
        Public Minute As Byte
        Public Second As Byte
        Public Dummy As Byte
    End Structure

    ''' <summary>
    ''' Reads column 1 of dg_display at rows located by name in dg_table, then rebinds relays and
    ''' refreshes the enum fields and the analog-output list.
    ''' </summary>
    Private Sub UpdateStructSmart_Ver2(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        Dim RelayNum As Integer = 0
        Dim DeviceID As DeviceID

        Dim OutputNum As Integer
        Dim OutputBoard As Integer

        Dim RelayText As String
        Dim RelayGroupID As DevicesGroups

        ' Each row index comes from a name lookup in dg_table, while the value is taken from
        ' dg_display, so both grids must keep the same row order.
        m_structSystemParameters.Temp_Curve = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Curve", 0, Nothing), 1)
        m_structSystemParameters.Temp3_In_Out = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Temp3", 0, Nothing), 1)
        m_structSystemParameters.Allow_Natural = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Natural.Vent", 0, Nothing), 1)
        m_structSystemParameters.Tunnel_Fan = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Tunnel.Fan", 0, Nothing), 1)

        ' Walks the relay rows in key order with a running slot number. Every row uses one slot,
        ' and a "&" row with an output uses two. For rows A, B with "&", and C, the slots are A=0,
        ' B=1, B's hidden relay=2 and C=3. Together the rows may need at most ten slots.
        For i = 0 To m_listIntRelaysRowsIndexes.Values.Count - 1
            Dim rowIndex As Integer = m_listIntRelaysRowsIndexes.Values(i)
            Dim relayEnumValue As RelaysNames = m_listIntRelaysRowsIndexes.Keys(i)

            ' Column 1 holds the chosen output number and column 0 holds the row text that is
            ' checked for "&".
            OutputNum = dg_display.Item(rowIndex, 1)
            RelayText = dg_display.Item(rowIndex, 0)

            ' When no output is chosen (-1), the slot is skipped but still counted, so it keeps
            ' its earlier address and no IO is rebound.
            If OutputNum > -1 Then
                DeviceID.Addr = m_objRelayHelper.GetDeviceIDByIndex(relayEnumValue, m_enumSmartType, OutputNum)
                RelayGroupID = DeviceID.GroupID

                m_structSystemParameters.Relays(RelayNum).DeviceID.Addr = DeviceID.Addr
                ' A "&" row takes the next slot for a hidden relay derived from the main address.
                ' A zero address is copied as zero without asking for a hidden relay.
                If RelayText.Contains("&") Then
                    RelayNum += 1

                    If DeviceID.Addr <> 0 Then
                        DeviceID.Addr = m_objRelayHelper.GetHidenRelayDeviceID(DeviceID.Addr)
                        m_structSystemParameters.Relays(RelayNum).DeviceID.Addr = DeviceID.Addr
                    Else
                        m_structSystemParameters.Relays(RelayNum).DeviceID.Addr = 0
                    End If

                End If
                ' After a "&" row with a nonzero address, DeviceID.Addr already holds the
                ' hidden-relay value, so that value is the one connected. The IO index is the
                ' relay enum value minus one.
                m_objDeviceManager.ConnectDeviceToIO(DeviceID.Addr, relayEnumValue - 1, Global.DeviceManager.IO_STATE.Deactive)
            End If

            ' Runs for every row, including skipped ones, so slot numbers depend only on row
            ' position and "&" rows.
            RelayNum += 1
        Next i

        ' Grid values pass through AnalogTransmit1 and AnalogTransmit2 before being stored as
        ' Shorts.
        m_structSystemParameters.Ana_Output1 = AnalogTransmit1(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.AnalogOutput1", 0, Nothing), 1))

        m_structSystemParameters.Ana_Output2 = AnalogTransmit2(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.AnalogOutput2", 0, Nothing), 1))
        m_structSystemParameters.Dig_In_2 = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.DigitalIn2", 0, Nothing), 1)
        m_structSystemParameters.Pot = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Potentiometer", 0, Nothing), 1)
        ' Unlike the neighbouring fields, this value is read through dg_table, with the current
        ' struct value passed in.
        m_structSystemParameters.Cal_Steps = Utilities.GetValueFromGridByName(dg_table, "System.Cal.Steps", 0, 0, m_structSystemParameters.Cal_Steps)
        m_structSystemParameters.History_Res = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.History", 0, Nothing), 1)

        ' Hour is the first two characters and Minute the last two of the time text. "07:45" gives
        ' 7 and 45, so the text is expected to carry a two-digit hour.
        m_structSystemParameters.Sys_Clock.Hour = Left(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Time", 0, Nothing), 1), 2)
        m_structSystemParameters.Sys_Clock.Minute = Right(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Time", 0, Nothing), 1), 2)

        ' Open and close times are read through dg_table, each passing the value currently held in
        ' its slot.
        m_structSystemParameters.Curt_1(0) = Utilities.GetValueFromGridByName(dg_table, "System.Curt1.Open", 0, 0, m_structSystemParameters.Curt_1(0))
        m_structSystemParameters.Curt_1(1) = Utilities.GetValueFromGridByName(dg_table, "System.Curt1.Close", 0, 0, m_structSystemParameters.Curt_1(1))
        m_structSystemParameters.Curt_2(0) = Utilities.GetValueFromGridByName(dg_table, "System.Curt2.Open", 0, 0, m_structSystemParameters.Curt_2(0))
        m_structSystemParameters.Curt_2(1) = Utilities.GetValueFromGridByName(dg_table, "System.Curt2.Close", 0, 0, m_structSystemParameters.Curt_2(1))

        m_structSystemParameters.Empty_House = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Empty.House", 0, Nothing), 1)

        m_structSystemParameters.Temp_Unit = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Temp_Unit", 0, Nothing), 1)
        m_structSystemParameters.Var_Fan_By = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Var_Fan_By", 0, Nothing), 1)
        ' Mirrors the struct into the enum fields that UpdateVariables writes out.
        m_enumVarFanBy = m_structSystemParameters.Var_Fan_By
        m_enumEmptyHouse = m_structSystemParameters.Empty_House
        m_enumAllowNatural = m_structSystemParameters.Allow_Natural
        m_enumSmartCurve = m_structSystemParameters.Temp_Curve
        m_enumTemperatureSensor3Function = m_structSystemParameters.Temp3_In_Out
        m_enumTempUnit = m_structSystemParameters.Temp_Unit

        ' The list is rebuilt on each call. It holds TRIAC followed by both outputs when
        ' m_boolIsTriac is set, and only the two outputs otherwise, so positions shift with that
        ' flag.
        m_listEnumAnalogOutputsFunctions.Clear()
        If m_boolIsTriac Then
            m_listEnumAnalogOutputsFunctions.Add(Analog_Outputs.TRIAC)
        End If

        m_listEnumAnalogOutputsFunctions.Add(m_structSystemParameters.Ana_Output1)
        m_listEnumAnalogOutputsFunctions.Add(m_structSystemParameters.Ana_Output2)
    End Sub

    ''' <summary>
    ''' Same steps as UpdateStructSmart_Ver2. The exceptions are the model-dependent conversion of
    ''' analog output 2 and an analog-output list that always has three entries.
    ''' </summary>
    Private Sub UpdateStructSmart_Ver3(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        Dim RelayNum As Integer = 0
        Dim DeviceID As DeviceID

        Dim OutputNum As Integer
        Dim OutputBoard As Integer

        Dim RelayText As String
        Dim RelayGroupID As DevicesGroups

        m_structSystemParameters.Temp_Curve = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Curve", 0, Nothing), 1)
        m_structSystemParameters.Temp3_In_Out = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Temp3", 0, Nothing), 1)
        m_structSystemParameters.Allow_Natural = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Natural.Vent", 0, Nothing), 1)
        m_structSystemParameters.Tunnel_Fan = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Tunnel.Fan", 0, Nothing), 1)

        For i = 0 To m_listIntRelaysRowsIndexes.Values.Count - 1
            Dim rowIndex As Integer = m_listIntRelaysRowsIndexes.Values(i)
            Dim relayEnumValue As RelaysNames = m_listIntRelaysRowsIndexes.Keys(i)

            OutputNum = dg_display.Item(rowIndex, 1)
            RelayText = dg_display.Item(rowIndex, 0)

            ' Same slot and hidden-relay rules as in UpdateStructSmart_Ver2: skipped rows still
            ' use a slot, and "&" rows use two.
            If OutputNum > -1 Then
                DeviceID.Addr = m_objRelayHelper.GetDeviceIDByIndex(relayEnumValue, m_enumSmartType, OutputNum)
                RelayGroupID = DeviceID.GroupID

                m_structSystemParameters.Relays(RelayNum).DeviceID.Addr = DeviceID.Addr
                If RelayText.Contains("&") Then
                    RelayNum += 1

                    If DeviceID.Addr <> 0 Then
                        DeviceID.Addr = m_objRelayHelper.GetHidenRelayDeviceID(DeviceID.Addr)
                        m_structSystemParameters.Relays(RelayNum).DeviceID.Addr = DeviceID.Addr
                    Else
                        m_structSystemParameters.Relays(RelayNum).DeviceID.Addr = 0
                    End If

                End If
                m_objDeviceManager.ConnectDeviceToIO(DeviceID.Addr, relayEnumValue - 1, Global.DeviceManager.IO_STATE.Deactive)
            End If


            RelayNum += 1
        Next i

        m_structSystemParameters.Ana_Output1 = AnalogTransmit1(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.AnalogOutput1", 0, Nothing), 1))
        ' Chooses the converter by the model recorded in m_enumOriginalSmartType, not
        ' m_enumSmartType. Both Hexadron2 variants keep AnalogTransmit2, and every other model
        ' uses AnalogTransmit2New.
        Select Case m_enumOriginalSmartType
            Case DalnoMex.SmartType.Hexadron2, DalnoMex.SmartType.Hexadron2_Industry
                m_structSystemParameters.Ana_Output2 = AnalogTransmit2(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.AnalogOutput2", 0, Nothing), 1))
            Case Else
                m_structSystemParameters.Ana_Output2 = AnalogTransmit2New(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.AnalogOutput2", 0, Nothing), 1))
        End Select

        m_structSystemParameters.Dig_In_2 = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.DigitalIn2", 0, Nothing), 1)
        m_structSystemParameters.Pot = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Potentiometer", 0, Nothing), 1)
        m_structSystemParameters.Cal_Steps = Utilities.GetValueFromGridByName(dg_table, "System.Cal.Steps", 0, 0, m_structSystemParameters.Cal_Steps)
        m_structSystemParameters.History_Res = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.History", 0, Nothing), 1)

        m_structSystemParameters.Sys_Clock.Hour = Left(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Time", 0, Nothing), 1), 2)
        m_structSystemParameters.Sys_Clock.Minute = Right(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Time", 0, Nothing), 1), 2)

        m_structSystemParameters.Curt_1(0) = Utilities.GetValueFromGridByName(dg_table, "System.Curt1.Open", 0, 0, m_structSystemParameters.Curt_1(0))
        m_structSystemParameters.Curt_1(1) = Utilities.GetValueFromGridByName(dg_table, "System.Curt1.Close", 0, 0, m_structSystemParameters.Curt_1(1))
        m_structSystemParameters.Curt_2(0) = Utilities.GetValueFromGridByName(dg_table, "System.Curt2.Open", 0, 0, m_structSystemParameters.Curt_2(0))
        m_structSystemParameters.Curt_2(1) = Utilities.GetValueFromGridByName(dg_table, "System.Curt2.Close", 0, 0, m_structSystemParameters.Curt_2(1))

        m_structSystemParameters.Empty_House = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Empty.House", 0, Nothing), 1)

        m_structSystemParameters.Temp_Unit = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Temp_Unit", 0, Nothing), 1)
        m_structSystemParameters.Var_Fan_By = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "System.Var_Fan_By", 0, Nothing), 1)
        m_enumVarFanBy = m_structSystemParameters.Var_Fan_By
        m_enumEmptyHouse = m_structSystemParameters.Empty_House
        m_enumAllowNatural = m_structSystemParameters.Allow_Natural
        m_enumSmartCurve = m_structSystemParameters.Temp_Curve
        m_enumTemperatureSensor3Function = m_structSystemParameters.Temp3_In_Out
        m_enumTempUnit = m_structSystemParameters.Temp_Unit

        ' The first entry is TRIAC or NONE, so Ana_Output1 and Ana_Output2 always land at indexes
        ' 1 and 2.
        m_listEnumAnalogOutputsFunctions.Clear()
        If m_boolIsTriac Then
            m_listEnumAnalogOutputsFunctions.Add(Analog_Outputs.TRIAC)
        Else
            m_listEnumAnalogOutputsFunctions.Add(Analog_Outputs.NONE)
        End If

        m_listEnumAnalogOutputsFunctions.Add(m_structSystemParameters.Ana_Output1)
        m_listEnumAnalogOutputsFunctions.Add(m_structSystemParameters.Ana_Output2)
    End Sub

#End Region

#Region "Save To Table"

    ''' <summary>
    ''' Appends values in a fixed order that readers of the list depend on. The first five are
    ''' curve, empty house, natural ventilation, the analog-output list and sensor 3 function.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef VariablesList As System.Collections.Generic.List(Of Object))
        VariablesList.Add(m_enumSmartCurve)
        VariablesList.Add(m_enumEmptyHouse)
        VariablesList.Add(m_enumAllowNatural)
        VariablesList.Add(m_listEnumAnalogOutputsFunctions)
        VariablesList.Add(m_enumTemperatureSensor3Function)

        ' Version 1 tables get a single placeholder 0, giving six entries. Any other version gets
        ' temperature unit and Var_Fan_By, giving seven.
        Select Case MyBase.Table_Version
            Case 1
                VariablesList.Add(0)
            Case Else
                ' Refreshes m_enumTempUnit from the struct so it matches the last grid read before
                ' being written.
                m_enumTempUnit = m_structSystemParameters.Temp_Unit
                VariablesList.Add(m_enumTempUnit)
                VariablesList.Add(m_enumVarFanBy)
        End Select
    End Sub

#End Region

#Region "Sys Functions"

    ''' <summary>
    ''' Every table version is checked by ValueValidationVer1.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ValueValidationVer1(row_num, col_num, dg_table)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Return True
    End Function

    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

#End Region
End Class
