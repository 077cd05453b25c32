''' <summary>
''' Replaces the inherited light combo texts with a "none" entry followed by relay language strings
''' 148 to 151, after base initialization has run.
''' </summary>
Public Class Sys_Light
    Inherits Controller_405_Tables.Sys_Light

Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
    MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    m_strListLightsComboText.Clear()
        m_strListLightsComboText.AddRange(New String() {CStr(Language("PP_NONE")), GetRelayLanguageString(148), GetRelayLanguageString(149), GetRelayLanguageString(150), GetRelayLanguageString(151)})
End Sub
End Class
