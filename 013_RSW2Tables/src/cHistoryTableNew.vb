' Turns blocks of history records received from a controller into display rows for alarm, event
' and feed supply tables, and gives several property-based history tables their command IDs. Each
' table's CopyData decodes m_intNofRecordsInBlock fixed-size structures from conv_buf into
' m_objRecordsQueue. AddReceivedRecordToDB dequeues one record, formats it, appends a row to
' m_dtObjTableDB and logs its index in m_intListAddedIndexes. Column names and their language
' captions are built as parallel lists, and PrepareGridForDisplay copies the captions onto the
' grid. HistoryEvents reuses the alarm code with a different table name, command ID and message
' lookup. The feed supply table builds its columns in InitializeTable, so RSW2Type has to be set
' before that call.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio


Public Class HistoryAlarms
    Inherits cHistoryTable

    ''' <summary>
    ''' The record structure is created only to measure its byte size, which becomes
    ''' m_intRecordSize. The column list is adjusted before CreateHistoryDBTable so the table gets
    ''' the inherited columns minus GrowthDay, plus the four display columns.
    ''' </summary>
    Public Sub New()
        Me._ShowColumnsHeader = True


        Me.m_objHistoryRecord = New Message_Struct
        Me.struct_size = Utilities.sizeof(Me.m_objHistoryRecord)

        Utilities.DisposeObject(Me.m_objHistoryRecord)

        ' Message_Struct has no growth day field, so that column would never be filled.
        Me.m_strListDBTableColumnsNames.Remove("GrowthDay")
        Me.m_strListDBTableColumnsNames.AddRange(New String() {"#", "Message", "Time", "Date"})

        Me.m_strTableName = "Alarms"

        Me.CreateHistoryDBTable()

        Me.select_last_row = True
        Me.m_intRecordSize = struct_size
        Me.m_intTableCommandID = 39
        Me.m_boolUseGraph = False


    End Sub
    Protected m_intOffset As Int32
    ''' <summary>
    ''' GetAlaramMessage indexes this collection, so it must be assigned through AlarmLangCollection
    ''' before any alarm row is built.
    ''' </summary>
    Protected m_objLanguage As MyCol
    Public Overrides Property AlarmLangCollection As MyCol
        Get
            Return m_objLanguage
        End Get
        Set(ByVal value As MyCol)
            m_objLanguage = value
        End Set
    End Property
    Public Overrides Property PCTableIndex As Int64
        Get
            Return m_intCurrentPCIndex
        End Get
        Set(ByVal value As Int64)
            m_intCurrentPCIndex = value
        End Set
    End Property
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    End Sub


    ''' <summary>
    ''' Each record is read field by field in Message_Struct order, with the same data_i passed
    ''' across all records, so the read order must match the record layout. A record whose index is
    ''' 0 aborts the block, but records enqueued before it stay in the queue.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim data_i As Int16 = 0

        Try

            Dim i As Int16
            For i = 0 To m_intNofRecordsInBlock - 1

                m_objHistoryRecord = New Message_Struct
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, data_i, Me.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.SourceCode, data_direction, data_i, Me.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Clock, data_direction, data_i, Me.IsBigEndian)
                ' The last decoded index is kept here and is readable through PCTableIndex.
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

                ' A zero index marks an invalid record. The marker text lets the Catch below tell
                ' it apart from conversion errors and replace it with a descriptive message.
                If m_intCurrentPCIndex = 0 Then
                    Throw New Exception("ZERO INDEX")
                End If

                Me.m_objRecordsQueue.Enqueue(Me.m_objHistoryRecord)

                Utilities.DisposeObject(Me.m_objHistoryRecord)

            Next

        Catch ex As Exception

            Utilities.DisposeObject(Me.m_objHistoryRecord)

            If ex.Message.Contains("ZERO INDEX") Then
                Throw New Exception("Invalid Data Received From Controller: Record Index Turn To 0 (Zero) Inside the Buffer!!!")
            Else


                ' Any other error is rethrown as a new exception whose message is prefixed with
                ' the table name.
                Throw New Exception("RSW/HistoryAlarms" & vbCrLf & ex.Message)
            End If
        End Try



    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Int16
        ' With 4 total columns this sets headers for columns 0 to 3, the same columns the
        ' alignment below covers.
        Dim max_col As Int16 = m_intTableTotalColumns - 1
        For i = 0 To max_col
            dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
        Next

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.ReadOnly = True

        Return True

    End Function
    ''' <summary>
    ''' The column count is fixed at 4 whatever the DB column list holds. The row count mirrors the
    ''' DataTable.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 4
        Me.m_intTableTotalRows = m_dtObjTableDB.Rows.Count

    End Sub
    Protected Overrides Sub AddReceivedRecordToDB()


        Me.m_objQueueRecord = Me.m_objRecordsQueue.Dequeue

        Me.m_objTableRecordToAdd = Me.m_dtObjTableDB.NewRow

        Me.m_objTableRecordToAdd("RecordIndex") = Me.m_objQueueRecord.RecordIndex
        ' Val turns the stored cell back into a number for the added-index list.
        Me.m_intListAddedIndexes.Add(Val(Me.m_objTableRecordToAdd("RecordIndex")))

        Me.m_objTableRecordToAdd("#") = Me.m_objQueueRecord.RecordIndex

        ' HistoryEvents inherits this method, so the table name picks the lookup. Alarms decode
        ' SourceCode through GetAlaramMessage. Events use RSW2_His_Events plus the code, so code
        ' 12 gives RSW2_His_Events12; LTrim/RTrim strip the leading space that Str adds to
        ' positive numbers.
        If Me.m_strTableName = "Alarms" Then
            Me.m_objTableRecordToAdd("Message") = GetAlaramMessage(Me.m_objQueueRecord.SourceCode)
        Else
            Me.m_objTableRecordToAdd("Message") = Me.Language("RSW2_His_Events" & LTrim(RTrim(Str(Me.m_objQueueRecord.SourceCode))))
        End If


        ' Clock holds one DOS-format timestamp, which is split into a time cell and a date cell.
        Me.m_objTableRecordToAdd("Time") = Utilities.FromDosTimeFormatToTime(Me.m_objQueueRecord.Clock, Date_Part.Time)
        Me.m_objTableRecordToAdd("Date") = Utilities.FromDosTimeFormatToTime(Me.m_objQueueRecord.Clock, Date_Part.DatePrt)


        Me.m_dtObjTableDB.Rows.Add(Me.m_objTableRecordToAdd)
        Utilities.DisposeObject(Me.m_objQueueRecord)

        Utilities.DisposeObject(Me.m_objTableRecordToAdd)

    End Sub

    ''' <summary>
    ''' The low byte of the code selects the language text, and the value above it is inserted at
    ''' the first '#'. For example, code 515 gives low byte 3, key Alarm_List_3, and Fix(515/256) =
    ''' 2, so "Silo # empty" becomes "Silo 2 empty". When the upper part is 0 the '#' is simply
    ''' removed; text without '#' is returned unchanged. Code 0 returns "....." without any lookup.
    ''' </summary>
    Private Function GetAlaramMessage(ByVal AlarmCode As Integer) As String

        Dim lines As Integer
        Dim AlarmString As String
        Dim result As String

        If (AlarmCode = 0) Then
            Return "....."
        End If

        AlarmString = m_objLanguage("Alarm_List_" & LTrim(RTrim(Str(AlarmCode And 255))))
        lines = InStr(AlarmString, "#")
        If (lines > 0) Then

            result = Left(AlarmString, (lines - 1))
            If (Fix((AlarmCode / 256)) <> 0) Then
                result = (result & Fix((AlarmCode / 256)))
            End If

            ' Right keeps everything after the '#', so only the first '#' is replaced.
            result = (result & Right(AlarmString, (Len(AlarmString) - lines)))

            AlarmString = result

        End If

        Return AlarmString

    End Function
    ''' <summary>
    ''' Adds one caption per DB column name from keys RSW2_His_Alarms_Col0, Col1 and so on.
    ''' HistoryEvents shares these keys. Both lists are cleared first, so repeated calls replace the
    ''' set stored under the table name rather than adding to it.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumns()
        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()

        Dim base_name As String = "RSW2_His_Alarms_Col"
        Dim i As Int16
        For i = 0 To Me.m_strListDBTableColumnsNames.Count - 1
            Me.m_strListLanguageColumnsNames.Add(Language(base_name & i).ToString)
        Next

        Me.m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub

    ''' <summary>
    ''' The field order and widths define both the record layout decoded in CopyData and the size
    ''' measured in the constructor. Changing either shifts every following field.
    ''' </summary>
    Public Structure Message_Struct

        Dim RecordIndex As UInt16
        Dim SourceCode As UInt16
        Dim Clock As UInt32
    End Structure


End Class

''' <summary>
''' The base constructor has already built the table as Alarms. Renaming it and calling
''' CreateHistoryDBTable again gives it the Events name, and AddReceivedRecordToDB then takes the
''' events branch because the name is no longer "Alarms".
''' </summary>
Public Class HistoryEvents
    Inherits HistoryAlarms

    Public Sub New()

        Me.m_strTableName = "Events"
        Me.CreateHistoryDBTable()

        Me.m_intTableCommandID = 37

    End Sub


End Class

''' <summary>
''' Each of these classes only assigns the command ID used by HistoryPropertyBaseTable; all other
''' behaviour comes from that base.
''' </summary>
Public Class HistoryFeedIndexesNew
    Inherits HistoryPropertyBaseTable

    Public Sub New()

        MyBase.m_intTableCommandID = 30


    End Sub


End Class
Public Class HistorySilo1FillingIndexesNew
    Inherits HistoryPropertyBaseTable

    Public Sub New()

        MyBase.m_intTableCommandID = 24


    End Sub


End Class

Public Class HistorySilo2FillingIndexesNew
    Inherits HistoryPropertyBaseTable

    Public Sub New()

        MyBase.m_intTableCommandID = 25


    End Sub


End Class
Public Class HistoryLoadingSilo1Indexes
    Inherits HistoryPropertyBaseTable

    Public Sub New()

        MyBase.m_intTableCommandID = 51


    End Sub


End Class
Public Class HistoryLoadingSilo2Indexes
    Inherits HistoryPropertyBaseTable

    Public Sub New()

        MyBase.m_intTableCommandID = 52


    End Sub


End Class
Public Class HistoryMaleConsuptionIndexes
    Inherits HistoryPropertyBaseTable

    Public Sub New()

        MyBase.m_intTableCommandID = 32


    End Sub


End Class

Public Class HistoryFemaleConsuptionIndexes
    Inherits HistoryPropertyBaseTable

    Public Sub New()

        MyBase.m_intTableCommandID = 31


    End Sub


End Class

Public Class HistoryFeedWaterIndexesNew
    Inherits HistoryPropertyBaseTable

    Public Sub New()

        MyBase.m_intTableCommandID = 61


    End Sub


End Class
Public Class HistoryAlarmIndexesNew
    Inherits HistoryPropertyBaseTable

    Public Sub New()

        MyBase.m_intTableCommandID = 35


    End Sub


End Class
Public Class HistoryEventsIndexesNew
    Inherits HistoryPropertyBaseTable

    Public Sub New()

        MyBase.m_intTableCommandID = 48


    End Sub


End Class

''' <summary>
''' The empty overrides let derived tables supply only what they need. RSW2Type holds the controller
''' type that HistoryFeedSupplyNew reads when it builds its columns and captions.
''' </summary>
Public Class cRSWHistoryTable
    Inherits cHistoryTable


    Public Sub New()

    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
    End Sub

    Protected Overrides Sub SetLanguageColumns()

    End Sub

    Protected m_enumRSW2Type As RSW2_TYPES
    Public Property RSW2Type As RSW2_TYPES
        Get
            Return m_enumRSW2Type
        End Get
        Set(ByVal value As RSW2_TYPES)
            Me.m_enumRSW2Type = value
        End Set
    End Property
End Class
Public Class HistoryFeedSupplyNew
    Inherits cRSWHistoryTable


    ''' <summary>
    ''' Unlike the alarm table, the DB table is not built here; that waits for InitializeTable, once
    ''' RSW2Type is known.
    ''' </summary>
    Public Sub New()

        Me._ShowColumnsHeader = True

        Me.m_strTableName = "Feed Supply"

        Me.select_last_row = True
        Me.m_intTableCommandID = 34

    End Sub
    Protected m_intOffset As Int32
    ''' <summary>
    ''' The _3EXLL type keeps the inherited GrowthDay column and other types drop it; both then
    ''' append the six supply columns. The struct size, DB table and captions are set only after the
    ''' column list is final.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        If m_enumRSW2Type = RSW2_TYPES._3EXLL Then
            m_strListDBTableColumnsNames.AddRange(New String() {"Date1", "Supply1", "Inv1", "Date2", "Supply2", "Inv2"})
        Else
            Me.m_strListDBTableColumnsNames.Remove("GrowthDay")
            Me.m_strListDBTableColumnsNames.AddRange(New String() {"Date1", "Supply1", "Inv1", "Date2", "Supply2", "Inv2"})

        End If

        Me.m_objHistoryRecord = New FeedSupply_Struct
        Me.struct_size = Utilities.sizeof(Me.m_objHistoryRecord)

        Utilities.DisposeObject(Me.m_objHistoryRecord)

        Me.CreateHistoryDBTable()

        Me.m_intRecordSize = struct_size
        Me.SetLanguageColumns()
    End Sub
    ''' <summary>
    ''' Fields are read in FeedSupply_Struct order with one running data_i. Unlike the alarm table
    ''' there is no zero-index check, and errors are rethrown unchanged.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim data_i As Int16 = 0

        Try

            Dim i As Int16
            For i = 0 To m_intNofRecordsInBlock - 1

                m_objHistoryRecord = New FeedSupply_Struct
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Ddate, data_direction, data_i, Me.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, data_i, Me.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, data_i, Me.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Qty1, data_direction, data_i, Me.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Qty2, data_direction, data_i, Me.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Inventory1, data_direction, data_i, Me.IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Inventory2, data_direction, data_i, Me.IsBigEndian)

                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex


                Me.m_objRecordsQueue.Enqueue(Me.m_objHistoryRecord)
                Utilities.DisposeObject(Me.m_objHistoryRecord)

            Next

        Catch ex As Exception

            Utilities.DisposeObject(Me.m_objHistoryRecord)

            Throw

        End Try

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean


        ' The grid is configured only for table version 5 or later; older versions leave it
        ' untouched but still return True.
        If Me.Table_Version >= 5 Then
            DisplayDataGridVer5(dg_display)
        End If

        Return True

    End Function

    Private Function DisplayDataGridVer5(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Int16
        ' The loop stops at Count - 2, so the last caption in the list is not applied. Every other
        ' column is centered.
        For i = 0 To m_strListLanguageColumnsNames.Count - 2
            dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.ReadOnly = True

        Return True

    End Function
    Public Overrides Sub SetRowsAndColsNum()

        ' _3EXLL has one more column, matching the GrowthDay column it keeps.
        If m_enumRSW2Type = RSW2_TYPES._3EXLL Then
            Me.m_intTableTotalColumns = 7
        Else
            Me.m_intTableTotalColumns = 6
        End If
        Me.m_intTableTotalRows = m_dtObjTableDB.Rows.Count

    End Sub


    Private Sub UpdateDataGridVer5(ByRef dg_table As datagridTable)

        Me.UpdateHelpArray(dg_table)

    End Sub
    Protected Overrides Sub AddReceivedRecordToDB()


        Me.m_objQueueRecord = Me.m_objRecordsQueue.Dequeue

        Me.m_objTableRecordToAdd = Me.m_dtObjTableDB.NewRow
        Me.m_objTableRecordToAdd("RecordIndex") = Me.m_objQueueRecord.RecordIndex
        Me.m_intListAddedIndexes.Add(Val(Me.m_objTableRecordToAdd("RecordIndex")))


        ' Only _3EXLL tables have a GrowthDay column, and writing a column the DataRow lacks would
        ' throw.
        If m_enumRSW2Type = RSW2_TYPES._3EXLL Then
            Me.m_objTableRecordToAdd("GrowthDay") = Me.m_objQueueRecord.GrowthDay
        End If


        ' The record carries a single date, so Date1 and Date2 always hold the same text.
        Me.m_objTableRecordToAdd("Date1") = Utilities.FromIntToDate_DosFormat(Me.m_objQueueRecord.Ddate).ToShortDateString
        ' Weights go through WeightToViewNoFormat, and the {0:0} format prints them with no
        ' decimal places.
        Me.m_objTableRecordToAdd("Supply1") = String.Format("{0:0}", Me.WeightToViewNoFormat(Me.m_objQueueRecord.Qty1))
        Me.m_objTableRecordToAdd("Inv1") = String.Format("{0:0}", Me.WeightToViewNoFormat(Me.m_objQueueRecord.Inventory1))

        Me.m_objTableRecordToAdd("Date2") = Utilities.FromIntToDate_DosFormat(Me.m_objQueueRecord.Ddate).ToShortDateString
        Me.m_objTableRecordToAdd("Supply2") = String.Format("{0:0}", Me.WeightToViewNoFormat(Me.m_objQueueRecord.Qty2))
        Me.m_objTableRecordToAdd("Inv2") = String.Format("{0:0}", Me.WeightToViewNoFormat(Me.m_objQueueRecord.Inventory2))

        Me.m_dtObjTableDB.Rows.Add(Me.m_objTableRecordToAdd)
        Utilities.DisposeObject(Me.m_objQueueRecord)

        Utilities.DisposeObject(Me.m_objTableRecordToAdd)

    End Sub

    ''' <summary>
    ''' _3EXLL uses the _New caption keys, such as RSW2_His_FeedSupply_Col_New0, because its column
    ''' list still contains GrowthDay.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumns()
        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()

        Dim base_name As String
        If Me.m_enumRSW2Type = RSW2_TYPES._3EXLL Then
            base_name = "RSW2_His_FeedSupply_Col_New"
        Else
            base_name = "RSW2_His_FeedSupply_Col"
        End If
        Dim i As Int16
        For i = 0 To Me.m_strListDBTableColumnsNames.Count - 1
            Me.m_strListLanguageColumnsNames.Add(Language(base_name & i).ToString)
        Next

        Me.m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub

    ''' <summary>
    ''' Ddate is a DOS-format date decoded by FromIntToDate_DosFormat. GrowthDay is read for every
    ''' type but stored only for _3EXLL.
    ''' </summary>
    Public Structure FeedSupply_Struct

        Dim Ddate As UInt16
        Dim GrowthDay As Int16
        Dim RecordIndex As UInt16
        Dim Qty1, Qty2 As Int16                             ' Feed Qty supplied
        Dim Inventory1, Inventory2 As Int16                   ' Feed Inventory


    End Structure

End Class
