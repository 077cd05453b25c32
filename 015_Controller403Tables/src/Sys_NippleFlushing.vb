' Holds a nipple-flushing table of seven day bytes and ten order bytes, moves it to and from the
' shared conversion buffer, and shows it in two grids. The upper grid has a label column plus ten
' order columns, and only columns whose code is found in _RelaysLayout get a slot number and a
' value. The lower grid is a one-row DataTable of the seven day values, built by UpdateDownGrid.
' ConvertDataFromStructureToDataTable fills both grids, ValueValidation checks upper-grid edits
' against 0 to 10, and the registered cell-end-edit handler picks up lower-grid edits.
' UpdateStruct then copies both grids back into the structure for CopyData.
Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio

''' <summary>
''' VBFixedArray takes upper bounds, so Day has 7 entries (0 to 6) and Order has 10 (0 to 9).
''' </summary>
Public Structure Sys_NippleFlushing_Struct
    <VBFixedArray(6)> Dim Day() As Byte
    <VBFixedArray(9)> Dim Order() As Byte
    Dim dummy As Byte

    ''' <summary>
    ''' Allocates both arrays with the same bounds as their attributes. The constructor calls this,
    ''' so CopyData, UpdateDownGrid and UpdateStructVer7 do not index a Nothing array.
    ''' </summary>
    Public Sub Initialize()
        ReDim Day(6)
        ReDim Order(9)
    End Sub
End Structure
Public Class Sys_NippleFlushing
    Inherits cPlatinumTable
    ''' <summary>
    ''' Shared by the byte conversion, the upper grid (Order) and the lower grid (Day).
    ''' </summary>
    Public m_structNippleFlush As Sys_NippleFlushing_Struct
    ''' <summary>
    ''' Reused for every push to the lower grid, and UpdateDownGrid replaces its cell definitions
    ''' each time.
    ''' </summary>
    Private m_objDownGridProperties As GridProperties = New GridProperties
    Private m_objMoreGridData As New List(Of GridProperties)
    ''' <summary>
    ''' Day column headers, filled by InitializeTable. UpdateDownGrid adds one lower-grid column per
    ''' entry.
    ''' </summary>
    Private m_listStrDownGridColumnsHeaders As New List(Of String)
    Public Overloads Overrides ReadOnly Property DownGridProperties() As GridProperties
        Get
            ' Counts are re-read on each access, so callers see the current shape of
            ' m_objDtForDownGrid, even after ValidateDownGrid has swapped in the grid's own table.
            m_objDownGridProperties.TotalColumns = m_objDtForDownGrid.Columns.Count
            m_objDownGridProperties.TotalRows = m_objDtForDownGrid.Rows.Count
            m_objDownGridProperties.Data = m_objDtForDownGrid
            m_objDownGridProperties.IsReadOnly = False
            Return m_objDownGridProperties
        End Get
    End Property
    ''' <summary>
    ''' C'tor
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 140
        _ShowColumnsHeader = False
        m_structNippleFlush.Initialize()
        m_strTableName = "Menu_Set_Nipple_Flush"
        m_boolShowDownGrid = True
        ' Created here so that the Rows.Count check in ConvertDataFromStructureToDataTable and the
        ' Reset in UpdateDownGrid have an object before any grid exists.
        m_objDtForDownGrid = New DataTable
    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' Base initialization runs first. The header list is appended to and not cleared, so each
        ' call adds seven more names, and UpdateDownGrid then builds one column per name.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Dim ind As Integer

        For ind = 0 To 6
            m_listStrDownGridColumnsHeaders.Add(Language("PP_Nipple_Day" & ind))
        Next
    End Sub
    ''' <summary>
    ''' Hooks ValidateDownGrid to the end of a cell edit in the lower grid, with no follow-up action
    ''' at the upper level.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As System.Collections.Generic.List(Of DalnoMex.TableGridEventsHandlerDefinition))
        Dim EventHandlerObject As New TableGridEventsHandlerDefinition
        EventHandlerObject.GridEvent = DataGridViewEvents.Down_CellEndEdit
        EventHandlerObject.EventHandler = AddressOf ValidateDownGrid
        EventHandlerObject.PerformActionInUpperLevel = False
        EventHandlerObject.ActionToPerform = ActionToPerformInUpperLevel.None
        TableGridEventListObject.Add(EventHandlerObject)
    End Sub
    ''' <summary>
    ''' Keeps the edited cell position. When the grid hands back data, it adopts that DataTable as
    ''' m_objDtForDownGrid, which is where UpdateStructVer7 later reads the Day values.
    ''' </summary>
    Private Sub ValidateDownGrid(DownGridData As GridProperties)
        m_objDownGridProperties.EditedCellColumn = DownGridData.EditedCellColumn
        m_objDownGridProperties.EditedCellRow = DownGridData.EditedCellRow
        If DownGridData.Data IsNot Nothing Then
            m_objDtForDownGrid = DownGridData.Data
        End If
    End Sub
    ''' <summary>
    ''' Convert the data from byte format to the table's structure
    ''' </summary>
    ''' <param name="data_direction">ConvertFrom or ConvertTo</param>
    ''' <remarks></remarks>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only version 7 has a byte layout, so other versions leave both the structure and the
        ' buffer untouched.
        If Table_Version = 7 Then
            CopyDataVer7(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer7(Data_direction As DataDirection)
        ' Offsets start at 1, and one ptr is passed to all 17 calls. The loop order therefore
        ' fixes the layout: Day(0) to Day(6), then Order(0) to Order(9).
        Dim ptr As Integer = 1
        For i As Integer = 0 To 6 '(Days)
            ElementConverterA(conv_buf, m_structNippleFlush.Day(i), Data_direction, ptr)
        Next
        For i As Integer = 0 To 9
            ElementConverterA(conv_buf, m_structNippleFlush.Order(i), Data_direction, ptr)
        Next
    End Sub
    ''' <summary>
    ''' Display the table's data on the grid
    ''' </summary>
    ''' <param name="dg_display">Holds the data that is currently been displayed</param>
    ''' <returns>True\False</returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Versions below 7 fall through and return the Boolean default, False.
        If Table_Version >= 7 Then
            Return DisplayDataGridVer7(dg_display)
        Else
        End If
    End Function

    ''' <summary>
    ''' Display the table's data
    ''' </summary>
    ''' <param name="dg_display">Holds the data that is currently been displayed</param>
    ''' <returns>True\False</returns>
    ''' <remarks></remarks>
    Private Function DisplayDataGridVer7(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer

        Try

            ' Row 0 holds the slot numbers written by UpdateDataGridVer7, so the whole row is
            ' locked. Values are shown as whole numbers.
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnFormat(i) = "{0:0}"
                dg_display.TheDataGrid.Rows(0).Cells(i).ReadOnly = True
            Next

            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            ' DataGridView indexers take (column, row), so this locks the row-1 label cell in
            ' column 0.
            dg_display.TheDataGrid(0, 1).ReadOnly = True

            For i = 0 To m_intTableTotalColumns - 1
                ' dg_display is indexed (row, column), the reverse of TheDataGrid. A row-1 cell
                ' still showing "---" had no matching code, so its column is locked, and
                ' UpdateStructVer7 skips it as non-numeric.
                If dg_display(1, i) = "---" Then
                    dg_display.TheDataGrid(i, 1).ReadOnly = True
                End If
            Next

            Return True

        Catch ex As Exception

            ' Any exception while styling, such as an index beyond the grid's rows or columns,
            ' yields False instead of propagating.
            Return False

        End Try
    End Function
    Private Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)
        ' Reset drops all columns and rows, so each call rebuilds the table from the structure.
        m_objDtForDownGrid.Reset()
        m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)
        m_objDtForDownGrid.Columns.Add(Language("PP_Nipple_Set2"))
        ' One column per header. Row(1) to Row(7) below need at least seven headers, or indexing
        ' the row throws outside the Try block.
        For ind As Integer = 0 To m_listStrDownGridColumnsHeaders.Count - 1
            m_objDtForDownGrid.Columns.Add(m_listStrDownGridColumnsHeaders(ind))
        Next
        Dim Row As DataRow = m_objDtForDownGrid.NewRow
        Row(0) = Language("PP_Nipple_Set3")
        SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 0, 0, GridCellType.Label, True)
        ' Column i shows Day(i - 1): column 1 is Day(0) and column 7 is Day(6). Each is an
        ' editable combo cell, while the label cell in column 0 stays read-only.
        For i As Integer = 1 To 7
            Row(i) = m_structNippleFlush.Day(i - 1)
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 0, i, GridCellType.CellCombo, False)
        Next
        m_objDtForDownGrid.Rows.Add(Row)
        m_objDtForDownGrid.TableName = Language("PP_Flushing_Order1")
        m_objDownGridProperties.ShowColumnsHeaders = True
        ' Only the hand-off to the grid is guarded. A failure is logged, and the table still holds
        ' the rebuilt data.
        Try
            m_objDownGridProperties.Data = m_objDtForDownGrid
            If UpdateGrid Then m_objUpdateLowerGridMethod.Invoke(m_objDownGridProperties)
        Catch ex As Exception
            WriteErrorToFile("System Parameters - Water And Feed", "UpdateDownGrid", m_intControllerID, 0, ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one cell definition to the given list. With the defaults it describes a read-only
    ''' label.
    ''' </summary>
    Private Sub SetDownGridCellsDefinition(ByRef Cells As List(Of GridCellDefinition), ByVal CellRow As Integer, ByVal cellColumn As Integer, Optional ByVal CellType As GridCellType = GridCellType.Label, Optional ByVal IsReadOnly As Boolean = True)
        Dim CellDef As New GridCellDefinition
        CellDef.CellColumn = cellColumn
        CellDef.CellRow = CellRow
        CellDef.CellType = CellType
        CellDef.IsReadOnly = IsReadOnly
        Cells.Add(CellDef)
    End Sub
    ''' <summary>
    ''' Set The Rows And Columns
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Overrides Sub SetRowsAndColsNum()
        If Table_Version = 7 Then
            ' Two rows (slot numbers and order values) by eleven columns: column 0 holds labels,
            ' and columns 1 to 10 hold Order(0) to Order(9).
            m_intTableTotalRows = 2
            m_intTableTotalColumns = 11
        End If
    End Sub

    ''' <summary>
    ''' Convert the data from Structure to Datatable
    ''' </summary>
    ''' <param name="dg_table">Holds the data to be displayed in a datatable format</param>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 7 Then
            UpdateDataGridVer7(dg_table)
        End If
        ' Runs for every version. The row count is taken before UpdateDownGrid resets the table.
        ' The first call after construction therefore only builds the table, and later calls also
        ' push it to the lower grid.
        UpdateDownGrid(m_objDtForDownGrid.Rows.Count > 0)
    End Sub

    ''' <summary>
    ''' Places the data in the table
    ''' </summary>
    ''' <param name="dg_table">Holds the data to be displayed in a datatable format</param>
    ''' <remarks></remarks>
    Public Overridable Sub UpdateDataGridVer7(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        ' Every cell starts as "---", the marker for a slot without a matching code.
        ' DisplayDataGridVer7 and UpdateStructVer7 both depend on it.
        For i = 0 To m_intTableTotalColumns - 1
            dg_table(0, i) = "---"
            dg_table(1, i) = "---"
        Next

        dg_table(0, 0) = Language("PP_Nipple_Set0")
        dg_table(1, 0) = Language("PP_Nipple_Set1")

        For i = 1 To 10
            ' FindItemInArray compares against SearchedValue, so SearchedValue must be set first.
            ' Columns 1 to 10 look up codes 161 to 170; for example, column 3 checks 163. A house
            ' that hands its tables no relay layout (the Platinum Pro, whose Set window this is
            ' too) has none of them.
            SearchedValue = 161 + (i - 1)
            ' With no layout, every slot is skipped and all ten columns stay "---".
            If _RelaysLayout IsNot Nothing AndAlso Array.Exists(_RelaysLayout, AddressOf FindItemInArray) Then
                ' Row 0 gets the slot number, and row 1 gets the stored order byte for that slot.
                dg_table(0, i) = i
                dg_table(1, i) = m_structNippleFlush.Order(i - 1)
            End If
        Next
        ' Called after every cell is written. ValueValidationVer7 restores rejected cells from
        ' help_array.
        UpdateHelpArray(dg_table)

    End Sub
    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 7 Then
            UpdateStructVer7(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStructVer7(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        ' Columns 1 to 10 of row 1 map to Order(0) to Order(9). "---" or any other non-numeric
        ' cell leaves the stored byte unchanged.
        For i = 1 To m_intTableTotalColumns - 1
            If IsNumeric(dg_display.TheDataGrid(i, 1).Value) Then
                m_structNippleFlush.Order(i - 1) = dg_display.TheDataGrid(i, 1).Value
            End If
        Next

        ' Day values come from the lower-grid DataTable, not from dg_table. Rows(0) must exist, so
        ' ConvertDataFromStructureToDataTable has to have run first. Convert.ToByte throws if a
        ' cell is empty, non-numeric or above 255.
        For i = 1 To 7
            m_structNippleFlush.Day(i - 1) = Convert.ToByte(m_objDtForDownGrid.Rows(0).Item(i))
        Next
    End Sub
    ''' <summary>
    ''' Validates the value inserted
    ''' </summary>
    ''' <param name="row_num">The selected cell's row</param>
    ''' <param name="col_num">The selected cell's column</param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 7 Then
            ' Without a backing DataTable there is nothing to check.
            If dg_table.GetDataTable IsNot Nothing Then
                ValueValidationVer7(row_num, col_num, dg_table)
            Else
                Exit Sub
            End If
        End If
    End Sub
    Private Sub ValueValidationVer7(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ' Every cell validated here shares the same range, 0 to 10.
        Dim minVal = 0
        Dim maxVal = 10
        Dim val = dg_table(row_num, col_num)

        ' Empty input gets no message. The cell is simply reset to its last accepted value.
        If val.ToString = "" Then
            dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
            Exit Sub
        End If

        ' Or evaluates both checks, and failing either one restores the cell without a message.
        If CheckMinus(val) = False Or IsNumeric(val) = False Then
            dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
            Exit Sub
        End If

        ' Typing 12 shows the message with 0 and 10 and puts back the previous value. Typing 4 is
        ' kept and stored in help_array as the new value to restore to.
        If Not CheckMinMaxValue(val, minVal, maxVal) Then
            ShowMinMaxMsg(Language("PB_Message5"), minVal, maxVal)
            dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
        Else
            CType(help_array, Object(,))(row_num, col_num) = val
        End If
    End Sub
End Class
