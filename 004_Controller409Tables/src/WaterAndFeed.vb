' Moves a fixed table of 51 water and feed schedule records between a controller byte buffer and
' an editable grid. CopyData copies every record, plus one padding byte each, between the struct
' array and conv_buf in a fixed field order. SetRowsAndColsNum picks the column set from the feed
' scale and from which water, feed and auger relays appear in _RelaysLayout. It also fills three
' parallel lists that give each relay column its header, its bit mask and its group.
' PrepareGridForDisplay, ConvertDataFromStructureToDataTable and UpdateStruct walk those lists in
' step with the grid columns, so SetRowsAndColsNum has to run before them. Grid row j always
' corresponds to array entry j + 1.
Imports System.Windows.Forms
Imports DalnoMex

Public Class WaterAndFeed : Inherits SolnoLio.cPlatinumTable

#Region "Protected Declarations..."

    ''' <summary>
    ''' Group a relay column belongs to; it picks which of the Water, Feed or Auger bytes the
    ''' column's mask is applied to.
    ''' </summary>
    Protected Enum COLUMN_RELAY_TYPE
        WATER = 0
        FEED = 1
        AUGER = 2
    End Enum
    ''' <summary>
    ''' Entry count of the record array; the grid shows ARRAY_SIZE - 1 rows, starting from entry 1.
    ''' </summary>
    Protected Const ARRAY_SIZE As Short = 51
    Protected m_structWaterFeed(ARRAY_SIZE - 1) As WateAndFeed_Struct
    ''' <summary>
    ''' Filled by SetRowsAndColsNum; entry k of this list and of the two lists below all describe
    ''' the k-th relay column, which sits at grid column k + 2 in full resolution or k + 3
    ''' otherwise.
    ''' </summary>
    Protected m_strListRelaysColumnsHeaders As New List(Of String)
    Protected m_intListRelayColumnsValuesMask As New List(Of Integer)
    Protected m_intListColumnRelayType As New List(Of COLUMN_RELAY_TYPE)
    ''' <summary>
    ''' Bit for the n-th relay of a group, n counted from 0; each relay gets its own bit, so several
    ''' relays of one group share one byte, e.g. relays at offsets 0 and 2 give 1 + 4 = 5.
    ''' </summary>
    Protected RELAYS_PRESENT_MASK() As Integer = New Integer() {1, 2, 4, 8}

#End Region

#Region "Public Declarations..."
    Public Sub New()
        m_intTableCommandID = 39
        _ShowColumnsHeader = True
        enable_send_to = True
        ' One record is the struct's length plus the spare byte that CopyData handles after each
        ' record.
        m_intRecordSize = Len(m_structWaterFeed(0)) + 1

    End Sub
    ''' <summary>
    ''' One schedule entry: Time and End_Time go through Utilities.FromNumToTime and FromTimeToNum
    ''' for the grid, and the three bytes are relay bit sets built from RELAYS_PRESENT_MASK.
    ''' </summary>
    Public Structure WateAndFeed_Struct
        Dim Day As Short
        Dim Time As Short
        Dim End_Time As Short
        Dim On_Time As Short
        Dim Off_Time As Short
        Dim Water As Byte
        Dim Feed As Byte
        Dim Auger As Byte
    End Structure
#End Region

#Region "Overrided Functions..."
    ''' <summary>
    ''' The same call sequence serves both directions, so the order of the calls below is the record
    ''' layout in conv_buf; i starts at 1 and is shared by every call for all 51 records.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer = 1
        Dim j As Integer
        Dim spare As Byte
        For j = 0 To ARRAY_SIZE - 1
            Utilities.ElementConverterA(conv_buf, m_structWaterFeed(j).Day, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structWaterFeed(j).Time, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structWaterFeed(j).End_Time, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structWaterFeed(j).On_Time, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structWaterFeed(j).Off_Time, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structWaterFeed(j).Water, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structWaterFeed(j).Feed, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structWaterFeed(j).Auger, data_direction, i)
            ' Padding byte after each record; on a read its value lands in the local spare and is
            ' dropped.
            Utilities.ElementConverterA(conv_buf, spare, data_direction, i)
        Next

    End Sub
    ''' <summary>
    ''' Sets headers, formats and checkbox cells using the column count and header list from
    ''' SetRowsAndColsNum, so it must run after that method.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer, j As Integer
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language.Item("PP_Day"))
        Select Case m_enumFeedScale
            Case DalnoMex.FeedScale.FULL_RESOLUTION
                dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("PP_Time"))

                For i = 0 To 1
                    dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                Next

                dg_display.ColumnFormat(0) = "{0:0}"
                dg_display.ColumnFormat(1) = "{0:00:00}"

                ' Relay columns run from 2 to the last column, and header list index j - 2 gives
                ' the matching relay.
                For j = 2 To m_intTableTotalColumns - 1
                    dg_display.TheDataGrid.Columns(j).HeaderText = m_strListRelaysColumnsHeaders.Item(j - 2)
                    dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
                    dg_display.ColumnPresentation(j) = New DataGridViewCheckBoxCell

                Next

            Case Else
                dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("PP_FromTime"))
                dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language.Item("PP_ToTime"))

                For i = 0 To 2
                    dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                Next

                dg_display.ColumnFormat(0) = "{0:0}"
                dg_display.ColumnFormat(1) = "{0:00:00}"
                dg_display.ColumnFormat(2) = "{0:00:00}"

                ' Relay columns stop two before the end to leave room for the on and off seconds
                ' columns.
                For j = 3 To m_intTableTotalColumns - 3
                    dg_display.TheDataGrid.Columns(j).HeaderText = m_strListRelaysColumnsHeaders.Item(j - 3)
                    dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
                    dg_display.ColumnPresentation(j) = New DataGridViewCheckBoxCell

                Next
                ' After the loop j is m_intTableTotalColumns - 2: with 2 water and 1 feed relays
                ' the total is 8, relay columns are 3 to 5, and on/off land in 6 and 7; with no
                ' relays the loop is skipped and j stays 3, still the total minus 2.
                dg_display.TheDataGrid.Columns(j).HeaderText = CStr(Language.Item("PP_OnSec"))
                dg_display.TheDataGrid.Columns(j + 1).HeaderText = CStr(Language.Item("PP_OffSec"))
                dg_display.ColumnFormat(j) = "{0:0}"
                dg_display.ColumnFormat(j + 1) = "{0:0}"
                dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnAlignment(j + 1) = DataGridViewContentAlignment.MiddleCenter
        End Select

        Return True
    End Function
    ''' <summary>
    ''' Counts columns by probing _RelaysLayout for each relay through SearchedValue and
    ''' FindItemInArray. For each relay found it appends header, mask bit and group to the three
    ''' lists in grid column order.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        Dim i As Relays

        ' Entry 0 of the array has no grid row, so 50 rows are shown.
        m_intTableTotalRows = ARRAY_SIZE - 1

        Select Case m_enumFeedScale
            Case DalnoMex.FeedScale.FULL_RESOLUTION
                m_intTableTotalColumns = 2
                For i = Relays.WATER1 To Relays.WATER4
                    SearchedValue = CObj(i)
                    If (Array.Exists(_RelaysLayout, AddressOf FindItemInArray)) Then
                        m_intTableTotalColumns += 1
                        m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(i))
                        ' The relay's offset from the first relay of its group picks its bit;
                        ' offset 2 gives 4.
                        m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - Relays.WATER1))
                        m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.WATER)
                    End If
                Next

                For i = Relays.FEED1 To Relays.FEED4
                    SearchedValue = CObj(i)
                    If (Array.Exists(_RelaysLayout, AddressOf FindItemInArray)) Then
                        m_intTableTotalColumns += 1
                        m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(i))
                        m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - Relays.FEED1))
                        m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.FEED)
                    End If
                Next


                For i = Relays.AUGER1 To Relays.AUGER4
                    SearchedValue = CObj(i)
                    If (Array.Exists(_RelaysLayout, AddressOf FindItemInArray)) Then
                        m_intTableTotalColumns += 1
                        m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(i))
                        m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - Relays.AUGER1))
                        m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.AUGER)
                    End If
                Next

            ' Outside full resolution the grid has Day, From and To columns, water and feed relays
            ' only, and two trailing columns for on and off seconds; auger relays get no column.
            Case Else
                m_intTableTotalColumns = 3


                For i = Relays.WATER1 To Relays.WATER4
                    SearchedValue = CObj(i)
                    If (Array.Exists(_RelaysLayout, AddressOf FindItemInArray)) Then
                        m_intTableTotalColumns += 1
                        m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(i))
                        m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - Relays.WATER1))
                        m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.WATER)
                    End If
                Next

                For i = Relays.FEED1 To Relays.FEED4
                    SearchedValue = CObj(i)
                    If (Array.Exists(_RelaysLayout, AddressOf FindItemInArray)) Then
                        m_intTableTotalColumns += 1
                        m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(i))
                        m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - Relays.FEED1))
                        m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.FEED)
                    End If
                Next
                m_intTableTotalColumns += 2

        End Select

    End Sub
    ''' <summary>
    ''' Each relay cell gets the group byte ANDed with the column's mask, so it is nonzero exactly
    ''' when that relay's bit is set. For example, Water = 5 with mask 4 gives 4, and with mask 2
    ''' gives 0.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim j As Integer
        Dim i As Integer
        Dim k As Integer

        Try
            Select Case m_enumFeedScale
                Case DalnoMex.FeedScale.FULL_RESOLUTION
                    For j = 0 To m_intTableTotalRows - 1
                        i = 0
                        dg_table.AddData(m_structWaterFeed(j + 1).Day, j, 0)
                        dg_table.AddData(Utilities.FromNumToTime(m_structWaterFeed(j + 1).Time), j, 1)

                        ' k walks the relay lists in step with grid column i, starting at the
                        ' first relay column.
                        k = 0
                        For i = 2 To m_intTableTotalColumns - 1
                            Select Case m_intListColumnRelayType.Item(k)
                                Case COLUMN_RELAY_TYPE.WATER
                                    dg_table.AddData((m_structWaterFeed(j + 1).Water And m_intListRelayColumnsValuesMask(k)), j, i)
                                Case COLUMN_RELAY_TYPE.FEED
                                    dg_table.AddData((m_structWaterFeed(j + 1).Feed And m_intListRelayColumnsValuesMask(k)), j, i)
                                Case COLUMN_RELAY_TYPE.AUGER
                                    dg_table.AddData((m_structWaterFeed(j + 1).Auger And m_intListRelayColumnsValuesMask(k)), j, i)
                            End Select

                            k += 1
                        Next

                    Next
                Case Else

                    For j = 0 To m_intTableTotalRows - 1
                        i = 0
                        dg_table.AddData(m_structWaterFeed(j + 1).Day, j, 0)
                        dg_table.AddData(Utilities.FromNumToTime(m_structWaterFeed(j + 1).Time), j, 1)
                        dg_table.AddData(Utilities.FromNumToTime(m_structWaterFeed(j + 1).End_Time), j, 2)

                        k = 0
                        For i = 3 To m_intTableTotalColumns - 3
                            Select Case m_intListColumnRelayType.Item(k)
                                Case COLUMN_RELAY_TYPE.WATER
                                    dg_table.AddData((m_structWaterFeed(j + 1).Water And m_intListRelayColumnsValuesMask(k)), j, i)
                                Case COLUMN_RELAY_TYPE.FEED
                                    dg_table.AddData((m_structWaterFeed(j + 1).Feed And m_intListRelayColumnsValuesMask(k)), j, i)
                            End Select
                            k += 1
                        Next

                        ' i leaves the loop at m_intTableTotalColumns - 2, the first column after
                        ' the relays, so on and off seconds fill the last two columns.
                        dg_table.AddData((m_structWaterFeed(j + 1).On_Time), j, i)
                        dg_table.AddData(m_structWaterFeed(j + 1).Off_Time, j, i + 1)

                    Next
            End Select
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Reverse of ConvertDataFromStructureToDataTable: reads day and times back from the grid and
    ''' rebuilds each relay byte from the checkbox cells.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim relays_value As Integer

        Try
            Select Case m_enumFeedScale
                Case DalnoMex.FeedScale.FULL_RESOLUTION
                    For j = 0 To m_intTableTotalRows - 1
                        m_structWaterFeed(j + 1).Day = dg_table.Item(j, 0)
                        m_structWaterFeed(j + 1).Time = Utilities.FromTimeToNum(CStr(dg_table.Item(j, 1)))
                        k = 0
                        ' Bytes are cleared first because the loop below only adds bits. A cell
                        ' counts as set unless it equals the string False, and each mask in a
                        ' group is a distinct bit, so adding equals OR-ing; first and third water
                        ' relays checked give 1 + 4 = 5.
                        m_structWaterFeed(j + 1).Water = 0
                        m_structWaterFeed(j + 1).Feed = 0
                        m_structWaterFeed(j + 1).Auger = 0

                        For i = 2 To m_intTableTotalColumns - 1
                            relays_value = m_intListRelayColumnsValuesMask(k)
                            If dg_table.Item(j, i) = CStr("False") Then
                                relays_value = 0
                            End If

                            Select Case m_intListColumnRelayType.Item(k)
                                Case COLUMN_RELAY_TYPE.WATER
                                    m_structWaterFeed(j + 1).Water += relays_value

                                Case COLUMN_RELAY_TYPE.FEED
                                    m_structWaterFeed(j + 1).Feed += relays_value

                                Case COLUMN_RELAY_TYPE.AUGER
                                    m_structWaterFeed(j + 1).Auger += relays_value
                            End Select
                            k += 1
                        Next
                    Next
                Case Else

                    For j = 0 To m_intTableTotalRows - 1
                        m_structWaterFeed(j + 1).Day = dg_table.Item(j, 0)
                        m_structWaterFeed(j + 1).Time = Utilities.FromTimeToNum(CStr(dg_table.Item(j, 1)))
                        m_structWaterFeed(j + 1).End_Time = Utilities.FromTimeToNum(CStr(dg_table.Item(j, 2)))
                        k = 0
                        ' Auger is cleared and never set in this branch, since this layout has no
                        ' auger columns, so it is stored as 0.
                        m_structWaterFeed(j + 1).Water = 0
                        m_structWaterFeed(j + 1).Feed = 0
                        m_structWaterFeed(j + 1).Auger = 0

                        For i = 3 To m_intTableTotalColumns - 3
                            relays_value = m_intListRelayColumnsValuesMask(k)
                            If dg_table.Item(j, i) = CStr("False") Then
                                relays_value = 0
                            End If
                            Select Case m_intListColumnRelayType.Item(k)
                                Case COLUMN_RELAY_TYPE.WATER
                                    m_structWaterFeed(j + 1).Water += relays_value

                                Case COLUMN_RELAY_TYPE.FEED
                                    m_structWaterFeed(j + 1).Feed += relays_value
                            End Select
                            k += 1
                        Next
                        ' i is m_intTableTotalColumns - 2 after the loop, the same columns where
                        ' ConvertDataFromStructureToDataTable wrote On_Time and Off_Time.
                        m_structWaterFeed(j + 1).On_Time = CShort(dg_table.Item(j, i))
                        m_structWaterFeed(j + 1).Off_Time = CShort(dg_table.Item(j, i + 1))

                    Next
            End Select
        Catch ex As Exception
            Throw
        End Try

    End Sub
#End Region

End Class
