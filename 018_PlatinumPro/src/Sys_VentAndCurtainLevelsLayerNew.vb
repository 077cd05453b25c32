' Extends the vent and curtain levels table with a zone inlet section. InitializeTable keeps the
' base setup but replaces the display key for the tunnel curtain step. ConvertDataPrecision lays
' out the curtain rows and then the zone inlet rows, passing the same row and list counters by
' reference so the second part continues where the first stopped, and then sets the total row
' count. On the way back, UpdateTunnelCurtainsStruct fills the curtain data through the base class
' and then the zone inlet fields, which are found by the field name stored in column 2.
Imports DalnoMex


Public Class Sys_VentAndCurtainLevelsLayerNew
    Inherits Sys_VentAndCurtainLevelsNew

#Region "Overrides"
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Set after the base call so this key is the one in force afterwards.
        m_strCurtainsTunnelStepDisplayString = "Sys_CurtainsSetup_Struct.TunnelCurtain_Step"
    End Sub
    Protected Overrides Sub ConvertDataPrecision(ByRef dg_table As datagridTable)
        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim Decimal_row_index As Integer = 0

        UpdateCurtainSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdateZoneInletSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)

        ' Both sections have advanced row_num past every row they added, so it serves as the row
        ' count.
        m_intTableTotalRows = row_num

        MyBase.UpdateHelpArray(dg_table)

    End Sub
    ''' <summary>
    ''' Appends a header row and five zone inlet rows; column 1 holds the value, column 2 the field
    ''' name that UpdateZoneInletStruct searches for, and column 3 the row number, with row_num
    ''' moved on through increase at the last write of each row.
    ''' </summary>
    Private Sub UpdateZoneInletSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer,
                                        ByRef Decimal_row_index As Integer)
        Dim tmp_compnsation_by_position As ZoneInletOperationMode

        tmp_compnsation_by_position = m_structZoneInletSet.IsByPosition
        With dg_table
            '  define Zone Inlet header  row
            .AddRow()
            ' Records the header's row number in header_rows_list at the next header slot.
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Data(row_num, 0) = Language("ZoneInlet").ToString.ToUpper   'rooms titles.
            .Data(increase(row_num), 1) = ""        'data.
            '*******************************************************************************
            ' define m_structZoneInletSet.IsByPosition (Row Number 1)
            .AddRow()
            .Data(row_num, 0) = Language("m_structZoneInletSet.IsByPosition")
            ' The stored mode is used as an index into m_strListZoneInletOperationMode, and the
            ' row becomes a combo of ZoneInletOperationMode entries.
            .Data(row_num, 1) = m_strListZoneInletOperationMode(tmp_compnsation_by_position)
            .Data(row_num, 2) = "m_structZoneInletSet.IsByPosition"
            .Data(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "ZoneInletOperationMode", combo_rows)
            '*******************************************************************************
            ' define Compnsation On/Off (Row Number 2)
            .AddRow()
            .Data(row_num, 0) = Language("m_structZoneInletSet.Compensation")
            .Data(row_num, 1) = m_structZoneInletSet.Compensation   'Propert to grid
            .Data(row_num, 2) = "m_structZoneInletSet.Compensation"
            .Data(row_num, 3) = increase(row_num)
            '*******************************************************************************
            ' define compensationDelay (Row Number 3)
            .AddRow()
            .Data(row_num, 0) = Language("m_structZoneInletSet.CompensationDelay")
            .Data(row_num, 1) = m_structZoneInletSet.CompensationDelay   'Propert to grid
            .Data(row_num, 2) = "m_structZoneInletSet.CompensationDelay"
            .Data(row_num, 3) = increase(row_num)
            '*******************************************************************************
            ' define Max Compensation % (Row Number 4)
            .AddRow()
            .Data(row_num, 0) = Language("m_structZoneInletSet.maxCompnsationOpening")
            .Data(row_num, 1) = m_structZoneInletSet.MaxCompnsationOpening    'Propert to grid
            ' This name must match the key in UpdateZoneInletStruct exactly, lowercase first
            ' letter included, for the lookup to reach this row.
            .Data(row_num, 2) = "m_structZoneInletSet.maxCompnsationOpening"
            .Data(row_num, 3) = increase(row_num)
            '*******************************************************************************
            ' define Hystresys (Row Number 5)
            .AddRow()
            .Data(row_num, 0) = Language("m_structZoneInletSet.Hysteresis")
            ' Shown through DiffToView and listed in Decimal_rows; UpdateZoneInletStruct converts
            ' it back with DiffToTransmit.
            .Data(row_num, 1) = MyBase.DiffToView(m_structZoneInletSet.Hysteresis)    'Propert to grid
            .Data(row_num, 2) = "m_structZoneInletSet.Hysteresis"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Data(row_num, 3) = increase(row_num)
        End With
    End Sub
    Protected Overrides Sub UpdateTunnelCurtainsStruct(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        MyBase.UpdateTunnelCurtainsStruct(dg_table, dg_display)
        UpdateZoneInletStruct(dg_table, dg_display)
    End Sub
    Private Sub UpdateZoneInletStruct(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        With dg_table
            ' Values are found by the name in column 2, so they do not depend on where the rows
            ' sit in the grid.
            m_structZoneInletSet.Compensation = GetValueFromGridByName(dg_table, "m_structZoneInletSet.Compensation")
            m_structZoneInletSet.CompensationDelay = GetValueFromGridByName(dg_table, "m_structZoneInletSet.CompensationDelay")
            m_structZoneInletSet.Hysteresis = MyBase.DiffToTransmit(GetValueFromGridByName(dg_table, "m_structZoneInletSet.Hysteresis"))
            m_structZoneInletSet.MaxCompnsationOpening = GetValueFromGridByName(dg_table, "m_structZoneInletSet.maxCompnsationOpening")
        End With
        ' The mode is read from the display grid at the row located by name, then mirrored into
        ' m_enumZoneInletOpMode.
        m_structZoneInletSet.IsByPosition = dg_display(GetRowNumFromGridByName(dg_table, "m_structZoneInletSet.IsByPosition"), 1)
        m_enumZoneInletOpMode = m_structZoneInletSet.IsByPosition

    End Sub
#End Region

End Class
