' Turns mortality history blocks received from the controller into rows of a "Mortality" history
' table, shows those rows in a grid and draws them as a chart. InitializeTable picks one of two
' record layouts by table version and takes the record size from it. CopyData then decodes each
' record of conv_buf in a fixed field order and queues it, and AddReceivedRecordToDB takes one
' queued record per call and writes it into a new DataTable row. The constructor must fill the
' column-name list before CreateHistoryDBTable runs, and SetLanguageColumns supplies the headers
' that PrepareGridForDisplay applies by position.
Imports System.Windows.Forms
Imports ZalviNo
Imports DalnoMex
Imports SolnoLio

Public Class HistoryMortality
    Inherits cHistoryTable

    Public Sub New()
        _ShowColumnsHeader = True
        m_strTableName = "Mortality"
        ' Names run totals, then male, then female, five per group, unlike the male, female, total
        ' order in which CopyData reads them; GrowthDay and RecordIndex are not listed here, yet
        ' AddReceivedRecordToDB writes both into each row.
        m_strListDBTableColumnsNames.AddRange(New String() {"TotalMortality",
                                                          "TotalCulled",
                                                          "TotalTotal",
                                                          "TotalPercent",
                                                          "TotalUpdate",
                                                          "MaleMortality",
                                                          "MaleCulled",
                                                          "MaleTotal",
                                                          "MalePercent",
                                                          "MaleUpdate",
                                                          "FemaleMortality",
                                                          "FemaleCulled",
                                                          "FemaleTotal",
                                                          "FemalePercent",
                                                          "FemaleUpdate"})

        ' Runs only after the name list above is filled, so the table can be built from these
        ' names.
        CreateHistoryDBTable()
        select_last_row = True
        m_intTableCommandID = 88
    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If m_enumTableVersion >= 3 Then
            m_objHistoryRecord = New MortalityHistoryRecordDataVer3
        Else
            m_objHistoryRecord = New MortalityHistoryRecordData
        End If
        ' The size follows the chosen layout: one UShort and sixteen Shorts sum to 34 bytes, while
        ' version 3 widens the three update fields to Integer, giving 40; the instance is only
        ' needed for this measurement and is disposed right after.
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        m_intRecordSize = struct_size
        Utilities.DisposeObject(m_objHistoryRecord)
    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim i As Integer
        Dim stream_index As Integer
        ' stream_index starts at 0 and is declared outside the loop, so it is not reset between
        ' records and each record is read from where the previous one ended.
        For i = 0 To m_intNofRecordsInBlock - 1
            ' A fresh record is created on each pass because the object is enqueued, and reusing
            ' it would make queued entries share one instance.
            If m_enumTableVersion >= 3 Then
                m_objHistoryRecord = New MortalityHistoryRecordDataVer3
            Else
                m_objHistoryRecord = New MortalityHistoryRecordData
            End If
            With m_objHistoryRecord
                ' The call order is the byte order of a record in conv_buf: growth day, record
                ' index, then mortality, culled, total, percent and update, each as male, female,
                ' total; moving any line shifts every later field.
                Utilities.ElementConverterA(conv_buf, .GrowthDay, data_direction, stream_index)
                Utilities.ElementConverterA(conv_buf, .RecordIndex, data_direction, stream_index)

                Utilities.ElementConverterA(conv_buf, .MaleMortality, data_direction, stream_index)
                Utilities.ElementConverterA(conv_buf, .FemaleMortality, data_direction, stream_index)
                Utilities.ElementConverterA(conv_buf, .TotalMortality, data_direction, stream_index)

                Utilities.ElementConverterA(conv_buf, .MaleCulled, data_direction, stream_index)
                Utilities.ElementConverterA(conv_buf, .FemaleCulled, data_direction, stream_index)
                Utilities.ElementConverterA(conv_buf, .TotalCulled, data_direction, stream_index)

                Utilities.ElementConverterA(conv_buf, .MaleTotal, data_direction, stream_index)
                Utilities.ElementConverterA(conv_buf, .FemaleTotal, data_direction, stream_index)
                Utilities.ElementConverterA(conv_buf, .TotalTotal, data_direction, stream_index)

                Utilities.ElementConverterA(conv_buf, .MalePercent, data_direction, stream_index)
                Utilities.ElementConverterA(conv_buf, .FemalePercent, data_direction, stream_index)
                Utilities.ElementConverterA(conv_buf, .TotalPercent, data_direction, stream_index)

                Utilities.ElementConverterA(conv_buf, .MaleUpdate, data_direction, stream_index)
                Utilities.ElementConverterA(conv_buf, .FemaleUpdate, data_direction, stream_index)
                Utilities.ElementConverterA(conv_buf, .TotalUpdate, data_direction, stream_index)

                ' After the loop this holds the record index of the last record in the block.
                m_intCurrentPCIndex = .RecordIndex

                ' A zero record index in any record aborts the rest of the block; records enqueued
                ' on earlier passes stay in the queue.
                If m_intCurrentPCIndex = 0 Then
                    Throw New Exception("Invalid Data Received From Controller: Record Index Turn To 0 (Zero) Inside the Buffer!!!")
                End If

                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            End With
            Utilities.DisposeObject(m_objHistoryRecord)
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            Dim i As Integer
            ' Headers come from the language list by position, so an index beyond that list or the
            ' grid's columns throws, which the Catch turns into a message box and a False result.
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next

            dg_display.TheDataGrid.ReadOnly = True

            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            ' Two decimals suit the percent values, which AddReceivedRecordToDB stores divided by
            ' 100; if column 0 holds the growth day followed by the constructor's five-per-group
            ' order, indexes 4, 9 and 14 are TotalPercent, MalePercent and FemalePercent.
            dg_display.ColumnFormat(4) = "{0:0.00}"
            dg_display.ColumnFormat(9) = "{0:0.00}"
            dg_display.ColumnFormat(14) = "{0:0.00}"

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Mortality::DisplayDataGridVer1")
            Return False
        End Try
    End Function
    Protected Overrides Sub SetLanguageColumns()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        ' The loop stops at Count - 2, so one header fewer than the names in the list is looked
        ' up, with keys such as MortalityHistoryColumnsHeader0 for the first.
        For i As Integer = 0 To m_strListDBTableColumnsNames.Count - 2
            m_strListLanguageColumnsNames.Add(Language("MortalityHistoryColumnsHeader" & i))
        Next
        ' The header list is stored under the table name so it can be found by that key.
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
    Protected Overrides Sub AddReceivedRecordToDB()
        ' Only one record is taken per call, so the caller must call this once for each queued
        ' record.
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        ' The record index is also kept in m_intListAddedIndexes, converted back from the row's
        ' value with Val.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

        m_objTableRecordToAdd("MaleMortality") = m_objQueueRecord.MaleMortality
        m_objTableRecordToAdd("FemaleMortality") = m_objQueueRecord.FemaleMortality
        m_objTableRecordToAdd("TotalMortality") = m_objQueueRecord.TotalMortality

        m_objTableRecordToAdd("MaleCulled") = m_objQueueRecord.MaleCulled
        m_objTableRecordToAdd("FemaleCulled") = m_objQueueRecord.FemaleCulled
        m_objTableRecordToAdd("TotalCulled") = m_objQueueRecord.TotalCulled

        m_objTableRecordToAdd("MaleTotal") = m_objQueueRecord.MaleTotal
        m_objTableRecordToAdd("FemaleTotal") = m_objQueueRecord.FemaleTotal
        m_objTableRecordToAdd("TotalTotal") = m_objQueueRecord.TotalTotal

        ' Raw percent values are divided by 100 before storing, so a raw 1250 is stored as 12.5.
        m_objTableRecordToAdd("MalePercent") = m_objQueueRecord.MalePercent / 100
        m_objTableRecordToAdd("FemalePercent") = m_objQueueRecord.FemalePercent / 100
        m_objTableRecordToAdd("TotalPercent") = m_objQueueRecord.TotalPercent / 100

        m_objTableRecordToAdd("MaleUpdate") = m_objQueueRecord.MaleUpdate
        m_objTableRecordToAdd("FemaleUpdate") = m_objQueueRecord.FemaleUpdate
        m_objTableRecordToAdd("TotalUpdate") = m_objQueueRecord.TotalUpdate

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, file_path As String, form_title As String) As Boolean

        ' Works on a copy so the column removals below leave the grid's own table untouched.
        Dim dt As New DataTable
        dt = dg_table.GetDataTable.Copy
        ' Each RemoveAt shifts later columns left, so these six calls remove original columns 4,
        ' 5, 9, 10, 14 and 15: once 4 and 5 are gone, original 9 sits at 7, and once 9 and 10 are
        ' gone, original 14 sits at 10.
        dt.Columns.RemoveAt(4)
        dt.Columns.RemoveAt(4)
        dt.Columns.RemoveAt(7)
        dt.Columns.RemoveAt(7)
        dt.Columns.RemoveAt(10)
        dt.Columns.RemoveAt(10)

        m_objChart = New Chart(dt, form_title, file_path, Me.TableCaption, 9, 0)
        m_objChart.Language = Me.LangCollection
        ' The chart is built once from the copied table and shown without live updates.
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True

    End Function

#Region "Structures"
    ''' <summary>
    ''' Mortality History Structure Version 2 And Lower
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure MortalityHistoryRecordData
        ''' <summary>
        ''' The fields are declared in the same order CopyData reads them; in this older layout
        ''' every value after GrowthDay and RecordIndex is a Short.
        ''' </summary>
        Dim GrowthDay As Short
        Dim RecordIndex As UShort
        Dim MaleMortality As Short
        Dim FemaleMortality As Short
        Dim TotalMortality As Short
        Dim MaleCulled As Short
        Dim FemaleCulled As Short
        Dim TotalCulled As Short
        Dim MaleTotal As Short
        Dim FemaleTotal As Short
        Dim TotalTotal As Short
        Dim MalePercent As Short
        Dim FemalePercent As Short
        Dim TotalPercent As Short
        Dim MaleUpdate As Short
        Dim FemaleUpdate As Short
        Dim TotalUpdate As Short
    End Structure
    ''' <summary>
    ''' Mortality History Structure Version 3
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure MortalityHistoryRecordDataVer3
        Dim GrowthDay As Short
        Dim RecordIndex As UShort
        Dim MaleMortality As Short
        Dim FemaleMortality As Short
        Dim TotalMortality As Short
        Dim MaleCulled As Short
        Dim FemaleCulled As Short
        Dim TotalCulled As Short
        Dim MaleTotal As Short
        Dim FemaleTotal As Short
        Dim TotalTotal As Short
        Dim MalePercent As Short
        Dim FemalePercent As Short
        Dim TotalPercent As Short
        ''' <summary>
        ''' The only difference from the older layout is that the three update fields are Integer,
        ''' which is why InitializeTable and CopyData choose the structure by table version.
        ''' </summary>
        Dim MaleUpdate As Integer
        Dim FemaleUpdate As Integer
        Dim TotalUpdate As Integer
    End Structure
#End Region

End Class
