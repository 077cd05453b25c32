' Replaces how temperature-definition rows are labeled for this controller, reusing the data and
' layout of the base TempDefinition. ConvertDataFromStructureToDataTable walks the definition list
' and fills the sensor columns from each entry's sensors field. It asks GetSensorGroup for a group
' name plus a number taken from the relay name, and the two form a localized label in column 0.
' Temp_Sensors_Groups provides the group names, and its values also serve as sensor numbers
' outside the relay ranges.
Imports Controller_408_Tables
Imports Controller_407_Tables
Imports SolnoLio
Imports DalnoMex
Public Class TempDefinition
    Inherits Controller_408_Tables.TempDefinition


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i, j As Integer
        Dim sensor_bit As Short
        Dim y As String = ""

        j = 1
        ' Row i shows list entry i + 1. The first entry with device 0 or less ends the walk, and
        ' later rows are left untouched.
        For i = 0 To m_intTableTotalRows - 1
            If (m_listStructTemperatureDefinition(i + 1).device > 0) Then
                j = 1
                For x = 1 To m_intTableTotalColumns
                    sensor_bit = CShort((m_listStructTemperatureDefinition(i + 1).sensors And j) / mul2(j))

                    dg_table.AddData(sensor_bit, i, x)
                Next
                ' Devices 134 and 135 are labeled with the group text alone. Any other device gets
                ' the group text followed by a space and the number from y.
                If (m_listStructTemperatureDefinition(i + 1).device = 134) Or (m_listStructTemperatureDefinition(i + 1).device = 135) Then
                    dg_table(i, 0) = Language.Item("Temp_Def_" & GetSensorGroup(m_listStructTemperatureDefinition(i + 1).device, y))
                Else
                    dg_table(i, 0) = Language.Item("Temp_Def_" & GetSensorGroup(m_listStructTemperatureDefinition(i + 1).device, y)) & " " & y

                End If
            Else
                Exit For
            End If

        Next
    End Sub
    ''' <summary>
    ''' sensor_num is left as passed in when the value is outside 1 to VALVE or its name holds
    ''' no digit. Otherwise it is the name from its first digit on, lower-cased, with "low" and
    ''' "_op" removed. For a value in range named RADIANT1LOW, it would be "1".
    ''' </summary>
    Protected Overrides Function GetSensorGroup(sensor As Short, Optional ByRef sensor_num As String = "") As String
        Dim nums As Char() = {"1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "0"c}
        Dim result As String
        result = ""
        Dim ind As Integer

        Dim temp As Relays = sensor
        If temp > 0 And temp <= Relays.VALVE Then
            ind = temp.ToString.IndexOfAny(nums)
            If ind > -1 Then sensor_num = temp.ToString.Substring(ind)
        End If
        sensor_num = sensor_num.ToLower.Replace("low", "")
        sensor_num = sensor_num.ToLower.Replace("_op", "")

        ' Relay ranges map onto group names that become the 'Temp_Def_' key. Case Else reads the
        ' raw number as a Temp_Sensors_Groups value, so it names a group only when it equals one
        ' of that enum's values and otherwise comes back as digits.
        Select Case temp
            Case Relays.HEAT1 To Relays.HEAT16
                result = Temp_Sensors_Groups.Heaters.ToString
            Case Relays.RADIANT1LOW To Relays.RADIANT16IGNITION
                result = Temp_Sensors_Groups.Rad_Heaters.ToString
            Case Relays.TUN_FAN1 To Relays.TUN_FAN20
                result = Temp_Sensors_Groups.Tunnels.ToString
            Case Relays.EXH_FAN1 To Relays.EXH_FAN10
                result = Temp_Sensors_Groups.Exh_Fan.ToString
            Case Relays.STIRFAN1 To Relays.STIRFAN15
                result = Temp_Sensors_Groups.Stir_Fan.ToString
            Case Relays.COOL1 To Relays.COOL4
                result = Temp_Sensors_Groups.Cool.ToString
            Case Relays.COOL_PAD1 To Relays.COOL_PAD4
                result = Temp_Sensors_Groups.Cool_Pad.ToString
            Case Relays.FOGGER1 To Relays.FOGGER4
                result = Temp_Sensors_Groups.Foggers.ToString
            Case Relays.CURT1_Op To Relays.CURT4_CL
                result = Temp_Sensors_Groups.Curtains.ToString
            Case Relays.EXT_SYS1 To Relays.EXT_SYS4
                result = Temp_Sensors_Groups.Ext_Sys.ToString
            Case Relays.TUNNEL_OP, Relays.TUNNEL_CL
                result = Temp_Sensors_Groups.Tunnel_Curtain.ToString
            Case Relays.EGG_ROOM
                result = Temp_Sensors_Groups.EGG_ROOM.ToString
            Case Else
                result = CType(sensor, Temp_Sensors_Groups).ToString
        End Select
        Return result
    End Function
    ''' <summary>
    ''' None to Tunnel_Curtain run from 0 to 11. EGG_ROOM is fixed at 269, so the members after it
    ''' run from 270 to 277, which are the numbers Case Else in GetSensorGroup can match.
    ''' </summary>
    Protected Enum Temp_Sensors_Groups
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
        EGG_ROOM = 269
        ATTIC
        OUTSIDE
        Third_BROOD
        Second_BROOD
        First_BROOD
        FULL_HOUSE
        NATURAL
        TUNNEL_SETTING
    End Enum
End Class
