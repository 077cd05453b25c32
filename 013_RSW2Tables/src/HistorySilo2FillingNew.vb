' Reuses the Silo1 filling table's layout and record handling for the second silo, changing only
' the table name, command ID and header text.
Imports DalnoMex

Public Class HistorySilo2FillingNew
    Inherits HistorySiloFillingNew

    Sub New()
        MyBase.New()
        m_strTableName = "Silo2 Filling"
        m_intTableCommandID = 27
    End Sub


    ''' <summary>
    ''' Uses the same keys as the base class's egg and default cases, but each header after the
    ''' first gets a " 2" suffix; breeder farms fall back to the default prefix here.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumns()
        Dim strColPrefix As String
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        If m_enumRSW2Type = RSW2_TYPES.TYPE_RSW2_EGG Then
            strColPrefix = "RSW2_His_Filling_Silo_col_New"
        Else
            strColPrefix = "RSW2_His_Filling_Silo_col"
        End If
        m_strListLanguageColumnsNames.Add(Language(strColPrefix & "0").ToString)
        For i As Integer = 1 To m_strListDBTableColumnsNames.Count - 1
            m_strListLanguageColumnsNames.Add(Language(strColPrefix & i).ToString & " 2")
        Next
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

End Class
