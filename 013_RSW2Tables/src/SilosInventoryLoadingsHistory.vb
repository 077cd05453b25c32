Option Explicit On
Imports System.Windows.Forms
Imports DalnoMex
Imports ZalviNo
Imports Dundas.Charting.WinControl


#Region "Silo1"

'class for holding Silo1 bin inventory data.
Public Class HistoryLoadingSilo1 : Inherits cRSWHistoryTable
#Region "Struct"

    ''' <summary>
    ''' The field order and widths mirror one controller record. The fields add up to 4+2+2+2+2
    ''' = 12 bytes, so reordering or retyping a field changes both the size and the parse in
    ''' CopyData.
    ''' </summary>
    Protected Structure Silo1Loading_Struct

        Dim Clock As UInt32 '0    unsigned int clock;
        Dim RecordIndex As UInt16 '4    unsigned short        record_index;
        Dim GrowthDay As Int16 '6    unsigned short        growth_day;
        Dim Loading As Int16 '8    W_num        loading;
        Dim Inventory As Int16 '10    W_num        inventory;

    End Structure

#End Region

#Region "Fields"  'declarations

    Protected m_intOffset As Integer

#Region "template"

#End Region '  'template

#End Region '  'declarations

#Region "Public Constructors"
    ''' <summary>
    ''' m_strTableName is also the key under which SetLanguageColumns stores the header list.
    ''' m_intTableCommandID differs per silo: 64 here and 65 for Silo 2.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        _ShowColumnsHeader = True

        'm_strTableName relates to the unit Key found in the languages file:
        'for example:if key is set as 'table units management Fan unit 1' than
        'in lang file in tag Breeder_Table__extract
        'there is a key: Breeder_Breeder_unit_#1 which under it the table name is set.

        m_strTableName = "Silo 1 Loading and Inventory"

        'relevant for tables with presentCurrentRecord property=false
        'if set to true only data of the last(current) record is displayed
        'in other cases entire table with all accumulated records is displayed.
        select_last_row = True

        'RSWID value used as key to the table on drawer object for executing command. 
        'v select command for example.
        m_intTableCommandID = 64

    End Sub

#End Region '  'public constructors

#Region "Methods"


    'initialize table
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        'Used for initializing the table protperties or any object
        'or protperty to be used alook from the object creation process thorough this method

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'create the list of keys held together with the DBTable columns names
        'NOTE: this is the primary key used with the language file for getting
        'the column names as they were meant to be seen in the data grid.
        '    'This list together with the column names are the basis for the 
        '    'URDB.DBtable function, as it supplies the base for the URDB table
        '    'this list is set according to PC ready properties.
        With m_strListDBTableColumnsNames
            ' This list must be filled before SetLanguageColumns runs, since it builds one
            ' header per entry here.
            .AddRange({"Date", "Inventory", "Loading"})
        End With

        'calculate the size of the struct for data copying.
        m_objHistoryRecord = New Silo1Loading_Struct
        ' The size is measured on a throwaway instance. The fields give 12 bytes, which
        ' becomes m_intRecordSize.
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        Utilities.DisposeObject(m_objHistoryRecord)

        'create the empty history DB table and add columns such:
        CreateHistoryDBTable()

        m_intRecordSize = struct_size

        'set keys for db columns
        'the names of the table are taken from the languages file according to the language code 
        'defined in the mother class
        SetLanguageColumns()

    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()

        'this information is generic for all tables but some specific info should be added by the user 
        'on the desired table/object
        m_objQueueRecord = (m_objRecordsQueue.Dequeue)
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow


        '    'everything should be copied here record by record  from the queue
        '    'to the DB
        m_objTableRecordToAdd("RecordIndex") = (m_objQueueRecord.RecordIndex) 'to be used as an index since it can not be changed  as the clock
        ' Val parses the stored value back to a Double for the list of added indexes.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        ' RecordIndex and GrowthDay are not in the column-name list, so the row must already
        ' have these columns or the DataRow indexer throws.
        m_objTableRecordToAdd("GrowthDay") = (m_objQueueRecord.GrowthDay) 'to be used as an index since it can not be changed  as the clock
        m_objTableRecordToAdd("Date") = Utilities.FromDosTimeFormatToTime(CLng(m_objQueueRecord.Clock), CType(2, Date_Part))

        ' The raw Int16 weight is converted to view units and rounded to a whole-number
        ' string, so 1234.6 becomes "1235". The column holds text, not a number.
        m_objTableRecordToAdd("Inventory") = String.Format("{0:0}", WeightToViewNoFormat(CSng(m_objQueueRecord.Inventory)))

        m_objTableRecordToAdd("Loading") = String.Format("{0:0}", WeightToViewNoFormat(CSng(m_objQueueRecord.Loading)))

        'add a record in the table
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)

    End Sub


    Protected Overrides Sub SetLanguageColumns()

        ' Silo 2 uses the same prefix, so both tables get identical column headers.
        Dim strColumnName As String = "RSW2_His_Breeder_SiloInventory_col"
        'set the keys for the coming table columns starting with the first column name in m_strKeyListDBTableColumnsNames
        'set language columns name by the language and get the column names saved in the db table

        m_strListLanguageColumnsNames.Clear()
        ' Both lists are cleared first so that a second call rebuilds the headers instead of
        ' appending to them and re-adding the table-name key.
        m_strKeyListLanguageColumnsNames.Clear()

        ' Each key is strColumnName plus the position, from
        ' "RSW2_His_Breeder_SiloInventory_col0" to "col2". The language file entries must
        ' therefore follow the order Date, Inventory, Loading.
        For I As Integer = 0 To m_strListDBTableColumnsNames.Count - 1

            'add the columns  one by one with languageobject.
            m_strListLanguageColumnsNames.Add(Language(strColumnName & CStr(I)).ToString())

        Next

        'build the dictionary to be used with language object

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub


    'copy received data to the structure according to the previously sorted fealds in ascending manner of bytes set by the MC
    'and according to the type specified
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' byte_index is shared by every read in the block and is not reset between records.
        ' Because it is an Int16, a block can span at most 32767 bytes, which is 2730 whole
        ' 12-byte records.
        Dim byte_index As Int16 = 0 'represents the first byte index in conv_buf
        Try
            'the last param indicates whether the data is in big endian format

            For record_index As Int16 = 0 To m_intNofRecordsInBlock - 1

                'do not dispose this object.it is disposed within this function.
                'not recreating this object here will cause data duplication
                m_objHistoryRecord = New Silo1Loading_Struct

                ' These five reads must keep the order of the struct fields, which is the byte
                ' order of one record in conv_buf: Clock at 0, RecordIndex at 4, GrowthDay at
                ' 6, Loading at 8 and Inventory at 10.
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Clock, data_direction, byte_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, byte_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, byte_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Loading, data_direction, byte_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Inventory, data_direction, byte_index, IsBigEndian)

                ' After the loop this holds the RecordIndex of the last record in the block.
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex 'to be compared with the readPC

                'enqueue the record into the queue to be added to the DB.
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)

                Utilities.DisposeObject(m_objHistoryRecord)

            Next
        Catch ex As Exception
            ' Records enqueued before the failure stay in the queue, and Throw rethrows the
            ' same exception with its stack trace.
            Utilities.DisposeObject(m_objHistoryRecord)
            Throw
        End Try


    End Sub

    'displays the data in datagrid
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' The loop stops at Count - 2, so with three names only grid columns 0 and 1 get a
        ' localized header and centred text. Headers are matched to grid columns by position.
        For I As Integer = 0 To m_strListLanguageColumnsNames.Count - 2

            dg_display.TheDataGrid.Columns(I).HeaderText = m_strListLanguageColumnsNames(I)

            dg_display.ColumnAlignment(I) = DataGridViewContentAlignment.MiddleCenter

        Next

        dg_display.TheDataGrid.ReadOnly = True

        Return True

    End Function

    'this sub should be called from within the mother class to set the rows and cols number, 
    'that's why it is an override
    'sets the rows and cols in table data
    Public Overrides Sub SetRowsAndColsNum()
        ' This is a fixed value and is not taken from m_strListDBTableColumnsNames, which
        ' holds three names.
        m_intTableTotalColumns = 4
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim hist_table As New DataTable

        ' Copy takes the schema and the rows, so the chart works on a snapshot. Rows added to
        ' the grid's table later do not reach it.
        hist_table = dg_table.GetDataTable.Copy


        ' The value 48 here and 49 in the Silo 2 class are the only difference between the two
        ' chart setups.
        m_objChart = New ZalviNo.Chart(hist_table, form_title, file_path, TableCaption, 48, 0)
        m_objChart.Language = LangCollection
        m_objChart.Y_ValueType = ChartValueTypes.Double
        m_objChart.AllowUpdateChart = False
        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True

    End Function
#End Region 'Methods

End Class

#End Region '  'Silo1


#Region "Silo2"

'class for holding Silo2 bin inventory data.
Public Class HistoryLoadingSilo2 : Inherits cRSWHistoryTable

#Region "Struct"

    ''' <summary>
    ''' This has the same layout as Silo1Loading_Struct, 12 bytes with the same offsets. Keep it
    ''' in step with the controller record and with the read order in CopyData.
    ''' </summary>
    Protected Structure Silo2Loading_Struct

        Dim Clock As UInt32 '0    unsigned int clock;
        Dim RecordIndex As UInt16 '4    unsigned short        record_index;
        Dim GrowthDay As Int16 '6    unsigned short        growth_day;
        Dim Loading As Int16 '8    W_num        loading;
        Dim Inventory As Int16 '10    W_num        inventory;

    End Structure

#End Region

#Region "Fields"  'declarations

    Protected m_intOffset As Integer

#Region "template"

#End Region '  'template

#End Region '  'declarations

#Region "Public Constructors"
    Public Sub New()

        MyBase.New()

        _ShowColumnsHeader = True

        'm_strTableName relates to the unit Key found in the languages file:
        'for example:if key is set as 'table units management Fan unit 1' than
        'in lang file in tag Breeder_Table__extract
        'there is a key: Breeder_Breeder_unit_#1 which under it the table name is set.

        m_strTableName = "Silo 2 Loading and Inventory"

        'relevant for tables with presentCurrentRecord property=false
        'if set to true only data of the last(current) record is displayed
        'in other cases entire table with all accumulated records is displayed.
        select_last_row = True

        'RSWID value used as key to the table on drawer object for executing command. 
        'v select command for example.
        m_intTableCommandID = 65

    End Sub

#End Region '  'public constructors

#Region "Methods"


    'initialize table
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        'Used for initializing the table protperties or any object
        'or protperty to be used alook from the object creation process thorough this method

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'create the list of keys held together with the DBTable columns names
        'NOTE: this is the primary key used with the language file for getting
        'the column names as they were meant to be seen in the data grid.
        '    'This list together with the column names are the basis for the 
        '    'URDB.DBtable function, as it supplies the base for the URDB table
        '    'this list is set according to PC ready properties.
        With m_strListDBTableColumnsNames
            .AddRange({"Date", "Inventory", "Loading"})
        End With

        'calculate the size of the struct for data copying.
        m_objHistoryRecord = New Silo2Loading_Struct
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        Utilities.DisposeObject(m_objHistoryRecord)

        'create the empty history DB table and add columns such:
        CreateHistoryDBTable()

        m_intRecordSize = struct_size

        'set keys for db columns
        'the names of the table are taken from the languages file according to the language code 
        'defined in the mother class
        SetLanguageColumns()

    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()

        'this information is generic for all tables but some specific info should be added by the user 
        'on the desired table/object
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow


        '    'everything should be copied here record by record  from the queue
        '    'to the DB
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex 'to be used as an index since it can not be changed  as the clock
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay 'to be used as an index since it can not be changed  as the clock
        m_objTableRecordToAdd("Date") = Utilities.FromDosTimeFormatToTime(CLng(m_objQueueRecord.Clock), CType(2, Date_Part))

        ' The weight is rounded to a whole-number string, so 1234.6 becomes "1235".
        m_objTableRecordToAdd("Inventory") = String.Format("{0:0}", WeightToViewNoFormat(CSng(m_objQueueRecord.Inventory)))

        m_objTableRecordToAdd("Loading") = String.Format("{0:0}", WeightToViewNoFormat(CSng(m_objQueueRecord.Loading)))

        'add a record in the table
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)

    End Sub


    Protected Overrides Sub SetLanguageColumns()

        ' This is the same key prefix as Silo 1, so both tables share their headers.
        Dim strColumnName As String = "RSW2_His_Breeder_SiloInventory_col"
        'set the keys for the coming table columns starting with the first column name in m_strKeyListDBTableColumnsNames
        'set language columns name by the language and get the column names saved in the db table

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        For I As Integer = 0 To m_strListDBTableColumnsNames.Count - 1

            'add the columns  one by one with languageobject.
            m_strListLanguageColumnsNames.Add(Language(strColumnName & CStr(I)).ToString())

        Next

        'build the dictionary to be used with language object

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub


    'copy received data to the structure according to the previously sorted fealds in ascending manner of bytes set by the MC
    'and according to the type specified
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' byte_index is not reset between records, and as an Int16 it limits a block to 32767
        ' bytes.
        Dim byte_index As Int16 = 0 'represents the first byte index in conv_buf
        Try
            'the last param indicates whether the data is in big endian format

            For record_index As Int16 = 0 To m_intNofRecordsInBlock - 1

                'do not dispose this object.it is disposed within this function.
                'not recreating this object here will cause data duplication
                m_objHistoryRecord = New Silo2Loading_Struct

                ' The read order must match the struct field offsets 0, 4, 6, 8 and 10.
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Clock, data_direction, byte_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, byte_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, byte_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Loading, data_direction, byte_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Inventory, data_direction, byte_index, IsBigEndian)

                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex 'to be compared with the readPC

                'enqueue the record into the queue to be added to the DB.
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)

                Utilities.DisposeObject(m_objHistoryRecord)

            Next
        Catch ex As Exception
            ' Records enqueued before the failure stay in the queue, and the same exception is
            ' rethrown.
            Utilities.DisposeObject(m_objHistoryRecord)
            Throw
        End Try


    End Sub

    'displays the data in datagrid
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' Only columns 0 and 1 get a header and alignment here, matched by position.
        For I As Integer = 0 To m_strListLanguageColumnsNames.Count - 2

            dg_display.TheDataGrid.Columns(I).HeaderText = m_strListLanguageColumnsNames(I)

            dg_display.ColumnAlignment(I) = DataGridViewContentAlignment.MiddleCenter

        Next

        dg_display.TheDataGrid.ReadOnly = True

        Return True

    End Function

    'this sub should be called from within the mother class to set the rows and cols number, 
    'that's why it is an override
    'sets the rows and cols in table data
    Public Overrides Sub SetRowsAndColsNum()
        ' This is a fixed value and is not derived from the three-entry column-name list.
        m_intTableTotalColumns = 4
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim hist_table As New DataTable

        ' The chart gets a snapshot copy of the grid's table.
        hist_table = dg_table.GetDataTable.Copy


        m_objChart = New ZalviNo.Chart(hist_table, form_title, file_path, TableCaption, 49, 0)
        m_objChart.Language = LangCollection
        m_objChart.Y_ValueType = ChartValueTypes.Double
        m_objChart.AllowUpdateChart = False
        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True

    End Function
#End Region 'Methods

End Class

#End Region '  'Silo2
