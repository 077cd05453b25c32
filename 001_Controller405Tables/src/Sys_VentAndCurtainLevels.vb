''' <summary>
''' Maps the attic stop fan between its stored index and a Relays code. 0 means NONE, and k above 0
''' means code 64 + k, so 1 is TUN_FAN1 and 30 is EXH_FAN10. The combo in the given row lists NONE,
''' then TUN_FAN1 to EXH_FAN10, so a combo position equals the stored index.
''' </summary>
Public Class Sys_VentAndCurtainLevels
    Inherits Controller_403_Tables.Sys_VentAndCurtainLevels

    Protected Overrides Function GetAtticStopFanDeviceString() As String
        Dim RELAY As Relays = Relays.NONE

        If (Me.m_structSysCurtain.Attic_Stop_Fan > 0) Then
            RELAY = Relays.RADIANT16IGNITION
        End If

        RELAY += Me.m_structSysCurtain.Attic_Stop_Fan
        Return GetRelayLanguageString(RELAY)
    End Function

    Protected Overrides Sub SetAtticStopFanDeviceCombo(ByVal AtticStopFanRow As Integer, ByRef dg_display As DalnoMex.datagridDisplay)
        dg_display.ComboCellList(AtticStopFanRow, 1) = GetRelayLanguageString(Relays.NONE)

        For RELAY As Relays = Relays.TUN_FAN1 To Relays.EXH_FAN10
            dg_display.ComboCellList(AtticStopFanRow, 1) = GetRelayLanguageString(RELAY)
        Next
    End Sub
End Class
