' Fixes the nipple flushing caption and fills the grid in version-7 layout. Both rows are first
' set to "---", then labelled in column 0. For each relay from 165 to 174 that appears in
' _RelaysLayout, the table column gets its index and flush order.
Imports DalnoMex

Public Class Sys_NippleFlushing
    Inherits Controller_405_Tables.Sys_NippleFlushing

    Public Overrides Property TableCaption() As String
        Get
            Return (Me.m_strTableCaption)
        End Get
        Set(ByVal value As String)
            ' The setter ignores the value passed in and always takes the caption from the
            ' language key.
            Me.m_strTableCaption = (Language("PP_Flushing_Order0"))
        End Set
    End Property

    Public Overrides Sub UpdateDataGridVer7(ByRef dg_table As DalnoMex.datagridTable)
        Dim col As Integer = 0
        Dim rel_num As Integer = 0

        For i As Integer = 0 To m_intTableTotalColumns - 1 ' Initilaize table to "---" values
            dg_table(0, i, -1) = "---" : dg_table(1, i) = "---"
        Next
        dg_table(0, 0, -1) = Language("PP_Nipple_Set0")
        dg_table(1, 0, -1) = Language("PP_Nipple_Set1")

        ' col advances for every relay number, found or not. So relay 165 maps to column 1 and 174
        ' to column 10, and missing relays keep "---".
        For rel_num = 165 To 174
            SearchedValue = rel_num
            If Array.Exists(Me._RelaysLayout, AddressOf FindItemInArray) Then
                dg_table(0, col + 1, -1) = col + 1
                dg_table(1, col + 1, -1) = Me.m_structNippleFlush.Order(col)

            End If
            col += 1
        Next
        Me.UpdateHelpArray(dg_table)
    End Sub

End Class
