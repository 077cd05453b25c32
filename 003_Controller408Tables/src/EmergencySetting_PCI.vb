''' <summary>
''' The 4.06 emergency setting table on the 4.08 relay codes: the other relays run on through the
''' egg room outputs (179-187) and the 80 AS relays to AS_RELAY_80 (267), as the 4.03 and 4.06
''' tables end them at their last AS relay.
''' </summary>
Public Class EmergencySetting_PCI
    Inherits Controller_406_Tables.EmergencySetting_PCI

    Protected Overrides Function IsOtherRelay(relay As Integer) As Boolean
        Return relay >= 122 And relay <= modConsts.Relays.AS_RELAY_80
    End Function

End Class
