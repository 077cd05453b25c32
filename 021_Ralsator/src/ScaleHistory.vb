' Reads a controller's daily scale history table in one of two layouts, sexed (an average plus two
' scales) or mixed (an average plus female, male and mixed groups), and turns it into grid rows, a
' grid layout and a chart. The scale mode is resolved first, from the GlobalSetting found among
' the related objects if it is still 4. Data then flows from device reads into per-device byte
' buffers, through CopyData into per-device record lists, and from there into the 80-row grid.
' While the mode stays 4, copying, grid sizing, filling and display all exit without doing
' anything. Only table version 3 is handled.
Imports System.Windows.Forms
Imports ZalviNo
Imports DalnoMex
Imports Dundas.Charting.WinControl

Public Class ScaleHistory
    Inherits cHisTable

    ''' <summary>
    ''' Per-device step used when walking the device buffer in the read offsets, the write-back
    ''' position and the block-move helper.
    ''' </summary>
    Const DEVICE_SIZE_IN_BUFFER As Integer = 800
    ''' <summary>
    ''' Within this class, only used to measure one record with Len in the constructor.
    ''' </summary>
    Friend his_scale(399) As ScaleHistory_Struct
    Private _GlobalSetting As GlobalSetting
    Private collect_scale_type As Byte
    Private _scaleSexedHistoryData As ScaleSexed_History
    Private _scaleMixedHistoryData As ScaleMixed_History
    ''' <summary>
    ''' Set by Efficiency_CalculateOffsetAndByteToRead when the controller index has wrapped past
    ''' one device size, to the first day still held on the device.
    ''' </summary>
    Protected m_intStartDayToDisplay As Integer = 1 'Represent the day that should display as the first line in table (when displaying complete device)


#Region "Initialization fucntion"
    Public Sub New()
        ' Both the record size and the struct size come from Len of the same structure, so record
        ' counts and byte counts convert with one factor.
        Me.m_intTableCommandID = 96
        Me._ShowColumnsHeader = True
        Me.struct_size = Len(his_scale(0))
        Me.select_last_row = True

        Dim dummy As New ScaleHistory_Struct
        Me.m_intRecordSize = Len(dummy)
    End Sub

    ''' <summary>
    ''' Returns how many days come before the first one to read, and sets _Offset (in records) and
    ''' _bytesToRead (in bytes). The per-mode read loops turn _Offset into bytes afterwards by
    ''' multiplying it by struct_size.
    ''' </summary>
    Protected Overrides Function Efficiency_CalculateOffsetAndByteToRead(ByVal CurrentControllerRecordsIndex As Integer, ByVal NumberOfRecordsInDB As Integer, Optional ByVal DeviceDBSize As Integer = 0, Optional ByVal FixedDataTable As Boolean = False) As Integer
        Dim numOfDayBeforeFirstToRead As Integer

        If DeviceDBSize = 0 Then
            DeviceDBSize = Me._DeviceDBSize
        End If


        ' ll counts how many full device sizes the controller index has passed; zero means nothing
        ' has been skipped yet.
        Dim ll As Integer = CurrentControllerRecordsIndex \ DeviceDBSize
        If ll <> 0 Then
            ' Assigning the "/" result to an Integer rounds instead of truncating. For example,
            ' index 2000 and size 800 give ll = 2 and 400 + 800 = 1200 bytes; with a 15-byte
            ' record that is 80 days skipped, so the display starts at day 81.
            numOfDayBeforeFirstToRead = (CurrentControllerRecordsIndex Mod DeviceDBSize + DeviceDBSize * (ll - 1)) / (Me.struct_size)
            Me.m_intStartDayToDisplay = numOfDayBeforeFirstToRead + 1
        Else
            numOfDayBeforeFirstToRead = 0
        End If

        If FixedDataTable Then
            ' A fixed table keeps one more record in the offset than a growing one.
            Me._Offset = NumberOfRecordsInDB - numOfDayBeforeFirstToRead
        Else
            Me._Offset = NumberOfRecordsInDB - 1 - numOfDayBeforeFirstToRead
        End If


        ' When the offset would be negative, or the local copy holds more records than the
        ' controller index, reading restarts from 0. It reads a whole device size, or, before any
        ' wrap, exactly the controller index in bytes.
        If (Me._Offset < 0) Or NumberOfRecordsInDB > CurrentControllerRecordsIndex Then
            Me._Offset = 0
            Me._bytesToRead = DeviceDBSize
            If ll = 0 Then
                Me._bytesToRead = CurrentControllerRecordsIndex
            End If
        Else
            ' Otherwise only the records after the offset are read. After a wrap, the count
            ' becomes the records the controller has beyond the local copy, with at least one
            ' record so a read is never empty.
            Me._bytesToRead = (CurrentControllerRecordsIndex - Me._Offset) * Me.struct_size
            If ll <> 0 Then
                Me._bytesToRead = (CurrentControllerRecordsIndex - NumberOfRecordsInDB) * Me.struct_size
                If Me._bytesToRead = 0 Then
                    Me._bytesToRead = Me.struct_size
                End If
            End If
        End If

        Utilities.WriteLoggerFile("CommNsense - History", "Efficiency_CalculateOffset", Me.m_intControllerID, Me.m_intTableCommandID, vbTab & "CurrentControllerRecordsIndex = " & CurrentControllerRecordsIndex & vbNewLine & vbTab & _
                                  "Me.NumberOfRecordsInDB = " & NumberOfRecordsInDB & vbNewLine & vbTab & _
                                  "offset = " & Me._Offset & vbNewLine & vbTab & _
                                  "Me._bytesToRead = " & Me._bytesToRead, 0, True, True, "", False, False)

        Return numOfDayBeforeFirstToRead
    End Function

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i As Integer = 0 To Me._RelatedObjects.Count - 1
            Select Case Me._RelatedObjects(i).GetType.Name
                Case "GlobalSetting"
                    Me._GlobalSetting = DirectCast(Me._RelatedObjects(i), GlobalSetting)
            End Select
        Next
    End Sub
#End Region

#Region "Read"
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        Dim RetVal As Boolean = False

        ' Must run before the switch below, because it can change m_enumScaleMode from 4 to the
        ' real mode and it clears the history lists the reads will fill.
        SetScaleMode()

        ' Any buffer size set here is replaced per device inside the mode-specific reads.
        ReDim conv_buf(Me._bytesToRead)

        Select Case Me.m_enumScaleMode
            Case ScaleMode.SEXED
                RetVal = ReadData_SEXED()
            Case ScaleMode.MIXED
                RetVal = ReadData_MIXED()


        End Select

        Return RetVal
    End Function

    ''' <summary>
    ''' When the mode is 4, the GlobalSetting object set in InitializeTable must already be present.
    ''' If its read fails, the mode stays 4 and nothing is cleared, so the later steps skip this
    ''' table.
    ''' </summary>
    Private Sub SetScaleMode()
        If Me.m_enumScaleMode = 4 Then
            If Me._GlobalSetting.ReadData(Me.m_intControllerID, 0) Then
                Me._GlobalSetting.CopyData(DataDirection.BufferToStruct)
                Me.m_enumScaleMode = Me._GlobalSetting.ScaleMode

                Select Case Me.m_enumScaleMode
                    Case ScaleMode.MIXED
                        ' init resets only the history object of the active mode, so data from the
                        ' other mode is left untouched.
                        Me._scaleMixedHistoryData.init()
                    Case ScaleMode.SEXED
                        Me._scaleSexedHistoryData.init()

                End Select
            End If
        Else
            Select Case Me.m_enumScaleMode
                Case ScaleMode.MIXED
                    Me._scaleMixedHistoryData.init()
                Case ScaleMode.SEXED
                    Me._scaleSexedHistoryData.init()

            End Select
        End If
    End Sub
#End Region

#Region "Copy"
    ''' <summary>
    ''' Direction BufferToStruct fills the per-device record lists from the device buffers. Any
    ''' other direction rebuilds conv_buf from those lists.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Me.m_enumScaleMode = 4 Then
            Exit Sub
        End If
        If Me.Table_Version = 3 Then
            CopyDataVer3(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer3(ByVal data_direction As DataDirection)
        Debug.WriteLine("Start CopyData At: " & Utilities.curr_time_mili_resolution)
        Select Case Me.m_enumScaleMode
            Case ScaleMode.SEXED
                CopyData_Ver3_SEXED(data_direction)
            Case ScaleMode.MIXED
                CopyData_Ver3_MIXED(data_direction)

        End Select

        Debug.WriteLine("Finished CopyData At: " & Utilities.curr_time_mili_resolution)
    End Sub
#End Region

#Region "Display"
    ''' <summary>
    ''' Returns False while the mode is 4 and for any version other than 3, so callers can tell that
    ''' no layout was applied.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim res As Boolean

        If Me.m_enumScaleMode = 4 Then
            res = False
        ElseIf Me.Table_Version = 3 Then
            res = Me.DisplayDataGridVer3(dg_display)
        Else

        End If

        Return res
    End Function

    Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean
        ' Any mode other than SEXED gets the mixed layout here. PrepareGridForDisplay has already
        ' sent mode 4 away.
        If m_enumScaleMode = ScaleMode.SEXED Then
            Me.DisplayDataGridVer3_SEXED(dg_display)
        Else
            Me.DisplayDataGridVer3_MIXED(dg_display)
        End If
        Return True
    End Function
#End Region

#Region "Update Table"
    ''' <summary>
    ''' The grid is day, then five values per device, then daily gain: 1 + 3*5 + 1 = 17 columns for
    ''' sexed and 1 + 5*5 + 1 = 27 for mixed.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        If Me.m_enumScaleMode = 4 Then
            Exit Sub
        End If
        If Me.Table_Version = 3 Then
            If Me.m_enumScaleMode = ScaleMode.SEXED Then
                Me.m_intTableTotalColumns = 17
            Else
                Me.m_intTableTotalColumns = 27
            End If

            ' Rows are capped at the last 80 growth days, which matches the first_day shift used
            ' when filling the grid. For example, growth day 95 gives 80 rows.
            If Me.m_intGrowthDay > 80 Then
                Me.m_intTableTotalRows = 80
            Else
                Me.m_intTableTotalRows = Me.m_intGrowthDay
            End If
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.m_enumScaleMode = 4 Then
            Exit Sub
        End If
        If Me.Table_Version = 3 Then
            If Me.m_enumScaleMode = ScaleMode.SEXED Then
                UpdateDataGridVer3_SEXED(dg_table)
            Else
                UpdateDataGridVer3_MIXED(dg_table)
            End If
        End If
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
    End Sub

    ''' <summary>
    ''' The chart gets a copy of the grid's DataTable, so later grid edits do not reach it. Weight
    ''' and S_D columns, the same ones formatted to three decimals in the display, are moved to the
    ''' secondary Y axis.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim current_table As DataTable = New DataTable
        current_table = dg_table.GetDataTable.Copy
        m_objChart = New ZalviNo.Chart(current_table, form_title, file_path, Me.TableCaption, 15, 0)

        m_objChart.Language = Me.LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0
        m_objChart.InitializeChart()
        Me.m_objChart.ShowChart()
        If m_enumScaleMode = ScaleMode.SEXED Then
            Me.m_objChart.SetYAxisType(AxisType.Secondary, {1, 3, 6, 8, 11, 13})
        Else
            Me.m_objChart.SetYAxisType(AxisType.Secondary, {1, 3, 6, 8, 11, 13, 16, 18, 21, 23})
        End If
        Return True
    End Function
#End Region

#Region "SCALE BASE FUNCTIONS"
    'need to move to specific class that implement device cache
    Private Sub MoveToRequestedDeviceBlockInBuffer(ByRef index As Integer, ByRef counter As Integer, ByRef scale_device As Sexed_Devices, ByVal number_of_block_to_move As Integer)
        'move file index ,counter and scale device to the next scale block in the buffer.
        If Me.m_enumScaleMode = ScaleMode.SEXED Then
            ' The jump applies only to Scale_2 in sexed mode, and only when index stays below the
            ' total table data size after moving n device blocks.
            If scale_device = Sexed_Devices.Scale_2 Then
                If index + DEVICE_SIZE_IN_BUFFER * number_of_block_to_move < m_intTotalTableDataSize Then
                    index = index + DEVICE_SIZE_IN_BUFFER * number_of_block_to_move
                    counter = counter + DEVICE_SIZE_IN_BUFFER * number_of_block_to_move
                End If
            End If
        End If
        ' The device moves on to the next one only once index has moved past its starting position
        ' of 1.
        If (index > 1) Then
            scale_device = scale_device + 1
        End If
    End Sub

    Public Overrides Sub UpdateVariables(ByRef param As Byte)
        ' Reports the current mode as a byte through the ByRef argument, including the value 4 if
        ' it has not yet been resolved.
        param = CByte(Me.m_enumScaleMode)
    End Sub
#End Region


    'SCALE SEXED
#Region "READ SEXED "

    Private Function ReadData_SEXED() As Boolean
        Dim RetVal As Boolean = False

        Dim scale_device As Sexed_Devices = Sexed_Devices.Scale_1

        ' Turns the record offset from the efficiency calculation into a byte offset for the
        ' device reads.
        Me._Offset = Me._Offset * Me.struct_size

        For scale_device = Sexed_Devices.Scale_1 To Sexed_Devices.Scale_2

            ' Without a precomputed size, each device is sized as if the controller held
            ' growth_day records and the local copy held none, within an 800-byte device.
            If Me._bytesToRead = 0 Then
                Me.Efficiency_CalculateOffsetAndByteToRead(Me.m_intGrowthDay * Me.struct_size, 0, DEVICE_SIZE_IN_BUFFER)
            End If


            ' conv_buf is reallocated for every device so each device buffer handed to
            ' SetItemBuffer is a separate array.
            ReDim conv_buf((Me._bytesToRead / Me.struct_size))

            Me._scaleSexedHistoryData.InitItemBuffer(scale_device, Me._bytesToRead)

            RetVal = Me.ReadData(conv_buf, Me.m_intControllerID, Me.m_intTableCommandID, Me._bytesToRead, Me._Offset, Me.Table_Version)
            If RetVal Then

                Me._scaleSexedHistoryData.SetItemBuffer(scale_device, conv_buf)

            Else
                Return False
            End If
            ' Each device lies one step further on in the controller table. After the second
            ' scale, a further 1600 is added on top of that step.
            Me._Offset += DEVICE_SIZE_IN_BUFFER


            If scale_device = Sexed_Devices.Scale_2 Then
                Me._Offset += 1600
            End If

        Next

        Return RetVal

    End Function

    Private Sub CopyData_Ver3_SEXED(ByVal data_direction As DataDirection)
        If data_direction = DataDirection.BufferToStruct Then
            CopyData_FromBufferToStruct_SEXED()
        Else
            CopyData_FromStructToBuffer_SEXED()
        End If
    End Sub

    ''' <summary>
    ''' Walks each device buffer one record at a time, over _BytesToRead bytes, with a 1-based
    ''' position. The loop never advances i itself, so each converter call has to move it past its
    ''' field. The field order C_V, Unif, Count, S_D, Weight must match both the device layout and
    ''' the write-back order.
    ''' </summary>
    Private Sub CopyData_FromBufferToStruct_SEXED()
        Dim theBuffer() As Byte
        Dim i As Integer = 1
        Dim myStruct As ScaleHistory_Struct
        Dim scale_device As Sexed_Devices = Sexed_Devices.Scale_1


        For scale_device = Sexed_Devices.Scale_1 To Sexed_Devices.Scale_2

            ''working to receive Uchar,uchar, uint,uint, uint , 15 bytes
            theBuffer = Me._scaleSexedHistoryData.GetItemBuffer(scale_device)
            ' The position restarts at 1 because each device has its own buffer.
            i = 1
            Dim BufferConvertionLength As Integer = CInt(Me._BytesToRead)
            For num As Integer = 1 To BufferConvertionLength Step Len(myStruct)
                Utilities.ElementConverterA(theBuffer, myStruct.C_V, DataDirection.BufferToStruct, i)
                Utilities.ElementConverterA(theBuffer, myStruct.Unif, DataDirection.BufferToStruct, i)
                Utilities.ElementConverterA(theBuffer, myStruct.Count, DataDirection.BufferToStruct, i)
                Utilities.ElementConverterA(theBuffer, myStruct.S_D, DataDirection.BufferToStruct, i)
                Utilities.ElementConverterA(theBuffer, myStruct.Weight, DataDirection.BufferToStruct, i)
                Me._scaleSexedHistoryData.AddItem(myStruct, scale_device)

            Next
        Next

    End Sub

    ''' <summary>
    ''' conv_buf is reallocated at its current length, which clears its contents. The records of
    ''' both scales are then written one after another with a single running position.
    ''' </summary>
    Private Sub CopyData_FromStructToBuffer_SEXED()

        Dim theBuffer_length As Integer = conv_buf.Length
        Dim myStruct As ScaleHistory_Struct
        Dim i As Integer = 1
        Dim scale_device As Sexed_Devices = Sexed_Devices.Scale_1

        ReDim conv_buf(theBuffer_length)


        'update seems to be rely on scale type because adaptation in index and length
        For scale_device = Sexed_Devices.Scale_1 To Sexed_Devices.Scale_2
            For j = 0 To Me._scaleSexedHistoryData.GetNumberOfItemsInList(scale_device) - 1
                Me._scaleSexedHistoryData.GetItem(j, myStruct, scale_device)

                Utilities.ElementConverterA(conv_buf, myStruct.C_V, DataDirection.StructToBuffer, i)
                Utilities.ElementConverterA(conv_buf, myStruct.Unif, DataDirection.StructToBuffer, i)
                Utilities.ElementConverterA(conv_buf, myStruct.Count, DataDirection.StructToBuffer, i)
                Utilities.ElementConverterA(conv_buf, myStruct.S_D, DataDirection.StructToBuffer, i)
                Utilities.ElementConverterA(conv_buf, myStruct.Weight, DataDirection.StructToBuffer, i)

            Next
            ' After the second scale the running position skips a further 800 records' worth of
            ' bytes.
            If scale_device = Sexed_Devices.Scale_2 Then
                i += DEVICE_SIZE_IN_BUFFER * Me.struct_size
            End If

        Next ' next scale

    End Sub

    ''' <summary>
    ''' Row r shows day first_day + r + 1. Three groups of five columns follow, for Average, Scale_1
    ''' and Scale_2, each with weight, count, S_D, uniformity and CV. S_D is divided by 1000 before
    ''' the same weight conversion as Weight is applied.
    ''' </summary>
    Private Sub UpdateDataGridVer3_SEXED(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim row As Integer
        Dim col As Integer
        Dim sexed As Sexed_Devices = Sexed_Devices.Average
        ' first_day is a field shared with the base class, so this method also leaves it set for
        ' other users of it.
        Me.first_day = 0
        If Me.m_intGrowthDay > 80 Then
            Me.first_day = CShort((Me.m_intGrowthDay - 80))
        End If
        Dim myStruct As New ScaleHistory_Struct
        For row = 0 To Me.m_intTableTotalRows - 1
            dg_table.item(row, 0, -1) = Me.first_day + row + 1
            col = 1
            sexed = Sexed_Devices.Average
            For i = 0 To 2
                Me._scaleSexedHistoryData.GetItem(row, myStruct, sexed)
                dg_table.item(row, Utilities.increase(col), -1) = Me.WeightToViewNoFormat(myStruct.Weight)
                dg_table.item(row, Utilities.increase(col), -1) = myStruct.Count
                dg_table.item(row, Utilities.increase(col), -1) = Me.WeightToViewNoFormat(myStruct.S_D / 1000)
                dg_table.item(row, Utilities.increase(col), -1) = myStruct.Unif
                dg_table.item(row, Utilities.increase(col), -1) = myStruct.C_V
                ' Moves from Average to Scale_1, and from anything else to Scale_2, so the three
                ' passes visit the devices in that order.
                If sexed = Sexed_Devices.Average Then
                    sexed = Sexed_Devices.Scale_1
                Else
                    sexed = Sexed_Devices.Scale_2
                End If
            Next
            ' The first row, and rows past the growth day, have no previous day to compare with
            ' and show a zero gain. Every other row gets column 16 = its average weight minus the
            ' previous row's, for example 1.250 - 1.180 = 0.070.
            If (row = 0) Or (Me.m_intGrowthDay < row) Then
                dg_table.item(row, col, -1) = "0.000"
            Else
                dg_table.item(row, 16, -1) = dg_table.Item(row, 1, -1) - dg_table.Item((row - 1), 1, -1)
            End If

        Next row


    End Sub

    ''' <summary>
    ''' Header text for each column comes from the language table under "PP_His_Scales_Sexed" plus
    ''' the column index, so the table must have keys 0 to 16.
    ''' </summary>
    Private Sub DisplayDataGridVer3_SEXED(ByVal dg_display)
        Dim i As Integer
        For i = 0 To Me.m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Me.Language("PP_His_Scales_Sexed" & i.ToString)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.ReadOnly = True
        ' Freezing the day column and widening its divider keeps the day visible while scrolling
        ' sideways.
        dg_display.TheDataGrid.Columns(0).Frozen = True
        dg_display.ColumnFormat(1) = "{0:0.000}"
        dg_display.ColumnFormat(3) = "{0:0.000}"
        dg_display.ColumnFormat(6) = "{0:0.000}"
        dg_display.ColumnFormat(8) = "{0:0.000}"
        dg_display.ColumnFormat(11) = "{0:0.000}"
        dg_display.ColumnFormat(13) = "{0:0.000}"
        dg_display.ColumnFormat(16) = "{0:0.000}"

        dg_display.TheDataGrid.Columns(0).DividerWidth = 3
    End Sub

    ''' <summary>
    ''' growth_day is 1-based here. Day 1 reads list item 0, and any day beyond the list count
    ''' returns 0.
    ''' </summary>
    Protected Function GetWeight_SEXED(ByVal growth_day As Integer, ByVal scale_device As Sexed_Devices) As Single
        Dim History As ScaleHistory_Struct
        If growth_day > Me._scaleSexedHistoryData.GetNumberOfItemsInList(scale_device) Then
            Return 0
        Else
            Me._scaleSexedHistoryData.GetItem(growth_day - 1, History, scale_device)
            Return Me.WeightToViewNoFormat(History.Weight)
        End If
    End Function
#End Region

    'SCALE MIXED
#Region "READ MIXED"

    ''' <summary>
    ''' Same flow as the sexed read, but the mixed devices sit one step apart with no extra gap
    ''' after any of them.
    ''' </summary>
    Private Function ReadData_MIXED() As Boolean
        Dim RetVal As Boolean = False

        Dim scale_device As Mixed_Devices

        Me._Offset = Me._Offset * Me.struct_size

        ' The loop counter is a Mixed_Devices value, so each buffer is stored under that device in
        ' the mixed history object.
        For scale_device = Sexed_Devices.Scale_1 To Mixed_Devices.Mixed_5

            If Me._bytesToRead = 0 Then
                Me.Efficiency_CalculateOffsetAndByteToRead(Me.m_intGrowthDay * Me.struct_size, 0, DEVICE_SIZE_IN_BUFFER)

            End If


            ReDim conv_buf((Me._bytesToRead / Me.struct_size))
            Me._scaleMixedHistoryData.InitItemBuffer(scale_device, Me._bytesToRead)

            RetVal = Me.ReadData(conv_buf, Me.m_intControllerID, Me.m_intTableCommandID, Me._bytesToRead, Me._Offset, Me.Table_Version)

            ' As in sexed mode, one failed device read ends the whole read.
            If RetVal Then

                Me._scaleMixedHistoryData.SetItemBuffer(scale_device, conv_buf)

            Else
                Return False
            End If
            Me._Offset += DEVICE_SIZE_IN_BUFFER
        Next

        Return RetVal

    End Function

    Private Sub CopyData_Ver3_MIXED(ByVal data_direction As DataDirection)
        If data_direction = DataDirection.BufferToStruct Then
            CopyData_FromBufferToStruct_MIXED()
        Else
            CopyData_FromStructToBuffer_MIXED()
        End If
    End Sub

    ''' <summary>
    ''' Same record walk as the sexed version, run over the female, male and mixed devices of the
    ''' mixed history. Each device buffer is read from position 1 for _BytesToRead bytes.
    ''' </summary>
    Private Sub CopyData_FromBufferToStruct_MIXED()
        Dim theBuffer() As Byte
        Dim i As Integer = 1
        Dim myStruct As ScaleHistory_Struct
        Dim scale_device As Mixed_Devices = Mixed_Devices.Female_1


        For scale_device = Mixed_Devices.Female_1 To Mixed_Devices.Mixed_5

            ''working to receive Uchar,uchar, uint,uint, uint , 15 bytes
            theBuffer = Me._scaleMixedHistoryData.GetItemBuffer(scale_device)
            i = 1

            Dim BufferConvertionLength As Integer = CInt(Me._BytesToRead)
            For num As Integer = 1 To BufferConvertionLength Step Len(myStruct)
                Utilities.ElementConverterA(theBuffer, myStruct.C_V, DataDirection.BufferToStruct, i)
                Utilities.ElementConverterA(theBuffer, myStruct.Unif, DataDirection.BufferToStruct, i)
                Utilities.ElementConverterA(theBuffer, myStruct.Count, DataDirection.BufferToStruct, i)
                Utilities.ElementConverterA(theBuffer, myStruct.S_D, DataDirection.BufferToStruct, i)
                Utilities.ElementConverterA(theBuffer, myStruct.Weight, DataDirection.BufferToStruct, i)
                Me._scaleMixedHistoryData.AddItem(myStruct, scale_device)

            Next
        Next

    End Sub

    ''' <summary>
    ''' As in the sexed write-back, conv_buf is cleared at its current length and the records of the
    ''' devices in the loop are written with one running position. Here no gap is skipped between
    ''' devices.
    ''' </summary>
    Private Sub CopyData_FromStructToBuffer_MIXED()

        Dim theBuffer_length As Integer = conv_buf.Length
        Dim myStruct As ScaleHistory_Struct
        Dim i As Integer = 1
        Dim scale_device As Mixed_Devices = Mixed_Devices.Female_1

        ReDim conv_buf(theBuffer_length)


        'update seems to be rely on scale type because adaptation in index and length
        For scale_device = Mixed_Devices.Female_1 To Sexed_Devices.Scale_2
            For j = 0 To Me._scaleMixedHistoryData.GetNumberOfItemsInList(scale_device) - 1
                Me._scaleMixedHistoryData.GetItem(j, myStruct, scale_device)

                Utilities.ElementConverterA(conv_buf, myStruct.C_V, DataDirection.StructToBuffer, i)
                Utilities.ElementConverterA(conv_buf, myStruct.Unif, DataDirection.StructToBuffer, i)
                Utilities.ElementConverterA(conv_buf, myStruct.Count, DataDirection.StructToBuffer, i)
                Utilities.ElementConverterA(conv_buf, myStruct.S_D, DataDirection.StructToBuffer, i)
                Utilities.ElementConverterA(conv_buf, myStruct.Weight, DataDirection.StructToBuffer, i)

            Next
        Next ' next scale

    End Sub

    ''' <summary>
    ''' This is the same layout as the sexed grid, but with five device groups. Average is followed
    ''' by each device after Female_1 in enum order, which fills columns 1 to 25, and column 26
    ''' holds the daily gain.
    ''' </summary>
    Private Sub UpdateDataGridVer3_MIXED(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim row As Integer
        Dim col As Integer = 0
        Dim mixed As Mixed_Devices = Mixed_Devices.Average
        ' first_day is a local Object here, unlike the sexed version, which writes the shared
        ' field.
        Dim first_day As Object = 0
        If Me.m_intGrowthDay > 80 Then
            first_day = CShort((Me.m_intGrowthDay - 80))
        End If
        Dim myStruct As New ScaleHistory_Struct
        Try


            For row = 0 To Me.m_intTableTotalRows - 1
                dg_table.item(row, 0, -1) = first_day + row + 1
                col = 1
                mixed = Mixed_Devices.Average
                For i = 0 To 4
                    Me._scaleMixedHistoryData.GetItem(row, myStruct, mixed)
                    dg_table.item(row, Utilities.increase(col), -1) = Me.WeightToViewNoFormat(myStruct.Weight)
                    dg_table.item(row, Utilities.increase(col), -1) = myStruct.Count
                    dg_table.item(row, Utilities.increase(col), -1) = Me.WeightToViewNoFormat(myStruct.S_D / 1000)
                    dg_table.item(row, Utilities.increase(col), -1) = myStruct.Unif
                    dg_table.item(row, Utilities.increase(col), -1) = myStruct.C_V
                    ' After Average, the device simply steps to the next enum value, so the five
                    ' passes depend on the order of the Mixed_Devices values.
                    If mixed = Mixed_Devices.Average Then
                        mixed = Mixed_Devices.Female_1
                    Else
                        mixed = mixed + 1
                    End If
                Next
                If (row = 0) Or (Me.m_intGrowthDay < row) Then
                    dg_table.item(row, col, -1) = "0.000"
                Else
                    ' The gain goes into col, the column just after the last group, so it tracks
                    ' the column count of this layout.
                    dg_table.item(row, col, -1) = dg_table.Item(row, 1, -1) - dg_table.Item((row - 1), 1, -1)
                End If

            Next row

        Catch ex As Exception
            ' Any error is written to the error file and not passed on, so the grid may be left
            ' partly filled.
            Utilities.WriteErrorToFile("Scale - Scale History", "UpdateDataGridVer3_MIXED", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Same setup as the sexed display, with keys "PP_His_Scales_Mixed" 0 to 26. The extra
    ''' three-decimal columns are the weight and S_D columns of the added groups, plus the gain in
    ''' column 26.
    ''' </summary>
    Private Sub DisplayDataGridVer3_MIXED(ByVal dg_display)
        Dim i As Integer
        For i = 0 To Me.m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Me.Language("PP_His_Scales_Mixed" & i.ToString)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).Frozen = True
        dg_display.ColumnFormat(1) = "{0:0.000}"
        dg_display.ColumnFormat(3) = "{0:0.000}"
        dg_display.ColumnFormat(6) = "{0:0.000}"
        dg_display.ColumnFormat(8) = "{0:0.000}"
        dg_display.ColumnFormat(11) = "{0:0.000}"
        dg_display.ColumnFormat(13) = "{0:0.000}"
        dg_display.ColumnFormat(16) = "{0:0.000}"
        dg_display.ColumnFormat(18) = "{0:0.000}"
        dg_display.ColumnFormat(21) = "{0:0.000}"
        dg_display.ColumnFormat(23) = "{0:0.000}"
        dg_display.ColumnFormat(26) = "{0:0.000}"
        dg_display.TheDataGrid.Columns(0).DividerWidth = 3

    End Sub
    ''' <summary>
    ''' Unlike the sexed version, growth_day is used directly as a 0-based list index, so a value
    ''' equal to the count already returns 0. The stored weight is returned without
    ''' WeightToViewNoFormat.
    ''' </summary>
    Protected Function GetWeight_MIXED(ByVal growth_day As Integer, ByVal scale_device As Mixed_Devices) As Single
        Dim History As ScaleHistory_Struct
        If growth_day >= Me._scaleMixedHistoryData.GetNumberOfItemsInList(scale_device) Then
            Return 0
        Else
            Me._scaleMixedHistoryData.GetItem(growth_day, History, scale_device)
            Return History.Weight
        End If
    End Function

#End Region

End Class
