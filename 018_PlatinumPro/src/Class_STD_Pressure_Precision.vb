' Holds the static pressure settings in one structure and moves them three ways: CopyData between
' conv_buf and static_pressure, ConvertDataFromStructureToDataTable from the structure into a
' 14-row, two-column grid, and UpdateStruct back from the grid into the structure. ValueValidation
' checks each edited value cell against limits that depend on the selected pressure unit and on
' other rows. It puts rejected input back from help_array and records accepted input there. That
' makes help_array the last good copy of every cell, shared by loading and validation.
' static_pressure is the state that all of these methods share.
Imports DalnoMex

''' <summary>
''' VBFixedArray gives the upper bound, so (1) means indexes 0 and 1 and (2) means 0 to 2; together
''' with attic that makes twelve Single values.
''' </summary>
<Serializable()> Structure StaticPressure_Struct
    Dim attic As Single
    <VBFixedArray(1)> Dim Low_Temp() As Single
    <VBFixedArray(1)> Dim High_Temp() As Single
    <VBFixedArray(1)> Dim Low_Alarm() As Single
    <VBFixedArray(1)> Dim High_Alarm() As Single
    <VBFixedArray(2)> Dim Banb() As Single

    ''' <summary>
    ''' A default instance has Nothing in every array, so indexing it throws; each ReDim creates a
    ''' new zero-filled array of the declared size and drops any earlier contents.
    ''' </summary>
    Sub Initialize()
        ReDim Low_Temp(1)
        ReDim High_Temp(1)
        ReDim Low_Alarm(1)
        ReDim High_Alarm(1)
        ReDim Banb(2)
    End Sub
End Structure

<Serializable()> Public Class StaticPressure_Precision
    Inherits cPlatinumProTable

    ''' <summary>
    ''' The one copy of the settings: filled by CopyData or UpdateStruct and read by
    ''' ConvertDataFromStructureToDataTable.
    ''' </summary>
    Private static_pressure As New StaticPressure_Struct
    Public Sub New()
        m_intTableCommandID = 42
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' The same offset variable, starting at 1, goes to every call below.
        Dim offset As Integer = 1
        ' Arrays are created only before filling memory from the buffer; in the other direction
        ' the arrays from an earlier Initialize are read.
        If data_direction = DataDirection.FromArrayToMem Then
            static_pressure.Initialize()
        End If

        With static_pressure
            ' The call order is the field order in the buffer: attic, Low_Temp 0 and 1, High_Temp
            ' 0 and 1, Low_Alarm 0 and 1, High_Alarm 0 and 1, then Banb 0 to 2; moving one call
            ' shifts every later field.
            ElementConverterA(conv_buf, .attic, data_direction, offset)

            ElementConverterA(conv_buf, .Low_Temp(0), data_direction, offset)
            ElementConverterA(conv_buf, .Low_Temp(1), data_direction, offset)
            ElementConverterA(conv_buf, .High_Temp(0), data_direction, offset)
            ElementConverterA(conv_buf, .High_Temp(1), data_direction, offset)

            ElementConverterA(conv_buf, .Low_Alarm(0), data_direction, offset)
            ElementConverterA(conv_buf, .Low_Alarm(1), data_direction, offset)
            ElementConverterA(conv_buf, .High_Alarm(0), data_direction, offset)
            ElementConverterA(conv_buf, .High_Alarm(1), data_direction, offset)

            ' After Initialize, Banb.Length is 3, so this covers indexes 0, 1 and 2.
            For i = 0 To (.Banb.Length - 1)
                ElementConverterA(conv_buf, .Banb(i), data_direction, offset)
            Next
        End With

    End Sub
    ''' <summary>
    ''' Column 1 decimals follow the unit: three for water column and mbar, none for Pascal, two for
    ''' psi; any other unit leaves the format unset.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Select Case m_objProgramSetup.PressureUnit
            Case DalnoMex.PressureUnits.InchOfWater, DalnoMex.PressureUnits.MMWATER
                dg_display.ColumnFormat(1) = "{0:0.000}"
            Case DalnoMex.PressureUnits.Pascal
                dg_display.ColumnFormat(1) = "{0:0}"
            Case DalnoMex.PressureUnits.MBAR
                dg_display.ColumnFormat(1) = "{0:0.000}"
            Case DalnoMex.PressureUnits.psi
                dg_display.ColumnFormat(1) = "{0:0.00}"
        End Select

        dg_display.ColumnSpecialPresentation(1, "0.000") = Column_Special_Presentation.HidePlusMember
        ' Rows 0, 6 and 11 are the group headers; ConvertDataFromStructureToDataTable gives them
        ' no value or an empty string, and UpdateStruct skips them.
        dg_display.SetRowAsHeader(0, 0)
        dg_display.SetRowAsHeader(6, 0)
        dg_display.SetRowAsHeader(11, 0)
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' Rows 0 to 13 match the layout that the two conversion methods use.
        m_intTableTotalRows = 14
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ' The loop labels rows 0 to 8 with keys 0 to 8; the lines below relabel row 8 with key 3
        ' and reuse keys 4, 5, 8, 7 and 5 for rows 9 to 13.
        For i = 0 To 8
            dg_table.AddData(Language("PP_P_Pressure" & i), i, 0)
        Next
        dg_table(8, 0) = Language("PP_P_Pressure3")
        dg_table(9, 0) = Language("PP_P_Pressure4")
        dg_table(10, 0) = Language("PP_P_Pressure5")
        dg_table(11, 0) = Language("PP_P_Pressure8")
        dg_table(12, 0) = Language("PP_P_Pressure7")
        dg_table(13, 0) = Language("PP_P_Pressure5")
        ' Rows 1 to 5 hold the index-0 fields, rows 7 to 10 the index-1 fields, and rows 12 and 13
        ' hold attic and Banb(2); High_Temp(1) has no row, so it is never shown or edited and
        ' keeps whatever CopyData last read.
        With static_pressure
            dg_table.AddData(PressureToView(.Low_Temp(0)), 1, 1)
            dg_table.AddData(PressureToView(.High_Temp(0)), 2, 1)
            dg_table.AddData(PressureToView(.Low_Alarm(0)), 3, 1)
            dg_table.AddData(PressureToView(.High_Alarm(0)), 4, 1)
            dg_table.AddData(PressureToView(.Banb(0)), 5, 1)
            dg_table.AddData("", 6, 1)
            dg_table.AddData(PressureToView(.Low_Temp(1)), 7, 1)
            dg_table.AddData(PressureToView(.Low_Alarm(1)), 8, 1)
            dg_table.AddData(PressureToView(.High_Alarm(1)), 9, 1)
            dg_table.AddData(PressureToView(.Banb(1)), 10, 1)
            dg_table.AddData("", 11, 1)
            dg_table.AddData(PressureToView(.attic), 12, 1)
            dg_table.AddData(PressureToView(.Banb(2)), 13, 1)
        End With
        ' Called after every cell is set; ValueValidation restores rejected cells from help_array.
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Reads back exactly the cells ConvertDataFromStructureToDataTable filled, through
    ''' PressureToTransmit, which is the counterpart of PressureToView.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        With static_pressure
            .Low_Temp(0) = PressureToTransmit(dg_table(1, 1))
            .High_Temp(0) = PressureToTransmit(dg_table(2, 1))
            .Low_Alarm(0) = PressureToTransmit(dg_table(3, 1))
            .High_Alarm(0) = PressureToTransmit(dg_table(4, 1))
            .Banb(0) = PressureToTransmit(dg_table(5, 1))

            .Low_Temp(1) = PressureToTransmit(dg_table(7, 1))
            .Low_Alarm(1) = PressureToTransmit(dg_table(8, 1))
            .High_Alarm(1) = PressureToTransmit(dg_table(9, 1))
            .Banb(1) = PressureToTransmit(dg_table(10, 1))

            .attic = PressureToTransmit(dg_table(12, 1))
            .Banb(2) = PressureToTransmit(dg_table(13, 1))

        End With
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' Object, because the bounds may be replaced by cell values from other rows.
        Dim min_num As Object = 0
        Dim max_num As Object = 0
        Dim tempvalue = dg_table(row_num, col_num)
        ' An empty cell, or input rejected by the checks below, is put back to its help_array
        ' value without a message.
        If tempvalue.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            If Utilities.CheckMinus(tempvalue) = False Or Not IsNumeric(tempvalue) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                ' A zero in row 3 or 8 only triggers the warning; it still goes through the range
                ' check and can be accepted.
                If (row_num = 3 And tempvalue = 0) Or (row_num = 8 And tempvalue = 0) Then
                    Dim str_text As String = ""
                    str_text = Language("PP_MessagePressure0") & vbNewLine
                    str_text = str_text & Language("PP_MessagePressure1") & vbNewLine
                    str_text = str_text & Language("PP_MessagePressure2") & vbNewLine
                    str_text = str_text & Language("PP_MessagePressure3")
                    MessageBox.Show(str_text, m_strTableCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                ' Each unit starts from 0 to a unit maximum. Rows 5, 10 and 13 (Banb) get a raised
                ' minimum. Rows 3 and 8 are capped by rows 2 and 7, and rows 4 and 9 are floored
                ' by rows 1 and 7. These bounds are read now, so a later change to row 1 does not
                ' recheck row 4.
                Select Case m_objProgramSetup.PressureUnit
                    Case DalnoMex.PressureUnits.InchOfWater
                        max_num = 1.021
                        min_num = 0
                        Select Case row_num
                            Case 3
                                max_num = dg_table(2, col_num)
                            Case 5, 10, 13
                                min_num = 0.05
                            Case 4
                                min_num = dg_table(1, col_num)
                            Case 8
                                max_num = dg_table(7, col_num)
                            Case 9
                                min_num = dg_table(7, col_num)
                        End Select
                    Case DalnoMex.PressureUnits.MMWATER
                        max_num = 0.41
                        min_num = 0
                        Select Case row_num
                            Case 3
                                max_num = dg_table(2, col_num)
                            Case 5, 10, 13
                                min_num = 0.02
                            Case 4
                                min_num = dg_table(1, col_num)
                            Case 8
                                max_num = dg_table(7, col_num)
                            Case 9
                                min_num = dg_table(7, col_num)
                        End Select
                    Case DalnoMex.PressureUnits.Pascal
                        ' For example, in Pascal a row-5 entry of 3 fails the 5 to 102 range and
                        ' reverts; a row-4 entry with row 1 at 20 must fall in 20 to 102.
                        max_num = 102
                        min_num = 0
                        Select Case row_num
                            Case 3
                                max_num = dg_table(2, col_num)
                            Case 5, 10, 13
                                min_num = 5
                            Case 4
                                min_num = dg_table(1, col_num)
                            Case 8
                                max_num = dg_table(7, col_num)
                            Case 9
                                min_num = dg_table(7, col_num)
                        End Select
                    Case DalnoMex.PressureUnits.MBAR
                        max_num = 1.041
                        min_num = 0
                        Select Case row_num
                            Case 3
                                max_num = dg_table(2, col_num)
                            Case 5, 10, 13
                                min_num = 0.051
                            Case 4
                                min_num = dg_table(1, col_num)
                            Case 8
                                max_num = dg_table(7, col_num)
                            Case 9
                                min_num = dg_table(7, col_num)
                        End Select
                    Case DalnoMex.PressureUnits.psi
                        max_num = 10.41
                        min_num = 0
                        Select Case row_num
                            Case 3
                                max_num = dg_table(2, col_num)
                            Case 5, 10, 13
                                min_num = 0.51
                            Case 4
                                min_num = dg_table(1, col_num)
                            Case 8
                                max_num = dg_table(7, col_num)
                            Case 9
                                min_num = dg_table(7, col_num)
                        End Select
                End Select
                ' A failure shows the allowed range and reverts the cell, while a pass stores the
                ' value as the new restore point.
                If Utilities.CheckMinMaxValue(tempvalue, min_num, max_num) = False Then
                    Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_num, max_num)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else 'update the value for the program's use
                    help_array(row_num, col_num) = tempvalue
                End If
            End If
        End If
    End Sub
End Class
