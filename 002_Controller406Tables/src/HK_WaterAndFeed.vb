' Shows a water and feed summary in an 11-row, 3-column read-only grid: the status and quantity of
' four water and four feed relays, plus the feed cycle settings. The constructor sizes the record
' from the struct, and InitializeTable completes the status texts. CopyData fills m_structHK from
' conv_buf in a fixed byte order, and ConvertDataFromStructureToDataTable turns it into rows.
' PrepareGridForDisplay sets the headers and marks row 8, where the cycle labels start, as a
' header row.
Imports System.Windows.Forms
Imports Ralsator
Imports SolnoLio
Imports DalnoMex
Public Class HK_WaterAndFeed
    Inherits cPlatinumTable
    Protected Structure HK_WaterAndFeedStruct
        Public Cycle As Byte
        Public CycleSize As Byte
        Public CycleDay As Byte
        Public WaterRelay() As SByte
        Public FeedRelay() As SByte
        Public AugerRelay() As SByte
        Public WaterQty() As Integer
        Public FeedQty() As Integer

        ''' <summary>
        ''' Each argument is an upper bound, so New(3, 3, 3) gives four entries per array, matching
        ''' the four-pass loops in CopyData.
        ''' </summary>
        Public Sub New(TotalWaters As Integer, TotalFeeds As Integer, TotalAugers As Integer)
            ReDim WaterRelay(TotalWaters), FeedRelay(TotalFeeds), AugerRelay(TotalAugers), WaterQty(TotalWaters), FeedQty(TotalFeeds)
        End Sub
    End Structure
    Protected m_structHK As HK_WaterAndFeedStruct
    ''' <summary>
    ''' Index 0 is the placeholder for a relay stored as -1; InitializeTable adds the two On/Off
    ''' texts at 1 and 2, so the status text is picked by relay value plus 1.
    ''' </summary>
    Protected m_listStrStatusDisplay As New List(Of String)(New String() {"- - - "})
    ''' <summary>
    ''' CycleSize value that marks a weekly cycle.
    ''' </summary>
    Protected Const WEEK As Byte = 6
    Protected m_listEnumWaterRelays() As Relays = New Relays() {Relays.WATER1, Relays.WATER2, Relays.WATER3, Relays.WATER4}
    Protected m_listEnumFeedRelays() As Relays = New Relays() {Relays.FEED1, Relays.FEED2, Relays.FEED3, Relays.FEED4}
    Public Sub New()
        MyBase.New()

        m_intTableCommandID = 75
        m_structHK = New HK_WaterAndFeedStruct(3, 3, 3)
        ' The size is measured from a record whose arrays are already allocated.
        Me.struct_size = DalnoMex.Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size

    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_listStrStatusDisplay.Add(Language.Item("PP_On_Off0"))
        m_listStrStatusDisplay.Add(Language.Item("PP_On_Off1"))
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim i As Byte
        Dim data As Byte
        Dim start_index As Integer = 1

        ' This order is the record layout: three cycle bytes, four bytes each for the water, feed
        ' and auger relays, one padding byte, then four water and four feed quantities.
        ElementConverterA(conv_buf, m_structHK.Cycle,     data_direction, start_index)
        ElementConverterA(conv_buf, m_structHK.CycleSize, data_direction, start_index)
        ElementConverterA(conv_buf, m_structHK.CycleDay,  data_direction, start_index)

        For i = 0 To 3
            ElementConverterA(conv_buf, data, data_direction, start_index)
            ' A byte of &HFF is kept as -1, which later shows as the placeholder text.
            If data = &HFF Then
                m_structHK.WaterRelay(i) = -1
            Else
                m_structHK.WaterRelay(i) = data
            End If
        Next

        For i = 0 To 3
            ElementConverterA(conv_buf, data, data_direction, start_index)
            If data = &HFF Then
                m_structHK.FeedRelay(i) = -1
            Else
                m_structHK.FeedRelay(i) = data
            End If
        Next

        For i = 0 To 3
            ElementConverterA(conv_buf, data, data_direction, start_index)
            If data = &HFF Then
                m_structHK.AugerRelay(i) = -1
            Else
                m_structHK.AugerRelay(i) = data
            End If
        Next

        'dummy for even number of bytes:
        ElementConverterA(conv_buf, data, data_direction, start_index)

        For i = 0 To 3
            ElementConverterA(conv_buf, m_structHK.WaterQty(i), data_direction, start_index)
        Next
        For i = 0 To 3
            ElementConverterA(conv_buf, m_structHK.FeedQty(i), data_direction, start_index)
        Next

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language.Item("PP_Function")
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language.Item("PP_Status")
        dg_display.TheDataGrid.Columns.Item(2).HeaderText = Language.Item("Qty")
        ' Row 8 holds the feed cycle labels written by ConvertDataFromStructureToDataTable, so it
        ' is styled as a header row.
        dg_display.SetRowAsHeader(8)
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        m_intTableTotalRows = 11
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim dg_row As Integer
        Dim j As Integer
        For dg_row = 0 To m_listEnumWaterRelays.Length - 1
            dg_table.Item(dg_row, 0) = GetRelayLanguageString(m_listEnumWaterRelays(dg_row))
            ' Relay values -1, 0 and 1 pick list entries 0 to 2; any other value falls outside the
            ' three-entry list.
            dg_table.Item(dg_row, 1) = m_listStrStatusDisplay(m_structHK.WaterRelay(dg_row) + 1)
            ' Quantities are divided by 10 and shown with no decimals, so 123 shows as 12.
            dg_table.Item(dg_row, 2) = String.Format("{0:0}", m_structHK.WaterQty(dg_row) / 10)
        Next
        j = 0
        ' The end bound is taken once, at the start of the loop, from dg_row, which is 4 after the
        ' water loop; feed therefore fills rows 4 to 7 and leaves dg_row at 8.
        For dg_row = dg_row To dg_row + m_listEnumFeedRelays.Length - 1
            dg_table.Item(dg_row, 0) = GetRelayLanguageString(m_listEnumFeedRelays(j))
            dg_table.Item(dg_row, 1) = m_listStrStatusDisplay(m_structHK.FeedRelay(j) + 1)
            ' The feed quantity is divided by 10 and passed through WeightToViewNoFormat, then
            ' shown with the same no-decimal format.
            dg_table.Item(dg_row, 2) = String.Format("{0:0}", WeightToViewNoFormat(m_structHK.FeedQty(j) / 10))
            j += 1
        Next

        j = 0
        ' The cycle labels start at row 8, with increase moving dg_row on, and the values go on
        ' the last row reached.
        dg_table.Item(dg_row, 0) = Language.Item("PP_Feed")
        dg_table.Item(dg_row, 1) = Language.Item("PP_Cycle")
        dg_table.Item(increase(dg_row), 2) = Language.Item("PP_Status")
        dg_table.Item(dg_row, 0) = Language.Item("PP_Status")
        dg_table.Item(dg_row, 1) = Language.Item("PP_Feed") + " " + Language.Item("PP_Day")
        dg_table.Item(increase(dg_row), 2) = Language.Item("PP_Cycle")

        ' The Cycle byte picks a translated Yes/No text by its value.
        dg_table.Item(dg_row, 0) = Language.Item("PP_Yes_No" + m_structHK.Cycle.ToString)
        ' Only a weekly cycle shows CycleDay as a weekday name.
        If m_structHK.CycleSize = WEEK Then
            dg_table.Item(dg_row, 1) = Language.Item("PP_Time_Date_Day" + m_structHK.CycleDay.ToString())
            dg_table.Item(dg_row, 2) = Language.Item("Skip_A_Day_Options_Week")
        ElseIf m_structHK.CycleSize = 0 Then ' None
            dg_table.Item(dg_row, 1) = ""
            dg_table.Item(dg_row, 2) = Language.Item("PP_NONE")
        Else
            dg_table.Item(dg_row, 1) = m_structHK.CycleDay
            ' Other cycle sizes show the raw day and the size plus one, so a CycleSize of 2 shows
            ' 3.
            dg_table.Item(dg_row, 2) = m_structHK.CycleSize + 1
        End If
    End Sub
End Class
