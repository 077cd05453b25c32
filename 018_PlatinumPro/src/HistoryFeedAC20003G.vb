''' <summary>
''' Decodes blocks of feed history records received from a controller, keeps a subset of their
''' fields as rows of a data table, and sets up the grid and chart that show them. InitializeTable
''' works out the per-record byte size from Table_Version. CopyData walks a block in conv_buf and
''' enqueues one structure per record. AddReceivedRecordToDB later dequeues one record at a time and
''' writes it as a row. The byte count in InitializeTable and the field sequence in CopyData must
''' agree for each table version. SetLanguageColumns builds the header texts that
''' PrepareGridForDisplay applies to the grid columns.
''' </summary>
Public Class HistoryFeedAC20003G
    Inherits cPlatinumProHistoryTable

#Region " Internal Structure Record "

    ''' <summary>
    ''' Declared in the same order as the full version-3 field sequence in CopyData, so its measured
    ''' size is the largest record. Versions 1 and 2 read fewer of these fields, in the same
    ''' relative order. Change fields are signed 16-bit values, while the feeder amounts are
    ''' unsigned 32-bit values.
    ''' </summary>
    Private Structure FeedHistoryRecordData
        Public GrowthDay As Int16
        Public RecordIndex As UInt16
        Public ChangeTotal As Int16
        Public ChangeFeeder_1 As Int16
        Public ChangeFeeder_2 As Int16
        Public ChangeFeeder_3 As Int16
        Public ChangeFeeder_4 As Int16
        Public ChangeFeeder_5 As Int16
        Public ChangeFeeder_6 As Int16
        Public ChangeFeeder_7 As Int16
        Public ChangeFeeder_8 As Int16
        Public ChangeFeeder_9 As Int16
        Public ChangeFeeder_10 As Int16
        Public FeederTotal As UInt32
        Public Feeder_1 As UInt32
        Public Feeder_2 As UInt32
        Public Feeder_3 As UInt32
        Public Feeder_4 As UInt32
        Public Feeder_5 As UInt32
        Public Feeder_6 As UInt32
        Public Feeder_7 As UInt32
        Public Feeder_8 As UInt32
        Public Feeder_9 As UInt32
        Public Feeder_10 As UInt32
        Public PerBird As Single
    End Structure

#End Region

    ''' <summary>
    ''' Fixes the table identity and the eight data-table columns that AddReceivedRecordToDB fills
    ''' and that SetLanguageColumns counts.
    ''' </summary>
    Public Sub New()

        m_strTableName = "Feed"
        '
        _ShowColumnsHeader = True
        '
        DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)

        ' The order here is the order LoadChart relies on when it removes columns by position. The
        ' Count of this list also sets how many header keys SetLanguageColumns looks up.
        m_strListDBTableColumnsNames.AddRange(New String() {"GrowthDay", _
                                          "RecordIndex", "FeederTotal", "ChangeTotal", "Feeder_1", _
                                          "ChangeFeeder_1", "Feeder_2", "ChangeFeeder_2"})
        '
        select_last_row = True

        ' Set the Table Command Value
        m_intTableCommandID = 85

    End Sub

    ''' <summary>
    ''' Runs the base initialization first, then measures a temporary record to decide how many
    ''' bytes one record of the current table version occupies.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' This instance exists only so sizeof can measure the structure and its individual fields.
        m_objHistoryRecord = New FeedHistoryRecordData

        ' Calculate the Record Size
        struct_size = DalnoMex.Utilities.sizeof(m_objHistoryRecord)

        ' Check the Table Version
        Select Case Table_Version
            ' Version 1 lacks PerBird and feeders 5 to 10 in both the change and amount groups.
            ' With 2-byte Int16, 4-byte UInt32 and 4-byte Single, that is 4 + 6*2 + 6*4 = 40 bytes
            ' fewer. This matches the 12 fields CopyData reads for version 1.
            Case 1
                Dim size_non_support As Integer = 0
                '
                size_non_support = _
                    DalnoMex.Utilities.sizeof(m_objHistoryRecord.PerBird) + _
                    (DalnoMex.Utilities.sizeof(m_objHistoryRecord.ChangeFeeder_5) * 6) + _
                    (DalnoMex.Utilities.sizeof(m_objHistoryRecord.Feeder_5) * 6)
                '
                struct_size -= size_non_support
            ' Version 2 has every field except PerBird, so only its 4 bytes are removed.
            Case 2
                struct_size -= DalnoMex.Utilities.sizeof(m_objHistoryRecord.PerBird)
            ' Any version other than 1 or 2 is treated as the full structure, the same layout
            ' CopyData reads in its Case Else.
            Case Else
                struct_size = DalnoMex.Utilities.sizeof(m_objHistoryRecord)
        End Select

        ' The measured record is released before the data table is built. m_intRecordSize is only
        ' updated afterwards, from the struct_size chosen above.
        DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)
        ' prepare the data table for all Parms under this table (active agro unit in factory)
        Me.CreateHistoryDBTable()

        ' Update the Table Item Size (including all line's data) in bytes
        Me.m_intRecordSize = struct_size

    End Sub

    ''' <summary>
    ''' Moves every record of the block between conv_buf and a fresh structure, one field at a time.
    ''' The same field sequence is used whichever data_direction is passed. buffer_position is set
    ''' to zero only once, before the loop, and is handed to every converter call. Records are
    ''' therefore laid back to back at whatever offset the previous record's calls leave it.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' START AT BUFFER POSITION ZERO
        Dim buffer_position As Integer = 0

        ' PASS OVER ALL RECORDS IN BLOCK
        For idx As Integer = 0 To m_intNofRecordsInBlock - 1

            ' Set object to none existing
            m_objHistoryRecord = New FeedHistoryRecordData

            ' Check the Table Version
            Select Case Table_Version
                ' Twelve fields in this order: day, index, total change, changes 1 to 4, total
                ' amount, amounts 1 to 4.
                Case 1
                    ' Insert The Column(s) For Table Structure Version 1
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeTotal, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_1, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_2, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_3, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_4, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.FeederTotal, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_1, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_2, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_3, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_4, data_direction, buffer_position)
                ' All change and amount fields for feeders 1 to 10, but no PerBird.
                Case 2
                    ' Insert The Column(s) For Table Structure Version 2
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeTotal, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_1, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_2, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_3, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_4, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_5, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_6, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_7, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_8, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_9, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_10, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.FeederTotal, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_1, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_2, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_3, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_4, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_5, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_6, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_7, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_8, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_9, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_10, data_direction, buffer_position)
                ' Full layout, ending with PerBird, for any version other than 1 or 2.
                Case Else
                    ' Insert The Column(s) For Table Structure Version 3
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeTotal, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_1, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_2, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_3, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_4, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_5, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_6, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_7, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_8, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_9, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_10, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.FeederTotal, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_1, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_2, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_3, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_4, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_5, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_6, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_7, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_8, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_9, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_10, data_direction, buffer_position)
                    DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.PerBird, data_direction, buffer_position)
            End Select

            ' Get the Record PC ID to Return Back Acknowledge
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

            ' Is Waiting Record ID Found Inside the Buffer
            If m_intCurrentPCIndex = 0 Then

                ' Throwing here stops the loop. Records already enqueued from earlier in the same
                ' block stay in the queue, and the rest of the block is not processed.
                Throw New System.Exception("Invalid Data Received From Controller: Record Index Turn To 0 (Zero) Inside the Buffer!!!")

            Else

                ' Enqueue Records to Records Queue List
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)

            End If

            ' Dispose the Temp Object
            DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)

        Next

    End Sub

    ''' <summary>
    ''' Consumes one queued record per call and turns it into one data-table row. Only the eight
    ''' constructor columns are filled. Feeders 3 to 10 and PerBird are read by CopyData but never
    ''' stored.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()

        ' Any failure is logged with the controller and command IDs instead of being raised. The
        ' record has already been dequeued by then, so a failed record is not retried.
        Try

            ' Take the First Item Out of the Queue
            m_objQueueRecord = m_objRecordsQueue.Dequeue()

            ' Create New Row Inside Table
            m_objTableRecordToAdd = m_dtObjTableDB.NewRow

            ' Add Growth Day Inside DB
            m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay

            ' Add Record Index Inside DB
            m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex

            ' The index is read back from the row through Val and kept in m_intListAddedIndexes
            ' alongside the row.
            m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

            ' Add Change Total Inside DB
            m_objTableRecordToAdd.Item("ChangeTotal") = IIf( _
                m_objQueueRecord.ChangeTotal = -1 Or m_objQueueRecord.ChangeTotal = 255, Language.Item("PP_na"), _
                m_objQueueRecord.ChangeTotal)

            ' Add feeder type 1 change Inside DB
            m_objTableRecordToAdd.Item("ChangeFeeder_1") = IIf( _
                m_objQueueRecord.ChangeFeeder_1 = -1 Or m_objQueueRecord.ChangeFeeder_1 = 255, Language.Item("PP_na"), _
                m_objQueueRecord.ChangeFeeder_1)

            ' Add feeder type 2 change Inside DB
            m_objTableRecordToAdd.Item("ChangeFeeder_2") = IIf( _
                m_objQueueRecord.ChangeFeeder_2 = -1 Or m_objQueueRecord.ChangeFeeder_2 = 255, Language.Item("PP_na"), _
                m_objQueueRecord.ChangeFeeder_2)

            ' Add Total Feeder Inside DB
            m_objTableRecordToAdd.Item("FeederTotal") = _
                Fix(Me.RoundNumber(Me.WeightToViewNoFormat(CSng(m_objQueueRecord.FeederTotal / 10.0)), 0))

            ' Add feeder type 1 Inside DB
            m_objTableRecordToAdd.Item("Feeder_1") = _
                Fix(Me.RoundNumber(Me.WeightToViewNoFormat(CSng(m_objQueueRecord.Feeder_1 / 10.0)), 0))

            ' Add feeder type 2 Inside DB
            m_objTableRecordToAdd.Item("Feeder_2") = _
                Fix(Me.RoundNumber(Me.WeightToViewNoFormat(CSng(m_objQueueRecord.Feeder_2 / 10)), 0))

            ' Add Row With Data Into the Table
            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        Catch ex As Exception

            ' The row is added only if every assignment above succeeded, so a failure leaves no
            ' partial row in the table.
            DalnoMex.Utilities.WriteErrorToFile("HistoryFeed", "AddReceivedRecordToDB", m_intControllerID, m_intTableCommandID, ex.ToString())

        End Try

        ' Placed after the Try block so the temporary row and record are released on both the
        ' success and the error path.
        DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)
        DalnoMex.Utilities.DisposeObject(m_objQueueRecord)

    End Sub

    ''' <summary>
    ''' Applies the translated headers and centred alignment to the first m_intTableTotalColumns
    ''' grid columns. Any exception, for example too few header texts for that many columns, makes
    ''' it return False instead of raising.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Try

            Dim current_column_index As Integer

            ' Set the Columns Headher Text
            For current_column_index = 0 To m_intTableTotalColumns - 1

                ' Set Data Grid Header Language Columns Names
                dg_display.TheDataGrid.Columns.Item(current_column_index).HeaderText = m_strListLanguageColumnsNames.Item(current_column_index)

                dg_display.set_ColumnAlignment(current_column_index, DataGridViewContentAlignment.MiddleCenter)

            Next

            ' Set the Read Only Property
            dg_display.TheDataGrid.ReadOnly = True
            ' Keeps the first column, the day column, visible while scrolling sideways.
            dg_display.TheDataGrid.Columns(0).Frozen = True
            '
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Both lists are cleared first so a repeated call starts from empty rather than appending to
    ''' earlier entries.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumns()

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        m_strListLanguageColumnsNames.Add(Language.Item("PP_Day"))

        ' With the eight column names from the constructor, i runs from 1 to 6. Together with the
        ' day header that gives seven header texts.
        For i As Integer = 1 To m_strListDBTableColumnsNames.Count - 2
            m_strListLanguageColumnsNames.Add(Language.Item("FeedHistoryColumnsHeader" & i))
        Next

        ' The finished header list is stored under the table name "Feed".
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, _
                                             m_strListLanguageColumnsNames)

    End Sub

    ''' <summary>
    ''' Charts a copy of the grid's data so the displayed table keeps all its columns. It has no
    ''' error handling and always returns True when it completes.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, file_path As String, form_title As String) As Boolean

        Dim dt As New DataTable

        dt = dg_table.GetDataTable.Copy

        ' Each RemoveAt shifts the later columns left. If the copy keeps the constructor order,
        ' removing index 2 drops FeederTotal. Index 3 then drops Feeder_1, and index 4 drops
        ' Feeder_2. That leaves day, index, ChangeTotal, ChangeFeeder_1 and ChangeFeeder_2.
        dt.Columns.RemoveAt(2)
        dt.Columns.RemoveAt(3)
        dt.Columns.RemoveAt(4)
        '
        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, TableCaption, 13, 0)
        '
        m_objChart.Language = LangCollection

        m_objChart.AllowUpdateChart = False

        m_objChart.AxisYInterval = 0

        ' The chart is initialized before it is shown, after the language and axis settings above
        ' have been assigned.
        Call m_objChart.InitializeChart()

        Call m_objChart.ShowChart()

        Return True

    End Function

End Class
