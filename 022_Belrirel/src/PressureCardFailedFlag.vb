' Carries one pressure-card failure setting, held in the base field m_enumPressureCardFailed, as a
' single byte at buffer position 1; only table version 1 is converted.
Imports SolnoLio
Imports DalnoMex
Public Class PressureCardFailedFlag
    Inherits cPlatinumTable

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 74
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        'The state of what happen in board 2 when Ch1001 is failed 
        Dim failed_flag As Byte = CByte(m_enumPressureCardFailed)

        ' The byte copy is converted in place and then written back to the enum, so both
        ' directions go through it.
        DalnoMex.Utilities.ElementConverter(conv_buf, failed_flag, data_direction, 1)
        m_enumPressureCardFailed = failed_flag
    End Sub

End Class
