''' <summary>
''' Overrides the 4.03 digital-sensor table so each row shows a 1-based input number and a language
''' name for the sensor code stored for that input. In the grid, column 1 becomes a combo box
''' listing codes 0 to 19 by their language names.
''' </summary>
Public Class DigitalSensors
    Inherits Controller_403_Tables.DigitalSensors
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim digital_sensor_index As Short = 12
        If Me.Table_Version = 70 Then digital_sensor_index += 1
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = (Me.Language.Item("PP_In")).ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = (Me.Language.Item("PP_in_fun")).ToString
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
        For i As Integer = 0 To Me.m_intTableTotalRows - 1
            ' Every row gets the same 20 choices, codes 0 to 19, each named by its
            ' DigitalSensorsCodes enum name.
            For j As Integer = 0 To 19
                dg_display.ComboCellList(i, 1) = Me.Language.Item("DigitalSensorsCodes_" & CType(j, modConsts.DigitalSensorsCodes).ToString)
            Next
        Next

        Return True
    End Function
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        For i As Integer = 0 To Me.m_intTableTotalRows - 1
            dg_table.AddData(i + 1, i, 0)
            ' digital_sensors is read from index 1, so grid row i shows entry i + 1. The code is
            ' turned into a name through the enum, just as the combo list does.
            dg_table.AddData(Me.Language.Item("DigitalSensorsCodes_" & CType(Me.digital_sensors(i + 1), modConsts.DigitalSensorsCodes).ToString), i, 1)
        Next
    End Sub
End Class
