' Keeps the controller's list of history items, each with a selected flag and a type group, and
' moves it between the controller byte buffer, a one-row DataTable and a two-column grid.
' CopyData_ForReceive reads two bytes per item in the order of m_listStrHistoryViewItems, fills
' the name-keyed lookup and the selected-item lists, then writes the selections as the single DB
' row. CopyData_ForTransmit writes the same two bytes per item back from the lookup, so a receive
' or a TableDB load must come first. UpdateStruct reads the grid checkboxes and, after the user
' confirms a change, rewrites the lookup, the DB row and the saved database.
Imports DalnoMex
Imports Controller_406_Tables
Imports Controller_406_Tables.modConsts

Public Class HistoryViewItemsDefinition
    Inherits cPlatinumProHistoryTable
    ''' <summary>
    ''' Holds every item, selected or not, keyed by item name; keys must be unique, so it is cleared
    ''' before each refill.
    ''' </summary>
    Private m_objHistoryViewItemsDefinition As New SortedList(Of String, HistoryViewItemsDefinition_Struct)
    ''' <summary>
    ''' Only the selected items, in list order; filled only by CopyData_ForReceive and read by the
    ''' default Item property and the convertor setters.
    ''' </summary>
    Private m_objHistoryViewSelectedItems As New List(Of HistoryViewItemsDefinition_Struct)
    ''' <summary>
    ''' Runs parallel to the selected-item list, holding the same items' names in the same order.
    ''' </summary>
    Private m_strHistoryViewSelectedItemsNames As New List(Of String)
    ''' <summary>
    ''' Translated names for the same selected items, in the same order.
    ''' </summary>
    Private m_strHistoryViewSelectedItemsLanguageNames As New List(Of String)
    ''' <summary>
    ''' Set by UpdateStruct when any grid checkbox differs from the stored selection.
    ''' </summary>
    Private m_boolSettingChanged As Boolean = False
    Private m_objLanguge As LanguageCollection
    Sub New()
        _ShowColumnsHeader = True
        m_intTableCommandID = 45
        select_last_row = True
        m_boolReadTableSizeFromController = True 'Different than default Value
    End Sub

    ''' <summary>
    ''' The index counts only selected items, so index 0 is the first selected item, not the first
    ''' item in the full list.
    ''' </summary>
    Default Property Item(ByVal index As Integer) As HistoryViewItemsDefinition_Struct
        Get
            Return m_objHistoryViewSelectedItems(index)
        End Get
        Set(ByVal value As HistoryViewItemsDefinition_Struct)
        End Set

    End Property
    Public Overrides Property TableDB As System.Data.DataTable
        Get
            Return MyBase.TableDB
        End Get

        Set(ByVal value As System.Data.DataTable)
            ' A Nothing value leaves the current table and lookup unchanged.
            If value Is Nothing Then Exit Property
            MyBase.TableDB = value
            ' Rebuilds the lookup from row 0, so the assigned table needs at least one row.
            ConvertDBToDataStructure()
        End Set
    End Property
    ReadOnly Property SelectedItemsDefinitionList As List(Of HistoryViewItemsDefinition_Struct)
        Get
            Return m_objHistoryViewSelectedItems
        End Get
    End Property
    ''' <summary>
    ''' Both branches return the live lists, so a caller holding one sees it cleared and refilled by
    ''' the next receive.
    ''' </summary>
    ReadOnly Property SelectedItemsNamseList(Optional ByVal forDisplay As Boolean = False) As List(Of String)
        Get
            If forDisplay Then
                Return m_strHistoryViewSelectedItemsLanguageNames
            Else
                Return m_strHistoryViewSelectedItemsNames
            End If
        End Get
    End Property
    ''' <summary>
    ''' Only entries in the selected list are updated, not the lookup. Each matching record is
    ''' copied out, given the convertor and put back at the same index, so count and order stay
    ''' unchanged and the loop bound stays valid.
    ''' </summary>
    Public WriteOnly Property TempConvertor As modConsts.ValueConvertor
        Set(ByVal value As modConsts.ValueConvertor)
            Dim temp_record As HistoryViewItemsDefinition_Struct
            Dim i As Integer
            For i = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems(i).ItemTypeGroup
                    Case HISTORY_VIEW_ITEMS_GROUP.TEMPERATURE

                        temp_record = m_objHistoryViewSelectedItems(i)
                        temp_record.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(i)
                        m_objHistoryViewSelectedItems.Insert(i, temp_record)
                End Select
            Next
        End Set
    End Property
    ''' <summary>
    ''' Same copy-and-replace pattern as TempConvertor, applied to the FEED group.
    ''' </summary>
    Public WriteOnly Property FeedConvertor As modConsts.ValueConvertor
        Set(ByVal value As modConsts.ValueConvertor)
            Dim temp_record As HistoryViewItemsDefinition_Struct
            Dim i As Integer
            For i = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems(i).ItemTypeGroup
                    Case HISTORY_VIEW_ITEMS_GROUP.FEED

                        temp_record = m_objHistoryViewSelectedItems(i)
                        temp_record.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(i)
                        m_objHistoryViewSelectedItems.Insert(i, temp_record)
                End Select
            Next
        End Set
    End Property
    ''' <summary>
    ''' Same copy-and-replace pattern, applied to the TIME group.
    ''' </summary>
    Public WriteOnly Property TimeConvertor As modConsts.ValueConvertor
        Set(ByVal value As modConsts.ValueConvertor)
            Dim temp_record As HistoryViewItemsDefinition_Struct
            Dim i As Integer
            For i = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems(i).ItemTypeGroup
                    Case HISTORY_VIEW_ITEMS_GROUP.TIME
                        temp_record = m_objHistoryViewSelectedItems(i)
                        temp_record.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(i)
                        m_objHistoryViewSelectedItems.Insert(i, temp_record)
                End Select
            Next
        End Set
    End Property
    ''' <summary>
    ''' Same copy-and-replace pattern, applied to the WOD group.
    ''' </summary>
    Public WriteOnly Property WODConvertor As modConsts.ValueConvertor
        Set(ByVal value As modConsts.ValueConvertor)
            Dim temp_record As HistoryViewItemsDefinition_Struct
            Dim i As Integer
            For i = 0 To m_objHistoryViewSelectedItems.Count - 1
                Select Case m_objHistoryViewSelectedItems(i).ItemTypeGroup
                    Case HISTORY_VIEW_ITEMS_GROUP.WOD
                        temp_record = m_objHistoryViewSelectedItems(i)
                        temp_record.SetConvertor(value)
                        m_objHistoryViewSelectedItems.RemoveAt(i)
                        m_objHistoryViewSelectedItems.Insert(i, temp_record)
                End Select
            Next
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        IsHistoryTable = False

        ' The current language is set to English on the object returned by Language before any
        ' item names are translated.
        m_objLanguge = Language
        m_objLanguge.CurrentSelectedLanguage = Lang.L_en_En
        ' Each item is one selected byte plus one type-group byte, so 100 items give 200 bytes;
        ' the table is one record, so the record size and total size both equal this.
        struct_size = m_listStrHistoryViewItems.Count * 2    ' Every item takes 2 bytes
        m_strTableName = "History Setup"

        m_strListDBTableColumnsNames.Clear()
        ' DB column names equal the item names, which lets lookup keys and DataRow column names be
        ' used interchangeably.
        m_strListDBTableColumnsNames.AddRange(m_listStrHistoryViewItems)    ' Same as Db Column Names

        CreateHistoryDBTable()

        m_intRecordSize = struct_size
        m_intTotalTableDataSize = m_intRecordSize
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If data_direction = DalnoMex.DataDirection.FromControllerToPC Then
            CopyData_ForReceive()
        Else
            CopyData_ForTransmit()
        End If
    End Sub
    Private Sub CopyData_ForReceive()
        Dim selected As Byte
        Dim type_group As Byte
        ' Buffer reads start at position 1. Each item reads its selected byte and then its
        ' type-group byte, in the same order that transmit writes them.
        Dim ptr As Integer = 1
        Dim item_language_name As String = ""
        Dim i As Short = 0
        Dim counter As Integer = 1
        Dim temp_enumbre As String() = {"MIN", "AVG", "MAX"}
        m_boolReadingInProcess = False
        ' All four collections are cleared so that a second receive does not duplicate entries or
        ' hit a duplicate key in the lookup.
        m_objHistoryViewSelectedItems.Clear()
        m_strHistoryViewSelectedItemsNames.Clear()
        m_strHistoryViewSelectedItemsLanguageNames.Clear()
        m_objHistoryViewItemsDefinition.Clear()
        Try
            For i = 0 To m_listStrHistoryViewItems.Count - 1
                m_objHistoryRecord = New HistoryViewItemsDefinition_Struct
                ElementConverterA(conv_buf, selected, DalnoMex.DataDirection.FromControllerToPC, ptr)
                ElementConverterA(conv_buf, type_group, DalnoMex.DataDirection.FromControllerToPC, ptr)
                item_language_name = m_listStrHistoryViewItems(i)
                ' counter tracks the sensor number. For example, TEMP_1_MIN, TEMP_1_AVG and
                ' TEMP_1_MAX all become TEMP_SENSOR_<suffix> with "#" replaced by 1, and the MAX
                ' entry moves counter to 2. Sensor entries must therefore come in numeric order
                ' with MAX last; otherwise they fall to the plain lookup below.
                If m_listStrHistoryViewItems(i).Contains("TEMP_" & counter & "_") Then
                    item_language_name = "TEMP_SENSOR_" & m_listStrHistoryViewItems(i).Substring(m_listStrHistoryViewItems(i).LastIndexOf("_") + 1)
                    m_objHistoryRecord.ItemLanguageName = (Language("HistoryViewItem_" & item_language_name)).ToString.Replace("#", counter.ToString)
                    If item_language_name.Contains("MAX") Then counter += 1
                Else
                    m_objHistoryRecord.ItemLanguageName = Language("HistoryViewItem_" & item_language_name)
                End If

                m_objHistoryRecord.ItemName = m_listStrHistoryViewItems(i)
                m_objHistoryRecord.ItemSelected = selected
                m_objHistoryRecord.ItemTypeGroup = type_group
                m_objHistoryRecord.SetDivider()
                ' Only selected items go into the three selected lists, keeping them
                ' index-aligned.
                If m_objHistoryRecord.ItemSelected = YES_NO.YES Then
                    m_strHistoryViewSelectedItemsNames.Add(m_objHistoryRecord.ItemName)
                    m_strHistoryViewSelectedItemsLanguageNames.Add(m_objHistoryRecord.ItemLanguageName)
                    m_objHistoryViewSelectedItems.Add(m_objHistoryRecord)
                End If
                ' Every item enters the lookup, so transmit and the grid can find any name.
                m_objHistoryViewItemsDefinition.Add(m_listStrHistoryViewItems(i), m_objHistoryRecord)
            Next
            ' The single DB row is written only after the lookup holds all items.
            AddReceivedRecordToDB()
            DisposeObject(m_objHistoryRecord)
        Catch ex As Exception
            DisposeObject(m_objHistoryRecord)
            ' Only the inner message is kept in the new exception.
            Throw New Exception("Error On CopyData_ForReceive: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The lookup must contain every name in m_listStrHistoryViewItems; a missing key surfaces as
    ''' the wrapped exception.
    ''' </summary>
    Private Sub CopyData_ForTransmit()
        Dim i As Short
        Dim selected As Byte
        Dim type_group As Byte
        Dim ptr As Integer = 1
        Try
            m_boolReadingInProcess = False
            For i = 0 To m_listStrHistoryViewItems.Count - 1
                selected = m_objHistoryViewItemsDefinition(m_listStrHistoryViewItems(i)).ItemSelected
                type_group = m_objHistoryViewItemsDefinition(m_listStrHistoryViewItems(i)).ItemTypeGroup
                ElementConverterA(conv_buf, selected, DalnoMex.DataDirection.FromPCToController, ptr)
                ElementConverterA(conv_buf, type_group, DalnoMex.DataDirection.FromPCToController, ptr)
            Next
        Catch ex As Exception
            Throw New Exception("Error On CopyData_ForTransmit: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Column 0 shows the read-only translated name, and column 1 becomes a checkbox for selection.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_DataToCollect")

        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Select")
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnPresentation(1) = New DataGridViewCheckBoxCell
        Return True
    End Function
    ''' <summary>
    ''' Builds translated headers from the DB column names. For TEMP_3_AVG, the numeric part "3"
    ''' replaces "#" in the TEMP_SENSOR_AVG text; for other names, "#" is replaced with an empty
    ''' string. Unlike receive, the sensor number comes from the name itself, not from a counter.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumns()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        Dim col_name As String = ""
        Dim temp_new_name As String = ""
        Dim temp_ptr As String = ""
        For i As Integer = 0 To m_strListDBTableColumnsNames.Count - 1
            temp_ptr = ""
            col_name = m_strListDBTableColumnsNames(i)
            If col_name.Contains("TEMP_") Then
                If IsNumeric(col_name.Split("_")(1)) Then
                    temp_ptr = col_name.Split("_")(1)
                    col_name = "TEMP_SENSOR_" & m_strListDBTableColumnsNames(i).Substring(m_strListDBTableColumnsNames(i).LastIndexOf("_") + 1)

                End If
            End If
            temp_new_name = (Language("HistoryViewItem_" & col_name)).ToString.Replace("#", temp_ptr)
            m_strListLanguageColumnsNames.Add(temp_new_name)
        Next
        ' The keyed list is cleared at the top, so this Add meets no existing key.
        If Not String.IsNullOrEmpty(m_strTableName) Then m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
    ''' <summary>
    ''' The grid is transposed relative to the DB: one row per item and two columns, whereas the DB
    ''' holds one row with a column per item.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = m_listStrHistoryViewItems.Count
        m_intTableTotalColumns = 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Short
        dg_table.AcceptChanges()
        ' An empty DB table gets its row built from the lookup first, so Rows(0) below exists.
        If m_dtObjTableDB.Rows.Count = 0 Then
            UpdateDBChanges()
        End If

        For i = 0 To m_listStrHistoryViewItems.Count - 1
            m_objHistoryRecord = m_objHistoryViewItemsDefinition(m_listStrHistoryViewItems(i))
            dg_table(i, 0) = m_objHistoryRecord.ItemLanguageName
            ' The checkbox value comes from DB row 0, column i, not from the lookup. Stored text
            ' such as the YES name parses to YES_NO.YES and shows as 1; any other value shows as
            ' 0.
            dg_table(i, 1) = IIf(CType([Enum].Parse(GetType(YES_NO), m_dtObjTableDB.Rows(0).Item(i)), YES_NO) = YES_NO.YES, 1, 0)
        Next
    End Sub
    ''' <summary>
    ''' The first pass only compares grid checkboxes with stored selections to decide whether to ask
    ''' the user. The second pass, run after a Yes, writes each selection into the lookup by
    ''' removing the entry and re-adding it under the same key.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Short
        Dim message As String = Language("PP_History_Setup_Msg0") & vbCrLf & Language("PP_History_Setup_Msg1")
        Dim caption As String = Language("Menu_Item_57")
        Try
            Dim m_objTempHistoryRecord As HistoryViewItemsDefinition_Struct
            Dim selection_bkp As YES_NO   ' For Backup purposes
            m_boolSettingChanged = False
            For i = 0 To m_listStrHistoryViewItems.Count - 1
                m_objTempHistoryRecord = m_objHistoryViewItemsDefinition(m_listStrHistoryViewItems(i))
                selection_bkp = m_objTempHistoryRecord.ItemSelected
                ' The cell is compared as the text "True", so any other value counts as not
                ' selected.
                If dg_table(i, 1).ToString = "True" Then
                    m_objTempHistoryRecord.ItemSelected = YES_NO.YES
                Else
                    m_objTempHistoryRecord.ItemSelected = YES_NO.NO
                End If
                ' The flag is cleared at the start of each update and raised here, so one differing
                ' row is enough to ask for confirmation.
                If selection_bkp <> m_objTempHistoryRecord.ItemSelected And m_boolSettingChanged = False Then
                    m_boolSettingChanged = True
                End If
            Next
            If m_boolSettingChanged Then
                ' Answering No cancels the transmit and refills the grid from the DB row,
                ' discarding the user's checkbox edits.
                If MessageBox.Show(message, caption, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                    AbortTransmit = True
                    ConvertDataFromStructureToDataTable(dg_table)
                    PrepareGridForDisplay(dg_display)
                Else
                    For i = 0 To m_listStrHistoryViewItems.Count - 1
                        m_objTempHistoryRecord = m_objHistoryViewItemsDefinition(m_listStrHistoryViewItems(i))
                        selection_bkp = m_objTempHistoryRecord.ItemSelected
                        m_objHistoryViewItemsDefinition.Remove(m_listStrHistoryViewItems(i))
                        If dg_table(i, 1).ToString = "True" Then
                            m_objTempHistoryRecord.ItemSelected = YES_NO.YES
                        Else
                            m_objTempHistoryRecord.ItemSelected = YES_NO.NO
                        End If
                        If selection_bkp <> m_objTempHistoryRecord.ItemSelected And m_boolSettingChanged = False Then
                            m_boolSettingChanged = True
                        End If
                        m_objHistoryViewItemsDefinition.Add(m_listStrHistoryViewItems(i), m_objTempHistoryRecord)
                    Next
                    ' The lookup is written first, then the DB row is rebuilt from it, and then
                    ' the database is saved.
                    UpdateDBChanges()
                    SaveHistoryTableDatabase()
                End If
            Else
                ' When no selection changed, nothing is sent.
                AbortTransmit = True
            End If
        Catch ex As Exception
            ' Any failure cancels the transmit rather than propagating.
            AbortTransmit = True
        End Try
    End Sub
    ''' <summary>
    ''' Counts every checked row in the grid; above 125, it unchecks the row just edited. For
    ''' example, checking a 126th item shows the message and clears that cell.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal col_num As Integer, ByVal row_num As Integer, ByRef dg_table As datagridTable)
        Dim i As Short
        Dim selected_item_count As Short = 0
        Dim temp_rec As HistoryViewItemsDefinition_Struct
        For i = 0 To m_listStrHistoryViewItems.Count - 1
            temp_rec = m_objHistoryViewItemsDefinition(m_listStrHistoryViewItems(i))
            If dg_table(i, 1).ToString = "True" Then
                selected_item_count += 1
            End If
        Next
        If selected_item_count > 125 Then
            MessageBox.Show("You have Marked " & selected_item_count & " Fields , Max Fields Allowed 125")
            dg_table(row_num, 1) = YES_NO.NO
        End If

    End Sub
    ''' <summary>
    ''' The table is kept to one row: the existing row 0 is removed and a fresh row built from the
    ''' lookup is added.
    ''' </summary>
    Private Sub UpdateDBChanges()
        Dim row As DataRow = m_dtObjTableDB.NewRow
        Dim i As Short
        Dim temp_rec As HistoryViewItemsDefinition_Struct
        If m_dtObjTableDB.Rows.Count > 0 Then
            m_dtObjTableDB.Rows.RemoveAt(0)
        End If
        For i = 0 To m_listStrHistoryViewItems.Count - 1
            temp_rec = m_objHistoryViewItemsDefinition(m_listStrHistoryViewItems(i))
            row(m_listStrHistoryViewItems(i)) = (temp_rec.ItemSelected).ToString

        Next
        m_dtObjTableDB.Rows.Add(row)

    End Sub
    ''' <summary>
    ''' Clear drops all rows, so the table ends with exactly the one received record. Lookup keys
    ''' are read through the DB column names, which match the item names.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        Dim temp_rec As HistoryViewItemsDefinition_Struct
        Dim i As Short

        m_dtObjTableDB.Clear()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        For i = 0 To m_strListDBTableColumnsNames.Count - 1
            temp_rec = m_objHistoryViewItemsDefinition(m_strListDBTableColumnsNames(i))
            m_objTableRecordToAdd(m_strListDBTableColumnsNames(i)) = (temp_rec.ItemSelected).ToString
        Next
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DisposeObject(m_objTableRecordToAdd)
    End Sub
    ''' <summary>
    ''' Reads row 0, so at least one row is required. The key comes from
    ''' m_strListDBTableColumnsNames(i) while ItemName comes from the DataTable column, so both must
    ''' be in the same order. Only the name and the selected flag are restored.
    ''' </summary>
    Private Sub ConvertDBToDataStructure()
        Dim i As Integer
        m_objHistoryViewItemsDefinition.Clear()
        For i = 0 To m_dtObjTableDB.Columns.Count - 1
            m_objHistoryRecord = New HistoryViewItemsDefinition_Struct
            m_objHistoryRecord.ItemName = m_dtObjTableDB.Columns(i).ColumnName
            ' Parsing the stored text gives the YES_NO member, and Val turns it into its numeric
            ' value for ItemSelected.
            m_objHistoryRecord.ItemSelected = Val([Enum].Parse(GetType(YES_NO), m_dtObjTableDB.Rows(0).Item(i)))
            m_objHistoryViewItemsDefinition.Add(m_strListDBTableColumnsNames(i), m_objHistoryRecord)
            DisposeObject(m_objHistoryRecord)
        Next
    End Sub

End Class
