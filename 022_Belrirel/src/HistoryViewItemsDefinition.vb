' Keeps the controller's list of history items a user can choose to collect, each with a yes/no
' selection flag, and moves that list between the controller buffer, a one-row DataTable and an
' editable two-column grid. Receiving fills a sorted map of every item, plus parallel lists of the
' selected items, their names and their translated names, and then writes one table row; setting
' TableDB rebuilds the same collections from a row. Grid edits go back into the map through
' UpdateStruct, and transmitting writes the map's flags to the buffer and then resets the
' controller's history view index. Column names come from the HISTORY_VIEW_ITEMS enum, and the
' loops use each enum value as its column's position.
Imports DalnoMex

Public Class HistoryViewItemsDefinition
    Inherits SolnoLio.cPlatinumHistoryBaseClass

    ''' <summary>
    ''' Every item from the last receive or table load, keyed by item. UpdateStruct,
    ''' AddReceivedRecordToDB and CopyData_ForTransmit read it by key, so it must hold each item
    ''' from GROWTH_DAY up to the last column.
    ''' </summary>
    Dim m_objHistoryViewItemsDefinition As SortedList(Of HISTORY_VIEW_ITEMS, HistoryViewItemsDefinition_Struct) = New SortedList(Of HISTORY_VIEW_ITEMS, HistoryViewItemsDefinition_Struct)
    ''' <summary>
    ''' Holds only selected items. It and the two name lists below are cleared and refilled
    ''' together, so the same position in each of the three refers to the same item.
    ''' </summary>
    Dim m_objHistoryViewSelectedItems As List(Of HistoryViewItemsDefinition_Struct) = New List(Of HistoryViewItemsDefinition_Struct)
    Dim m_strHistoryViewSelectedItemsNames As List(Of String) = New List(Of String)
    Dim m_strHistoryViewSelectedItemsLanguageNames As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Set by UpdateStruct when any checkbox differs from the stored flag; it decides whether the
    ''' user is asked to confirm.
    ''' </summary>
    Dim m_boolSettingChanged As Boolean = False
    Dim m_enumHistoryViewVersion As DalnoMex.TableVersion = CType(1, DalnoMex.TableVersion)
    Dim m_objHistoryViewIndex As SolnoLio.HistoryViewIndex

    Public Sub New()
        _ShowColumnsHeader = True
        m_strListDBTableColumnsNames.Clear()
        ' Column names are the enum names, so the column order follows the enum order, and
        ' BROWSER_ITEMS is never a column.
        m_strListDBTableColumnsNames.AddRange([Enum].GetNames(GetType(HISTORY_VIEW_ITEMS)))
        m_strListDBTableColumnsNames.Remove(HISTORY_VIEW_ITEMS.BROWSER_ITEMS.ToString)
        ' The table first gets every column, including the CO2 items; InitializeTable later
        ' rebuilds it for the controller's table version.
        CreateHistoryDBTable()
        select_last_row = True
        m_intTableCommandID = 55
        m_boolUseGraph = False
        m_strTableName = "History Setup"
    End Sub

    ''' <summary>
    ''' Rebuilds the column list and the table. For version 1 the three CO2 columns are dropped, so
    ''' every loop that runs to the last column position stops three items earlier.
    ''' </summary>
    WriteOnly Property HistoryViewTableVersion() As DalnoMex.TableVersion
        Set(ByVal value As DalnoMex.TableVersion)
            m_strListDBTableColumnsNames.Clear()
            m_strListDBTableColumnsNames.AddRange([Enum].GetNames(GetType(HISTORY_VIEW_ITEMS)))
            m_strListDBTableColumnsNames.Remove(HISTORY_VIEW_ITEMS.BROWSER_ITEMS.ToString)
            Select Case value
                Case CType(1, DalnoMex.TableVersion) 'no version defined in document
                    m_strListDBTableColumnsNames.Remove(HISTORY_VIEW_ITEMS.CO2_AVG.ToString)
                    m_strListDBTableColumnsNames.Remove(HISTORY_VIEW_ITEMS.CO2_MAX.ToString)
                    m_strListDBTableColumnsNames.Remove(HISTORY_VIEW_ITEMS.CO2_MIN.ToString)
                Case Else
                    'no change
            End Select
            m_strTableName = "History Setup"
            CreateHistoryDBTable()
        End Set
    End Property

    ''' <summary>
    ''' Indexes the selected list by position, not by item, so index 0 is the first selected item.
    ''' </summary>
    Default Public Property HistoryViewItems(ByVal index As Integer) As HistoryViewItemsDefinition_Struct
        Get
            Return m_objHistoryViewSelectedItems(index)
        End Get
        Set(ByVal Value As HistoryViewItemsDefinition_Struct)

        End Set
    End Property

    Public Overrides Property TableDB() As DataTable
        Get
            Return MyBase.TableDB
        End Get
        Set(ByVal value As DataTable)
            ' A Nothing value leaves both the table and the collections as they were; any other
            ' table rebuilds the collections from its first row.
            If value Is Nothing Then Exit Property
            MyBase.TableDB = value
            ConvertDBToDataStructure()
        End Set
    End Property

    ReadOnly Property SelectedItemsDefinitionList() As List(Of HistoryViewItemsDefinition_Struct)
        Get
            Return m_objHistoryViewSelectedItems
        End Get
    End Property

    ''' <summary>
    ''' forDisplay picks the translated names instead of the enum names; both lists line up with
    ''' SelectedItemsDefinitionList.
    ''' </summary>
    ReadOnly Property SelectedItemsNamseList(Optional forDisplay As Boolean = False) As List(Of String)
        Get
            If forDisplay Then
                Return m_strHistoryViewSelectedItemsLanguageNames
            End If
            Return m_strHistoryViewSelectedItemsNames
        End Get
    End Property

#Region "Temp Convertor"
    ''' <summary>
    ''' Gives the converter to each selected temperature item. The item is read, updated and put
    ''' back at the same position, so the list order and the two name lists stay aligned; items that
    ''' are not selected are not touched.
    ''' </summary>
    WriteOnly Property TempConvertor() As ValueConvertor
        Set(ByVal value As ValueConvertor)
            Dim tempStruct As HistoryViewItemsDefinition_Struct
            For index = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems(index).ItemTypeGroup
                    Case HISTORY_VIEW_ITEMS_GROUP.TEMPERATURE
                        tempStruct = m_objHistoryViewSelectedItems(index)
                        tempStruct.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(index)
                        m_objHistoryViewSelectedItems.Insert(index, tempStruct)
                End Select
            Next
        End Set
    End Property
#End Region

#Region "Feed Convertor"
    ''' <summary>
    ''' Same pattern as TempConvertor, applied to selected FEED items.
    ''' </summary>
    WriteOnly Property FeedConvertor() As ValueConvertor
        Set(ByVal value As ValueConvertor)
            Dim tempStruct As HistoryViewItemsDefinition_Struct
            For index = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems(index).ItemTypeGroup
                    Case HISTORY_VIEW_ITEMS_GROUP.FEED
                        tempStruct = m_objHistoryViewSelectedItems(index)
                        tempStruct.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(index)
                        m_objHistoryViewSelectedItems.Insert(index, tempStruct)
                End Select
            Next
        End Set
    End Property
#End Region

#Region "Time Convertor"
    ''' <summary>
    ''' Same pattern as TempConvertor, applied to selected TIME items.
    ''' </summary>
    WriteOnly Property TimeConvertor() As ValueConvertor
        Set(ByVal value As ValueConvertor)
            Dim tempStruct As HistoryViewItemsDefinition_Struct
            For index = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems(index).ItemTypeGroup
                    Case HISTORY_VIEW_ITEMS_GROUP.TIME
                        tempStruct = m_objHistoryViewSelectedItems(index)
                        tempStruct.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(index)
                        m_objHistoryViewSelectedItems.Insert(index, tempStruct)
                End Select
            Next
        End Set
    End Property
#End Region

#Region "InitializeTable"
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' This must come after the base call has set Table_Version, because it rebuilds the
        ' columns and the table that every copy loop depends on.
        HistoryViewTableVersion = MyBase.Table_Version
        ' No history table: one record, read whole as any table.
        IsHistoryTable = False
        ' A single fixed record of struct_size bytes makes up the whole table.
        struct_size = 126
        m_intTotalTableDataSize = struct_size
        m_intRecordSize = struct_size

        'get the relateobject that maybe in the list
        For index = 0 To _RelatedObjects.Count - 1
            ' Matches by type name, and a later match replaces an earlier one. If no
            ' HistoryViewIndex is found, the field keeps its previous value.
            Select Case _RelatedObjects(index).GetType.Name
                Case "HistoryViewIndex"
                    m_objHistoryViewIndex = _RelatedObjects(index)
            End Select
        Next
    End Sub
#End Region

#Region "Copy OK"
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Any direction other than CONTROLLER_TO_PC is treated as a transmit.
        If data_direction = DataDirection.CONTROLLER_TO_PC Then CopyData_ForReceive() Else CopyData_ForTransmit()
    End Sub
#End Region

#Region "Copy from Controller"
    Private Sub CopyData_ForReceive()
        Dim index As HISTORY_VIEW_ITEMS
        Dim lngLocalCopyIndex As Int32 = 1
        Dim intValue As Byte
        Dim intTempValue As Byte

        m_boolReadingInProcess = False
        ' All four collections are emptied first, so a failed read leaves them partly filled
        ' rather than holding the old data.
        m_objHistoryViewSelectedItems.Clear()
        m_strHistoryViewSelectedItemsNames.Clear()
        m_strHistoryViewSelectedItemsLanguageNames.Clear()
        m_objHistoryViewItemsDefinition.Clear()
        Try
            ' Items before GROWTH_DAY are not read here. The loop assumes that enum values from
            ' GROWTH_DAY up match positions in the column list after the removals.
            For index = HISTORY_VIEW_ITEMS.GROWTH_DAY To m_strListDBTableColumnsNames.Count - 1
                m_objHistoryRecord = New HistoryViewItemsDefinition_Struct
                ' Each item takes two reads from conv_buf: the first is its selection flag, and
                ' the second value is not used.
                Call Utilities.ElementConverterA(conv_buf, intValue, DataDirection.CONTROLLER_TO_PC, lngLocalCopyIndex)

                Call Utilities.ElementConverterA(conv_buf, intTempValue, DataDirection.CONTROLLER_TO_PC, lngLocalCopyIndex)
                m_objHistoryRecord.ItemType = index
                ' The key HistoryViewItem_ plus the enum name is the same key the grid and
                ' SetLanguageColumnsNames use.
                m_objHistoryRecord.ItemLanguageName = Language("HistoryViewItem_" & index.ToString)
                m_objHistoryRecord.ItemName = index.ToString
                m_objHistoryRecord.ItemSelected = intValue
                m_objHistoryRecord.ItemTypeGroup = GetItemGroup(index)
                m_objHistoryRecord.SetDivider()
                ' Only YES items enter the three selected lists, while every item, selected or
                ' not, enters the map.
                If m_objHistoryRecord.ItemSelected = YES_NO.YES Then
                    m_strHistoryViewSelectedItemsNames.Add(m_objHistoryRecord.ItemName)
                    m_strHistoryViewSelectedItemsLanguageNames.Add(m_objHistoryRecord.ItemLanguageName)
                    m_objHistoryViewSelectedItems.Add(m_objHistoryRecord)
                End If
                ' SortedList.Add throws on a key that is already present; the map was cleared
                ' above, so each item is added once.
                m_objHistoryViewItemsDefinition.Add(index, m_objHistoryRecord)
                Utilities.DisposeObject(m_objHistoryRecord)
            Next

            ' The row is written only after every item has been read, and it is built from the map
            ' just filled.
            AddReceivedRecordToDB()
        Catch ex As Exception
            Utilities.DisposeObject(m_objHistoryRecord)
            Throw New Exception("Error On CopyData_ForReceive: " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Copy To Controller"
    Private Sub CopyData_ForTransmit()
        Dim index As HISTORY_VIEW_ITEMS
        Dim lngLocalCopyIndex As Int32 = 1
        Dim intTempValue As Byte
        Try

            m_boolReadingInProcess = False
            For index = HISTORY_VIEW_ITEMS.GROWTH_DAY To m_strListDBTableColumnsNames.Count - 1
                ' Every item from GROWTH_DAY to the last table column must already be in
                ' m_objHistoryViewItemsDefinition, or Item throws. That map is filled by
                ' CopyData_ForReceive or ConvertDBToDataStructure.
                intTempValue = m_objHistoryViewItemsDefinition.Item(Val(index)).ItemSelected
                Call Utilities.ElementConverterA(conv_buf, intTempValue, DataDirection.SEND_TO_CONTROLLER, lngLocalCopyIndex)
                lngLocalCopyIndex += 1
            Next

            ' Needs m_objHistoryViewIndex from InitializeTable. A False result or a missing object
            ' ends in an exception, after the flags are already in conv_buf.
            If Not m_objHistoryViewIndex.ResetControllerIndex() Then
                Throw New Exception("Failed to update controller history view index")
            End If

        Catch ex As Exception
            Throw New Exception("Error On CopyData_ForTransmit: " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Prepare Grid For Display"
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Column 0 holds the item name and column 1 its selection, matching the two columns set in
        ' SetRowsAndColsNum.
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("P_DataToCollect")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("P_Select")
        dg_display.TheDataGrid.Columns(0).Width = 200
        dg_display.TheDataGrid.Columns(1).Width = 60
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' Only the checkbox column can be edited, so UpdateStruct reads column 1 alone.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnPresentation(1) = New DataGridViewCheckBoxCell
        Return True
    End Function
#End Region

#Region "Set Language Columns Names"
    Protected Overrides Sub SetLanguageColumnsNames()
        Dim index As Integer
        For index = 0 To m_strListDBTableColumnsNames.Count - 1
            ' Adds one translated name per table column, in column order, and stores the list
            ' under the table name.
            m_strListLanguageColumnsNames.Add((Language("HistoryViewItem_" & m_strListDBTableColumnsNames(index))).ToString)
        Next
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
#End Region

#Region "Set Rows Cols"
    Public Overrides Sub SetRowsAndColsNum()
        ' The grid has two rows fewer than the table has columns, because it starts at LEVEL. For
        ' example, 60 columns give 58 rows, filled from items 2 to 59.
        m_intTableTotalRows = m_strListDBTableColumnsNames.Count - 2
        m_intTableTotalColumns = 2
    End Sub
#End Region

#Region "ConvertDataFromStructureToDataTable"
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim index As HISTORY_VIEW_ITEMS
        For index = HISTORY_VIEW_ITEMS.LEVEL To m_strListDBTableColumnsNames.Count - 1
            ' The grid row is index - 2, matching lngIndex counting from 0 in UpdateStruct. LEVEL
            ' to the last table column fills exactly the rows set in SetRowsAndColsNum only when
            ' LEVEL is 2.
            dg_table(index - 2, 0) = Language("HistoryViewItem_" & index.ToString)
            ' The cell holds a YES_NO name written by AddReceivedRecordToDB, and only YES shows as
            ' checked. The column is picked by the enum's numeric value, so row 0 must follow the
            ' list's column order.
            dg_table(index - 2, 1) = IIf([Enum].Parse(GetType(YES_NO), m_dtObjTableDB.Rows(0).Item(index)) = YES_NO.YES, True, False)
        Next
    End Sub
#End Region

#Region "UpdateStruct"
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim index As HISTORY_VIEW_ITEMS
        Dim lngIndex As Integer = 0
        ' Each comma in the translated message becomes a full stop followed by a line break.
        Dim msgContent As String = Language("PPE_Message6").ToString.Replace(",", "." & vbNewLine)
        Dim msgTitle As String = CStr(Language("Menu_Item_61"))
        Try
            m_boolSettingChanged = False
            For index = HISTORY_VIEW_ITEMS.LEVEL To m_strListDBTableColumnsNames.Count - 1
                ' Item throws if the map has no entry for this item; the Catch turns that into an
                ' aborted transmit.
                Dim tempObj As HistoryViewItemsDefinition_Struct = m_objHistoryViewItemsDefinition.Item(index)
                Dim tempCurrentSetting As YES_NO = tempObj.ItemSelected
                ' The cell is compared as text, so only a value whose string is True counts as
                ' selected, and any other text becomes NO.
                If dg_table(lngIndex, 1).ToString = "True" Then
                    tempObj.ItemSelected = YES_NO.YES
                Else
                    tempObj.ItemSelected = YES_NO.NO
                End If
                ' The flag is cleared at the start of each update, so only an edit in this call
                ' asks for confirmation.
                If (Not tempCurrentSetting = tempObj.ItemSelected And Not m_boolSettingChanged) Then m_boolSettingChanged = True
                ' The item is removed and added again because Add throws on an existing key; its
                ' key is the same, so the map order is unchanged.
                m_objHistoryViewItemsDefinition.Remove(index)
                m_objHistoryViewItemsDefinition.Add(index, tempObj)
                lngIndex += 1
            Next
            ' The user confirms only when something changed. Answering No aborts and redraws the
            ' grid from the stored table, which undoes the edits on screen.
            If m_boolSettingChanged Then
                If MessageBox.Show(msgContent, msgTitle, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                    AbortTransmit = True
                    ConvertDataFromStructureToDataTable(dg_table)
                End If
            Else
                ' Nothing changed, so there is nothing to send.
                AbortTransmit = True
            End If
        Catch ex As Exception
            ' Any error cancels the transmit without a message.
            AbortTransmit = True
        End Try
    End Sub
#End Region

#Region "ValueValidation"
    Public Overrides Sub ValueValidation(ByVal col_num As Integer, ByVal row_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
#End Region

#Region "Add Received Record to DB"
    Protected Overrides Sub AddReceivedRecordToDB()
        Dim index As HISTORY_VIEW_ITEMS
        Dim tempObj As HistoryViewItemsDefinition_Struct
        Dim tempHistoryViewItems As HISTORY_VIEW_ITEMS

        ' Clearing first means the table holds exactly one row after this call.
        m_dtObjTableDB.Clear()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()

        ' The last column position, held as an item so the loop can run over items.
        tempHistoryViewItems = m_strListDBTableColumnsNames.Count - 1
        For index = HISTORY_VIEW_ITEMS.GROWTH_DAY To tempHistoryViewItems
            tempObj = m_objHistoryViewItemsDefinition.Item(index)
            ' The column is named by the item's position in the list, and the value is the flag's
            ' enum name as text; ConvertDataFromStructureToDataTable and ConvertDBToDataStructure
            ' parse that text back.
            m_objTableRecordToAdd.Item(m_strListDBTableColumnsNames(index)) = tempObj.ItemSelected.ToString
        Next
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        Utilities.DisposeObject(m_objTableRecordToAdd)

    End Sub
#End Region

#Region "Convert DB to DataStructure"
    Private Sub ConvertDBToDataStructure()
        Dim index As Integer
        m_objHistoryViewItemsDefinition.Clear()
        m_objHistoryViewSelectedItems.Clear()
        m_strHistoryViewSelectedItemsNames.Clear()
        m_strHistoryViewSelectedItemsLanguageNames.Clear()
        ' Unlike the copy loops, this runs over every table column from position 0 and takes each
        ' item from its column name. A column name that is not an enum name makes Parse throw, and
        ' a repeated name makes Add throw.
        For index = 0 To m_dtObjTableDB.Columns.Count - 1
            m_objHistoryRecord = New HistoryViewItemsDefinition_Struct
            m_objHistoryRecord.ItemType = [Enum].Parse(GetType(HISTORY_VIEW_ITEMS), m_dtObjTableDB.Columns(index).ColumnName)
            ' Row 0 must exist. The stored YES_NO name is parsed and turned into its numeric
            ' value.
            m_objHistoryRecord.ItemSelected = Val([Enum].Parse(GetType(YES_NO), m_dtObjTableDB.Rows(0).Item(index)))
            m_objHistoryViewItemsDefinition.Add(m_objHistoryRecord.ItemType, m_objHistoryRecord)
            ' An item counts as selected here when that numeric value is 1.
            If CByte(m_objHistoryRecord.ItemSelected) = 1 Then

                'add here the item to the history view list
                m_strHistoryViewSelectedItemsNames.Add(m_objHistoryRecord.ItemType.ToString)
                m_strHistoryViewSelectedItemsLanguageNames.Add(Language("HistoryViewItem_" & m_objHistoryRecord.ItemType.ToString))
                m_objHistoryViewSelectedItems.Add(m_objHistoryRecord)
            End If

            Utilities.DisposeObject(m_objHistoryRecord)
        Next
    End Sub
#End Region

#Region "Get Item Group"
    Private Function GetItemGroup(ByVal Item As HISTORY_VIEW_ITEMS) As HISTORY_VIEW_ITEMS_GROUP
        ' The numeric ranges are tested first, so a named item whose value falls in 3 to 54 gets
        ' the range group. For example, 10 gives TEMPERATURE and 50 gives HUMIDITY.
        Select Case Item
            Case 3 To 48
                Return HISTORY_VIEW_ITEMS_GROUP.TEMPERATURE
            Case 49 To 54
                Return HISTORY_VIEW_ITEMS_GROUP.HUMIDITY
            Case HISTORY_VIEW_ITEMS.FEED_CON
                Return HISTORY_VIEW_ITEMS_GROUP.FEED
            Case HISTORY_VIEW_ITEMS.HISTORY_TIME
                Return HISTORY_VIEW_ITEMS_GROUP.TIME
            Case HISTORY_VIEW_ITEMS.WATER_CON
                Return HISTORY_VIEW_ITEMS_GROUP.WATER
            Case HISTORY_VIEW_ITEMS.WINDSPEED_AVG, HISTORY_VIEW_ITEMS.WINDSPEED_MAX
                Return HISTORY_VIEW_ITEMS_GROUP.WIND_SPEED
            Case HISTORY_VIEW_ITEMS.CO2_AVG, HISTORY_VIEW_ITEMS.CO2_MAX, HISTORY_VIEW_ITEMS.CO2_MIN
                Return HISTORY_VIEW_ITEMS_GROUP.CO2
            Case Else
                Return HISTORY_VIEW_ITEMS_GROUP.NUMBER
        End Select
    End Function
#End Region

End Class

''' <summary>
''' VBFixedArray(2) gives bounds 0 to 2, so the array has three elements. It stays Nothing until
''' Initialize allocates it with those same bounds.
''' </summary>
Structure HistoryFeed_struct
    <VBFixedArray(2)> Dim Daily_Feed() As Single

    Public Sub Initialize()
        ReDim Daily_Feed(2)
    End Sub
End Structure
