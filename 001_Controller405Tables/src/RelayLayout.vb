''' <summary>
''' Overrides the PCI relay layout for the 4.05 controller. Relays 1 to 80 are read from this
''' table's own layout array, and other indexes are passed to the base. Each grid row shows the
''' relay number and the language name of its function. In hybrid vent mode, bits 0 to 2 of the
''' relay's Mode also appear as check boxes. The whole grid is read-only. UpdateRelayArray copies
''' the 80 functions into a caller's array using the same 1-based numbering.
''' </summary>
Public Class RelayLayout
    Inherits Controller_403_Tables.RelayLayout_PCI
    Default Public Shadows ReadOnly Property Relay(index As Integer) As Ralsator.modConsts.Relays
        Get
            ' Only indexes 1 to 80 are looked up here. Index 0 and anything above 80 come from the
            ' base property.
            If index > 0 And index < 81 Then
                Return DirectCast(Me.m_structRelaysLayout(index).Func, modConsts.Relays)
            Else
                Return MyBase.Relay(index)
            End If
        End Get
    End Property

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = Me.Language.Item("PP_R_Layout0")
        dg_display.TheDataGrid.Columns(1).HeaderText = Me.Language.Item("PP_R_Layout1")
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        If Me.m_enumVentMode = DalnoMex.VentMode.Hybrid Then
            ' The extra columns appear only in hybrid mode. Each column i gets header PP_R_Layout
            ' plus i and a check box.
            For i As Integer = 2 To Me.m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(i).HeaderText = Me.Language.Item("PP_R_Layout" & i)
                dg_display.ColumnPresentation(i) = New DataGridViewCheckBoxCell
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
        End If

        ' The first cell of the lower grid's table shows the card type of relay 1.
        Me.m_objDtForDownGrid.Rows(0).Item(0) = Me.GetCardTypeByRelayNumber(1)
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        For i As Integer = 0 To Me.m_intTableTotalRows - 1
            dg_table.AddData(i + 1, i, 0)
            dg_table.AddData(Me.GetRelayLanguageString(Me.Relay(i + 1)), i, 1)
            If Me.m_enumVentMode = VentMode.Hybrid Then
                ' Each Mode bit becomes 0 or 1 in its own column. For example, Mode 5 shows 1, 0
                ' and 1 in columns 2, 3 and 4.
                dg_table.AddData(Me.m_structRelaysLayout(i + 1).Mode And 1, i, 2)
                dg_table.AddData((Me.m_structRelaysLayout(i + 1).Mode And 2) / 2, i, 3)
                dg_table.AddData((Me.m_structRelaysLayout(i + 1).Mode And 4) / 4, i, 4)
            End If
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateRelayArray(ByRef relay_array() As Object)
        ' relay_array needs at least 81 elements. Slots 1 to 80 are filled, and slot 0 is left as
        ' it was.
        For i As Integer = 1 To 80
            relay_array(i) = Me.Relay(i)
        Next
    End Sub
End Class
