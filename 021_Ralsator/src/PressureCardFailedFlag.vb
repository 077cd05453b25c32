''' <summary>
''' Holds a DalnoMex.YES_NO flag for table command 73 on a cPlatinumTable base; CopyData passes it
''' and conv_buf to ElementConverter only when Table_Version is 1.
''' </summary>
Public Class PressureCardFailedFlag
    Inherits SolnoLio.cPlatinumTable

    Private m_enumPressureCardFailed As DalnoMex.YES_NO

    Public Sub New()
        m_intTableCommandID = 73
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        DalnoMex.Utilities.ElementConverter(conv_buf, m_enumPressureCardFailed, data_direction, 1)

    End Sub

End Class
