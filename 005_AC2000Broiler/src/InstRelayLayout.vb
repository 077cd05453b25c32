' Shows and edits the controller's relay layout, one row per relay slot with a function and a mode
' checkbox. CopyData moves the packed two-byte records between the transfer buffer and
' m_structP_Relay_Layout. It also rebuilds m_listIntInstalledRelaysFunc, which
' ConvertDataFromStructureToDataTable and UpdateVariables read function names from. CopyData must
' therefore run before the grid is filled. UpdateStruct writes grid edits back into the array but
' does not touch that list. The slot count is 28, or 32 when ControllerType is 8 or ACB5.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class InstRelayLayout
    Inherits cAC2000Table

    Public Structure RelayLayout_Struct
        Dim Func As Byte
        Dim Mode As Byte
    End Structure
    ''' <summary>
    ''' Declared with upper bound 28, so it has 29 elements, indices 0 through 28; InitializeTable
    ''' may replace it with a larger array.
    ''' </summary>
    Dim m_structP_Relay_Layout(28) As RelayLayout_Struct

    Private m_objdatagridDisplay As datagridDisplay
    Protected m_listIntInstalledRelaysFunc As New List(Of Byte)

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.InstRelayLayout
        _ShowColumnsHeader = True
        m_strTableName = "Relay layout"
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' Returns the slot at index, bounded to 0–31 for ACB5 or 0–27 otherwise; an index outside that
    ''' range gives Nothing, which for a structure is a record with Func and Mode both 0.
    ''' </summary>
    Default Public ReadOnly Property Relay(ByVal index As Integer) As RelayLayout_Struct
        Get
            If ControllerType = ControllerTypeEnum.ACB5 Then
                If index >= 0 And index < 32 Then Return m_structP_Relay_Layout(index) Else Return Nothing
            Else
                If index >= 0 And index < 28 Then Return m_structP_Relay_Layout(index) Else Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property RelayExist(ByVal index As Integer) As Boolean
        Get
            ' Any index past the array's upper bound counts as no relay, so callers can probe
            ' higher indices without an exception here.
            If index > m_structP_Relay_Layout.GetUpperBound(0) Then Return False
            ' A function code of 0 marks an empty slot.
            If m_structP_Relay_Layout(index).Func = 0 Then Return False Else Return True
        End Get
    End Property

    ''' <summary>
    ''' Scans slots 1 through 32 (ControllerType 8) or 1 through 28 for the first whose function
    ''' code equals number, and returns that slot index. Slot 0 is not searched, and a miss returns
    ''' Nothing, which as an Integer is 0; for example, a function found only in slot 5 returns 5.
    ''' </summary>
    Public ReadOnly Property RelayPlace(ByVal number As Integer) As Integer
        Get
            If ControllerType = 8 Then
                For i = 1 To 32
                    If m_structP_Relay_Layout(i).Func = number Then Return i
                Next
            Else
                For i = 1 To 28
                    If m_structP_Relay_Layout(i).Func = number Then Return i
                Next
            End If
            Return Nothing 'not found
        End Get
    End Property
    Public ReadOnly Property InstalledRelaysFuncs As List(Of Byte)
        Get
            Return m_listIntInstalledRelaysFunc
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If ControllerType = 8 Then
            ' ReDim without Preserve discards any earlier contents and leaves indices 0 through
            ' 32.
            ReDim m_structP_Relay_Layout(32)
        End If
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim index As Integer = 0
        ' The list is cleared first, so after this call it holds one entry per record read in this
        ' pass only.
        m_listIntInstalledRelaysFunc.Clear()
        Try
            ' Each record occupies Len of the structure, two bytes (Func, Mode), and positions are
            ' 1-based: i runs 1, 3, 5 and so on. A 56-byte table therefore fills slots 0 to 27.
            ' Any exception ends the loop silently, keeping the records read so far.
            For i = 1 To m_intTotalTableDataSize Step Len(m_structP_Relay_Layout(1))
                ElementConverter(conv_buf, m_structP_Relay_Layout(index).Func, data_direction, i)
                ElementConverter(conv_buf, m_structP_Relay_Layout(index).Mode, data_direction, i + 1)
                m_listIntInstalledRelaysFunc.Add(m_structP_Relay_Layout(index).Func)
                index += 1
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim ind_list As Integer
        Dim _Index As Integer
        ' Highest function code offered in each combo. For example, minor version 10 on AC2_COMMON
        ' gives 54 + 4 + 1 = 59, so codes 0 to 59 are listed.
        Dim MaxRelayFunc As Integer = 54
        m_objdatagridDisplay = dg_display
        If ControllerVersionMinor >= 7 Then
            MaxRelayFunc += 4
        End If
        If ACType <> AC2000Type.AC2_COMMON Or ControllerVersionMinor >= 10 Then
            MaxRelayFunc += 1
        End If

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language("Ac2_Inst_Relay_Caption0")
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language("Ac2_Inst_Relay_Caption1")
        dg_display.TheDataGrid.Columns.Item(2).HeaderText = Language("Ac2_Inst_Relay_Caption2")

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Dim relay_count As Integer = 28
        If ControllerType = ControllerTypeEnum.ACB5 Then relay_count = 32
        For i As Integer = 0 To relay_count - 1
            dg_display.Item(i, 0) = (i + (1).ToString())
            dg_display.CellPresentation(i, 1) = New DataGridViewComboBoxCell()
            dg_display.CellPresentation(i, 2) = New DataGridViewCheckBoxCell()
        Next


        ' initialize combobox
        For _Index = 0 To relay_count - 1
            Try

                Dim combocell = New DataGridViewComboBoxCell()
                combocell = dg_display.TheDataGrid.Rows(_Index).Cells(1)
                ' Drops the first item already in the cell before appending function names; any
                ' exception for a row skips only that row.
                combocell.Items.RemoveAt(0)
                For ind_list = 0 To MaxRelayFunc
                    dg_display.ComboCellListNoRunOver(_Index, 1) = GetRelayLanguageString(ind_list)
                Next
            Catch ex As Exception

            End Try
        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        If ControllerType = 8 Then
            m_intTableTotalRows = 32
        Else
            m_intTableTotalRows = 28
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim index As Integer
        For index = 0 To m_intTableTotalRows - 1
            dg_table.Item(index, 0) = index + 1
            ' Function names come from the list built by CopyData, not from the structure, so the
            ' list must hold at least m_intTableTotalRows entries or this indexing throws.
            dg_table.Item(index, 1) = GetRelayLanguageString(m_listIntInstalledRelaysFunc(index))
            dg_table.Item(index, 2) = m_structP_Relay_Layout(index).Mode
        Next
        UpdateHelpArray(dg_table)
    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim index As Integer
        Dim buf_data(2) As Byte
        m_structP_Relay_Layout(0).Func = 10

        For index = 0 To m_intTableTotalRows - 1
            ' The display's column 1 value is converted straight to a Byte function code.
            m_structP_Relay_Layout(index).Func = CByte(dg_display.Item(index, 1))
            ' Any true checkbox value stores mode 1; false stores 0.
            m_structP_Relay_Layout(index).Mode = CByte(IIf(CBool(dg_table.Item(index, 2)), 1, 0))
        Next
    End Sub


    ''' <summary>
    ''' Flattens the slots into alternating Func, Mode strings: 28 slots give 56 entries, or 32
    ''' slots give 64 when ControllerType is 8.
    ''' </summary>
    Public Function ToArray() As String()
        Dim Relay_to_array(55) As String

        If ControllerType = 8 Then
            ReDim Relay_to_array(63)
        End If

        Dim strArray_index = 0
        If ControllerType = 8 Then
            For i = 0 To 31
                Relay_to_array(strArray_index) = m_structP_Relay_Layout(i).Func
                strArray_index += 1
                Relay_to_array(strArray_index) = m_structP_Relay_Layout(i).Mode
                strArray_index += 1
            Next
        Else
            For i = 0 To 27
                Relay_to_array(strArray_index) = m_structP_Relay_Layout(i).Func
                strArray_index += 1
                Relay_to_array(strArray_index) = m_structP_Relay_Layout(i).Mode
                strArray_index += 1
            Next
        End If
        Return Relay_to_array
    End Function

    Public Sub UpdateVariables(ByRef relay_array As List(Of Object))
        Dim relay_function As Byte
        ' Appends one language string per installed function code, in slot order, using the list
        ' from the last CopyData.
        For Each relay_function In m_listIntInstalledRelaysFunc
            relay_array.Add(GetRelayLanguageString(relay_function))
        Next
    End Sub


End Class
