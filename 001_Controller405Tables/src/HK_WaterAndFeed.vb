' Exchanges the water, feed and auger relay states, the water and feed quantities and the feed
' cycle settings with the controller under table command 75, and shows them in an 11-row, 3-column
' read-only grid. The structure is built in the constructor with four slots per relay type, and
' CopyData walks conv_buf in a fixed order through the cycle bytes, relays, one skipped byte and
' quantities. ConvertDataFromStructureToDataTable fills rows 0-3 with water relays, rows 4-7 with
' feed relays, and from row 8 a header row plus cycle labels and values. Relay states map into
' m_listStrStatusDisplay, which InitializeTable completes.
Imports Ralsator.modConsts
Imports DalnoMex
Imports SolnoLio

Public Class HK_WaterAndFeed
    Inherits cPlatinumTable

    Protected Structure HK_WaterAndFeedStruct
        Dim Cycle As Byte
        Dim CycleSize As Byte
        Dim CycleDay As Byte

        Dim WaterRelay() As SByte
        Dim FeedRelay() As SByte
        Dim AugerRelay() As SByte

        Dim WaterQty() As Integer
        Dim FeedQty() As Integer

        Sub New(TotalWaters As Integer, TotalFeeds As Integer, TotalAugers As Integer)
            ReDim WaterRelay(TotalWaters)
            ReDim FeedRelay(TotalFeeds)
            ReDim AugerRelay(TotalAugers)

            ReDim WaterQty(TotalWaters)
            ReDim FeedQty(TotalFeeds)
        End Sub
    End Structure

    Protected m_structHK As HK_WaterAndFeedStruct

    ''' <summary>
    ''' Entry 0 is the placeholder for a relay state of -1; InitializeTable appends the two on/off
    ''' texts at 1 and 2, so a state is shown via state + 1.
    ''' </summary>
    Protected m_listStrStatusDisplay As New List(Of String) From {"- - - "}

    ''' <summary>
    ''' Cycle size code that ConvertDataFromStructureToDataTable displays as a weekly cycle with a
    ''' named day.
    ''' </summary>
    Protected Const WEEK As Byte = 6

    Sub New()
        MyBase.New()

        m_intTableCommandID = 75

        ' Each upper bound of 3 gives four slots, matching the fixed 0 To 3 loops in CopyData and
        ' the four relays per type in the grid.
        m_structHK = New HK_WaterAndFeedStruct(3, 3, 3)

        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_listStrStatusDisplay.Add(Language("PP_On_Off0"))
        m_listStrStatusDisplay.Add(Language("PP_On_Off1"))
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim index As Integer = 1

        Dim temp_byte As Byte

        ElementConverterA(conv_buf, m_structHK.Cycle, data_direction, index)
        ElementConverterA(conv_buf, m_structHK.CycleSize, data_direction, index)
        ElementConverterA(conv_buf, m_structHK.CycleDay, data_direction, index)

        ' A byte of &HFF becomes -1 (shown as the placeholder); any other byte goes through
        ' CSByte, which throws OverflowException for values 128 to 254.
        For j As Integer = 0 To 3
            ElementConverterA(conv_buf, temp_byte, data_direction, index)
            If (temp_byte = &HFF) Then
                m_structHK.WaterRelay(j) = -1
            Else
                m_structHK.WaterRelay(j) = CSByte(temp_byte)
            End If
        Next

        For j As Integer = 0 To 3
            ElementConverterA(conv_buf, temp_byte, data_direction, index)
            If (temp_byte = &HFF) Then
                m_structHK.FeedRelay(j) = -1
            Else
                m_structHK.FeedRelay(j) = CSByte(temp_byte)
            End If
        Next

        For j As Integer = 0 To 3
            ElementConverterA(conv_buf, temp_byte, data_direction, index)
            If (temp_byte = &HFF) Then
                m_structHK.AugerRelay(j) = -1
            Else
                m_structHK.AugerRelay(j) = CSByte(temp_byte)
            End If
        Next

        ' One byte is read into temp_byte and dropped, so that the quantities that follow are read
        ' from the right position.
        ElementConverterA(conv_buf, temp_byte, data_direction, index)

        For j As Integer = 0 To 3
            ElementConverterA(conv_buf, m_structHK.WaterQty(j), data_direction, index)
        Next

        For j As Integer = 0 To 3
            ElementConverterA(conv_buf, m_structHK.FeedQty(j), data_direction, index)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Function")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Status")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("Qty")

        ' Row 8 is where ConvertDataFromStructureToDataTable starts the cycle label block after
        ' the eight relay rows.
        dg_display.SetRowAsHeader(8, 0)

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        m_intTableTotalRows = 11        ' HK has 8 relays + 3 rows of HK related parameters
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim TempWaterRelays() As Relays = {Relays.WATER1, Relays.WATER2, Relays.WATER3, Relays.WATER4}
        Dim TempFeedRelays() As Relays = {Relays.FEED1, Relays.FEED2, Relays.FEED3, Relays.FEED4}

        Dim grid_index As Integer
        Dim index As Integer
        For grid_index = 0 To TempWaterRelays.Length - 1
            dg_table(grid_index, 0) = GetRelayLanguageString(TempWaterRelays(grid_index))
            ' A state of -1, 0 or 1 selects list entry 0, 1 or 2; any other state is outside the
            ' list.
            dg_table(grid_index, 1) = m_listStrStatusDisplay(m_structHK.WaterRelay(grid_index) + 1)
            ' Quantities are stored in tenths and rounded to whole units, e.g. 125 -> 12.5 ->
            ' "13".
            dg_table(grid_index, 2) = String.Format("{0:0}", m_structHK.WaterQty(grid_index) / 10)
        Next

        index = 0
        ' After the first loop VB leaves grid_index one past its end value, 4, so this loop covers
        ' rows 4 to 7 and index walks the feed arrays from 0.
        For grid_index = grid_index To (grid_index + TempFeedRelays.Length - 1)
            dg_table(grid_index, 0) = GetRelayLanguageString(TempFeedRelays(index))
            dg_table(grid_index, 1) = m_listStrStatusDisplay(m_structHK.FeedRelay(index) + 1)
            dg_table(grid_index, 2) = String.Format("{0:0}", WeightToViewNoFormat(CSng(m_structHK.FeedQty(index) / 10)))
            index = index + 1
        Next

        index = 0
        ' grid_index is 8 here, so the first cycle labels fill the row set as header in
        ' PrepareGridForDisplay.
        dg_table(grid_index, 0) = Language("PP_Feed")
        dg_table(grid_index, 1) = Language("PP_Cycle")
        dg_table(increase(grid_index), 2) = Language("PP_Status")

        dg_table(grid_index, 0) = Language("PP_Status")
        dg_table(grid_index, 1) = Language("PP_Feed") + " " + Language("PP_Day")
        dg_table(increase(grid_index), 2) = Language("PP_Cycle")

        ' The cycle byte is appended to the key, e.g. Cycle 1 -> "PP_Yes_No1".
        dg_table(grid_index, 0) = Language("PP_Yes_No" & m_structHK.Cycle)

        ' Size WEEK shows a day name and the weekly option, 0 shows no cycle, and any other size
        ' shows the raw day and size + 1, e.g. CycleSize 2 -> 3.
        If (m_structHK.CycleSize = WEEK) Then
            dg_table(grid_index, 1) = Language("PP_Time_Date_Day" & m_structHK.CycleDay)
            dg_table(grid_index, 2) = Language("Skip_A_Day_Options_Week")
        ElseIf (m_structHK.CycleSize = 0) Then
            dg_table(grid_index, 1) = ""
            dg_table(grid_index, 2) = Language("PP_NONE")
        Else
            dg_table(grid_index, 1) = m_structHK.CycleDay
            dg_table(grid_index, 2) = m_structHK.CycleSize + 1
        End If

    End Sub

End Class
