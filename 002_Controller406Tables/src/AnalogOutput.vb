' Keeps each analog output's function code and its minimum and maximum output voltage, and moves
' them between the stored records (m_objArrayAnalogOutput) and a four-column grid: row number, a
' function picked from a combo box, minimum volts and maximum volts. InitializeTable must run
' first, because it fills the code-to-name list that PrepareGridForDisplay loads into the combo
' and that ConvertDataFromStructureToDataTable uses to turn codes into names.
' ConvertDataFromStructureToDataTable also snapshots the grid into help_array. ValueValidation
' restores rejected cells from that snapshot and updates it when a value is accepted. UpdateStruct
' writes the edited grid back into the records, and UpdateVariables exports only the function
' codes.
Imports Ralsator.AnalogOutput
Imports DalnoMex.Utilities
Imports System.Windows.Forms

Public Class AnalogOutput
    Inherits Controller_405_Tables.AnalogOutput
    ''' <summary>
    ''' Holds the localized display name for each function code this table offers; as a SortedList
    ''' it returns its values in ascending code order.
    ''' </summary>
    Protected m_listStrAnalogOutput As SortedList(Of Analog_Outputs, String)

    Public Sub New()
        m_listStrAnalogOutput = New SortedList(Of Analog_Outputs, String)
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Call MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Cleared first because SortedList.Add throws on a duplicate key, so a second
        ' InitializeTable call would otherwise fail.
        m_listStrAnalogOutput.Clear()
        ' Only the codes in this range and the next one get names; a code outside both has no
        ' entry, and a later lookup by that key throws.
        For idx As Analog_Outputs = Analog_Outputs.NONE To Analog_Outputs.VENT_SPEED
            m_listStrAnalogOutput.Add(idx, CStr(Language("PP_AnalogOutput" & idx.ToString)))
        Next

        For idx As Analog_Outputs = Analog_Outputs.VARIABLE_STIR_FAN_1 To Analog_Outputs.VARIABLE_STIR_FAN7_BATCH
            m_listStrAnalogOutput.Add(idx, CStr(Language("PP_AnalogOutput" & idx.ToString)))
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Analog Output").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Ana_Out0").ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Ana_Out1").ToString
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Ana_Out2").ToString
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell                   'cbo function
        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.ColumnFormat(3) = "{0:0.0}"
        'fill combo box
        For intDg_row As Integer = 0 To m_intTableTotalRows - 1
            ' Every row gets the same full list of names, in ascending code order.
            For Each item As String In m_listStrAnalogOutput.Values
                dg_display.ComboCellList(intDg_row, 1) = item
            Next
        Next
        Return True
    End Function

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim title As Integer
        Dim functionCode As Analog_Outputs
        For title = 0 To m_intTableTotalRows - 1
            ' The function is read from the display grid as a number and cast to a code, while the
            ' voltages are read from the data table as Single.
            functionCode = CType(CByte(dg_display.Item(title, 1)), Analog_Outputs)
            m_objArrayAnalogOutput(title).Func = CByte(functionCode)
            m_objArrayAnalogOutput(title).MinimumVolt_Out = CSng(dg_table(title, 2))
            m_objArrayAnalogOutput(title).MaxsimumVolt_Out = CSng(dg_table(title, 3))
        Next
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim title As Integer
        Dim data As Analog_Outputs
        For title = 0 To m_intTableTotalRows - 1
            data = CType(m_objArrayAnalogOutput(title).Func, Analog_Outputs)
            ' Column 0 shows a 1-based row number, so record 0 appears as 1.
            dg_table.AddData(title + 1, title, 0)
            ' Func must be one of the codes loaded by InitializeTable, otherwise this indexer
            ' throws.
            dg_table.AddData(m_listStrAnalogOutput(data), title, 1)
            dg_table.AddData(m_objArrayAnalogOutput(title).MinimumVolt_Out, title, 2)
            dg_table.AddData(m_objArrayAnalogOutput(title).MaxsimumVolt_Out, title, 3)
        Next
        ' Snapshot of the freshly filled table, which ValueValidation later restores from.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim minimum As Object = 0
        Dim maximum As Object = 0
        Dim target As Object = Trim(CStr(dg_table(row_num, col_num)))
        ' The function column is not checked here; the method returns at once.
        If col_num = 1 Then
            Return
        End If
        ' Non-numeric text, or text that fails CheckMinus, is replaced by the last accepted value
        ' from help_array.
        If Not CheckMinus(target) Or Not IsNumeric(target) Then
            'first validation
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            If col_num = 1 Then target = [Enum].Parse(GetType(Analog_Outputs), CStr(target))
            Select Case col_num
                Case 1
                    'if the user selects a speed, he has to use the speed column for the triangle waves
                    'otherwise he can use the other triangle columns
                    Dim analogFuncForRegularDisplay As Boolean = False
                    For idx As Analog_Outputs = Analog_Outputs.VARIABLE_SPEED_1 To Analog_Outputs.VARIABLE_INLET_1
                        If target = idx Then
                            analogFuncForRegularDisplay = True
                        End If
                    Next
                    For idx As Analog_Outputs = Analog_Outputs.VARIABLE_STIR_FAN_1 To CType(12, Analog_Outputs)
                        If target = idx Then
                            analogFuncForRegularDisplay = True
                        End If
                    Next
                    If m_boolPlatinumVersion301AndUp And m_enumVentMode = DalnoMex.VentMode.PRECISION_VENT And analogFuncForRegularDisplay Then
                        MessageBox.Show(CStr(Language("Analog_output_Precision_only_msg")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Return
                    End If
                ' Voltages must lie from 0 to 10. For example, 4.5 is accepted, while 12.5 shows
                ' PP_Message5 with the range and reverts the cell.
                Case 2, 3
                    minimum = 0
                    maximum = 10
                ' Any other column returns without a range check.
                Case Else
                    Return
            End Select
            If Not CheckMinMaxValue(target, minimum, maximum) Then
                ShowMinMaxMsg(CStr(Language("PP_Message5")), minimum, maximum)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                ' An accepted value becomes the new restore point for this cell.
                help_array(row_num, col_num) = target
            End If
        End If
    End Sub

    Public Overrides Sub UpdateVariables(ByRef analog_output_array As System.Collections.Generic.List(Of Object))
        analog_output_array.Clear()
        ' Walks the whole record array rather than m_intTableTotalRows, and because the caller's
        ' list is cleared first it ends with exactly one code per record.
        For idx As Integer = 0 To m_objArrayAnalogOutput.Length - 1
            analog_output_array.Add(CType(m_objArrayAnalogOutput(idx).Func, Analog_Outputs))
        Next
    End Sub
End Class
