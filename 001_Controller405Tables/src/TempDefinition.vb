''' <summary>
''' Overrides the 4.03 temperature-definition table. Each device row gets one value per sensor
''' column and a language label built from the device's sensor group. Rows are filled in order and
''' stop at the first entry whose Device is not positive. GetSensorGroup turns a device code into a
''' group name and, through its ByRef argument, a sensor number. The number is taken from the digits
''' in the matching relay enum name, and ConvertDataFromStructureToDataTable appends it to the
''' label.
''' </summary>
Public Class TempDefinition
    Inherits Controller_403_Tables.TempDefinition

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim sensor_group As Integer
        Dim bit_counter As Integer = 1
        Dim temp As Short
        Dim sensor_num As String = ""
        For i As Integer = 0 To Me.m_intTableTotalRows - 1
            ' Filling stops at the first device code of 0 or less, so later rows stay empty even
            ' if they hold data.
            If Me.m_listStructTemperatureDefinition(i + 1).Device > 0 Then
                ' bit_counter and the sensor number restart for every device row.
                bit_counter = 1
                sensor_num = ""
                ' Columns 1 to the last column each hold one sensor value. Column 0 is reserved
                ' for the label.
                For j As Integer = 1 To Me.m_intTableTotalColumns - 1

                    temp = (Me.m_listStructTemperatureDefinition(i + 1).Sensors And bit_counter) / DalnoMex.Utilities.mul2(bit_counter)
                    dg_table.AddData(temp, i, j)
                Next

                ' Devices 134 and 135 are labelled by their group alone. Every other device gets a
                ' space and the sensor number after the group text.
                If Me.m_listStructTemperatureDefinition(i + 1).Device = 134 Or Me.m_listStructTemperatureDefinition(i + 1).Device = 135 Then
                    dg_table(i, 0, -1) = Me.Language("Temp_Def_" & Me.GetSensorGroup(Me.m_listStructTemperatureDefinition(i + 1).Device, sensor_num))
                Else
                    dg_table(i, 0, -1) = Me.Language("Temp_Def_" & Me.GetSensorGroup(Me.m_listStructTemperatureDefinition(i + 1).Device, sensor_num)) & " " & sensor_num
                End If
            Else
                Exit For
            End If

        Next
    End Sub

    ''' <summary>
    ''' Returns the group name used in the Temp_Def_ label key. sensor_num receives the digit suffix
    ''' taken from the enum name of the device code.
    ''' </summary>
    Protected Overrides Function GetSensorGroup(ByVal sensor As Short, Optional ByRef sensor_num As String = "") As String
        Dim digitis As Char() = {"1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "0"c}
        Dim index As Integer
        Dim sensors_group_as_string As String = ""
        Dim relay As modConsts.Relays = sensor
        ' The number is taken only for codes 1 to 174. It runs from the first digit of the Relays
        ' member name onward, so a member named like X12 gives "12".
        If relay > 0 And relay <= 174 Then
            index = relay.ToString().IndexOfAny(digitis)
            If index > -1 Then
                sensor_num = relay.ToString().Substring(index)
            End If
        End If
        ' The result is lowercased, and any "low" or "_op" text that followed the first digit is
        ' removed.
        sensor_num = sensor_num.ToLower.Replace("low", "")
        sensor_num = sensor_num.ToLower.Replace("_op", "")

        ' Codes 1 to 133 map onto the base group enum in fixed ranges, and both tunnel relays map
        ' to Tunnel_Curtain. Any other code is cast into the 4.05 group enum.
        Select Case relay
            Case 1 To 16
                sensors_group_as_string = Temp_Sensors_Groups.Heaters.ToString
            Case 17 To 64
                sensors_group_as_string = Temp_Sensors_Groups.Rad_Heaters.ToString
            Case 65 To 84
                sensors_group_as_string = Temp_Sensors_Groups.Tunnels.ToString
            Case 85 To 94
                sensors_group_as_string = Temp_Sensors_Groups.Exh_Fan.ToString
            Case 95 To 109
                sensors_group_as_string = Temp_Sensors_Groups.Stir_Fan.ToString
            Case 110 To 113
                sensors_group_as_string = Temp_Sensors_Groups.Cool.ToString
            Case 114 To 117
                sensors_group_as_string = Temp_Sensors_Groups.Cool_Pad.ToString
            Case 118 To 121
                sensors_group_as_string = Temp_Sensors_Groups.Foggers.ToString
            Case 122 To 129
                sensors_group_as_string = Temp_Sensors_Groups.Curtains.ToString
            Case 130 To 133
                sensors_group_as_string = Temp_Sensors_Groups.Ext_Sys.ToString
            Case modConsts.Relays.TUNNEL_OP, modConsts.Relays.TUNNEL_CL
                sensors_group_as_string = Temp_Sensors_Groups.Tunnel_Curtain.ToString
            Case Else
                ' A code with no member in that enum converts to its number as text.
                sensors_group_as_string = CType(sensor, Temp_Sensors_Groups_4_05).ToString
        End Select

        Return sensors_group_as_string
    End Function

    ''' <summary>
    ''' Members run from 0 through 11 (Tunnel_Curtain) and then from 259 (ATTIC) through 266
    ''' (TUNNEL_SETTING).
    ''' </summary>
    Protected Enum Temp_Sensors_Groups_4_05
        None
        Heaters
        Rad_Heaters
        Tunnels
        Exh_Fan
        Stir_Fan
        Cool
        Cool_Pad
        Foggers
        Curtains
        Ext_Sys
        Tunnel_Curtain
        ATTIC = 259
        OUTSIDE
        Third_BROOD
        Second_BROOD
        First_BROOD
        FULL_HOUSE
        NATURAL
        TUNNEL_SETTING
    End Enum
End Class
