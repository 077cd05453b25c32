' Picks how the table update is built, based on the vent mode stored in m_enumVentMode when the
' call is made.
Imports SolnoLio
Imports ZalviNo.EMTech

Partial Public Class SystemParameters
    Inherits cPlatinumTable


#Region "UpdateStruct"
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay,
                             Optional ByRef AbortTransmit As Boolean = False)

        If m_enumVentMode = DalnoMex.VentMode.Precision Then
            UpdateStructPrecision(dg_table, dg_display)
        Else
            ' Any mode other than Precision falls through to the standard routine.
            UpdateStructStandard(dg_table, dg_display)
        End If

    End Sub

#End Region

End Class
