' Reads raw history records of three daily feed values into HistoryFeed_struct items. It shows
' them as a read-only seven-column grid: the day number, then each value beside its percentage
' change from the previous day. It also charts the values without the change columns. The
' overrides work as a chain over _historyData: CopyData fills the list from conv_buf,
' SetRowsAndColsNum sizes the grid from it, ConvertDataFromStructureToDataTable writes the cells,
' and PrepareGridForDisplay sets headers and formats, each acting only when Table_Version is 3.
' InitializeTable must pick up the Time object before rows are written, since the growth-day
' change divides by its GetTime. The structures after the class keep history item lists and byte
' buffers per device, and ScaleSexed_History routes each call by a Sexed_Devices value to the
' scale 1, scale 2 or average list.
Imports DalnoMex

Public Class HistoryFeed : Inherits cHisTable
    ''' <summary>
    ''' Used for its size in the constructor, then overwritten with each record while
    ''' UpdateDataGridVer3 walks the list, so afterwards it holds the last record shown.
    ''' </summary>
    Private his_feed As HistoryFeed_struct
    Private _Time As Time
    ' containes all table's data for re usage after data update
    Private complete_feed_data As New DataTable

    Public Sub New()
        MyBase.m_intTableCommandID = 85
        MyBase._ShowColumnsHeader = True
        ' check if need to select last row in datagrid
        MyBase.select_last_row = True
        'initilize struct
        Me.his_feed.Initialize()
        ' calculate structure size in bytes
        MyBase.struct_size = Len(His_feed)
        MyBase.m_intRecordSize = Len(Me.his_feed)
    End Sub

    Default Public ReadOnly Property feed_data(ByVal i As Integer) As HistoryFeed_struct
        Get
            ' There is no bounds check: an index outside 0 to Count-1 throws from the list.
            Dim p As HistoryFeed_struct = Me._historyData.Item(i)
            Return p
        End Get
    End Property

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Dim obj_name As String
        ' If several related objects have type name Time, the last one wins; if none has it, _Time
        ' stays Nothing, and UpdateDataGridVer3 reads it only on the growth day row.
        For i As Integer = 0 To Me._RelatedObjects.Count - 1
            obj_name = Me._RelatedObjects.Item(i).GetType.Name
            Select Case obj_name
                Case "Time"
                    Me._Time = CType(Me._RelatedObjects.Item(i), Time)
            End Select
        Next
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' Any other version leaves _historyData untouched.
        If MyBase.Table_Version = 3 Then
            Me.CopyDataVer3(data_direction)
        End If
    End Sub

    ' convert data to struct
    Private Sub CopyDataVer3(ByVal data_direction As DataDirection)
        ' index is set once outside the loop and passed to every conversion without being reset
        ' per record. New records are appended after any already in _historyData.
        Dim index As Integer = 1
        Try
            Dim i As Integer = 0
            Dim loops As Integer = MyBase.BytesToRead
            Dim struct_size As Integer = Len(Me.his_feed)
            ' start with first struct address and loop on all records until end
            For i = 1 To loops Step struct_size
                Dim feed_struct As HistoryFeed_struct
                feed_struct = New HistoryFeed_struct
                feed_struct.Initialize()
                ' copy feed data
                DalnoMex.Utilities.ElementConverterA(MyBase.conv_buf, feed_struct.Daily_Feed(0), data_direction, index)
                DalnoMex.Utilities.ElementConverterA(MyBase.conv_buf, feed_struct.Daily_Feed(1), data_direction, index)
                DalnoMex.Utilities.ElementConverterA(MyBase.conv_buf, feed_struct.Daily_Feed(2), data_direction, index)
                '  put struct into list
                Me._historyData.Add(feed_struct)
            Next
        Catch ex As Exception
            ' A failure part way leaves the records already added in _historyData.
            MessageBox.Show(ex.Message, "HistoryFeed::CopyDataVer3")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If MyBase.Table_Version = 3 Then
            ' For any other version the function ends without a Return and yields the Boolean
            ' default False.
            Return Me.DisplayDataGridVer3(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean
        Try
            Dim i As Integer = 0
            For i = 0 To MyBase.m_intTableTotalColumns - 1
                ' first column is titled by date
                If i <> 0 Then dg_display.TheDataGrid.Columns(i).HeaderText = CStr(Me.Language("PP_His_Feed" & CStr(i)))
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Me.Language("PP_Day"))
            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.Columns(0).Frozen = True
            ' Steps over 1, 3 and 5 and sets each column and its right neighbour, covering columns
            ' 1 to 6 with a whole-number format; the pairing fits because the total of 7 is odd.
            For i = 1 To MyBase.m_intTableTotalColumns - 1 Step 2
                dg_display.ColumnFormat(i) = "{0:0}"
                dg_display.ColumnFormat(i + 1) = "{0:0}"
            Next
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryFeed::DisplayDataGridVer1")
            Return False
        End Try
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' One row per record; the columns are the day, then each value and its change in columns 1
        ' and 2, 3 and 4, 5 and 6.
        Me.m_intTableTotalRows = Me._historyData.Count
        Me.m_intTableTotalColumns = 7
    End Sub

    ' update format grid from struct
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If MyBase.Table_Version = 3 Then
            Me.UpdateDataGridVer3(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer3(ByRef dg_table As datagridTable)
        Dim i, j, factor As Integer
        Dim f1, f2, f3 As Single
        Dim D1, D2, D3 As Single
        Try
            ' Grid row i-1 shows record i-1, and the loop runs 1-based so that i-2 addresses the
            ' previous record.
            Dim rows_num As Integer = Me._historyData.Count
            For i = 1 To rows_num
                Me.his_feed = CType(Me._historyData.Item(i - 1), HistoryFeed_struct)
                ' check view limit and get the right value in kg or lbs
                D1 = MyBase.WeightToViewNoFormat(his_feed.Daily_Feed(0))
                D2 = MyBase.WeightToViewNoFormat(his_feed.Daily_Feed(1))
                D3 = MyBase.WeightToViewNoFormat(his_feed.Daily_Feed(2))
                ' f1 to f3 hold the previous record's converted values; on the first row they keep
                ' 0 and are not read.
                If i > 1 Then f1 = (MyBase.WeightToViewNoFormat(Me._historyData.Item(i - 2).Daily_Feed(0)))
                If i > 1 Then f2 = MyBase.WeightToViewNoFormat(Me._historyData.Item(i - 2).Daily_Feed(1))
                If i > 1 Then f3 = MyBase.WeightToViewNoFormat(Me._historyData.Item(i - 2).Daily_Feed(2))
                ' With _firstDayToDisplay 20, the rows read 20, 21, 22 and so on.
                dg_table.Item(i - 1, 0) = CStr(Me._firstDayToDisplay + i - 1)          'day_num 
                dg_table.Item(i - 1, 1) = Format(D1, "0")
                dg_table.Item(i - 1, 3) = Format(D2, "0")
                dg_table.Item(i - 1, 5) = Format(D3, "0")
                ' The first row has no previous day, so all three change columns show PP_na.
                If i = 1 Then
                    For j = 2 To 6 Step 2
                        dg_table.Item(0, j) = Me.Language("PP_na")
                    Next
                Else
                    ' daily feed
                    If dg_table.Item(i - 2, 1) = 0 Then
                        dg_table.Item(i - 1, 2) = Me.Language("PP_na")
                    Else
                        ' On the growth day row with a nonzero value, the raw current value is
                        ' scaled by 1440 over _Time.GetTime before the comparison. For example,
                        ' 600 with GetTime 720 gives a factor of 1200; against a previous 1000, j
                        ' is 120, shown as 20. A zero value on this row falls to the last branch
                        ' and shows -100.
                        If Me.m_intGrowthDay = i And D1 <> 0 Then
                            factor = CInt(his_feed.Daily_Feed(0) * 1440 / Me._Time.GetTime)
                            j = CInt(factor / Me._historyData.Item(i - 2).Daily_Feed(0) * 100)
                            dg_table.Item(i - 1, 2) = Format(j - 100, "0")
                        ElseIf Me.m_intGrowthDay < i Then
                            dg_table.Item(i - 1, 2) = Me.Language("PP_na")
                        Else
                            ' A plain day-over-day percentage on the raw values: 200 then 230
                            ' shows 15.
                            dg_table.Item(i - 1, 2) = Format((his_feed.Daily_Feed(0) - Me._historyData.Item(i - 2).Daily_Feed(0)) / (Me._historyData.Item(i - 2).Daily_Feed(0)) * 100, "0")
                        End If
                    End If
                    ' disp1 
                    If dg_table.Item(i - 2, 3) = 0 Then
                        dg_table.Item(i - 1, 4) = Me.Language("PP_na")
                    Else
                        ' Same rules as the feed column, but on the converted values D2 and f2,
                        ' with the integer rounding of factor and j.
                        If Me.m_intGrowthDay = i And D2 <> 0 Then
                            factor = CInt(D2 * 1440 / Me._Time.GetTime)
                            j = CInt(factor / f2 * 100)
                            dg_table.Item(i - 1, 4) = Format(j - 100, "0")
                        ElseIf Me.m_intGrowthDay < i Then
                            dg_table.Item(i - 1, 4) = Me.Language("PP_na")
                        Else
                            dg_table.Item(i - 1, 4) = Format((D2 - f2) / f2 * 100, "0")
                        End If
                    End If
                    ' disp2
                    If dg_table.Item(i - 2, 5) = 0 Then
                        dg_table.Item(i - 1, 6) = Me.Language("PP_na")
                    Else
                        ' Same rules again for the third value, using D3 and f3.
                        If Me.m_intGrowthDay = i And D3 <> 0 Then
                            factor = CInt(D3 * 1440 / Me._Time.GetTime)
                            j = CInt(factor / f3 * 100)
                            dg_table.Item(i - 1, 6) = Format(j - 100, "0")
                        ElseIf Me.m_intGrowthDay < i Then
                            dg_table.Item(i - 1, 6) = Me.Language("PP_na")
                        Else
                            dg_table.Item(i - 1, 6) = Format((D3 - f3) / f3 * 100, "0")
                        End If
                    End If
                End If
            Next
            ' The copy keeps the saved data separate from later changes to dg_table.
            Me.complete_feed_data = dg_table.GetDataTable.Copy
        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryFeed::UpdateDataGridVer3")
        End Try
    End Sub

    ''' <summary>
    ''' Empty; the grid is set read-only in DisplayDataGridVer3, and no records are written back.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(col_num As Integer, row_num As Integer, ByRef dg_table As datagridTable)

    End Sub

    ' plot chart
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, file_path As String, form_title As String) As Boolean
        Dim temp_table As New DataTable
        temp_table = dg_table.GetDataTable.Copy
        ' feed is not relevant for chart 08/10/2014
        temp_table.Columns.RemoveAt(2)
        ' Indexes shift after each removal. Starting from day, v1, c1, v2, c2, v3, c3, removing
        ' index 2, then 3, then 4 drops c1, c2 and c3, leaving the day and the three values.
        temp_table.Columns.RemoveAt(3)
        temp_table.Columns.RemoveAt(4)

        ' The chart is built on the reduced copy, so the grid's own table keeps all seven columns.
        Me.m_objChart = New ZalviNo.Chart(temp_table, form_title, file_path, Me.TableCaption, _
                                              13, 0)
        Me.m_objChart.Language = MyBase.LangCollection
        Me.m_objChart.AllowUpdateChart = False
        Me.m_objChart.AxisYInterval = 0
        Me.m_objChart.InitializeChart()
        Me.m_objChart.ShowChart()
        ' Returns True on every path; an exception from the chart is not caught here.
        Return True
    End Function
End Class

''' <summary>
''' Holds five list and buffer pairs; init must run first, because a Structure's list and array
''' fields start as Nothing.
''' </summary>
Friend Structure ScaleMixedHistoryData
    Friend Female_1_Data As List(Of Object)
    Friend Male_1_Data As List(Of Object)
    Friend Female_2_Data As List(Of Object)
    Friend Male_2_Data As List(Of Object)
    Friend Common_Data As List(Of Object)
    Friend Female_1_Buffer() As Byte
    Friend Male_1_Buffer() As Byte
    Friend Female_2_Buffer() As Byte
    Friend Male_2_Buffer() As Byte
    Friend Common_Buffer() As Byte

    Public Sub init()
        Female_1_Data = New List(Of Object)
        Male_1_Data = New List(Of Object)
        Female_2_Data = New List(Of Object)
        Male_2_Data = New List(Of Object)
        Common_Data = New List(Of Object)
        ' ReDim with upper bound 0 makes one-byte arrays, not empty ones.
        ReDim Female_1_Buffer(0)
        ReDim Male_1_Buffer(0)
        ReDim Female_2_Buffer(0)
        ReDim Male_2_Buffer(0)
        ReDim Common_Buffer(0)
    End Sub
End Structure

''' <summary>
''' Holds three list and buffer pairs, one per Sexed_Devices target; init must run before any list
''' is used.
''' </summary>
Friend Structure ScaleSexedHistoryData
    Friend Scale_1_Data As List(Of Object)
    Friend Scale_2_Data As List(Of Object)
    Friend Common_Data As List(Of Object)
    Friend Scale_1_Buffer() As Byte
    Friend Scale_2_Buffer() As Byte
    Friend Common_Buffer() As Byte

    Public Sub init()
        Scale_1_Data = New List(Of Object)
        Scale_2_Data = New List(Of Object)
        Common_Data = New List(Of Object)
        ReDim Scale_1_Buffer(0)
        ReDim Scale_2_Buffer(0)
        ReDim Common_Buffer(0)
    End Sub
End Structure

''' <summary>
''' Because this is a Structure, a copy shares its lists with the original but has its own buffer
''' fields, so SetItemBuffer or InitItemBuffer called on a copy is not seen by the original.
''' </summary>
Friend Structure ScaleSexed_History
    Private scaleData As ScaleSexedHistoryData

    Public Sub init()
        scaleData.init()
    End Sub

    ''' <summary>
    ''' Only the three lists are emptied; the buffers keep their contents.
    ''' </summary>
    Public Sub Clear()
        scaleData.Scale_1_Data.Clear()
        scaleData.Scale_2_Data.Clear()
        scaleData.Common_Data.Clear()
    End Sub

    Public Sub AddItem(ByVal item As ScaleHistory_Struct, ByVal target_device_list As Sexed_Devices)

        ' Values other than these three members are ignored without error.
        Select Case target_device_list
            Case Sexed_Devices.Scale_1
                scaleData.Scale_1_Data.Add(item)
            Case Sexed_Devices.Scale_2
                scaleData.Scale_2_Data.Add(item)
            Case Sexed_Devices.Average
                scaleData.Common_Data.Add(item)
        End Select

    End Sub

    Public Sub RemoveItem(ByVal target_device_list As Sexed_Devices,
                          ByVal item_index As Integer)
        Select Case target_device_list
            Case Sexed_Devices.Scale_1
                scaleData.Scale_1_Data.RemoveAt(item_index)
            Case Sexed_Devices.Scale_2
                scaleData.Scale_2_Data.RemoveAt(item_index)
            Case Sexed_Devices.Average
                scaleData.Common_Data.RemoveAt(item_index)
        End Select

    End Sub

    ''' <summary>
    ''' Fields are read through late binding on the Object entries and converted to Byte, Short and
    ''' Single, so CByte throws OverflowException above 255. For an unmatched device, item is left
    ''' as passed.
    ''' </summary>
    Public Sub GetItem(ByVal index As Integer, ByRef item As ScaleHistory_Struct,
                              ByVal src_device_list As Sexed_Devices)

        Select Case src_device_list
            Case Sexed_Devices.Scale_1
                item.C_V = CByte(scaleData.Scale_1_Data(index).C_V)
                item.Unif = CByte(scaleData.Scale_1_Data(index).Unif)
                item.Count = CShort(scaleData.Scale_1_Data(index).Count)
                item.S_D = CShort(scaleData.Scale_1_Data(index).S_D)
                item.Weight = CSng(scaleData.Scale_1_Data(index).Weight)
            Case Sexed_Devices.Scale_2
                item.C_V = CByte(scaleData.Scale_2_Data(index).C_V)
                item.Unif = CByte(scaleData.Scale_2_Data(index).Unif)
                item.Count = CShort(scaleData.Scale_2_Data(index).Count)
                item.S_D = CShort(scaleData.Scale_2_Data(index).S_D)
                item.Weight = CSng(scaleData.Scale_2_Data(index).Weight)
            Case Sexed_Devices.Average
                item.C_V = CByte(scaleData.Common_Data(index).C_V)
                item.Unif = CByte(scaleData.Common_Data(index).Unif)
                item.Count = CShort(scaleData.Common_Data(index).Count)
                item.S_D = CShort(scaleData.Common_Data(index).S_D)
                item.Weight = CSng(scaleData.Common_Data(index).Weight)
        End Select

    End Sub

    ''' <summary>
    ''' An unmatched value falls through to the Integer default of 0.
    ''' </summary>
    Public Function GetNumberOfItemsInList(ByVal requested_list As Sexed_Devices) As Integer

        Select Case requested_list
            Case Sexed_Devices.Scale_1
                Return scaleData.Scale_1_Data.Count
            Case Sexed_Devices.Scale_2
                Return scaleData.Scale_2_Data.Count
            Case Sexed_Devices.Average
                Return scaleData.Common_Data.Count
        End Select

    End Function

    Public Function GetItemBuffer(ByVal target_device_buffer As Sexed_Devices) As Byte()

        Select Case target_device_buffer
            Case Sexed_Devices.Scale_1
                Return scaleData.Scale_1_Buffer

            Case Sexed_Devices.Scale_2
                Return scaleData.Scale_2_Buffer

            Case Sexed_Devices.Average
                Return scaleData.Common_Buffer

        End Select

        ' Returns Nothing for an unmatched device.
        Return Nothing

    End Function

    Public Sub SetItemBuffer(ByVal target_device_buffer As Sexed_Devices, ByVal Buffer() As Byte)
        Select Case target_device_buffer
            Case Sexed_Devices.Scale_1
                ' Stores the caller's array reference, so later changes to that array show through
                ' GetItemBuffer.
                scaleData.Scale_1_Buffer = Buffer

            Case Sexed_Devices.Scale_2
                scaleData.Scale_2_Buffer = Buffer

            Case Sexed_Devices.Average
                scaleData.Common_Buffer = Buffer

        End Select
    End Sub

    ''' <summary>
    ''' New Byte(new_size) makes new_size plus one bytes; for example, 10 gives indices 0 to 10. The
    ''' function has no declared type and always returns Nothing.
    ''' </summary>
    Public Function InitItemBuffer(ByVal target_device_buffer As Sexed_Devices, ByVal new_size As Integer)
        Select Case target_device_buffer
            Case Sexed_Devices.Scale_1
                scaleData.Scale_1_Buffer = New Byte(new_size) {}

            Case Sexed_Devices.Scale_2
                scaleData.Scale_2_Buffer = New Byte(new_size) {}

            Case Sexed_Devices.Average
                scaleData.Common_Buffer = New Byte(new_size) {}

        End Select
        Return Nothing
    End Function


End Structure
