' Turns two binary status records from the controller into read-only grids. One shows water, feed
' and auger relays with their quantities and the feed cycle; the other shows temperature,
' humidity, weight and the minimum, maximum and current air levels. Each class sets its command ID
' and record size in its constructor. CopyData then walks the shared conversion buffer field by
' field from position 1 into a private structure, and ConvertDataFromStructureToDataTable formats
' that structure into the cells sized by SetRowsAndColsNum and styled by PrepareGridForDisplay.
' Values arrive as scaled integers and are divided down for display, and set marker values are
' shown as dashes.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class HK_WaterAndFeed : Inherits cPlatinumTable
    Private m_structHK As HK_WaterAndFeedStruct
    ''' <summary>
    ''' A CycleSize equal to this value is shown as a weekly cycle with a named day instead of a day
    ''' count.
    ''' </summary>
    Private Const WEEK As Byte = 6

    Private Structure HK_WaterAndFeedStruct
        Dim Cycle As Byte
        Dim CycleSize As Byte
        Dim CycleDay As Byte
        ''' <summary>
        ''' Relay states hold -1 for a received 0xFF, so adding 1 to a state gives its index in
        ''' m_listStrStatusDisplay.
        ''' </summary>
        Dim WaterRelay() As SByte
        Dim FeedRelay() As SByte
        Dim AugerRelay() As SByte
        Dim WaterQty As Int32()
        Dim FeedQty As Int32()

        ''' <summary>
        ''' ReDim takes the upper bound, not the length, so each array gets one element more than
        ''' the number passed in.
        ''' </summary>
        Public Sub New(ByVal TotalWaters As Integer, ByVal TotalFeeds As Integer, ByVal TotalAugers As Integer)
            ReDim WaterRelay(TotalWaters)
            ReDim FeedRelay(TotalFeeds)
            ReDim AugerRelay(TotalAugers)
            ReDim WaterQty(TotalWaters)
            ReDim FeedQty(TotalFeeds)
        End Sub
    End Structure

    ''' <summary>
    ''' Entry 0 is the dash shown for relay state -1. InitializeTable appends the two on/off strings
    ''' at indexes 1 and 2, so it must run before any relay is displayed, or the lookup fails for
    ''' states 0 and 1.
    ''' </summary>
    Private m_listStrStatusDisplay As List(Of String) = New List(Of String) From {"- - - "}

    Public Sub New()
        m_intTableCommandID = &H4B ' 075
        ' Upper bounds 3, 1 and 1 give four water relays and quantities and two each of feed and
        ' auger, matching the loop counts in CopyData and ConvertDataFromStructureToDataTable.
        m_structHK = New HK_WaterAndFeedStruct(3, 1, 1)
        struct_size = sizeof(m_structHK)
        m_intRecordSize = struct_size
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_listStrStatusDisplay.Add(Language("PP_On_Off0"))
        m_listStrStatusDisplay.Add(Language("PP_On_Off1"))
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer
        Dim recv_val As Byte
        Dim buf_index As Integer = 1
        ' Fields are read in record order through the shared buf_index position. Reordering these calls
        ' shifts every field after the change.
        ElementConverterA(conv_buf, m_structHK.Cycle, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.CycleSize, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.CycleDay, data_direction, buf_index)
        For i = 0 To 3
            ElementConverterA(conv_buf, recv_val, data_direction, buf_index)
            ' 0xFF becomes -1, which the display maps to the dash entry; any other byte is stored
            ' as received.
            m_structHK.WaterRelay(i) = If(recv_val = &HFF, -1, recv_val)
        Next
        For i = 0 To 1
            ElementConverterA(conv_buf, recv_val, data_direction, buf_index)
            m_structHK.FeedRelay(i) = If(recv_val = &HFF, -1, recv_val)
        Next
        For i = 0 To 1
            ElementConverterA(conv_buf, recv_val, data_direction, buf_index)
            m_structHK.AugerRelay(i) = If(recv_val = &HFF, -1, recv_val)
        Next
        ' One byte between the relay states and the quantities is read into recv_val and not
        ' stored, which keeps buf_index aligned with the quantity fields.
        ElementConverterA(conv_buf, recv_val, data_direction, buf_index)
        For i = 0 To 3
            ElementConverterA(conv_buf, m_structHK.WaterQty(i), data_direction, buf_index)
        Next
        For i = 0 To 1
            ElementConverterA(conv_buf, m_structHK.FeedQty(i), data_direction, buf_index)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Function")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Status")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("Qty")
        dg_display.SetRowAsHeader(vertical_rows:=8, horizonta_columns:=0)
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        ' Eight relay rows, plus three rows for the feed cycle labels and values.
        m_intTableTotalRows = 11
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim relWatersToTreat As Relays() = New Relays() {Relays.WATER1, Relays.WATER2, Relays.WATER3, Relays.WATER4}
        Dim relFeedsToTreat As Relays() = New Relays() {Relays.FEED1, Relays.FEED2}
        Dim relAugerToTreat As Relays() = New Relays() {Relays.AUGER1, Relays.AUGER2}
        Dim rowCount As Integer
        For rowCount = 0 To relWatersToTreat.Length - 1
            dg_table(rowCount, 0) = GetRelayLanguageString(relWatersToTreat(rowCount))
            dg_table(rowCount, 1) = m_listStrStatusDisplay(m_structHK.WaterRelay(rowCount) + 1)
            ' Quantities are kept in tenths: a stored 125 shows as 12.5.
            dg_table(rowCount, 2) = m_structHK.WaterQty(rowCount) / 10
        Next
        Dim feedCount As Integer = 0
        ' VB leaves the loop counter one past the end, so after the four water rows rowCount is 4
        ' and this loop fills rows 4 and 5. feedCount indexes the feed arrays separately from the
        ' grid row.
        For rowCount = rowCount To rowCount + relFeedsToTreat.Length - 1
            dg_table(rowCount, 0) = GetRelayLanguageString(relFeedsToTreat(feedCount))
            dg_table(rowCount, 1) = m_listStrStatusDisplay(m_structHK.FeedRelay(feedCount) + 1)
            dg_table(rowCount, 2) = m_structHK.FeedQty(feedCount) / 10
            feedCount += 1
        Next
        feedCount = 0
        ' feedCount is reset and reused as the auger index; these rows follow the feed rows and
        ' leave the quantity cell empty.
        For rowCount = rowCount To rowCount + relAugerToTreat.Length - 1
            dg_table(rowCount, 0) = GetRelayLanguageString(relAugerToTreat(feedCount))
            dg_table(rowCount, 1) = m_listStrStatusDisplay(m_structHK.AugerRelay(feedCount) + 1)
            dg_table(rowCount, 2) = ""
            feedCount += 1
        Next
        ' After the relay rows come two rows of cycle labels and then one row of cycle values;
        ' increase(rowCount) is used on the last cell of each label row.
        dg_table(rowCount, 0) = Language("PP_Feed")
        dg_table(rowCount, 1) = Language("PP_Cycle")
        dg_table(increase(rowCount), 2) = Language("PP_Status")
        dg_table(rowCount, 0) = Language("PP_Status")
        dg_table(rowCount, 1) = Language("PP_Feed") + " " + Language("PP_Day")
        dg_table(increase(rowCount), 2) = Language("PP_Cycle")
        ' The text key is built from the raw value, so a Cycle of 1 reads the key PP_Yes_No1.
        dg_table(rowCount, 0) = Language("PP_Yes_No" & m_structHK.Cycle)
        ' For a weekly cycle the day is shown by name: a CycleDay of 3 reads the key
        ' PP_Time_Date_Day3. The method then returns before the numeric cells below are written.
        If (m_structHK.CycleSize = WEEK) Then
            dg_table(rowCount, 1) = Language("PP_Time_Date_Day" & m_structHK.CycleDay)
            dg_table(rowCount, 2) = Language("Skip_A_Day_Options_Week")
            Return
        End If
        dg_table(rowCount, 1) = m_structHK.CycleDay
        ' CycleSize is shown plus one, so a stored 2 displays as 3.
        dg_table(rowCount, 2) = m_structHK.CycleSize + 1
    End Sub
End Class

Public Class HK_AirStatus : Inherits cPlatinumTable

#Region "Inner Types"
    Private Structure AirProperty
        Dim Level As UInt16
        Dim CycleOnTime As Integer
        Dim CycleOffTime As Integer
        Dim TotalAir As Integer
        Dim AirPerKg As Single
    End Structure

    ''' <summary>
    ''' Three AirProperty blocks follow the readings in the order minimum, maximum, current, which
    ''' is the same order CopyData reads them.
    ''' </summary>
    Private Structure HK_AirStatusStruct
        Dim AverageTemperature As Short
        Dim OutsideTemperature As Short
        Dim InsideHumidiy As Short
        Dim Weight As Integer
        Dim MinimumAir As AirProperty
        Dim MaxsimumAir As AirProperty
        Dim CurrentAir As AirProperty
        Dim FanDefineInCurrentLevel As Byte
    End Structure
#End Region

    Private m_structHK As HK_AirStatusStruct

    Public Sub New()
        m_intTableCommandID = &H9C ' 156
        m_structHK = New HK_AirStatusStruct()
        struct_size = sizeof(m_structHK)
        m_intRecordSize = struct_size
        ' Column headers are hidden; row 4 of the table writes its own Current, Min and Max
        ' headers instead.
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim buf_index As Integer = 1
        ElementConverterA(conv_buf, m_structHK.AverageTemperature, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.OutsideTemperature, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.InsideHumidiy, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.Weight, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.MinimumAir.Level, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.MinimumAir.CycleOnTime, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.MinimumAir.CycleOffTime, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.MinimumAir.TotalAir, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.MinimumAir.AirPerKg, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.MaxsimumAir.Level, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.MaxsimumAir.CycleOnTime, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.MaxsimumAir.CycleOffTime, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.MaxsimumAir.TotalAir, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.MaxsimumAir.AirPerKg, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.CurrentAir.Level, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.CurrentAir.CycleOnTime, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.CurrentAir.CycleOffTime, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.CurrentAir.TotalAir, data_direction, buf_index)
        ElementConverterA(conv_buf, m_structHK.CurrentAir.AirPerKg, data_direction, buf_index)

        ' Only table version 2 and later carry the fan flag after the current-air block. For older
        ' versions the field is not read, and the display decides by version instead.
        If m_enumTableVersion >= 2 Then
            ElementConverterA(conv_buf, m_structHK.FanDefineInCurrentLevel, data_direction, buf_index)
        End If
    End Sub

    ''' <summary>
    ''' Centres the three value columns, while column 0 keeps the row labels.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.SetRowAsHeader(vertical_rows:=4, horizonta_columns:=0)
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        m_intTableTotalRows = 10
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language("PP_Avg") & " " & Language("PP_Temperature")
        dg_table(1, 0) = Language("HK_TempAndRHOutTemperature")
        dg_table(2, 0) = Language("PP_Humidity")
        ' The unit label key is built from the configured weight unit number, as are the capacity
        ' keys below.
        dg_table(3, 0) = Language("PP_Weight") & " " & Language("PP_Weight_Unit" & Val(weight_unit))
        dg_table(4, 0) = ""
        dg_table(4, 1) = Language("PP_Current")
        dg_table(4, 2) = Language("PP_Min")
        dg_table(4, 3) = Language("PP_Max")
        dg_table(5, 0) = Language("PP_Level")
        dg_table(6, 0) = Language("PP_Cycle") & " " & Language("PP_ONN")
        dg_table(7, 0) = Language("PP_Cycle") & " " & Language("PP_OFF")
        dg_table(8, 0) = Language("PP_TotalAir") & "   " & Language("PP_Capacity_Unit" & Val(capacity_unit))
        dg_table(9, 0) = Language("PP_Air") & " / " & Language("PP_Weight") & "   " & Language("PP_Capacity_UnitHotKey" & Val(capacity_unit)) & "/ " & Language("PP_Weight_Unit" & Val(weight_unit))


        'temperature
        If ((m_structHK.AverageTemperature / 100) = 100) Then
            'tempertur number is to high cannot display
            dg_table(0, 1) = "---"
        Else
            ' Temperatures are in hundredths. A raw 10000 (100 after scaling) is shown as dashes,
            ' while a raw 2350 is passed on as 23.5.
            dg_table(0, 1) = TempToView(CSng((m_structHK.AverageTemperature / 100)), False)
        End If

        If ((m_structHK.OutsideTemperature / 100) = 100) Then
            'tempertur number is to high cannot display
            dg_table(1, 1) = "---"
        Else
            dg_table(1, 1) = TempToView(CSng((m_structHK.OutsideTemperature / 100)), False)
        End If


        ' A raw humidity of -100 (-1 after scaling) is shown as dashes. Otherwise a raw 6540
        ' becomes 65.4 and is shown rounded as 65%.
        If ((m_structHK.InsideHumidiy / 100) = -1) Then
            'Humidity out of scope
            dg_table(2, 1) = "---"
        Else
            dg_table(2, 1) = String.Format("{0:0}", (m_structHK.InsideHumidiy / 100)) + "%"
        End If

        ' Weight is stored in thousandths, so a raw 2500 is passed on as 2.5.
        dg_table(3, 1) = WeightToView(CSng((m_structHK.Weight / 1000)), False)

        'current
        dg_table(5, 1) = m_structHK.CurrentAir.Level
        ' On and off times for the current level show only when the fan flag is 1, or for versions
        ' below 2 that have no flag. The minimum and maximum columns always show theirs.
        If m_structHK.FanDefineInCurrentLevel = 1 Or m_enumTableVersion < 2 Then
            dg_table(6, 1) = m_structHK.CurrentAir.CycleOnTime
            dg_table(7, 1) = m_structHK.CurrentAir.CycleOffTime
        Else
            ' In case of fan ventilation defined status data out of scope
            dg_table(6, 1) = "---"
            dg_table(7, 1) = "---"
        End If

        dg_table(8, 1) = String.Format("{0:0}", CapacityToView(m_structHK.CurrentAir.TotalAir))
        ' The per-weight air value goes through AirWeightConvertor and is then formatted to two
        ' decimals, the same as in the minimum and maximum columns.
        dg_table(9, 1) = Format(AirWeightConvertor(m_structHK.CurrentAir.AirPerKg, DataDirection.ConvertData, "{0:0.00}"), "0.00")

        'min
        dg_table(5, 2) = m_structHK.MinimumAir.Level
        dg_table(6, 2) = m_structHK.MinimumAir.CycleOnTime
        dg_table(7, 2) = m_structHK.MinimumAir.CycleOffTime
        dg_table(8, 2) = Format(CapacityToView(m_structHK.MinimumAir.TotalAir), "0")
        dg_table(9, 2) = Format(AirWeightConvertor(m_structHK.MinimumAir.AirPerKg, DataDirection.ConvertData, "{0:0.00}"), "0.00")

        'max
        dg_table(5, 3) = m_structHK.MaxsimumAir.Level
        dg_table(6, 3) = m_structHK.MaxsimumAir.CycleOnTime
        dg_table(7, 3) = m_structHK.MaxsimumAir.CycleOffTime
        dg_table(8, 3) = Format(CapacityToView(m_structHK.MaxsimumAir.TotalAir), "0")
        dg_table(9, 3) = Format(AirWeightConvertor(m_structHK.MaxsimumAir.AirPerKg, DataDirection.ConvertData, "{0:0.00}"), "0.00")
    End Sub

End Class
