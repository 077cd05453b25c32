' Maps the attic stop fan code to a relay name: 0 gives NONE, and n gives RADIANT16IGNITION plus
' n. It fills that row's combo with NONE, then TUN_FAN1 through Watering_Fan, the same scheme as
' the second pressure fan.
Imports DalnoMex

Public Class Sys_VentAndCurtainLevels
    Inherits Controller_405_Tables.Sys_VentAndCurtainLevels

Protected Overrides Function GetAtticStopFanDeviceString() As String
    Dim Ans As Relays = Relays.NONE
    If m_structSysCurtain.Attic_Stop_Fan > 0 Then
        Ans = Relays.RADIANT16IGNITION
    End If

    Ans += Me.m_structSysCurtain.Attic_Stop_Fan

    Return (GetRelayLanguageString(Ans))
End Function
Protected Overrides Sub SetAtticStopFanDeviceCombo(ByVal AtticStopFanRow As Integer, ByRef dg_display As datagridDisplay)
    dg_display.ComboCellList(AtticStopFanRow, 1) = (GetRelayLanguageString(Relays.NONE))

    For i As Relays = Relays.TUN_FAN1 To Relays.Watering_Fan
        dg_display.ComboCellList(AtticStopFanRow, 1) = (GetRelayLanguageString(i))
    Next

End Sub

End Class
