''' <summary>
''' After base initialization, replaces the light combo choices with a none entry followed by relay
''' codes 148 to 151, which are LIGHT1 to LIGHT4 in Relays.
''' </summary>
Public Class Sys_Light
    Inherits Controller_403_Tables.Sys_Light
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Me.m_strListLightsComboText.Clear()
        Me.m_strListLightsComboText.AddRange({Language("PP_NONE"), GetRelayLanguageString(148), GetRelayLanguageString(149), GetRelayLanguageString(150), GetRelayLanguageString(151)})
    End Sub
End Class
