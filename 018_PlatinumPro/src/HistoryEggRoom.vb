' Reads egg room temperature and humidity history from the controller and shows it as a grid and a
' chart. The constructor measures the fixed-size record, lists the six value columns and creates
' the table. CopyData unpacks a raw block into queued records. AddReceivedRecordToDB turns one
' queued record into a row, scaling the values and replacing marker values with a localized n/a.
' SetLanguageColumns builds the headers from the same column list, so that list's order sets the
' display order.
Imports DalnoMex
Imports SolnoLio
Imports ZalviNo

Public Class HistoryEggRoom
    Inherits cHistoryTable

#Region " Needed to be overridable "

    ''' <summary>
    ''' Eight 16-bit fields. The measured size of this structure is taken as the byte length of one
    ''' record in a block.
    ''' </summary>
    Private Structure EggRoomHistoryRecordData
        Public GrowthDay As Short
        Public RecordIndex As UShort
        Public TemperateAverage As Short
        Public TemperateMinimum As Short
        Public TemperateMaximum As Short
        Public HumidityAverage As Short
        Public HumidityMinimum As Short
        Public HumidityMaximum As Short
    End Structure

#End Region

    Sub New()

        _ShowColumnsHeader = True

        m_objHistoryRecord = New EggRoomHistoryRecordData
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        Utilities.DisposeObject(m_objHistoryRecord)

        m_strTableName = "Egg Room"
        ' This order (minimum, average, maximum) sets the table and header order. CopyData reads
        ' the bytes as average, minimum, maximum, so the two are matched only by name.
        m_strListDBTableColumnsNames.AddRange(New String() {"TemperateMinimum", "TemperateAverage", "TemperateMaximum", "HumidityMinimum", "HumidityAverage", "HumidityMaximum"})

        Me.CreateHistoryDBTable()

        select_last_row = True
        m_intRecordSize = struct_size
        m_intTableCommandID = 271

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim index As Integer = 0

        'Every history record has 2 (16 bit, 16 record for each type of history) buf which need to be converted back to normal values
        For i As Integer = 0 To m_intNofRecordsInBlock - 1 Step 1

            m_objHistoryRecord = New EggRoomHistoryRecordData

            ' The order of these calls defines the byte layout: GrowthDay, RecordIndex, then
            ' temperature average, minimum and maximum, then humidity average, minimum and
            ' maximum. index keeps advancing through conv_buf across all records of the block.
            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.TemperateAverage, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.TemperateMinimum, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.TemperateMaximum, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.HumidityAverage, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.HumidityMinimum, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.HumidityMaximum, data_direction, index)

            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
            ' A zero index aborts the rest of the block with an exception. Records from this block
            ' that were already queued stay in the queue.
            If m_intCurrentPCIndex = 0 Then
                Throw New Exception("Incorrect record index received from controller")
            End If
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            Utilities.DisposeObject(m_objHistoryRecord)

        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Try
            Dim counter As Integer

            ' Starts at 1 so only the value columns are centred. Column 0, the day, gets its
            ' header below without that alignment.
            For counter = 1 To Me.m_strListLanguageColumnsNames.Count - 1
                dg_display.TheDataGrid.Columns(counter).HeaderText = Me.m_strListLanguageColumnsNames(counter)
                dg_display.ColumnAlignment(counter) = DataGridViewContentAlignment.MiddleCenter
            Next

            dg_display.TheDataGrid.Columns(0).HeaderText = Me.m_strListLanguageColumnsNames(0)
            dg_display.TheDataGrid.ReadOnly = True

            Return True

        Catch ex As Exception
            WriteErrorToFile("EggRoomHistory", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString)
            Return False

        End Try

    End Function

    Protected Overrides Sub SetLanguageColumns()

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        m_strListLanguageColumnsNames.Add(Language("PP_Day"))

        For i As Integer = 0 To Me.m_strListDBTableColumnsNames.Count - 1

            ' GrowthDay and RecordIndex are skipped. Each other column gets the header keyed by
            ' its name, for example "EggRoomHistoryColumnsHeaderTemperateMinimum".
            If m_strListDBTableColumnsNames(i) <> "GrowthDay" And m_strListDBTableColumnsNames(i) <> "RecordIndex" Then
                m_strListLanguageColumnsNames.Add(Language("EggRoomHistoryColumnsHeader" & m_strListDBTableColumnsNames(i)))
            End If

        Next

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, Me.m_strListLanguageColumnsNames)

    End Sub

#Region "Reading and Writing"

    Protected Overrides Sub AddReceivedRecordToDB()

        Dim strNA As String = ""

        m_objQueueRecord = m_objRecordsQueue.Dequeue

        ' A minimum of 10000 or 9000, or a maximum of -4000, marks all three temperature cells as
        ' n/a. This check and the two below all set the same text.
        If m_objQueueRecord.TemperateMinimum = 10000 Then
            strNA = Language("PP_na")
        End If

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

        If m_objQueueRecord.TemperateMinimum = 9000 Then
            strNA = Language("PP_na")
        End If
        If m_objQueueRecord.TemperateMaximum = -4000 Then
            strNA = Language("PP_na")
        End If
        ' IIf evaluates both branches, so TempToView runs even when n/a is shown. Values are
        ' stored in hundredths: a stored 2150 becomes 21.5 before TempToView.
        m_objTableRecordToAdd("TemperateMinimum") = IIf(strNA <> "", strNA, TempToView(m_objQueueRecord.TemperateMinimum / 100))
        m_objTableRecordToAdd("TemperateAverage") = IIf(strNA <> "", strNA, TempToView(m_objQueueRecord.TemperateAverage / 100))
        m_objTableRecordToAdd("TemperateMaximum") = IIf(strNA <> "", strNA, TempToView(m_objQueueRecord.TemperateMaximum / 100))
        ' Cleared so that a missing temperature does not blank the humidity values.
        strNA = ""

        ' Only the humidity minimum is checked, and 1000 there blanks all three humidity cells.
        ' Humidity is stored in tenths: 655 becomes 65.5.
        If m_objQueueRecord.HumidityMinimum = 1000 Then
            strNA = Language("PP_na")
        End If
        m_objTableRecordToAdd("HumidityMinimum") = IIf(strNA <> "", strNA, m_objQueueRecord.HumidityMinimum / 10)
        m_objTableRecordToAdd("HumidityAverage") = IIf(strNA <> "", strNA, m_objQueueRecord.HumidityAverage / 10)
        m_objTableRecordToAdd("HumidityMaximum") = IIf(strNA <> "", strNA, m_objQueueRecord.HumidityMaximum / 10)

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)

    End Sub

#End Region

#Region "Charting"

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, form_title As String) As Boolean

        Dim dt_tempWorkingDataTable As DataTable = New DataTable

        ' Works on a copy so chart processing does not change the grid's table.
        dt_tempWorkingDataTable = dg_table.GetDataTable.Copy

        m_objChart = New Chart(dt_tempWorkingDataTable, form_title, file_path, Me.TableCaption, 45)
        m_objChart.Language = Me.LangCollection
        m_objChart.AllowUpdateChart = False

        m_objChart.AxisYInterval = 0

        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True

    End Function

#End Region

End Class
