' Builds one light-relay column for each relay from LIGHT1 to IND_LIGHT12 that appears in the
' relay layout. The no-feed-day table reuses this column setup under command ID 38.
Option Strict Off
Option Explicit On

Imports DalnoMex
Imports Controller_405_Tables.modConsts

Public Class LightForFeedDays
  Inherits Controller_405_Tables.LightForFeedDays

  Protected Overrides Sub SetLightDevicesPreferences()

    For i As Relays = Relays.LIGHT1 To Relays.IND_LIGHT12
      SearchedValue = i
      If Array.Exists(_RelaysLayout, AddressOf FindItemInArray) Then
        m_intTableTotalColumns += 1
        ' The bit value comes from the relay's offset from LIGHT1: LIGHT1 gives 1 and the third
        ' relay gives 4.
        m_ExistLightRelay.Add(2 ^ (i - Relays.LIGHT1))
        m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(i))
        m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - Relays.LIGHT1))
        m_intListColumnRelayType.Add(COLUMN_TYPE.LIGHT)
      End If
    Next i

  End Sub

End Class

Public Class LightForNoFeedDays
    Inherits LightForFeedDays
    Public Sub New()
        m_intTableCommandID = 38
    End Sub
End Class
