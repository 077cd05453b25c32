' Keeps a table of dated feed-silo entries, moves it between a byte buffer and an editable grid,
' and maintains a two-row summary grid shown beneath it. CopyData fills the records from the
' buffer and rebuilds the summary's active-bin row from the scale layout and system feed settings.
' The grid is then filled and totalled against the main screen's inventory, edits are validated
' cell by cell, and UpdateStruct writes the grid back into the records. InitializeTable must run
' first, since loading, display and validation all read the related objects it stores.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex

''' <summary>
''' One record: a packed date (0 means no date) and a weight for each of the two silos.
''' </summary>
Public Structure FeedInventory_Struct
    Public D_Date As Short
    ''' <summary>
    ''' VBFixedArray(1) makes two elements, index 0 for silo 1 and 1 for silo 2, so the record
    ''' length used for buffer stepping includes both weights.
    ''' </summary>
    <VBFixedArray(1)> Public Feed_Silo() As Single
    Public Sub Initialize()
        ReDim Feed_Silo(1)
    End Sub
End Structure

Public Class FeedInventory
    Inherits cPlatinumTable

    Private ARRAY_SIZE = 100
    Public feed_inv(ARRAY_SIZE - 1) As FeedInventory_Struct
    Private t_date As String
    Private dd1 As Integer
    Private arr_tdate(13) As String
    Private arr_dd1(13) As Integer
    Private arr_week(13) As Integer
    ''' <summary>
    ''' Totals of grid columns 2 and 3 over all rows, index 0 for silo 1 and 1 for silo 2.
    ''' </summary>
    Private t_feed(1) As Integer
    ''' <summary>
    ''' Main-screen inventory for silo 1 minus the grid total; f2 does the same for silo 2.
    ''' </summary>
    Private f1 As Integer
    Private f2 As Integer
    ''' <summary>
    ''' Starts as today but is replaced by the flock date on each grid refresh; it stamps rows that
    ''' get a weight while undated.
    ''' </summary>
    Private curr_date As DateTime = DateTime.Today

    Private m_objWeekOfFlock As WeekOfFlock
    Private m_objSys_FeedInv As Sys_FeedInv
    Private m_objMainScreen As MainScreen
    Private m_objScaleLayout As ScaleLayout

    ''' <summary>
    ''' Set when any of the first four scale slots is a feed silo; it then stops the summary grid
    ''' from marking an active bin.
    ''' </summary>
    Private m_boolFeedBinSelect As Boolean
    Private m_enumActiveFeedBin As ActiveFeedBin

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 98
        _ShowColumnsHeader = True

        ' Each record's Initialize must run before any record is read or measured, or Feed_Silo
        ' would still be Nothing.
        For Control As Integer = 0 To ARRAY_SIZE - 1
            feed_inv(Control).Initialize()
        Next Control
        rows_to_display = 8

        ' Byte length of one record, taken after Initialize so both silo weights are counted.
        m_intRecordSize = Len(feed_inv(0))
        m_intTableTotalRows = 99
        m_intTableTotalColumns = 4

        m_boolShowDownGrid = True

        m_objDtForDownGrid = New DataTable
        ' Runs for columns 1 to 3, giving the summary grid three columns: a label column plus one
        ' per silo. The two rows are the inventory row and the active-bin row.
        For col = 1 To m_intTableTotalColumns - 1
            m_objDtForDownGrid.Columns.Add()
        Next
        m_objDtForDownGrid.Rows.Add()
        m_objDtForDownGrid.Rows.Add()

        m_boolFeedBinSelect = False
        m_enumActiveFeedBin = ActiveFeedBin.None

    End Sub

    ''' <summary>
    ''' Describes the summary grid: its current column and row counts, its data table and a single
    ''' centred alignment entry.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties() As GridProperties
        Get
            Dim l_objGridProperties As New GridProperties

            l_objGridProperties.TotalColumns = m_objDtForDownGrid.Columns.Count
            l_objGridProperties.TotalRows = m_objDtForDownGrid.Rows.Count
            l_objGridProperties.ColumnsAlignment = New List(Of DataGridViewContentAlignment)
            l_objGridProperties.ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)
            l_objGridProperties.Data = m_objDtForDownGrid
            Return l_objGridProperties
        End Get
    End Property

    ''' <summary>
    ''' Picks the related objects out by runtime type name. A type that is absent leaves its field
    ''' Nothing, and later calls that use it will fail. Objects of any other type are ignored.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For Index = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(Index).GetType().Name
                Case "MainScreen"
                    m_objMainScreen = _RelatedObjects(Index)
                Case "Sys_FeedInv"
                    m_objSys_FeedInv = _RelatedObjects(Index)
                Case "WeekOfFlock"
                    m_objWeekOfFlock = _RelatedObjects(Index)
                Case "ScaleLayout"
                    m_objScaleLayout = _RelatedObjects(Index)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Editing column 1 (the date) triggers no local handler. It asks the upper level to update the
    ''' user-activity lock.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))


        Dim l_objTableGridEventsHandlerDefinition As TableGridEventsHandlerDefinition

        l_objTableGridEventsHandlerDefinition = New TableGridEventsHandlerDefinition
        l_objTableGridEventsHandlerDefinition.GridEvent = DataGridViewEvents.CellValueChanged
        l_objTableGridEventsHandlerDefinition.EventHandler = Nothing
        l_objTableGridEventsHandlerDefinition.PerformActionInUpperLevel = True
        l_objTableGridEventsHandlerDefinition.ActionToPerform = ActionToPerformInUpperLevel.UpdateMonitorUserActivityLock
        l_objTableGridEventsHandlerDefinition.ActionColumns = New List(Of Integer)(New Integer() {1})
        TableGridEventListObject.Add(l_objTableGridEventsHandlerDefinition)
    End Sub

    ''' <summary>
    ''' Only table version 1 has a layout; any other version leaves the records untouched.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' i starts at 1 and is handed to every ElementConverter call in field order: date, silo 1,
    ''' silo 2. Record advances once per record length, so record 0 takes the first bytes of the
    ''' buffer.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DataDirection)
        Dim index As Integer, i As Integer, record As Integer
        i = 1
        record = 0
        For index = 1 To m_intTotalTableDataSize Step Len(feed_inv(1))
            Utilities.ElementConverter(conv_buf, feed_inv(record).D_Date, data_direction, i, IsBigEndian)

            Utilities.ElementConverter(conv_buf, feed_inv(record).Feed_Silo(0), data_direction, i, IsBigEndian)
            Utilities.ElementConverter(conv_buf, feed_inv(record).Feed_Silo(1), data_direction, i, IsBigEndian)
            record += 1
        Next
        ' The scale check must run before the active-bin row is rebuilt, because
        ' UpdateActiveFeedBin reads the flag it sets.
        UpdateFeedBinScaleSelected()
        UpdateActiveFeedBin()
    End Sub

    ''' <summary>
    ''' Any version other than 1 reaches End Function and returns the default False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If
    End Function

    ''' <summary>
    ''' Column 0 shows the row number and column 1 the date; both are read-only. Columns 2 and 3
    ''' hold the silo weights as whole numbers.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim col As Integer

        Try
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PPE_Feed_Inv0")
            dg_display.TheDataGrid.Columns(1).HeaderText = Language("PPE_Feed_Inv1")
            dg_display.TheDataGrid.Columns(2).HeaderText = Language("PPE_Feed_Inv2")
            dg_display.TheDataGrid.Columns(3).HeaderText = Language("PPE_Feed_Inv3")
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
            For col = 1 To 3
                dg_display.ColumnAlignment(col) = DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.ColumnFormat(2) = "{0:0}"
            dg_display.ColumnFormat(3) = "{0:0}"
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.TheDataGrid.Columns(1).ReadOnly = True

            ' False fills the summary's inventory cells without pushing them to the lower grid.
            UpdateDownGrid(False)

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "FeedInventory::DisplayDataGridVer1")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Restores the 99-row, 4-column shape used by version 1.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        If (Table_Version = 1) Then
            m_intTableTotalRows = 99
            m_intTableTotalColumns = 4
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Grid row n shows record n + 1, so record 0 is loaded from the buffer but never shown or
    ''' overwritten from the grid.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim index As Integer, i As Integer
        Dim DateValue As New DateTime()

        Try
            ' The flock date keeps a two-digit year, so 2000 is added to build a full DateTime.
            curr_date = New DateTime(m_objWeekOfFlock.Year + 2000, m_objWeekOfFlock.Month, m_objWeekOfFlock.Day)
            ' i starts at 2 so that i - 1 equals index + 1, the same record used for the date.
            i = 2

            For index = 0 To m_intTableTotalRows - 1
                dg_table.AddData(index + 1, index, 0)
                ' A zero date is shown as the marker "-   -", which UpdateStructVer1 turns back
                ' into 0.
                If (feed_inv(index + 2 - 1).D_Date = 0) Then
                    dg_table.AddData("-   -", index, 1)
                Else
                    DateValue = Utilities.FromIntToDate(feed_inv(index + 2 - 1).D_Date)

                    dg_table(index, 1) = String.Format(date_format, DateValue)
                End If
                dg_table.AddData(String.Format("{0:0}", WeightToViewNoFormat(CSng(feed_inv(i - 1).Feed_Silo(0)))), index, 2)
                dg_table.AddData(String.Format("{0:0}", WeightToViewNoFormat(CSng(feed_inv(i - 1).Feed_Silo(1)))), index, 3)
                i += 1
            Next

            ' Sums the formatted weights already in columns 2 and 3. For example, entries of 300,
            ' 500 and 400 in column 2 give t_feed(0) = 1200.
            For col = 2 To m_intTableTotalColumns - 1
                t_feed(col - 2) = 0
                For row = 0 To m_intTableTotalRows - 1
                    t_feed(col - 2) += CInt(dg_table.GetDataTable.Rows(row).Item(col))
                Next
            Next
            ' With a main-screen inventory of 5000 for silo 1 and t_feed(0) = 1200, f1 becomes
            ' 3800.
            f1 = WeightToView(m_objMainScreen.FeevInventory(1)) - t_feed(0)
            f2 = WeightToView(m_objMainScreen.FeevInventory(2)) - t_feed(1)

            ' UpdateHelpArray is given the freshly filled table; ValueValidationVer1 later
            ' restores rejected cells from help_array.
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "FeedInventory::UpdateDataGridVer1")
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Writes grid rows 0 to 98 back into records 1 to 99. A date that fails to parse raises an
    ''' exception, which ends the loop and leaves the later records as they were.
    ''' </summary>
    Private Sub UpdateStructVer1(dg_table As datagridTable, dg_display As datagridDisplay)
        Dim i As Integer
        Dim DateValue As New DateTime()

        Try
            For i = 0 To 98
                ' The marker text means no date was entered; anything else is parsed as a date.
                If (dg_display(i, 1) <> "-   -") Then
                    DateValue = Convert.ToDateTime(dg_display(i, 1))
                    feed_inv(i + 2 - 1).D_Date = Utilities.Convert_Date_To_Unsign(DateValue)
                Else
                    feed_inv(i + 2 - 1).D_Date = 0
                End If
                ' Display values go through WeightToTransmit before being stored, the reverse
                ' direction of the conversion used when the grid is filled.
                feed_inv(i + 2 - 1).Feed_Silo(0) = WeightToTransmit(CSng(dg_display(i, 2)))
                feed_inv(i + 2 - 1).Feed_Silo(1) = WeightToTransmit(CSng(dg_display(i, 3)))
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "FeedInventory::UpdateStructVer1")
        End Try
    End Sub

    Public Overrides Sub ValueValidation(col_num As Integer, row_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
            ' Called with the default True, so the lower grid is refreshed only when an inventory
            ' value differs.
            UpdateDownGrid()
        Else

        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order. Empty text or text containing a dot reverts to the last
    ''' accepted value. Column 1 is then accepted as typed. Columns 2 and 3 must pass the sign and
    ''' numeric checks and fall within -99999 to 999999.
    ''' </summary>
    Private Sub ValueValidationVer1(col_num As Integer, row_num As Integer, ByRef dg_table As datagridTable)
        Dim max_value As Object = 0
        Dim min_value As Object = 0
        Dim user_value As Object = dg_table(row_num, col_num)

        Try
            If (dg_table(row_num, col_num).ToString = "") Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            If InStr(1, user_value, ".") Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

            If col_num = 1 Then
                Exit Sub
            Else

                If Not CheckMinus(user_value) Or Not IsNumeric(user_value) Then
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If

                ' Only columns 2 and 3 get a range; any other column keeps 0 to 0.
                Select Case col_num
                    Case 2, 3
                        max_value = 999999
                        min_value = -99999
                End Select

                If CheckMinMaxValue(user_value, min_value, max_value) Then
                    dg_table(row_num, col_num) = user_value
                    help_array(row_num, col_num) = user_value
                    ' An accepted weight on an undated row gets curr_date. Typing 1500 into such a
                    ' row keeps 1500 and fills the date with the flock date.
                    If (dg_table(row_num, 1) = "-   -") Then
                        dg_table(row_num, 1) = String.Format(date_format, curr_date)
                    End If
                Else
                    ' For example, 1000000 is out of range: the message shows the limits and the
                    ' cell reverts to help_array.
                    ShowMinMaxMsg(Language("PPE_Message3"), min_value, max_value)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "FeedInventory::ValueValidationVer1")
        End Try
    End Sub

    ''' <summary>
    ''' Scans scale slots 0 to 3 and stops at the first one that is Feed_Silo1 or Feed_Silo2.
    ''' </summary>
    Private Sub UpdateFeedBinScaleSelected()
        Dim l_intScaleLoopIndex As Integer

        For l_intScaleLoopIndex = 0 To 3
            If m_objScaleLayout(l_intScaleLoopIndex) = ScaleTypes.Feed_Silo1 Or m_objScaleLayout(l_intScaleLoopIndex) = ScaleTypes.Feed_Silo2 Then
                m_boolFeedBinSelect = True
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Row 1 is cleared first. When no feed-silo scale is in the layout, None marks both silo
    ''' columns "Active", Feed_Silo1 marks column 1 and Feed_Silo2 marks column 2.
    ''' </summary>
    Private Sub UpdateActiveFeedBin()

        m_objDtForDownGrid.Rows(0)(0) = Language("PPE_Feed_Inv4")
        m_objDtForDownGrid.Rows(1)(0) = ""
        m_objDtForDownGrid.Rows(1)(1) = ""
        m_objDtForDownGrid.Rows(1)(2) = ""
        If Not m_boolFeedBinSelect Then
            If m_objSys_FeedInv.ActiveFeedBin = ActiveFeedBin.None Then
                m_objDtForDownGrid.Rows(1)(1) = Language("PPE_Active")
                m_objDtForDownGrid.Rows(1)(2) = Language("PPE_Active")
            End If
            If m_objSys_FeedInv.ActiveFeedBin = ActiveFeedBin.Feed_Silo1 Then
                m_objDtForDownGrid.Rows(1)(1) = Language("PPE_Active")
            End If

            If m_objSys_FeedInv.ActiveFeedBin = ActiveFeedBin.Feed_Silo2 Then
                m_objDtForDownGrid.Rows(1)(2) = Language("PPE_Active")
            End If
        End If
        ' Zeroing the inventory cells makes the next UpdateDownGrid see a change whenever the
        ' stored inventory is non-zero.
        m_objDtForDownGrid.Rows(0)(1) = 0
        m_objDtForDownGrid.Rows(0)(2) = 0
    End Sub

    ''' <summary>
    ''' Copies the two inventory values into row 0 only where they differ. For example, a cell of 0
    ''' against a stored 250 becomes 250 and marks the grid for update. The lower grid is pushed
    ''' only when something changed and UpdateGrid is True.
    ''' </summary>
    Private Sub UpdateDownGrid(Optional UpdateGrid As Boolean = True)
        Dim l_boolUpdateGrid As Boolean = False
        Dim l_objGridProperties As GridProperties = New GridProperties

        If m_objDtForDownGrid.Rows(0).Item(1) <> m_snlArrayFeedInventory(0) Then
            m_objDtForDownGrid.Rows(0).Item(1) = m_snlArrayFeedInventory(0)
            l_boolUpdateGrid = True
        End If
        If m_objDtForDownGrid.Rows(0).Item(2) <> m_snlArrayFeedInventory(1) Then
            m_objDtForDownGrid.Rows(0).Item(2) = m_snlArrayFeedInventory(1)
            l_boolUpdateGrid = True
        End If

        l_objGridProperties.Data = m_objDtForDownGrid

        If UpdateGrid Then
            If l_boolUpdateGrid Then m_objUpdateLowerGridMethod.Invoke(l_objGridProperties)
        End If

    End Sub

End Class
