Imports DalnoMex
Imports DalnoMex.Utilities

Public Class Sys_NippleFlushing
    Inherits Controller_403_Tables.Sys_NippleFlushing
    Public Overrides Property TableCaption() As String
        Get
            Return Me.m_strTableCaption
        End Get
        Set(ByVal value As String)
            ' The setter ignores the value and always stores the localized caption.
            Me.m_strTableCaption = Language("PP_Flushing_Order0")
        End Set
    End Property

    Public Overrides Sub UpdateDataGridVer7(ByRef dg_table As datagridTable)
        Dim i As Integer

        For i = 0 To Me.m_intTableTotalColumns - 1
            dg_table(0, i) = "---"
            dg_table(1, i) = "---"
        Next i

        dg_table(0, 0) = Language("PP_Nipple_Set0")
        dg_table(1, 0) = Language("PP_Nipple_Set1")

        For i = 1 To 10 'Water_Lines
            ' 164 + i gives codes 165 to 174, which are WATER_LINE1 to WATER_LINE10 in Relays.
            SearchedValue = 164 + i
            If Array.Exists(Me._RelaysLayout, AddressOf FindItemInArray) Then

                dg_table(0, i) = i
                dg_table(1, i) = Me.m_structNippleFlush.Order(i - 1)
            End If

        Next
        Me.UpdateHelpArray(dg_table)
    End Sub
End Class
