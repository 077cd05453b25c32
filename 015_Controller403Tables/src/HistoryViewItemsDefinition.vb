' Maps a controller's history-setup block between the device buffer, a one-row DataTable and a
' two-column grid. The block holds one selected flag and one type-group byte per history item. A
' receive decodes the buffer pairs into a SortedList keyed by item, and into three parallel lists
' that hold only the selected items. It then writes the flags into the table row, while setting
' TableDB instead rebuilds the keyed list from that row. A transmit encodes the keyed list back in
' the same item order, so the list must first hold every item from GROWTH_DAY to LEVEL. Grid edits
' go into the keyed list, and only a confirmed change rewrites and saves the row.
Imports SolnoLio
Imports DalnoMex.enGeneral
Imports DalnoMex
Imports DalnoMex.General
Imports DalnoMex.Utilities
Imports Ralsator.modDeclares
Imports Ralsator
Imports Ralsator.modConsts
Imports Ralsator.modMath
Imports Ralsator.modFiles

''' <summary>
''' Keeps the controller's history-log choices, one selected flag per HISTORY_VIEW_ITEMS value from
''' GROWTH_DAY to LEVEL, in step with the device buffer, the grid and the one-row DataTable.
''' </summary>
Public Class HistoryViewItemsDefinition
    'History - Setup
    Inherits cHistoryTable


    'history setup
    Private m_objHistoryViewItemsDefinition As New SortedList(Of modConsts.HISTORY_VIEW_ITEMS, _
                                                               HistoryViewItemsDefinition_Struct)

    ''' <summary>
    ''' Holds only the items whose flag arrived as yes, in enum order. It is filled only by
    ''' CopyData_ForReceive, so it does not follow grid edits until the next receive.
    ''' </summary>
    Private m_objHistoryViewSelectedItems As New List(Of HistoryViewItemsDefinition_Struct)
    ''' <summary>
    ''' Enum names and translated names of the same selected items are added together with that
    ''' list, so one index means one item in all three.
    ''' </summary>
    Private m_strHistoryViewSelectedItemsNames As New List(Of String)
    Private m_strHistoryViewSelectedItemsLanguageNames As New List(Of String)
    ''' <summary>
    ''' Latches to true in UpdateStruct once any flag differs from its stored value, and decides
    ''' whether the user is asked to confirm.
    ''' </summary>
    Private m_boolSettingChanged As Boolean = False
    Private m_objLanguge As LanguageCollection


    Sub New()
        MyBase.New()
        Me._ShowColumnsHeader = True
        Me.struct_size = 102
        m_strTableName = "History Setup"
        m_strListDBTableColumnsNames.Clear()
        ' DB columns are the enum names without BROWSER_ITEMS. Code below indexes this list by
        ' enum value, so the list index must equal the enum value for every item up to LEVEL.
        m_strListDBTableColumnsNames.AddRange([Enum].GetNames(GetType(modConsts.HISTORY_VIEW_ITEMS)))
        m_strListDBTableColumnsNames.Remove(modConsts.HISTORY_VIEW_ITEMS.BROWSER_ITEMS.ToString)
        CreateHistoryDBTable()
        Me.select_last_row = True
        Me.m_intRecordSize = Me.struct_size
        m_intTableCommandID = &H2D
        Me.m_boolUseGraph = False
    End Sub

    Default Property Item(ByVal index As Integer) As HistoryViewItemsDefinition_Struct
        Get
            ' The index counts selected items only, not enum values, and an index past the end
            ' throws ArgumentOutOfRangeException.
            Return m_objHistoryViewSelectedItems.Item(index)
        End Get
        Set(value As HistoryViewItemsDefinition_Struct)
        End Set
    End Property

    Public Overrides Property TableDB() As DataTable
        Get
            Return MyBase.TableDB
        End Get
        Set(value As DataTable)
            ' Nothing is ignored, so the current table and keyed list stay as they are; any other
            ' table rebuilds the keyed list from its first row.
            If value Is Nothing Then Exit Property
            MyBase.TableDB = value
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
            If forDisplay Then
                ' These lists have the same order and count, since CopyData_ForReceive fills them
                ' together.
                Return m_strHistoryViewSelectedItemsLanguageNames
            Else
                Return m_strHistoryViewSelectedItemsNames
            End If
        End Get
    End Property

    Public WriteOnly Property TempConvertor() As modConsts.ValueConvertor
        Set(value As modConsts.ValueConvertor)

            ' Each selected temperature-group item is copied out, given the convertor, and put
            ' back at the same index, so the order and count of the list stay the same. Only the
            ' selected-items list changes, not the keyed list, and a receive builds new records,
            ' so the convertor must be set again after each receive.
            Dim tempItem As New HistoryViewItemsDefinition_Struct
            For i% = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems.Item(i%).ItemTypeGroup
                    Case modConsts.HISTORY_VIEW_ITEMS_GROUP.TEMPERATURE
                        tempItem = m_objHistoryViewSelectedItems.Item(i%)
                        tempItem.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(i%)
                        m_objHistoryViewSelectedItems.Insert(i%, tempItem)
                    Case Else

                End Select
            Next
        End Set
    End Property
    ''' <summary>
    ''' Does the same pass as TempConvertor, applied to FEED-group items.
    ''' </summary>
    Public WriteOnly Property FeedConvertor() As modConsts.ValueConvertor
        Set(value As modConsts.ValueConvertor)

            Dim tempItem As New HistoryViewItemsDefinition_Struct
            For i% = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems.Item(i%).ItemTypeGroup
                    Case modConsts.HISTORY_VIEW_ITEMS_GROUP.FEED
                        tempItem = m_objHistoryViewSelectedItems.Item(i%)
                        tempItem.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(i%)
                        m_objHistoryViewSelectedItems.Insert(i%, tempItem)
                    Case Else

                End Select
            Next
        End Set
    End Property

    ''' <summary>
    ''' Does the same pass as TempConvertor, applied to TIME-group items.
    ''' </summary>
    Public WriteOnly Property TimeConvertor() As modConsts.ValueConvertor
        Set(value As modConsts.ValueConvertor)

            Dim tempItem As New HistoryViewItemsDefinition_Struct
            For i% = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems.Item(i%).ItemTypeGroup
                    Case modConsts.HISTORY_VIEW_ITEMS_GROUP.TIME
                        tempItem = m_objHistoryViewSelectedItems.Item(i%)
                        tempItem.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(i%)
                        m_objHistoryViewSelectedItems.Insert(i%, tempItem)
                    Case Else

                End Select
            Next
        End Set
    End Property

    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' No history table: one record, read whole as any table (conv_buf from 1, as it is sent).
        IsHistoryTable = False
        m_objLanguge = Me.Language
        m_objLanguge.CurrentSelectedLanguage = Lang.English
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If data_direction = DataDirection.Receive Then ' from module to software
            CopyData_ForReceive()
        Else
            CopyData_ForTransmit()
        End If
    End Sub

    Private Sub CopyData_ForReceive()
        Dim obj As modConsts.HISTORY_VIEW_ITEMS
        Dim item_selected As Byte
        Dim item_type_group As Byte
        ' Starts at 1 to match the transmit side; the same variable goes to every read, and this
        ' method never changes it.
        Dim offset As Integer = 1

        m_boolReadingInProcess = False
        ' All four collections are cleared, so a receive never mixes with the last one and the
        ' SortedList Add below cannot meet a duplicate key.
        m_objHistoryViewSelectedItems.Clear()
        m_strHistoryViewSelectedItemsNames.Clear()
        m_strHistoryViewSelectedItemsLanguageNames.Clear()
        m_objHistoryViewItemsDefinition.Clear()
        Try
            ' Assumes the enum values from GROWTH_DAY to LEVEL are contiguous, since every
            ' step reads one buffer pair.
            For obj = modConsts.HISTORY_VIEW_ITEMS.GROWTH_DAY To modConsts.HISTORY_VIEW_ITEMS.LEVEL

                m_objHistoryRecord = New HistoryViewItemsDefinition_Struct


                ' Each item takes two reads in this order, selected flag then type group, which is
                ' the order the transmit side writes.
                ElementConverterA(conv_buf, item_selected, DataDirection.Receive, offset)
                ElementConverterA(conv_buf, item_type_group, DataDirection.Receive, offset)
                Dim itemLanguageName As String
                ' Values 6 to 32 share one translation key per three-character suffix. For a name
                ' ending in _MAX that contains the digits 2 and 1, the key is
                ' HistoryViewItem_TEMP_SENSOR_MAX and each # in the text becomes 21.
                If obj >= 6 And obj <= 32 Then
                    Dim ItemName = obj.ToString
                    Dim digitsStr = New String(ItemName.Where(AddressOf Char.IsDigit).ToArray())

                    itemLanguageName = Language.Item("HistoryViewItem_" & "TEMP_SENSOR_" & obj.ToString.Substring(obj.ToString.Length - 3)).ToString.Replace("#", digitsStr)
                Else
                    itemLanguageName = Language.Item("HistoryViewItem_" & obj.ToString)
                End If

                'now copy the element to the real place in structure
                m_objHistoryRecord.ItemType = obj
                m_objHistoryRecord.ItemLanguageName = itemLanguageName
                m_objHistoryRecord.ItemName = obj.ToString
                m_objHistoryRecord.ItemSelected = item_selected
                m_objHistoryRecord.ItemTypeGroup = item_type_group
                m_objHistoryRecord.SetDivider()

                ' Only yes items go into the three selected lists, while every item, selected or
                ' not, goes into the keyed list.
                If m_objHistoryRecord.ItemSelected = YES_NO.yes Then
                    m_strHistoryViewSelectedItemsNames.Add(m_objHistoryRecord.ItemName)
                    m_strHistoryViewSelectedItemsLanguageNames.Add(m_objHistoryRecord.ItemLanguageName)
                    m_objHistoryViewSelectedItems.Add(m_objHistoryRecord)
                End If
                m_objHistoryViewItemsDefinition.Add(obj, m_objHistoryRecord)
                DisposeObject(m_objHistoryRecord)

            Next
            ' The full flag set is then written as the table's single row.
            AddReceivedRecordToDB()
        Catch ex As Exception
            DisposeObject(m_objHistoryRecord)
            ' Any failure is rethrown with the method name placed before the original message.
            Throw New Exception("Error On CopyData_ForReceive: " & ex.Message)
        End Try

        Return
    End Sub

    Private Sub CopyData_ForTransmit()
        Dim obj As modConsts.HISTORY_VIEW_ITEMS
        Dim item_selected As Byte
        Dim item_type_group As Byte
        Dim offset As Integer = 1

        Try
            m_boolReadingInProcess = False
            For obj = modConsts.HISTORY_VIEW_ITEMS.GROWTH_DAY To modConsts.HISTORY_VIEW_ITEMS.LEVEL
                ' Each item is looked up by its own enum value, and a key missing from the keyed
                ' list throws and is rethrown below. ItemTypeGroup is filled only by a receive;
                ' after a TableDB rebuild it holds whatever a new record holds.
                item_selected = m_objHistoryViewItemsDefinition.Item(CType(Val(obj), modConsts.HISTORY_VIEW_ITEMS)).ItemSelected
                item_type_group = m_objHistoryViewItemsDefinition.Item(CType(Val(obj), modConsts.HISTORY_VIEW_ITEMS)).ItemTypeGroup

                ElementConverterA(conv_buf, item_selected, DataDirection.Transmit, offset)
                ElementConverterA(conv_buf, item_type_group, DataDirection.Transmit, offset)
            Next
        Catch ex As Exception
            Throw New Exception("Error On CopyData_ForTransmit: " & ex.Message)
        End Try

        Return
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Column 0 shows the item labels, read-only and 200 wide, and column 1 shows a centred
        ' check box 60 wide.
        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language.Item("PP_DataToCollect")
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language.Item("PP_Select")
        dg_display.TheDataGrid.Columns.Item(0).Width = 200
        dg_display.TheDataGrid.Columns.Item(1).Width = 60
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.ColumnPresentation(1) = New DataGridViewCheckBoxCell


        Return True
    End Function


    Protected Overrides Sub SetLanguageColumns()
        Dim i As Integer

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        For i = 0 To m_strListDBTableColumnsNames.Count - 1
            ' Each key is HistoryViewItem_ plus the column name, with no sensor-suffix handling,
            ' and the list is stored under the table name.
            m_strListLanguageColumnsNames.Add(Language.Item("HistoryViewItem_" & m_strListDBTableColumnsNames.Item(i)))
        Next

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub


    Public Overrides Sub SetRowsAndColsNum()
        ' Rows are indexed directly by enum value, so LEVEL + 1 rows cover indices 0 to
        ' LEVEL.
        m_intTableTotalRows = modConsts.HISTORY_VIEW_ITEMS.LEVEL + 1
        m_intTableTotalColumns = 2
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim obj As modConsts.HISTORY_VIEW_ITEMS

        ' Rows are filled from the table's first row, not from the keyed list, so after a
        ' cancelled edit the grid returns to the last stored values.
        For obj = modConsts.HISTORY_VIEW_ITEMS.GROWTH_DAY To modConsts.HISTORY_VIEW_ITEMS.LEVEL
            If obj >= 6 And obj <= 32 Then
                Dim ItemName = obj.ToString
                Dim digitsStr = New String(ItemName.Where(AddressOf Char.IsDigit).ToArray())

                ' The suffix is the item name's last three characters (MIN, AVG, MAX); the column
                ' list is not read here, since the display's dispose has emptied it before a send.
                dg_table(obj, 0, -1) = Language.Item("HistoryViewItem_" & "TEMP_SENSOR_" & obj.ToString.Substring(obj.ToString.Length - 3)).ToString.Replace("#", digitsStr)
            Else
                dg_table(obj, 0, -1) = Language.Item("HistoryViewItem_" & obj.ToString)

            End If

            ' The cell is read by a column index equal to the enum value. Enum.Parse accepts the
            ' stored text as either the member name or its number, and only yes becomes True.
            dg_table(obj, 1, -1) = IIf([Enum].Parse(GetType(DalnoMex.YES_NO), m_dtObjTableDB.Rows(0).Item(obj)) = YES_NO.yes, True, False)


        Next

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim obj As modConsts.HISTORY_VIEW_ITEMS
        Dim strMsg As String = Language.Item("PP_History_Setup_Msg0") + vbNewLine + Language.Item("PP_History_Setup_Msg1")

        Dim title As String = Language.Item("Menu_Item_57")
        Dim new_record As HistoryViewItemsDefinition_Struct
        Dim item_selected As DalnoMex.YES_NO

        Try
            m_boolSettingChanged = False

            For obj = modConsts.HISTORY_VIEW_ITEMS.GROWTH_DAY To modConsts.HISTORY_VIEW_ITEMS.LEVEL
                ' The current record is copied and its old flag kept; the copy then takes the
                ' grid's flag and is stored back under the same key.
                new_record = m_objHistoryViewItemsDefinition.Item(obj)
                item_selected = new_record.ItemSelected
                m_objHistoryViewItemsDefinition.Remove(obj)

                ' A checked cell gives "True"; any other value, including an empty cell, counts as
                ' no.
                If (dg_table(obj, 1, -1).ToString = "True") Then
                    new_record.ItemSelected = YES_NO.yes
                Else
                    new_record.ItemSelected = YES_NO.no
                End If

                If (Not (item_selected = new_record.ItemSelected)) And (m_boolSettingChanged = False) Then m_boolSettingChanged = True

                m_objHistoryViewItemsDefinition.Add(obj, new_record)

            Next

            ' The user is asked only when at least one flag changed. No cancels the send and
            ' refills the grid from the unchanged table row, while Yes rewrites the row and saves
            ' it. With no change, the send is cancelled without a prompt.
            If m_boolSettingChanged Then
                If MessageBox.Show(strMsg, title, MessageBoxButtons.YesNo) = DialogResult.No Then
                    AbortTransmit = True
                    ConvertDataFromStructureToDataTable(dg_table)
                Else

                    UpdateDBChanges()
                    SaveHistoryTableDatabase()

                End If
            Else
                AbortTransmit = True
            End If

        Catch ex As Exception
            ' Any failure here, such as a missing key or an empty table, cancels the send.
            AbortTransmit = True
        End Try

        Return
    End Sub

    Public Overrides Sub ValueValidation(ByVal col_num As Integer, ByVal row_num As Integer, ByRef dg_table As datagridTable)
    End Sub

    Private Sub UpdateDBChanges()
        Dim obj As modConsts.HISTORY_VIEW_ITEMS
        Dim new_record As HistoryViewItemsDefinition_Struct
        ' The new row is made before row 0 is removed, and RemoveAt(0) throws on an empty table,
        ' which UpdateStruct turns into a cancelled send.
        Dim l_newRow As DataRow = m_dtObjTableDB.NewRow

        m_dtObjTableDB.Rows.RemoveAt(0)
        For obj = modConsts.HISTORY_VIEW_ITEMS.GROWTH_DAY To modConsts.HISTORY_VIEW_ITEMS.LEVEL
            new_record = m_objHistoryViewItemsDefinition.Item(obj)
            ' Columns are found by enum name, and the stored text is what
            ' ConvertDataFromStructureToDataTable parses back.
            l_newRow.Item(obj.ToString) = new_record.ItemSelected.ToString
        Next

        m_dtObjTableDB.Rows.Add(l_newRow)
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        Dim obj As modConsts.HISTORY_VIEW_ITEMS
        ' Takes the last column index as an enum value. For example, a list of 40 names gives 39,
        ' which equals LEVEL when list index and enum value match as the constructor requires.
        Dim total_record_elements As modConsts.HISTORY_VIEW_ITEMS = CType(m_strListDBTableColumnsNames.Count - 1, modConsts.HISTORY_VIEW_ITEMS)
        Dim new_record As HistoryViewItemsDefinition_Struct
        m_dtObjTableDB.Clear()

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        For obj = modConsts.HISTORY_VIEW_ITEMS.GROWTH_DAY To total_record_elements
            new_record = m_objHistoryViewItemsDefinition.Item(obj)
            ' The column is chosen by list index, so it lines up with the item only while index
            ' and enum value agree; every item up to that value must be in the keyed list.
            m_objTableRecordToAdd(m_strListDBTableColumnsNames.Item(obj)) = new_record.ItemSelected.ToString
        Next

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DisposeObject(m_objTableRecordToAdd)
    End Sub

    Private Sub ConvertDBToDataStructure()
        Dim i As Integer

        ' The keyed list is rebuilt only from the table's columns, so an item with no column has
        ' no entry, and a later transmit then fails on it.
        m_objHistoryViewItemsDefinition.Clear()

        For i = 0 To m_dtObjTableDB.Columns.Count - 1
            m_objHistoryRecord = New HistoryViewItemsDefinition_Struct

            ' Each column name must be an enum name, or Enum.Parse throws, and the first row must
            ' exist.
            m_objHistoryRecord.ItemType = [Enum].Parse(GetType(modConsts.HISTORY_VIEW_ITEMS), m_dtObjTableDB.Columns(i).ColumnName)
            ' The stored text is parsed to YES_NO and converted to its number.
            m_objHistoryRecord.ItemSelected = Val([Enum].Parse(GetType(DalnoMex.YES_NO), m_dtObjTableDB.Rows(0).Item(i)))
            ' Only ItemType and ItemSelected are set here; names, group and divider stay as a new
            ' record holds them until the next receive.
            m_objHistoryViewItemsDefinition.Add(CType(m_objHistoryRecord.ItemType, modConsts.HISTORY_VIEW_ITEMS), m_objHistoryRecord)

            DisposeObject(m_objHistoryRecord)
        Next

        Return
    End Sub

End Class
