' Decodes blocks of binary water-consumption history records from a controller and presents them
' as a grid and a chart. InitializeTable must run first. It reads how many water meters a group
' can hold, builds the column names from that count and the table version, and sizes each record
' from them. CopyData then walks the received buffer record by record into a queue.
' AddReceivedRecordToDB moves one queued record into a DataTable row, scaling values and
' substituting n/a, and PrepareGridForDisplay and LoadChart present that table. Table_Version 3
' and later add a PerBird value to both the record and the columns.
Imports DalnoMex
Imports System.Windows.Forms
Imports ZalviNo

Public Class HistoryWater
    Inherits cPlatinumProHistoryTable
    ''' <summary>
    ''' Holds one decoded record. The two lists keep per-meter values in meter order, so entry i
    ''' belongs to the columns named Water_(i+1).
    ''' </summary>
    Private Class WaterHistoryRecordData
        Public Class GeneralWaterData
            Public GrowthDay As Short '2
            Public RecordIndex As UInt16 '2
            Public ChangeTotal As Short '2
            Public TotalDrink As UInt32 '4
            Public Cooling As UInt32 '4
            Public Fogger As UInt32 '4
            Public Flushing As UInt32 '4
            Public TotalWater As UInt32 '4
            ''' <summary>
            ''' Present only in records of table version 3 and later; InitializeTable and CopyData
            ''' both check this.
            ''' </summary>
            Public PerBird As Single
        End Class

        Public GeneralData As New GeneralWaterData
        Public m_listChangeWater As New List(Of Short)
        Public m_listWater As New List(Of UInt32)
    End Class
    ''' <summary>
    ''' Meter slots per record, read in InitializeTable. It fixes the record size, the column count
    ''' and every per-meter loop, so it must be set before column names are built or data is copied.
    ''' </summary>
    Private m_intMaxWaterMeterInGroup As Int16
    Private NEW_MAX_WATER_METER As Byte = 20
    ''' <summary>
    ''' Sets the table identity and display defaults. The record created here serves only as a
    ''' template for sizing in InitializeTable.
    ''' </summary>
    Public Sub New()
        _ShowColumnsHeader = True
        m_objHistoryRecord = New WaterHistoryRecordData()
        m_strTableName = "Water"
        select_last_row = True
        m_intTableCommandID = 126
    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Must be read before SetDBTablesColumnsNames and the size calculation below, which both
        ' depend on it.
        m_intMaxWaterMeterInGroup = m_objDevicesGroupsManager.MaxDevicesInGroup("WaterMeter")
        SetDBTablesColumnsNames()
        ' Each meter slot adds a 2-byte change value and a 4-byte daily total. With 20 meters, for
        ' example, the per-meter part is 120 bytes on top of the general fields.
        struct_size = Utilities.sizeof(DirectCast(m_objHistoryRecord, WaterHistoryRecordData).GeneralData) + (2 * m_intMaxWaterMeterInGroup) + (4 * m_intMaxWaterMeterInGroup)
        ' Records before version 3 carry no PerBird field, so its size is taken off; CopyData
        ' skips reading it under the same condition.
        If Table_Version < 3 Then
            struct_size -= Utilities.sizeof(DirectCast(m_objHistoryRecord, WaterHistoryRecordData).GeneralData.PerBird)
        End If
        CreateHistoryDBTable()
        SetLanguageColumns()
        m_intRecordSize = struct_size
        DisposeObject(m_objHistoryRecord)
    End Sub
    ''' <summary>
    ''' Appends names in display order. With 2 meters and version 3 the list gains PerBird,
    ''' TotalDrinkDaily, TotalDrinkChange, Water_1Daily, Water_1Change, Water_2Daily, Water_2Change,
    ''' TotalWater, Coolpad, Fogger, Flushing. Versions 1 and 2 omit PerBird.
    ''' </summary>
    Public Sub SetDBTablesColumnsNames()
        Dim drinkDaily As String = "Daily"
        Dim drinkChange As String = "Change"
        Dim waterString As String = "Water_"
        Dim tempstring As String = ""

        Select Case Table_Version
            Case 1, 2
                m_strListDBTableColumnsNames.AddRange(New String() {"TotalDrinkDaily", "TotalDrinkChange"})
            Case Else
                m_strListDBTableColumnsNames.AddRange(New String() {"PerBird", "TotalDrinkDaily", "TotalDrinkChange"})
        End Select

        For i As Integer = 0 To m_intMaxWaterMeterInGroup - 1
            tempstring = waterString & (i + 1) & drinkDaily
            m_strListDBTableColumnsNames.Add(tempstring)
            tempstring = waterString & (i + 1) & drinkChange
            m_strListDBTableColumnsNames.Add(tempstring)
        Next
        m_strListDBTableColumnsNames.AddRange(New String() {"TotalWater", "Coolpad", "Fogger", "Flushing"})
    End Sub

    ''' <summary>
    ''' Copy data from collection to byte array and vice versa - this is the only part in the code that needs to be updated 
    ''' in case changed in the records structure!
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Declared once for the whole block and never reset, so each record is read right after
        ' the previous one in conv_buf.
        Dim tmp_index As Integer = 0
        Dim tmp_short As Short
        Dim tmp_u_int As UInt32

        For rec_index As Integer = 0 To m_intNofRecordsInBlock - 1
            ' A fresh record is created each iteration, since every record stays in the queue
            ' after the iteration ends.
            m_objHistoryRecord = New WaterHistoryRecordData
            ElementConverterA(conv_buf, m_objHistoryRecord.GeneralData.GrowthDay, data_direction, tmp_index)
            ElementConverterA(conv_buf, m_objHistoryRecord.GeneralData.RecordIndex, data_direction, tmp_index)

            ' Reads follow the buffer layout, not the field declaration order: the per-meter
            ' change values come before ChangeTotal, and the per-meter daily values come before
            ' the totals.
            For index As Integer = 0 To (m_intMaxWaterMeterInGroup - 1)
                ElementConverterA(conv_buf, tmp_short, data_direction, tmp_index)
                m_objHistoryRecord.m_listChangeWater.Add(tmp_short)
            Next

            ElementConverterA(conv_buf, m_objHistoryRecord.GeneralData.ChangeTotal, data_direction, tmp_index)

            For index As Integer = 0 To (m_intMaxWaterMeterInGroup - 1)
                ElementConverterA(conv_buf, tmp_u_int, data_direction, tmp_index)
                m_objHistoryRecord.m_listWater.Add(tmp_u_int)
            Next

            ElementConverterA(conv_buf, m_objHistoryRecord.GeneralData.TotalDrink, data_direction, tmp_index)
            ElementConverterA(conv_buf, m_objHistoryRecord.GeneralData.Cooling, data_direction, tmp_index)
            ElementConverterA(conv_buf, m_objHistoryRecord.GeneralData.Fogger, data_direction, tmp_index)
            ElementConverterA(conv_buf, m_objHistoryRecord.GeneralData.Flushing, data_direction, tmp_index)
            ElementConverterA(conv_buf, m_objHistoryRecord.GeneralData.TotalWater, data_direction, tmp_index)
            ' Read last and only from version 3 on, matching the size reduction in
            ' InitializeTable.
            If Table_Version >= 3 Then
                ElementConverterA(conv_buf, m_objHistoryRecord.GeneralData.PerBird, data_direction, tmp_index)
            End If
            ' After the loop this holds the RecordIndex of the block's last record.
            m_intCurrentPCIndex = m_objHistoryRecord.GeneralData.RecordIndex
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            DisposeObject(m_objHistoryRecord)
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            Select Case Table_Version
                Case 1, 2
                    ' Older memory versions get a fixed layout. Grid columns 1 to 10 take header
                    ' keys 0 to 9, and columns 11 to 14 take keys 42 to 45 (col_index + 31).
                    Select Case MemoryVersion
                        Case 1 To 13
                            For col_index As Integer = 1 To 10
                                dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
                                dg_display.TheDataGrid.Columns(col_index).HeaderText = Language("WaterHistoryColumnHeader_" & (col_index - 1))
                            Next
                            For col_index As Integer = 11 To 14
                                dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
                                dg_display.TheDataGrid.Columns(col_index).HeaderText = Language("WaterHistoryColumnHeader_" & (col_index + 31))
                            Next
                        Case Else
                            ' Column n takes header key n - 1.
                            For col_index As Integer = 1 To m_strListDBTableColumnsNames.Count - 2
                                dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
                                dg_display.TheDataGrid.Columns(col_index).HeaderText = Language("WaterHistoryColumnHeader_" & (col_index - 1))
                            Next
                    End Select

                Case Else
                    ' Version 3 gives column 1 the fixed key 46, then restarts the numbering:
                    ' column 2 takes key 0, column 3 takes key 1, and so on.
                    dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                    dg_display.TheDataGrid.Columns(1).HeaderText = Language("WaterHistoryColumnHeader_46")
                    For col_index As Integer = 2 To m_strListDBTableColumnsNames.Count - 2
                        dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
                        dg_display.TheDataGrid.Columns(col_index).HeaderText = Language("WaterHistoryColumnHeader_" & (col_index - 2))
                    Next
            End Select

            'aligh center columns
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
            ' Rename the column headers.

            dg_display.TheDataGrid.Columns(0).HeaderText = m_strListLanguageColumnsNames(0)

            dg_display.TheDataGrid.ReadOnly = True

            ' Column 0 carries the day label from SetLanguageColumns and stays in view while
            ' scrolling horizontally.
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            Return True
        Catch ex As Exception
            ' Any failure is logged with the controller and command IDs and reported as False
            ' instead of being thrown.
            WriteErrorToFile("WaterHistory", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds the translated header list: the day label first, then one entry per DB column name
    ''' looked up as WaterHistoryColumnHeader_ plus the name. GrowthDay and RecordIndex are left
    ''' out. Clearing both lists first stops repeated calls from piling up entries.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumns()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        m_strListLanguageColumnsNames.Add(Language("PP_Day"))
        For ColInd As Integer = 0 To m_strListDBTableColumnsNames.Count - 1
            If m_strListDBTableColumnsNames(ColInd) <> "GrowthDay" And m_strListDBTableColumnsNames(ColInd) <> "RecordIndex" Then
                m_strListLanguageColumnsNames.Add(Language("WaterHistoryColumnHeader_" & m_strListDBTableColumnsNames(ColInd)))
            End If
        Next
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
    ''' <summary>
    ''' Moves exactly one record from the queue filled by CopyData into a new DataTable row, so at
    ''' least one record must be queued.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        Dim drinkChange As String = "Change"
        Dim drinkDaily As String = "Daily"
        Dim waterString As String = "Water_"
        Dim tempstring As String = ""

        m_objQueueRecord = m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GeneralData.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.GeneralData.RecordIndex
        ' Keeps track of which record indexes this call has added.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))


        If Table_Version >= 3 Then
            ' Raw PerBird is in tenths and is stored as text with two decimals; for example, 123
            ' becomes "12.30".
            m_objTableRecordToAdd("PerBird") = String.Format("{0:0.00}", m_objQueueRecord.GeneralData.PerBird / 10)
        End If

        ' -1 and 255 mark a missing change value and are shown as the n/a text; any other value is
        ' stored as is.
        m_objTableRecordToAdd("TotalDrinkChange") = IIf(m_objQueueRecord.GeneralData.ChangeTotal = (-1) Or m_objQueueRecord.GeneralData.ChangeTotal = 255, Language("PP_na"), m_objQueueRecord.GeneralData.ChangeTotal)

        For index As Integer = 0 To m_intMaxWaterMeterInGroup - 1
            tempstring = waterString & (index + 1) & drinkChange
            m_objTableRecordToAdd(tempstring) = IIf(m_objQueueRecord.m_listChangeWater(index) = (-1) Or m_objQueueRecord.m_listChangeWater(index) = 255, Language("PP_na"), m_objQueueRecord.m_listChangeWater(index))
        Next

        For index As Integer = 0 To m_intMaxWaterMeterInGroup - 1
            tempstring = waterString & (index + 1) & drinkDaily
            ' Volumes arrive in tenths and are truncated toward zero, so 1237 becomes 123. The
            ' totals below use the same scaling.
            m_objTableRecordToAdd(tempstring) = Fix(m_objQueueRecord.m_listWater(index) / 10)
        Next

        m_objTableRecordToAdd("TotalDrinkDaily") = Fix(m_objQueueRecord.GeneralData.TotalDrink / 10)
        m_objTableRecordToAdd("Coolpad") = Fix(m_objQueueRecord.GeneralData.Cooling / 10)
        m_objTableRecordToAdd("Fogger") = Fix(m_objQueueRecord.GeneralData.Fogger / 10)
        m_objTableRecordToAdd("Flushing") = Fix(m_objQueueRecord.GeneralData.Flushing / 10)
        m_objTableRecordToAdd("TotalWater") = Fix(m_objQueueRecord.GeneralData.TotalWater / 10)

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim dt_new As New DataTable
        ' Works on a copy, so removing columns leaves the grid's own table untouched.
        dt_new = dg_table.GetDataTable.Copy

        ' Each removal shifts the later columns left, so these three calls drop the original
        ' columns 2, 4 and 6.
        dt_new.Columns.RemoveAt(2)
        dt_new.Columns.RemoveAt(3)
        dt_new.Columns.RemoveAt(4)

        m_objChart = New Chart(dt_new, form_title, file_path, TableCaption, 8 + 4, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False

        m_objChart.AxisYInterval = 0
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        ' Always returns True; failures in the chart setup are not caught here.
        Return True
    End Function

End Class
