' Defines two grid-edited tables derived from cPlatinumTable, each holding a fixed array of
' structures that CopyData moves to or from conv_buf. ConvertDataFromStructureToDataTable fills
' the grid from the array and snapshots it with UpdateHelpArray. ValueValidation checks each
' edited cell and puts the snapshot value back when the cell is rejected, and UpdateStruct copies
' the grid back into the array. AnalogOutput's choice list and CurtainSetup's row count both
' depend on m_enumVentMode, and CurtainSetup does work only for Table_Version 3 or 4.
Imports Ralsator.modConsts
Imports DalnoMex
Imports SolnoLio

Public Class AnalogOutput
    Inherits cPlatinumTable 'Table 64
    Protected Const ARRAY_SIZE As Short = 8
    ''' <summary>
    ''' One record per analog output: the chosen function code and its output voltage range. Grid
    ''' columns 1 to 3 map onto these fields in order.
    ''' </summary>
    Protected Structure AnalogOutput_Struct
        Dim Func As Byte
        Dim MinimumVolt_Out As Single
        Dim MaxsimumVolt_Out As Single
    End Structure

    Protected m_objArrayAnalogOutput(ARRAY_SIZE - 1) As AnalogOutput_Struct
    ''' <summary>
    ''' Localized function names keyed by enum value. It supplies the combo items and turns a stored
    ''' Func into its display text.
    ''' </summary>
    Protected m_listStrAnalogOutput As New SortedList(Of Analog_Outputs, String)

    Sub New()
        m_intTableCommandID = 64
        _ShowColumnsHeader = True
    End Sub

    Default Public ReadOnly Property AnalogOut(ByVal index As Integer) As Byte
        Get
            Return m_objArrayAnalogOutput(index).Func
        End Get
    End Property

    Public ReadOnly Property AnalogOutCount() As Byte
        Get
            Return ARRAY_SIZE
        End Get
    End Property

    ''' <summary>
    ''' Fills the name list from resource keys made of "PP_AnalogOutput" plus the enum member name.
    ''' SortedList.Add throws on a duplicate key, so the list must be empty when this runs. Tunnel
    ''' mode offers NONE through RETURN_VENT_2. Other modes offer NONE plus LIGHT_DIMMER_1 through
    ''' HEAT_DIMMER_3.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If Not Language Is Nothing Then
            If m_enumVentMode = VentMode.TUNNELMODE Then
                Dim i As Analog_Outputs
                For i = Analog_Outputs.NONE To Analog_Outputs.RETURN_VENT_2
                    m_listStrAnalogOutput.Add(i, Language("PP_AnalogOutput" & i.ToString))
                Next
            Else
                m_listStrAnalogOutput.Add(Analog_Outputs.NONE, Language("PP_AnalogOutput" & Analog_Outputs.NONE.ToString))
                Dim i As Analog_Outputs
                For i = Analog_Outputs.LIGHT_DIMMER_1 To Analog_Outputs.HEAT_DIMMER_3
                    m_listStrAnalogOutput.Add(i, Language("PP_AnalogOutput" & i.ToString))
                Next
            End If
        End If
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Every call shares bytes_handled, so the call order sets the record layout: function
        ' byte, one spare byte, minimum, then maximum.
        Dim bytes_handled As Integer = 1
        Dim spare_byte As Byte
        For i As Integer = 0 To ARRAY_SIZE - 1
            Utilities.ElementConverterA(conv_buf, m_objArrayAnalogOutput(i).Func, data_direction, bytes_handled)
            ' The spare byte keeps the buffer layout aligned but is never stored. On reads its
            ' value is discarded.
            Utilities.ElementConverterA(conv_buf, spare_byte, data_direction, bytes_handled)
            Utilities.ElementConverterA(conv_buf, m_objArrayAnalogOutput(i).MinimumVolt_Out, data_direction, bytes_handled)
            Utilities.ElementConverterA(conv_buf, m_objArrayAnalogOutput(i).MaxsimumVolt_Out, data_direction, bytes_handled)
        Next
    End Sub

    ''' <summary>
    ''' Column 0 is a read-only row number, column 1 a combo of function names, and columns 2 and 3
    ''' voltages shown with one decimal.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Analog Output").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Ana_Out0").ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Ana_Out1").ToString
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Ana_Out2").ToString

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.ColumnFormat(3) = "{0:0.0}"

        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Each row's combo gets every name in key order, so all rows offer the same choices.
            For Each item As String In m_listStrAnalogOutput.Values
                dg_display.ComboCellList(i, 1) = item
            Next
        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        m_intTableTotalRows = 8
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        For i As Integer = 0 To m_intTableTotalRows - 1
            Dim enum_data As Analog_Outputs
            enum_data = m_objArrayAnalogOutput(i).Func
            dg_table.AddData((i + 1), i)
            ' The SortedList indexer throws if Func is not a key in the list built by
            ' InitializeTable for the current vent mode.
            dg_table.AddData(m_listStrAnalogOutput(enum_data), i, 1)
            dg_table.AddData(m_objArrayAnalogOutput(i).MinimumVolt_Out, i, 2)
            dg_table.AddData(m_objArrayAnalogOutput(i).MaxsimumVolt_Out, i, 3)
        Next
        ' Snapshots the grid so ValueValidation can restore a cell when its new value is rejected.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        For i As Integer = 0 To m_intTableTotalRows - 1
            Dim enum_data As Analog_Outputs
            ' Column 1 is read from the display, not the table, and converted to its numeric
            ' value.
            enum_data = CByte(dg_display.Item(i, 1))
            m_objArrayAnalogOutput(i).Func = enum_data
            ' In pressure mode any nonzero selection is shifted up by 4 before storing; for
            ' example, a selection of 2 is stored as 6. NONE (0) stays 0.
            If enum_data > 0 And m_enumVentMode = VentMode.PRESSURE_MODE Then
                m_objArrayAnalogOutput(i).Func += 4
            End If

            m_objArrayAnalogOutput(i).MinimumVolt_Out = dg_table.Item(i, 2)
            m_objArrayAnalogOutput(i).MaxsimumVolt_Out = dg_table.Item(i, 3)
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim the_value As Object = dg_table.Item(row_num, col_num)
        Select Case col_num
            Case 1
                ' The cell text is parsed as an Analog_Outputs name or number, so the comparisons
                ' below work on enum values.
                the_value = [Enum].Parse(GetType(Analog_Outputs), the_value)
                Dim variable_speed As Boolean = False


                For i As Analog_Outputs = Analog_Outputs.VARIABLE_SPEED_1 To Analog_Outputs.VARIABLE_SPEED_4
                    If the_value = i Then
                        variable_speed = True
                    End If
                Next
                For i As Analog_Outputs = Analog_Outputs.VARIABLE_STIR_FAN_1 To Analog_Outputs.VARIABLE_STIR_FAN_3
                    If the_value = i Then
                        variable_speed = True
                    End If
                Next

                ' On 3.01-and-up firmware in pressure mode, a variable-speed or variable stir-fan
                ' choice is refused with a message, and the previous value is restored.
                If m_boolPlatinumVersion301AndUp And m_enumVentMode = VentMode.PRESSURE_MODE And variable_speed = True Then
                    MessageBox.Show(Language("Analog_output_Precision_only_msg"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If

            ' Voltage columns must be numeric and pass CheckMinus, or they are restored silently.
            ' Otherwise they must fall between 0 and 10.
            Case 2, 3

                If Utilities.CheckMinus(the_value) = False Or IsNumeric(the_value) = False Then
                    dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If

                min_value = 0
                max_value = 10
            ' Column 0 holds the row number and is read-only, so it is not checked.
            Case Else
                Exit Sub
        End Select

        If Utilities.CheckMinMaxValue(the_value, min_value, max_value) = False Then
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), min_value, max_value)
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' An accepted value becomes the new restore point for later edits of this cell.
            help_array(row_num, col_num) = the_value
        End If
    End Sub

    ''' <summary>
    ''' Writes each output's function into the caller's list at the same index. The List indexer
    ''' cannot add items, so the list must already hold at least ARRAY_SIZE entries.
    ''' </summary>
    Public Overridable Sub UpdateAnalogOutputArray(ByRef analog_output_array As List(Of Object))
        For Index As Integer = 0 To m_objArrayAnalogOutput.Length - 1
            analog_output_array(Index) = CType(m_objArrayAnalogOutput(Index).Func, Analog_Outputs)
        Next
    End Sub
End Class

Public Class CurtainSetup
    Inherits cPlatinumTable 'Table 54 - curtain setup

    ''' <summary>
    ''' Seven records by default, enough for version 3's maximum of 7 rows in tunnel mode.
    ''' InitializeTable enlarges it for version 4.
    ''' </summary>
    Private curtain_setup(6) As CurtainSetup_Struct

    Public Sub New()
        m_intTableCommandID = 54
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        If Table_Version = 4 Then
            ' ReDim without Preserve clears the array to eight empty records, matching version 4's
            ' maximum of 8 tunnel-mode rows.
            ReDim curtain_setup(7)

        End If
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only versions 3 and 4 are handled. For any other version the buffer and array are left
        ' untouched.
        If Table_Version = 3 Or Table_Version = 4 Then
            CopyDataVer3(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer3(ByVal data_direction As DataDirection)
        Dim bytes_handled As Integer
        Dim index As Integer = 0
        Dim max_num_of_bytes As Integer = m_intTotalTableDataSize
        Dim struct_size As Integer = Len(curtain_setup(0))
        ' Walks the buffer one record at a time. For example, with a 4-byte record and 28 data
        ' bytes, bytes_handled takes the values 1, 5, ..., 25 and fills indices 0 to 6. The data
        ' size must not exceed the array capacity times the record size, or index runs past the
        ' end.
        For bytes_handled = 1 To max_num_of_bytes Step struct_size
            Utilities.ElementConverter(conv_buf, curtain_setup(index).Curtain_Open, data_direction, bytes_handled)
            ' Curtain_Close sits 2 bytes after Curtain_Open within each record.
            Utilities.ElementConverter(conv_buf, curtain_setup(index).Curtain_Close, data_direction, bytes_handled + 2)
            index += 1
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 3 Or Table_Version = 4 Then

            Return DisplayDataGridVer3(dg_display)
        Else
            ' For other versions Nothing converts to False, so no grid is prepared.
            Return Nothing
        End If
    End Function


    Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Curtain")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Open_sec")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Close_sec")

        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3

        ' Version 4 adds one row over version 3, and tunnel mode adds one row in either version.
        If Table_Version = 3 Then

            If m_enumVentMode = VentMode.TUNNELMODE Then
                m_intTableTotalRows = 7
            Else
                m_intTableTotalRows = 6
            End If
        ElseIf Table_Version = 4 Then
            If m_enumVentMode = VentMode.TUNNELMODE Then
                m_intTableTotalRows = 8
            Else
                m_intTableTotalRows = 7
            End If
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 3 Or Table_Version = 4 Then

            UpdateDataGridVer3(dg_table)

        End If
    End Sub

    Private Sub UpdateDataGridVer3(ByRef dg_table As datagridTable)
        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Row labels come from resource keys ending in the row index. For example, row 2 uses
            ' "PP_Curtain_setup_P2" in tunnel mode and "PP_Curtain_setup_S2" otherwise.
            If m_enumVentMode = VentMode.TUNNELMODE Then
                dg_table.AddData(Language("PP_Curtain_setup_P" & i), i, 0)
            Else
                dg_table.AddData(Language("PP_Curtain_setup_S" & i), i, 0)
            End If
            dg_table.AddData(curtain_setup(i).Curtain_Open, i, 1)
            dg_table.AddData(curtain_setup(i).Curtain_Close, i, 2)
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 3 Or Table_Version = 4 Then
            UpdateStructVer3(dg_table, dg_display)

        End If
    End Sub
    ''' <summary>
    ''' Copies open and close times from grid columns 1 and 2 back into the records for the rows
    ''' currently shown.
    ''' </summary>
    Private Sub UpdateStructVer3(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        For i As Integer = 0 To m_intTableTotalRows - 1
            curtain_setup(i).Curtain_Open = dg_table.Item(i, 1)
            curtain_setup(i).Curtain_Close = dg_table.Item(i, 2)
        Next
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        If Table_Version = 3 Or Table_Version = 4 Then

            ValueValidationVer3(row_num, col_num, dg_table)

        End If


    End Sub

    Private Sub ValueValidationVer3(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim the_value As Object = dg_table.Item(row_num, col_num)

        If the_value.ToString = "" Then
            'Curtian not check and  user try to edit cells - restore the old value without message
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else
            ' Non-numeric values and values failing CheckMinus are restored without a message.
            ' Values outside 0 to 999 are restored after showing the range message.
            If Utilities.CheckMinus(the_value) = False Or IsNumeric(the_value) = False Then
                dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

            min_value = 0
            max_value = 999


            If Utilities.CheckMinMaxValue(the_value, min_value, max_value) = False Then
                Utilities.ShowMinMaxMsg(Language("PP_Message5"), min_value, max_value)
                dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Else
                help_array(row_num, col_num) = the_value
            End If
        End If
    End Sub
End Class

''' <summary>
''' Holds a two-element array: VBFixedArray(1) gives indices 0 and 1. The array is Nothing until
''' Initialize allocates it, so Initialize must be called before the elements are used.
''' </summary>
Friend Structure TempDefinition_Struct
    <VBFixedArray(1)> Dim Temp_Definition() As Short

    Sub Initialize()
        ReDim Temp_Definition(1)
    End Sub
End Structure
