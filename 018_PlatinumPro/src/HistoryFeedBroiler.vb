' Decodes feed history records from a controller buffer, stores them in a DataTable, and shows
' them as a grid and a chart. InitializeTable must run first: it picks the column set and record
' size from Table_Version. CopyData then decodes a block of records into m_objRecordsQueue.
' AddReceivedRecordToDB takes one queued record per call and turns it into a row of converted,
' display-ready values. Versions 1 and 2 have no PerBird field. Versions 3 and later put PerBird
' at the end of each buffer record but as the first named column in the table, so every
' version-dependent step branches on Table_Version.
Imports System.Runtime.InteropServices
Imports DalnoMex
Imports System.Windows.Forms


Public Class HistoryFeedBroiler
    Inherits cPlatinumProHistoryTable

#Region "Constructor"

    ''' <summary>
    ''' Sets the table name, header and last-row flags, and command ID 85 before the base class runs
    ''' InitializeTable.
    ''' </summary>
    Public Sub New()

        m_strTableName = "Feed"
        _ShowColumnsHeader = True
        select_last_row = True
        m_intTableCommandID = 85

    End Sub

#End Region

#Region "Initialize Table Parameters"

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' A temporary record is built only so its size can be measured; it is disposed once the
        ' columns are set.
        m_objHistoryRecord = New FeedHistoryRecordDataBroiler
        ' Calculate size of record to be read (assume written to file in packed structure form
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        ' The structure always includes PerBird, so versions 1 and 2 subtract its size. With the
        ' field types packed, the record is 13 two-byte fields plus 11 four-byte fields plus one
        ' four-byte Single, 74 bytes; without PerBird it is 70.
        Select Case Table_Version
            Case 1, 2
            ' Only totals and feeders 1 to 4 become columns, although the record holds ten
            ' feeders.
            With m_strListDBTableColumnsNames
                .AddRange({ _
                          "FeederTotal", _
                          "ChangeTotal", _
                          "Feeder_1", _
                          "ChangeFeeder_1", _
                          "Feeder_2", _
                          "ChangeFeeder_2", _
                          "Feeder_3", _
                          "ChangeFeeder_3", _
                          "Feeder_4", _
                          "ChangeFeeder_4" _
                          })
            End With
            struct_size -= Utilities.sizeof(m_objHistoryRecord.PerBird)
            Case Else
            ' PerBird is listed first here, although CopyDataVer3 reads it last from the buffer;
            ' database columns are matched by name, not by buffer position.
            With m_strListDBTableColumnsNames
                .AddRange({ _
                          "PerBird", _
                          "FeederTotal", _
                          "ChangeTotal", _
                          "Feeder_1", _
                          "ChangeFeeder_1", _
                          "Feeder_2", _
                          "ChangeFeeder_2", _
                          "Feeder_3", _
                          "ChangeFeeder_3", _
                          "Feeder_4", _
                          "ChangeFeeder_4" _
                          })
            End With
        End Select


        DisposeObject(m_objHistoryRecord)
        ' The DB table is created only after the column names are complete, and SetLanguageColumns
        ' reads the same list, so this order must be kept.
        CreateHistoryDBTable()
        SetLanguageColumns()


        ' m_intRecordSize takes the size adjusted for the version, not the raw structure size.
        m_intRecordSize = struct_size

    End Sub

#End Region

#Region "Get Data From Controller"

    ''' <summary>
    ''' Versions 1 and 2 share one layout. Any version number not in that case, including 0, falls
    ''' to the version 3 layout.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Select Case Table_Version
            Case 1, 2
                CopyDataVer2(data_direction)

            Case Else
                CopyDataVer3(data_direction)
        End Select

    End Sub

    ''' <summary>
    ''' The field order here matches the order in which the CopyData methods read the buffer: the
    ''' two-byte fields first, then the four-byte ones, then PerBird.
    ''' </summary>
    Private Structure FeedHistoryRecordDataBroiler
        Dim GrowthDay As Short
        Dim RecordIndex As UShort
        Dim ChangeTotal As Short
        Dim ChangeFeeder_1 As Short
        Dim ChangeFeeder_2 As Short
        Dim ChangeFeeder_3 As Short
        Dim ChangeFeeder_4 As Short
        Dim ChangeFeeder_5 As Short
        Dim ChangeFeeder_6 As Short
        Dim ChangeFeeder_7 As Short
        Dim ChangeFeeder_8 As Short
        Dim ChangeFeeder_9 As Short
        Dim ChangeFeeder_10 As Short
        Dim FeederTotal As UInt32
        Dim Feeder_1 As UInt32
        Dim Feeder_2 As UInt32
        Dim Feeder_3 As UInt32
        Dim Feeder_4 As UInt32
        Dim Feeder_5 As UInt32
        Dim Feeder_6 As UInt32
        Dim Feeder_7 As UInt32
        Dim Feeder_8 As UInt32
        Dim Feeder_9 As UInt32
        Dim Feeder_10 As UInt32
        Dim PerBird As Single

    End Structure

    Public Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)

        ' i is declared outside the loop, so the buffer offset carries on from one record into the
        ' next. The records are read back to back from conv_buf.
        Dim i As Integer = 0

        ' Reads m_intNofRecordsInBlock records; if that count is zero, nothing is queued.
        For j As Integer = 0 To m_intNofRecordsInBlock - 1

            m_objHistoryRecord = New FeedHistoryRecordDataBroiler

            ' Each field must be read in exact buffer order. Reordering or skipping one shifts
            ' every later field, including those of the records that follow.
            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeTotal, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_1, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_2, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_3, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_4, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_5, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_6, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_7, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_8, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_9, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_10, data_direction, i)

            ' Feeders 5 to 10 are still read so the offset advances past them, even though no
            ' column stores them.
            ElementConverterA(conv_buf, m_objHistoryRecord.FeederTotal, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_1, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_2, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_3, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_4, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_5, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_6, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_7, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_8, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_9, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_10, data_direction, i)

            ' After the loop this holds the RecordIndex of the last record in the block.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            DisposeObject(m_objHistoryRecord)

        Next

    End Sub

    ''' <summary>
    ''' Same as CopyDataVer2 except that a four-byte PerBird follows Feeder_10 in each record.
    ''' </summary>
    Public Sub CopyDataVer3(ByVal data_direction As DalnoMex.DataDirection)

        Dim i As Integer = 0

        For j As Integer = 0 To m_intNofRecordsInBlock - 1

            m_objHistoryRecord = New FeedHistoryRecordDataBroiler

            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeTotal, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_1, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_2, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_3, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_4, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_5, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_6, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_7, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_8, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_9, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_10, data_direction, i)

            ElementConverterA(conv_buf, m_objHistoryRecord.FeederTotal, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_1, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_2, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_3, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_4, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_5, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_6, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_7, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_8, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_9, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_10, data_direction, i)


            ' PerBird is read last, after all ten feeders, to match its place in the structure.
            ElementConverterA(conv_buf, m_objHistoryRecord.PerBird, data_direction, i)

            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            DisposeObject(m_objHistoryRecord)

        Next

    End Sub

#End Region

#Region "Prepare Form For Display"

#Region "Prepare DataGrid"

    ''' <summary>
    ''' Sets headers and alignment from the language keys and makes the grid read-only. Any
    ''' exception makes it return False instead of throwing.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Try


            Select Case Table_Version
                Case 1, 2

                    ' Column i gets the header key "FeedHistoryColumnsHeader" followed by i, so
                    ' the headers follow column positions directly.
                    For i As Integer = 0 To m_intTableTotalColumns - 1
                        dg_display.TheDataGrid.Columns(i).HeaderText = Language("FeedHistoryColumnsHeader" & CStr(i))
                        dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                    Next

                Case Else
                    ' In version 3 and later, column 0 is aligned but keeps its existing header
                    ' text.
                    dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

                    ' add header to the 'per bird' column
                    dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language("FeedHistoryColumnsHeader23")
                    dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

                    ' The loop starts at 2 and uses key i - 1, so column 2 gets header 1. The
                    ' feeder headers then use the same keys as in versions 1 and 2, shifted right
                    ' by the PerBird column.
                    For i As Integer = 2 To m_intTableTotalColumns - 1
                        dg_display.TheDataGrid.Columns(i).HeaderText = Language("FeedHistoryColumnsHeader" & CStr(i - 1))
                        dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                    Next i

            End Select

            dg_display.TheDataGrid.ReadOnly = True
            ' Freezing column 0 keeps it visible while the grid scrolls sideways.
            dg_display.TheDataGrid.Columns(0).Frozen = True

            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function

#End Region

#Region "Prepare Chart"

    ''' <summary>
    ''' Builds the localized column-name list the chart uses, with "PP_Day" first. It uses the same
    ''' key numbering as PrepareGridForDisplay.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumns()

        ' Both lists are cleared first so that repeated calls do not append duplicates or add the
        ' table name key a second time.
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        m_strListLanguageColumnsNames.Add(Language("PP_Day"))


        Select Case Me.Table_Version
            Case 1, 2
                ' adding the columns names from the list of db table columns
                For i = 1 To m_strListDBTableColumnsNames.Count - 2
                    m_strListLanguageColumnsNames.Add(Language("FeedHistoryColumnsHeader" & CStr(i)))
                Next
            Case Else

                m_strListLanguageColumnsNames.Add(Language("FeedHistoryColumnsHeader23"))

                ' As in the grid, i starts at 2 and uses key i - 1, after the PerBird header key
                ' 23.
                For i = 2 To m_strListDBTableColumnsNames.Count - 2
                    m_strListLanguageColumnsNames.Add(Language("FeedHistoryColumnsHeader" & CStr(i - 1)))
                Next

        End Select

        ' The list is stored under the table name, "Feed", so it can be looked up by that name.
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, Me.m_strListLanguageColumnsNames)

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        ' the chart will not contain the change columns
        Dim tempTable As New DataTable
        ' The grid's table is copied so that removing columns for the chart leaves the grid's data
        ' unchanged.
        tempTable = dg_table.GetDataTable.Copy()
        ' The change columns are removed by name, as their places differ with the PerBird column
        ' of version 3 on.
        For Each strColumn As String In {"ChangeTotal", "ChangeFeeder_1", "ChangeFeeder_2", "ChangeFeeder_3", "ChangeFeeder_4"}
            ' DataColumnCollection.Remove throws if a column is missing, so all five names must
            ' exist in every table version.
            tempTable.Columns.Remove(strColumn)
        Next

        ' The numeric arguments 13 and 0 are passed to the chart as they are.
        m_objChart = New ZalviNo.Chart(tempTable, form_title, file_path, TableCaption, 13, 0)

        m_objChart.Language = LangCollection
        ' The chart is built once from the copied table and does not update afterwards.
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0

        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True

    End Function

#End Region

#End Region


#Region "Add data to database table"

    ''' <summary>
    ''' Turns one queued record into one DataTable row. Callers must call it once for each record
    ''' that CopyData queued.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()

        Try

            ' Dequeue on an empty queue throws. The Catch below logs that error and no row is
            ' added.
            m_objQueueRecord = m_objRecordsQueue.Dequeue


            m_objTableRecordToAdd = m_dtObjTableDB.NewRow
            m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
            m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
            ' Each added RecordIndex is also kept in m_intListAddedIndexes.
            m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

            ' Only version 3 and later have a PerBird column. Writing to it in an older table
            ' would throw.
            If Table_Version >= 3 Then
                ' The raw value is in tenths. For example, 253 becomes 25.3 before
                ' WeightToViewNoFormat converts it, and the result is stored as text with three
                ' decimals.
                m_objTableRecordToAdd.Item("PerBird") =
                    String.Format("{0:0.000}", WeightToViewNoFormat(m_objQueueRecord.PerBird / 10.0))
            End If

            ' A change value of -1 or &HFF (255) is stored as the localized "PP_na" text instead
            ' of a number. IIf evaluates both branches, so Language is called every time.
            m_objTableRecordToAdd.Item("ChangeTotal") = _
                    IIf(m_objQueueRecord.ChangeTotal = -1 Or m_objQueueRecord.ChangeTotal = &HFF, _
                        Language("PP_na"), m_objQueueRecord.ChangeTotal)
            m_objTableRecordToAdd.Item("ChangeFeeder_1") = _
                    IIf(m_objQueueRecord.ChangeFeeder_1 = -1 Or m_objQueueRecord.ChangeFeeder_1 = &HFF, _
                        Language("PP_na"), m_objQueueRecord.ChangeFeeder_1)
            m_objTableRecordToAdd.Item("ChangeFeeder_2") = _
                    IIf(m_objQueueRecord.ChangeFeeder_2 = -1 Or m_objQueueRecord.ChangeFeeder_2 = &HFF, _
                        Language("PP_na"), m_objQueueRecord.ChangeFeeder_2)
            m_objTableRecordToAdd.Item("ChangeFeeder_3") = _
                    IIf(m_objQueueRecord.ChangeFeeder_3 = -1 Or m_objQueueRecord.ChangeFeeder_3 = &HFF, _
                        Language("PP_na"), m_objQueueRecord.ChangeFeeder_3)
            m_objTableRecordToAdd.Item("ChangeFeeder_4") = _
                    IIf(m_objQueueRecord.ChangeFeeder_4 = -1 Or m_objQueueRecord.ChangeFeeder_4 = &HFF, _
                        Language("PP_na"), m_objQueueRecord.ChangeFeeder_4)

            ' Feeder totals are raw tenths. For example, 12345 becomes 1234.5, is converted for
            ' display, rounded to 0 digits and then truncated by Fix.
            m_objTableRecordToAdd.Item("FeederTotal") = _
                        Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.FeederTotal / 10.0), 0))
            m_objTableRecordToAdd.Item("Feeder_1") = _
                        Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_1 / 10.0), 0))
            ' In VB, / always divides in floating point, so dividing by 10 here gives the same
            ' result as dividing by 10.0 elsewhere.
            m_objTableRecordToAdd.Item("Feeder_2") = _
                        Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_2 / 10), 0))
            m_objTableRecordToAdd.Item("Feeder_3") = _
                        Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_3 / 10.0), 0))
            m_objTableRecordToAdd.Item("Feeder_4") = _
                        Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_4 / 10), 0))

            ' The row is added only if every assignment above succeeded; any exception skips the
            ' add.
            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        Catch ex As Exception
            ' Errors are logged with the controller ID and command ID, not rethrown, so a bad
            ' record does not stop later calls.
            Utilities.WriteErrorToFile("HistoryFeed Broiler", "AddReceivedRecordToDB", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)

        End Try

        ' Both objects are disposed whether or not the Try block failed, because these calls sit
        ' after the Try block.
        DisposeObject(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)

    End Sub

#End Region


End Class
