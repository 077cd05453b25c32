''' <summary>
''' Defines the table classes for one single-shot read and several history reads, each told apart by
''' the command ID its constructor stores in m_intTableCommandID. ReciveOnce, HistoryFeedSupply and
''' HistorySiloFilling turn buffer bytes into fixed structures in CopyData; the order of the
''' ElementConverter calls sets the field order, and IsBigEndian sets the byte order. In the history
''' tables, CopyData fills m_objRecordsQueue, and each AddReceivedRecordToDB call takes one record
''' from that queue and adds it as a row of m_dtObjTableDB, with dates and weights turned into text.
''' SetLanguageColumns, SetRowsAndColsNum and PrepareGridForDisplay then label and size the grid
''' from the column list the constructor builds. The five index classes only set a command ID on
''' HistoryPropertyBaseTable.
''' </summary>
Public Class ReciveOnce
    Inherits SolnoLio.cRSW2Table

#Region "DECLARATIONS"


    ''' <summary>
    ''' Four single-byte fields; CopyData, not this declaration, fixes their order in the buffer:
    ''' Unit, Type, feed_by_quantity, feed_cycle.
    ''' </summary>
    Public structure ReciveOnce_Struct
        Dim Unit As Byte
        Dim Type As Byte
        Dim feed_by_quantity As Byte
        Dim feed_cycle As Byte
    End Structure


    ''' <summary>
    ''' Only CopyData writes this structure, and the four read-only properties just return its
    ''' fields, so they read zero until data has been copied in.
    ''' </summary>
    Private m_structReceiveOnce As ReciveOnce_Struct

#End Region

#Region "PROPERTIES"


    Public ReadOnly Property Type As Byte
        Get
            Return m_structReceiveOnce.Type
        End Get
    End Property

    Public ReadOnly Property FeedCycle As Byte
        Get
            Return m_structReceiveOnce.feed_cycle
        End Get
    End Property

    Public ReadOnly Property FeedQuantity As Byte
        Get
            Return m_structReceiveOnce.feed_by_quantity
        End Get
    End Property

    Public ReadOnly Property Unit As Byte
        Get
            Return m_structReceiveOnce.Unit
        End Get
    End Property

#End Region

#Region "CONSTRUCTOR"

    Public Sub New()
        ' The command ID is the only value this constructor sets; the structure is left at its
        ' default zeros.
        Me.m_intTableCommandID = &H35
    End Sub
#End Region

#Region "METHODS"

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub
    ''' <summary>
    ''' Converts the four bytes in the direction given by data_direction, passing the same counter
    ''' and IsBigEndian to every call; swapping two calls would swap which byte lands in which
    ''' field.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Dim intBytesToProcess As Integer = 1
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structReceiveOnce.Unit, data_direction, intBytesToProcess, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structReceiveOnce.Type, data_direction, intBytesToProcess, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structReceiveOnce.feed_by_quantity, data_direction, intBytesToProcess, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, m_structReceiveOnce.feed_cycle, data_direction, intBytesToProcess, Me.IsBigEndian)

    End Sub

#End Region

End Class

''' <summary>
''' Adds nothing to HistoryPropertyBaseTable except its command ID, like the other four index
''' classes below.
''' </summary>
Public Class HistoryFeedIndexes
    Inherits SolnoLio.HistoryPropertyBaseTable

#Region "CONSTRUCTOR"

    Public Sub New()
        Me.m_intTableCommandID = &H1E
    End Sub
#End Region
End Class

Public Class HistorySilo1FillingIndexes
    Inherits SolnoLio.HistoryPropertyBaseTable


#Region "CONSTRUCTOR"

    Public Sub New()
        Me.m_intTableCommandID = &H18
    End Sub
#End Region
End Class

Public Class HistorySilo2FillingIndexes
    Inherits SolnoLio.HistoryPropertyBaseTable


#Region "CONSTRUCTOR"

    Public Sub New()
        Me.m_intTableCommandID = &H19
    End Sub
#End Region
End Class

Public Class HistoryAlarmIndexes
    Inherits SolnoLio.HistoryPropertyBaseTable


#Region "CONSTRUCTOR"

    Public Sub New()
        Me.m_intTableCommandID = &H23
    End Sub
#End Region
End Class

Public Class HistoryEventsIndexes
    Inherits SolnoLio.HistoryPropertyBaseTable


#Region "CONSTRUCTOR"

    Public Sub New()
        Me.m_intTableCommandID = &H30
    End Sub
#End Region
End Class


Public Class HistoryFeedSupply
    Inherits SolnoLio.cHistoryTable

#Region "DECLARATIONS"
    Protected m_intOffset As Integer


    ''' <summary>
    ''' Six 16-bit fields read by CopyData in this order, so RecordIndex is the second value of each
    ''' record and must not be zero.
    ''' </summary>
    Public Structure FeedSupply_Struct
        Dim Ddate As UInt16
        Dim RecordIndex As UInt16
        Dim Qty1 As Int16
        Dim Qty2 As Int16
        Dim Inventory1 As Int16
        Dim Inventory2 As Int16
    End Structure

#End Region

#Region "CONSTRUCTOR"

    ''' <summary>
    ''' Sizes one record from the structure, replaces the base GrowthDay column with six data
    ''' columns, builds the table and then sets the record size and command ID.
    ''' </summary>
    Public Sub New()

        Me._ShowColumnsHeader = True
        Me.m_objHistoryRecord = New FeedSupply_Struct

        Me.struct_size = DalnoMex.Utilities.sizeof(Me.m_objHistoryRecord)
        DalnoMex.Utilities.DisposeObject(Me.m_objHistoryRecord)

        ' The column list is edited before CreateHistoryDBTable is called; SetLanguageColumns
        ' later makes one header for each name left in this list.
        Me.m_strListDBTableColumnsNames.Remove("GrowthDay")
        Me.m_strListDBTableColumnsNames.AddRange({"Date1", "Supply1", "Inv1", "Date2", "Supply2", "Inv2"})

        Me.m_strTableName = "Feed Supply"
        Me.CreateHistoryDBTable()
        Me.select_last_row = True
        ' Record size is taken from struct_size, so it follows the structure if fields are added
        ' or removed.
        Me.m_intRecordSize = Me.struct_size
        Me.m_intTableCommandID = &H22

    End Sub

#End Region

#Region "METHODS"

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Dim intBytesConverted As Short = 0 'This is the pointer the buffer.

        Try

            ' Runs m_intNofRecordsInBlock times, and not at all when that count is zero, so the
            ' queue is then unchanged; each pass starts from a new structure.
            For index As Short = 0 To m_intNofRecordsInBlock - 1

                m_objHistoryRecord = New FeedSupply_Struct

                DalnoMex.Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Ddate, data_direction, intBytesConverted, Me.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, intBytesConverted, Me.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Qty1, data_direction, intBytesConverted, Me.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Qty2, data_direction, intBytesConverted, Me.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Inventory1, data_direction, intBytesConverted, Me.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Inventory2, data_direction, intBytesConverted, Me.IsBigEndian)

                Me.m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

                ' A zero RecordIndex stops the whole block: with three records where the second
                ' has index 0, the first is already queued, the second is not, and the third is
                ' never read.
                If Me.m_intCurrentPCIndex = 0 Then
                    Throw New Exception("ZERO INDEX")
                End If

                Me.m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)

            'If index exceded 65500 turn to zero,
            'The sender probably restarted and didn't erase the sd card.
            'The only solution is to erase the sd card.
            If ex.Message.Contains("ZERO INDEX") Then
                ' Only the zero-index case gets this message; every other failure is rethrown
                ' below instead.
                Throw New Exception("Invalid Data Received From Controller: Record Index Turn To 0 (Zero) Inside the Buffer!!!")
            End If

            ' Any other exception, including one from ElementConverter, is rethrown with a fixed
            ' prefix and its own message after a line break.
            Throw New Exception("RSW/HistoryAlarms" & vbCrLf & ex.Message)

        End Try

    End Sub


    ''' <summary>
    ''' Headers are relabelled only when Table_Version is 3 or more; for older versions this returns
    ''' True and leaves the grid as it is.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Me.Table_Version >= 3 Then
            Return Me.DisplayDataGridVer3(dg_display)
        End If
        Return True

    End Function

    Private Function DisplayDataGridVer3(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' Stops at Count - 2, so the last name in the language list gets no header or alignment
        ' here; with seven names, columns 0 to 5 are set.
        For i As Integer = 0 To Me.m_strListLanguageColumnsNames.Count - 2

            dg_display.TheDataGrid.Columns(i).HeaderText = Me.m_strListLanguageColumnsNames(i)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.ReadOnly = True
        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        ' Fixed at 6 to match the six data columns added in the constructor; the row count follows
        ' whatever m_dtObjTableDB holds at the time of the call.
        Me.m_intTableTotalColumns = 6
        Me.m_intTableTotalRows = m_dtObjTableDB.Rows.Count

    End Sub

    'NOTE: This function uses help array, so SetRowsAndColsNum() along must must be called before it
    Private Sub UpdateDataGridVer3(ByRef dg_table As DalnoMex.datagridTable)

        Me.UpdateHelpArray(dg_table)

    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()

        m_objQueueRecord = m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        ' RecordIndex is written first and then read back through Val into m_intListAddedIndexes,
        ' so the list holds the same number as the new row.
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex

        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

        ' Both date columns come from the one Ddate field through the DOS date conversion and are
        ' stored as short date text.
        m_objTableRecordToAdd("Date1") = DalnoMex.Utilities.FromIntToDate_DosFormat(m_objQueueRecord.Ddate).ToShortDateString()
        ' Weights pass through WeightToViewNoFormat and are rounded to whole numbers by the {0:0}
        ' format, so a value of 12.6 is stored as 13.
        m_objTableRecordToAdd("Supply1") = String.Format("{0:0}", Me.WeightToViewNoFormat(m_objQueueRecord.Qty1))
        m_objTableRecordToAdd("Inv1") = String.Format("{0:0}", Me.WeightToViewNoFormat(m_objQueueRecord.Inventory1))

        m_objTableRecordToAdd("Date2") = DalnoMex.Utilities.FromIntToDate_DosFormat(m_objQueueRecord.Ddate).ToShortDateString()
        m_objTableRecordToAdd("Supply2") = String.Format("{0:0}", Me.WeightToViewNoFormat(m_objQueueRecord.Qty2))
        m_objTableRecordToAdd("Inv2") = String.Format("{0:0}", Me.WeightToViewNoFormat(m_objQueueRecord.Inventory2))

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DalnoMex.Utilities.DisposeObject(m_objQueueRecord)
        DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)

    End Sub
    Protected Overrides Sub SetLanguageColumns()

        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()

        ' Headers come from the language keys RSW2_His_FeedSupply_Col0, Col1 and so on, one per DB
        ' column name, and the list is then stored under the table name.
        Dim lang_str As String = "RSW2_His_FeedSupply_Col"
        For i As Integer = 0 To Me.m_strListDBTableColumnsNames.Count - 1
            Me.m_strListLanguageColumnsNames.Add(Me.Language(lang_str & i).ToString)
        Next
        Me.m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, Me.m_strListLanguageColumnsNames)

    End Sub

#End Region
End Class

''' <summary>
''' Follows the same queue-to-row flow as HistoryFeedSupply, but for a record holding a 32-bit
''' clock, an index, feed and inventory, shown as three data columns; HistorySilo2Filling reuses it
''' for the second silo.
''' </summary>
Public Class HistorySiloFilling
    Inherits SolnoLio.cHistoryTable

#Region "DECLARATIONS"
    Protected Const FEED_FILLING As Integer = 100
    Protected m_intOffset As Integer


    ''' <summary>
    ''' A 32-bit Clock followed by three 16-bit fields, read by CopyData in this order; RecordIndex
    ''' must not be zero.
    ''' </summary>
    Protected Structure FeedFilling_Struct
        Dim Clock As UInt32
        Dim RecordIndex As UInt16
        Dim Feed As Int16
        Dim Inventory As Int16
    End Structure

#End Region

#Region "CONSTRUCTOR"


    ''' <summary>
    ''' Sets up silo 1 with the Silo1 Filling name and its command ID; a subclass that changes the
    ''' name has to call CreateHistoryDBTable again, as HistorySilo2Filling does.
    ''' </summary>
    Public Sub New()

        Me._ShowColumnsHeader = True
        Me.m_objHistoryRecord = New FeedFilling_Struct

        Me.struct_size = DalnoMex.Utilities.sizeof(Me.m_objHistoryRecord)
        DalnoMex.Utilities.DisposeObject(Me.m_objHistoryRecord)

        Me.m_strListDBTableColumnsNames.Remove("GrowthDay")
        Me.m_strListDBTableColumnsNames.AddRange({"Date", "Filling", "Inventory"})

        Me.m_strTableName = "Silo1 Filling"
        Me.CreateHistoryDBTable()
        Me.select_last_row = True
        Me.m_intRecordSize = Me.struct_size
        Me.m_intTableCommandID = &H1A

    End Sub

#End Region

#Region "METHODS"

    Protected Overrides Sub AddReceivedRecordToDB()

        m_objQueueRecord = m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex

        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

        ' Clock is converted from DOS time format, and only its date part is kept.
        m_objTableRecordToAdd("Date") = DalnoMex.Utilities.FromDosTimeFormatToTime(m_objQueueRecord.Clock, DalnoMex.Date_Part.date_only)
        ' Feed and inventory are rounded to whole numbers the same way as in HistoryFeedSupply.
        m_objTableRecordToAdd("Filling") = String.Format("{0:0}", Me.WeightToViewNoFormat(m_objQueueRecord.Feed))
        m_objTableRecordToAdd("Inventory") = String.Format("{0:0}", Me.WeightToViewNoFormat(m_objQueueRecord.Inventory))

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DalnoMex.Utilities.DisposeObject(m_objQueueRecord)
        DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)

    End Sub
    Protected Overrides Sub SetLanguageColumns()

        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()

        Dim lang_str As String = "RSW2_His_Filling_Silo_col"
        ' Key col0 is used as it is, while col1 onward get " 1" added; with four DB column names
        ' the list holds one plain entry and three suffixed ones.
        Me.m_strListLanguageColumnsNames.Add(Me.Language(lang_str & "0").ToString)
        For i As Integer = 1 To Me.m_strListDBTableColumnsNames.Count - 1
            Me.m_strListLanguageColumnsNames.Add(Me.Language(lang_str & i).ToString & " 1" )
        Next
        Me.m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, Me.m_strListLanguageColumnsNames)

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)


        Dim intBytesConverted As Short = 0 'This is the pointer the buffer.

        Try

            ' Same loop and zero-index rule as HistoryFeedSupply.CopyData: records read before a
            ' zero index stay queued, and the rest of the block is dropped.
            For index As Short = 0 To m_intNofRecordsInBlock - 1

                m_objHistoryRecord = New FeedFilling_Struct

                DalnoMex.Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Clock, data_direction, intBytesConverted, Me.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, intBytesConverted, Me.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Feed, data_direction, intBytesConverted, Me.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Inventory, data_direction, intBytesConverted, Me.IsBigEndian)


                Me.m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

                If Me.m_intCurrentPCIndex = 0 Then
                    Throw New Exception("ZERO INDEX")
                End If

                Me.m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)

            'If index exceded 65500 turn to zero,
            'The sender probably restarted and didn't erase the sd card.
            'The only solution is to erase the sd card.
            If ex.Message.Contains("ZERO INDEX") Then
                Throw New Exception("Invalid Data Received From Controller: Record Index Turn To 0 (Zero) Inside the Buffer!!!")
            End If

            ' The message prefix is the same fixed text used in HistoryFeedSupply.
            Throw New Exception("RSW/HistoryAlarms" & vbCrLf & ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Unlike HistoryFeedSupply, this relabels headers whatever the Table_Version, and again it
    ''' skips the last name in the language list.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        For i As Integer = 0 To Me.m_strListLanguageColumnsNames.Count - 2

            dg_display.TheDataGrid.Columns(i).HeaderText = Me.m_strListLanguageColumnsNames(i)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.ReadOnly = True

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        ' Three data columns, matching the Date, Filling and Inventory names added in the
        ' constructor.
        Me.m_intTableTotalColumns = 3
        Me.m_intTableTotalRows = m_dtObjTableDB.Rows.Count

    End Sub
#End Region
End Class

''' <summary>
''' Takes all parsing and display from HistorySiloFilling and changes only the name, the command ID
''' and the header suffix.
''' </summary>
Public Class HistorySilo2Filling
    Inherits HistorySiloFilling

#Region "CONSTRUCTOR"

    ''' <summary>
    ''' The base constructor has already run with the silo 1 name and ID; this overwrites both and
    ''' calls CreateHistoryDBTable again so that it runs with the Silo2 name.
    ''' </summary>
    Public Sub New()
        Me.m_strTableName = "Silo2 Filling"
        Me.CreateHistoryDBTable()
        Me.m_intTableCommandID = &H1B
    End Sub

#End Region

#Region "METHODS"

    Protected Overrides Sub SetLanguageColumns()

        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()

        Dim lang_str As String = "RSW2_His_Filling_Silo_col"
        Me.m_strListLanguageColumnsNames.Add(Me.Language(lang_str & "0").ToString)
        For i As Integer = 1 To Me.m_strListDBTableColumnsNames.Count - 1
            ' Same language keys as silo 1, with " 2" added from col1 on, so the two silo grids
            ' can be told apart.
            Me.m_strListLanguageColumnsNames.Add(Me.Language(lang_str & i).ToString & " 2")
        Next
        Me.m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, Me.m_strListLanguageColumnsNames)

    End Sub


#End Region


End Class
