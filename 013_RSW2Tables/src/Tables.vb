' Decodes fixed-layout binary blocks from a controller buffer into in-memory records and shows
' them in a data grid. Each table class is configured the same way: SetRowsAndColsNum sets the
' grid size, CopyData reads fields from conv_buf in a fixed order, and PrepareGridForDisplay sets
' headers, alignment and cell types. The alarm and event history tables queue each decoded record
' in CopyData, and AddReceivedRecordToDB later turns each one into a DataTable row with localized
' text and a converted clock. The last-batch, relay and silo tables keep a single decoded
' structure and copy it into grid cells by row and column in ConvertDataFromStructureToDataTable.
' SiloLayout also reads the grid back into its structure in UpdateStruct.
Imports DalnoMex
Imports SolnoLio
Imports System.Windows.Forms
#Region "Events and Alarms"


''' <summary>
''' History table for alarm records, and the base of the event table. Each record has an index, a
''' source code, a growth day and a clock value, and Bre controllers get an extra Date column.
''' </summary>
Public Class HistoryAlarmsNew
    Inherits cRSWHistoryTable
    Protected m_intOffset As Integer
    ''' <summary>
    ''' Text collection read by GetAlaramMessage with keys "Alarm_List_&lt;n&gt;". It is only
    ''' assigned through AlarmLangCollection.
    ''' </summary>
    Protected m_objLanguage As MyCol

    ''' <summary>
    ''' Sets the name "Alarms", which AddReceivedRecordToDB tests to choose alarm text over event
    ''' text. HistoryEventsNew's constructor runs after this one and overwrites the name and the
    ''' command ID.
    ''' </summary>
    Public Sub New()
        _ShowColumnsHeader = True
        m_strTableName = "Alarms"
        select_last_row = True
        m_intTableCommandID = &H27  ' 39
        m_boolUseGraph = False
    End Sub

    Public Overrides Property AlarmLangCollection As MyCol
        Get
            Return Me.m_objLanguage
        End Get
        Set(value As MyCol)
            Me.m_objLanguage = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes m_intCurrentPCIndex. CopyData sets it from each decoded record, so after a block it
    ''' holds the index of the last record read.
    ''' </summary>
    Public Overrides Property PCTableIndex As Long
        Get
            Return m_intCurrentPCIndex
        End Get
        Set(value As Long)
            Me.m_intCurrentPCIndex = value
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Takes GrowthDay out of the list before the AddRange below, so it appears only once and
        ' in the position given there.
        m_strListDBTableColumnsNames.Remove("GrowthDay")
        ' These names are the row keys written in AddReceivedRecordToDB. Their order is the grid
        ' column order that PrepareGridForDisplay's alignments assume, and each name gets one
        ' header in SetLanguageColumns.
        If Me.m_enumRSW2Type = RSW2_TYPES.Bre Then
            ' --- ORDER IS IMPORTANT ---
            Me.m_strListDBTableColumnsNames.AddRange(New String() {
                                                 "#", 'r.RecordIndex
                                                 "GrowthDay",
                                                "Message",
                                                "Time",
                                                "Date"
                                                })
        Else

            Me.m_strListDBTableColumnsNames.AddRange(New String() {
                                                                       "#", 'r.RecordIndex
                                                 "GrowthDay",
                                                "Message",
                                                "Time"
                                                 })
        End If
        ' A temporary record is created only to measure the structure. Adding, removing or
        ' reordering a Message_Struct field changes m_intRecordSize, and CopyData must read fields
        ' in the same order.
        m_objHistoryRecord = New Message_Struct
        struct_size = DalnoMex.Utilities.sizeof(m_objHistoryRecord)
        DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)
        Me.CreateHistoryDBTable()
        m_intRecordSize = struct_size
        Me.SetLanguageColumns()
    End Sub

    ''' <summary>
    ''' The field order matches the read order in CopyData. Clock is the packed value that
    ''' FromDosTimeFormatToTime turns into both the time and the date.
    ''' </summary>
    Public Structure Message_Struct
        Dim RecordIndex As UInt16
        Dim SourceCode As UInt16
        Dim GrowthDay As Int16
        Dim Clock As UInt32 'Velvono_Clock
    End Structure

    ''' <summary>
    ''' Reads m_intNofRecordsInBlock records one after another. The same string_index, starting at
    ''' 0, is passed to every ElementConverter call across all records of the block, and each
    ''' completed record is queued for AddReceivedRecordToDB.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim string_index As Short = 0
        Dim index As Short
        Try
            For index = 0 To Me.m_intNofRecordsInBlock - 1
                m_objHistoryRecord = New Message_Struct
                ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, string_index, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.SourceCode, data_direction, string_index, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, string_index, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.Clock, data_direction, string_index, IsBigEndian)
                ' A record index of 0 stops the block. Records decoded before it are already in
                ' the queue and stay there.
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                If m_intCurrentPCIndex = 0 Then
                    Throw New Exception("ZERO INDEX")
                End If
                Me.m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            DisposeObject(m_objHistoryRecord)
            ' The zero-index case is recognized only by its message text, so "ZERO INDEX" must
            ' match the text thrown above. Any other error is rethrown with a table prefix.
            If ex.Message.Contains("ZERO INDEX") Then
                Throw New Exception("Invalid Data Received From Controller: Record Index Turn To 0 (Zero) Inside the Buffer!!!")
            Else
                Throw New Exception("RSW/HistoryAlarms" & vbNewLine & ex.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Sets headers for the first m_intTableTotalColumns columns, so the language list must hold at
    ''' least that many entries. The message column is left-aligned, and every other column,
    ''' including Bre's Date column, is centered.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim column_index As Integer
        For column_index = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(column_index).HeaderText = m_strListLanguageColumnsNames(column_index)
        Next
        If Me.m_enumRSW2Type = RSW2_TYPES.Bre Then
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnAlignment(4) = DataGridViewContentAlignment.MiddleCenter
        Else
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        End If
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    ''' <summary>
    ''' The counts must match the column lists in InitializeTable: 5 including Date for Bre, 4
    ''' otherwise. The row count follows the rows already in the DataTable.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        If Me.m_enumRSW2Type = RSW2_TYPES.Bre Then
            Me.m_intTableTotalColumns = 5
        Else
            Me.m_intTableTotalColumns = 4
        End If

        Me.m_intTableTotalRows = Me.m_dtObjTableDB.Rows.Count
    End Sub

    ''' <summary>
    ''' Dequeues exactly one record per call and records its index in m_intListAddedIndexes. For
    ''' events the message key is built from the source code; for example, code 12 gives
    ''' "RSW2_His_Events12", with Trim removing the leading space that Str puts before a positive
    ''' number.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        Me.m_objTableRecordToAdd = Me.m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        Me.m_intListAddedIndexes.Add(Val(Me.m_objTableRecordToAdd.Item("RecordIndex")))
        Me.m_objTableRecordToAdd("#") = m_objQueueRecord.RecordIndex
        Me.m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        If Me.m_strTableName = "Alarms" Then
            Me.m_objTableRecordToAdd("Message") = GetAlaramMessage(CType(m_objQueueRecord.SourceCode, Integer))
        Else
            Me.m_objTableRecordToAdd("Message") = Me.Language("RSW2_His_Events" & Trim(Str(m_objQueueRecord.SourceCode)))
        End If
        ' Time and, on Bre, Date are two parts decoded from the same Clock value.
        Me.m_objTableRecordToAdd("Time") = FromDosTimeFormatToTime(m_objQueueRecord.Clock, Date_Part.DatePartTime)
        If m_enumRSW2Type = RSW2_TYPES.Bre Then
            Me.m_objTableRecordToAdd("Date") = FromDosTimeFormatToTime(m_objQueueRecord.Clock, Date_Part.DatePartDate)
        End If
        m_dtObjTableDB.Rows.Add(Me.m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    ''' <summary>
    ''' The low byte of the code selects the text, and the high byte, if nonzero, replaces the first
    ''' "#" in it. For example, code 773 (0x0305) looks up "Alarm_List_5"; if that text is "Bin #
    ''' empty", the result is "Bin 3 empty". A high byte of 0 just removes the "#".
    ''' </summary>
    Private Function GetAlaramMessage(ByVal AlarmCode As Integer) As String
        Dim l_alarm As String
        Dim i As Integer
        Dim l_alarm_text As String
        ' Only an exact 0 skips the lookup. A code such as 256 has a low byte of 0 and still looks
        ' up "Alarm_List_0".
        If AlarmCode = 0 Then
            l_alarm = "....."
        Else
            l_alarm = CStr(m_objLanguage("Alarm_List_" & Trim(Str(AlarmCode And 255))))
        End If
        i = InStr(l_alarm, "#")
        If i > 0 Then
            l_alarm_text = Left(l_alarm, i - 1)
            If Fix(AlarmCode / 256) <> 0 Then l_alarm_text = l_alarm_text & CStr(Fix(AlarmCode / 256))
            l_alarm_text = l_alarm_text & Right(l_alarm, Len(l_alarm) - i)
            l_alarm = l_alarm_text
        End If
        Return l_alarm
    End Function

    ''' <summary>
    ''' Builds one header per DB column from keys "RSW2_His_Alarms_Col_New0" upward. The prefix is
    ''' fixed, so Events uses the same header keys as Alarms, and the list is stored under the
    ''' table's name.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumns()
        ' --- COMMON FOR ALL MICRO VERSIONS ---
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        Dim ColPrefix As String = "RSW2_His_Alarms_Col_New"
        Dim i As Integer
        For i = 0 To Me.m_strListDBTableColumnsNames.Count - 1
            Me.m_strListLanguageColumnsNames.Add(Me.Language(ColPrefix & i).ToString)
        Next
        Me.m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, Me.m_strListLanguageColumnsNames)
    End Sub

End Class

''' <summary>
''' Event history table. After the base constructor runs, it switches the name to "Events" and the
''' command to 0x25; the name makes AddReceivedRecordToDB use event text keys instead of the alarm
''' list. Decoding and layout are inherited unchanged.
''' </summary>
Public Class HistoryEventsNew
    Inherits HistoryAlarmsNew

    Public Sub New()
        m_strTableName = "Events"
        m_intTableCommandID = &H25
    End Sub

End Class

#End Region


''' <summary>
''' Single block of 8 female and 8 male container values, shown as 2 rows by 9 columns with a label
''' column first.
''' </summary>
Public Class HistoryLastBatch
    Inherits cRSW2Table
    ''' <summary>
    ''' Sizes the arrays, grid columns and display loops. CopyData's loops stop at a literal 7,
    ''' which equals CONTAINERS - 1 only while this stays 8.
    ''' </summary>
    Const CONTAINERS As Integer = 8
    ''' <summary>
    ''' ReDim to CONTAINERS - 1 gives 8 elements, indexed 0 to 7, in each array.
    ''' </summary>
    Private Class LastBatch_Struct
        Public Female_Container() As Single
        Public Male_Container() As Single
        Public Sub New()
            ReDim Female_Container(CONTAINERS - 1)
            ReDim Male_Container(CONTAINERS - 1)
        End Sub
    End Class

    Private m_structLastBatch As LastBatch_Struct
    Public Sub New()
        MyBase.New()
        m_structLastBatch = New LastBatch_Struct
        m_strTableName = "Last Batch"
        m_intTableCommandID = &H44
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Unlike the history table, reading starts with string_index at 1. All 16 values share
        ' this index in order, females first.
        Dim string_index As Short = 1
        Try
            Dim index As Short = 0
            Do
                ' Do...Loop While runs the body before testing, so indexes 0 through 7 are each
                ' read once.
                ElementConverter(conv_buf, m_structLastBatch.Female_Container(index), data_direction, string_index, IsBigEndian)
                index = index + 1
            Loop While index <= 7
            index = 0
            Do
                ElementConverter(conv_buf, m_structLastBatch.Male_Container(index), data_direction, string_index, IsBigEndian)
                index = index + 1
            Loop While index <= 7
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Column 0 holds the row labels and is left-aligned. Columns 1 to CONTAINERS are centered and
    ''' get the headers "1" to "8".
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        Dim col_index As Integer = 1
        Do
            dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
            col_index = col_index + 1
        Loop While col_index <= (CONTAINERS)
        dg_display.TheDataGrid.ReadOnly = True

        dg_display.TheDataGrid.Columns(0).HeaderText = Me.Language("RSW2_Bre_Container").ToString
        col_index = 1
        Do
            dg_display.TheDataGrid.Columns(col_index).HeaderText = col_index.ToString
            col_index = col_index + 1
        Loop While col_index <= CONTAINERS
        Dim row_index As Byte
        ' Walks the 2 rows set by SetRowsAndColsNum, labelling them with keys "RSW2_LastBatch0"
        ' and "RSW2_LastBatch1".
        For row_index = 0 To m_intTableTotalRows - 1
            dg_display.Item(row_index, 0) = Me.Language("RSW2_LastBatch" & row_index.ToString)
        Next
        col_index = 1
        Do
            ' Shows each Single with no decimal places; for example, 12.6 displays as "13".
            dg_display.ColumnFormat(col_index) = "{0:0}"
            col_index = col_index + 1
        Loop While col_index <= CONTAINERS

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' One label column plus one column per container.
        Me.m_intTableTotalColumns = CONTAINERS + 1
        Me.m_intTableTotalRows = 2
    End Sub

    ''' <summary>
    ''' Female values go to row 0 and male values to row 1, with container i in column i + 1; for
    ''' example, Male_Container(3) lands in row 1, column 4.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim Container_index As Integer = 0
        Do
            dg_table.AddData(m_structLastBatch.Female_Container(Container_index), 0, Container_index + 1)
            dg_table.AddData(m_structLastBatch.Male_Container(Container_index), 1, Container_index + 1)
            Container_index = Container_index + 1
        Loop While Container_index <= (CONTAINERS - 1)
    End Sub
End Class

''' <summary>
''' Layout of 9 relays, each read as an LED byte and a relay byte. It is shown as one row per relay
''' with a number, the LED value and the relay's text.
''' </summary>
Public Class RelaysInstall
    Inherits cRSW2Table

    Private Structure RELAY_LAYOUT
        Dim LayoutLed As Byte
        Dim LayoutRelay As Byte
    End Structure

    ''' <summary>
    ''' Sized from NOF_RSW2_RELAYS, giving 9 entries indexed 0 to 8. A constant can be used here
    ''' even though it is declared on the next line.
    ''' </summary>
    Dim m_intArrayRelays(NOF_RSW2_RELAYS - 1) As RELAY_LAYOUT
    Const NOF_RSW2_RELAYS As Integer = 9
    Dim m_objDgt As datagridTable
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = &H46
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    ''' <summary>
    ''' Reads 18 bytes as LED then relay for each relay in turn, with list_index starting at 1.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim index As Byte = 0
        Dim list_index As Integer = 1
        Do

            ElementConverter(conv_buf, m_intArrayRelays(index).LayoutLed, data_direction, list_index, IsBigEndian)
            ElementConverter(conv_buf, m_intArrayRelays(index).LayoutRelay, data_direction, list_index, IsBigEndian)

            index = index + 1
        Loop While index <= (NOF_RSW2_RELAYS - 1)

    End Sub

    ''' <summary>
    ''' Headers come from keys "RSW2_Bre_RelayCol0" to "RSW2_Bre_RelayCol2", and both the columns
    ''' and the grid are set read-only.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleLeft
        Dim i As Integer
        For i = 0 To Me.m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Me.Language("RSW2_Bre_RelayCol" & i).ToString
            dg_display.TheDataGrid.Columns(i).ReadOnly = True
        Next
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 3
        Me.m_intTableTotalRows = NOF_RSW2_RELAYS
    End Sub

    ''' <summary>
    ''' Column 0 shows a 1-based relay number, column 1 the raw LED byte, and column 2 the text for
    ''' key "RSW2_Test_Relay_Bre&lt;n&gt;"; for example, LayoutRelay 4 shows "RSW2_Test_Relay_Bre4".
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim index As Byte = 0
        Do
            ' --- COL 0 ---
            dg_table.AddData(index + 1, index, 0)
            ' --- COL 1 ---
            dg_table.AddData(m_intArrayRelays(index).LayoutLed, index, 1)
            ' --- COL 2 ---
            dg_table.AddData(Me.Language("RSW2_Test_Relay_Bre" & m_intArrayRelays(index).LayoutRelay), index, 2)
            index = index + 1
        Loop While (index <= (NOF_RSW2_RELAYS - 1))
    End Sub
End Class

''' <summary>
''' Same layout and command 0x46 as RelaysInstall, but for 25 relays. The class chosen therefore
''' decides whether 18 or 50 bytes are read.
''' </summary>
Public Class RelaysInstallBreNew
    Inherits cRSW2Table

    Private Structure RELAY_LAYOUT
        Dim LayoutLed As Byte
        Dim LayoutRelay As Byte
    End Structure

    Dim m_intArrayRelays(NOF_RSW2_RELAYS - 1) As RELAY_LAYOUT
    ''' <summary>
    ''' Sets the array size, the number of pairs read and the row count together.
    ''' </summary>
    Const NOF_RSW2_RELAYS As Integer = 25
    Dim m_objDgt As datagridTable
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = &H46
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    ''' <summary>
    ''' Reads 25 LED/relay byte pairs in order, with list_index starting at 1.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim index As Byte = 0
        Dim list_index As Integer = 1
        Do

            ElementConverter(conv_buf, m_intArrayRelays(index).LayoutLed, data_direction, list_index, IsBigEndian)
            ElementConverter(conv_buf, m_intArrayRelays(index).LayoutRelay, data_direction, list_index, IsBigEndian)

            index = index + 1
        Loop While index <= (NOF_RSW2_RELAYS - 1)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleLeft
        Dim i As Integer
        For i = 0 To Me.m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Me.Language("RSW2_Bre_RelayCol" & i).ToString
            dg_display.TheDataGrid.Columns(i).ReadOnly = True
        Next
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 3
        Me.m_intTableTotalRows = NOF_RSW2_RELAYS
    End Sub

    ''' <summary>
    ''' Fills 25 rows with the same three columns as RelaysInstall.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim index As Byte = 0
        Do
            ' --- COL 0 ---
            dg_table.AddData(index + 1, index, 0)
            ' --- COL 1 ---
            dg_table.AddData(m_intArrayRelays(index).LayoutLed, index, 1)
            ' --- COL 2 ---
            dg_table.AddData(Me.Language("RSW2_Test_Relay_Bre" & m_intArrayRelays(index).LayoutRelay), index, 2)
            index = index + 1
        Loop While (index <= (NOF_RSW2_RELAYS - 1))
    End Sub
End Class

''' <summary>
''' Female and male silo layout settings, each one byte. They are shown as two rows with a combo box
''' in column 1 and read back through UpdateStruct.
''' </summary>
Public Class SiloLayout
    Inherits cRSW2Table

    Private Structure SiloLayout_Struct
        Dim Layout_Female As Byte
        Dim Layout_Male As Byte
    End Structure

    Private m_structSiloLayout As SiloLayout_Struct
    Dim m_dgt As datagridTable
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = &H45
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Reads two bytes, female first, with string_index starting at 1.
        Dim string_index As Integer = 1

        ElementConverter(conv_buf, m_structSiloLayout.Layout_Female, data_direction, string_index, IsBigEndian)
        ElementConverter(conv_buf, m_structSiloLayout.Layout_Male, data_direction, string_index, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' --- TO SEE THAT WE ARE WORKING WITH DROPBOX ---
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' --- PRINT GRID HEADER ---
        dg_display.TheDataGrid.Columns(0).HeaderText = Me.Language("RSW2_SiloLayout_Header0").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Me.Language("RSW2_SiloLayout_Header1").ToString

        ' --- OPTIONS FOR CELL ALIGNMENT ---
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' --- OPTIONS FOR CELLS COMBO BOX ---
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell

        ' --- FILL MESSAGE FOR EACH CELL CONFIGURED 'combo' ABOVE ---
        dg_display.Item(0, 0) = Me.Language("RSW2_SiloLayout_Row0")
        dg_display.Item(1, 0) = Me.Language("RSW2_SiloLayout_Row1")


        Dim row_index As Integer
        ' Each row's combo is given the three option texts Combo1 to Combo3, in that order.
        For row_index = 0 To Me.m_intTableTotalRows - 1
            dg_display.ComboCellList(row_index, 1) = Me.Language("RSW2_SiloLayout_Combo1")
            dg_display.ComboCellList(row_index, 1) = Me.Language("RSW2_SiloLayout_Combo2")
            dg_display.ComboCellList(row_index, 1) = Me.Language("RSW2_SiloLayout_Combo3")
        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 2
        Me.m_intTableTotalRows = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' The stored byte selects the text key directly, so values 1 to 3 match the three combo
        ' options; for example, Layout_Female 2 shows "RSW2_SiloLayout_Combo2" in row 0.
        dg_table.AddData(Me.Language("RSW2_SiloLayout_Combo" & m_structSiloLayout.Layout_Female), 0, 1)
        dg_table.AddData(Me.Language("RSW2_SiloLayout_Combo" & m_structSiloLayout.Layout_Male), 1, 1)
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Each row's column-1 value is converted to a byte and incremented, so the grid must hold a
    ''' 0-based option number that becomes the 1-based value ConvertDataFromStructureToDataTable
    ''' expects. For example, 1 is stored as 2. A value of 255 cannot be stored back into a Byte
    ''' after adding 1.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_structSiloLayout.Layout_Female = CByte(dg_display.Item(0, 1)) + 1
        m_structSiloLayout.Layout_Male = CByte(dg_display.Item(1, 1)) + 1
    End Sub
End Class
