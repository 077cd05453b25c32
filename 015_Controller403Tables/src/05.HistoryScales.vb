' Turns scale history records received from a controller into DataTable rows, and from there into
' a grid display and a chart. CopyData parses each record of a received block from conv_buf, works
' out each scale's daily gain against the last weight seen, and enqueues the record.
' AddReceivedRecordToDB later dequeues it and writes unit-converted, formatted values into a new
' row. The scale set depends on the mode read in InitializeTable: MIXED uses four scales plus
' Common, any other mode two plus Common. The last-weight array is shared by the daily-gain
' routines and by CheckAndAddDailyGainColumns, which seeds it from the last stored row when a
' table is assigned.
Imports SolnoLio
Imports DalnoMex

Public Class HistoryScales : Inherits cHistoryTable
    ''' <summary>
    ''' Last scale that gets its own columns besides Common. Set in InitializeTable and used as the
    ''' loop bound in CheckAndAddDailyGainColumns.
    ''' </summary>
    Private m_enumToScale As ScalesTypes
    ''' <summary>
    ''' Each value serves as an index into the five-slot arrays, and its name serves as a column
    ''' prefix such as "Male2_CV". CopyData reads scale blocks from the buffer in this order.
    ''' TotalScales only ends the scale loops.
    ''' </summary>
    Private Enum ScalesTypes
        Scale1Female1
        Scale2Male1
        Female2
        Male2
        Common
        TotalScales
    End Enum

    Private Structure ScaleHistoryRecordData
        Public GrowthDay As Short
        Public RecordIndex As UShort
        Public DailyGain() As Single
        Public ControllerScaleData() As ControllerScaleHistoryData
        ''' <summary>
        ''' ReDim takes an upper bound, so New(4) gives slots 0 to 4, one for each scale up to
        ''' Common.
        ''' </summary>
        Public Sub New(ByVal NofScales As Integer)
            ReDim DailyGain(NofScales), ControllerScaleData(NofScales)
        End Sub
        Public Sub UpdateDailyGain(ByVal Scale As Integer, ByVal DailyGain As Single)
            Me.DailyGain(Scale) = DailyGain
        End Sub
    End Structure

    ''' <summary>
    ''' GetScaleData fills these fields in declaration order. StandardDev and Weight are raw values
    ''' that AddReceivedRecordToDB divides by 1000 for display.
    ''' </summary>
    Private Structure ControllerScaleHistoryData
        Public Type As UShort
        Public CV As UShort
        Public Uniformity As UShort
        Public NumOfWeights As UShort
        Public StandardDev As UShort
        Public Weight As UShort
    End Structure

    ''' <summary>
    ''' The order sets each scale's column order in InitializeTable. CheckAndAddMIXEDColumns loops
    ''' only to Count-2, so it leaves out _DailyGain.
    ''' </summary>
    Private m_listStrScaleTableColumnsSuffix As New List(Of String)(New String() {"_Weight", "_NumOfWeights", "_StandardDev", "_Uniformity", "_CV", "_DailyGain"})
    Private m_ListSngLastDailyGainValue(4) As Single
    ''' <summary>
    ''' Previous weight per scale, indexed by ScalesTypes. It holds either a raw weight from
    ''' CopyData or a value read back from the stored table.
    ''' </summary>
    Private m_ListSngLastWeightValue(4) As Single

    ''' <summary>
    ''' Indexed by the scale mode value, so 0 picks the first key and 1 the second.
    ''' SetLanguageColumns appends the column number to the key.
    ''' </summary>
    Private m_listStrMultiLanguageFileColumnsKey As New List(Of String)(New String() {"ScaleHistoryColumnsHeader_Sexed", "ScaleHistoryColumnsHeader_Mixed"})
    Private m_listIntNOFColumnsPerScaleMode As New List(Of Integer)


    ''' <summary>
    ''' The column counts are indexed by scale mode: six suffix columns for each of three scales
    ''' plus one gives 6*3+1 = 19 for mode 0, and five scales give 31 for mode 1.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me._ShowColumnsHeader = True
        Me.m_objHistoryRecord = New ScaleHistoryRecordData(4)
        ' The record size comes from a freshly built record and is also used as m_intRecordSize.
        Me.struct_size = Utilities.sizeof(Me.m_objHistoryRecord)
        Me.m_strTableName = "Scale History"
        Utilities.DisposeObject(Me.m_objHistoryRecord)
        Me.select_last_row = True

        'Scale mode 0
        Me.m_listIntNOFColumnsPerScaleMode.Add(Me.m_listStrScaleTableColumnsSuffix.Count * 3 + 1)
        'Scale mode 1
        Me.m_listIntNOFColumnsPerScaleMode.Add(Me.m_listStrScaleTableColumnsSuffix.Count * 5 + 1)

        Me.m_intRecordSize = Me.struct_size
        Me.m_intTableCommandID = 96
    End Sub

    Public Overrides Property TableDB() As DataTable
        Get
            Return MyBase.TableDB
        End Get
        Set(ByVal value As DataTable)
            MyBase.TableDB = value
            ' CheckAndAddDailyGainColumns reads the last row, so it runs only when a table with at
            ' least one row is assigned.
            If value Is Nothing Then Exit Property
            If value.Rows.Count = 0 Then Exit Property
            Me.CheckAndAddDailyGainColumns()
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' MIXED includes Female2 and Male2; any other mode stops at Scale2Male1.
        If Me.m_enumScaleMode = ScaleMode.MIXED Then
            Me.m_enumToScale = ScalesTypes.Male2
        Else
            Me.m_enumToScale = ScalesTypes.Scale2Male1
        End If

        ' Common columns are named before the per-scale ones. This loop runs exactly once.
        For enumScale As ScalesTypes = ScalesTypes.Common To ScalesTypes.Common
            Me.m_ListSngLastDailyGainValue(enumScale) = 0
            For intColumnloop As Integer = 0 To Me.m_listStrScaleTableColumnsSuffix.Count - 1
                Me.m_strListDBTableColumnsNames.Add(enumScale.ToString() + Me.m_listStrScaleTableColumnsSuffix(intColumnloop))
            Next
        Next
        For enumScale As ScalesTypes = ScalesTypes.Scale1Female1 To Me.m_enumToScale
            Me.m_ListSngLastDailyGainValue(enumScale) = 0
            For intColumnloop As Integer = 0 To Me.m_listStrScaleTableColumnsSuffix.Count - 1
                Me.m_strListDBTableColumnsNames.Add(enumScale.ToString() + Me.m_listStrScaleTableColumnsSuffix(intColumnloop))
            Next
        Next
        ' The table is created only after every column name has been collected.
        Me.CreateHistoryDBTable()
        Me.SetLanguageColumns()
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        '//variables
        Dim intPositionIX As Integer = 0
        Dim intRowloop As Integer
        Dim enumScale As ScalesTypes

        For intRowloop = 0 To Me.m_intNofRecordsInBlock - 1
            With Me
                Try
                    ' A fresh record is built for each entry. The structure holds its arrays by
                    ' reference, so reusing one record would make every queued copy share the same
                    ' arrays.
                    .m_objHistoryRecord = New ScaleHistoryRecordData(4)

                    ' Each call advances intPositionIX past the field it reads, so these two
                    ' header fields must come first.
                    Utilities.ElementConverterA(conv_buf, .m_objHistoryRecord.GrowthDay, data_direction, intPositionIX)
                    Utilities.ElementConverterA(conv_buf, .m_objHistoryRecord.RecordIndex, data_direction, intPositionIX)

                    enumScale = ScalesTypes.Scale1Female1
                    Do
                        Me.GetScaleData(.m_objHistoryRecord.ControllerScaleData(enumScale), intPositionIX)
                        ' A block of exactly one record uses the last-row variant, because the
                        ' stored last weight may have been read from the table in display units.
                        If Me.m_intNofRecordsInBlock <> 1 Then
                            Me.CalculateDailyGain(enumScale)
                        Else
                            Me.CalculateDailyGainLastRow(enumScale)
                        End If

                        ' The buffer always carries all five scale blocks. In SEXED mode the
                        ' Female2 and Male2 blocks are skipped by advancing two block sizes.
                        ' Setting Male2 makes the increment land on Common, and the skipped
                        ' entries keep their default values.
                        If Me.m_enumScaleMode = ScaleMode.SEXED And enumScale = ScalesTypes.Scale2Male1 Then
                            Dim intTemp As Integer = intPositionIX
                            intPositionIX = intTemp + Utilities.sizeof(.m_objHistoryRecord.ControllerScaleData(enumScale)) * 2
                            enumScale = ScalesTypes.Male2
                        End If

                        enumScale += 1
                    Loop While enumScale < ScalesTypes.TotalScales
                Catch ex As Exception
                    ' A parse failure is only logged, so the partly filled record is still
                    ' enqueued by the next Try.
                    Utilities.DisposeObject(.m_objHistoryRecord)
                    Utilities.WriteErrorToFile("HistoryScale", "CopyData", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0, False, "", False)
                End Try

                Try
                    Me.m_intCurrentPCIndex = .m_objHistoryRecord.RecordIndex
                    ' RecordIndex is kept as the current index before the record is queued for
                    ' AddReceivedRecordToDB.
                    Me.m_objRecordsQueue.Enqueue(.m_objHistoryRecord)
                    Utilities.DisposeObject(.m_objHistoryRecord)
                Catch ex As Exception
                    Utilities.WriteErrorToFile("HistoryScale", "CopyData", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0, False, "", False)
                    ' Queue failures are rethrown and end the rest of the block.
                    Throw New Exception(ex.ToString)
                End Try
            End With
            Utilities.DisposeObject(Me.m_objHistoryRecord)
        Next
    End Sub

    ''' <summary>
    ''' Reads one scale block of six fields, always in the to-PC direction, and advances index past
    ''' it.
    ''' </summary>
    Private Sub GetScaleData(ByRef OutputRecordData As ControllerScaleHistoryData, ByRef index As Integer)
        Dim intStartIX As Integer = index
        Try
            Utilities.ElementConverterA(conv_buf, OutputRecordData.Type, DataDirection.DATA_TO_PC, index)
            Utilities.ElementConverterA(conv_buf, OutputRecordData.CV, DataDirection.DATA_TO_PC, index)
            Utilities.ElementConverterA(conv_buf, OutputRecordData.Uniformity, DataDirection.DATA_TO_PC, index)
            Utilities.ElementConverterA(conv_buf, OutputRecordData.NumOfWeights, DataDirection.DATA_TO_PC, index)
            Utilities.ElementConverterA(conv_buf, OutputRecordData.StandardDev, DataDirection.DATA_TO_PC, index)
            Utilities.ElementConverterA(conv_buf, OutputRecordData.Weight, DataDirection.DATA_TO_PC, index)
        Catch ex As Exception
            Utilities.WriteErrorToFile("HistoryScale", "GetScaleData", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0, False, "", False)
            ' On failure the block becomes all zero and index jumps to the start plus one block
            ' size, so the next block is still read from its own boundary.
            OutputRecordData = New ControllerScaleHistoryData
            index = intStartIX + Utilities.sizeof(OutputRecordData)
        End Try
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        ' Shares the per-mode count with SetLanguageColumns, which keeps header names and columns
        ' the same length.
        Me.m_intTableTotalColumns = Me.m_listIntNOFColumnsPerScaleMode(Me.m_enumScaleMode)
        Me.m_intTableTotalRows = Me.m_dtObjTableDB.Rows.Count
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim dtCopy As DataTable = Me.m_dtObjTableDB.Copy

        ' RecordIndex is removed only from the copy shown in the grid. The stored table keeps it.
        dtCopy.Columns.Remove("RecordIndex")
        dg_table.Copy(dtCopy.Copy)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            Dim intColloop As Integer
            ' Expects at least m_intTableTotalColumns language names, which SetLanguageColumns
            ' builds from the same per-mode count.
            For intColloop = 0 To Me.m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(intColloop).HeaderText = Me.m_strListLanguageColumnsNames(intColloop)
                dg_display.ColumnAlignment(intColloop) = DataGridViewContentAlignment.MiddleCenter
            Next

            dg_display.TheDataGrid.ReadOnly = True
            ' The first column stays in view when scrolling sideways, with a wider divider.
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Scale History::DisplayDataGridVer1")
            Return False
        End Try
    End Function

    Protected Overrides Sub SetLanguageColumns()
        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()
        ' With no scale mode both lists stay empty.
        If Me.m_enumScaleMode = ScaleMode.NONE Then Exit Sub
        For intColloop As Integer = 0 To Me.m_listIntNOFColumnsPerScaleMode(Me.m_enumScaleMode) - 1
            ' Keys are the mode's prefix plus a column number, e.g.
            ' "ScaleHistoryColumnsHeader_Mixed0" through "ScaleHistoryColumnsHeader_Mixed30".
            Me.m_strListLanguageColumnsNames.Add(Me.Language(Me.m_listStrMultiLanguageFileColumnsKey(Me.m_enumScaleMode) & intColloop))
        Next
        Me.m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, Me.m_strListLanguageColumnsNames)
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        Me.m_objQueueRecord = Me.m_objRecordsQueue.Dequeue()
        Me.m_objTableRecordToAdd = DirectCast(Me.m_dtObjTableDB, DataTable).NewRow

        Me.m_objTableRecordToAdd.Item("GrowthDay") = Me.m_objQueueRecord.GrowthDay
        Me.m_objTableRecordToAdd.Item("RecordIndex") = Me.m_objQueueRecord.RecordIndex
        ' Records which RecordIndex values were added from this queue.
        Me.m_intListAddedIndexes.Add(Val(Me.m_objTableRecordToAdd("RecordIndex")))

        Dim objScaleHistoryData As ControllerScaleHistoryData
        Dim strFormat As String = "{0:0.000}"
        ' Weights show three decimals, or two in pounds.
        If Me.weight_unit = WeightUnits.LBS Then
            strFormat = "{0:0.00}"
        End If

        Dim enumScale As ScalesTypes = ScalesTypes.Scale1Female1
        Do
            With Me
                objScaleHistoryData = Me.m_objQueueRecord.ControllerScaleData(enumScale)
                .m_objTableRecordToAdd(enumScale.ToString & "_CV") = objScaleHistoryData.CV
                .m_objTableRecordToAdd(enumScale.ToString & "_Uniformity") = objScaleHistoryData.Uniformity
                .m_objTableRecordToAdd(enumScale.ToString & "_NumOfWeights") = objScaleHistoryData.NumOfWeights
                ' "/" is floating division, so a raw 2345 becomes 2.345 before unit conversion and
                ' formatting.
                .m_objTableRecordToAdd(enumScale.ToString & "_StandardDev") = String.Format(strFormat, Me.WeightToViewNoFormat(objScaleHistoryData.StandardDev / 1000))
                .m_objTableRecordToAdd(enumScale.ToString & "_Weight") = String.Format(strFormat, Me.WeightToViewNoFormat(objScaleHistoryData.Weight / 1000))
                .m_objTableRecordToAdd(enumScale.ToString & "_DailyGain") = String.Format(strFormat, Me.WeightToViewNoFormat(Me.m_objQueueRecord.DailyGain(enumScale) / 1000))

                ' Skips Female2 and Male2 in the same way as CopyData, so in SEXED mode only the
                ' scale columns InitializeTable named are written.
                If Me.m_enumScaleMode = ScaleMode.SEXED And enumScale = ScalesTypes.Scale2Male1 Then
                    enumScale = ScalesTypes.Male2
                End If

                enumScale += 1
            End With
        Loop While enumScale < ScalesTypes.TotalScales
        Me.m_dtObjTableDB.Rows.Add(Me.m_objTableRecordToAdd)

        Utilities.DisposeObject(Me.m_objQueueRecord)
        Utilities.DisposeObject(Me.m_objTableRecordToAdd)
    End Sub

    ''' <summary>
    ''' Gain is the raw weight minus the previous raw weight for the scale, e.g. 2345 - 2100 = 245.
    ''' The current weight then becomes the next baseline.
    ''' </summary>
    Private Sub CalculateDailyGain(ByVal Scale As ScalesTypes)
        With Me
            .m_objHistoryRecord.updatedailygain(Scale, .m_objHistoryRecord.ControllerScaleData(Scale).Weight - .m_ListSngLastWeightValue(Scale))
            .m_ListSngLastWeightValue(Scale) = .m_objHistoryRecord.ControllerScaleData(Scale).Weight
        End With
    End Sub

    ''' <summary>
    ''' The stored last weight is scaled by 1000 and passed through WeightToTransmit before
    ''' subtracting, e.g. a stored 2.1 becomes 2100 before conversion. The raw current weight then
    ''' replaces it.
    ''' </summary>
    Private Sub CalculateDailyGainLastRow(ByVal Scale As ScalesTypes)
        With Me
            .m_objHistoryRecord.updatedailygain(Scale, .m_objHistoryRecord.ControllerScaleData(Scale).Weight - MyBase.WeightToTransmit(.m_ListSngLastWeightValue(Scale) * 1000.0F))
            Me.m_ListSngLastWeightValue(Scale) = .m_objHistoryRecord.ControllerScaleData(Scale).Weight
        End With
    End Sub

    ''' <summary>
    ''' Zeroes all six columns of Female2 and Male2 in the row being added.
    ''' </summary>
    Private Sub SetValuesToNoneDisplayColumns()
        For enumScale As ScalesTypes = ScalesTypes.Female2 To ScalesTypes.Male2
            For intColumnloop As Integer = 0 To Me.m_listStrScaleTableColumnsSuffix.Count - 1
                Me.m_objTableRecordToAdd(enumScale.ToString() + Me.m_listStrScaleTableColumnsSuffix(intColumnloop)) = 0
            Next
        Next
    End Sub

    ''' <summary>
    ''' Adds any of the Female2 and Male2 columns that are missing, except _DailyGain.
    ''' </summary>
    Private Sub CheckAndAddMIXEDColumns()
        Dim blnNeedToAddColumns As Boolean = False
        For enumScale As ScalesTypes = ScalesTypes.Female2 To ScalesTypes.Male2
            For intColumnloop As Integer = 0 To Me.m_listStrScaleTableColumnsSuffix.Count - 2
                If Me.m_dtObjTableDB.Columns.Contains(enumScale.ToString() + Me.m_listStrScaleTableColumnsSuffix(intColumnloop)) = False Then
                    blnNeedToAddColumns = True
                    Me.m_dtObjTableDB.Columns.Add(enumScale.ToString() + Me.m_listStrScaleTableColumnsSuffix(intColumnloop))
                End If
            Next
        Next
        ' Runs only if a column was added. It then zeroes all five added fields of both scales in
        ' every row, including columns that already existed.
        If blnNeedToAddColumns Then
            For intRowloop As Integer = 0 To Me.m_dtObjTableDB.Rows.Count - 1
                For enumScale As ScalesTypes = ScalesTypes.Female2 To ScalesTypes.Male2
                    Me.m_dtObjTableDB.Rows(intRowloop)(enumScale.ToString() & "_CV") = 0
                    Me.m_dtObjTableDB.Rows(intRowloop)(enumScale.ToString() & "_Uniformity") = 0
                    Me.m_dtObjTableDB.Rows(intRowloop)(enumScale.ToString() & "_NumOfWeights") = 0
                    Me.m_dtObjTableDB.Rows(intRowloop)(enumScale.ToString() & "_StandardDev") = 0
                    Me.m_dtObjTableDB.Rows(intRowloop)(enumScale.ToString() & "_Weight") = 0
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Seeds the last-weight array from the last stored row, so the next single-record block
    ''' computes gain against it. If a weight column is missing, it adds that column and recomputes
    ''' the daily gains.
    ''' </summary>
    Private Sub CheckAndAddDailyGainColumns()
        Dim blnNeedToAddColumns As Boolean = False
        Dim LastDailygainValue(4) As Single
        Dim DailyGainValue As Single
        ' Needs at least one row, which the TableDB setter guarantees.
        Dim drLastRowValue As DataRow = Me.m_dtObjTableDB.Rows(Me.m_dtObjTableDB.Rows.Count - 1)
        For enumScale As ScalesTypes = ScalesTypes.Scale1Female1 To Me.m_enumToScale
            If Me.m_dtObjTableDB.Columns.Contains(enumScale.ToString + "_Weight") = False Then
                blnNeedToAddColumns = True
                ' A new weight column goes right after the scale's _CV column.
                Me.m_dtObjTableDB.Columns.Add(enumScale.ToString + "_Weight").SetOrdinal(Me.m_dtObjTableDB.Columns.IndexOf(enumScale.ToString + "_CV") + 1)
            Else
                ' A null weight leaves that scale's previous baseline unchanged.
                If drLastRowValue(enumScale.ToString + "_Weight") Is DBNull.Value = False Then
                    Me.m_ListSngLastWeightValue(enumScale) = CSng(drLastRowValue(enumScale.ToString + "_Weight"))
                End If
            End If
        Next
        If Me.m_dtObjTableDB.Columns.Contains(ScalesTypes.Common.ToString + "_Weight") = False Then
            blnNeedToAddColumns = True
            Me.m_dtObjTableDB.Columns.Add(ScalesTypes.Common.ToString + "_Weight").SetOrdinal(Me.m_dtObjTableDB.Columns.IndexOf(ScalesTypes.Common.ToString + "_CV") + 1)
        Else
            If drLastRowValue(ScalesTypes.Common.ToString + "_Weight") Is DBNull.Value = False Then
                ' Slot 4 is the Common scale, handled outside the loop.
                Me.m_ListSngLastWeightValue(4) = CSng(drLastRowValue(ScalesTypes.Common.ToString + "_Weight"))
            End If
        End If

        'update daily gain colum with don't care when weight column is missing.
        If blnNeedToAddColumns Then
            For enumScale As ScalesTypes = ScalesTypes.Scale1Female1 To Me.m_enumToScale
                ' Row 0's weights act only as the baseline, and its own DailyGain is left as
                ' stored.
                LastDailygainValue(enumScale) = Me.GetWeightValue(Me.m_dtObjTableDB.Rows(0), enumScale.ToString + "_Weight")
            Next
            LastDailygainValue(4) = Me.GetWeightValue(Me.m_dtObjTableDB.Rows(0), ScalesTypes.Common.ToString + "_Weight")
            ' Each row's gain is its weight minus the previous row's weight, e.g. 2.100 then 2.345
            ' gives "0.245". Null weights count as 0, so a newly added, empty weight column yields
            ' gains of 0.
            For intRowloop As Integer = 1 To Me.m_dtObjTableDB.Rows.Count - 1
                For enumScale As ScalesTypes = ScalesTypes.Scale1Female1 To Me.m_enumToScale
                    DailyGainValue = Me.GetWeightValue(Me.m_dtObjTableDB.Rows(intRowloop), enumScale.ToString + "_Weight") - LastDailygainValue(enumScale)
                    ' Always three decimals, whatever the weight unit.
                    Me.m_dtObjTableDB.Rows(intRowloop)(enumScale.ToString + "_DailyGain") = String.Format("{0:0.000}", DailyGainValue)
                    LastDailygainValue(enumScale) = Me.GetWeightValue(Me.m_dtObjTableDB.Rows(intRowloop), enumScale.ToString + "_Weight")
                Next
                DailyGainValue = Me.GetWeightValue(Me.m_dtObjTableDB.Rows(intRowloop), ScalesTypes.Common.ToString + "_Weight") - LastDailygainValue(4)
                Me.m_dtObjTableDB.Rows(intRowloop)(ScalesTypes.Common.ToString + "_DailyGain") = String.Format("{0:0.000}", DailyGainValue)
                LastDailygainValue(4) = Me.GetWeightValue(Me.m_dtObjTableDB.Rows(intRowloop), ScalesTypes.Common.ToString + "_Weight")
            Next
        End If
    End Sub

    ''' <summary>
    ''' Null reads as 0. Anything else goes through CSng, so stored text must parse as a number.
    ''' </summary>
    Private Function GetWeightValue(ByVal Row As DataRow, ByVal ColumnName As String) As Single
        If Row(ColumnName) Is DBNull.Value Then Return 0
        Return CSng(Row(ColumnName))
    End Function

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim dtTemp As New DataTable()
        ' The chart works on a copy of the grid's table.
        dtTemp = dg_table.GetDataTable.Copy()

        Me.m_objChart = New ZalviNo.Chart(dtTemp, form_title, file_path, Me.TableCaption, 15, 0)
        Me.m_objChart.Language = MyBase.LangCollection
        Me.m_objChart.AllowUpdateChart = False
        Me.m_objChart.AxisYInterval = 0
        Me.m_objChart.InitializeChart()
        Me.m_objChart.ShowChart()
        ' Secondary-axis series come in pairs spaced five apart: three pairs for SEXED and five
        ' pairs otherwise, matching the number of scale groups.
        If Me.m_enumScaleMode = ScaleMode.SEXED Then
            Me.m_objChart.SetYAxisType(Dundas.Charting.WinControl.AxisType.Secondary, _
                                       New Integer() {1, 3, 6, 8, 11, 13})
        Else
            Me.m_objChart.SetYAxisType(Dundas.Charting.WinControl.AxisType.Secondary, _
                                       New Integer() {1, 3, 6, 8, 11, 13, 16, 18, 21, 23})
        End If

        Return True
    End Function

End Class
