' Defines the water, feed and auger schedule record and a 51-record table built from it, which is
' copied to and from a byte buffer and shown as an editable grid. InitializeTable finds the relay
' layout. SetRowsAndColsNum scans that layout to flag which of two water, two feed and two auger
' relays are installed and to count the columns; it has to run before the display, fill and update
' methods read those flags. Those methods lay out the columns as day, time, water, feed, then
' auger, using only flagged slots. Grid row r maps to record r + 1, and each version-dispatching
' override acts only when Table_Version is 6.
Imports DalnoMex


''' <summary>
''' One schedule row holds a 16-bit day and a 16-bit time, then two on/off bytes each for the water,
''' feed and auger relays. The arrays use indices 0 and 1 and stay Nothing until Initialize runs.
''' </summary>
Friend Structure WateAndFeed_Struct
    Dim Day As Int16
    Dim Time As Int16
    <VBFixedArray(1)> Dim Water() As Byte
    <VBFixedArray(1)> Dim Feed() As Byte
    <VBFixedArray(1)> Dim Auger() As Byte


    ''' <summary>
    ''' Must run on each record before any array element is touched, because array fields in a
    ''' structure start as Nothing; the constructor does this for all 51 records.
    ''' </summary>
    Sub Initialize()
        ReDim Water(1) 'min index 0 max index 1
        ReDim Feed(1) 'min index 0 max index 1
        ReDim Auger(1) 'min index 0 max index 1
    End Sub
End Structure

''' <summary>
''' Water & Feed menu (2.9)
''' </summary>
Partial Public Class WaterAndFeed
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Records 0 to 50; the grid uses only records 1 to 50.
    ''' </summary>
    Const ARRAY_SIZE As Int16 = 51

    ''' <summary>
    ''' Water & feed data structure
    ''' </summary>
    Private water_feed(ARRAY_SIZE - 1) As WateAndFeed_Struct

    ''' <summary>
    ''' Set by InitializeTable; SetRowsAndColsNumVer6 reads relay positions 1 to 40 from it.
    ''' </summary>
    Dim m_objRelayLayout As RelayLayout
    ''' <summary>
    ''' Slot flags, set to 1 when the matching relay is installed; together with feed_relay and
    ''' auger_relay they decide which grid columns exist and in what order.
    ''' </summary>
    Dim water_relay(1) As Byte
    Dim feed_relay(1) As Byte
    Dim auger_relay(1) As Byte


    ''' <summary>
    ''' Class initialization
    ''' </summary>
    Public Sub New()
        Dim row As Integer

        'Command code
        m_intTableCommandID = 48

        'Clear the table
        For row = 0 To ARRAY_SIZE - 1
            ' Sizes the six byte arrays of every record so that CopyDataVer6 and the grid methods
            ' can index them.
            water_feed(row).Initialize()
        Next

        'Show Columns Header
        _ShowColumnsHeader = True

        'Table Name
        m_strTableName = "Menu_2_9P"

        'Enable send
        enable_send_to = True
        'Calculate structure size
        m_intRecordSize = Len(water_feed(0))

    End Sub

    ''' <summary>Initizial parameter setup</summary>
    ''' <param name="TablePreferncesSet">Specific table preferences</param>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        'Call the generic sub
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' An empty list gives an upper bound of -1, so the relay layout stays Nothing.
        Dim obj_relatedobject_count As Integer = _RelatedObjects.Count - 1

        For i As Integer = 0 To obj_relatedobject_count
            ' Only an object whose runtime type name is exactly RelayLayout is kept; if there are
            ' several, the last one wins.
            Select Case (_RelatedObjects(i).GetType.Name)
                Case "RelayLayout"
                    m_objRelayLayout = _RelatedObjects(i)
            End Select
        Next

    End Sub

    ''' <summary>Copy the data</summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)


        ' Only version 6 has a layout; other versions leave the buffer and the records as they
        ' are.
        If Table_Version = 6 Then
            CopyDataVer6(data_direction)
        Else
        End If
    End Sub


#Region "CopyData"


    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)

        ''Copy the data

        ''intialize counters
        Dim element_counter = 1
        Dim index As Integer


        ' The fixed bound 0 to 50 sends all 51 records through the buffer, regardless of the grid
        ' row count.
        For index = 0 To 50 'device set is always of maximum size
            ' Each record contributes eight elements in its field order: day, time, then both
            ' water, both feed and both auger bytes. Changing this call order changes the record
            ' layout in conv_buf.
            ElementConverter(conv_buf, water_feed(index).Day, data_direction, element_counter, Me.IsBigEndian)
            ElementConverter(conv_buf, water_feed(index).Time, data_direction, element_counter, Me.IsBigEndian)
            ElementConverter(conv_buf, water_feed(index).Water(0), data_direction, element_counter, Me.IsBigEndian)
            ElementConverter(conv_buf, water_feed(index).Water(1), data_direction, element_counter, Me.IsBigEndian)
            'Feed
            ElementConverter(conv_buf, water_feed(index).Feed(0), data_direction, element_counter, Me.IsBigEndian)
            ElementConverter(conv_buf, water_feed(index).Feed(1), data_direction, element_counter, Me.IsBigEndian)

            'auger
            ElementConverter(conv_buf, water_feed(index).Auger(0), data_direction, element_counter, Me.IsBigEndian)
            ElementConverter(conv_buf, water_feed(index).Auger(1), data_direction, element_counter, Me.IsBigEndian)

        Next
        index = 0
    End Sub
#End Region

    ''' <summary>Configure the datagrid columns & headers</summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' Other versions fall through, and the function returns False, the Boolean default.
        If Table_Version = 6 Then
            Return DisplayDataGridVer6(dg_display)
        Else
        End If

    End Function


#Region "DisplayDataGrid"


    Private Function DisplayDataGridVer6(ByRef dg_display As datagridDisplay) As Boolean
        Dim col_pointer As Integer
        Dim count_water As Integer
        Dim count_feed As Integer
        Dim count_auger As Integer
        Dim index As Integer
        'count up how many feed and water devices there are
        For index = 0 To 1
            If (water_relay(index) = 1) Then
                count_water += 1
            End If
        Next

        For index = 0 To 1
            If (feed_relay(index) = 1) Then
                count_feed += 1
            End If
        Next

        For index = 0 To 1
            If (auger_relay(index) = 1) Then
                count_auger += 1
            End If
        Next
        'Write column headers
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PPE_Water_Feed0")
        ' Columns 0 and 1 are always day and time; device columns start at index 2.
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PPE_Water_Feed1")


        'Set the columns alignment
        For index = 0 To 1
            dg_display.ColumnAlignment(index) = DataGridViewContentAlignment.MiddleCenter
        Next

        'set the format to first two columns
        dg_display.ColumnFormat(0) = "{0:0}"
        ' The time column gets a two-groups-of-two-digits pattern, while day stays a plain
        ' integer.
        dg_display.ColumnFormat(1) = "{0:00:00}"

        ' Headers go out in fixed group order (water, feed, auger) and only for flagged slots,
        ' with keys tied to the slot: water 2/3, feed 4/5, auger 6/7. For example, with
        ' water_relay = {0,1}, feed_relay = {1,0} and auger_relay = {1,1}, columns 2 to 5 get
        ' PPE_Water_Feed3, PPE_Water_Feed4, PPE_Water_Feed6 and PPE_Water_Feed7.
        col_pointer = 2

        'Write Water relays header
        For index = 0 To 1
            If (water_relay(index) = 1) Then
                dg_display.TheDataGrid.Columns(col_pointer).HeaderText = Language("PPE_Water_Feed" & (index + 2))
                dg_display.ColumnAlignment(col_pointer) = DataGridViewContentAlignment.MiddleCenter
                col_pointer += 1
            End If
        Next
        'write feed headers (if exists)
        For index = 0 To 1
            If (feed_relay(index) = 1) Then
                dg_display.TheDataGrid.Columns(col_pointer).HeaderText = Language("PPE_Water_Feed" & (index + 4))
                dg_display.ColumnAlignment(col_pointer) = DataGridViewContentAlignment.MiddleCenter
                col_pointer += 1
            End If
        Next
        'write auger headers (if exists)
        For index = 0 To 1
            If (auger_relay(index) = 1) Then
                dg_display.TheDataGrid.Columns(col_pointer).HeaderText = Language("PPE_Water_Feed" & (index + 6))
                dg_display.ColumnAlignment(col_pointer) = DataGridViewContentAlignment.MiddleCenter
                col_pointer += 1
            End If
        Next

        'Set the water relays column type as boolean
        col_pointer = 2
        For index = 0 To 1
            If (water_relay(index) = 1) Then
                'Set the column presentaion to Checkbox
                dg_display.ColumnPresentation(col_pointer) = New DataGridViewCheckBoxCell()
                col_pointer += 1
            End If
        Next
        'Set the feed relays column type as boolean
        For index = 0 To 1
            If (feed_relay(index) = 1) Then
                'Set the column presentaion to Checkbox
                dg_display.ColumnPresentation(col_pointer) = New DataGridViewCheckBoxCell()
                col_pointer += 1
            End If
        Next
        'Set the auger relays column type as boolean
        For index = 0 To 1
            If (auger_relay(index) = 1) Then
                'Set the column presentaion to Checkbox
                dg_display.ColumnPresentation(col_pointer) = New DataGridViewCheckBoxCell()
                col_pointer += 1
            End If
        Next

        Return True
    End Function
#End Region


    ''' <summary>Sets number of rows & columns for the datagrid based on the installed devices</summary>
    Public Overrides Sub SetRowsAndColsNum()
        ' Must run before the display, fill and update methods, which read the flags set here.
        If Table_Version = 6 Then
            SetRowsAndColsNumVer6()
        Else
        End If

    End Sub


#Region "SetRowsAndColsNum"
    Private Sub SetRowsAndColsNumVer6()
        ' Fifty rows for records 1 to 50, plus two fixed columns that come before any device
        ' column.
        m_intTableTotalRows = 50 'max 50 rows
        m_intTableTotalColumns = 2
        Dim index As Integer

        'Water Relay
        For index = 1 To 40
            ' Each of relay positions 1 to 40 that holds a water, feed or auger relay sets the
            ' flag for its slot and adds one column.
            Dim device As Relays = m_objRelayLayout.Relay(index)
            If (device = Relays.WATER1 OrElse device = Relays.WATER2) Then
                ' The slot is the offset from WATER1, and it lands inside water_relay(0 to 1) only
                ' while WATER2 is WATER1 + 1. The FEED and AUGER ranges below rely on the same
                ' adjacency.
                water_relay(m_objRelayLayout.Relay(index) - Relays.WATER1) = 1
                m_intTableTotalColumns += 1
            ElseIf (device >= Relays.FEED1 AndAlso device <= Relays.FEED2) Then
                feed_relay(m_objRelayLayout.Relay(index) - Relays.FEED1) = 1
                m_intTableTotalColumns += 1
            ElseIf (device >= Relays.AUGER1 AndAlso device <= Relays.AUGER2) Then
                auger_relay(m_objRelayLayout.Relay(index) - Relays.AUGER1) = 1
                m_intTableTotalColumns += 1

            End If


        Next


    End Sub
#End Region

    ''' <summary>Updates the datagrid from the received data</summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 6 Then      'Water_Feed.VER6
            UpdateDataGridVer6(dg_table)
        Else
        End If

    End Sub

#Region "UpdateDataGrid"
    Private Sub UpdateDataGridVer6(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim j As Integer
        Dim col_pointer As Integer
        Try

            ' The first pass fills day and time for every row, with grid row index taking record
            ' index + 1, so record 0 is never shown.
            For index = 0 To (m_intTableTotalRows) - 1 'copy m_intTableTotalRows records only

                dg_table.AddData(water_feed(index + 1).Day, index, 0)
                dg_table.AddData(FromNumToTime(water_feed(index + 1).Time), index, 1)
            Next

            ' Device columns are then filled one whole column at a time, in water, feed, auger
            ' order, matching DisplayDataGridVer6 and UpdateStructVer6; each flagged slot takes
            ' the next column index.
            col_pointer = 2
            'copy water
            For j = 0 To 1
                If (water_relay(j) = 1) Then
                    For i = 0 To (m_intTableTotalRows) - 1
                        ' Row i shows record i + 1, the same offset used in the day and time pass.
                        dg_table.AddData(water_feed(i + 1).Water(j), i, col_pointer)
                    Next
                    col_pointer += 1
                End If
            Next

            'copy feed
            For j = 0 To 1
                If (feed_relay(j) = 1) Then
                    For i = 0 To (m_intTableTotalRows) - 1 'copy m_intTableTotalRows records only
                        dg_table.AddData(water_feed(i + 1).Feed(j), i, col_pointer)
                    Next
                    col_pointer += 1
                End If
            Next

            'copy auger
            For j = 0 To 1
                If (auger_relay(j) = 1) Then
                    For i = 0 To (m_intTableTotalRows) - 1 'copy m_intTableTotalRows records only
                        dg_table.AddData(water_feed(i + 1).Auger(j), i, col_pointer)
                    Next
                    col_pointer += 1
                End If
            Next
            ' Runs once, after every cell has been written.
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            ' Rethrows the exception unchanged, so callers see the original exception and its
            ' stack.
            Throw
        End Try
    End Sub
#End Region

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 6 Then      'Water_Feed.VER6
            UpdateStructVer6(dg_table)
        Else
        End If
    End Sub

#Region "UpdateStruct"

    Private Sub UpdateStructVer6(ByVal dg_table As datagridTable)
        Dim index As Integer
        Dim j As Integer
        Dim col_pointer As Integer
        Try
            ' This reverses UpdateDataGridVer6 row by row: grid row index goes back into record
            ' index + 1, and record 0 is left alone.
            For index = 0 To (m_intTableTotalRows) - 1

                water_feed(index + 1).Day = dg_table(index, 0, -1)
                ' FromTimeToNum turns the time cell's text back into the stored number, pairing
                ' with FromNumToTime on fill.
                water_feed(index + 1).Time = FromTimeToNum((dg_table(index, 1, -1)))

                ' From column 2, cells are read in water, feed, auger order over flagged slots
                ' only, which is the same order they were written in.
                col_pointer = 2
                'copy relays

                'copy water
                For j = 0 To 1
                    If (water_relay(j) = 1) Then
                        ' Only the exact text "False" stores 0; any other cell text, empty
                        ' included, stores 1.
                        If (dg_table(index, col_pointer, -1) = "False") Then
                            water_feed(index + 1).Water(j) = 0
                        Else
                            water_feed(index + 1).Water(j) = 1
                        End If
                        col_pointer += 1
                    End If
                Next

                ' copy feed
                For j = 0 To 1
                    If (feed_relay(j) = 1) Then
                        If (dg_table(index, col_pointer, -1) = "False") Then
                            water_feed(index + 1).Feed(j) = 0
                        Else
                            water_feed(index + 1).Feed(j) = 1
                        End If
                        col_pointer += 1
                    End If
                Next

                ' copy auger
                For j = 0 To 1
                    If (auger_relay(j) = 1) Then
                        If (dg_table(index, col_pointer, -1) = "False") Then
                            water_feed(index + 1).Auger(j) = 0
                        Else
                            water_feed(index + 1).Auger(j) = 1
                        End If
                        col_pointer += 1
                    End If
                Next
            Next
        Catch ex As Exception
            Throw

        End Try
    End Sub
#End Region

    ''' <summary>Check if data changes by the customer are valid
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' Only version 6 is validated; other versions do nothing here.
        If Table_Version = 6 Then
            ValueValidationVer6(row_num, col_num, dg_table)
        Else
        End If
    End Sub

End Class
