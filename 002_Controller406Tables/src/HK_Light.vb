''' <summary>
''' Extends the base light table with a relay-sized light structure. InitializeTable must run before
''' CopyData because it builds the m_structHK that CopyData reads and writes. CopyData moves that
''' structure to or from conv_buf, and SetRowsAndColsNum sizes the grid with one row per relay.
''' </summary>
Public Class HK_Light
    Inherits Controller_403_Tables.HK_Light

    Sub New()

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The argument is NofRelays - 1, which is the last index the CopyData loops reach on
        ' LightRelay, LightTarget and LightCurrent.
        m_structHK = New HK_Light_Struct(NofRelays - 1)

        m_strListLightMultiLang.Clear()
        ' Adds one name per enum value from LIGHT1 through AIR_HEADER_2, so the list length
        ' follows the enum range, not NofRelays.
        For i As Relays = Relays.LIGHT1 To Relays.AIR_HEADER_2
            m_strListLightMultiLang.Add(GetRelayLanguageString(CInt(i)))
        Next

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Dim j As Integer
        Dim i As Integer = 1

        ' The same i is passed to every call, starting at 1, so the call order fixes the buffer
        ' layout: three single values, then every relay value, then every target, then every
        ' current.
        ElementConverterA(conv_buf, m_structHK.SignalLight, data_direction, i)
        ElementConverterA(conv_buf, m_structHK.LightSpike, data_direction, i)
        ElementConverterA(conv_buf, m_structHK.NaturalLight, data_direction, i)

        For j = 0 To NofRelays - 1
            ElementConverterA(conv_buf, m_structHK.LightRelay(j), data_direction, i)
        Next
        For j = 0 To NofRelays - 1
            ElementConverterA(conv_buf, m_structHK.LightTarget(j), data_direction, i)
        Next
        For j = 0 To NofRelays - 1
            ElementConverterA(conv_buf, m_structHK.LightCurrent(j), data_direction, i)
        Next

    End Sub

    Public Overrides Sub SetRowsAndColsNum()

        ' The base's four columns (light, relay, target, current), a row a relay.
        m_intTableTotalColumns = 4
        m_intTableTotalRows = NofRelays

    End Sub

End Class
