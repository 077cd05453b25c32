' Defines controller table classes that turn binary blocks in conv_buf into typed fields and then
' into grid rows, a history table or chart, with captions looked up through Language.
' HistoryPowerConsumption reads several records per block in CopyData and queues them.
' AddReceivedRecordToDB then takes one queued record at a time into m_dtObjTableDB, while
' PrepareGridForDisplay, SetLanguageColumns and LoadChart handle presentation. HK_Scales decodes a
' single snapshot into a three-row, five-column grid plus a one-cell lower grid that shows the
' feed-active state. The remaining classes extend the same-named Controller_403_Tables classes and
' change only what their InitializeTable sets after the base call.
Imports System.Linq.Expressions
Imports SolnoLio.cHistoryTable
Imports ZalviNo
Imports DalnoMex.Utilities
Imports DalnoMex.MyConstants
Imports DalnoMex
Imports Ralsator.modConsts

Public Class HistoryPowerConsumption

    Inherits cHistoryTable

    ''' <summary>
    ''' Field order here is the read order in CopyData, and struct_size is measured from this
    ''' structure, so adding or moving a field changes both the byte layout and the record size.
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

    ''' <summary>
    ''' The record size is measured on a temporary instance that is disposed right after. The
    ''' value-column names are in place before CreateHistoryDBTable runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = True
        m_objHistoryRecord = New PowerConsumptionRecordData
        struct_size = [sizeof](m_objHistoryRecord)
        DisposeObject(m_objHistoryRecord)

        m_strTableName = "Power Consumption"
        m_strListDBTableColumnsNames.AddRange(New String() {"Heaters", "Fans", "Lights", "Others", "ToalPerDay", "ChangeRate"})
        CreateHistoryDBTable()

        select_last_row = True
        m_intRecordSize = struct_size

        m_intTableCommandID = 116
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' This is appended after the base call, so it extends whatever caption the base
        ' initialization set.
        TableCaption += " " & Language("PP_KWH")
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' i is the running offset into conv_buf and is not reset inside the loop, so the records
        ' of one block are read back to back.
        Dim i As Integer = 0

        For Index As Integer = 0 To m_intNofRecordsInBlock - 1
            ' A new structure each pass starts every field at zero before it is read.
            m_objHistoryRecord = New PowerConsumptionRecordData()
            ' The order of these calls is the byte layout of one record; swapping two of them
            ' shifts every field after them.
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
                ' With the format {0:0}, values show without decimals, for example 12.57 shows as
                ' 13, even though two decimals are stored.
                dg_display.ColumnFormat(Column) = "{0:0}"
            Next

            dg_display.TheDataGrid.ReadOnly = True
            ' Freezing column 0 keeps the growth-day column visible during horizontal scrolling.
            dg_display.TheDataGrid.Columns.Item(0).Frozen = True

            Return True
        Catch ex As Exception
            ' Any failure, such as fewer caption entries than m_intTableTotalColumns, is reported
            ' as False instead of being raised.
            Return False
        End Try
    End Function

    Protected Overrides Sub AddReceivedRecordToDB()
        'This method is called inside locks of m_objRecordsQueue and m_dtObjTableDB
        Try
            ' Dequeue on an empty queue throws, and the catch below then logs it.
            m_objQueueRecord = m_objRecordsQueue.Dequeue

            m_objTableRecordToAdd = m_dtObjTableDB.NewRow()

            m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
            m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
            ' The index is also kept as a number in m_intListAddedIndexes, read back from the row
            ' through Val.
            m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

            ' Each consumption value is stored rounded to two decimals.
            m_objTableRecordToAdd.Item("Heaters") = RoundNumber(m_objQueueRecord.Heaters, 2)
            m_objTableRecordToAdd.Item("Fans") = RoundNumber(m_objQueueRecord.Fans, 2)
            m_objTableRecordToAdd.Item("Lights") = RoundNumber(m_objQueueRecord.Lights, 2)
            m_objTableRecordToAdd.Item("Others") = RoundNumber(m_objQueueRecord.Others, 2)
            m_objTableRecordToAdd.Item("ToalPerDay") = RoundNumber(m_objQueueRecord.ToalPerDay, 2)
            ' A ChangeRate of -1 is stored as the localized not-available text. IIf evaluates both
            ' branches, so Language is called either way.
            m_objTableRecordToAdd.Item("ChangeRate") = IIf(m_objQueueRecord.ChangeRate = -1, Language("PP_na"), m_objQueueRecord.ChangeRate)

            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

            DisposeObject(m_objQueueRecord)
            DisposeObject(m_objTableRecordToAdd)

        Catch ex As Exception
            ' Both objects are disposed on the failure path as well, and the error is then written
            ' with this controller and command ID.
            DisposeObject(m_objQueueRecord)
            DisposeObject(m_objTableRecordToAdd)

            WriteErrorToFile("HistoryFeed", "AddReceivedRecordToDB", CByte(m_intControllerID), m_intTableCommandID, ex.ToString(), 0, False, "", False)
        End Try
    End Sub

    Protected Overrides Sub SetLanguageColumns()

        Dim i As Integer

        ' Both collections are cleared so that a repeated call rebuilds the captions rather than
        ' adding to them.
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        m_strListLanguageColumnsNames.Add(Language("PP_Day")) '(Growth Day)

        ' For a list of n names the keys PowerConsumptionColumnsHeader1 to n-2 are used, so with
        ' six names four captions follow the day caption.
        For i = 1 To m_strListDBTableColumnsNames.Count - 2 'First and last values are hidden
            m_strListLanguageColumnsNames.Add(Language("PowerConsumptionColumnsHeader" & i))
        Next

        ' Clearing above means this table name is the only key present when it is added.
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim l_dtDataTable As New DataTable

        ' Copy gives the chart its own table with schema and data, so the chart works on a
        ' snapshot and not on the grid's table. The empty DataTable created above is replaced
        ' here.
        l_dtDataTable = dg_table.GetDataTable.Copy

        m_objChart = New ZalviNo.Chart(l_dtDataTable, form_title, file_path, TableCaption, 27, 0)

        m_objChart.Language = LangCollection
        m_objChart.Y_ValueType = Dundas.Charting.WinControl.ChartValueTypes.Double
        ' Updates are turned off before InitializeChart and ShowChart run, in that order, and the
        ' function returns True whatever the chart does.
        m_objChart.AllowUpdateChart = False
        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True
    End Function

 
End Class

Public Class HK_TempAndHumidity

    Inherits Controller_403_Tables.HK_TempAndHumidity

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' This is set after the base initialization, so nothing in the base call can reset it.
        m_boolShowWindChill = True
    End Sub
End Class

Public Class HK_Scales
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' ReDim X(n) gives n+1 elements, so with two scales BirdRef has 2 entries and the other arrays
    ''' have 3; the third entry feeds the average row, which has no reference weight.
    ''' </summary>
    Private Structure HK_Scales_Struct

        Public AllowFeed As Byte
        Public BirdRef() As UInt16
        Public BirdAvg() As UInt16
        Public LastWeight() As UInt16
        Public WeighCount() As UInt16

        Public Sub New(ByVal Scales As Integer)
            ReDim BirdRef(Scales - 1)
            ReDim BirdAvg(Scales)
            ReDim LastWeight(Scales)
            ReDim WeighCount(Scales)
        End Sub
    End Structure

    Dim m_structHK As HK_Scales_Struct
    ''' <summary>
    ''' The loops use TOTAL_SCALES while the constructor passes a literal 2 to the structure, so the
    ''' two must stay equal or the loops run past the arrays.
    ''' </summary>
    Const TOTAL_SCALES As Byte = 2

    Private m_objDownGridProperties As GridProperties

    Public Sub New()
        MyBase.New()

        m_intTableCommandID = 95
        m_structHK = New HK_Scales_Struct(2)
        struct_size = [sizeof](m_structHK)
        m_intRecordSize = struct_size
        m_boolShowDownGrid = True
        _ShowColumnsHeader = True
        ' One column and one row hold the single status text shown in the lower grid.
        m_objDtForDownGrid = New DataTable
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Rows.Add()
    End Sub

    Public Overrides ReadOnly Property DownGridProperties() As GridProperties
        Get
            ' A new GridProperties is built on each read and kept in the field, and UpdateDownGrid
            ' later works on that kept object.
            m_objDownGridProperties = New GridProperties
            m_objDownGridProperties.TotalColumns = m_objDtForDownGrid.Columns.Count
            m_objDownGridProperties.TotalRows = m_objDtForDownGrid.Rows.Count
            m_objDownGridProperties.ColumnsAlignment = New List(Of DataGridViewContentAlignment)
            m_objDownGridProperties.ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)
            m_objDownGridProperties.Data = m_objDtForDownGrid
            Return m_objDownGridProperties
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i, j As Integer
        Dim Spare As Byte

        'Always high endian i=1
        i = 1

        ' With i starting at 1, the block is the AllowFeed byte, one spare byte, two BirdRef
        ' values, then three each of BirdAvg, LastWeight and WeighCount.
        ElementConverterA(conv_buf, m_structHK.AllowFeed, data_direction, i)

        ' The spare byte is read and discarded so that the arrays start at the right offset.
        ElementConverterA(conv_buf, Spare, data_direction, i)

        For j = 0 To TOTAL_SCALES - 1
            ElementConverterA(conv_buf, m_structHK.BirdRef(j), data_direction, i)
        Next j

        ' The inclusive upper bound reads three entries, matching arrays sized TOTAL_SCALES+1.
        For j = 0 To TOTAL_SCALES
            ElementConverterA(conv_buf, m_structHK.BirdAvg(j), data_direction, i)
        Next j
        For j = 0 To TOTAL_SCALES
            ElementConverterA(conv_buf, m_structHK.LastWeight(j), data_direction, i)
        Next j
        For j = 0 To TOTAL_SCALES
            ElementConverterA(conv_buf, m_structHK.WeighCount(j), data_direction, i)
        Next j

    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(4) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        dg_display.TheDataGrid.Columns.Item(0).HeaderText = String.Empty
        ' Column 0 gets a header only in FeedScales mode and stays blank otherwise.
        If m_enumScaleMode = ScaleMode.FeedScales Then
            dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language("PP_Scales")
        End If

        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language("HK_ScalesAndFeedAvg")
        dg_display.TheDataGrid.Columns.Item(2).HeaderText = Language("HK_ScalesAndFeedRef")
        dg_display.TheDataGrid.Columns.Item(3).HeaderText = Language("HK_ScalesAndFeedLast")
        dg_display.TheDataGrid.Columns.Item(4).HeaderText = Language("HK_ScalesAndFeedNo")

        ' With False, only Data is refreshed and the lower-grid callback is not invoked.
        UpdateDownGrid(False)

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        ' Rows 0 and 1 are the two scales and row 2 is the average row.
        m_intTableTotalRows = 3
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer

        'Row 1-3 
        dg_table.Cell(0, 0) = "1"
        dg_table.Cell(1, 0) = "2"

        ' In BirdScales mode the rows are labelled female and male instead of the scale numbers 1
        ' and 2.
        If m_enumScaleMode = ScaleMode.BirdScales Then
            dg_table.Cell(0, 0) = Language("PP_BIRD_INVENTORY_female")
            dg_table.Cell(1, 0) = Language("PP_BIRD_INVENTORY_male")
        End If

        dg_table.Cell(2, 0) = Language("HK_ScalesAndFeedAvg")

        For i = 0 To TOTAL_SCALES
            ' Raw values are divided by 1000 before formatting. "/" is floating division, so 2350
            ' becomes 2.35 and is passed to WeightToView.
            dg_table.Cell(i, 1) = WeightToView(m_structHK.BirdAvg(i) / 1000, False)
            ' The reference weight exists only for the two scales, so column 2 of the average row
            ' is left unchanged.
            If i < TOTAL_SCALES Then
                dg_table.Cell(i, 2) = WeightToView(m_structHK.BirdRef(i) / 1000, False)
            End If
            dg_table.Cell(i, 3) = WeightToView(m_structHK.LastWeight(i) / 1000, False)
            dg_table.Cell(i, 4) = m_structHK.WeighCount(i)
        Next

        ' The AllowFeed value is appended to the key, so a value of 1 looks up PP_Yes_No1.
        m_objDtForDownGrid.Rows(0).Item(0) = Language("PP_Active") & " : " & Language("PP_Yes_No" & m_structHK.AllowFeed.ToString)
        UpdateDownGrid(True)
    End Sub

    Private Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)
        ' Nothing happens until DownGridProperties has been read and has set Data. With True, the
        ' properties are then passed to the lower-grid callback.
        If Not IsNothing(m_objDownGridProperties.Data) Then
            m_objDownGridProperties.Data = m_objDtForDownGrid
            If UpdateGrid Then
                m_objUpdateLowerGridMethod.Invoke(m_objDownGridProperties)
            End If
        End If
    End Sub

End Class

Public Class HK_Light
    Inherits Controller_403_Tables.HK_Light

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' This replaces the base list with one caption per relay from LIGHT1 to LIGHT4
        ' inclusive.
        m_strListLightMultiLang.Clear()
        For short_i As Short = Relays.LIGHT1 To Relays.LIGHT4
            m_strListLightMultiLang.Add(GetRelayLanguageString(short_i))
        Next
    End Sub
End Class

Public Class HK_Light_XA
    Inherits Controller_403_Tables.HK_Light_XA

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' This replaces the base list with one caption per relay from LIGHT1 to LIGHT4
        ' inclusive.
        m_strListLightMultiLang.Clear()
        For short_i As Short = Relays.LIGHT1 To Relays.LIGHT4
            m_strListLightMultiLang.Add(GetRelayLanguageString(short_i))
        Next
    End Sub
End Class

Public Class HK_AnalogOutoput
    Inherits Controller_403_Tables.HK_AnalogOutoput


    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The range is inclusive at both ends. Each key is built from the enum member name, so
        ' AO_VALVE looks up PP_AnalogOutputAO_VALVE.
        For analog_output As Analog_Outputs = Analog_Outputs.AO_VALVE To Analog_Outputs.AO_CO2
            m_listStrAnalogOutput.Add(analog_output, Language("PP_AnalogOutput" & analog_output.ToString))
        Next
    End Sub
End Class
