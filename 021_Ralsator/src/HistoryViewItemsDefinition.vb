' Keeps the controller's history-view setup, which holds one yes/no selection per history item
' saying whether that item is collected. Selections are exchanged with the controller as a record
' of one byte per item and shown in a two-column grid of item name and checkbox. A receive fills a
' sorted map of every item and three parallel lists of the selected ones, then saves the
' selections as one DataTable row whose columns are the item names. Assigning TableDB rebuilds the
' same collections from that row. UpdateStruct copies the grid checkboxes back into the map;
' CopyData_ForTransmit then writes them out and resets the controller's history index, so
' InitializeTable must have run first to set the version and find that index object.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Public Class HistoryViewItemsDefinition
    Inherits cPlatinumHistoryBaseClass

    ''' <summary>
    ''' Every item read, keyed by its enum value. Transmit and UpdateStruct take their item count
    ''' from this map, not from the column list.
    ''' </summary>
    Private m_objHistoryViewItemsDefinition As New SortedList(Of HISTORY_VIEW_ITEMS, HistoryViewItemsDefinition_Struct)
    ''' <summary>
    ''' Selected items only, in enum order. The two name lists below are filled in the same steps,
    ''' so index N refers to the same item in all three lists.
    ''' </summary>
    Private m_objHistoryViewSelectedItems As New List(Of HistoryViewItemsDefinition_Struct)
    Private m_strHistoryViewSelectedItemsNames As New List(Of String)
    Private m_strHistoryViewSelectedItemsLanguageNames As New List(Of String)
    ''' <summary>
    ''' Set by UpdateStruct when any checkbox differs from the value read; it decides whether the
    ''' user is asked before sending.
    ''' </summary>
    Private m_boolSettingChanged As Boolean = False
    ''' <summary>
    ''' Taken from the related objects in InitializeTable; CopyData_ForTransmit calls it after every
    ''' send.
    ''' </summary>
    Private m_objHistoryViewIndex As HistoryViewIndex
    Private m_enumHistoryViewVersion As TableVersion = TableVersion.V1

    Public Sub New()
        MyBase.new()
        Me._ShowColumnsHeader = True
        m_strTableName = "History Setup"
        m_strListDBTableColumnsNames.Clear()
        ' Column names are the enum member names, which ConvertDBToDataStructure later parses back
        ' with Enum.Parse.
        m_strListDBTableColumnsNames.AddRange([Enum].GetNames(GetType(HISTORY_VIEW_ITEMS)))
        m_strListDBTableColumnsNames.Remove(HISTORY_VIEW_ITEMS.BROWSER_ITEMS.ToString)
        CreateHistoryDBTable()
        ' This size holds only until InitializeTable applies the table version, which sets it to
        ' the number of item columns.
        struct_size = 96
        m_intRecordSize = struct_size
        select_last_row = True
        m_intTableCommandID = 45
        m_boolUseGraph = False
    End Sub

    ''' <summary>
    ''' Rebuilds the column list for a version, starting from all items except BROWSER_ITEMS. V1
    ''' also drops the three ATTIC items and LEVEL, V2 drops only LEVEL, and V3 keeps everything.
    ''' The record size is then one unit per remaining column, and the DB table is recreated to
    ''' match.
    ''' </summary>
    Public WriteOnly Property HistoryViewTableVersion() As TableVersion
        Set(ByVal value As TableVersion)
            m_strListDBTableColumnsNames.Clear()
            m_strListDBTableColumnsNames.AddRange([Enum].GetNames(GetType(HISTORY_VIEW_ITEMS)))
            m_strListDBTableColumnsNames.Remove(HISTORY_VIEW_ITEMS.BROWSER_ITEMS.ToString)
            Select Case value
                Case TableVersion.V1
                    m_strListDBTableColumnsNames.Remove(HISTORY_VIEW_ITEMS.ATTIC_AVG.ToString)
                    m_strListDBTableColumnsNames.Remove(HISTORY_VIEW_ITEMS.ATTIC_MAX.ToString)
                    m_strListDBTableColumnsNames.Remove(HISTORY_VIEW_ITEMS.ATTIC_MIN.ToString)
                    m_strListDBTableColumnsNames.Remove(HISTORY_VIEW_ITEMS.LEVEL.ToString)
                    Exit Select
                Case TableVersion.V2
                    m_strListDBTableColumnsNames.Remove(HISTORY_VIEW_ITEMS.LEVEL.ToString)
                    Exit Select
                Case TableVersion.V3
                    'Set last version
                    Exit Select
            End Select
            struct_size = m_strListDBTableColumnsNames.Count
            m_strTableName = "History Setup"
            CreateHistoryDBTable()
            m_intRecordSize = struct_size
        End Set
    End Property

#Region "Properties"

    ''' <summary>
    ''' Reads from the selected-items list only, so index 0 is the first selected item and not the
    ''' first item overall.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As HistoryViewItemsDefinition_Struct
        Get
            Return m_objHistoryViewSelectedItems(index)
        End Get
        Set(ByVal value As HistoryViewItemsDefinition_Struct)
        End Set
    End Property

    Public Overrides Property TableDB() As System.Data.DataTable
        Get
            Return MyBase.TableDB
        End Get
        Set(ByVal value As DataTable)
            ' A Nothing table is ignored, which keeps the current table and collections.
            If value Is Nothing Then Exit Property
            MyBase.TableDB = value
            ' The in-memory collections are rebuilt from the new table so they match what it
            ' holds.
            ConvertDBToDataStructure()
        End Set
    End Property

    Public ReadOnly Property SelectedItemsDefinitionList() As List(Of HistoryViewItemsDefinition_Struct)
        Get
            Return m_objHistoryViewSelectedItems
        End Get
    End Property

    Public ReadOnly Property SelectedItemsNamseList(Optional ByVal forDisplay As Boolean = False) As List(Of String)
        Get
            If forDisplay Then Return m_strHistoryViewSelectedItemsLanguageNames
            Return m_strHistoryViewSelectedItemsNames
        End Get
    End Property

    ''' <summary>
    ''' Applies the convertor only to selected items of the TEMPERATURE group; unselected items in
    ''' the full map are left unchanged. Each changed record is put back at the same index, so it
    ''' stays aligned with the name lists.
    ''' </summary>
    Public WriteOnly Property TempConvertor() As ValueConvertor
        Set(ByVal value As ValueConvertor)
            For I As Integer = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems(I).ItemTypeGroup
                    Case HISTORY_VIEW_ITEMS_GROUP.TEMPERATURE
                        Dim item As HistoryViewItemsDefinition_Struct = m_objHistoryViewSelectedItems(I)
                        item.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(I)
                        m_objHistoryViewSelectedItems.Insert(I, item)
                End Select
            Next
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as TempConvertor, applied to selected FEED items.
    ''' </summary>
    Public WriteOnly Property FeedConvertor() As ValueConvertor
        Set(ByVal value As ValueConvertor)
            For I As Integer = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems(I).ItemTypeGroup
                    Case HISTORY_VIEW_ITEMS_GROUP.FEED
                        Dim item As HistoryViewItemsDefinition_Struct = m_objHistoryViewSelectedItems(I)
                        item.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(I)
                        m_objHistoryViewSelectedItems.Insert(I, item)
                End Select
            Next

        End Set
    End Property

    ''' <summary>
    ''' Same pattern as TempConvertor, applied to selected TIME items.
    ''' </summary>
    Public WriteOnly Property TimeConvertor() As ValueConvertor
        Set(ByVal value As ValueConvertor)
            For I As Integer = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems(I).ItemTypeGroup
                    Case HISTORY_VIEW_ITEMS_GROUP.TIME
                        Dim item As HistoryViewItemsDefinition_Struct = m_objHistoryViewSelectedItems(I)
                        item.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(I)
                        m_objHistoryViewSelectedItems.Insert(I, item)
                End Select
            Next
        End Set
    End Property

#End Region

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The version must be applied here, after the base init supplies Table_Version and before
        ' any receive, because every loop takes its item count from the resulting column list.
        HistoryViewTableVersion = Table_Version
        ' No history table: one record, read whole as any table (its size from the commands set).
        IsHistoryTable = False

        ' Related objects are matched by type name. If several are HistoryViewIndex, the last one
        ' wins, because Exit Select leaves only the Select and not the loop.
        For I As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(I).GetType.Name
                Case "HistoryViewIndex"
                    m_objHistoryViewIndex = _RelatedObjects(I)
                    Exit Select
            End Select
        Next

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Any direction other than controller-to-grid is treated as a send.
        If data_direction = DataDirection.FromControllerToGrid Then
            CopyData_ForReceive()
        Else
            CopyData_ForTransmit()
        End If
    End Sub

    ''' <summary>
    ''' Reads one selection byte per column from conv_buf, starting at index 1. The enum value is
    ''' used both as the item and as the index into the column-name list. All four collections are
    ''' cleared first, so the SortedList.Add calls cannot meet a duplicate key.
    ''' </summary>
    Private Sub CopyData_ForReceive()
        Dim curr_item As HISTORY_VIEW_ITEMS
        Dim theItemSelection As Byte
        Dim data_start_index As Integer = 1
        m_boolReadingInProcess = False
        m_objHistoryViewSelectedItems.Clear()
        m_strHistoryViewSelectedItemsNames.Clear()
        m_strHistoryViewSelectedItemsLanguageNames.Clear()
        m_objHistoryViewItemsDefinition.Clear()
        Try
            For curr_item = HISTORY_VIEW_ITEMS.GROWTH_DAY To (m_strListDBTableColumnsNames.Count - 1)
                m_objHistoryRecord = New HistoryViewItemsDefinition_Struct
                ElementConverterA(conv_buf, theItemSelection, DataDirection.FromControllerToGrid, data_start_index)
                m_objHistoryRecord.ItemType = curr_item
                m_objHistoryRecord.ItemLanguageName = Language("HistoryViewItem_" + m_strListDBTableColumnsNames(curr_item))
                m_objHistoryRecord.ItemName = curr_item.ToString
                m_objHistoryRecord.ItemSelected = theItemSelection
                m_objHistoryRecord.ItemTypeGroup = GetItemGroup(curr_item)
                ' The language name is looked up from the column name, while ItemName comes from
                ' the enum name. Group and divider are set here, and only in this path.
                m_objHistoryRecord.SetDivider()
                If m_objHistoryRecord.ItemSelected = YES_NO.Yes Then
                    m_strHistoryViewSelectedItemsNames.Add(m_objHistoryRecord.ItemName)
                    m_strHistoryViewSelectedItemsLanguageNames.Add(m_objHistoryRecord.ItemLanguageName)
                    m_objHistoryViewSelectedItems.Add(m_objHistoryRecord)
                End If
                m_objHistoryViewItemsDefinition.Add(curr_item, m_objHistoryRecord)
                DisposeObject(m_objHistoryRecord)
            Next
            ' Saves the selections just read as the single row of the DB table.
            AddReceivedRecordToDB()
        Catch ex As Exception
            ' The record under construction is released, and the error is raised again with this
            ' method's name in front of it.
            DisposeObject(m_objHistoryRecord)
            Throw New Exception("Error On CopyData_ForReceive: " + ex.Message)
        End Try
    End Sub

    Private Sub CopyData_ForTransmit()
        Dim curr_item As HISTORY_VIEW_ITEMS
        Dim theItemSelection As Byte
        Dim data_start_index As Integer = 1
        Try
            m_boolReadingInProcess = False

            ' The items read, as many as the table version has (the column list is emptied by the
            ' display's dispose before a send).
            For curr_item = HISTORY_VIEW_ITEMS.GROWTH_DAY To m_objHistoryViewItemsDefinition.Count - 1
                ' Looks up the record by key. The integer is converted back to the enum key of the
                ' SortedList.
                theItemSelection = m_objHistoryViewItemsDefinition(CInt(Val(curr_item))).ItemSelected
                ElementConverterA(conv_buf, theItemSelection, DataDirection.FromGridToController, data_start_index)
            Next
            ' A false return from the index reset is turned into an error, so the caller sees the
            ' whole send as failed.
            If Not m_objHistoryViewIndex.ResetControllerIndex Then Throw New Exception("Failed to update controller history view index")
        Catch ex As Exception
            Throw New Exception("Error On CopyData_ForTransmit: " + ex.Message)
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Column 0 holds the item name and is read-only. Column 1 is a checkbox for the selection.
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_DataToCollect")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Select")
        dg_display.TheDataGrid.Columns(0).Width = 200
        dg_display.TheDataGrid.Columns(1).Width = 60
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.ColumnPresentation(1) = New DataGridViewCheckBoxCell
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' The grid is transposed: each DB column, which is one item, becomes one grid row.
        m_intTableTotalRows = m_strListDBTableColumnsNames.Count
        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim curr_row As HISTORY_VIEW_ITEMS = HISTORY_VIEW_ITEMS.GROWTH_DAY
        ' Row N of the grid shows DB column N, read from the only row of the table. The checkbox
        ' is True only when the stored text parses to YES_NO.Yes.
        Do While curr_row <= m_dtObjTableDB.Columns.Count - 1
            dg_table(curr_row, 0) = Language("HistoryViewItem_" + curr_row.ToString)
            dg_table(curr_row, 1) = IIf([Enum].Parse(GetType(YES_NO), m_dtObjTableDB.Rows(0).Item(curr_row)) = YES_NO.Yes, True, False)

            ' For items with enum values 6 to 32, the label is replaced by a shared text. The key
            ' is HistoryViewItem_TEMP_SENSOR_ followed by the last three characters of the enum
            ' name, and every '#' in that text becomes all the digits found in the name. For
            ' example, a name containing 1 and 2 puts "12" in place of '#'.
            If curr_row >= 6 And curr_row <= 32 Then
                Dim Seq As String = curr_row.ToString()
                Dim Result As String = New String(Seq.Where(Function(c) Char.IsDigit(c)).ToArray())
                dg_table(curr_row, 0) = Language("HistoryViewItem_TEMP_SENSOR_" + curr_row.ToString().Substring(curr_row.ToString().Length - 3)).ToString().Replace("#", Result)
                dg_table(curr_row, 1) = IIf([Enum].Parse(GetType(YES_NO), m_dtObjTableDB.Rows(0).Item(curr_row)) = YES_NO.Yes, True, False)
            End If

            curr_row = CType(CInt(curr_row) + 1, HISTORY_VIEW_ITEMS)
        Loop
    End Sub

    ''' <summary>
    ''' Writes each grid checkbox back into the map. A record is replaced by removing and re-adding
    ''' it under the same key. The send goes ahead only if something changed and the user answers
    ''' Yes. On No, or when nothing changed, AbortTransmit is set. Any error also aborts the send
    ''' and is not raised again.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim history_item As HISTORY_VIEW_ITEMS
        Dim TheMsg As String = Language("PP_History_Setup_Msg0") + vbCrLf + Language("PP_History_Setup_Msg1")
        Dim TheMsgHeader As String = Language("Menu_Item_57")
        Try
            m_boolSettingChanged = False
            ' The items read (the column list is emptied by the display's dispose before a send).
            For history_item = HISTORY_VIEW_ITEMS.GROWTH_DAY To m_objHistoryViewItemsDefinition.Count - 1
                Dim read_data As HistoryViewItemsDefinition_Struct = m_objHistoryViewItemsDefinition.Item(history_item)
                Dim prev_value As YES_NO = read_data.ItemSelected
                ' The cell value is compared as text, so only a value whose string is "True"
                ' counts as selected.
                If dg_table(history_item, 1).ToString = "True" Then
                    read_data.ItemSelected = YES_NO.Yes
                Else
                    read_data.ItemSelected = YES_NO.No
                End If
                If prev_value <> read_data.ItemSelected And Not m_boolSettingChanged Then m_boolSettingChanged = True
                m_objHistoryViewItemsDefinition.Remove(history_item)
                m_objHistoryViewItemsDefinition.Add(history_item, read_data)
            Next
            If m_boolSettingChanged Then
                If MessageBox.Show(TheMsg, TheMsgHeader, MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then
                    AbortTransmit = True
                    ' Refills the grid from the DB table, which still holds the values last
                    ' received, so the display goes back to the controller's values.
                    ConvertDataFromStructureToDataTable(dg_table)
                End If
            Else
                AbortTransmit = True
            End If
        Catch ex As Exception
            AbortTransmit = True
        End Try
    End Sub

    Public Overrides Sub ValueValidation(ByVal col_num As Integer, ByVal row_num As Integer, ByRef dg_table As datagridTable)

    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        m_dtObjTableDB.Clear()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        For I As HISTORY_VIEW_ITEMS = HISTORY_VIEW_ITEMS.GROWTH_DAY To (m_strListDBTableColumnsNames.Count - 1)
            m_objTableRecordToAdd.Item(m_strListDBTableColumnsNames(I)) = m_objHistoryViewItemsDefinition(I).ItemSelected.ToString
        Next

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    ''' <summary>
    ''' Needs the single row written by AddReceivedRecordToDB, because row 0 is read for every
    ''' column. Only the type, the selection and the language name are filled in here.
    ''' </summary>
    Private Sub ConvertDBToDataStructure()
        m_objHistoryViewItemsDefinition.Clear()
        m_objHistoryViewSelectedItems.Clear()
        m_strHistoryViewSelectedItemsNames.Clear()
        m_strHistoryViewSelectedItemsLanguageNames.Clear()
        For I As Integer = 0 To m_dtObjTableDB.Columns.Count - 1
            m_objHistoryRecord = New HistoryViewItemsDefinition_Struct
            ' The column name must be a HISTORY_VIEW_ITEMS member name; otherwise Enum.Parse
            ' throws.
            m_objHistoryRecord.ItemType = [Enum].Parse(GetType(HISTORY_VIEW_ITEMS), m_dtObjTableDB.Columns(I).ColumnName)
            m_objHistoryRecord.ItemSelected = Val([Enum].Parse(GetType(YES_NO), m_dtObjTableDB.Rows(0).Item(I)))
            m_objHistoryRecord.ItemLanguageName = Language("HistoryViewItem_" + m_dtObjTableDB.Columns(I).ColumnName)
            m_objHistoryViewItemsDefinition.Add(m_objHistoryRecord.ItemType, m_objHistoryRecord)
            If CByte(m_objHistoryRecord.ItemSelected) = YES_NO.Yes Then
                m_strHistoryViewSelectedItemsNames.Add(m_objHistoryRecord.ItemType.ToString)
                m_strHistoryViewSelectedItemsLanguageNames.Add(m_objHistoryRecord.ItemLanguageName)
                m_objHistoryViewSelectedItems.Add(m_objHistoryRecord)
            End If

            DisposeObject(m_objHistoryRecord)
        Next
    End Sub

    ''' <summary>
    ''' Cases are tested in order. Any item whose value lies in 2 to 44 falls into TEMPERATURE or
    ''' HUMIDITY before the named cases are reached. For example, the value 40 gives HUMIDITY, and a
    ''' value outside every case gives NUMBER.
    ''' </summary>
    Private Function GetItemGroup(ByVal Item As HISTORY_VIEW_ITEMS) As HISTORY_VIEW_ITEMS_GROUP
        Select Case Item
            Case 2 To 38
                Return HISTORY_VIEW_ITEMS_GROUP.TEMPERATURE
            Case 39 To 44
                Return HISTORY_VIEW_ITEMS_GROUP.HUMIDITY
            Case HISTORY_VIEW_ITEMS.FEED_CON
                Return HISTORY_VIEW_ITEMS_GROUP.FEED
            Case HISTORY_VIEW_ITEMS.HISTORY_TIME
                Return HISTORY_VIEW_ITEMS_GROUP.TIME
            Case HISTORY_VIEW_ITEMS.WATER_CON
                Return HISTORY_VIEW_ITEMS_GROUP.WATER
            Case HISTORY_VIEW_ITEMS.LEVEL
                Return HISTORY_VIEW_ITEMS_GROUP.LEVEL
            Case Else
                Return HISTORY_VIEW_ITEMS_GROUP.NUMBER
        End Select
    End Function

    ''' <summary>
    ''' Left empty. Display names come from the Language lookups made when records are read and when
    ''' the grid is filled.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumnsNames()
    End Sub

End Class
