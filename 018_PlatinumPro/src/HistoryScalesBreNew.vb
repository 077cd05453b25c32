Imports DalnoMex
Imports DalnoMex.Utilities
Imports DalnoMex.cDataAccessLayer
Imports DalnoMex.datagridDisplay.cDataGridDisplay
Imports DalnoMex.datagridTable.cDataGridTable
Imports DalnoMex.cHistoryTableClass
Imports System.Runtime.InteropServices

''' <summary>
''' Scale history table. Each row holds one growth day with weight, uniformity and weighing
''' count for the female, male and four numbered scales. Records are queued in CopyData and
''' added to the table one at a time.
''' </summary>
Public Class HistoryScalesBreNew
    Inherits cPlatinumProHistoryTable

#Region "Structures Definition"
    ''' <summary>
    ''' With Pack=1 a record is 4 bytes of growth day and index plus 6 scales of 8 bytes, 52
    ''' bytes in all. SizeConst is TotalScales, so the marshaled array has six entries.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)> _
    Private Structure ScaleHistoryRecordData
        Dim GrowthDay As Short
        Dim RecordIndex As UShort
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=(ScalesTypes.TotalScales))> Dim ControllerScaleData() As ControllerScaleHistoryData

        ''' <summary>
        ''' ReDim takes an upper bound, so the array gets NofScales + 1 elements.
        ''' </summary>
        Sub New(ByVal NofScales As Integer)
            'setting the array size 
            ReDim ControllerScaleData(NofScales)
        End Sub

    End Structure
    
    ''' <summary>
    ''' Four 2-byte fields, 8 bytes per scale. The field order must match the reads in
    ''' GetScaleData.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)> _
    Private Structure ControllerScaleHistoryData
        Dim Uniformity As UShort
        Dim NumOfWeights As UShort
        Dim Weight As UShort
        Dim DailyGain As Short
    End Structure

#End Region

#Region " Private Enums "

    ''' <summary>
    ''' The values double as indexes into ControllerScaleData and, through ToString, as column
    ''' name prefixes such as "Female_Weight". Renaming a member renames its columns.
    ''' </summary>
    Private Enum ScalesTypes
        Female = 0
        Male
        Scale1
        Scale2
        Scale3
        Scale4
        TotalScales 'also used to reserve the max array size
    End Enum

#End Region
   
#Region " Private Constants & Static Variables "

    Private m_enumToScale As ScalesTypes

#End Region

    ''' <summary>
    ''' suffix for the table columns names to be added to "Scale<Index>" part
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_listStrScaleTableColumnsSuffix As New List(Of String)({"_Weight", "_Uniformity", "_NumOfWeights"})
    ''' <summary>
    ''' A header key is this prefix followed by the column number, e.g.
    ''' ScaleHistoryColumnsHeader_BreNew0.
    ''' </summary>
    Dim m_listStrMultiLanguageFileColumnsKey As New List(Of String)({"ScaleHistoryColumnsHeader_BreNew"})

    ''' <summary>
    ''' keeps the number of columns for each kind of the "Scale Mode" - both scales, 1 scale, 2 scales , 3 scales , 4 scales, one male one female.
    '''  index 0 is for both scales. each index is for the next wider "Scale Mode"...
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_listIntNOFColumnsPerScaleMode As New List(Of Integer)

    Sub New()

        _ShowColumnsHeader = True

        m_objHistoryRecord = New ScaleHistoryRecordData(ScalesTypes.TotalScales)
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        m_strTableName = "Scale History"
        select_last_row = True

        ' 3 suffixes × 6 scales + 1 = 19 columns. It is filled here as well as in
        ' InitializeTable, so the count exists before the table is initialized.
        m_listIntNOFColumnsPerScaleMode.Add((m_listStrScaleTableColumnsSuffix.Count * ScalesTypes.TotalScales) + 1)
        m_intRecordSize = struct_size

        m_intTableCommandID = 309 'Scale History Command ID

       
        ' This instance only measured the record size. CopyData builds a new one for every
        ' record.
        DisposeObject(m_objHistoryRecord)

    End Sub

    Public Overrides Property TableDB As DataTable
        Get
            Return MyBase.TableDB
        End Get
        Set(value As DataTable)

            MyBase.TableDB = value

            If value IsNot Nothing AndAlso value.Rows.Count = 0 Then

            End If

        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Builds Female_Weight, Female_Uniformity, Female_NumOfWeights, then the same for Male
        ' and Scale1 to Scale4. AddReceivedRecordToDB fills rows by these exact names.
        For i As ScalesTypes = ScalesTypes.Female To ScalesTypes.TotalScales - 1
            'add table columns names according to the scales count
            For j As Integer = 0 To m_listStrScaleTableColumnsSuffix.Count - 1
                m_strListDBTableColumnsNames.Add(i.ToString & m_listStrScaleTableColumnsSuffix(j))
            Next
        Next

        ' Cleared first, so repeated initialization keeps a single entry.
        m_listIntNOFColumnsPerScaleMode.Clear()
        m_listIntNOFColumnsPerScaleMode.Add((m_listStrScaleTableColumnsSuffix.Count * ScalesTypes.TotalScales) + 1)

        'don't show the Growth day duplicated in the table
        m_strListOrganiseColumnsToIgnore.AddRange({"GROWTHDAY"})

        ' Must follow the column name loop, so that the table gets all 18 scale columns.
        CreateHistoryDBTable()

        ' Needs m_listIntNOFColumnsPerScaleMode(0), which is set above.
        SetLanguageColumns()

    End Sub
    ''' <summary>
    ''' get the data from the controller (from the given index and the convertor)
    ''' to the structure
    ''' and from the structure into the DB
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ''' 1. Get the data from the controller (from the given index and the convertor) to structure
        ''' 2. Get the data from the structure into the DB
        Dim index As Integer = 0

        ' index is set once per block, so records are read back to back.
        For i As Integer = 0 To m_intNofRecordsInBlock - 1
            Try

                ' Upper bound 5 gives six entries, Female through Scale4.
                m_objHistoryRecord = New ScaleHistoryRecordData(5)

                ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, index)
                ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, index)
               
                'get the Weight and Growth Rate Data
                For ScaleIndex As ScalesTypes = ScalesTypes.Scale1 To ScalesTypes.TotalScales - 1

                    GetScaleData(m_objHistoryRecord.ControllerScaleData(ScaleIndex), index)

                Next
                GetScaleData(m_objHistoryRecord.ControllerScaleData(ScalesTypes.Male), index)
                GetScaleData(m_objHistoryRecord.ControllerScaleData(ScalesTypes.Female), index)

            Catch ex As Exception
                ' A read failure is logged and that record is not queued.
                WriteErrorToFile("HistoryScale", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString)
                DisposeObject(m_objHistoryRecord)
                Continue For
            End Try

            Try
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                ' Each queued record is taken back out by one AddReceivedRecordToDB call.
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)

            Catch ex As Exception
                DisposeObject(m_objHistoryRecord)
                WriteErrorToFile("HistoryScale", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString)
                ' Rethrows as a plain Exception holding the full text of the original, so the
                ' block stops after logging.
                Throw New Exception(ex.ToString)
            End Try

            DisposeObject(m_objHistoryRecord)
        Next
    End Sub

    ''' <summary>
    ''' Always reads, whatever direction CopyData was given. DailyGain is read to keep the
    ''' position right, but it is never shown.
    ''' </summary>
    Private Sub GetScaleData(ByRef OutputRecordData As ControllerScaleHistoryData, ByRef index As Integer)

        Try
            ElementConverterA(conv_buf, OutputRecordData.Uniformity, DataDirection.Input_Value, index)
            ElementConverterA(conv_buf, OutputRecordData.NumOfWeights, DataDirection.Input_Value, index)
            ElementConverterA(conv_buf, OutputRecordData.Weight, DataDirection.Input_Value, index)
            ElementConverterA(conv_buf, OutputRecordData.DailyGain, DataDirection.Input_Value, index)

        Catch ex As Exception
            WriteErrorToFile("HistoryScale", "GetScaleData", m_intControllerID, m_intTableCommandID, ex.ToString)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' set the total Rows and Columns numbers according to the definitions and parameters in this specific table class or
    ''' in the global definitions class
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRowsAndColsNum()

        ' The column count comes from the header list, so SetLanguageColumns must run first.
        ' PrepareGridForDisplay loops over this count.
        m_intTableTotalColumns = m_strListLanguageColumnsNames.Count
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count

    End Sub

    ''' <summary>
    ''' fill in the datagridtable byte array with data from the DataTable
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        ' Works on a copy, so the stored table keeps RecordIndex while the grid does not show
        ' it.
        Dim copied As DataTable = m_dtObjTableDB.Copy()
        copied.Columns.Remove("RecordIndex")
        dg_table.Copy(copied.Copy)

    End Sub

    ''' <summary>
    ''' prepare the header columns ,format and other properties for displaying the datagrid
    ''' </summary>
    ''' <param name="dg_display"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Try
            Dim car As Integer = 0

            ' set the header row for displaying
            For car = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(car).HeaderText = m_strListLanguageColumnsNames(car)
                dg_display.ColumnAlignment(car) = DataGridViewContentAlignment.MiddleCenter
            Next


            dg_display.TheDataGrid.ReadOnly = True

            ' Freeze the first column
            dg_display.TheDataGrid.Columns(0).Frozen = True
            ' Keeps the first column in view while scrolling across the scale columns. The
            ' wider divider marks the frozen edge.
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Scale History::DisplayDataGridVer1")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' set the language columns depends on the language keys list
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SetLanguageColumns()

        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()

        'add the list into the table list
        For i As Integer = 0 To m_listIntNOFColumnsPerScaleMode(0) - 1

            Me.m_strListLanguageColumnsNames.Add(Language(m_listStrMultiLanguageFileColumnsKey(0) & i))

        Next
        Me.m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    ''' <summary>
    ''' Add the current received record to the table in the database 
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue()

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()

        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex

        'keep track of added records'
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

        'take the record's Weight, Uniformity and Number of Weights data and put it in the display table

        'handle the female scale
        Dim Record As New ControllerScaleHistoryData
        ' Weights are stored as formatted text, with three decimals in kg and two in lbs. For
        ' example, raw 1850 gives "1.850" kg.
        Dim WeightDataFormat As String = "{0:0.000}"

        If weight_unit = WeightUnits.lbs Then
            WeightDataFormat = "{0:0.00}"
        End If

        ' Female and Male are filled one by one, then the loop below covers Scale1 to Scale4,
        ' so all six sets of columns get a value.
        Record = m_objQueueRecord.ControllerScaleData(ScalesTypes.Female)

        m_objTableRecordToAdd.Item(ScalesTypes.Female.ToString & "_Weight") _
            = String.Format(WeightDataFormat, WeightToViewNoFormat(Record.Weight / 1000))
        m_objTableRecordToAdd.Item(ScalesTypes.Female.ToString & "_Uniformity") = Record.Uniformity
        m_objTableRecordToAdd.Item(ScalesTypes.Female.ToString & "_NumOfWeights") = Record.NumOfWeights

        'handle the male scale
        Record = m_objQueueRecord.ControllerScaleData(ScalesTypes.Male)

        m_objTableRecordToAdd.Item(ScalesTypes.Male.ToString & "_Weight") _
            = String.Format(WeightDataFormat, WeightToViewNoFormat(Record.Weight / 1000))
        m_objTableRecordToAdd.Item(ScalesTypes.Male.ToString & "_Uniformity") = Record.Uniformity
        m_objTableRecordToAdd.Item(ScalesTypes.Male.ToString & "_NumOfWeights") = Record.NumOfWeights

        'handle the rest
        For i As ScalesTypes = ScalesTypes.Scale1 To ScalesTypes.TotalScales - 1
            Record = m_objQueueRecord.ControllerScaleData(i)

            m_objTableRecordToAdd.Item(i.ToString & "_Weight") _
                = String.Format(WeightDataFormat, WeightToViewNoFormat(Record.Weight / 1000))
            m_objTableRecordToAdd.Item(i.ToString & "_Uniformity") = Record.Uniformity

            m_objTableRecordToAdd.Item(i.ToString & "_NumOfWeights") = Record.NumOfWeights
        Next

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim scale_table As New DataTable

        ' Copies the grid table, so the chart works on its own data.
        scale_table = dg_table.GetDataTable.Copy()

        m_objChart = New ZalviNo.Chart(scale_table, form_title, file_path, TableCaption, 15, 0)

        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        'choose the scales
        Dim columns_arr() As Integer = {1, 4, 7, 10, 13, 16}

        m_objChart.SetYAxisType(Dundas.Charting.WinControl.AxisType.Secondary, columns_arr)

        Return True
    End Function

End Class
