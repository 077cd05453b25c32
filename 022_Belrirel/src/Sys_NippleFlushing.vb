' Shows the nipple-flushing settings as two grids: an upper 2×11 grid that gives each relay column
' a flush order, and a lower one-row grid with a combo value for each of seven days.
' ConvertDataFromStructureToDataTable fills both grids from the NippleFlush object found in
' InitializeTable. UpdateStruct writes them back into that object. ValidateDownGrid keeps the
' lower grid's edited DataTable so that UpdateStructVer1 reads the user's values. ValueValidation
' keeps each upper cell within 0 to 10, and help_array holds the last accepted values so that a
' rejected entry can be put back.
Imports SolnoLio
Imports DalnoMex

Public Class Sys_NippleFlushing
    Inherits cPlatinumTable
    ''' <summary>
    ''' Found by InitializeTable; every read, copy and transmit goes through it, so InitializeTable
    ''' must run first.
    ''' </summary>
    Private m_objNippleFlush As NippleFlush
    Private relays_size As Integer = 9
    Private m_objDownGridProperties As New GridProperties
    Private m_objMoreGridData As New List(Of GridProperties)
    Private m_listStrDownGridColumnsHeaders As New List(Of String)
    
    Sub New()
        MyBase.New()

        ' Command number this table uses with the base class.
        m_intTableCommandID = 58
        _ShowColumnsHeader = False
        m_boolShowDownGrid = True
        m_objDtForDownGrid = New DataTable

    End Sub
    ''' <summary>
    ''' Counts are recomputed from the current lower-grid table on each read, so they follow the
    ''' latest Reset in UpdateDownGrid and the latest table swapped in by ValidateDownGrid.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties As GridProperties
        Get
            m_objDownGridProperties.TotalColumns = m_objDtForDownGrid.Columns.Count
            m_objDownGridProperties.TotalRows = m_objDtForDownGrid.Rows.Count
            m_objDownGridProperties.Data = m_objDtForDownGrid
            m_objDownGridProperties.IsReadOnly = False
            Return (m_objDownGridProperties)
        End Get
    End Property

    ''' <summary>
    ''' After the base setup, the related object whose runtime type name is exactly "NippleFlush" is
    ''' kept. If there are several, the last one wins. The seven day headers are also cached for
    ''' UpdateDownGrid.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        Dim i As Integer
        Dim type As String
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
 
        For i = 0 To _RelatedObjects.Count - 1
            type = _RelatedObjects(i).GetType().Name
            Select Case type
                Case "NippleFlush"
                    m_objNippleFlush = CType(_RelatedObjects(i), NippleFlush)
            End Select
        Next

        ' Keys PPE_Nipple_Day0 to PPE_Nipple_Day6 give headers for lower-grid columns 1 to 7.
        For i = 0 To 6
            m_listStrDownGridColumnsHeaders.Add(Language("PPE_Nipple_Day" & i))
        Next
    End Sub

    ''' <summary>
    ''' Only CellEndEdit is registered, and it is handled here rather than passed to the upper
    ''' level.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim EventHandling As New TableGridEventsHandlerDefinition
        EventHandling.GridEvent = DataGridViewEvents.CellEndEdit
        EventHandling.EventHandler = AddressOf ValidateDownGrid
        EventHandling.PerformActionInUpperLevel = False
        EventHandling.ActionToPerform = ActionToPerformInUpperLevel.NONE
        TableGridEventListObject.Add(EventHandling)
    End Sub

    ''' <summary>
    ''' The grid's DataTable replaces the cached one only when it is not Nothing, so
    ''' UpdateStructVer1 reads the edited day values from it.
    ''' </summary>
    Private Sub ValidateDownGrid(ByVal DownGridData As GridProperties)
        m_objDownGridProperties.EditedCellColumn = DownGridData.EditedCellColumn
        m_objDownGridProperties.EditedCellRow = DownGridData.EditedCellRow
        If DownGridData.Data IsNot Nothing Then
            m_objDtForDownGrid = DownGridData.Data
        End If
    End Sub

    Public Overrides Function TransmitData(Primery As Byte, offset As UInt16) As Boolean
        Return m_objNippleFlush.TransmitData(Primery, offset)
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case MyBase.Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select
    End Sub

    ''' <summary>
    ''' The object first reads from this controller at offset 0 and then copies in the requested
    ''' direction; the read result is not acted on.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DataDirection)
        Dim Success As Boolean
        Success = m_objNippleFlush.ReadData(m_intControllerID, 0)
        m_objNippleFlush.CopyData(CType(data_direction, DataDirection))
    End Sub

    
    ''' <summary>
    ''' Versions other than 1 leave the function without a Return, so it yields the default False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else

        End Select
    End Function

    ''' <summary>
    ''' In row 0 every column is locked, along with the label cell in row 1, so only row-1 relay
    ''' cells can be edited. Any exception makes the function return False.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        Try
            'set columns alignment  
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnFormat(i) = "{0:0}"
                dg_display.TheDataGrid.Rows(0).Cells(i).ReadOnly = True
            Next
            ' Column 0 holds the row labels, so it is left-aligned while the relay columns stay
            ' centered.
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.TheDataGrid.Item(0, 1).ReadOnly = True

            'cells that show "---" are not used and stay read only
            For i = 0 To m_intTableTotalColumns - 1
                If (dg_display.Item(1, i) = "---") Then
                    dg_display.TheDataGrid.Item(i, 1).ReadOnly = True
                End If
            Next

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the lower grid from scratch: a label column, then the seven day columns, and one
    ''' row. The result has 8 columns; column 0 is a read-only string and columns 1 to 7 are
    ''' editable combo cells.
    ''' </summary>
    Private Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)
        ' Reset drops columns and rows as well as data, so the column adds below do not stack up
        ' on repeated calls.
        m_objDtForDownGrid.Reset()
        m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)

        m_objDtForDownGrid.Columns.Add(Language("PPE_Set_Nipple2"))
        For i = 0 To m_listStrDownGridColumnsHeaders.Count - 1
            m_objDtForDownGrid.Columns.Add(m_listStrDownGridColumnsHeaders(i))
        Next

        Dim row1 As DataRow = m_objDtForDownGrid.NewRow()


        row1(0) = Language("PPE_Set_Nipple3")
        SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 0, 0, , True) ' Mark row as read only
        ' Day_N is zero-based, so column 1 shows Day_N(0) and column 7 shows Day_N(6).
        For i = 1 To 7
            row1(i) = m_objNippleFlush.nipple_flush.Day_N(i - 1)
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 0, i, GridCellType.COMBO_CELL, False)
        Next i

        m_objDtForDownGrid.Rows.Add(row1)

        m_objDtForDownGrid.TableName = Language("PP_Flushing_Order1")
        m_objDownGridProperties.ShowColumnsHeaders = True
        Try
            m_objDownGridProperties.Data = m_objDtForDownGrid
            ' Changes reach the visible lower grid only when asked. The caller passes whether rows
            ' already existed, so the first build only fills the table.
            If UpdateGrid Then
                m_objUpdateLowerGridMethod(m_objDownGridProperties)
            End If
        Catch ex As Exception
            ' Failures are logged and the data table is kept.
            WriteErrorToFile("System Parameters - Water And Feed", "UpdateDownGrid", m_intControllerID, 0, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each call appends one cell definition; UpdateDownGrid clears the list before the calls, so
    ''' definitions do not pile up.
    ''' </summary>
    Private Sub SetDownGridCellsDefinition(ByRef Cells As List(Of GridCellDefinition), CellRow As Int32, cellColumn As Integer,
                                               Optional CellType As GridCellType = GridCellType.STRING_CELL,
                                               Optional IsReadOnly As Boolean = True)

        Dim aCell As New GridCellDefinition
        With aCell
            .CellColumn = cellColumn
            .CellRow = CellRow
            .CellType = CellType
            .IsReadOnly = IsReadOnly
        End With

        Cells.Add(aCell)

    End Sub

    ''' <summary>
    ''' Version 1 has 2 rows and 11 columns: one label column and ten relay columns.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        Select Case MyBase.Table_Version
            Case 1  ' version 1
                m_intTableTotalRows = 2
                m_intTableTotalColumns = 11

            Case Else
        End Select


    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case MyBase.Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
        End Select
        ' Rows.Count is checked before UpdateDownGrid resets the table. On the first call the
        ' table is empty, so nothing is pushed to the lower grid; later calls push.
        UpdateDownGrid(m_objDtForDownGrid.Rows.Count > 0)

    End Sub

    ''' <summary>
    ''' Every cell starts as "---", and relay columns are filled only for relays found in
    ''' _RelaysLayout. The remaining "---" cells are what DisplayDataGridVer1 locks and
    ''' UpdateStructVer1 skips.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim relay_cnt As Int32
        Dim row_cnt As Int32

        For relay_cnt = 0 To (m_intTableTotalColumns - 1)
            dg_table(0, relay_cnt) = "---"
            dg_table(1, relay_cnt) = "---"
        Next

        dg_table(0, 0) = Language("PPE_Set_Nipple0")
        dg_table(1, 0) = Language("PPE_Set_Nipple1")

        relay_cnt = 1
        ' Codes 136 to 145 map onto columns 1 to 10. relay_cnt advances even when a code is
        ' absent, so the column always equals the code minus 135. For example, code 138 sits in
        ' column 3 and shows Order(2).
        For row_cnt = 136 To 145 ' relays are 10
            ' SearchedValue passes the current code to the FindItemInArray predicate.
            SearchedValue = row_cnt
            If Array.Exists(_RelaysLayout, AddressOf FindItemInArray) Then
                dg_table(0, relay_cnt) = relay_cnt
                dg_table(1, relay_cnt) = m_objNippleFlush.nipple_flush.Order(relay_cnt - 1)
            End If
            relay_cnt += 1
        Next

        ' This snapshot is what ValueValidationVer1 restores when an entry is rejected.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case MyBase.Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case Else

        End Select
    End Sub

    Private Sub UpdateStructVer1(dg_table As datagridTable, dg_display As datagridDisplay)

        Dim relay_cnt As Int32

        'update order 
        For relay_cnt = 1 To (m_intTableTotalColumns - 1)
            ' Non-numeric cells, such as "---" for absent relays, are skipped, so those Order
            ' entries keep their earlier values.
            If (IsNumeric(dg_display.TheDataGrid.Item(relay_cnt, 1).Value)) Then
                m_objNippleFlush.nipple_flush.Order(relay_cnt - 1) = dg_display.TheDataGrid.Item(relay_cnt, 1).Value
            End If
        Next relay_cnt

        ' Day_N is taken from row 0 of the lower-grid table, columns 1 to 7. That table is the one
        ' ValidateDownGrid stored, so it must already have been built by UpdateDownGrid.
        For relay_cnt = 1 To 7
            m_objNippleFlush.nipple_flush.Day_N(relay_cnt - 1) = Convert.ToByte(m_objDtForDownGrid.Rows(0).Item(relay_cnt))
        Next relay_cnt

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Select Case MyBase.Table_Version
            Case 1
                If dg_table.GetDataTable IsNot Nothing Then
                    ValueValidationVer1(row_num, col_num, dg_table)
                Else
                    Exit Sub
                End If
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' An entry that is empty, fails CheckMinus or is not numeric is replaced by the help_array
    ''' value. A numeric entry outside 0 to 10 shows the range message and is also replaced; for
    ''' example, typing 12 warns "0…10" and puts back the previous value. Only accepted values
    ''' update help_array.
    ''' </summary>
    Private Sub ValueValidationVer1(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_local1 As Object = 0
        Dim max_local1 As Object = 10
        Dim tmp_val As Object
        tmp_val = dg_table(row_num, col_num)
        If (tmp_val.ToString = "") Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            If (Not (CheckMinus(tmp_val))) Or Not (IsNumeric(tmp_val)) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                If (Not CheckMinMaxValue(tmp_val, min_local1, max_local1)) Then
                    ShowMinMaxMsg(Language("PPE_Message3"), min_local1, max_local1)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = tmp_val
                End If
            End If
        End If
    End Sub

End Class
