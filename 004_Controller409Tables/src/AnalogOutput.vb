' Keeps the controller's eight analog-output records and shows them as a four-column grid. Each
' record holds a function code and a minimum and maximum output voltage. InitializeTable builds
' the localized function names for the current vent mode, and PrepareGridForDisplay offers them in
' each row's combo. ConvertDataFromStructureToDataTable shows the records, ValueValidation checks
' edited voltages against help_array, and UpdateStruct writes the grid back. CopyData moves the
' records to or from conv_buf in buffer order, and UpdateAnalogOutputArray hands the function
' codes on in a list.
Imports System.Collections.Generic
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities
Imports Controller_407_Tables
Public Class AnalogOutput
    Inherits cPlatinumTable

    ''' <summary>
    ''' One record as it sits in the buffer; CopyData also passes a spare byte between Func and the
    ''' two Single limits, which is not kept here.
    ''' </summary>
    Protected Structure AnalogOutput_Struct
        Dim Func As Byte
        Dim MinimumVolt_Out As Single
        Dim MaxsimumVolt_Out As Single
    End Structure

    Protected Const ARRAY_SIZE As Short = 8

    Protected m_objArrayAnalogOutput(ARRAY_SIZE - 1) As AnalogOutput_Struct
    ''' <summary>
    ''' Sorted by the Analog_Outputs key, so the names come out in enum order wherever Values is
    ''' enumerated; ConvertDataFromStructureToDataTable looks names up here by the stored Func.
    ''' </summary>
    Protected m_listStrAnalogOutput As SortedList(Of Analog_Outputs, String) = New SortedList(Of Analog_Outputs, String)

    Sub New()
        m_intTableCommandID = 64

        _ShowColumnsHeader = True
    End Sub

    Default Public ReadOnly Property AnalogOut(index As Integer) As Byte
        Get
            Return m_objArrayAnalogOutput(index).Func
        End Get
    End Property

    Public ReadOnly Property AnalogOutCount As Byte
        Get
            Return ARRAY_SIZE
        End Get
    End Property

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Cleared first because SortedList.Add throws on a key that is already present, which
        ' would happen on a second initialization.
        m_listStrAnalogOutput.Clear()
        ' m_enumVentMode is read after the base call. Negative mode offers functions from NONE
        ' through MAXIMUM_TEMP, and any other mode only NONE through TUNNEL_MINIMUM. Each name
        ' comes from the key 'PP_AnalogOutput' plus the member name.
        If m_enumVentMode = VentMode.Negative Then
            For enum_AnOut As Analog_Outputs = Analog_Outputs.NONE To Analog_Outputs.MAXIMUM_TEMP
                m_listStrAnalogOutput.Add(enum_AnOut, Language.Item("PP_AnalogOutput" & enum_AnOut.ToString))
            Next
        Else
            For enum_AnOut As Analog_Outputs = Analog_Outputs.NONE To Analog_Outputs.TUNNEL_MINIMUM
                m_listStrAnalogOutput.Add(enum_AnOut, Language.Item("PP_AnalogOutput" & enum_AnOut.ToString))
            Next
        End If
    End Sub


    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' Each record is read or written as Func, then one byte held only in skipped_byte, then
        ' the minimum and maximum Singles. buf_index starts at 1 and is passed to every call, so
        ' this order must match the buffer layout.
        Dim buf_index As Integer = 1
        Dim i As Integer
        Dim skipped_byte As Byte
        For i = 0 To 7
            ElementConverterA(conv_buf, m_objArrayAnalogOutput(i).Func, data_direction, buf_index)
            ElementConverterA(conv_buf, skipped_byte, data_direction, buf_index)
            ElementConverterA(conv_buf, m_objArrayAnalogOutput(i).MinimumVolt_Out, data_direction, buf_index)
            ElementConverterA(conv_buf, m_objArrayAnalogOutput(i).MaxsimumVolt_Out, data_direction, buf_index)
        Next i
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_Analog Output").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PP_Ana_Out0").ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("PP_Ana_Out1").ToString
        dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("PP_Ana_Out2").ToString

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.ColumnFormat(3) = "{0:0.0}"

        Dim row As Integer
        For row = 0 To (m_intTableTotalRows - 1)
            ' Every row gets the same list, added in key order from the sorted list.
            For Each str_enum_analog_out As String In m_listStrAnalogOutput.Values
                dg_display.ComboCellList(row, 1) = str_enum_analog_out
            Next

        Next

        Return True

    End Function


    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        m_intTableTotalRows = 8
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim row_index As Integer
        Dim temp_enum_analog_output As Analog_Outputs
        For row_index = 0 To (m_intTableTotalRows - 1)
            ' Column 1 is taken from the display grid and converted through Analog_Outputs into
            ' the Func byte, while the voltage columns come from the data table.
            temp_enum_analog_output = dg_display.Item(row_index, 1)
            m_objArrayAnalogOutput(row_index).Func = temp_enum_analog_output
            m_objArrayAnalogOutput(row_index).MinimumVolt_Out = dg_table.Item(row_index, 2)
            m_objArrayAnalogOutput(row_index).MaxsimumVolt_Out = dg_table.Item(row_index, 3)
        Next row_index

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim row_index As Integer
        Dim enum_analogout As Analog_Outputs
        For row_index = 0 To (m_intTableTotalRows - 1)
            enum_analogout = m_objArrayAnalogOutput(row_index).Func
            ' Column 0 shows the 1-based output number. Column 1 needs an entry for Func in
            ' m_listStrAnalogOutput, because a missing key makes the lookup throw.
            dg_table.AddData(row_index + 1, row_index, 0)
            dg_table.AddData(m_listStrAnalogOutput.Item(enum_analogout), row_index, 1)
            dg_table.AddData(m_objArrayAnalogOutput(row_index).MinimumVolt_Out, row_index, 2)
            dg_table.AddData(m_objArrayAnalogOutput(row_index).MaxsimumVolt_Out, row_index, 3)
        Next row_index
        ' Copies the shown values into help_array, which ValueValidation uses to restore a cell
        ' after a rejected edit.
        Me.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim input As Object = Trim(dg_table(row_num, col_num))

        ' The function column holds a combo of listed names and is not checked.
        If col_num = 1 Then
            Exit Sub
        End If

        ' Text that fails CheckMinus or is not numeric puts back the last accepted value from
        ' help_array.
        If Not CheckMinus(input) Or Not IsNumeric(input) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        ElseIf col_num = 1 Then
            input = [Enum].Parse(GetType(Analog_Outputs), input)

        End If

        Select Case col_num
            Case 1
                Dim numbers_stir_fans As Boolean = False
                For enum_an_out As Analog_Outputs = Analog_Outputs.VARIABLE_SPEED_1 To Analog_Outputs.LOW_SPEED_PLUS_INTERMEDIATE_5_SPEED
                    If input = enum_an_out Then numbers_stir_fans = True
                Next
                For enum_an_out As Analog_Outputs = Analog_Outputs.VARIABLE_STIR_FAN_1 To Analog_Outputs.CU_INLET_MINIMUM
                    If input = enum_an_out Then numbers_stir_fans = True
                Next
                If m_boolPlatinumVersion301AndUp = True And m_enumVentMode = VentMode.Positive And numbers_stir_fans = True Then
                    MessageBox.Show(Language.Item("Analog_output_Precision_only_msg"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If
            ' Both voltage limits must lie between 0 and 10. For example, 12.5 shows the range
            ' message and restores the old cell, while 7.5 is stored in help_array as the new
            ' accepted value.
            Case 2, 3

                min_val = 0
                max_val = 10
            Case Else
                Exit Sub
        End Select

        If Not CheckMinMaxValue(input, min_val, max_val) Then
            ShowMinMaxMsg(Language.Item("PP_Message5"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)

        Else
            help_array(row_num, col_num) = input
        End If
    End Sub


    ''' <summary>
    ''' Writes each record's Func, as an Analog_Outputs value, into the same index of the caller's
    ''' list. The list must already hold at least eight items, because List indexing past Count
    ''' throws.
    ''' </summary>
    Public Overridable Sub UpdateAnalogOutputArray(ByRef analog_output_array As List(Of Object))
        Dim row_index As Integer
        For row_index = 0 To (m_objArrayAnalogOutput.Length - 1)
            analog_output_array(row_index) = CType(m_objArrayAnalogOutput(row_index).Func, Analog_Outputs)
        Next row_index
    End Sub


End Class
