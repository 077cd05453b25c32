' Holds the static-pressure record and moves it between a byte buffer and an 11-row, two-column
' grid, converting each pressure with Pressure_Convert against the Zero_Pressure of a related
' ZeroPressure object. InitializeTable must run first, because it picks the related objects out of
' _RelatedObjects by type name, and both the grid fill and the parse read m_objZeroPress. CopyData
' transfers the ten array elements of static_pressure one at a time. The grid fill writes two
' groups of values under header rows 0 and 6. ValueValidation checks each edit against
' unit-dependent limits, and UpdateStruct writes the cells back. Only Table_Version 1 does any
' work.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Public Class StaticPressure_Precision
    Inherits cTable

    ''' <summary>
    ''' Working copy shared by the buffer transfer and the grid methods; the constructor calls its
    ''' Initialize before anything indexes its arrays.
    ''' </summary>
    Private static_pressure As StaticPressure_Struct

    ''' <summary>
    ''' Set by InitializeTable when a related object with a matching type name is found; otherwise
    ''' it stays Nothing.
    ''' </summary>
    Private m_objPressCardFaild As Belrirel.PressureCardFailedFlag
    Private m_objZeroPress As Belrirel.ZeroPressure
    Private m_objInstallSetup As Belrirel.Setup

    Public Sub New()

        m_intTableCommandID = 35
        _ShowColumnsHeader = False

        m_strTableName = "Menu_1_4P"
        enable_send_to = True

        static_pressure.Initialize()

    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Matching uses the runtime type name only. Objects with any other name are ignored, and a
        ' later object with the same name replaces an earlier one.
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "PressureCard"
                    m_objPressCardFaild = _RelatedObjects(i)

                Case "ZeroPressure"
                    m_objZeroPress = _RelatedObjects(i)

                Case "Setup"
                    m_objInstallSetup = _RelatedObjects(i)

            End Select
        Next

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)

        ElseIf Table_Version = 2 Then

        ElseIf Table_Version = 3 Then

        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        Dim num_of_elements As Integer


        ' Each element is transferred on its own with num_of_elements 1. The order is Low_Temp,
        ' High_Temp, Low_Alarm, High_Alarm, Banb, with index 0 before index 1 for each, which
        ' differs from the grid's row order.
        num_of_elements = 1
        ElementConverter(conv_buf, static_pressure.Low_Temp(0), data_direction, num_of_elements, IsBigEndian)

        ElementConverter(conv_buf, static_pressure.Low_Temp(1), data_direction, num_of_elements, IsBigEndian)

        ElementConverter(conv_buf, static_pressure.High_Temp(0), data_direction, num_of_elements, IsBigEndian)

        ElementConverter(conv_buf, static_pressure.High_Temp(1), data_direction, num_of_elements, IsBigEndian)

        ElementConverter(conv_buf, static_pressure.Low_Alarm(0), data_direction, num_of_elements, IsBigEndian)

        ElementConverter(conv_buf, static_pressure.Low_Alarm(1), data_direction, num_of_elements, IsBigEndian)

        ElementConverter(conv_buf, static_pressure.High_Alarm(0), data_direction, num_of_elements, IsBigEndian)

        ElementConverter(conv_buf, static_pressure.High_Alarm(1), data_direction, num_of_elements, IsBigEndian)

        ElementConverter(conv_buf, static_pressure.Banb(0), data_direction, num_of_elements, IsBigEndian)

        ElementConverter(conv_buf, static_pressure.Banb(1), data_direction, num_of_elements, IsBigEndian)

    End Sub

    ''' <summary>
    ''' Any version other than 1 reaches End Function and returns False, the Boolean default.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean


        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)

        ElseIf Table_Version = 2 Then

        ElseIf Table_Version = 3 Then

        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean


        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Column 1 decimals follow the pressure unit: three for kg_cm2, psi and bar, two for mBar
        ' and none for kPa. Any other unit leaves the column format unchanged.
        Select Case _PressureUnit
            Case PressureUnits.kg_cm2, PressureUnits.psi
                dg_display.ColumnFormat(1) = "{0:0.000}"
            Case PressureUnits.kPa
                dg_display.ColumnFormat(1) = "{0:0}"
            Case PressureUnits.bar
                dg_display.ColumnFormat(1) = "{0:0.000}"
            Case PressureUnits.mBar
                dg_display.ColumnFormat(1) = "{0:0.00}"

        End Select


        ' Rows 0 and 6 are group headings, which matches UpdateDataGridVer1 writing no value into
        ' row 0 and an empty string into row 6.
        dg_display.SetRowAsHeader(0, 0)
        dg_display.SetRowAsHeader(6, 0)


        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()


        If Table_Version = 1 Then
            m_intTableTotalColumns = 2
            ' Eleven rows: heading 0, values in rows 1 to 5, heading 6, and values in rows 7 to
            ' 10.
            m_intTableTotalRows = 11


        ElseIf Table_Version = 2 Then


        ElseIf Table_Version = 3 Then

        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)


        ElseIf Table_Version = 2 Then

        ElseIf Table_Version = 3 Then

        End If

    End Sub

    ''' <summary>
    ''' Needs m_objZeroPress from InitializeTable. Every displayed value passes flag 1 to
    ''' Pressure_Convert, while UpdateStructVer1 passes 0 when reading the edits back.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        Dim cnt As Integer


        For cnt = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Language("PPE_Pressure" & cnt), cnt, 0)
        Next

        dg_table.AddData(Pressure_Convert(static_pressure.Low_Temp(0), m_objZeroPress.Zero_Pressure, 1), 1, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.High_Temp(0), m_objZeroPress.Zero_Pressure, 1), 2, 1)

        dg_table.AddData(Pressure_Convert(static_pressure.Low_Alarm(0), m_objZeroPress.Zero_Pressure, 1), 3, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.High_Alarm(0), m_objZeroPress.Zero_Pressure, 1), 4, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.Banb(0), m_objZeroPress.Zero_Pressure, 1), 5, 1)

        dg_table.AddData("", 6, 1)

        ' The second group has no High_Temp(1) row, so that element is never edited here and keeps
        ' whatever CopyData last read.
        dg_table.AddData(Pressure_Convert(static_pressure.Low_Temp(1), m_objZeroPress.Zero_Pressure, 1), 7, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.Low_Alarm(1), m_objZeroPress.Zero_Pressure, 1), 8, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.High_Alarm(1), m_objZeroPress.Zero_Pressure, 1), 9, 1)
        dg_table.AddData(Pressure_Convert(static_pressure.Banb(1), m_objZeroPress.Zero_Pressure, 1), 10, 1)

        ' Runs only after every cell of both groups has been written.
        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' There is no exception handling here, so a failed conversion propagates to the caller;
    ''' AbortTransmit is left as passed and dg_display is not used.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            UpdateStructVer1(dg_table)


        ElseIf Table_Version = 2 Then

        ElseIf Table_Version = 3 Then

        End If

    End Sub

    ''' <summary>
    ''' Row numbers mirror UpdateDataGridVer1, and headings 0 and 6 are skipped. Fields are written
    ''' one at a time, so a failure part way through leaves the earlier fields already updated.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable)


        static_pressure.Low_Temp(0) = Pressure_Convert(dg_table(1, 1), m_objZeroPress.Zero_Pressure, 0)
        static_pressure.High_Temp(0) = Pressure_Convert(dg_table(2, 1), m_objZeroPress.Zero_Pressure, 0)

        static_pressure.Low_Alarm(0) = Pressure_Convert(dg_table(3, 1), m_objZeroPress.Zero_Pressure, 0)
        static_pressure.High_Alarm(0) = Pressure_Convert(dg_table(4, 1), m_objZeroPress.Zero_Pressure, 0)
        static_pressure.Banb(0) = Pressure_Convert(dg_table(5, 1), m_objZeroPress.Zero_Pressure, 0)

        static_pressure.Low_Temp(1) = Pressure_Convert(dg_table(7, 1), m_objZeroPress.Zero_Pressure, 0)
        static_pressure.Low_Alarm(1) = Pressure_Convert(dg_table(8, 1), m_objZeroPress.Zero_Pressure, 0)
        static_pressure.High_Alarm(1) = Pressure_Convert(dg_table(9, 1), m_objZeroPress.Zero_Pressure, 0)
        static_pressure.Banb(1) = Pressure_Convert(dg_table(10, 1), m_objZeroPress.Zero_Pressure, 0)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)


        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)


        ElseIf Table_Version = 2 Then

        ElseIf Table_Version = 3 Then

        End If

    End Sub

    ''' <summary>
    ''' help_array holds each cell's last accepted value. Every rejection path writes that value
    ''' back into the cell, and only a value that passes the range check replaces it.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim v = dg_table(row_num, col_num)

        ' An empty cell is not treated as an error; the previous value is restored silently.
        If v.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        ElseIf Not CheckMinus(v) Or Not IsNumeric(v) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else

            ' And binds tighter than Or, so this tests for a zero in row 3 or in row 8, the
            ' Low_Alarm of each group. The message is only a warning: the zero still goes on to
            ' the range check below.
            If row_num = 3 And v = 0 Or row_num = 8 And v = 0 Then

                Dim str1 As String = ""

                str1 = Language("PPE_MessagePressure0") & vbCrLf
                str1 = str1 & Language("PPE_MessagePressure1") & vbCrLf
                str1 = str1 & Language("PPE_MessagePressure2") & vbCrLf
                str1 = str1 & Language("PPE_MessagePressure3")

                MessageBox.Show(str1, m_strTableCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If


            ' Every unit allows values from 0 up to its maximum, except rows 5 and 10 (Banb),
            ' which have a raised minimum. For example, with kPa an entry of 3 in row 5 is below
            ' the minimum of 5, so the message shows 5 and 102 and the old value returns. A unit
            ' not listed here leaves both limits at 0.
            Select Case _PressureUnit

                Case PressureUnits.kg_cm2

                    max_value = 1.023
                    min_value = 0
                    If row_num = 5 Or row_num = 10 Then
                        min_value = 0.049
                    End If

                Case PressureUnits.psi
                    max_value = 0.411
                    min_value = 0
                    If row_num = 5 Or row_num = 10 Then
                        min_value = 0.02
                    End If

                Case PressureUnits.kPa
                    max_value = 102
                    min_value = 0
                    If row_num = 5 Or row_num = 10 Then
                        min_value = 5
                    End If

                Case PressureUnits.bar
                    max_value = 1.044
                    min_value = 0
                    If row_num = 5 Or row_num = 10 Then
                        min_value = 0.05
                    End If

                Case PressureUnits.mBar
                    max_value = 10.44
                    min_value = 0
                    If row_num = 5 Or row_num = 10 Then
                        min_value = 0.5
                    End If

            End Select

            If Not CheckMinMaxValue(v, min_value, max_value) Then
                ShowMinMaxMsg(Language("PPE_Message3"), min_value, max_value)

                dg_table(row_num, col_num) = help_array(row_num, col_num)

            Else

                ' The accepted value becomes the new fallback for this cell.
                help_array(row_num, col_num) = v

            End If

        End If

    End Sub

End Class
