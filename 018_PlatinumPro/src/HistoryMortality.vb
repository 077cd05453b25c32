' Decodes blocks of mortality history records sent by a controller and turns them into rows of a
' database table, a display grid and a chart. InitializeTable picks one of two binary record
' layouts from Table_Version and sets the record size from it. CopyData then splits a received
' buffer into records of that layout and queues them, and each AddReceivedRecordToDB call moves
' one queued record into a new DataTable row. PrepareGridForDisplay and SetLanguageColumns set up
' headers and number formats, and LoadChart charts a trimmed copy of the grid's data.
Imports DalnoMex

Public Class HistoryMortality
    Inherits cPlatinumProHistoryTable


    ''' <summary>
    ''' Version 1 record layout. The version 1 branch of CopyData reads the fields in this same
    ''' order: growth day and index first, then the 16-bit counts and percents, then the 32-bit
    ''' update values.
    ''' </summary>
    Private Structure MortalityHistoryRecordData

        Dim GrowthDay As Int16

        Dim RecordIndex As UInt16

        Dim MaleMortality As Int16

        Dim FemaleMortality As Int16
        Dim TotalMortality As Int16

        Dim MaleCulled As Int16
        Dim FemaleCulled As Int16
        Dim TotalCulled As Int16

        Dim MaleTotal As Int16
        Dim FemaleTotal As Int16
        Dim TotalTotal As Int16

        Dim MalePercent As Int16 'Actually it is an int 32 but the firmware is sending a word 
        Dim FemalePercent As Int16 'Actually it is an int 32 but the firmware is sending a word 
        Dim TotalPercent As Int16 'Actually it is an int 32 but the firmware is sending a word 

        Dim MaleUpdate As Int32
        Dim FemaleUpdate As Int32
        Dim TotalUpdate As Int32

    End Structure

    ''' <summary>
    ''' Version 2 layout puts the 32-bit counts and update values first, followed by the 16-bit
    ''' growth day, index, percents and Dummy. Dummy is read so the offset moves past it, but it is
    ''' never written to the database.
    ''' </summary>
    Private Structure MortalityHistoryRecordDataNew

        Dim MaleMortality As Int32

        Dim FemaleMortality As Int32
        Dim TotalMortality As Int32

        Dim MaleCulled As Int32
        Dim FemaleCulled As Int32
        Dim TotalCulled As Int32

        Dim MaleTotal As Int32
        Dim FemaleTotal As Int32
        Dim TotalTotal As Int32

        Dim MaleUpdate As Int32
        Dim FemaleUpdate As Int32
        Dim TotalUpdate As Int32

        Dim GrowthDay As Int16

        Dim RecordIndex As UInt16

        Dim MalePercent As Int16 'Actually it is an int 32 but the firmware is sending a word 
        Dim FemalePercent As Int16 'Actually it is an int 32 but the firmware is sending a word 
        Dim TotalPercent As Int16 'Actually it is an int 32 but the firmware is sending a word 

        Dim Dummy As Int16

    End Structure

    Public Sub New()
        MyBase.New()
        Me._ShowColumnsHeader = True

        ' AddReceivedRecordToDB also writes GrowthDay and RecordIndex, which this list does not
        ' name, so the created table must already contain those columns or the row assignments
        ' throw.
        Me.m_strTableName = "Mortality"
        Me.m_strListDBTableColumnsNames.AddRange(New String() {
                                                    "TotalMortality", "TotalCulled", "TotalTotal", "TotalPercent", "TotalUpdate",
                                                    "MaleMortality", "MaleCulled", "MaleTotal", "MalePercent", "MaleUpdate",
                                                    "FemaleMortality", "FemaleCulled", "FemaleTotal", "FemalePercent", "FemaleUpdate"})
        CreateHistoryDBTable()

        Me.select_last_row = True

        Me.m_intTableCommandID = 88
    End Sub

    ''' <summary>
    ''' The base setup runs first, and then Table_Version selects the layout. The new structure
    ''' instance is only used to measure its size for struct_size and m_intRecordSize, and it is
    ''' released right after.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Select Case Table_Version
            Case 1
                Me.m_objHistoryRecord = New MortalityHistoryRecordData

            Case 2   ' new CAN bus Version
                Me.m_objHistoryRecord = New MortalityHistoryRecordDataNew
        End Select

        Me.struct_size = Utilities.sizeof(Me.m_objHistoryRecord)

        ' Default Record Length
        Me.m_intRecordSize = Me.struct_size

        Utilities.DisposeObject(Me.m_objHistoryRecord)

    End Sub

    ''' <summary>
    ''' copy_index starts at 0 and is never reset between records, so the records in conv_buf are
    ''' read back to back. The code relies on each ElementConverterA call moving copy_index past the
    ''' field it converts.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Dim copy_index As Integer = 0

        Select Case Table_Version
            Case 1
                For nofr As Integer = 0 To Me.m_intNofRecordsInBlock - 1
                    Me.m_objHistoryRecord = New MortalityHistoryRecordData
                    ' These calls must keep the field order of MortalityHistoryRecordData.
                    ' Swapping any two of them shifts every later field of this record and of each
                    ' record after it in the block.
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.GrowthDay, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.RecordIndex, data_direction, copy_index)

                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.MaleMortality, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.FemaleMortality, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.TotalMortality, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.MaleCulled, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.FemaleCulled, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.TotalCulled, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.MaleTotal, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.FemaleTotal, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.TotalTotal, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.MalePercent, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.FemalePercent, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.TotalPercent, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.MaleUpdate, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.FemaleUpdate, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.TotalUpdate, data_direction, copy_index)

                    ' A zero RecordIndex aborts the rest of the block with an exception. Records
                    ' from earlier iterations have already been enqueued and stay in the queue.
                    m_intCurrentPCIndex = Me.m_objHistoryRecord.RecordIndex

                    If Me.m_intCurrentPCIndex = 0 Then
                        Throw New Exception("Invalid Data Received From Controller: Record Index Turn To 0 (Zero) Inside the Buffer!!!")
                    End If

                    Me.m_objRecordsQueue.Enqueue(Me.m_objHistoryRecord)

                    Utilities.DisposeObject(Me.m_objHistoryRecord)
                Next

            Case 2  ' new CAN bus Version
                For nofr As Integer = 0 To Me.m_intNofRecordsInBlock - 1
                    Me.m_objHistoryRecord = New MortalityHistoryRecordDataNew

                    ' Version 2 reads the twelve 32-bit values first and only then the growth day
                    ' and index, matching MortalityHistoryRecordDataNew field for field.
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.MaleMortality, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.FemaleMortality, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.TotalMortality, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.MaleCulled, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.FemaleCulled, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.TotalCulled, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.MaleTotal, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.FemaleTotal, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.TotalTotal, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.MaleUpdate, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.FemaleUpdate, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.TotalUpdate, data_direction, copy_index)

                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.GrowthDay, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.RecordIndex, data_direction, copy_index)

                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.MalePercent, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.FemalePercent, data_direction, copy_index)
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.TotalPercent, data_direction, copy_index)

                    ' Dummy is read only so that copy_index lands on the start of the next record.
                    Utilities.ElementConverterA(Me.conv_buf, Me.m_objHistoryRecord.dummy, data_direction, copy_index)

                    m_intCurrentPCIndex = Me.m_objHistoryRecord.RecordIndex

                    If Me.m_intCurrentPCIndex = 0 Then
                        Throw New Exception("Invalid Data Received From Controller: Record Index Turn To 0 (Zero) Inside the Buffer!!!")
                    End If

                    Me.m_objRecordsQueue.Enqueue(Me.m_objHistoryRecord)

                    Utilities.DisposeObject(Me.m_objHistoryRecord)
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Headers come from m_strListLanguageColumnsNames, one per column for m_intTableTotalColumns
    ''' columns, so that list must hold at least that many entries. Any exception, including an
    ''' index past its end, shows a message box and returns False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try


            For col As Integer = 0 To m_intTableTotalColumns - 1

                dg_display.TheDataGrid.Columns(col).HeaderText = m_strListLanguageColumnsNames(col)

                dg_display.ColumnAlignment(col) = DataGridViewContentAlignment.MiddleCenter
            Next

            dg_display.TheDataGrid.ReadOnly = True

            ' The first column stays frozen and gets a wider divider, so it remains visible when
            ' the grid scrolls sideways.
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            ' The two-decimal formats sit five columns apart, the width of each Total, Male and
            ' Female group. They suit the percent values, which AddReceivedRecordToDB stores
            ' divided by 100.
            dg_display.ColumnFormat(4) = "{0:0.00}"
            dg_display.ColumnFormat(9) = "{0:0.00}"
            dg_display.ColumnFormat(14) = "{0:0.00}"

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Mortality::DisplayDataGridVer1")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Language keys are numbered from 0. With the 15 names set in the constructor, the loop runs
    ''' ii = 0 to 13 and loads MortalityHistoryColumnsHeader0 through
    ''' MortalityHistoryColumnsHeader13, which gives 14 headers.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumns()
        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()

        For ii As Integer = 0 To Me.m_strListDBTableColumnsNames.Count - 2 'remove the last dummy column
            Me.m_strListLanguageColumnsNames.Add(Me.Language("MortalityHistoryColumnsHeader" & ii))
        Next

        Me.m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, Me.m_strListLanguageColumnsNames)
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        ' Each call consumes one record queued by CopyData, in the order the records were decoded.
        ' The field reads below are late bound, so they work for either layout because both
        ' structures use the same field names.
        Me.m_objQueueRecord = Me.m_objRecordsQueue.Dequeue

        Me.m_objTableRecordToAdd = Me.m_dtObjTableDB.NewRow
        Me.m_objTableRecordToAdd("GrowthDay") = Me.m_objQueueRecord.GrowthDay

        Me.m_objTableRecordToAdd("RecordIndex") = Me.m_objQueueRecord.RecordIndex
        ' The index is read back from the row through Val and kept in m_intListAddedIndexes
        ' alongside the row itself.
        Me.m_intListAddedIndexes.Add(Val(Me.m_objTableRecordToAdd("RecordIndex")))

        Me.m_objTableRecordToAdd("MaleMortality") = Me.m_objQueueRecord.MaleMortality
        Me.m_objTableRecordToAdd("FemaleMortality") = Me.m_objQueueRecord.FemaleMortality
        Me.m_objTableRecordToAdd("TotalMortality") = Me.m_objQueueRecord.TotalMortality

        Me.m_objTableRecordToAdd("MaleCulled") = Me.m_objQueueRecord.MaleCulled
        Me.m_objTableRecordToAdd("FemaleCulled") = Me.m_objQueueRecord.FemaleCulled
        Me.m_objTableRecordToAdd("TotalCulled") = Me.m_objQueueRecord.TotalCulled

        Me.m_objTableRecordToAdd("MaleTotal") = Me.m_objQueueRecord.MaleTotal
        Me.m_objTableRecordToAdd("FemaleTotal") = Me.m_objQueueRecord.FemaleTotal
        Me.m_objTableRecordToAdd("TotalTotal") = Me.m_objQueueRecord.TotalTotal

        ' Percents arrive as whole hundredths and the division gives a fraction. For example, a
        ' raw 1234 is stored as 12.34, and the largest Int16, 32767, becomes 327.67.
        Me.m_objTableRecordToAdd("MalePercent") = Me.m_objQueueRecord.MalePercent / 100
        Me.m_objTableRecordToAdd("FemalePercent") = Me.m_objQueueRecord.FemalePercent / 100
        Me.m_objTableRecordToAdd("TotalPercent") = Me.m_objQueueRecord.TotalPercent / 100

        Me.m_objTableRecordToAdd("MaleUpdate") = Me.m_objQueueRecord.MaleUpdate
        Me.m_objTableRecordToAdd("FemaleUpdate") = Me.m_objQueueRecord.FemaleUpdate
        Me.m_objTableRecordToAdd("TotalUpdate") = Me.m_objQueueRecord.TotalUpdate

        Me.m_dtObjTableDB.Rows.Add(Me.m_objTableRecordToAdd)

        Utilities.DisposeObject(Me.m_objQueueRecord)
        Utilities.DisposeObject(Me.m_objTableRecordToAdd)
    End Sub


    ''' <summary>
    ''' The grid's table is copied first, so removing columns for the chart leaves the displayed
    ''' grid untouched. Always returns True.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable,
                                                                    ByVal file_path As String,
                                                                    ByVal form_title As String) As Boolean
        Dim tmpDT As New DataTable

        ' Remove Some Coulmns 
        tmpDT = (dg_table.GetDataTable.Copy)
        ' Each RemoveAt shifts the later columns left. So the pairs at 4, 7 and 10 remove the
        ' original columns 4 and 5, then 9 and 10, then 14 and 15: the same five-apart spacing as
        ' the formatted grid columns.
        tmpDT.Columns.RemoveAt(4)
        tmpDT.Columns.RemoveAt(4)
        tmpDT.Columns.RemoveAt(7)
        tmpDT.Columns.RemoveAt(7)
        tmpDT.Columns.RemoveAt(10)
        tmpDT.Columns.RemoveAt(10)

        ' The chart gets only the trimmed copy. Its language collection and display flags are set
        ' before InitializeChart and ShowChart run.
        m_objChart = New ZalviNo.Chart(tmpDT, form_title, file_path, Me.TableCaption, 9, 0)
        m_objChart.Language = Me.LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True
    End Function

End Class
