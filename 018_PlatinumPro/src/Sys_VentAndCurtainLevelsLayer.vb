''' <summary>
''' Adds a zone inlet section to the vent-and-curtain levels table: its settings are written into
''' the grid after the curtain rows and later read back into the zone inlet structure.
''' ConvertDataPrecision runs the curtain builder and then the zone inlet builder with shared ByRef
''' counters, so the zone inlet rows continue where the curtain rows stopped. Each zone inlet row
''' keeps its field name in column 2. UpdateZoneInletStruct finds values by those same names, so the
''' strings in both methods must stay identical.
''' </summary>
Public Class Sys_VentAndCurtainLevelsLayer

    Inherits Sys_VentAndCurtainLevels
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, ByVal Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' This is assigned after the base call, so this key stands even if the base initialisation
        ' also sets the field.
        MyBase.m_strCurtainsTunnelStepDisplayString = "Sys_CurtainsSetup_Struct.TunnelCurtain_Step"
    End Sub
    Protected Overrides Sub ConvertDataPrecision(ByRef dg_table As DalnoMex.datagridTable)
        ' All four counters start at zero and are passed ByRef through both builders. Afterwards
        ' row_num holds the number of rows written, which becomes the table total before the help
        ' array is rebuilt.
        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim Decimal_row_index As Integer = 0
        UpdateCurtainSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdateZoneInletSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        m_intTableTotalRows = row_num
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Private Sub UpdateZoneInletSetInGrid(ByRef dg_table As DalnoMex.datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        ' The stored mode is used as the index into the mode display texts for the combo row
        ' below.
        Dim ZoneInletKind As DalnoMex.ZoneInletOperationMode = m_structZoneInletSet.IsByPosition
        With dg_table
            dg_table.AddRow()
            ' The section header row is recorded in header_rows_list, with an upper-cased label
            ' and an empty value cell.
            header_rows_list.Insert(DalnoMex.Utilities.increase(header_row_index), row_num)
            .CellValue(row_num, 0) = Language("ZoneInlet").ToString.ToUpper
            .CellValue(DalnoMex.Utilities.increase(row_num), 1) = ""
            dg_table.AddRow()
            ' Value rows share one layout: column 0 holds the translated label, 1 the value, 2 the
            ' field name that UpdateZoneInletStruct looks up, and 3 the row index.
            .CellValue(row_num, 0) = Language("m_structZoneInletSet.IsByPosition")
            .CellValue(row_num, 1) = m_strListZoneInletOperationMode(ZoneInletKind)
            .CellValue(row_num, 2) = "m_structZoneInletSet.IsByPosition"
            .CellValue(row_num, 3) = row_num
            ' Because the mode cell becomes a ZoneInletOperationMode combo, the read-back takes it
            ' from the display grid instead.
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(row_num), 1, "ZoneInletOperationMode", combo_rows)
            dg_table.AddRow()
            .CellValue(row_num, 0) = Language("m_structZoneInletSet.Compensation")
            .CellValue(row_num, 1) = m_structZoneInletSet.Compensation
            .CellValue(row_num, 2) = "m_structZoneInletSet.Compensation"
            .CellValue(row_num, 3) = DalnoMex.Utilities.increase(row_num)
            dg_table.AddRow()
            .CellValue(row_num, 0) = Language("m_structZoneInletSet.CompensationDelay")
            .CellValue(row_num, 1) = m_structZoneInletSet.CompensationDelay
            .CellValue(row_num, 2) = "m_structZoneInletSet.CompensationDelay"
            .CellValue(row_num, 3) = DalnoMex.Utilities.increase(row_num)
            dg_table.AddRow()
            .CellValue(row_num, 0) = Language("m_structZoneInletSet.maxCompnsationOpening")
            .CellValue(row_num, 1) = m_structZoneInletSet.maxCompnsationOpening
            .CellValue(row_num, 2) = "m_structZoneInletSet.maxCompnsationOpening"
            .CellValue(row_num, 3) = DalnoMex.Utilities.increase(row_num)
            dg_table.AddRow()
            .CellValue(row_num, 0) = Language("m_structZoneInletSet.Hysteresis")
            ' Hysteresis is shown through DiffToView and its row is listed in Decimal_rows. The
            ' read-back reverses it with DiffToTransmit.
            .CellValue(row_num, 1) = DiffToView(m_structZoneInletSet.Hysteresis)
            .CellValue(row_num, 2) = "m_structZoneInletSet.Hysteresis"
            Decimal_rows.Insert(DalnoMex.Utilities.increase(Decimal_row_index), row_num)
            .CellValue(row_num, 3) = DalnoMex.Utilities.increase(row_num)
            ' This row exists only for memory versions 1 through 10. The read-back applies the
            ' same test, so it never looks up a row that was not added.
            If m_intMemoryVersion >= 1 AndAlso m_intMemoryVersion <= 10 Then
                dg_table.AddRow()
                .CellValue(row_num, 0) = Language("m_structZoneInletSet.numStepsToCalib")
                .CellValue(row_num, 1) = m_structZoneInletSet.NumStepsToCalib
                .CellValue(row_num, 2) = "m_structZoneInletSet.numStepsToCalib"
                .CellValue(row_num, 3) = DalnoMex.Utilities.increase(row_num)
            End If
        End With
    End Sub
    Protected Overrides Sub UpdateTunnelCurtainsStruct(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' Base curtain fields are read first, then the zone inlet fields of this class.
        MyBase.UpdateTunnelCurtainsStruct(dg_table, dg_display)
        UpdateZoneInletStruct(dg_table, dg_display)
    End Sub
    Private Sub UpdateZoneInletStruct(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        With m_structZoneInletSet
            .Compensation = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_structZoneInletSet.Compensation")
            .CompensationDelay = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_structZoneInletSet.CompensationDelay")
            .Hysteresis = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_structZoneInletSet.Hysteresis"))
            .maxCompnsationOpening = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_structZoneInletSet.maxCompnsationOpening")
            ' The row is located by name in the table, but the value comes from column 1 of the
            ' display grid and is cast to Byte.
            .IsByPosition = CType(dg_display(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "m_structZoneInletSet.IsByPosition"), 1), Byte)
            If m_intMemoryVersion >= 1 AndAlso m_intMemoryVersion <= 10 Then
                .NumStepsToCalib = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_structZoneInletSet.numStepsToCalib")
            End If

        End With
        ' The enum copy is refreshed last so it matches the mode just read.
        m_enumZoneInletOpMode = m_structZoneInletSet.IsByPosition
    End Sub
End Class
