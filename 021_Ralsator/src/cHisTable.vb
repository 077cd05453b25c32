' Reads controller history tables in record-sized blocks and turns the mortality history into grid
' rows and a chart. cHisTable holds the shared state: the record offset and byte count that
' ReadData uses to fill conv_buf, and the collect helpers that keep that window within 80 records.
' HistoryMortality then decodes conv_buf into one structure per record in _historyData.
' SetRowsAndColsNum and ConvertDataFromStructureToDataTable read that list, so CopyData has to run
' before them. PrepareGridForDisplay sets headers and formats for the 16 columns, and LoadChart
' charts a reduced copy of the filled table.
Imports DalnoMex

Public MustInherit Class cHisTable
    Inherits cPlatinumHistory
    Protected first_day As Short
    Protected Language_Alarm As DalnoMex.MyCol
    Protected collect_last_index As String
    Protected growth_day_for_collect As Integer
    Protected _collectTable(,) As String

    ''' <summary>
    ''' One boxed structure per record, in device order, filled by CopyDataVer1 and read back by the
    ''' indexer and UpdateDataGridVer1.
    ''' </summary>
    Protected _historyData As New List(Of Object)
    ''' <summary>
    ''' Day number of the first row; row i is labelled _firstDayToDisplay + i.
    ''' </summary>
    Protected _firstDayToDisplay As Integer
    Protected _useFastHistoryForCollect As Boolean = False  'Compare or copy data from the historyData list to the collectStruct list 
    Protected _readFromController As Integer = 0
    Protected _BackupDatatable As DataTable = New DataTable
    Protected Const m_constIntErrorLoadDataToFastDataTable As Integer = 14
    Protected Const m_constIntLoadCollectDataToDatabase As Integer = 15

    Public Overridable ReadOnly Property StructSize As Integer
        Get
            Return struct_size
        End Get
    End Property

    ''' <summary>
    ''' The value is stored as text through ToString, so setting Nothing raises a
    ''' NullReferenceException.
    ''' </summary>
    Public Overridable Property Collect_DB_LastIndex() As Object
        Get
            Return collect_last_index
        End Get
        Set(ByVal value As Object)
            collect_last_index = value.ToString
        End Set
    End Property

    Public Overridable Property BytesToRead() As Integer
        Get
            Return _BytesToRead
        End Get
        Set(ByVal value As Integer)
            _BytesToRead = value
        End Set
    End Property

    Public Overridable Property read_offset() As Integer
        Get
            Return _Offset
        End Get
        Set(ByVal value As Integer)
            _Offset = value
        End Set
    End Property

    ''' <summary>
    ''' True only when at least one whole record is requested; with struct_size 36 and _BytesToRead
    ''' 35 it is False.
    ''' </summary>
    Public ReadOnly Property UpdateEfficiencyDB() As Boolean
        Get
            Return If(_BytesToRead >= struct_size, True, False)
        End Get
    End Property


    Public Overridable Property UseFastHistoryForCollect() As Boolean
        Get
            Return _useFastHistoryForCollect
        End Get
        Set(ByVal value As Boolean)
            _useFastHistoryForCollect = value
        End Set
    End Property
#Region "Initialize table"

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub
#End Region

#Region "Reading Data"

    Public Overrides Function ReadData(Primary As Byte, offset As UShort) As Boolean

        ' Zero means no window was set, so the whole table is read.
        If _BytesToRead = 0 Then _BytesToRead = m_intTotalTableDataSize

        ' VB ReDim takes an upper bound, so the buffer has _BytesToRead + 1 bytes.
        ReDim conv_buf(_BytesToRead)

        ' The record offset is turned into bytes and the caller's offset is added; _Offset 3 with
        ' struct_size 36 and offset 0 starts at byte 108.
        Return Me.ReadData(conv_buf, Primary, m_intTableCommandID, _BytesToRead, CInt(_Offset * struct_size + offset), Table_Version) 'Reading the new updated values

    End Function

#End Region

#Region "Collect codes"
    ''' <summary>
    ''' Picks the first record to collect and stores it in _Offset for Collect_BytesToRead(). Above
    ''' day 80 only the last 80 days exist: day 100 gives offset 20, and a result past 80 falls back
    ''' to 0. Otherwise collection resumes at last_index. The offset is then stepped back so at
    ''' least one record is read. Day 50 with last index 50 gives 49. Day 50 with last index 49
    ''' gives 48, clamped at 0.
    ''' </summary>
    Public Overridable Function Collect_CalculateOffset(last_index As Integer) As Integer

        Try
            If growth_day_for_collect > 80 Then
                _Offset = growth_day_for_collect - 80
                If _Offset > 80 Then _Offset = 0
            Else
                _Offset = last_index
            End If
            ' The Integer is stored through implicit conversion to text.
            collect_last_index = last_index

            If _Offset = growth_day_for_collect Then _Offset -= 1
            If growth_day_for_collect - last_index = 1 Then
                _Offset -= 1
                If _Offset < 0 Then _Offset = 0
            End If

            Return _Offset

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Depends on _Offset from Collect_CalculateOffset, so call that first. Day 50 at offset 48
    ''' with 36-byte records gives 72; day 100 at offset 20 gives 60 records, 2160 bytes. A zero
    ''' result becomes one record.
    ''' </summary>
    Public Overridable Function Collect_BytesToRead() As Integer

        Try
            If growth_day_for_collect > 80 Then
                _BytesToRead = (80 - _Offset) * struct_size
            Else
                _BytesToRead = (growth_day_for_collect - _Offset) * struct_size
            End If
            If _BytesToRead = 0 Then _BytesToRead = struct_size

            Return _BytesToRead

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same rule as the parameterless overload, but for a given offset, and it leaves _BytesToRead
    ''' untouched.
    ''' </summary>
    Public Overridable Function Collect_BytesToRead(offset As Integer) As Integer

        Try
            Dim RetValue As Integer

            If growth_day_for_collect > 80 Then
                RetValue = (80 - offset) * struct_size
            Else
                RetValue = (growth_day_for_collect - offset) * struct_size
            End If
            If RetValue = 0 Then RetValue = struct_size

            Return RetValue

        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Works out index modulo maxsize without Mod. For index 85 and maxsize 80: (1 + 1) * 80 = 160,
    ''' 160 - 85 = 75, 80 - 75 = 5. maxsize must be nonzero.
    ''' </summary>
    Protected Overridable Function Collect_Alarms_IndexInController(index As Integer, maxsize As Integer) As Object
        'First, find with sequence mumber:
        Try
            Dim i As Integer = CInt(Fix(index / maxsize) + 1)
            i = i * maxsize
            i = i - index
            i = maxsize - i
            Return i

        Catch ex As Exception
            Throw
        End Try


    End Function
    ''' <summary>
    ''' ReDim drops any earlier contents and sizes the table to rows + 1 by cols + 1.
    ''' </summary>
    Protected Overridable Sub Collect_UpdateValues(rows As Integer, cols As Integer, start_number As Integer)

        ReDim _collectTable(rows, cols)

    End Sub
    ''' <summary>
    ''' Copies only the first column, the index, and only while to_grid has no columns yet. Later
    ''' calls leave to_grid as it is.
    ''' </summary>
    Public Overridable Sub Collect_CopyGridToFullGrid(ByRef from_grid As DataGridView, ByRef to_grid As DataGridView)
        Dim row_index As Integer
        Try
            If to_grid.Columns.Count = 0 Then
                ' The Integer 0 is passed as the column name, so the column is named "0".
                to_grid.Columns.Add(0, from_grid.Columns(0).HeaderText)    '  Add the index number for each alarm
                For row_index = 0 To from_grid.Rows.Count - 1
                    to_grid.Rows.Add()
                    to_grid.Item(0, row_index).Value = from_grid.Item(0, row_index).Value        ' update index value
                Next
            End If


        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

End Class
#Region "Structures"
''' <summary>
''' structure of history table mortality
''' </summary>
Public Structure HistoryMortality_Struct
    ''' <summary>
    ''' Each field holds three values, indices 0 to 2, which become three five-column groups in the
    ''' grid. The fields are decoded in the order they are declared.
    ''' </summary>
    <VBFixedArray(2)> Dim Mortality As Short()
    <VBFixedArray(2)> Dim Culled As Short()
    <VBFixedArray(2)> Dim Total As Short()
    <VBFixedArray(2)> Dim Precent As Short()
    <VBFixedArray(2)> Dim Update As Integer()

    ''' <summary>
    ''' Must be called before use: a default instance has Nothing arrays, and Len needs them
    ''' allocated to count the fixed arrays.
    ''' </summary>
    Public Sub Initialize()
        ReDim Mortality(2)
        ReDim Culled(2)
        ReDim Total(2)
        ReDim Precent(2)
        ReDim Update(2)
    End Sub
End Structure
#End Region
''' <summary>
''' history mortality table
''' </summary>
Public Class HistoryMortality
    Inherits cHisTable
    ''' <summary>
    ''' Serves both as the template for the record size and as scratch storage while rows are
    ''' converted.
    ''' </summary>
    Friend his_mortality As HistoryMortality_Struct

    Public Sub New()
        m_intTableCommandID = Table_Number_List.History_Mortality     'History Mortality table number in the NS
        _ShowColumnsHeader = True
        ' Initialize has to run first so that Len counts the arrays; four Short triples and one
        ' Integer triple give 36 bytes.
        his_mortality.Initialize()
        struct_size = Len(his_mortality)
        select_last_row = True
        m_intRecordSize = Len(his_mortality)
    End Sub
    ''' <summary>
    ''' An entry of Nothing gives a default structure whose arrays are Nothing. An index out of
    ''' range throws from the List.
    ''' </summary>
    Default Public ReadOnly Property HisMortality(i As Integer) As HistoryMortality_Struct
        Get
            Dim x = _historyData(i)
            Return If(x Is Nothing, New HistoryMortality_Struct, CType(x, HistoryMortality_Struct))
        End Get
    End Property
    
#Region "Copy data"
    ''' <summary>
    ''' Only version 1 is decoded; any other version leaves _historyData unchanged.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        Else

        End If
    End Sub
    ''' <summary>
    ''' Makes one pass per record, starting at byte 1; 72 bytes of 36-byte records gives passes at 1
    ''' and 37. The conversion calls must follow the device layout: all three Mortality values, then
    ''' Culled, Total, Precent and Update.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim temp_buffer_index As Integer = 1
        Dim i As Integer

        Try
            For i = 1 To Me.BytesToRead Step Len(his_mortality)
                Dim hisMortalityElement As New HistoryMortality_Struct
                hisMortalityElement.Initialize()
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Mortality(0), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Mortality(1), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Mortality(2), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Culled(0), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Culled(1), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Culled(2), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Total(0), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Total(1), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Total(2), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Precent(0), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Precent(1), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Precent(2), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Update(0), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Update(1), data_direction, temp_buffer_index)
                Utilities.ElementConverterA(Me.conv_buf, hisMortalityElement.Update(2), data_direction, temp_buffer_index)

                ' Records added before an exception stay in the list; the error is only shown in a
                ' message box.
                _historyData.Add(hisMortalityElement)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Mortality::CopyDataVer1")
        End Try
    End Sub
#End Region

#Region "Displaying table data"
    ''' <summary>
    '''  Preparing table for display 
    ''' </summary>
    ''' <param name="dg_display"></param>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim retValue As Boolean

        If Table_Version = 1 Then
            retValue = DisplayDataGridVer1(dg_display)
        Else

        End If

        Return retValue
    End Function


    ''' <summary>
    ''' Header keys are PP_His_Mortality0, PP_His_Mortality1 and so on; Trim removes the leading
    ''' space that Str adds.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Dim i As Integer
        Try
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns.Item(i).HeaderText = Me.Language("PP_His_Mortality" & Trim(Str(i)))

                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.TheDataGrid.ReadOnly = True

            ' Keeps the day column in view while scrolling.
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            ' Columns 4, 9 and 14 hold the Precent values, which UpdateDataGridVer1 stores in
            ' hundredths.
            dg_display.ColumnFormat(4) = "{0:0.00}"
            dg_display.ColumnFormat(9) = "{0:0.00}"
            dg_display.ColumnFormat(14) = "{0:0.00}"
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Mortality::DisplayDataGridVer1")
            Return False
        End Try
    End Function
#End Region

#Region "Updating data grid with the updated data structure "
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = _historyData.Count
        ' One day column plus three groups of Mortality, Culled, Total, Precent and Update.
        m_intTableTotalColumns = 16


    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        Else

        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        Try
            For i = 0 To _historyData.Count - 1

                ' Unboxes into the shared field, so his_mortality ends up holding the last record.
                his_mortality = _historyData(i)

                dg_table.Item(i, 0, -1) = CStr(_firstDayToDisplay + i)
                dg_table.Item(i, 1, -1) = his_mortality.Mortality(0)
                dg_table.Item(i, 2, -1) = his_mortality.Culled(0)
                dg_table.Item(i, 3, -1) = his_mortality.Total(0)
                ' The Precent value is in hundredths, so 1234 is shown as 12.34.
                dg_table.Item(i, 4, -1) = String.Format("{0:0.00}", his_mortality.Precent(0) / 100)
                dg_table.Item(i, 5, -1) = his_mortality.Update(0)
                dg_table.Item(i, 6, -1) = his_mortality.Mortality(1)
                dg_table.Item(i, 7, -1) = his_mortality.Culled(1)
                dg_table.Item(i, 8, -1) = his_mortality.Total(1)
                dg_table.Item(i, 9, -1) = String.Format("{0:0.00}", his_mortality.Precent(1) / 100)
                dg_table.Item(i, 10, -1) = his_mortality.Update(1)
                dg_table.Item(i, 11, -1) = his_mortality.Mortality(2)
                dg_table.Item(i, 12, -1) = his_mortality.Culled(2)
                dg_table.Item(i, 13, -1) = his_mortality.Total(2)
                dg_table.Item(i, 14, -1) = String.Format("{0:0.00}", his_mortality.Precent(2) / 100)
                dg_table.Item(i, 15, -1) = his_mortality.Update(2)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Mortality::UpdateDataGridVer1")
        End Try

    End Sub


#End Region
    ''' <summary>
    ''' do nothing function
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <param name="dg_display"></param>
    ''' <param name="AbortTransmit"></param>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay,
                                      Optional ByRef AbortTransmit As Boolean = False)
    End Sub
    ''' <summary>
    ''' The grid is made read-only in DisplayDataGridVer1, so there is nothing to check.
    ''' </summary>
    Public Overrides Sub ValueValidation(col_num As Integer, row_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, file_path As String, form_title As String) As Boolean


        Dim dt As New DataTable
        ' Works on a copy so the displayed table keeps all 16 columns.
        dt = dg_table.GetDataTable.Copy


        ' Each removal shifts the later columns left. The pairs at 4, 7 and 10 remove Precent and
        ' Update from each group: columns 4 and 5, then 9 and 10, then 14 and 15. Ten columns
        ' remain: day, then Mortality, Culled and Total three times.
        dt.Columns.RemoveAt(4)
        dt.Columns.RemoveAt(4)
        dt.Columns.RemoveAt(7)
        dt.Columns.RemoveAt(7)
        dt.Columns.RemoveAt(10)
        dt.Columns.RemoveAt(10)


        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, Me.TableCaption, 9, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True

    End Function

End Class
#Region "Structures"
''' <summary>
''' structure of history table foor feed
''' </summary>
Public Structure HistoryFeed_struct
    ''' <summary>
    ''' Three daily feed values per record; Initialize must allocate them before the structure is
    ''' used.
    ''' </summary>
    <VBFixedArray(2)> Dim Daily_Feed As Single()

    Public Sub Initialize()
        ReDim Daily_Feed(2)
    End Sub
End Structure
#End Region
