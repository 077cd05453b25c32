' Overrides the base class's relay grouping with fixed number ranges. Heating is 1–64, fans are
' 65–109 and cooling is 110–121, and together these make up the climate range 1–121. Other relays
' are 122–262.
Imports Ralsator
Imports DalnoMex
Imports SolnoLio

Public Class EmergencySetting_PCI
    Inherits Controller_403_Tables.EmergencySetting_PCI

    Protected Overrides Function IsClimateRelay(relay As Integer) As Boolean
        If relay > 0 And relay <= 121 Then Return True Else Return False
    End Function
    Protected Overrides Function IsHeateRelay(relay As Integer) As Boolean
        If relay >= 1 And relay <= 64 Then Return True Else Return False
    End Function
    Protected Overrides Function IsFanRelay(relay As Integer) As Boolean
        If relay >= 65 And relay <= 109 Then Return True Else Return False
    End Function
    Protected Overrides Function IsCoolRelay(relay As Integer) As Boolean
        If relay >= 110 And relay <= 121 Then Return True Else Return False
    End Function
    Protected Overrides Function IsOtherRelay(relay As Integer) As Boolean
        ' This range begins where the climate range ends, so no relay is in both. Numbers below 1
        ' or above 262 match no group.
        If relay >= 122 And relay <= 262 Then Return True Else Return False
    End Function

End Class
