' Reads fixed 23-byte scale history records from a controller buffer, derives CV and daily gain
' per scale, and stores the results as rows of the "Scale History" table for grid and chart
' display. For each record in a block, CopyData builds a three-entry ScaleHistoryRecordData, fills
' the raw values through GetControllerScaleData, adds CV and gain through SetCalculatedData, and
' enqueues it. AddReceivedRecordToDB later dequeues one record and writes it as a formatted
' DataRow. Daily gain depends on state kept across records in m_arrayIntPrevValue and on
' m_intCurrentPCIndex, so records must be handled in buffer order. SetLanguageColumnsNames must
' fill the header list before PrepareGridForDisplay labels the grid.
Imports DalnoMex
Imports ZalviNo
Imports System.Windows.Forms

Public Class NewScaleHistory_Ver8_13
    Inherits HistoryBaseClass
    ''' <summary>
    ''' One parsed record: the growth day, a RecordIndex set in CopyData, and one ScalesHistoryData
    ''' per scale, indexed by ScalesTypes.
    ''' </summary>
    Private Structure ScaleHistoryRecordData
        Dim GrowthDay As UInt16
        Dim RecordIndex As Integer
        Dim ScalesData As ScalesHistoryData()
        ''' <summary>
        ''' ReDim takes an upper bound, so passing ScalesTypes.Common (2) gives three entries:
        ''' Female, Male and Common.
        ''' </summary>
        Public Sub New(ByVal NumberOfScales As Integer)
            ReDim ScalesData(NumberOfScales)
        End Sub
        ''' <summary>
        ''' Value arrives as Object and is converted to the field's type on assignment.
        ''' StructMembers.GrowthDay has no case here, so passing it changes nothing.
        ''' </summary>
        Public Sub UpdateData(ByVal Scale As ScalesTypes, ByVal MemberToUpdate As StructMembers, ByVal Value As Object)
            Select Case MemberToUpdate
                Case StructMembers.Weight
                    ScalesData(Scale).Weight = Value
                Case StructMembers.NumOfWeights
                    ScalesData(Scale).NumOfWeights = Value
                Case StructMembers.StandardDev
                    ScalesData(Scale).StandardDev = Value
                Case StructMembers.Uniformity
                    ScalesData(Scale).Uniformity = Value
                Case StructMembers.CV
                    ScalesData(Scale).CV = Value
                Case StructMembers.DailyGain
                    ScalesData(Scale).DailyGain = Value
            End Select
        End Sub
    End Structure

    ''' <summary>
    ''' Raw per-scale values as read from the controller, plus CV and DailyGain, which are computed
    ''' locally.
    ''' </summary>
    Private Structure ScalesHistoryData
        Dim Uniformity As Byte
        Dim StandardDev, Weight, NumOfWeights As UInt16
        Dim CV, DailyGain As Single
    End Structure

    ''' <summary>
    ''' The values double as array indexes into ScalesData and m_arrayIntPrevValue, and their names
    ''' form the DB column prefixes.
    ''' </summary>
    Private Enum ScalesTypes

        Female = 0
        Male = 1
        Common = 2
        TotalScales = 3
    End Enum

    Private Enum StructMembers
        Weight
        NumOfWeights
        StandardDev
        Uniformity
        CV
        DailyGain
        GrowthDay
    End Enum

#Region " Variables Declaration "
    ''' <summary>
    ''' Scratch loop variable shared by the constructor and SetCalculatedData; nothing relies on its
    ''' value between calls.
    ''' </summary>
    Private m_enumToScale As ScalesTypes
    ''' <summary>
    ''' Last stored weight per scale, indexed by ScalesTypes and kept across records for
    ''' CalcDailyGain. The upper bound 2 gives three slots.
    ''' </summary>
    Private m_arrayIntPrevValue(2) As Single
#End Region

    Public Sub New()
        _ShowColumnsHeader = True  '1.4.8.6
        ' 23 bytes per record: a 2-byte growth day, plus 7 bytes for each of three scales (1 for
        ' uniformity and 2 each for standard deviation, weight and count).
        struct_size = 23
        m_strTableName = "Scale History"
        select_last_row = True

        ' The first loop runs only once, for Common, and the second covers Female then Male. The
        ' 18 names therefore run Common, Female, Male, and SetLanguageColumnsNames labels headers
        ' in that same order.
        m_enumToScale = ScalesTypes.Common
        Do
            m_strListDBTableColumnsNames.Add(m_enumToScale.ToString & "_Weight")
            m_strListDBTableColumnsNames.Add(m_enumToScale.ToString & "_NumOfWeights")
            m_strListDBTableColumnsNames.Add(m_enumToScale.ToString & "_StandardDev")
            m_strListDBTableColumnsNames.Add(m_enumToScale.ToString & "_Uniformity")
            m_strListDBTableColumnsNames.Add(m_enumToScale.ToString & "_CV")
            m_strListDBTableColumnsNames.Add(m_enumToScale.ToString & "_DailyGain")
            m_enumToScale += 1
        Loop While m_enumToScale <= ScalesTypes.Common

        m_enumToScale = ScalesTypes.Female
        Do
            m_strListDBTableColumnsNames.Add(m_enumToScale.ToString & "_Weight")
            m_strListDBTableColumnsNames.Add(m_enumToScale.ToString & "_NumOfWeights")
            m_strListDBTableColumnsNames.Add(m_enumToScale.ToString & "_StandardDev")
            m_strListDBTableColumnsNames.Add(m_enumToScale.ToString & "_Uniformity")
            m_strListDBTableColumnsNames.Add(m_enumToScale.ToString & "_CV")
            m_strListDBTableColumnsNames.Add(m_enumToScale.ToString & "_DailyGain")
            m_enumToScale += 1
        Loop While m_enumToScale <= ScalesTypes.Male

        ' Called only after both loops, so the column name list is complete when the table is
        ' built.
        CreateHistoryDBTable()

        m_intRecordSize = struct_size
        m_intTableCommandID = Tablesi.History_ScaleVer8_13
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()

        ' Each call handles exactly one queued record.
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        ' Val of the cell just written records the index as a number in m_intListAddedIndexes.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

        Dim enumToScales As ScalesTypes

        Dim ScalesDataForDB As ScalesHistoryData
        enumToScales = ScalesTypes.Female
        Do
            ' This loop walks Female, Male, Common. Cells are found by column name, so the loop
            ' order does not affect where values land.
            ScalesDataForDB = m_objQueueRecord.ScalesData(enumToScales)
            ' The raw weight is divided by 1000 before WeightToViewNoFormat; for example, 1850
            ' becomes 1.850 ahead of the unit conversion. Standard deviation is treated the same
            ' way, while DailyGain is written unscaled in raw weight units.
            m_objTableRecordToAdd(enumToScales.ToString & "_Weight") = String.Format("{0:0.000}", WeightToViewNoFormat(ScalesDataForDB.Weight / 1000))
            m_objTableRecordToAdd(enumToScales.ToString & "_NumOfWeights") = ScalesDataForDB.NumOfWeights
            m_objTableRecordToAdd(enumToScales.ToString & "_StandardDev") = String.Format("{0:0.000}", WeightToViewNoFormat(ScalesDataForDB.StandardDev / 1000))
            m_objTableRecordToAdd(enumToScales.ToString & "_Uniformity") = String.Format("{0:0.00}", ScalesDataForDB.Uniformity)
            m_objTableRecordToAdd(enumToScales.ToString & "_CV") = String.Format("{0:0.00}", ScalesDataForDB.CV)
            m_objTableRecordToAdd(enumToScales.ToString & "_DailyGain") = String.Format("{0:0.0}", ScalesDataForDB.DailyGain)
            enumToScales += 1

        Loop While enumToScales <= ScalesTypes.Common

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    Private Sub GetControllerScaleData(ByRef index As Integer)
        Dim PreviousDayWeight As Int16
        Dim PreviousNumberOfWeights As Byte
        Try

            ' GrowthDay is the first Int16, and the same variable is reused as scratch for every
            ' two-byte field below. index is passed by reference, and that one counter carries on
            ' into the next record in CopyData.
            Utilities.ElementConverter(conv_buf, PreviousDayWeight, DataDirection.FromByteArrayToStruct, index, IsBigEndian)
            m_objHistoryRecord.GrowthDay = PreviousDayWeight

            Dim enumToScales As ScalesTypes = 0
            Do
                ' Per scale, the fields come in this order: uniformity (one byte, read through
                ' PreviousNumberOfWeights), standard deviation, weight, then count. Reordering
                ' these reads would shift every later field.
                Utilities.ElementConverter(conv_buf, PreviousNumberOfWeights, DataDirection.FromByteArrayToStruct, index, IsBigEndian)
                m_objHistoryRecord.UpdateData(enumToScales, StructMembers.Uniformity, PreviousNumberOfWeights)

                Utilities.ElementConverter(conv_buf, PreviousDayWeight, DataDirection.FromByteArrayToStruct, index, IsBigEndian)
                m_objHistoryRecord.UpdateData(enumToScales, StructMembers.StandardDev, PreviousDayWeight)

                Utilities.ElementConverter(conv_buf, PreviousDayWeight, DataDirection.FromByteArrayToStruct, index, IsBigEndian)
                m_objHistoryRecord.UpdateData(enumToScales, StructMembers.Weight, PreviousDayWeight)

                Utilities.ElementConverter(conv_buf, PreviousDayWeight, DataDirection.FromByteArrayToStruct, index, IsBigEndian)
                ' Int16 values reach UInt16 fields through Object conversion, so a negative raw
                ' value raises an exception and ends up in the Catch.
                m_objHistoryRecord.UpdateData(enumToScales, StructMembers.NumOfWeights, PreviousDayWeight)
                enumToScales += 1

            Loop While enumToScales <= ScalesTypes.Common

        Catch ex As Exception
            ' The error is logged and swallowed, and CopyData still computes and queues the partly
            ' filled record.
            Utilities.WriteErrorToFile("HistoryScale", "GetScaleData", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Must run after GetControllerScaleData, because CV and gain are derived from the weight and
    ''' standard deviation just read.
    ''' </summary>
    Private Sub SetCalculatedData()

        Try
            m_enumToScale = ScalesTypes.Female
            Do
                m_objHistoryRecord.UpdateData(m_enumToScale, StructMembers.CV, CalcCV(m_enumToScale))
                m_objHistoryRecord.UpdateData(m_enumToScale, StructMembers.DailyGain, CalcDailyGain(m_enumToScale))
                m_enumToScale += 1
            Loop While m_enumToScale <= ScalesTypes.Common

        Catch ex As Exception
            Utilities.WriteErrorToFile("HistoryScale", "GetScaleData", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Count-weighted mean of the female and male weights. For example, female 2000 over 10
    ''' weighings and male 2600 over 20 give (20000 + 52000) / 30 = 2400. A zero numerator returns 0
    ''' and skips the division.
    ''' </summary>
    Private Function CalcWeightForCommonColumn() As Single
        Dim CommonWeight As Single
        CommonWeight = m_objHistoryRecord.ScalesData(ScalesTypes.Female).Weight * m_objHistoryRecord.ScalesData(ScalesTypes.Female).NumOfWeights
        CommonWeight += (m_objHistoryRecord.ScalesData(ScalesTypes.Male).Weight * m_objHistoryRecord.ScalesData(ScalesTypes.Male).NumOfWeights)
        If Not CommonWeight = 0 Then
            CommonWeight /= (m_objHistoryRecord.ScalesData(ScalesTypes.Female).NumOfWeights + m_objHistoryRecord.ScalesData(ScalesTypes.Male).NumOfWeights)
        End If

        Return CommonWeight
    End Function

    ''' <summary>
    ''' If one side has no weighings, the other side's standard deviation is returned as is;
    ''' otherwise the two are averaged, weighted by their counts.
    ''' </summary>
    Private Function CalcStandardDevForCommonColumn() As Single
        Dim CommonStandardDev As Single

        If m_objHistoryRecord.ScalesData(ScalesTypes.Female).NumOfWeights = 0 Then
            CommonStandardDev = m_objHistoryRecord.ScalesData(ScalesTypes.Male).StandardDev
        ElseIf m_objHistoryRecord.ScalesData(ScalesTypes.Male).NumOfWeights = 0 Then
            CommonStandardDev = m_objHistoryRecord.ScalesData(ScalesTypes.Female).StandardDev
        Else
            CommonStandardDev = m_objHistoryRecord.ScalesData(ScalesTypes.Female).StandardDev * m_objHistoryRecord.ScalesData(ScalesTypes.Female).NumOfWeights
            CommonStandardDev += (m_objHistoryRecord.ScalesData(ScalesTypes.Male).StandardDev * m_objHistoryRecord.ScalesData(ScalesTypes.Male).NumOfWeights)
            If Not CommonStandardDev = 0 Then
                CommonStandardDev /= (m_objHistoryRecord.ScalesData(ScalesTypes.Female).NumOfWeights + m_objHistoryRecord.ScalesData(ScalesTypes.Male).NumOfWeights)
            End If
        End If

        Return CommonStandardDev
    End Function

    ''' <summary>
    ''' Each side starts from uniformity × count, but a side whose count is 1 to 100 uses uniformity
    ''' / count × 100 instead; for example, 80 with 50 weighings gives 160. The two sides are summed
    ''' and divided by the total count, and the result stays 0 when that sum is 0.
    ''' </summary>
    Private Function CalcUniformityForCommonColumn() As Single
        Dim CommonUniformity As Single = 0
        Dim UniformityFor1, UniformityFor2 As Single

        UniformityFor1 = m_objHistoryRecord.ScalesData(ScalesTypes.Female).Uniformity * m_objHistoryRecord.ScalesData(ScalesTypes.Female).NumOfWeights
        UniformityFor2 = m_objHistoryRecord.ScalesData(ScalesTypes.Male).Uniformity * m_objHistoryRecord.ScalesData(ScalesTypes.Male).NumOfWeights

        If m_objHistoryRecord.ScalesData(ScalesTypes.Female).NumOfWeights > 0 And m_objHistoryRecord.ScalesData(ScalesTypes.Female).NumOfWeights <= 100 Then
            UniformityFor1 = m_objHistoryRecord.ScalesData(ScalesTypes.Female).Uniformity / m_objHistoryRecord.ScalesData(ScalesTypes.Female).NumOfWeights * 100
        End If
        If m_objHistoryRecord.ScalesData(ScalesTypes.Male).NumOfWeights > 0 And m_objHistoryRecord.ScalesData(ScalesTypes.Male).NumOfWeights <= 100 Then
            UniformityFor2 = m_objHistoryRecord.ScalesData(ScalesTypes.Male).Uniformity / m_objHistoryRecord.ScalesData(ScalesTypes.Male).NumOfWeights * 100
        End If

        If UniformityFor1 + UniformityFor2 <> 0 Then
            CommonUniformity = (UniformityFor1 + UniformityFor2) / (m_objHistoryRecord.ScalesData(ScalesTypes.Female).NumOfWeights + m_objHistoryRecord.ScalesData(ScalesTypes.Male).NumOfWeights)
        End If

        Return CommonUniformity
    End Function

    ''' <summary>
    ''' Coefficient of variation in percent: a standard deviation of 150 over a weight of 2000 gives
    ''' 7.5. A zero weight returns 0 instead of dividing.
    ''' </summary>
    Private Function CalcCV(ByVal ForScale As ScalesTypes) As Single
        If m_objHistoryRecord.ScalesData(ForScale).Weight = 0 Then
            Return 0
        Else
            Return m_objHistoryRecord.ScalesData(ForScale).StandardDev / m_objHistoryRecord.ScalesData(ForScale).Weight * 100
        End If
    End Function

    Private Function CalcDailyGain(ByVal ForScale As ScalesTypes) As Single
        Dim DailyGain As Single = 0

        ' The first record of a read, a zero weight, or no stored previous weight gives 0. A
        ' zero-weight day keeps the stored previous value, so the next day's gain uses the last
        ' nonzero weight.
        If m_intCurrentPCIndex = 0 Or m_objHistoryRecord.ScalesData(ForScale).Weight = 0 Or m_arrayIntPrevValue(ForScale) = 0 Then

            ' On the first record, the stored value is reset to the current weight even if it is
            ' 0. On later records, a zero weight leaves the stored value untouched.
            If m_intCurrentPCIndex = 0 Or m_objHistoryRecord.ScalesData(ForScale).Weight <> 0 Then
                m_arrayIntPrevValue(ForScale) = m_objHistoryRecord.ScalesData(ForScale).Weight
            End If
            Return 0
        End If

        ' The gain can be negative: a previous 1800 and a current 1850 give 50, while 1800 then
        ' 1750 gives -50.
        DailyGain = m_objHistoryRecord.ScalesData(ForScale).Weight - m_arrayIntPrevValue(ForScale)

        m_arrayIntPrevValue(ForScale) = m_objHistoryRecord.ScalesData(ForScale).Weight
        Return DailyGain
    End Function

    Protected Overrides Sub SetLanguageColumnsNames()
        ' Both lists are cleared first, so repeated calls rebuild the headers instead of appending
        ' to them.
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        ' Header suffixes are " 1" and " 2" unless the breeder flag swaps them for the localized F
        ' and M.
        Dim num1 As String = " 1"
        Dim num2 As String = " 2"
        If m_boolIsBreeder Then
            num1 = " " & Language("F")
            num2 = " " & Language("M")
        End If

        ' Builds 19 headers in total: Col0–Col6, the Female label at position 7, Col8–Col12 with
        ' the first suffix, the Male label at 13, then Col14–Col18 with the second suffix.
        For i As Integer = 0 To 6
            m_strListLanguageColumnsNames.Add(CType(Language("Ac2_Scale_Col" & i), [Object]).ToString())
        Next
        m_strListLanguageColumnsNames.Add((CType(Language("Female"), [Object])).ToString())
        For i As Integer = 8 To 12
            m_strListLanguageColumnsNames.Add((CType(Language("Ac2_Scale_Col" & i), [Object]).ToString()) & num1)
        Next

        m_strListLanguageColumnsNames.Add((CType(Language("Male"), [Object])).ToString())
        For i As Integer = 14 To 18
            m_strListLanguageColumnsNames.Add((CType(Language("Ac2_Scale_Col" & i), [Object]).ToString()) & num2)
        Next

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Set again after the base call so the size used below is 23. The controller buffer holds
        ' 299 records, 299 × 23 = 6877 bytes, and CountRecordsOnBuffer runs only once these are in
        ' place.
        struct_size = 23
        m_intRecordSize = struct_size
        m_intControllersHistoryBufferSizeInBytes = 299L * m_intRecordSize
        CountRecordsOnBuffer()
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Starts at 1 and is passed by reference to every read in GetControllerScaleData, so one
        ' counter walks the whole block.
        Dim index As Integer = 1

        For i As Integer = 0 To m_intNofRecordsInBlock - 1
            Try
                ' A fresh record each iteration, with three scale entries (upper bound Common).
                m_objHistoryRecord = New ScaleHistoryRecordData(ScalesTypes.Common)

                GetControllerScaleData(index)
                SetCalculatedData()

                ' Advanced only after SetCalculatedData, so CalcDailyGain sees the position from
                ' before this record.
                m_intCurrentPCIndex += m_intRecordSize
                m_intTotalNofRecordsToComplete -= 1
                ' RecordIndex is derived from the growth day, not the buffer position: day 35
                ' gives 35 × 23 = 805.
                m_objHistoryRecord.RecordIndex = m_objHistoryRecord.GrowthDay * m_intRecordSize
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)

                Utilities.DisposeObject(m_objHistoryRecord)

            Catch ex As Exception
                ' A failure is logged for this record only, and the loop continues with the next
                ' one.
                Utilities.DisposeObject(m_objHistoryRecord)
                Utilities.WriteErrorToFile("HistoryScale", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
            End Try
        Next

    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
        ' One fewer than the table's column count; PrepareGridForDisplay labels columns 0 through
        ' this value minus one.
        m_intTableTotalColumns = m_dtObjTableDB.Columns.Count - 1
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try

            dg_display.TheDataGrid.ReadOnly = True

            ' Needs SetLanguageColumnsNames to have run first, and its list must hold at least
            ' m_intTableTotalColumns entries.
            For col_num As Integer = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(col_num) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns.Item(col_num).HeaderText = m_strListLanguageColumnsNames(col_num)
            Next

            Return True

        Catch ex As Exception

            ' Any failure is shown to the user and reported to the caller as False.
            MessageBox.Show(ex.Message, "Scale History::DisplayDataGridVer1")
            Return False
        End Try
    End Function

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim temp_table As New DataTable
        ' The chart gets its own copy of the grid's table, so charting does not alter the
        ' displayed data.
        temp_table = dg_table.GetDataTable.Copy
        m_objChart = New Chart(temp_table, form_title, file_path, Me.TableCaption, 15, 0)

        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0
        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        ' Which columns move to the secondary Y axis depends on the scale mode: six indexes in Kgs
        ' mode, ten otherwise.
        If m_enumScaleMode = DalnoMex.ScaleMode.Kgs Then
            m_objChart.SetYAxisType(Dundas.Charting.WinControl.AxisType.Secondary, New Integer() {1, 3, 6, 8, 11, 13})
        Else
            m_objChart.SetYAxisType(Dundas.Charting.WinControl.AxisType.Secondary, New Integer() {1, 3, 6, 8, 11, 13, 16, 18, 21, 23})
        End If
        Return True
    End Function

End Class
