' Keeps a controller's daily water history as records, database rows, a grid and a chart. The
' constructor sizes the binary record, names the database columns and creates the table. CopyData
' unpacks each record of a received block from conv_buf into m_objRecordsQueue.
' AddReceivedRecordToDB then takes one record off that queue per call and writes it as a row, so
' CopyData must run first. SetLanguageColumns builds the localized headers that
' PrepareGridForDisplay applies, and LoadChart charts a copy of the grid's data.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio

Public Class HistoryWater
    Inherits cHistoryTable

    Sub New()

        _ShowColumnsHeader = True

        m_objHistoryRecord = New WaterHistoryRecordData
        ' The structure's fields add up to 7 two-byte and 9 four-byte values, 14 + 36 = 50 bytes;
        ' the size measured here becomes m_intRecordSize below.
        struct_size = sizeof(m_objHistoryRecord)
        DisposeObject(m_objHistoryRecord)

        m_strTableName = "Water"
        ' SetLanguageColumns adds one header per name, in this order, after the day header, so the
        ' headers follow this list.
        m_strListDBTableColumnsNames.AddRange({"TotalDrinkDaily", "TotalDrinkChange", _
                                         "Water_1Daily", "Water_1Change", _
                                         "Water_2Daily", "Water_2Change", _
                                         "Water_3Daily", "Water_3Change", _
                                         "Water_4Daily", "Water_4Change", _
                                         "TotalWater", "Coolpad", "Fogger", "Flushing"})

        ' Runs only after the table name and column list above have been assigned.
        CreateHistoryDBTable()

        select_last_row = True

        m_intRecordSize = struct_size
        ' This ID is also what WriteErrorToFile logs when the grid setup fails.
        m_intTableCommandID = 126

    End Sub

    ''' <summary>
    ''' CopyData reads the fields in exactly this declaration order, so reordering them would shift
    ''' every value read from the buffer.
    ''' </summary>
    Private Structure WaterHistoryRecordData
        Dim GrowthDay As Short
        Dim RecordIndex As UShort
        Dim ChangeTotal As Short
        Dim ChangeWater_1 As Short
        Dim ChangeWater_2 As Short
        Dim ChangeWater_3 As Short
        Dim ChangeWater_4 As Short
        Dim Water_1 As UInteger
        Dim Water_2 As UInteger
        Dim Water_3 As UInteger
        Dim Water_4 As UInteger
        Dim TotalDrink As UInteger
        Dim Cooling As UInteger
        Dim Fogger As UInteger
        Dim Flushing As UInteger
        Dim TotalWater As UInteger
    End Structure

    Public Overrides Sub CopyData(data_direction As DataDirection)

        Dim index As Integer = 0

        ' index is set to 0 once, outside the loop, so each record is read from where the previous
        ' one ended in conv_buf.
        For i As Integer = 0 To m_intNofRecordsInBlock - 1

            m_objHistoryRecord = New WaterHistoryRecordData

            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, index)

            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeTotal, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeWater_1, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeWater_2, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeWater_3, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeWater_4, data_direction, index)

            ElementConverterA(conv_buf, m_objHistoryRecord.Water_1, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.Water_2, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.Water_3, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.Water_4, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.TotalDrink, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.Cooling, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.Fogger, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.Flushing, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.TotalWater, data_direction, index)

            ' After the loop this holds the RecordIndex of the block's last record.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            DisposeObject(m_objHistoryRecord)

        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Try

            Dim i As Integer

            ' Column 0 is skipped here and set up separately below, where it also gets frozen with
            ' a wider divider. If there are more headers than grid columns, Item throws and the
            ' method returns False.
            For i = 1 To m_strListLanguageColumnsNames.Count - 1
                dg_display.TheDataGrid.Columns.Item(i).HeaderText = m_strListLanguageColumnsNames(i)
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next

            dg_display.TheDataGrid.Columns.Item(0).HeaderText = m_strListLanguageColumnsNames(0)
            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.Columns.Item(0).Frozen = True
            dg_display.TheDataGrid.Columns.Item(0).DividerWidth = 3

            Return True

        Catch ex As Exception
            ' Any failure is logged and reported as False rather than rethrown.
            WriteErrorToFile("WaterHistory", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString)
            Return False
        End Try

    End Function

    Protected Overrides Sub SetLanguageColumns()

        ' Both lists are cleared first, so calling this again, for example after a language
        ' switch, does not duplicate headers or add m_strTableName a second time.
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        m_strListLanguageColumnsNames.Add(Language.Item("PP_Day"))
        For i As Integer = 0 To m_strListDBTableColumnsNames.Count - 1
            ' GrowthDay and RecordIndex get no header from the loop; the day column's header is
            ' added above instead.
            If m_strListDBTableColumnsNames(i) <> "GrowthDay" And m_strListDBTableColumnsNames(i) <> "RecordIndex" Then
                ' For example, "Coolpad" looks up the key "WaterHistoryColumnHeader_Coolpad".
                m_strListLanguageColumnsNames.Add(Language.Item("WaterHistoryColumnHeader_" & m_strListDBTableColumnsNames(i)))
            End If
        Next

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()

        ' Each call removes exactly one record, so the calls must match the number of records
        ' enqueued by CopyData.
        m_objQueueRecord = m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        ' The row's RecordIndex is also recorded in m_intListAddedIndexes.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

        ' A change of -1 is stored as the localized "n/a" text instead of a number. IIf evaluates
        ' both branches, so the Language lookup runs either way.
        m_objTableRecordToAdd.Item("TotalDrinkChange") = IIf(m_objQueueRecord.ChangeTotal = -1, Language.Item("PP_na"), m_objQueueRecord.ChangeTotal)
        m_objTableRecordToAdd.Item("Water_1Change") = IIf(m_objQueueRecord.ChangeWater_1 = -1, Language.Item("PP_na"), m_objQueueRecord.ChangeWater_1)
        m_objTableRecordToAdd.Item("Water_2Change") = IIf(m_objQueueRecord.ChangeWater_2 = -1, Language.Item("PP_na"), m_objQueueRecord.ChangeWater_2)
        m_objTableRecordToAdd.Item("Water_3Change") = IIf(m_objQueueRecord.ChangeWater_3 = -1, Language.Item("PP_na"), m_objQueueRecord.ChangeWater_3)
        m_objTableRecordToAdd.Item("Water_4Change") = IIf(m_objQueueRecord.ChangeWater_4 = -1, Language.Item("PP_na"), m_objQueueRecord.ChangeWater_4)

        ' Raw readings are divided by 10 and truncated toward zero: 1237 becomes 123.7, then 123.
        m_objTableRecordToAdd.Item("Water_1Daily") = Fix(m_objQueueRecord.Water_1 / 10)
        m_objTableRecordToAdd.Item("Water_2Daily") = Fix(m_objQueueRecord.Water_2 / 10)
        m_objTableRecordToAdd.Item("Water_3Daily") = Fix(m_objQueueRecord.Water_3 / 10)
        m_objTableRecordToAdd.Item("Water_4Daily") = Fix(m_objQueueRecord.Water_4 / 10)
        m_objTableRecordToAdd.Item("TotalDrinkDaily") = Fix(m_objQueueRecord.TotalDrink / 10)

        ' The record's Cooling field fills the Coolpad column.
        m_objTableRecordToAdd.Item("Coolpad") = Fix(m_objQueueRecord.Cooling / 10)
        m_objTableRecordToAdd.Item("Fogger") = Fix(m_objQueueRecord.Fogger / 10)
        m_objTableRecordToAdd.Item("Flushing") = Fix(m_objQueueRecord.Flushing / 10)
        m_objTableRecordToAdd.Item("TotalWater") = Fix(m_objQueueRecord.TotalWater / 10)

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable,
                                        file_path As String,
                                        form_title As String) As Boolean

        Dim chart_table As New DataTable
        chart_table = dg_table.GetDataTable.Copy
        ' Each RemoveAt shifts the later columns left, so these three calls remove the copy's
        ' original columns 2, 4 and 6.
        chart_table.Columns.RemoveAt(2)
        chart_table.Columns.RemoveAt(3)
        chart_table.Columns.RemoveAt(4)

        m_objChart = New ZalviNo.Chart(chart_table, form_title, file_path, TableCaption, _
                                           DalnoMex.table_index.HistoryWater, 0)
        m_objChart.Language = DirectCast(LangCollection, MyCol)

        ' The method has no error handling and returns True whenever it reaches the end.
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0
        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True

    End Function


End Class
