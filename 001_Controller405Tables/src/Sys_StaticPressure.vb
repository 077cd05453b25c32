''' <summary>
''' Maps the second pressure device between its stored index and a Relays code. Index 0 is NONE, and
''' any k above 0 is RADIANT16IGNITION (64) plus k, so 1 is TUN_FAN1 (65) and 21 is EXH_FAN1 (85).
''' The combo lists NONE, then TUN_FAN1 through EXH_FAN10, in that same index order.
''' </summary>
Public Class Sys_StaticPressure
    Inherits Controller_403_Tables.Sys_StaticPressure

    Protected Overrides Function Get2ndPressureString() As String
        Dim RELAY As Relays = Relays.NONE

        If (Me.m_structSysPressure.SecondPressureFan > 0) Then
            RELAY = Relays.RADIANT16IGNITION
        End If

        RELAY += Me.m_structSysPressure.SecondPressureFan
        Return GetRelayLanguageString(RELAY)
    End Function


    Protected Overrides Sub SetScondPressureDeviceCombo(ByRef dg_display As DalnoMex.datagridDisplay)
        dg_display.ComboCellList(10, 1) = GetRelayLanguageString(Relays.NONE)

        For RELAY As Relays = Relays.TUN_FAN1 To Relays.EXH_FAN10
            dg_display.ComboCellList(10, 1) = GetRelayLanguageString(RELAY)
        Next
    End Sub
End Class
