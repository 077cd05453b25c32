Imports DalnoMex

''' <summary>
''' Temperature history of controllers before 8.13 (minimum, average, maximum a day).
''' </summary>
Public Class NewHistoryTemperature
    Inherits SensorHistory
    Public Sub New()
        MyBase.New("Temperature")
        m_intTableCommandID = Tablesi.History_Temperature
    End Sub
End Class

''' <summary>
''' Temperature history from 8.13: each record carries its day and the humidity and CO2 values.
''' </summary>
Public Class NewVerHistoryTemperature_Ver8_13
    Inherits SensorHistory_Ver8_13
    Public Sub New()
        MyBase.New("Temperature")
        m_intTableCommandID = Tablesi.History_Temperature
    End Sub
End Class

''' <summary>
''' Humidity history of controllers before 8.11, in the temperature history's layout.
''' </summary>
Public Class NewHistoryHumidity
    Inherits SensorHistory
    Public Sub New()
        MyBase.New("Humidity")
        m_intTableCommandID = Tablesi.History_Humidity
    End Sub
End Class

''' <summary>
''' Humidity and CO2 history of controllers from 8.11 to 8.12.
''' </summary>
Public Class NewHistoryHumidityCO2
    Inherits SensorHumidity_Co2_History
    Public Sub New()
        MyBase.New("Humidity and CO2")
        m_intTableCommandID = Tablesi.History_HumidityCO2
    End Sub
End Class

''' <summary>
''' Humidity and CO2 history from 8.13: the same day records as NewVerHistoryTemperature_Ver8_13
''' (day, temperature, humidity and CO2 minimum/average/maximum), of which it keeps the humidity
''' and CO2 values.
''' </summary>
Public Class NewHistoryHumidityCO2_Ver8_13
    Inherits SensorHumidity_Co2_History

    Public Sub New()
        MyBase.New("Humidity and CO2")
        m_intTableCommandID = Tablesi.History_Temperature
        struct_size = 20
        m_intRecordSize = struct_size
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim byte_index As Integer = 1
        Dim day, dump, value As Short

        For i As Integer = 0 To m_intNofRecordsInBlock - 1
            Dim record As New HumidityCO2Record
            record.Values = New Short(5) {}
            Utilities.ElementConverter(conv_buf, day, data_direction, byte_index, IsBigEndian)
            For t As Integer = 0 To 2
                Utilities.ElementConverter(conv_buf, dump, data_direction, byte_index, IsBigEndian)
            Next
            For v As Integer = 0 To 5
                Utilities.ElementConverter(conv_buf, value, data_direction, byte_index, IsBigEndian)
                record.Values(v) = value
            Next
            record.GrowthDay = day
            m_intCurrentPCIndex += m_intRecordSize
            m_intTotalNofRecordsToComplete -= 1
            m_objRecordsQueue.Enqueue(record)
        Next i
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.GrowthDay
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        For v As Integer = 0 To 5
            m_objTableRecordToAdd(v + 2) = m_objQueueRecord.Values(v)
        Next
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    Private Class HumidityCO2Record
        Public GrowthDay As Short
        Public Values() As Short
    End Class

End Class

''' <summary>
''' Liters a water pulse stands for (a Single), by which the water histories multiply their pulse
''' counts. It reads the water pulse ratio table.
''' </summary>
Public Class NewWaterPulse
    Inherits SolnoLio.cAC2000Table

    Protected m_sngWaterPulse As Single

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.CalibrationWaterPulseRatio
    End Sub

    Public ReadOnly Property WaterPulse As Single
        Get
            Return m_sngWaterPulse
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Utilities.ElementConverter(conv_buf, m_sngWaterPulse, data_direction, 1, IsBigEndian)
    End Sub
End Class

''' <summary>
''' The water pulse of controllers from 8.13 (the same table).
''' </summary>
Public Class NewWaterPulse_Ver8_13
    Inherits NewWaterPulse
End Class

''' <summary>
''' Index of the Last 24 table: the controller's current index is the first Short of that table.
''' </summary>
Public Class HistoryLast24Index
    Inherits SolnoLio.HistoryTableIndex
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.History_Last24
    End Sub
End Class

''' <summary>
''' A history of one or more values a growth day. Values lists each value's column and its type
''' (Short pulses, Single kilograms or Short minutes); with DayInRecord the record starts with its
''' growth day, else the day is the record's place in the buffer. Water columns are multiplied by
''' the related NewWaterPulse. Related tables of the same kind (the further heaters) add their
''' value of the same day as further columns.
''' </summary>
Public MustInherit Class DailyValuesHistory
    Inherits HistoryBaseClass

    Protected Class DayRecord
        Public GrowthDay As Short
        Public Values As New List(Of Object)
    End Class

    Protected m_listValueTypes As New List(Of Type)
    Protected m_boolDayInRecord As Boolean
    Protected m_objWaterPulse As NewWaterPulse
    Protected m_listRelatedHistories As New List(Of DailyValuesHistory)
    Protected m_listDays As New SortedList(Of Integer, DayRecord)

    Protected Sub New(ByVal TableName As String, ByVal TableCommand As Tablesi, ByVal DayInRecord As Boolean, ByVal Columns As String(), ByVal Types As Type())
        MyBase.New()
        _ShowColumnsHeader = True
        m_strTableName = TableName
        m_intTableCommandID = TableCommand
        m_boolDayInRecord = DayInRecord
        m_strListDBTableColumnsNames.AddRange(Columns)
        m_listValueTypes.AddRange(Types)
        struct_size = If(DayInRecord, 2, 0)
        For Each t As Type In Types
            struct_size += If(t Is GetType(Single), 4, 2)
        Next
        m_intRecordSize = struct_size
        m_intControllersHistoryBufferSizeInBytes = MAX_DAY_VER11 * m_intRecordSize
        CreateHistoryDBTable()
        select_last_row = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_listRelatedHistories.Clear()
        For i As Integer = 0 To _RelatedObjects.Count - 1
            If TypeOf _RelatedObjects(i) Is NewWaterPulse Then m_objWaterPulse = _RelatedObjects(i)
            If TypeOf _RelatedObjects(i) Is DailyValuesHistory Then
                m_listRelatedHistories.Add(_RelatedObjects(i))
                m_strListDBTableColumnsNames.AddRange(CType(_RelatedObjects(i), DailyValuesHistory).m_strListDBTableColumnsNames.Skip(2))
            End If
        Next
        If m_listRelatedHistories.Count > 0 Then
            CreateHistoryDBTable()
            SetLanguageColumnsNames()
        End If
    End Sub

    ''' <summary>
    ''' The related tables of the same kind are read before the history blocks: the days this table
    ''' is about to read, from the same day on, in one read each.
    ''' </summary>
    Public Overrides Function ReadRelatedTables() As Boolean
        If Not MyBase.ReadRelatedTables() Then Return False
        For Each related As DailyValuesHistory In m_listRelatedHistories
            Dim first_record As Long = m_intCurrentPCIndex \ m_intRecordSize
            related.m_listDays.Clear()
            related.m_intNofRecordsInBlock = m_intTotalNofRecordsToComplete
            related.m_intCurrentPCIndex = first_record * related.m_intRecordSize
            If Not related.ReadData(CByte(m_intControllerID), CUShort(related.m_intNofRecordsInBlock * related.m_intRecordSize),
                                    CUShort(related.m_intCurrentPCIndex Mod related.m_intControllersHistoryBufferSizeInBytes)) Then Return False
            related.CopyData(DataDirection.FromBufferToTable)
        Next
        Return True
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim byte_index As Integer = 1

        For i As Integer = 0 To m_intNofRecordsInBlock - 1
            Dim record As New DayRecord
            If m_boolDayInRecord Then Utilities.ElementConverter(conv_buf, record.GrowthDay, data_direction, byte_index, IsBigEndian)
            For Each t As Type In m_listValueTypes
                Dim value As Object = If(t Is GetType(Single), CObj(0.0F), CObj(0S))
                Utilities.ElementConverter(conv_buf, value, data_direction, byte_index, IsBigEndian)
                record.Values.Add(value)
            Next
            m_intCurrentPCIndex += m_intRecordSize
            m_intTotalNofRecordsToComplete -= 1
            If Not m_boolDayInRecord Then record.GrowthDay = m_intCurrentPCIndex / m_intRecordSize
            m_listDays(record.GrowthDay) = record
            m_objRecordsQueue.Enqueue(record)
        Next i
    End Sub

    Protected Overridable Function ValueToView(ByVal column As String, ByVal value As Object) As Object
        If column.StartsWith("Water") Then
            Return String.Format("{0:0}", value * If(m_objWaterPulse Is Nothing, 1, m_objWaterPulse.WaterPulse))
        ElseIf TypeOf value Is Single Then
            Return String.Format("{0:0.0}", value)
        End If
        Return value
    End Function

    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.GrowthDay
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        Dim column As Integer = 2
        For Each value As Object In m_objQueueRecord.Values
            m_objTableRecordToAdd(column) = ValueToView(m_dtObjTableDB.Columns(column).ColumnName, value)
            column += 1
        Next
        For Each related As DailyValuesHistory In m_listRelatedHistories
            If related.m_listDays.ContainsKey(m_objQueueRecord.GrowthDay) Then
                For Each value As Object In related.m_listDays(m_objQueueRecord.GrowthDay).Values
                    m_objTableRecordToAdd(column) = ValueToView(m_dtObjTableDB.Columns(column).ColumnName, value)
                    column += 1
                Next
            Else
                column += related.m_listValueTypes.Count
            End If
        Next
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    Protected Overrides Sub SetLanguageColumnsNames()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        m_strListLanguageColumnsNames.Add(Language("Day"))
        For Each column As String In m_strListDBTableColumnsNames.Skip(2)
            m_strListLanguageColumnsNames.Add(Language(column))
        Next
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            For l As Integer = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(l) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(l).HeaderText = m_strListLanguageColumnsNames(l)
            Next l
            dg_display.TheDataGrid.ReadOnly = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim LTable As DataTable = dg_table.GetDataTable.Copy
        m_objChart = New ZalviNo.Chart(LTable, form_title, file_path, TableCaption, 0, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function

End Class

''' <summary>
''' Water history before 8.13: the day's water meter pulses (Short), shown in liters.
''' </summary>
Public Class NewHistoryWater
    Inherits DailyValuesHistory
    Public Sub New()
        MyBase.New("Water", Tablesi.History_Water, False, {"Water"}, {GetType(Short)})
    End Sub
End Class

''' <summary>
''' Water and feed history from 8.13: the day, its water pulses and its feed (Single).
''' </summary>
Public Class NewHistoryWaterFeed
    Inherits DailyValuesHistory
    Public Sub New()
        MyBase.New("Water", Tablesi.History_Water, True, {"Water", "Feed"}, {GetType(Short), GetType(Single)})
    End Sub
End Class

''' <summary>
''' Feed history before 8.13: the day's feed (Single).
''' </summary>
Public Class NewHistoryFeed
    Inherits DailyValuesHistory
    Public Sub New()
        MyBase.New("Feed", Tablesi.History_Feed, False, {"Feed"}, {GetType(Single)})
    End Sub
End Class

''' <summary>
''' Feed history from 8.13: the day and its feed.
''' </summary>
Public Class NewHistoryFeed_Ver8_13
    Inherits DailyValuesHistory
    Public Sub New()
        MyBase.New("Feed", Tablesi.History_Feed, True, {"Feed"}, {GetType(Single)})
    End Sub
End Class

''' <summary>
''' Heater history before 8.13: heater 1's running minutes a day; heaters 2 to 6 (HistoryHeater2
''' to 6, each its own table) come as related tables and add their columns.
''' </summary>
Public Class NewHistoryHeaters
    Inherits DailyValuesHistory
    Public Sub New()
        Me.New(1, Tablesi.History_Heater1)
    End Sub
    Protected Sub New(ByVal Heater As Integer, ByVal TableCommand As Tablesi)
        MyBase.New("Heaters", TableCommand, False, {"Heater" & Heater}, {GetType(Short)})
    End Sub
End Class

Public Class HistoryHeater2
    Inherits NewHistoryHeaters
    Public Sub New()
        MyBase.New(2, Tablesi.History_Heater2)
    End Sub
End Class

Public Class HistoryHeater3
    Inherits NewHistoryHeaters
    Public Sub New()
        MyBase.New(3, Tablesi.History_Heater3)
    End Sub
End Class

Public Class HistoryHeater4
    Inherits NewHistoryHeaters
    Public Sub New()
        MyBase.New(4, Tablesi.History_Heater4)
    End Sub
End Class

Public Class HistoryHeater5
    Inherits NewHistoryHeaters
    Public Sub New()
        MyBase.New(5, Tablesi.History_Heater5)
    End Sub
End Class

Public Class HistoryHeater6
    Inherits NewHistoryHeaters
    Public Sub New()
        MyBase.New(6, Tablesi.History_Heater6)
    End Sub
End Class

''' <summary>
''' Heater history from 8.13: the day and the six heaters' running minutes in one record.
''' </summary>
Public Class NewHistoryHeaters_Ver8_13
    Inherits DailyValuesHistory
    Public Sub New()
        MyBase.New("Heaters", Tablesi.History_Heater1, True, {"Heater1", "Heater2", "Heater3", "Heater4", "Heater5", "Heater6"},
                   Enumerable.Repeat(GetType(Short), TOTAL_HEATERS).ToArray())
    End Sub
End Class

''' <summary>
''' Scale history of controllers before 8.13, on its own command in the 8.13 record layout.
''' </summary>
Public Class NewScaleHistory
    Inherits NewScaleHistory_Ver8_13
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.History_Scale
    End Sub
End Class
