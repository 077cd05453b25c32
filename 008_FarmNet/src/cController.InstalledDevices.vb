' Counts the devices installed in a named group so callers can size per-group work. Temperature
' sensors are counted from their current readings, and silos are a fixed number. Every other group
' is counted by case-insensitive substring matches against the relay names from
' GetInstalledRelaysNames. A group name not listed falls out of the Select, and the function
' returns Integer's default, 0.
Imports DalnoMex

Partial Public MustInherit Class cController
    ''' <summary>
    ''' The group name must match a Case label exactly, since Select Case compares strings with
    ''' equality.
    ''' </summary>
    Protected Overridable Function GetTotalInstalledDevicesForGroup(DeviceGroupName As String, Optional ByVal _TypeOfIO As TypeOfIO = TypeOfIO.Relay) As Integer
        ' The relay names are fetched once and filtered separately by each group's keywords, so
        ' one relay name can count toward several groups.
        Dim ListOfInstalledRelays As List(Of String) = Me.GetInstalledRelaysNames
        Select Case DeviceGroupName
            Case "Temperature"
                ' A reading counts only if it divided by 100 lies strictly between 0 and 100. A
                ' raw 2350 gives 23.5 and counts, while 0, negatives and 10000 or more do not.
                Return m_listIntTemperatureSensorsRead.Where(Function(x) x / 100 > 0 And x / 100 < 100).Count
            Case "Silo"
                ' This returns 2 without looking at the relay names.
                Return 2
            Case "Heat"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("HEAT")).Count
            Case "RadiantLow"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("RADIANT") And x.ToUpper.Contains("LOW")).Count
            Case "RadiantHigh"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("RADIANT") And x.ToUpper.Contains("HIGH")).Count
            Case "TunnelFan"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("TUN_FAN")).Count
            Case "ExhaustFan"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("EXH_FAN")).Count
            Case "StirFan"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("STIRFAN")).Count
            Case "Cool"
                ' Any name containing COOL_PAD also contains COOL, so cooling pads are counted
                ' here as well as under CoolPad.
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("COOL")).Count
            Case "CoolPad"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("COOL_PAD")).Count
            Case "Fogger"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("FOGGER")).Count
            Case "TunnelOpen"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("TUNNEL_OP")).Count
            Case "CurtainOpen"
                ' Both substrings may appear anywhere in the name, in any order.
                Return ListOfInstalledRelays.Where(Function(x) (x.ToUpper.Contains("CURT") And x.ToUpper.Contains("OP"))).Count
            Case "InletOpen"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("INLET_OP")).Count
            Case "ExtraSystem"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("EXT_SYS")).Count
            Case "Water"
                ' Names containing MAIN, BYPASS, LINE or ON_DEMAND are left out here because the
                ' four water groups below count them.
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("WATER") And Not (x.ToUpper.Contains("MAIN") Or x.ToUpper.Contains("BYPASS") Or x.ToUpper.Contains("LINE") Or x.ToUpper.Contains("ON_DEMAND"))).Count
            Case "Feed"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("FEED")).Count
            Case "Auger"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("AUGER")).Count
            Case "WaterMain"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("WATER") And x.ToUpper.Contains("MAIN")).Count
            Case "WaterBypass"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("WATER") And x.ToUpper.Contains("BYPASS")).Count
            Case "WaterLine"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("WATER") And x.ToUpper.Contains("LINE")).Count
            Case "WaterOnDemand"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("WATER") And x.ToUpper.Contains("ON_DEMAND")).Count
            Case "Light"
                Return ListOfInstalledRelays.Where(Function(x) x.ToUpper.Contains("LIGHT")).Count
        End Select
    End Function
End Class
