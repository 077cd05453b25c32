' Maintains a ten-row table of daily level and air-per-weight limits, where each row holds a day,
' a min level, a cold and a warm minimum air rate, and a max level. CopyData exchanges the records
' with conv_buf. ConvertDataFromStructureToDataTable fills the five grid columns from the array,
' row i from element i, and UpdateStruct writes them back, with the air rates passed through
' AirWeightConvertor in each direction. ValueValidation checks each edited cell against its range
' and records accepted values in help_array, while rejected, empty or non-numeric entries are
' restored from help_array, so help_array has to be filled from the grid before editing starts.
' Accepted edits also keep the row consistent, holding max at or above min and warm air at or
' above cold air.
Imports DalnoMex.Utilities
Imports DalnoMex
Imports ZalviNo
Imports SolnoLio
Imports System.Collections.Generic
Imports System.Windows.Forms

Public Class MinMaxLevelWeight
    Inherits SolnoLio.cPlatinumTable
    '######################kind of contants
    Const ARRAY_SIZE As Short = 10
    ''' <summary>
    ''' Ten records, indexed 0 to 9, match the grid rows one for one.
    ''' </summary>
    Private m_listObjMinMaxLevel(ARRAY_SIZE - 1) As MinMaxLevelWeight_Struct
    ''' <summary>
    ''' Late-bound; SetTheSetPointButton sets it to the set-point control it finds, or to Nothing.
    ''' </summary>
    Private set_button
    Private my_dt As DalnoMex.datagridTable

    Sub New()
        m_intTableCommandID = 154
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' Runs the base initialization first, then replaces the caption with the text for the
    ''' Sys_Param_Soft_Level_Header key.
    ''' </summary>
    Public Overloads Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_strTableCaption = Language("Sys_Param_Soft_Level_Header")

    End Sub

    ''' <summary>
    ''' For each of the ten records, the fields are exchanged in the order min, max, Day, cold air,
    ''' warm air, which differs from the grid column order. The call order fixes the sequence in
    ''' which the fields are read or written.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim ElementSize As Integer
        Dim i As Integer

        ' Copy the data between the communication buffer and the internal data structures
        ElementSize = sizeof(m_listObjMinMaxLevel(0)) + 1
        i = 0
        Do While i <= 9
            ElementConverterA(conv_buf, m_listObjMinMaxLevel(i).min, data_direction, ElementSize)
            ElementConverterA(conv_buf, m_listObjMinMaxLevel(i).max, data_direction, ElementSize)
            ElementConverterA(conv_buf, m_listObjMinMaxLevel(i).Day, data_direction, ElementSize)
            ElementConverterA(conv_buf, m_listObjMinMaxLevel(i).MinAirPerKgCold, data_direction, ElementSize)
            ElementConverterA(conv_buf, m_listObjMinMaxLevel(i).MinAirPerKgWarm, data_direction, ElementSize)
            i += 1
        Loop
    End Sub

    ''' <summary>
    ''' Headers follow the grid layout Day, MinLevel, cold air, warm air, MaxLevel. The two air
    ''' headers append the unit label found under PP_Weight_Unit followed by the numeric value of
    ''' weight_unit.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Initialize the display grid

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("MinLevel")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("MinMaxLevelAirPerCold") & " " & Language("PP_Weight_Unit" & CStr(Val(weight_unit)))
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("MinMaxLevelAirPerWarm") & " " & Language("PP_Weight_Unit" & CStr(Val(weight_unit)))
        dg_display.TheDataGrid.Columns(4).HeaderText = Language("MaxLevel")

        'Format 0.1 accuracy
        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.ColumnFormat(3) = "{0:0.0}"

        ' Set the alignment to be centere
        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        ' A fixed grid of 10 rows by 5 columns, matching the 0 to 9 loops elsewhere in the class.
        m_intTableTotalColumns = 5
        m_intTableTotalRows = 10
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        ' Grid row i comes straight from element i, and the two air rates are converted for
        ' display with SendData and two decimals.
        For i As Integer = 0 To 9
            ' Place the table data into the data grid
            dg_table.AddData(m_listObjMinMaxLevel(i).Day, i, 0)
            dg_table.AddData(m_listObjMinMaxLevel(i).min, i, 1)
            dg_table.AddData(AirWeightConvertor(m_listObjMinMaxLevel(i).MinAirPerKgCold, DataDirection.SendData, "{0:0.00}"), i, 2)
            dg_table.AddData(AirWeightConvertor(m_listObjMinMaxLevel(i).MinAirPerKgWarm, DataDirection.SendData, "{0:0.00}"), i, 3)
            dg_table.AddData(m_listObjMinMaxLevel(i).max, i, 4)
        Next
        ' Copy the table data into the help array
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        'Update the contents of the data structure

        For i As Integer = 0 To 9
            m_listObjMinMaxLevel(i).Day = dg_table(i, 0)
            m_listObjMinMaxLevel(i).min = dg_table(i, 1)
            m_listObjMinMaxLevel(i).MinAirPerKgCold = AirWeightConvertor(dg_table(i, 2), DataDirection.GetData, "{0:0.00}")
            m_listObjMinMaxLevel(i).MinAirPerKgWarm = AirWeightConvertor(dg_table(i, 3), DataDirection.GetData, "{0:0.00}")
            m_listObjMinMaxLevel(i).max = dg_table(i, 4)
        Next
    End Sub

    ''' <summary>
    ''' Checks the single edited cell. An empty entry, or one that fails CheckMinus or is not
    ''' numeric, is replaced by its help_array value without a message. An out-of-range value shows
    ''' ShowMinMaxMsg with the bounds and is then reverted. Accepted values are stored in
    ''' help_array, and some columns also adjust their neighbours in the same row.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        '    ' Check the input values
        Dim from_value, to_value, value
        Dim i As Integer = 0

        value = dg_table(row_num, col_num)

        If value.ToString = "" Then
            ' Do not allow an empty string
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            If CheckMinus(value) = False Or IsNumeric(value) = False Then   ' check if the value is under 0 
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else


                Select Case col_num

                    ' Days accept 0 to 999. A day of 0 clears the rest of the row in both the grid
                    ' and help_array. Any other day on row 1 or later copies the previous row's
                    ' four values, so setting row 3 to day 14 starts it with row 2's levels and
                    ' air rates. On row 0, a nonzero day keeps the row's own values.
                    Case 0  ' check for the valued days

                        from_value = 0
                        to_value = 999


                        If CheckMinMaxValue(value, from_value, to_value) Then
                            help_array(row_num, col_num) = dg_table(row_num, col_num)

                            If Val(dg_table(row_num, col_num)) = 0 Then
                                For i = 1 To m_intTableTotalColumns - 1
                                    dg_table(row_num, i) = 0
                                    help_array(row_num, i) = 0
                                Next
                            Else
                                If row_num > 0 Then
                                    For i = 1 To m_intTableTotalColumns - 1
                                        dg_table(row_num, i) = dg_table(row_num - 1, i) ' keep the data the same as the previuse days
                                        help_array(row_num, i) = dg_table(row_num, i)
                                    Next
                                End If

                            End If

                        Else
                            ShowMinMaxMsg(Language("PB_Message5"), from_value, to_value)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        End If

                    ' Min level accepts 1 to 30. If it exceeds the max in column 4, the max is
                    ' raised to match, so a min of 12 against a max of 10 leaves both at 12.
                    Case 1   ' check for the min level:
                        from_value = 1
                        to_value = 30


                        If CheckMinMaxValue(value, from_value, to_value) Then

                            'check if the weight i eked is higher then the previos one:
                            If Val(value) > Val(dg_table(row_num, 4)) Then   'update the max level to be the same

                                dg_table(row_num, 4) = dg_table(row_num, col_num)
                                help_array(row_num, 4) = dg_table(row_num, col_num)
                                help_array(row_num, col_num) = dg_table(row_num, col_num)


                            Else
                                help_array(row_num, col_num) = dg_table(row_num, col_num)

                            End If

                        Else
                            ShowMinMaxMsg(Language("PB_Message5"), from_value, to_value)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        End If

                    ' The cold air limits are 0.4 and 99.9 converted into display units, so the
                    ' allowed range follows weight_unit. An accepted value above the warm rate in
                    ' column 3 lifts the warm rate to the same value.
                    Case 2

                        from_value = AirWeightConvertor(0.4, DataDirection.SendData, "{0:0.0}")


                        to_value = AirWeightConvertor(99.9, DataDirection.SendData, "{0:0.0}")


                        If CheckMinMaxValue(value, from_value, to_value) = False Then
                            ShowMinMaxMsg(Language("PB_Message5"), from_value, to_value)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            If value > Val(dg_table(row_num, col_num + 1)) Then
                                dg_table(row_num, col_num + 1) = value
                                help_array(row_num, col_num + 1) = value
                            End If
                            help_array(row_num, col_num) = value
                        End If

                    ' Warm air may not fall below the row's current cold rate, and it shares the
                    ' converted 99.9 upper limit.
                    Case 3

                        from_value = dg_table(row_num, col_num - 1)


                        to_value = AirWeightConvertor(99.9, DataDirection.SendData, "{0:0.0}")


                        If CheckMinMaxValue(value, from_value, to_value) = False Then
                            ShowMinMaxMsg(Language("PB_Message5"), from_value, to_value)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = value
                        End If

                    ' Max level ranges from the row's min level up to 30, and a value below the
                    ' min is replaced by the min.
                    Case 4

                        from_value = dg_table(row_num, 1)
                        to_value = 30


                        If CheckMinMaxValue(value, from_value, to_value) Then

                            'check if the weight i eked is higher then the previos one:
                            If value < Val(dg_table(row_num, 1)) Then   'update the max level to be the same
                                dg_table(row_num, col_num) = dg_table(row_num, 1)
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                            Else
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                            End If
                        Else
                            ShowMinMaxMsg(Language("PB_Message5"), from_value, to_value)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        End If

                End Select

            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the same two-step lookup as MinMaxLevelByTime: a btnSet item on ToolStrip1 of the
    ''' grid's grandparent, otherwise a cmdSetPoint button on its parent. Any failure leaves
    ''' set_button as Nothing.
    ''' </summary>
    Private Sub SetTheSetPointButton(ByVal dg_display As DalnoMex.datagridDisplay)

        Try
            ' Try to find it on CMTCFORM
            set_button = CType(dg_display.TheDataGrid.Parent.Parent.Controls("ToolStrip1"), ToolStrip).Items("btnSet")

        Catch ex As Exception
            set_button = Nothing
        End Try
        If set_button Is Nothing Then
            Try
                '   Try to find it on GeneralTableForm
                set_button = CType(dg_display.TheDataGrid.Parent.Controls("cmdSetPoint"), Button)
            Catch ex As Exception
                set_button = Nothing

            End Try
        End If
    End Sub
End Class
