''' <summary>
''' Extends the base analog-output table for the 4.05 controller. After base initialization it
''' renames selected outputs with language strings, and which outputs it renames depends on the vent
''' mode. Each grid row then shows a 1-based row number, the name of the output function stored for
''' that row, and its minimum and maximum voltages. Row names come from m_listStrAnalogOutput, so
''' InitializeTable must run before ConvertDataFromStructureToDataTable.
''' </summary>
Public Class AnalogOutput
    Inherits Ralsator.AnalogOutput
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Linear mode offers only outputs 11 and 12; every other mode offers 1 to 4 and 9 to
        ' 12, each under the 4.05's name (an output the base already offers is renamed, not
        ' added twice).
        If Me.m_enumVentMode = DalnoMex.VentMode.Linear Then
            For j As modConsts.Analog_Outputs = CType(11, modConsts.Analog_Outputs) To CType(12, modConsts.Analog_Outputs)
                Me.m_listStrAnalogOutput(j) = Me.Language.Item("PP_AnalogOutput" & j.ToString)
            Next
        Else
            For j As modConsts.Analog_Outputs = CType(1, modConsts.Analog_Outputs) To CType(4, modConsts.Analog_Outputs)
                Me.m_listStrAnalogOutput(j) = Me.Language.Item("PP_AnalogOutput" & j.ToString)
            Next j
            For j As modConsts.Analog_Outputs = CType(9, modConsts.Analog_Outputs) To CType(12, modConsts.Analog_Outputs)
                Me.m_listStrAnalogOutput(j) = Me.Language.Item("PP_AnalogOutput" & j.ToString)
            Next j
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim analog_out As Ralsator.modConsts.Analog_Outputs
        For i As Integer = 0 To Me.m_intTableTotalRows - 1
            ' The record's Func value is the key into m_listStrAnalogOutput. Any output that
            ' InitializeTable did not rename keeps the name the base gave it.
            analog_out = Me.m_objArrayAnalogOutput(i).Func
            ' Column 0 is the 1-based row number, so array entry 0 shows as row 1.
            dg_table.AddData(i + 1, i, 0)
            dg_table.AddData(Me.m_listStrAnalogOutput(analog_out), i, 1)
            dg_table.AddData(Me.m_objArrayAnalogOutput(i).MinimumVolt_Out, i, 2)
            dg_table.AddData(Me.m_objArrayAnalogOutput(i).MaxsimumVolt_Out, i, 3)
        Next
        ' The rows are all added before this call, so the base sees the complete table.
        MyBase.UpdateHelpArray(dg_table)
    End Sub
End Class
