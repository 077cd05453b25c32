' Keeps a 51-record water and feed schedule in water_feed and moves it between the byte buffer
' conv_buf and an editable grid, for table version 5 only. SetRowsAndColsNum has to run first. It
' scans _RelaysLayout entries 1 to 80 and marks which water, feed and auger relays are present in
' water_relay, feed_relay and auger_relay. The display, grid fill, structure update and validation
' steps all derive one column order from those flags: day, time, then one check-box column per
' present water, feed and auger relay, in that group order. Grid row r maps to record r + 1, and
' record 0 travels only with the buffer.
Imports DalnoMex.Utilities
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' One schedule record holds two on/off bytes each for water, feed and auger, plus day and time.
''' VBFixedArray(1) declares two elements (indices 0 and 1) and fixes the length Len reports. The
''' array fields start as Nothing, so Initialize has to allocate them before any element is written.
''' </summary>
Structure WateAndFeed_Struct
    <VBFixedArray(1)> Dim Water() As Byte
    <VBFixedArray(1)> Dim Feed() As Byte
    <VBFixedArray(1)> Dim Auger() As Byte
    Dim Day As Short
    Dim Time As Short

    Public Sub Initialize()
        ' ReDim without Preserve allocates fresh zeroed arrays, so any earlier values in the
        ' record are dropped.
        ReDim Water(1)
        ReDim Feed(1)
        ReDim Auger(1)
    End Sub
End Structure

Partial Public Class WaterAndFeed
    Inherits cPlatinumTable

    ''' <summary>
    ''' Indices 0 to 50 cover 50 grid rows plus record 0.
    ''' </summary>
    Const ARRAY_SIZE As Short = 50 + 1
    Dim water_feed(ARRAY_SIZE - 1) As WateAndFeed_Struct


    ''' <summary>
    ''' Each entry is 1 when SetRowsAndColsNumVer5 found the matching relay and otherwise stays 0.
    ''' Slot order sets the column order within each group.
    ''' </summary>
    Dim water_relay(1) As Byte
    Dim feed_relay(1) As Byte
    Dim auger_relay(1) As Byte


    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 39
        _ShowColumnsHeader = True
        enable_send_to = True
        ' Len of a structure variable gives its storage length, so this is the size of one record.
        m_intRecordSize = Len(water_feed(0))
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only version 5 is handled, and other versions leave the buffer and structures untouched.
        If Table_Version = 5 Then
            Call CopyDataVer5(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' The per-record buffer order is Day, Time, Water(0..1), Feed(0..1), Auger(0..1), with day and
    ''' time first, unlike the light table. k starts at 1 and is handed to every call, so moving a
    ''' call shifts every later field.
    ''' </summary>
    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        Dim j As Integer
        Dim k As Integer = 1

        For j = 0 To ARRAY_SIZE - 1
            ' Allocation happens only when data flows into the structures, and always before that
            ' record's array elements are written.
            If (data_direction = DataDirection.FromDgToStruct) Then
                water_feed(j).Initialize()
            End If
            Call ElementConverterA(conv_buf, water_feed(j).Day, data_direction, k)
            Call ElementConverterA(conv_buf, water_feed(j).Time, data_direction, k)
            Call ElementConverterA(conv_buf, water_feed(j).Water(0), data_direction, k)
            Call ElementConverterA(conv_buf, water_feed(j).Water(1), data_direction, k)
            Call ElementConverterA(conv_buf, water_feed(j).Feed(0), data_direction, k)
            Call ElementConverterA(conv_buf, water_feed(j).Feed(1), data_direction, k)
            Call ElementConverterA(conv_buf, water_feed(j).Auger(0), data_direction, k)
            Call ElementConverterA(conv_buf, water_feed(j).Auger(1), data_direction, k)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' For any version other than 5 the function reaches its end and returns the default False.
        If (Table_Version = 5) Then
            Return DisplayDataGridVer5(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer5(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim j As Integer
        Dim k As Integer
        Dim num_waters As Integer
        Dim num_feeds As Integer
        Dim num_augers As Integer


        For j = 0 To 1
            If water_relay(j) = 1 Then
                num_waters += 1
            End If
        Next
        For j = 0 To 1
            If feed_relay(j) = 1 Then
                num_feeds += 1
            End If
        Next
        For j = 0 To 1
            If auger_relay(j) = 1 Then
                num_augers += 1
            End If
        Next

        ' Set the header text
        dg_display.TheDataGrid.Columns(0).HeaderText = CType(Me.Language("PP_Day"), String)
        dg_display.TheDataGrid.Columns(1).HeaderText = CType(Me.Language("PP_Time"), String)
        For j = 0 To 1
            dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.ColumnFormat(1) = "{0:00:00}"
        ' Headers continue from column 2 in water, feed, auger order, matching UpdateDataGridVer5
        ' and UpdateStructVer5. j + 140, j + 142 and j + 148 turn slot j of each group back into a
        ' relay number. For example, one water relay and two feed relays give columns 2, 3 and 4.
        k = 2
        For j = 0 To 1
            If water_relay(j) = 1 Then
                dg_display.TheDataGrid.Columns(k).HeaderText = Me.GetRelayLanguageString(j + 140)
                dg_display.ColumnAlignment(k) = DataGridViewContentAlignment.MiddleCenter
                k = k + 1
            End If
        Next
        For j = 0 To 1
            If feed_relay(j) = 1 Then
                dg_display.TheDataGrid.Columns(k).HeaderText = Me.GetRelayLanguageString(j + 142)
                dg_display.ColumnAlignment(k) = DataGridViewContentAlignment.MiddleCenter
                k = k + 1
            End If
        Next
        For j = 0 To 1
            If auger_relay(j) = 1 Then
                dg_display.TheDataGrid.Columns(k).HeaderText = Me.GetRelayLanguageString(j + 148)
                dg_display.ColumnAlignment(k) = DataGridViewContentAlignment.MiddleCenter
                k = k + 1
            End If
        Next

        ' The second pass from column 2 makes every relay column a check box, so every column past
        ' 1 ends up as a check box.
        k = 2
        For j = 0 To 1
            If water_relay(j) = 1 Then
                dg_display.ColumnPresentation(k) = New DataGridViewCheckBoxCell
                k = k + 1
            End If
        Next
        For j = 0 To 1
            If feed_relay(j) = 1 Then
                dg_display.ColumnPresentation(k) = New DataGridViewCheckBoxCell
                k = k + 1
            End If
        Next
        For j = 0 To 1
            If auger_relay(j) = 1 Then
                dg_display.ColumnPresentation(k) = New DataGridViewCheckBoxCell
                k = k + 1
            End If
        Next


        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 5 Then
            Call SetRowsAndColsNumVer5()
        End If

    End Sub

    Private Sub SetRowsAndColsNumVer5()
        Dim j As Integer
        Dim idx1 As Integer
        Dim idx2 As Integer
        Dim idx3 As Integer

        ' The grid always has 50 rows. The column count starts at 2 for day and time and grows by
        ' one per matched relay.
        m_intTableTotalRows = 50
        m_intTableTotalColumns = 2
        ' Only layout entries 1 to 80 are examined. WATER1 and WATER2 are matched by enum name and
        ' feed and auger by numeric ranges, and each match marks the group slot chosen by
        ' increase.
        For j = 1 To 80
            Select Case CType(_RelaysLayout(j), Relays)
                Case Relays.WATER1, Relays.WATER2
                    water_relay(increase(idx1)) = 1
                    m_intTableTotalColumns += 1
                Case 142 To 143
                    feed_relay(increase(idx2)) = 1
                    m_intTableTotalColumns += 1
                Case 148 To 149
                    auger_relay(increase(idx3)) = 1
                    m_intTableTotalColumns += 1
            End Select
        Next

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 5 Then
            Call UpdateDataGridVer5(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer5(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        Dim j As Integer
        Dim m As Integer

        Try
            ' Day and time for all rows are written first. The grid is then filled one whole
            ' column at a time, so m advances only after a full column; record j + 1 fills grid
            ' row j.
            For j = 0 To m_intTableTotalRows - 1
                dg_table.AddData(water_feed(j + 1).Day, j, 0)
                dg_table.AddData(FromNumToTime(water_feed(j + 1).Time), j, 1)
            Next

            m = 2
            For i = 0 To 1
                If water_relay(i) = 1 Then
                    For j = 0 To m_intTableTotalRows - 1
                        dg_table.AddData(water_feed(j + 1).Water(i), j, m)
                    Next
                    m += 1
                End If
            Next
            For i = 0 To 1
                If feed_relay(i) = 1 Then
                    For j = 0 To m_intTableTotalRows - 1
                        dg_table.AddData(water_feed(j + 1).Feed(i), j, m)
                    Next
                    m += 1
                End If
            Next
            For i = 0 To 1
                If auger_relay(i) = 1 Then
                    For j = 0 To m_intTableTotalRows - 1
                        dg_table.AddData(water_feed(j + 1).Auger(i), j, m)
                    Next
                    m += 1
                End If
            Next

            ' ValueValidationVer5 restores cells from help_array, so UpdateHelpArray runs only
            ' after every cell is filled.
            Call UpdateHelpArray(dg_table)
        Catch ex As Exception
            ' Throw with no operand rethrows the same exception with its original stack trace, so
            ' the caller sees the error unchanged.
            Throw
        End Try

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 5 Then
            Call UpdateStructVer5(dg_table)
        End If

    End Sub

    Private Sub UpdateStructVer5(ByVal dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        Dim j As Integer
        Dim m As Integer

        Try
            ' Row i writes record i + 1, and columns are read in the order they were filled so
            ' each value returns to its own field.
            For i = 0 To m_intTableTotalRows - 1
                water_feed(i + 1).Day = dg_table(i, 0)
                water_feed(i + 1).Time = FromTimeToNum(dg_table(i, 1))

                m = 2
                For j = 0 To 1
                    If water_relay(j) = 1 Then
                        ' Only the exact text "False" clears a relay; any other cell value sets it
                        ' to 1.
                        If dg_table(i, m) = "False" Then
                            water_feed(i + 1).Water(j) = 0
                        Else
                            water_feed(i + 1).Water(j) = 1
                        End If
                        m += 1
                    End If
                Next
                For j = 0 To 1
                    If feed_relay(j) = 1 Then
                        If dg_table(i, m) = "False" Then
                            water_feed(i + 1).Feed(j) = 0
                        Else
                            water_feed(i + 1).Feed(j) = 1
                        End If
                        m += 1
                    End If
                Next
                For j = 0 To 1
                    If auger_relay(j) = 1 Then
                        If dg_table(i, m) = "False" Then
                            water_feed(i + 1).Auger(j) = 0
                        Else
                            water_feed(i + 1).Auger(j) = 1
                        End If
                        m += 1
                    End If
                Next
            Next
        Catch ex As Exception
            Throw
        End Try

    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 5 Then
            Call ValueValidationVer5(row_num, col_num, dg_table)
        End If

    End Sub

    ''' <summary>
    ''' Column 0 is the day (0 to 999) and column 1 the time (HH:MM); the relay columns are check
    ''' boxes. A rejected entry gives back the last accepted value.
    ''' </summary>
    Private Sub ValueValidationVer5(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim value As Object = dg_table(row_num, col_num)
        ' Every column after 1 is a relay check box, so only day and time are checked.
        If col_num > 1 Then Exit Sub
        ' An empty entry is undone by copying back the last accepted value from help_array.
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
        ' Input that fails CheckMinus or is not numeric is restored without a message. A day
        ' outside 0 to 999 shows the range message before it is restored, and an accepted value
        ' becomes the new fallback in help_array.
        If CheckMinus(value) = False Or IsNumeric(value) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        ElseIf CheckMinMaxValue(value, 0, 999) = False Then
            ShowMinMaxMsg(CStr(Language("PB_Message5")), 0, 999)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If
    End Sub

End Class
