' Keeps a 51-record lighting schedule in light_table and moves it between the byte buffer conv_buf
' and an editable grid, for table version 4 only. SetRowsAndColsNum has to run first. It finds
' which of relays 144 to 147 appear in _RelaysLayout and which analog outputs 5 to 8 appear in
' m_arrayAnalogOutputs, and records them in Light_Relay and Light_Dimmer. The display, grid fill,
' structure update and validation steps all derive the same column order from those flags: day,
' start time, one check-box column per present relay, then one intensity column per dimmer. Grid
' row r maps to record r + 1, so record 0 travels only with the buffer.
Imports DalnoMex.Utilities
Imports DalnoMex
Imports SolnoLio

Partial Public Class Light
    Inherits cPlatinumTable

    ''' <summary>
    ''' 50 + 1 gives indices 0 to 50, which is 50 grid rows plus record 0.
    ''' </summary>
    Const ARRAY_SIZE As Short = 50 + 1

    Dim light_table(ARRAY_SIZE - 1) As Light_Struct

    ''' <summary>
    ''' Light_Relay(j) becomes 1 when relay 144 + j is in the layout and otherwise stays 0.
    ''' </summary>
    Dim Light_Relay(3) As Byte
    ''' <summary>
    ''' A nonzero slot holds the analog output number plus 1 (6 to 9), and readers subtract 6 to
    ''' reach the Intens index 0 to 3.
    ''' </summary>
    Dim Light_Dimmer(3) As Byte


    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 38
        _ShowColumnsHeader = True
        enable_send_to = True
        ' Len of a structure variable gives its storage length, so this is the size of one record.
        m_intRecordSize = Len(light_table(0))
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only table version 4 is handled, and for any other version nothing is copied.
        If Table_Version = 4 Then
            Call CopyDataVer4(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' k starts at 1 and is handed to every ElementConverterA call, so the call order fixes each
    ''' field's place in conv_buf: Relay(0..3), Intens(0..3), Day, start, record after record for
    ''' all 51 records. Reordering or dropping a call shifts every later field.
    ''' </summary>
    Private Sub CopyDataVer4(ByVal data_direction As DataDirection)
        Dim i As Short
        Dim k As Integer = 1
        Dim j As Integer

        ' Records are initialized only when data flows into the structures; the other direction
        ' reads them as they stand.
        If (data_direction = DataDirection.FromDgToStruct) Then
            For i = 0 To ARRAY_SIZE - 1
                Call light_table(i).Initialize()
            Next
        End If

        For i = 0 To ARRAY_SIZE - 1

            Call ElementConverterA(conv_buf, light_table(i).Relay(0), data_direction, k)
            Call ElementConverterA(conv_buf, light_table(i).Relay(1), data_direction, k)
            Call ElementConverterA(conv_buf, light_table(i).Relay(2), data_direction, k)
            Call ElementConverterA(conv_buf, light_table(i).Relay(3), data_direction, k)


            Call ElementConverterA(conv_buf, light_table(i).Intens(0), data_direction, k)
            Call ElementConverterA(conv_buf, light_table(i).Intens(1), data_direction, k)
            Call ElementConverterA(conv_buf, light_table(i).Intens(2), data_direction, k)
            Call ElementConverterA(conv_buf, light_table(i).Intens(3), data_direction, k)

            Call ElementConverterA(conv_buf, light_table(i).Day, data_direction, k)
            Call ElementConverterA(conv_buf, light_table(i).start, data_direction, k)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' For any version other than 4 the function reaches its end and returns the default False.
        If (Table_Version = 4) Then
            Return DisplayDataGridVer4(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer4(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer

        ' Set the header text
        dg_display.TheDataGrid.Columns(0).HeaderText = CType(Me.Language("PP_Day"), String)
        dg_display.TheDataGrid.Columns(1).HeaderText = CType(Me.Language("PP_Time"), String)
        For j = 0 To 1
            dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.ColumnFormat(1) = "{0:00:00}"
        ' Relay headers start at column 2 and dimmer headers continue where they stop, the same
        ' order UpdateDataGridVer4 writes values in. For example, two relays and one dimmer give
        ' relay columns 2 and 3 and dimmer column 4.
        k = 2
        For j = 0 To 3
            If Light_Relay(j) = 1 Then
                ' j + 144 turns the slot back into the relay number searched for in
                ' SetRowsAndColsNumVer4.
                dg_display.TheDataGrid.Columns(k).HeaderText = Me.GetRelayLanguageString(j + 144)
                dg_display.ColumnAlignment(k) = DataGridViewContentAlignment.MiddleCenter
                k = k + 1
                m += 1
            End If
        Next
        For j = 0 To 3
            If Light_Dimmer(j) > 0 Then
                dg_display.TheDataGrid.Columns(k).HeaderText = CType(Me.Language("INTENSITY_LIGHT_DIMMER_" & Trim((j + 1).ToString)), String)
                dg_display.ColumnAlignment(k) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnFormat(k) = "{0:0}"
                k = k + 1
                m += 1
            End If
        Next


        ' The second pass from column 2 gives check-box cells only to relay columns, and dimmer
        ' columns keep their numeric format.
        k = 2
        For j = 0 To 3
            If Light_Relay(j) = 1 Then
                dg_display.ColumnPresentation(k) = New DataGridViewCheckBoxCell
                k = k + 1
            End If

        Next


        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 4 Then
            Call SetRowsAndColsNumVer4()
        End If

    End Sub

    Private Sub SetRowsAndColsNumVer4()
        Dim j As Integer
        Dim idx2 As Integer


        m_intTableTotalRows = 50
        m_intTableTotalColumns = 2

        idx2 = 0
        ' SearchedValue is what the FindItemInArray predicate compares against, so it is set
        ' before each Array.Exists. Here idx2 advances with j, so relay 144 marks slot 0 and relay
        ' 147 marks slot 3.
        For j = 144 To 147
            SearchedValue = j
            If Array.Exists(Of Object)(_RelaysLayout, New Predicate(Of Object)(AddressOf FindItemInArray)) Then
                Light_Relay(idx2) = 1
                m_intTableTotalColumns += 1
            End If
            idx2 += 1
        Next

        idx2 = 0
        ' In this loop the slot comes from increase(idx2). For example, analog output 7 stores 8,
        ' which later maps to Intens(8 - 6) = Intens(2).
        For j = 5 To 8
            SearchedValue = j
            If Array.Exists(Of Object)(m_arrayAnalogOutputs, New Predicate(Of Object)(AddressOf FindItemInArray)) Then
                Light_Dimmer(increase(idx2)) = j + 1
                m_intTableTotalColumns += 1
            End If
        Next

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 4 Then
            Call UpdateDataGridVer4(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer4(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        Dim j As Integer
        Dim m As Integer

        ' Record j (1 to 50) fills grid row j - 1, and start is shown through FromNumToTime.
        For j = 1 To m_intTableTotalRows
            dg_table.AddData(light_table(j).Day, j - 1, 0)
            dg_table.AddData(FromNumToTime(light_table(j).start), j - 1, 1)

            m = 2
            For i = 0 To 3
                If Light_Relay(i) = 1 Then
                    dg_table.AddData(light_table(j).Relay(i), j - 1, m)
                    m += 1
                End If
            Next
            For i = 0 To 3
                If Light_Dimmer(i) > 0 Then
                    dg_table.AddData(light_table(j).Intens(Light_Dimmer(i) - 6), j - 1, m)
                    m += 1
                End If
            Next
        Next
        ' ValueValidationVer4 falls back to help_array, so UpdateHelpArray runs only after the
        ' grid holds every value.
        Call UpdateHelpArray(dg_table)

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 4 Then
            Call UpdateStructVer4(dg_table)
        End If

    End Sub

    Private Sub UpdateStructVer4(ByVal dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        Dim j As Integer
        Dim m As Integer

        ' Columns are read in the same order UpdateDataGridVer4 wrote them, so each cell returns
        ' to its own field.
        For i = 0 To m_intTableTotalRows - 1
            light_table(i + 1).Day = dg_table(i, 0)
            light_table(i + 1).start = FromTimeToNum(dg_table(i, 1))

            m = 2
            For j = 0 To 3
                If Light_Relay(j) = 1 Then
                    ' Only the exact text "False" clears a relay; any other cell value sets it to
                    ' 1.
                    If dg_table(i, m) = "False" Then
                        light_table(i + 1).Relay(j) = 0
                    Else
                        light_table(i + 1).Relay(j) = 1
                    End If
                    m += 1
                End If
            Next

            For j = 0 To 3
                If Light_Dimmer(j) > 0 Then
                    light_table(i + 1).Intens(Light_Dimmer(j) - 6) = dg_table(i, m)
                    m += 1
                End If
            Next
        Next
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 4 Then
            Call ValueValidationVer4(row_num, col_num, dg_table)
        End If

    End Sub

    ''' <summary>
    ''' Column 0 is the day (0 to 999) and column 1 the start time (HH:MM); the relay columns are
    ''' check boxes and the dimmer columns after them take an intensity of 0 to 100 percent. A
    ''' rejected entry gives back the last accepted value.
    ''' </summary>
    Private Sub ValueValidationVer4(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim value As Object = dg_table(row_num, col_num)
        Dim first_dimmer_col As Integer = 2
        Dim max_value As Integer = 999
        Dim j As Integer

        ' Counting the present relays gives the first dimmer column. With two relays it is 4, so
        ' check-box columns 2 and 3 are skipped and columns from 4 on are capped at 100.
        For j = 0 To 3
            If Light_Relay(j) = 1 Then first_dimmer_col += 1
        Next
        If col_num > 1 And col_num < first_dimmer_col Then Exit Sub
        If col_num >= first_dimmer_col Then max_value = 100

        If value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If col_num = 1 Then
            If IsTimeOfDay(value) Then
                help_array(row_num, col_num) = value
            Else
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            End If
            Exit Sub
        End If
        ' A value that fails CheckMinus or IsNumeric is restored silently. Only an out-of-range
        ' number shows the message before it is restored, and an accepted value becomes the new
        ' fallback.
        If CheckMinus(value) = False Or IsNumeric(value) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        ElseIf CheckMinMaxValue(value, 0, max_value) = False Then
            ShowMinMaxMsg(CStr(Language("PB_Message5")), 0, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If
    End Sub

End Class
