''' <summary>
''' The Light hot key of the 4.08 and 4.09 (command 120, the 4.06's layout): its rows are the
''' family's own light relays, LIGHT1 to LIGHT4, named by the family's codes.
''' </summary>
Public Class HK_Light
    Inherits Controller_406_Tables.HK_Light

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_strListLightMultiLang.Clear()
        For i As Relays = Relays.LIGHT1 To Relays.LIGHT4
            m_strListLightMultiLang.Add(GetRelayLanguageString(CInt(i)))
        Next
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        MyBase.SetRowsAndColsNum()
        m_intTableTotalRows = m_strListLightMultiLang.Count
    End Sub

End Class

''' <summary>The XA layout of the same hot key (its flags are Shorts), its rows as HK_Light's.</summary>
Public Class HK_Light_XA
    Inherits Controller_406_Tables.HK_Light_XA

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_strListLightMultiLang.Clear()
        For i As Relays = Relays.LIGHT1 To Relays.LIGHT4
            m_strListLightMultiLang.Add(GetRelayLanguageString(CInt(i)))
        Next
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        MyBase.SetRowsAndColsNum()
        m_intTableTotalRows = m_strListLightMultiLang.Count
    End Sub

End Class
