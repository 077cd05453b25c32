' Reads egg belt history blocks from the controller and turns them into grid rows and charts, with
' one column per egg belt output. SetLanguageColumns takes the belt count from the device groups
' and builds the numbered columns. InitializeTable then sizes the record from that count, so the
' count must already be set when it runs. CopyData unpacks each raw block into records on the
' shared queue, and AddReceivedRecordToDB drains one queued record at a time into a table row.
Imports DalnoMex
Imports SolnoLio
Imports ZalviNo
Imports System.Runtime.InteropServices

Public Class HistoryEggBelt
    Inherits cPlatinumProHistoryTable

#Region " Private variables not related to properties"

    ''' <summary>
    ''' Number of egg belt outputs, assigned only in SetLanguageColumns. Until that runs it stays 0,
    ''' which leaves each record with an empty belt array and no belt columns.
    ''' </summary>
    Private TOTAL_EGG_BELT As Integer

#End Region

    Private Structure EggBeltHistoryRecordData
        Public GrowthDay As Short
        Public RecordIndex As UShort
        Public EggBelt() As Integer 'current egg belt record will be here
        ''' <summary>
        ''' ReDim takes an upper bound, so callers pass the count minus one. With 4 belts, New(3)
        ''' gives indices 0 to 3.
        ''' </summary>
        Public Sub New(ByVal NofEggBelt As Integer)
            ReDim EggBelt(NofEggBelt)
        End Sub
    End Structure

    Sub New()

        _ShowColumnsHeader = True

        m_strTableName = "Egg Belt"
        select_last_row = True
        m_intTableCommandID = 276

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The record is built only to be measured. Its size becomes the byte length of one record
        ' in a block, so it depends on TOTAL_EGG_BELT being set beforehand.
        m_objHistoryRecord = New EggBeltHistoryRecordData(TOTAL_EGG_BELT - 1)
        struct_size = Utilities.sizeof(m_objHistoryRecord)

        CreateHistoryDBTable()

        m_intRecordSize = struct_size
        Utilities.DisposeObject(m_objHistoryRecord)

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim index As Integer = 0

        'Every history record has 2 (16 bit, 16 record for each type of history) buf which need to be converted back to normal values
        For i As Integer = 0 To m_intNofRecordsInBlock - 1 Step 1

            ' A fresh record per iteration gives each queued item its own belt array. index is
            ' shared across the whole block and every conversion advances it, so each record is
            ' read as GrowthDay, RecordIndex, then one Integer per belt, back to back.
            m_objHistoryRecord = New EggBeltHistoryRecordData(TOTAL_EGG_BELT - 1)

            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, index)

            For k As Integer = 0 To TOTAL_EGG_BELT - 1

                ElementConverterA(conv_buf, m_objHistoryRecord.EggBelt(k), data_direction, index)

            Next

            ' After the loop this holds the index of the last record in the block.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            Utilities.DisposeObject(m_objHistoryRecord)

        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Try

            Dim counter As Integer

            For counter = 0 To Me.m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(counter).HeaderText = Me.m_strListLanguageColumnsNames(counter)
                dg_display.ColumnAlignment(counter) = DataGridViewContentAlignment.MiddleCenter
            Next

            dg_display.TheDataGrid.ReadOnly = True
            ' Column 0 is the day column. Freezing it keeps it visible while scrolling across many
            ' belt columns.
            dg_display.TheDataGrid.Columns(0).Frozen = True
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryEggBelt::DisplayDataGridVer1")
            Return False
        End Try

    End Function

    Protected Overrides Sub SetLanguageColumns()

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        'adjust columns according to local machine size
        TOTAL_EGG_BELT = m_objDevicesGroupsManager.MaxDevicesInGroup("EggBelt", TypeOfIO.DigitalOutput)
        ' Database columns are named "1" to N, matching the keys written in AddReceivedRecordToDB.
        For ind As Integer = 1 To Me.TOTAL_EGG_BELT
            m_strListDBTableColumnsNames.Add(ind)
        Next

        m_strListLanguageColumnsNames.Add(Language("PP_Day"))

        ' Stops two short of the column count, so a list of N+2 names yields headers "1" to "N"
        ' after the day header.
        For i As Integer = 1 To m_strListDBTableColumnsNames.Count - 2 'cell reserved for growth day 
            m_strListLanguageColumnsNames.Add(i.ToString)
        Next

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, Me.m_strListLanguageColumnsNames)

    End Sub

#Region "Reading and Writing"

    Protected Overrides Sub AddReceivedRecordToDB()

        m_objQueueRecord = m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

        'Table and DB should be static 
        For i As Integer = 0 To TOTAL_EGG_BELT - 1
            ' Belt k is written to column "k+1" after conversion through FromNumToTime, not as the
            ' raw number.
            m_objTableRecordToAdd((i + 1).ToString) = FromNumToTime(m_objQueueRecord.EggBelt(i))
        Next

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)

    End Sub

#End Region

#Region "Charting"

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim dt_tempWorkingDataTable As DataTable = New DataTable

        ' Works on a copy so the chart does not alter the grid's own table.
        dt_tempWorkingDataTable = dg_table.GetDataTable.Copy

        m_objChart = New Chart(dt_tempWorkingDataTable, form_title, file_path, Me.TableCaption, 28)
        m_objChart.Language = Me.LangCollection
        m_objChart.Y_ValueType = Dundas.Charting.WinControl.ChartValueTypes.Double
        m_objChart.AllowUpdateChart = False

        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True

    End Function

#End Region

End Class
