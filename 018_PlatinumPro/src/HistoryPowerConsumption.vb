' Controller blocks arrive through CopyData, which unpacks each record into a queue;
' AddReceivedRecordToDB later takes one queued record per call and writes it as a DataTable row.
' SetLanguageColumns builds the header texts that PrepareGridForDisplay puts on the grid, and
' LoadChart charts a copy of the grid's data. The constructor must run first, since it sets the
' record size and creates the database table from the column names.
Imports SolnoLio.cHistoryTable
Imports ZalviNo
Imports DalnoMex.Utilities
Imports DalnoMex.MyConstants
Imports DalnoMex

''' <summary>
''' Daily power consumption history, one record per growth day, shown in a grid and a chart with
''' captions in kWh. The factory's "[HISTORY]->Power Consumption" key creates it; it is the same
''' table as 001_Controller405Tables' HistoryPowerConsumption (command 116, 26-byte records), which
''' is not part of this library's references.
''' </summary>
Public Class HistoryPowerConsumption

    Inherits cHistoryTable

    ''' <summary>
    ''' The field order is the wire order CopyData follows, and the struct's size becomes the record
    ''' size: 2 + 2 + 5 × 4 + 2 = 26 bytes, so adding or reordering fields changes the layout.
    ''' </summary>
    Private Structure PowerConsumptionRecordData ' cnHsfTot
        Public GrowthDay As Int16
        Public RecordIndex As UInt16
        Public Heaters As Single
        Public Fans As Single
        Public Lights As Single
        Public Others As Single
        Public ToalPerDay As Single
        Public ChangeRate As Int16
    End Structure

    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = True
        m_objHistoryRecord = New PowerConsumptionRecordData
        struct_size = [sizeof](m_objHistoryRecord)
        DisposeObject(m_objHistoryRecord)

        m_strTableName = "Power Consumption"
        ' Only the value columns are listed here; CreateHistoryDBTable on the next line needs them
        ' to be in place already.
        m_strListDBTableColumnsNames.AddRange(New String() {"Heaters", "Fans", "Lights", "Others", "ToalPerDay", "ChangeRate"})
        CreateHistoryDBTable()

        select_last_row = True
        m_intRecordSize = struct_size

        m_intTableCommandID = 116
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Runs after MyBase.InitializeTable, so the unit is appended to whatever caption that call
        ' leaves.
        TableCaption += " " & Language("PP_KWH")
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' A single offset runs through the whole block, so each record starts where the previous
        ' one ended, beginning at byte 0.
        Dim i As Integer = 0

        For Index As Integer = 0 To m_intNofRecordsInBlock - 1
            m_objHistoryRecord = New PowerConsumptionRecordData()
            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Heaters, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Fans, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Lights, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Others, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ToalPerDay, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeRate, data_direction, i)

            ' After the loop this holds the RecordIndex of the block's last record.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

            ' Nothing reaches the DataTable here; each queued record is written later by one
            ' AddReceivedRecordToDB call.
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
        Next
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim Column As Integer
        Dim AlignmentMiddleCenter As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleCenter

        Try
            For Column = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns.Item(Column).HeaderText = m_strListLanguageColumnsNames.Item(Column)
                dg_display.ColumnAlignment(Column) = AlignmentMiddleCenter
                ' Every column is shown with no decimals, although the stored values keep two.
                dg_display.ColumnFormat(Column) = "{0:0}"
            Next

            dg_display.TheDataGrid.ReadOnly = True
            ' Freezing column 0 keeps the growth day visible while the other columns scroll.
            dg_display.TheDataGrid.Columns.Item(0).Frozen = True

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Protected Overrides Sub AddReceivedRecordToDB()
        'This method is called inside locks of m_objRecordsQueue and m_dtObjTableDB
        Try
            m_objQueueRecord = m_objRecordsQueue.Dequeue

            m_objTableRecordToAdd = m_dtObjTableDB.NewRow()

            m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
            m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
            ' The index is also recorded in m_intListAddedIndexes, converted with Val.
            m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

            ' Each power value is stored after RoundNumber with 2 places.
            m_objTableRecordToAdd.Item("Heaters") = RoundNumber(m_objQueueRecord.Heaters, 2)
            m_objTableRecordToAdd.Item("Fans") = RoundNumber(m_objQueueRecord.Fans, 2)
            m_objTableRecordToAdd.Item("Lights") = RoundNumber(m_objQueueRecord.Lights, 2)
            m_objTableRecordToAdd.Item("Others") = RoundNumber(m_objQueueRecord.Others, 2)
            m_objTableRecordToAdd.Item("ToalPerDay") = RoundNumber(m_objQueueRecord.ToalPerDay, 2)
            ' A ChangeRate of -1 is stored as the PP_na text, not as a number.
            m_objTableRecordToAdd.Item("ChangeRate") = IIf(m_objQueueRecord.ChangeRate = -1, Language("PP_na"), m_objQueueRecord.ChangeRate)

            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

            DisposeObject(m_objQueueRecord)
            DisposeObject(m_objTableRecordToAdd)

        Catch ex As Exception
            ' The record has already been dequeued, so on failure it is dropped and only the error
            ' is logged.
            DisposeObject(m_objQueueRecord)
            DisposeObject(m_objTableRecordToAdd)

            WriteErrorToFile("HistoryFeed", "AddReceivedRecordToDB", CByte(m_intControllerID), m_intTableCommandID, ex.ToString(), 0, False, "", False)
        End Try
    End Sub

    Protected Overrides Sub SetLanguageColumns()

        Dim i As Integer

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        m_strListLanguageColumnsNames.Add(Language("PP_Day")) '(Growth Day)

        ' With six names, i runs from 1 to 4, giving four value headers after the growth day
        ' header.
        For i = 1 To m_strListDBTableColumnsNames.Count - 2 'First and last values are hidden
            m_strListLanguageColumnsNames.Add(Language("PowerConsumptionColumnsHeader" & i))
        Next

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim l_dtDataTable As New DataTable

        ' The chart gets its own copy, so it does not share rows with the grid's table.
        l_dtDataTable = dg_table.GetDataTable.Copy

        m_objChart = New ZalviNo.Chart(l_dtDataTable, form_title, file_path, TableCaption, 27, 0)

        m_objChart.Language = LangCollection
        m_objChart.Y_ValueType = Dundas.Charting.WinControl.ChartValueTypes.Double
        m_objChart.AllowUpdateChart = False
        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True
    End Function

 
End Class

