' Holds the relay layout table, a record per relay of a function code and a mode, converted to and
' from a byte buffer and shown as a read-only grid with 40 rows. CopyData moves the records,
' ConvertDataFromStructureToDataTable fills the grid, and UpdateStruct writes the function codes
' back. A one-cell lower grid shows the relay type from the SwitchCards table for the selected
' row. It is refreshed on selection and cell-change events. All version-dependent work happens
' only when Table_Version is 6; other versions leave the table and grid untouched.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio
Imports ZalviNo

Public Class RelayLayout
    Inherits cPlatinumTable

    ''' <summary>
    ''' Slots run from 0 to 41. Slots 1 to 40 are the relays shown as grid rows, while slot 0 is
    ''' converted with them and has its code forced in UpdateStructVer6.
    ''' </summary>
    Private P_Relay_Layout(41) As RelayLayout_Struct
    Private m_objSwitchCards As SwitchCards
    Private m_objInstallSetup As Setup

    ''' <summary>
    ''' Command 60 identifies this table. The lower grid's DataTable starts with one row and one
    ''' column, because UpdateRelayStatus and DisplayDataGridVer6 write straight into
    ''' Rows(0).Item(0).
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 60
        _ShowColumnsHeader = True
        m_boolShowDownGrid = True

        m_objDtForDownGrid = New DataTable
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Rows.Add()
    End Sub

    ''' <summary>
    ''' Only 1 to 40 are accepted, so slots 0 and 41 cannot be read here. Any other index pops a
    ''' message box and yields NONE instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Relay(ByVal index As Integer) As modConsts.Relays
        Get
            If index > 0 And index < 41 Then
                Return P_Relay_Layout(index).Func
            Else
                MessageBox.Show("No relay number " & index)
                Return modConsts.Relays.NONE
            End If
        End Get
    End Property

    Public ReadOnly Property RelayExist(ByVal number As Integer) As Boolean
        Get
            For i = 1 To 40
                If P_Relay_Layout(i).Func = number Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns the 1-based slot of the first relay with this function code. Returning Nothing from
    ''' an Integer property gives 0, so 0 means the code was not found.
    ''' </summary>
    Public ReadOnly Property RelayPlace(ByVal number As Integer) As Integer
        Get
            For i = 1 To 40
                If P_Relay_Layout(i).Func = number Then
                    Return i
                End If
            Next
            Return Nothing
        End Get
    End Property


    Public Overrides ReadOnly Property DownGridProperties() As GridProperties
        Get
            Dim tmpGridProperties As New GridProperties

            With tmpGridProperties
                .TotalColumns = 1
                .TotalRows = 1
                .ColumnsAlignment = New List(Of DataGridViewContentAlignment)
                .ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)
                .Data = m_objDtForDownGrid
            End With

            Return tmpGridProperties
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Related tables are matched by runtime type name. SwitchCards must be among them before
        ' display, because DisplayDataGridVer6 reads RelayType from it without a check.
        For i = 0 To CType(_RelatedObjects, List(Of Object)).Count - 1
            Dim str_class_name As String = CType(_RelatedObjects, List(Of Object)).Item(i).GetType.Name

            Select Case str_class_name
                Case "SwitchCards"
                    m_objSwitchCards = CType(_RelatedObjects, List(Of Object)).Item(i)
                Case "Setup"
                    m_objInstallSetup = CType(_RelatedObjects, List(Of Object)).Item(i)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Both grid events go to the same handler, so the lower cell follows both row moves and edits.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim eventDefinition As New TableGridEventsHandlerDefinition

        eventDefinition.GridEvent = DataGridViewEvents.SelectionChanged
        eventDefinition.EventHandler = AddressOf UpdateRelayStatus
        eventDefinition.PerformActionInUpperLevel = False
        eventDefinition.ActionToPerform = ActionToPerformInUpperLevel.Nothing

        TableGridEventListObject.Add(eventDefinition)

        ' A fresh definition is needed because the list already holds a reference to the first
        ' one, and changing that object would retarget the SelectionChanged entry.
        eventDefinition = New TableGridEventsHandlerDefinition

        eventDefinition.GridEvent = DataGridViewEvents.CellValueChanged
        eventDefinition.EventHandler = AddressOf UpdateRelayStatus
        eventDefinition.PerformActionInUpperLevel = False
        eventDefinition.ActionToPerform = ActionToPerformInUpperLevel.Nothing

        TableGridEventListObject.Add(eventDefinition)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If MyBase.Table_Version = 6 Then    'x.53
            CopyDataVer6(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Walks the table area one record at a time, starting at slot 0 and converting Func then Mode,
    ''' one byte each. That order must match the buffer layout. For example, if the total size were
    ''' 82 and Len gave 2, jj would take 41 values and fill slots 0 to 40.
    ''' </summary>
    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)     '.27 - x.53

        Dim jj As Integer
        Dim index As Integer = 0
        Dim element_len As Integer = 1

        Dim alloc_len As Integer = m_intTotalTableDataSize
        Dim actual_len As Integer = Len(P_Relay_Layout(1))

        For jj = 1 To alloc_len Step actual_len
            ElementConverter(conv_buf, P_Relay_Layout(index).Func, data_direction, element_len, IsBigEndian)
            ElementConverter(conv_buf, P_Relay_Layout(index).Mode, data_direction, element_len, IsBigEndian)

            index = index + 1
        Next

    End Sub

    Private Sub UpdateRelayStatus(ByVal DownGridData As GridProperties)
        Dim RelayColNum As Integer
        Dim RelayRowNum As Integer = DownGridData.EditedCellRow
        Dim DummyDownGridData As New GridProperties

        Try

            ' Relays sit five per row on the switch cards. For EditedCellRow 7, the relay number
            ' is 8, so the column is 8 Mod 5 = 3 and the row is 8 \ 5 = 1, plus 1 for the
            ' remainder, giving 2. For EditedCellRow 9, the relay number is 10, so the column is 5
            ' and the row stays at 2.
            RelayColNum = (DownGridData.EditedCellRow + 1) Mod 5
            If RelayColNum = 0 Then RelayColNum = 5
            RelayRowNum = (DownGridData.EditedCellRow + 1) \ 5
            If ((DownGridData.EditedCellRow + 1) Mod 5 <> 0) Then RelayRowNum += 1

            ' The lower grid is pushed to the upper level only when the type actually changes,
            ' which avoids a refresh on every selection inside the same type.
            If m_objDtForDownGrid.Rows(0).Item(0) <> m_objSwitchCards.RelayType(RelayRowNum, RelayColNum) Then
                m_objDtForDownGrid.Rows(0).Item(0) = m_objSwitchCards.RelayType(RelayRowNum, RelayColNum)

                DummyDownGridData.Data = m_objDtForDownGrid
                m_objUpdateLowerGridMethod.Invoke(DummyDownGridData)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, m_strTableCaption)
        End Try

    End Sub


    ''' <summary>
    ''' For any version other than 6, the function ends without a Return and so yields False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If MyBase.Table_Version = 6 Then
            Return DisplayDataGridVer6(dg_display)
        Else
        End If

    End Function

    Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean      '.27 - x.53
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter   'x.41

        dg_display.TheDataGrid.Columns(0).HeaderText = CType(Language.Item("PPE_Install_Relay0"), String)
        dg_display.TheDataGrid.Columns(1).HeaderText = CType(Language.Item("PPE_Install_Relay1"), String)

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.ReadOnly = True

        ' Seeds the lower cell with the first relay's type, row 1 column 1, so it is filled before
        ' any selection event fires.
        m_objDtForDownGrid.Rows(0).Item(0) = m_objSwitchCards.RelayType(1, 1)

        Return True
    End Function

    '--- See if there is a need to Add / Remove rows\cols ------------------------------------------

    Public Overrides Sub SetRowsAndColsNum()

        If MyBase.Table_Version = 6 Then        'x.53
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 40
        End If

    End Sub

    ' --- Convert data from the structure to the datatable ---

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 6 Then
            UpdateDataGridVer6(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)    'x.53
        Dim index As Integer

        For index = 0 To (m_intTableTotalRows - 1)

            ' Column 0 shows the 1-based relay number, and column 1 shows the name of that slot's
            ' function code. UpdateHelpArray is called only after all rows are filled.
            dg_table.AddData((index + 1), index, 0)
            dg_table.AddData(GetRelayLanguageString(Relay(index + 1)), index, 1)

        Next

        UpdateHelpArray(dg_table)

    End Sub


    ' --- Update the global structure from the data grid ---

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If MyBase.Table_Version = 6 Then
            UpdateStructVer6(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)    'x.53
        Dim index As Integer
        Dim temp_outputs(2) As Byte

        ' Slot 0 is not a grid row and gets this fixed code. Column 1 shows each relay's function by
        ' its name and the grid is read-only, so slots 1 to 40 keep the codes they were read with.
        P_Relay_Layout(0).Func = 10

        ' Grid row r corresponds to slot r + 1, the same numbering shown in column 0.
        For index = 0 To (m_intTableTotalRows - 1)
            P_Relay_Layout(index + 1).Func = Relay(index + 1)
        Next

    End Sub

    ''' <summary>
    ''' Flattens slots 0 to 40 into 82 strings, with Func at even positions and Mode at odd ones.
    ''' For example, slot 3 goes to entries 6 and 7. Slot 41 is not included.
    ''' </summary>
    Public Function ToArray() As String()
        Dim rcode(81) As String
        Dim index As Integer
        Dim i As Integer = 0

        For index = 0 To 40
            rcode(i) = P_Relay_Layout(index).Func
            i = i + 1
            rcode(i) = P_Relay_Layout(index).Mode
            i = i + 1
        Next

        Return rcode
    End Function

    ''' <summary>
    ''' Fills entries 1 to 40 of the caller's array with function codes, so the array needs at least
    ''' 41 elements. Entry 0 is left unchanged.
    ''' </summary>
    Public Overrides Sub UpdateRelayArray(ByRef relay_array() As Object)
        Dim index As Integer

        For index = 1 To 40
            relay_array(index) = CType(Relay(index), Object)
        Next

    End Sub

End Class       ' Relay Layout
