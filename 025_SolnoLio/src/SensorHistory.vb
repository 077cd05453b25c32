' Reads per-day sensor history records (average, minimum, maximum as Singles) from a controller
' buffer into a queue of record structures, and shows them in a read-only grid and a chart. The
' constructor sets the record size from the nested data structure and creates the DB table.
' CopyData then converts each record's three values from conv_buf and advances the inherited
' buffer indexes. Each record gets a day number derived from its running byte index.
' SetLanguageColumnsNames builds the localized headers that PrepareGridForDisplay applies by
' column position.
Imports System.Windows.Forms
Imports ZalviNo
Imports DalnoMex
Imports DalnoMex.Utilities
Public Class SensorHistory
    Inherits cPlatinumHistoryBaseClass
    Sub New(ByVal TableName As String)
        _ShowColumnsHeader = True
        m_objHistoryRecord = New SensorHistoryRecordData
        ' The record size comes from ControllerData alone, so GrowthDay and RecordIndex add
        ' nothing to it.
        struct_size = sizeof(m_objHistoryRecord.ControllerData)
        DisposeObject(m_objHistoryRecord)
        ' These DB columns follow the day column in the same order as the grid headers: minimum,
        ' average, maximum.
        m_strListDBTableColumnsNames.AddRange(New String() {"MinimumValue", "AverageValue", "MaximumValue"})
        m_strTableName = TableName
        CreateHistoryDBTable()
        select_last_row = True
        m_intRecordSize = struct_size
        ' The controller buffer holds 80 records; for example, a 12-byte record gives 960 bytes.
        m_intControllersHistoryBufferSizeInBytes = 80L * m_intRecordSize
    End Sub
    Protected Overrides Sub AddReceivedRecordToDB()
    End Sub
    Protected Overrides Sub SetLanguageColumnsNames()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        m_strListLanguageColumnsNames.Add(Language("PP_Day"))
        m_strListLanguageColumnsNames.Add(Language("PP_Min"))
        m_strListLanguageColumnsNames.Add(Language("PP_Avg"))
        m_strListLanguageColumnsNames.Add(Language("PP_Max"))
        ' Stored under the table name, so each table keeps its own header list.
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' j starts at 1 once for the whole block, not once per record, and is passed to every
        ' conversion call.
        Dim j As Integer = 1
        Dim data_value As Single = 0
        For i = 0 To m_intNofRecordsInBlock - 1
            m_objHistoryRecord = New SensorHistoryRecordData
            ' Values are read in the field order of ControllerHistorySensorData, the record's
            ' layout: average, minimum, maximum.
            ElementConverterA(conv_buf, data_value, data_direction, j) 'Utility
            m_objHistoryRecord.UpdateData(SensorStructMembers.Average, data_value)
            ElementConverterA(conv_buf, data_value, data_direction, j) 'Utility
            m_objHistoryRecord.UpdateData(SensorStructMembers.Minimum, data_value)
            ElementConverterA(conv_buf, data_value, data_direction, j) 'Utility
            m_objHistoryRecord.UpdateData(SensorStructMembers.Maximum, data_value)
            m_intCalcIndexA += m_intRecordSize
            m_intTotalNofRecordsToComplete -= 1
            ' The day is the byte index after advancing divided by the record size; for example,
            ' with 12-byte records, an index of 24 becomes 36, giving day 3.
            m_objHistoryRecord.GrowthDay = m_intCalcIndexA / m_intRecordSize
            m_intControllerBufferIndex += m_intRecordSize
            m_objHistoryRecord.RecordIndex = m_objHistoryRecord.GrowthDay
            ' Once the last outstanding record is read, its day is kept as the current PC index.
            If m_intTotalNofRecordsToComplete = 0 Then
                m_intCurrentPCIndex = (m_objHistoryRecord.GrowthDay)
            End If
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            DisposeObject(m_objHistoryRecord)
        Next
    End Sub
    ''' <summary>
    ''' Headers are matched to columns by position, and any exception, such as a header list shorter
    ''' than the column count, returns False instead of propagating.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            Dim index As Integer = 0
            For index = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(index) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(index).HeaderText = m_strListLanguageColumnsNames(index)
            Next
            dg_display.TheDataGrid.ReadOnly = True
            Return True
        Catch ex As Exception
            Return False
        End Try


    End Function
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim datatable As New DataTable
        ' The chart gets a copy of the grid's DataTable, so later grid changes do not reach it.
        datatable = dg_table.GetDataTable.Copy
        m_objChart = New Chart(datatable, form_title, file_path, TableCaption, 7, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function
#Region "Nested type: SensorHistoryRecordData"
    ''' <summary>
    ''' CopyData sets GrowthDay and RecordIndex to the same day number.
    ''' </summary>
    Protected Structure SensorHistoryRecordData
        Public GrowthDay As Short
        Public RecordIndex As Long
        Public ControllerData As ControllerHistorySensorData
        ''' <summary>
        ''' Value arrives as Object and is converted to Single on assignment; fields not chosen are
        ''' left unchanged.
        ''' </summary>
        Public Sub UpdateData(ByVal MemberToUpdate As SensorStructMembers, ByVal Value As Object)
            Select Case MemberToUpdate

                Case SensorStructMembers.Average
                    ControllerData.AverageValue = Value
                Case SensorStructMembers.Maximum
                    ControllerData.MaximumValue = Value
                Case SensorStructMembers.Minimum
                    ControllerData.MinimumValue = Value
            End Select
        End Sub
    End Structure
#End Region
#Region "Nested type: ControllerHistorySensorData"
    Protected Structure ControllerHistorySensorData
        Public AverageValue As Single
        Public MinimumValue As Single
        Public MaximumValue As Single
    End Structure
#End Region
    ''' <summary>
    ''' The value a 2.82 controller puts in a day's minimum when the sensor could not be read
    ''' (Belrirel's NewHistoryCO2 and NewHistoryHumidity show PP_na then); the same 10000 marks a
    ''' missing temperature sensor on its main screen (Belrirel.TempCalibration).
    ''' </summary>
    Public Enum SensorHistoryStructType
        SensorsParameterPointingProblem = 10000
    End Enum
    ''' <summary>
    ''' These numbers only select a field in UpdateData and do not set the order values are read in.
    ''' </summary>
    Protected Enum SensorStructMembers
        Average = 0
        Minimum = 1
        Maximum = 2
    End Enum
End Class
