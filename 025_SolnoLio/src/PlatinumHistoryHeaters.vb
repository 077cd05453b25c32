' Keeps heater history in a database table with one Low column per heater and, in dual mode, one
' High column per heater, across eight heaters. CopyData decodes each received block from the
' conversion buffer into HeatersHistoryRecordData values, and AddReceivedRecordToDB turns each
' dequeued record into a table row. SetLanguageColumnsNames and PrepareGridForDisplay then give
' the grid its headers. The dual-heater flag set at construction must agree across column
' creation, decoding, row filling and header building, because each of them branches on it.
Imports System.Windows.Forms
Imports DalnoMex
Imports ZalviNo
Public Class PlatinumHistoryHeaters
    Inherits cPlatinumHistoryBaseClass
    ''' <summary>
    ''' Arrays are sized with TOTAL_HEATERS - 1 because ReDim takes an upper bound, so passing 7
    ''' yields 8 slots per array.
    ''' </summary>
    Protected TOTAL_HEATERS As Byte = 8
    ''' <summary>
    ''' When False, High columns are not created, decoded, filled or given paired headers. The
    ''' parameterless constructor leaves this True, which matches its always-added High columns.
    ''' </summary>
    Protected m_boolDuelHeater As Boolean = True
    Public Sub New()
        MyBase.New()
        ' This record exists only so sizeof can measure ControllerData, and it is disposed right
        ' after. CopyData builds fresh records for each block.
        MyBase.m_objHistoryRecord = New HeatersHistoryRecordData(TOTAL_HEATERS - 1)
        MyBase.struct_size = sizeof(MyBase.m_objHistoryRecord.ControllerData)
        DisposeObject(MyBase.m_objHistoryRecord)
        MyBase.m_strTableName = "Heaters"
        For i = 1 To TOTAL_HEATERS
            MyBase.m_strListDBTableColumnsNames.Add("Low_" + i.ToString)
            MyBase.m_strListDBTableColumnsNames.Add("High_" + i.ToString)
        Next
        MyBase.CreateHistoryDBTable()
        MyBase.m_intRecordSize = MyBase.struct_size
        ' The history buffer holds 80 records: with a 32-byte record, for example, it is 2560
        ' bytes.
        MyBase.m_intControllersHistoryBufferSizeInBytes = MyBase.m_intRecordSize * 80
        MyBase.select_last_row = True
    End Sub
    Public Sub New(TableName As String, Optional DuelHeater As Boolean = True)
        MyBase.New()
        m_boolDuelHeater = DuelHeater

        MyBase.m_objHistoryRecord = New HeatersHistoryRecordData(TOTAL_HEATERS - 1)
        MyBase.struct_size = sizeof(MyBase.m_objHistoryRecord.ControllerData)
        DisposeObject(MyBase.m_objHistoryRecord)
        MyBase.m_strTableName = TableName
        For i = 1 To TOTAL_HEATERS
            MyBase.m_strListDBTableColumnsNames.Add("Low_" + i.ToString)
            If DuelHeater Then
                MyBase.m_strListDBTableColumnsNames.Add("High_" + i.ToString)
            End If
        Next
        MyBase.CreateHistoryDBTable()
        MyBase.m_intRecordSize = MyBase.struct_size
        MyBase.m_intControllersHistoryBufferSizeInBytes = MyBase.m_intRecordSize * 80
        MyBase.select_last_row = True
    End Sub
    Protected Overrides Sub AddReceivedRecordToDB()
        ' Each call consumes exactly one queued record, so the caller must call once per pending
        ' record.
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        m_objTableRecordToAdd = MyBase.m_dtObjTableDB.NewRow()
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        ' Records the row's index so the base class can tell which indexes this pass added.
        Me.m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        For x = 0 To TOTAL_HEATERS - 1
            ' Heater values are stored as time values produced by FromNumToTime, not as the raw
            ' Short numbers.
            m_objTableRecordToAdd("Low_" + (x + 1).ToString) = FromNumToTime(m_objQueueRecord.ControllerData.Low(x))
            If m_boolDuelHeater Then
                m_objTableRecordToAdd("High_" + (x + 1).ToString) = FromNumToTime(m_objQueueRecord.ControllerData.High(x))
            End If
        Next
        MyBase.m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub
    Protected Overrides Sub SetLanguageColumnsNames()
        ' Clearing both lists lets repeated calls rebuild the headers, and it keeps the keyed Add
        ' below from meeting an existing table-name key.
        MyBase.m_strListLanguageColumnsNames.Clear()
        MyBase.m_strKeyListLanguageColumnsNames.Clear()
        Dim index As Integer = 1
        With MyBase.m_strListLanguageColumnsNames
            .Add(CStr(Me.Language("PP_Day")))
            Dim x As Integer
            ' With 16 entries to cover in dual mode, odd x values 1, 3, ..., 15 each add one
            ' Low/High pair numbered 1 to 8, so each pass adds two headers and the total still
            ' matches the column count.
            For x = 1 To (MyBase.m_strListDBTableColumnsNames.Count - 2)
                If (m_boolDuelHeater) Then
                    If x Mod 2 <> 0 Then
                        .Add(CStr(Me.Language("RadHeatersColumnHeaderLow") & index))
                        .Add(CStr(Me.Language("RadHeatersColumnHeaderHigh") & index))
                        index += 1
                    End If
                Else
                    ' In single mode the header is just the loop number, not a translated label.
                    .Add(x.ToString)
                End If
            Next
        End With
        MyBase.m_strKeyListLanguageColumnsNames.Add(MyBase.m_strTableName, MyBase.m_strListLanguageColumnsNames)
    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        'type conversion local variables declaration
        Dim offset As Integer = 1
        Dim heater_value As Short

        ' Each record in the block gets a new HeatersHistoryRecordData, so values never carry over
        ' from the previous record.
        For y = 0 To (MyBase.m_intNofRecordsInBlock - 1)
            MyBase.m_objHistoryRecord = New HeatersHistoryRecordData(TOTAL_HEATERS - 1)
            For i = 0 To TOTAL_HEATERS - 1
                ' The same offset variable goes to every conversion call, so the buffer layout
                ' must be Low then High for each heater in turn, or only Low values in single
                ' mode.
                ElementConverterA(conv_buf, heater_value, data_direction, offset)
                MyBase.m_objHistoryRecord.UpdateData(HeatersStructMember.Low, heater_value, i)
                If m_boolDuelHeater Then
                    ElementConverterA(conv_buf, heater_value, data_direction, offset)
                    MyBase.m_objHistoryRecord.UpdateData(HeatersStructMember.High, heater_value, i)
                End If
            Next
            ' The base class moves to the next record's position and growth day before the next
            ' record is built.
            MyBase.AdvancedOffsetsAndGrowthDay()
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            Dim index As Integer
            For index = 0 To (MyBase.m_intTableTotalColumns - 1)
                ' A header list shorter than m_intTableTotalColumns throws here; the Catch reports
                ' it and returns False instead of failing the caller.
                dg_display.TheDataGrid.Columns(index).HeaderText = MyBase.m_strListLanguageColumnsNames(index)
                dg_display.ColumnAlignment(index) = DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.TheDataGrid.ReadOnly = True
            ' Freezing the first, day, column keeps it visible while the heater columns scroll
            ' horizontally.
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3
            Return True
        Catch de As Exception
            MessageBox.Show(de.Message, "HistoryHeaters::PrepareGridForDisplay")
            Return False
        End Try
    End Function
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim dt As DataTable = New DataTable()
        ' The chart gets its own DataTable copy, so later grid edits do not change the charted
        ' data.
        dt = dg_table.GetDataTable.Copy
        m_objChart = New Chart(dt, form_title, file_path, Me.TableCaption, 11)
        m_objChart.Language = DirectCast(Me.LangCollection, MyCol)
        ' Updates are turned off before InitializeChart and ShowChart; this method returns True
        ' whatever the chart does.
        m_objChart.AllowUpdateChart = False
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function
#Region "Heaters History Related Private Classes"
    Protected Structure HeatersControllerData
        Public Low() As Short
        Public High() As Short
        Public Sub New(ByVal NofHeaters As Integer)
            ' NofHeaters is an upper bound, so both arrays get NofHeaters + 1 elements.
            ReDim Low(NofHeaters), High(NofHeaters)
        End Sub
    End Structure
    Protected Structure HeatersHistoryRecordData
        Public GrowthDay As Short
        Public RecordIndex As Long
        Public ControllerData As HeatersControllerData
        Public Sub New(ByVal NofHeaters As Integer)
            ControllerData = New HeatersControllerData(NofHeaters)
        End Sub
        Public Sub UpdateData(ByVal MemberToUpdate As HeatersStructMember, ByVal Value As Object, ByVal index As Integer)
            Select Case MemberToUpdate
                Case HeatersStructMember.Low
                    ' CShort throws if Value cannot convert or is out of Short range, and an index
                    ' beyond the array's upper bound throws as well.
                    ControllerData.Low(index) = CShort(Value)
                Case HeatersStructMember.High
                    ControllerData.High(index) = CShort(Value)
            End Select
        End Sub
    End Structure
    Protected Enum HeatersStructMember
        Low
        High
    End Enum
#End Region
End Class
