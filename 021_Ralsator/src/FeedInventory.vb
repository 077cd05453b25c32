' Keeps up to 100 dated feed-inventory records, each holding one weight per silo. It converts them
' to and from the controller buffer and shows them in an editable grid, plus a two-row lower grid
' of live feeder weights. InitializeTable has to run before the other methods, because it finds
' the flock-date, active-silo and main-screen objects, allocates each record's silo array and
' builds the column labels that the other methods read. CopyData fills the records.
' ConvertDataFromStructureToDataTable shows them, ValueValidation checks each edit against
' help_array, and UpdateStruct writes the rows back. DoRefresh pulls live feeder weights from the
' main screen into the lower grid.
Option Explicit On

Imports DalnoMex
Imports SolnoLio

Public Class FeedInventory
    Inherits cPlatinumTable
    ''' <summary>
    ''' This instance field is set before m_objArrayFeedInv's initializer runs, so the array gets
    ''' indices 0 to 99. The loops in InitializeTable and CopyData cover all 100 entries, but only
    ''' entries 1 to 99 reach the grid.
    ''' </summary>
    Dim ARRAY_SIZE As Integer = 100

    Private Structure FeedInventory_Struct
        ''' <summary>
        ''' Zero marks an empty record. Any other value is read with FromIntToDate, and it is
        ''' written in DOS form when m_boolPlatinumVersion301AndUp is set.
        ''' </summary>
        Public D_Date As Short    ' date from
        Public Feed_Silo() As Single
        ''' <summary>
        ''' ReDim takes the upper bound, so NumOFSilos = 3 gives four elements, indices 0 to 3;
        ''' InitializeTable passes the silo count minus one.
        ''' </summary>
        Public Sub New(ByVal NumOFSilos As Integer)
            ReDim Feed_Silo(NumOFSilos)
        End Sub
    End Structure

    Private m_objArrayFeedInv(ARRAY_SIZE - 1) As FeedInventory_Struct
    Protected curr_date As Date = Date.Today
    Private _WeekOfFlock As WeekOfFlock
    Private m_objActiveFeedBin As ActiveSilo
    Private m_objMainScreen As Object
    Private m_enumActiveFeedBin As ActiveFeedBin
    ''' <summary>
    ''' Entry 0 is the Both or ALL label and entry n labels silo n, so grid column n+1 uses entry n.
    ''' </summary>
    Private m_strListActiveFeeder As New List(Of String)
    ''' <summary>
    ''' Sets command ID 97 and 99 grid rows, and creates the empty lower-grid DataTable that
    ''' InitializeTable later gives its columns and rows.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 97
        _ShowColumnsHeader = True
        m_intTableTotalRows = 99
        m_boolShowDownGrid = True
        m_objDtForDownGrid = New DataTable
        m_enumActiveFeedBin = CType(0, ActiveFeedBin)
        m_boolRefreshTable = True
    End Sub

    ''' <summary>
    ''' Built from the lower-grid DataTable as it stands on each read: its current column and row
    ''' counts, a single centered alignment entry, and the table itself as data.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties() As GridProperties
        Get
            DownGridProperties = Nothing
            DownGridProperties.TotalColumns = Me.m_objDtForDownGrid.Columns.Count
            DownGridProperties.TotalRows = Me.m_objDtForDownGrid.Rows.Count
            DownGridProperties.ColumnsAlignment = New List(Of DataGridViewContentAlignment)
            DownGridProperties.ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)
            DownGridProperties.Data = Me.m_objDtForDownGrid
        End Get
    End Property

    ''' <summary>
    ''' Related objects are matched by runtime type name, so a subclass with a different name is not
    ''' picked up, and a missing WeekOfFlock or ActiveSilo leaves its field Nothing.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Dim intTableIndex As Integer = -1
        Dim X As Integer
        For X = 0 To Me._RelatedObjects.Count - 1
            Select Case Me._RelatedObjects(X).GetType.Name
                Case "WeekOfFlock"
                    _WeekOfFlock = CType(Me._RelatedObjects(X), WeekOfFlock)
                Case "ActiveSilo"
                    m_objActiveFeedBin = CType(Me._RelatedObjects(X), ActiveSilo)
                Case "MainScreen"
                    m_objMainScreen = Me._RelatedObjects(X)
                    intTableIndex = X
            End Select
        Next X
        If intTableIndex >= 0 Then RemoveUnUsedRelatedTables(New String() {"MainScreen"})

        ' Each record's silo array must exist before CopyData walks Feed_Silo.Length; passing the
        ' count minus one yields exactly m_intNumberOfSilos weights.
        For X = 0 To ARRAY_SIZE - 1
            m_objArrayFeedInv(X) = New FeedInventory_Struct(Me.m_intNumberOfSilos - 1)

        Next X
        ' Version 67 and up labels silos with PP_SiloString, and older versions use
        ' PP_ActiveFeedBin. With two silos the list is Both, 1, 2; with more, entry 0 becomes ALL
        ' and entries 3 and 4 are appended.
        If MyBase.Table_Version >= 67 Then
            Me.m_strListActiveFeeder.AddRange({Language("PP_Both"), Language("PP_SiloString") & "1", Language("PP_SiloString") & "2"})
            If Me.m_intNumberOfSilos > 2 Then
                Me.m_strListActiveFeeder(0) = Language("PP_ALL")
                Me.m_strListActiveFeeder.AddRange({Language("PP_SiloString") & "3", Language("PP_SiloString") & "4"})
            End If

        Else
            Me.m_strListActiveFeeder.AddRange({Language("PP_Both"), Language("PP_ActiveFeedBin") & "1", Language("PP_ActiveFeedBin") & "2"})
            If Me.m_intNumberOfSilos > 2 Then
                Me.m_strListActiveFeeder(0) = Language("PP_ALL")
                Me.m_strListActiveFeeder.AddRange({Language("PP_ActiveFeedBin") & "3", Language("PP_ActiveFeedBin") & "4"})
            End If
        End If

        rows_to_display = 8
        ' One column for the row number, one for the date, and one per silo, so four silos give
        ' six columns.
        Me.m_intTableTotalColumns = m_intNumberOfSilos + 2
        Me.m_intRecordSize = Len(Me.m_objArrayFeedInv(1))
        ' The lower grid gets one label column plus one per silo, so four silos give 6 - 1 = 5
        ' columns. Its two rows hold feed weights (row 0) and Active marks (row 1).
        For X = 1 To Me.m_intTableTotalColumns - 1
            m_objDtForDownGrid.Columns.Add()
        Next X
        m_objDtForDownGrid.Rows.Add()
        m_objDtForDownGrid.Rows.Add()
    End Sub

    ''' <summary>
    ''' Only the date column (1) is registered: a selection change there asks the upper level for
    ''' cell validation, with no local handler.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim SelectionChange As New TableGridEventsHandlerDefinition
        SelectionChange.GridEvent = DataGridViewEvents.SelectionChanged
        SelectionChange.EventHandler = Nothing
        SelectionChange.PerformActionInUpperLevel = True
        SelectionChange.ActionToPerform = ActionToPerformInUpperLevel.CellValidationNeeded
        SelectionChange.ActionColumns = New List(Of Integer)({1})
        TableGridEventListObject.Add(SelectionChange)
    End Sub

    ''' <summary>
    ''' Converts all 100 records in order, date first and then each silo weight, sharing one
    ''' position variable that starts at 1. A conversion error is swallowed, leaving the remaining
    ''' records unconverted, and UpdateActiveFeedBin still resets the lower grid.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer

        Dim p_index As Integer = 1  'the shift of the field
        Try
            For i = 0 To ARRAY_SIZE - 1
                ElementConverterA(conv_buf, Me.m_objArrayFeedInv(i).D_Date, data_direction, p_index)
                For z As Integer = 0 To Me.m_objArrayFeedInv(i).Feed_Silo.Length - 1
                    ElementConverterA(conv_buf, m_objArrayFeedInv(i).Feed_Silo(z), data_direction, p_index)
                Next
            Next i

        Catch ex As Exception

        End Try
        UpdateActiveFeedBin()
    End Sub


    ''' <summary>
    ''' Sets headers from the labels, centers every shown column, shows weights with no decimals and
    ''' makes the number and date columns read-only. UpdateDownGrid(False) syncs the lower grid's
    ''' weights without pushing them. Returns False after showing the error if any step throws.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        Try
            'set header
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_NumberShortcut")
            dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Date")
            'set column presentation in col No. 2 (Date col)
            dg_display.ColumnSpecialPresentation(1) = CType(0, Column_Special_Presentation)
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
            ' Grid column i shows silo i-1 and takes label i-1, so column 2 is silo 1.
            For i = 2 To 1 + Me.m_intNumberOfSilos
                dg_display.TheDataGrid.Columns(i).HeaderText = m_strListActiveFeeder(i - 1)

                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnFormat(i) = "{0:0}"
            Next
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.TheDataGrid.Columns(1).ReadOnly = True

            Me.UpdateDownGrid(False)
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "FeedInventory::DisplayDataGridVer1")
            Return False
        End Try
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i, j As Integer
        Dim Date_Val As Date = Nothing, curr_val As Object
        Try
            ' curr_date is built first because ValueValidation uses it to date an undated row on
            ' its first accepted weight. A month of 0 or a day past the month's end throws here
            ' and is logged.
            Try
                ' yy counts years from 2000. An invalid flock date clears curr_date.
                curr_date = New Date(2000 + _WeekOfFlock.yy, _WeekOfFlock.MM, _WeekOfFlock.dd)
            Catch ex As Exception
                curr_date = Nothing
                Utilities.WriteErrorToFile("FeedInventory", "ConvertDataFromStructureToDataTable", CType(m_intControllerID, Byte), m_intTableCommandID, ex.ToString)
            End Try

            ' Row i shows record i+1, through both j - 1 and i + 2 - 1, so record 0 is never
            ' shown: row 0 is record 1 and row 98 is record 99.
            j = 2
            For i = 0 To m_intTableTotalRows - 1
                dg_table.AddData(i + 1, i, 0)

                ' A zero or unconvertible date shows as the placeholder "-   -", which
                ' UpdateStruct and ValueValidation test for. With the 301 flag the value is
                ' decoded again from DOS form, but only after FromIntToDate has accepted it.
                If Me.IsValidDateValue(Date_Val, i) Then
                    If m_boolPlatinumVersion301AndUp = True Then
                        Date_Val = FromIntToDate_DosFormat(Me.m_objArrayFeedInv(i + 2 - 1).D_Date)
                    End If
                    dg_table.Item(i, 1, -1) = String.Format(date_format, Date_Val)
                Else
                    dg_table.AddData("-   -", i, 1)
                End If
                For c As Integer = 2 To 1 + m_intNumberOfSilos
                    ' Silo c - 2 lands in column c after WeightToView.
                    curr_val = MyBase.WeightToView(m_objArrayFeedInv(j - 1).Feed_Silo(c - 2), False)
                    dg_table.Item(i, c, -1) = curr_val
                Next
                j += 1
            Next i
            ' help_array keeps these shown values so ValueValidation can restore a cell after a
            ' rejected edit.
            MyBase.UpdateHelpArray(dg_table)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "FeedInventory::UpdateDataGridVer1")
        End Try
    End Sub

    ''' <summary>
    ''' Returns False without converting when the record's date is zero, and also when FromIntToDate
    ''' throws; DateValue is written only on success.
    ''' </summary>
    Private Function IsValidDateValue(ByRef DateValue As Date, ByVal index As Integer) As Boolean
        If Me.m_objArrayFeedInv(index + 2 - 1).D_Date = 0 Then Return False
        Try
            DateValue = DalnoMex.Utilities.FromIntToDate(Me.m_objArrayFeedInv(index + 2 - 1).D_Date)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reaches the main screen through late binding. When ReadData reports success, its CopyData(1)
    ''' runs, each Feeder value is copied into m_snlArrayFeedInventory, and the lower grid is pushed
    ''' on the UI thread. A failed read, or a main screen that is Nothing, is only logged.
    ''' </summary>
    Public Overrides Sub DoRefresh(ByRef dg_table As datagridTable, Optional ByVal UiThread As System.ComponentModel.ISynchronizeInvoke = Nothing)
        Try
            If CBool(m_objMainScreen.ReadData(m_intControllerID, 0)) = True Then

                m_objMainScreen.CopyData(CType(1, DataDirection))
                For z As Integer = 0 To m_snlArrayFeedInventory.Length - 1
                    m_snlArrayFeedInventory(z) = m_objMainScreen.Feeder(z)
                Next
                OnUiThread(UiThread, Sub() UpdateDownGrid(True))
            Else
                Utilities.WriteErrorToFile("FeedInventory", "RefreshTable", CType(m_intControllerID, Byte), m_intTableCommandID, "Failed to read main screen")
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("FeedInventory", "RefreshTable", CType(m_intControllerID, Byte), m_intTableCommandID, ex.ToString)
        End Try
        ' Raised after every refresh, whether the read succeeded or not.
        MyBase._EventManager.Raise_Event(clsEventsManager.Events.ActiveFeedBinChanged)

    End Sub

    ''' <summary>
    ''' Reverses ConvertDataFromStructureToDataTable, so rows 0 to 98 go back to records 1 to 99. An
    ''' exception shows a message and stops the loop, and records written before it keep their new
    ''' values.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim dataValue As Object
        Dim Date_Val As Date = Nothing
        Try

            For i As Integer = 0 To 98
                ' The placeholder stores 0, the empty-date marker. Any other text is parsed and
                ' stored in unsigned form, or in DOS form when the 301 flag is set.
                If dg_display(i, 1) <> "-   -" Then
                    Date_Val = Convert.ToDateTime(dg_display.Item(i, 1))
                    Me.m_objArrayFeedInv(i + 2 - 1).D_Date = Utilities.Convert_Date_To_Unsign(Date_Val)
                    If m_boolPlatinumVersion301AndUp = True Then
                        Me.m_objArrayFeedInv(i + 2 - 1).D_Date = Utilities.Convert_Date_To_DOS(Date_Val)
                    End If
                Else
                    Me.m_objArrayFeedInv(i + 2 - 1).D_Date = 0
                End If
                For c As Integer = 2 To 1 + m_intNumberOfSilos
                    dataValue = dg_display.Item(i, c)
                    dataValue = CType(MyBase.WeightToTransmit(CSng(dataValue)), Object)
                    Me.m_objArrayFeedInv(i + 2 - 1).Feed_Silo(c - 2) = CSng(dataValue)
                Next
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "FeedInventory::UpdateStructVer1")
        End Try
    End Sub

    ''' <summary>
    ''' Every rejected entry restores the cell from help_array, while an accepted weight is written
    ''' to both the cell and help_array.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim Max As Object = 0
        Dim Min As Object = 0

        Dim DataValue As Object = dg_table.Item(row_num, col_num, -1)
        Try
            If dg_table.Item(row_num, col_num, -1).ToString = "" Then
                dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                Return
            End If

            ' This runs before the column-1 skip, so any decimal point is rejected in the date
            ' column too, and weights must be whole numbers.
            If InStr(1, DataValue, ".") Then
                dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                Return
            End If

            ' The date column is not checked here, and it returns before the lower-grid update.
            If col_num = 1 Then 'skip checking for this col 
                Exit Sub
            Else
                If CheckMinus(DataValue) = False Or IsNumeric(DataValue) = False Then
                    dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                    Exit Sub
                Else
                    ' Silo columns 2 to 5 allow -99999 to 999999, and any other column keeps Min
                    ' and Max at 0.
                    Select Case col_num
                        Case 2, 3, 4, 5
                            Max = 999999
                            Min = -99999
                    End Select


                    If CheckMinMaxValue(DataValue, Min, Max) = True Then
                        ' A weight is refused on an undated row while curr_date is unset.
                        ' Otherwise an undated row takes curr_date as its date once the weight is
                        ' accepted.
                        If dg_table.Item(row_num, 1, -1) = "-   -" AndAlso curr_date = Nothing Then
                            dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                            Exit Sub
                        End If
                        dg_table.Item(row_num, col_num, -1) = DataValue
                        help_array(row_num, col_num) = DataValue
                        If dg_table.Item(row_num, 1, -1) = "-   -" Then
                            dg_table.Item(row_num, 1, -1) = String.Format(date_format, curr_date)
                        End If
                    Else
                        ShowMinMaxMsg(Language("PB_Message5"), Min, Max)
                        dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                    End If
                End If 'Min max Value
            End If 'valid value
            ' Reached only after an accepted or out-of-range weight; the early exits above skip
            ' it.
            UpdateDownGrid(True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "FeedInventory::ValueValidationVer1")
        End Try

    End Sub

    ''' <summary>
    ''' Row 1 gets Active marks unless m_boolSiloSelected is set. An ActiveFeedBin of 0 marks every
    ''' silo column, and any other value n marks column n only, so 2 marks silo 2.
    ''' </summary>
    Private Sub UpdateActiveFeedBin()
        m_objDtForDownGrid.Rows(0).Item(0) = Language("PP_Update_Feed")
        m_objDtForDownGrid.Rows(1).Item(0) = ""
        For x As Integer = 1 To m_objDtForDownGrid.Columns.Count - 1
            Me.m_objDtForDownGrid.Rows(1).Item(x) = ""
        Next
        If Not Me.m_boolSiloSelected Then
            If m_objActiveFeedBin.ActiveFeedBin = CType(0, ActiveFeedBin) Then
                For x As Integer = 1 To m_objDtForDownGrid.Columns.Count - 1
                    Me.m_objDtForDownGrid.Rows(1).Item(x) = Language("PP_Active")
                Next
            Else
                Me.m_objDtForDownGrid.Rows(1).Item(CInt(m_objActiveFeedBin.ActiveFeedBin)) = Language("PP_Active")
            End If
        End If
        ' Zeroing row 0 makes the next UpdateDownGrid treat every nonzero live weight as changed
        ' and push it.
        For x As Integer = 1 To m_objDtForDownGrid.Columns.Count - 1
            Me.m_objDtForDownGrid.Rows(0).Item(x) = 0
        Next

    End Sub

    ''' <summary>
    ''' Copies each live weight m_snlArrayFeedInventory(x - 1) into lower-grid column x. It calls
    ''' m_objUpdateLowerGridMethod only when UpdateGrid is True and at least one weight differed, so
    ''' a change in row 1 alone does not trigger it. Only GP.Data is filled.
    ''' </summary>
    Public Overridable Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)
        Dim ValueChanged As Boolean = False
        Dim GP As GridProperties = Nothing
        For x As Integer = 1 To Me.m_objDtForDownGrid.Columns.Count - 1
            If Me.m_objDtForDownGrid.Rows(0).Item(x) <> m_snlArrayFeedInventory(x - 1) Then
                Me.m_objDtForDownGrid.Rows(0).Item(x) = m_snlArrayFeedInventory(x - 1)
                ValueChanged = True
            End If
        Next
        GP.Data = Me.m_objDtForDownGrid
        If UpdateGrid = True Then
            If ValueChanged Then
                Me.m_objUpdateLowerGridMethod(GP)
            End If
        End If
    End Sub

End Class
