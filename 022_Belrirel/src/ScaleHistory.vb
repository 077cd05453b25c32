' Reads a controller's scale history table, splits it into one byte block per weighing device,
' parses each block into history records and lays out the last 80 growth days in a grid and a
' chart. The layout depends on the scale mode. The mode is read once through the
' ScaleGeneralSetting object handed to InitializeTable, so InitializeTable must run before
' ReadData. Until a mode is known, CopyData, SetRowsAndColsNum,
' ConvertDataFromStructureToDataTable and PrepareGridForDisplay do nothing. The usual order is
' ReadData, CopyData with STRUCT_READ, SetRowsAndColsNum, ConvertDataFromStructureToDataTable and
' then PrepareGridForDisplay, with _Offset, _BytesToRead and conv_buf carrying state between these
' calls.
Imports DalnoMex.Utilities
Imports DalnoMex
Imports SolnoLio

Public Class ScaleHistory
    Inherits cPlatinumTable


#Region " Variables "

    ''' <summary>
    ''' Byte length of one device's block in the controller buffer. The read loops step _Offset by
    ''' this amount to reach the next device.
    ''' </summary>
    Private Const DEVICE_SIZE_IN_BUFFER As Integer = 800
    Private _GlobalSetting As ScaleGeneralSetting
    Private collect_scale_type As Byte
    Private _scaleSexedHistoryData As ScaleSexed_History
    Private _scaleMixedHistoryData As ScaleMixed_History
    Dim _firstDayToDisplay As Integer
    ''' <summary>
    ''' Default block size used by Efficiency_CalculateOffsetAndByteToRead when the caller passes 0
    ''' for DeviceDBSize.
    ''' </summary>
    Dim _DeviceDBSize As Integer = 80
    ''' <summary>
    ''' Holds a record count after Efficiency_CalculateOffsetAndByteToRead runs. ReadData_SEXED and
    ''' ReadData_MIXED turn it into a byte offset and then advance it device by device.
    ''' </summary>
    Dim _Offset As Integer
    ''' <summary>
    ''' Set by the sexed grid fill to the growth day just before the first displayed row. The mixed
    ''' grid fill uses its own local variable instead.
    ''' </summary>
    Dim first_day As Short

#End Region

#Region " Constructor "

    Public Sub New()
        m_intTableCommandID = 97
        _ShowColumnsHeader = True
        select_last_row = True
        Dim one_record As New ScaleHistory_Struct
        ' Len gives the byte length of one history record. The offset maths, the read sizes and
        ' the parse loops all step by this value.
        struct_size = Len(one_record)
        m_intRecordSize = struct_size
    End Sub

#End Region

#Region " Public Methods "

#Region " Efficiency "

    ''' <summary>
    ''' Works out where reading should start (_Offset, in records) and how many bytes to read
    ''' (_BytesToRead), and returns the number of records past the first full block. For example,
    ''' with struct_size 10, 30 growth days (300), 0 records in the database and a block size of
    ''' 800: remains is 0, so the offset goes from -1 to 0 and 300 bytes are read. With 100 days
    ''' (1000): remains is 1, the result is CInt((200 + 0) / 10) = 20 and the offset is reset to 0,
    ''' so the read is capped at 800 bytes, which is one block.
    ''' </summary>
    Protected Function Efficiency_CalculateOffsetAndByteToRead(ByVal CurrentControllerRecordsIndex As Integer, _
                                                               ByVal NumberOfRecordsInDB As Integer, _
                                                               Optional ByVal DeviceDBSize As Integer = 0, _
                                                               Optional ByVal FixedDataTable As Boolean = False) As Integer
        If DeviceDBSize = 0 Then DeviceDBSize = _DeviceDBSize '= 80
        ' Counts how many whole blocks CurrentControllerRecordsIndex spans. Fix truncates toward
        ' zero before the conversion.
        Dim remains As Integer = CInt(Fix(CurrentControllerRecordsIndex / DeviceDBSize))
        Dim number_of_records As Integer = 0
        If remains <> 0 Then
            ' CInt rounds the floating division with banker's rounding and does not truncate it.
            number_of_records = CInt((CurrentControllerRecordsIndex Mod DeviceDBSize + DeviceDBSize * (remains - 1)) / struct_size)
        Else
            number_of_records = 0
        End If
        'This function calculates the _Offset & _bytesToRead
        If FixedDataTable Then
            'The FixedDataTable flag is used when the _Offset used to RELATE to record 0 in the buffer
            'and NOT relating to the last record in the buffer.
            _Offset = NumberOfRecordsInDB - number_of_records
        Else
            _Offset = NumberOfRecordsInDB - 1 - number_of_records
        End If
        ' A negative offset, or a database holding more records than the controller index,
        ' restarts the read at the beginning of the block.
        If _Offset < 0 Or NumberOfRecordsInDB > CurrentControllerRecordsIndex Then
            _Offset = 0
            _BytesToRead = DeviceDBSize
            If remains = 0 Then
                _BytesToRead = CurrentControllerRecordsIndex
            End If
        Else
            ' The first formula counts from the computed offset. Whenever at least one whole block
            ' exists, it is replaced by the gap between the controller index and the stored
            ' records.
            _BytesToRead = (CurrentControllerRecordsIndex - _Offset) * struct_size
            If remains <> 0 Then
                _BytesToRead = (CurrentControllerRecordsIndex - NumberOfRecordsInDB) * struct_size
                If _BytesToRead = 0 Then
                    ' A read is never left at zero bytes here. The minimum is one record.
                    _BytesToRead = struct_size
                End If
            End If
        End If
        WriteLoggerFile("CommNsense - History", _
                        "Efficiency_CalculateOffset", _
                        m_intControllerID, _
                        m_intTableCommandID, _
                        vbTab & "CurrentControllerRecordsIndex = " & CurrentControllerRecordsIndex & vbCrLf & _
                        vbTab & "Me.NumberOfRecordsInDB = " & NumberOfRecordsInDB & vbCrLf & _
                        vbTab & "offset = " & _Offset & vbCrLf & _
                        vbTab & "Me._bytesToRead = " & _BytesToRead)

        Return number_of_records

    End Function

#End Region

    ''' <summary>
    ''' After the base class has stored the related objects, picks out the scale settings by exact
    ''' type name. If no ScaleGeneralSetting is present, _GlobalSetting stays Nothing, and the first
    ''' SetScaleMode call depends on it.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, _
                               Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "ScaleGeneralSetting"
                    _GlobalSetting = CType(_RelatedObjects(i), ScaleGeneralSetting)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The Primary and offset arguments are not used. The start and length come from _Offset and
    ''' _BytesToRead. If the mode is still unknown after SetScaleMode, no case matches and the
    ''' function returns False, the default value.
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primary As Byte, _
                              ByVal offset As UInt16) As Boolean
        SetScaleMode()
        ' ReDim with an upper bound of _BytesToRead allocates _BytesToRead + 1 bytes. The per-mode
        ' readers size the buffer again before each device read.
        ReDim conv_buf(_BytesToRead)
        Select Case m_enumScaleMode
            Case ScaleMode.Sexed
                Return ReadData_SEXED()
            Case ScaleMode.Mixed
                Return ReadData_MIXED()
        End Select
    End Function

    ''' <summary>
    ''' On the first call, fetches the general settings from the controller to learn the mode. If
    ''' that read fails, the mode stays NotInitialized. On every later call only the matching
    ''' history object's init runs, so each ReadData starts its lists over.
    ''' </summary>
    Private Sub SetScaleMode()
        If m_enumScaleMode = ScaleMode.NotInitialized Then
            If _GlobalSetting.ReadData(m_intControllerID, 0) Then
                _GlobalSetting.CopyData(DataDirection.STRUCT_READ)
                m_enumScaleMode = _GlobalSetting.ScaleMode
                Select Case m_enumScaleMode
                    Case ScaleMode.Mixed
                        _scaleMixedHistoryData.init()
                    Case ScaleMode.Sexed
                        _scaleSexedHistoryData.init()
                End Select
            End If
        Else
            Select Case m_enumScaleMode
                Case ScaleMode.Mixed
                    _scaleMixedHistoryData.init()
                Case ScaleMode.Sexed
                    _scaleSexedHistoryData.init()
            End Select
        End If
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If m_enumScaleMode = ScaleMode.NotInitialized Then Exit Sub
        ' Only the Ver_1 layout is handled. Other table versions leave the structures untouched.
        If Table_Version = TableVersion.Ver_1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Debug.WriteLine("Start CopyData At: " & curr_time_mili_resolution)
        Select Case m_enumScaleMode
            Case ScaleMode.Sexed
                CopyData_Ver1_SEXED(data_direction)
            Case ScaleMode.Mixed
                CopyData_Ver1_MIXED(data_direction)
        End Select
        Debug.WriteLine("Finished CopyData At: " & curr_time_mili_resolution)
    End Sub

    ''' <summary>
    ''' Returns False while the mode is unknown and also for any table version other than Ver_1,
    ''' because the function then ends without a return value.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If m_enumScaleMode = ScaleMode.NotInitialized Then
            Return False
        ElseIf Table_Version = TableVersion.Ver_1 Then
            Return DisplayDataGridVer3(dg_display)
        End If
    End Function
    Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean
        If m_enumScaleMode = ScaleMode.Sexed Then
            DisplayDataGridVer1_SEXED(dg_display)
        Else
            DisplayDataGridVer1_MIXED(dg_display)
        End If
        Return True
    End Function

    ''' <summary>
    ''' 17 columns for sexed mode are the day, three devices times five values, and a gain column.
    ''' 27 columns for mixed mode are the day, five devices times five values, and the gain. Rows
    ''' equal the growth day, capped at 80, so growth day 0 gives an empty grid.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        If m_enumScaleMode = ScaleMode.NotInitialized Then
            Exit Sub
        End If
        If Table_Version = TableVersion.Ver_1 Then
            If m_enumScaleMode = ScaleMode.Sexed Then
                m_intTableTotalColumns = 17
            Else
                m_intTableTotalColumns = 27
            End If

            If m_intGrowthDay > 80 Then
                m_intTableTotalRows = 80
            Else
                m_intTableTotalRows = m_intGrowthDay
            End If
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If m_enumScaleMode = ScaleMode.NotInitialized Then
            Exit Sub
        End If
        If Table_Version = TableVersion.Ver_1 Then
            If m_enumScaleMode = ScaleMode.Sexed Then
                UpdateDataGridVer1_SEXED(dg_table)
            Else
                UpdateDataGridVer1_MIXED(dg_table)
            End If
        End If
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                                      ByRef dg_display As datagridDisplay, _
                                      Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, _
                                         ByVal col_num As Integer, _
                                         ByRef dg_table As datagridTable)
    End Sub

    ''' <summary>
    ''' The grid's table is copied, so the chart keeps its own rows. The listed columns are the
    ''' weight and standard-deviation columns of each device group. They are moved to the secondary
    ''' Y axis after the chart is shown, while count, uniformity and CV stay on the primary axis.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, _
                                         ByVal file_path As String, _
                                         ByVal form_title As String) As Boolean
        Dim dt As New DataTable
        dt = dg_table.GetDataTable.Copy

        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, Me.TableCaption, 15, 0)
        m_objChart.Language = Me.LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        If m_enumScaleMode = ScaleMode.Sexed Then
            m_objChart.SetYAxisType(Dundas.Charting.WinControl.AxisType.Secondary, New Integer() {1, 3, 6, 8, 11, 13})
        Else
            m_objChart.SetYAxisType(Dundas.Charting.WinControl.AxisType.Secondary, New Integer() {1, 3, 6, 8, 11, 13, 16, 18, 21, 23})
        End If

        Return True
    End Function
    ''' <summary>
    ''' Moves index and counter forward by whole 800-byte blocks only for the sexed Scale_2 device,
    ''' and only while the new index stays inside m_intTotalTableDataSize. The device number is
    ''' stepped whenever index is above 1.
    ''' </summary>
    Private Sub MoveToRequestedDeviceBlockInBuffer(ByRef index As Integer, _
                                           ByRef counter As Integer, _
                                           ByRef scale_device As Sexed_Devices, _
                                           ByVal number_of_block_to_move As Integer)
        If m_enumScaleMode = ScaleMode.Sexed Then
            If scale_device = Sexed_Devices.Scale_2 Then
                If index + DEVICE_SIZE_IN_BUFFER * number_of_block_to_move < m_intTotalTableDataSize Then
                    index = index + DEVICE_SIZE_IN_BUFFER * number_of_block_to_move
                    counter = counter + DEVICE_SIZE_IN_BUFFER * number_of_block_to_move
                End If
            End If
        End If
        If index > 1 Then scale_device += 1

    End Sub

    ''' <summary>
    ''' For scale history there is no flags.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateVariables(ByRef param As Byte)
        ' Hands the current scale mode back to the caller as a byte.
        param = m_enumScaleMode
    End Sub


#End Region
#Region "Properties"
    ''' <summary>
    ''' GetItem receives the property's own return variable by reference, so whatever it writes
    ''' there becomes the returned record.
    ''' </summary>
    Default Friend ReadOnly Property GetSexedData(ByVal index As Integer, ByVal scale_device As Sexed_Devices) As ScaleHistory_Struct
        Get
            _scaleSexedHistoryData.GetItem(index, GetSexedData, scale_device)
        End Get
    End Property
    Friend ReadOnly Property GetMixedData(ByVal index As Integer, ByVal scale_device As Mixed_Devices) As ScaleHistory_Struct
        Get
            _scaleMixedHistoryData.GetItem(index, GetMixedData, scale_device)
        End Get
    End Property
#End Region

#Region " Private Methods "

#Region " Read Data "
    Private Function ReadData_SEXED() As Boolean
        Dim ok As Boolean = False
        Dim scale_device As Sexed_Devices
        ' Converts the record offset computed earlier into a byte offset before the first device
        ' read.
        _Offset = _Offset * struct_size
        For scale_device = Sexed_Devices.Scale_1 To Sexed_Devices.Average
            If _BytesToRead = 0 Then
                ' If no size was set beforehand, sizes the read from the growth day, treated as a
                ' byte count, with an 800-byte block. This also sets _Offset.
                Efficiency_CalculateOffsetAndByteToRead(m_intGrowthDay * struct_size, 0, DEVICE_SIZE_IN_BUFFER)
            End If
            ReDim conv_buf(_BytesToRead)
            _scaleSexedHistoryData.InitItemBuffer(scale_device, _BytesToRead)
            ' This is the base class's six-argument read, not the overriding ReadData above. The
            ' first failed device read makes the function return False straight away.
            ok = ReadData(conv_buf, m_intControllerID, m_intTableCommandID, _BytesToRead, CUShort(_Offset), Table_Version)
            If ok Then
                _scaleSexedHistoryData.SetItemBuffer(scale_device, conv_buf)
            Else
                Return False
            End If
            ' Each device owns one 800-byte block in the controller buffer. After Scale_2, two
            ' more blocks are skipped: the average is the fifth block.
            _Offset += DEVICE_SIZE_IN_BUFFER
            If scale_device = Sexed_Devices.Scale_2 Then
                _Offset += 2 * DEVICE_SIZE_IN_BUFFER
            End If
        Next
        Return ok
    End Function
#End Region

#Region " Copy Data Ver.1 "
    Private Sub CopyData_Ver1_SEXED(ByVal data_direction As DataDirection)
        If data_direction = DataDirection.STRUCT_READ Then
            CopyData_FromBufferToStruct_SEXED()
        End If
    End Sub

    ''' <summary>
    ''' Parses each stored device buffer into records. offset restarts at 1 for every device and is
    ''' never advanced here, so each ElementConverterA call must move it past the field it reads, in
    ''' the order C_V, Unif, Count, S_D, Weight. The inner loop runs ceiling(_BytesToRead / record
    ''' length) times. For example, 300 bytes with a 10-byte record give 30 records per device.
    ''' </summary>
    Private Sub CopyData_FromBufferToStruct_SEXED()
        Dim offset As Integer = 1
        Dim scale_device As Sexed_Devices
        Dim dummy As New ScaleHistory_Struct

        For scale_device = Sexed_Devices.Scale_1 To Sexed_Devices.Average
            Dim tmp_buf() As Byte = _scaleSexedHistoryData.GetItemBuffer(scale_device)
            offset = 1
            ' The upper bound of this loop is the last read size, so every device is parsed to the
            ' same length.
            For i As Integer = 1 To _BytesToRead Step Len(dummy)
                ElementConverterA(tmp_buf, dummy.C_V, DataDirection.STRUCT_READ, offset)
                ElementConverterA(tmp_buf, dummy.Unif, DataDirection.STRUCT_READ, offset)
                ElementConverterA(tmp_buf, dummy.Count, DataDirection.STRUCT_READ, offset)
                ElementConverterA(tmp_buf, dummy.S_D, DataDirection.STRUCT_READ, offset)
                ElementConverterA(tmp_buf, dummy.Weight, DataDirection.STRUCT_READ, offset)
                _scaleSexedHistoryData.AddItem(dummy, scale_device)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Fills one row per displayed day. Each row holds Average, Scale_1 and Scale_2 in turn, with
    ''' weight, count, standard deviation, uniformity and CV. These land in columns 1-5, 6-10 and
    ''' 11-15, and the daily gain goes in column 16.
    ''' </summary>
    Private Sub UpdateDataGridVer1_SEXED(ByRef dg_table As datagridTable)
        Dim col_num As Integer ' Starting Column in data table for display. Column 0 is used for day.
        Dim row_counter As Integer
        Dim i As Integer
        Dim scale_device As Sexed_Devices = Sexed_Devices.Average
        first_day = 0
        If m_intGrowthDay > 80 Then
            ' Shows only the last 80 days. For example, growth day 95 gives first_day 15, so row 0
            ' is labelled day 16 and row 79 is labelled day 95.
            first_day = m_intGrowthDay - 80
        End If

        Dim tmp_struct As New ScaleHistory_Struct
        For row_counter = 0 To m_intTableTotalRows - 1
            dg_table(row_counter, 0) = first_day + row_counter + 1
            col_num = 1
            scale_device = Sexed_Devices.Average
            For i = 0 To 2
                _scaleSexedHistoryData.GetItem(row_counter, tmp_struct, scale_device)
                dg_table(row_counter, increase(col_num)) = WeightToViewNoFormat(tmp_struct.Weight)
                dg_table(row_counter, increase(col_num)) = tmp_struct.Count
                ' S_D is divided by 1000 before the same weight conversion used for the weight
                ' column.
                dg_table(row_counter, increase(col_num)) = WeightToViewNoFormat(tmp_struct.S_D / 1000)
                dg_table(row_counter, increase(col_num)) = tmp_struct.Unif
                dg_table(row_counter, increase(col_num)) = tmp_struct.C_V
                If scale_device = Sexed_Devices.Average Then
                    scale_device = Sexed_Devices.Scale_1
                Else
                    scale_device = Sexed_Devices.Scale_2
                End If
            Next
            ' Row 0 has no previous day, so its gain is written as "0.000". Every other row's gain
            ' is its Average weight minus the Average weight of the row above.
            If row_counter = 0 Or m_intGrowthDay < row_counter Then
                dg_table(row_counter, col_num) = "0.000"
            Else
                dg_table(row_counter, 16) = dg_table(row_counter, 1) - dg_table(row_counter - 1, 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' dg_display is typed Object, so these member calls are late bound. Headers come from language
    ''' keys "PPE_His_Scales0" to "PPE_His_Scales16". Weight, standard-deviation and gain columns
    ''' get three decimals.
    ''' </summary>
    Private Sub DisplayDataGridVer1_SEXED(ByVal dg_display As Object)
        Dim i As Integer
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PPE_His_Scales" & i.ToString())
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.ReadOnly = True
        ' Freez first column.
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
    ''' growth_day counts from 1, so day 1 reads item 0. A day past the device's list length returns
    ''' 0 and does not read outside the list.
    ''' </summary>
    Public Function GetWeight_SEXED(ByVal growth_day As Integer, ByVal scale_device As Sexed_Devices) As Single
        Dim tmp_his_data As New ScaleHistory_Struct
        If growth_day > _scaleSexedHistoryData.GetNumberOfItemsInList(scale_device) Then
            Return 0
        End If
        _scaleSexedHistoryData.GetItem(growth_day - 1, tmp_his_data, scale_device)
        Dim weight As Single = WeightToViewNoFormat(tmp_his_data.Weight)
        Return weight
    End Function

    Private Function ReadData_MIXED() As Boolean
        Dim ok As Boolean = False
        Dim scale_device As Sexed_Devices
        ' The same record-to-byte conversion as in sexed mode. Here every device's block directly
        ' follows the previous one.
        _Offset = _Offset * struct_size
        For scale_device = Sexed_Devices.Scale_1 To Mixed_Devices.Scale_4_Sex
            If _BytesToRead = 0 Then
                Efficiency_CalculateOffsetAndByteToRead(m_intGrowthDay * struct_size, 0, DEVICE_SIZE_IN_BUFFER)
            End If
            ReDim conv_buf(_BytesToRead)
            _scaleMixedHistoryData.InitItemBuffer(scale_device, _BytesToRead)
            ' A failed device read stops the loop, and the function returns False.
            ok = ReadData(conv_buf, m_intControllerID, m_intTableCommandID, _BytesToRead, CUShort(_Offset), Table_Version)
            If ok Then
                _scaleMixedHistoryData.SetItemBuffer(scale_device, conv_buf)
            Else
                Return False
            End If
            ' Mixed devices sit in consecutive blocks, with no skipped blocks between them.
            _Offset += DEVICE_SIZE_IN_BUFFER
        Next
        Return ok
    End Function

#End Region

#Region " Copy Data Ver.1 "
    Private Sub CopyData_Ver1_MIXED(ByVal data_direction As DataDirection)
        If data_direction = DataDirection.STRUCT_READ Then
            'READ data from device
            CopyData_FromBufferToStruct_MIXED()
        Else
            'Write data to device.
            CopyData_FromStructToBuffer_MIXED()
        End If
    End Sub

    ''' <summary>
    ''' Follows the same parsing rules as the sexed version, over the devices from Female_1 to
    ''' Scale_4_Sex.
    ''' </summary>
    Private Sub CopyData_FromBufferToStruct_MIXED()
        Dim offset As Integer = 1
        Dim scale_device As Mixed_Devices
        Dim dummy As New ScaleHistory_Struct

        For scale_device = Mixed_Devices.Female_1 To Mixed_Devices.Scale_4_Sex
            Dim tmp_buf() As Byte = _scaleMixedHistoryData.GetItemBuffer(scale_device)
            offset = 1
            For i As Integer = 1 To _BytesToRead Step Len(dummy)
                ElementConverterA(tmp_buf, dummy.C_V, DataDirection.STRUCT_READ, offset)
                ElementConverterA(tmp_buf, dummy.Unif, DataDirection.STRUCT_READ, offset)
                ElementConverterA(tmp_buf, dummy.Count, DataDirection.STRUCT_READ, offset)
                ElementConverterA(tmp_buf, dummy.S_D, DataDirection.STRUCT_READ, offset)
                ElementConverterA(tmp_buf, dummy.Weight, DataDirection.STRUCT_READ, offset)
                _scaleMixedHistoryData.AddItem(dummy, scale_device)
            Next
        Next
    End Sub

    ''' <summary>
    ''' ReDim without Preserve reallocates conv_buf with one more element than before, with all
    ''' bytes set to zero. The records of Female_1 to Female_3 are then packed one after another
    ''' from offset 1, in the same field order that is used for reading.
    ''' </summary>
    Private Sub CopyData_FromStructToBuffer_MIXED()
        Dim buffer_size As Integer
        Dim offset As Integer = 1
        Dim scale_device As Mixed_Devices
        Dim struct As New ScaleHistory_Struct
        buffer_size = conv_buf.Length
        ReDim conv_buf(buffer_size)
        'Use FOR loop to update the global buffer. 
        For scale_device = Mixed_Devices.Female_1 To Mixed_Devices.Female_3
            For j As Integer = 0 To _scaleMixedHistoryData.GetNumberOfItemsInList(scale_device) - 1
                _scaleMixedHistoryData.GetItem(j, struct, scale_device)
                ElementConverterA(conv_buf, struct.C_V, DataDirection.STRUCT_WRITE, offset)
                ElementConverterA(conv_buf, struct.Unif, DataDirection.STRUCT_WRITE, offset)
                ElementConverterA(conv_buf, struct.Count, DataDirection.STRUCT_WRITE, offset)
                ElementConverterA(conv_buf, struct.S_D, DataDirection.STRUCT_WRITE, offset)
                ElementConverterA(conv_buf, struct.Weight, DataDirection.STRUCT_WRITE, offset)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Writes five device groups per row: Average first, then Female_1 and the next three enum
    ''' values in turn. They fill columns 1 to 25, and the gain goes in column 26.
    ''' </summary>
    Private Sub UpdateDataGridVer1_MIXED(ByRef dg_table As datagridTable)
        Dim board_group As Integer = 0
        Dim col_num As Integer ' Starting Column in data table for display. Column 0 is used for day.
        Dim row_counter As Integer
        Dim scale_device As Mixed_Devices = Mixed_Devices.Average
        ' This local is an Object and hides the field of the same name, so the day arithmetic
        ' below is late bound.
        Dim first_day As Object = 0
        Dim tmp_sum As Double
        If m_intGrowthDay > 80 Then
            first_day = CShort(m_intGrowthDay - 80)
        End If

        Dim tmp_struct As New ScaleHistory_Struct
        ' Any exception is logged and not rethrown, so the grid can be left partly filled.
        Try
            For row_counter = 0 To m_intTableTotalRows - 1
                dg_table(row_counter, 0) = first_day + row_counter + 1
                col_num = 1
                scale_device = Mixed_Devices.Average
                For board_group = 0 To 4
                    _scaleMixedHistoryData.GetItem(row_counter, tmp_struct, scale_device)
                    dg_table(row_counter, increase(col_num)) = WeightToViewNoFormat(tmp_struct.Weight)
                    dg_table(row_counter, increase(col_num)) = tmp_struct.Count
                    dg_table(row_counter, increase(col_num)) = WeightToViewNoFormat(tmp_struct.S_D / 1000)
                    dg_table(row_counter, increase(col_num)) = tmp_struct.Unif
                    dg_table(row_counter, increase(col_num)) = tmp_struct.C_V
                    If scale_device = Mixed_Devices.Average Then
                        scale_device = Mixed_Devices.Female_1
                    Else
                        scale_device = CType(scale_device + 1, Mixed_Devices)
                    End If
                Next
                'change the average calculation.
                If row_counter = 0 Or m_intGrowthDay < row_counter Then
                    dg_table(row_counter, col_num) = "0.000"
                Else
                    dg_table(row_counter, col_num) = dg_table(row_counter, 1) - dg_table(row_counter - 1, 1)
                End If
            Next
        Catch ex As Exception
            WriteErrorToFile("Scale - Scale History", "UpdateDataGridVer3_MIXED", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Like the sexed setup, but with the "PPE_His_Scales_MF" keys. Three decimals apply to the
    ''' weight and standard-deviation columns of all five groups and to gain column 26.
    ''' </summary>
    Private Sub DisplayDataGridVer1_MIXED(ByVal dg_display As Object)
        Dim i As Integer
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PPE_His_Scales_MF" & i.ToString())
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.ReadOnly = True
        ' Freez first column.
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
    Public Function GetWeight_MIXED(ByVal growth_day As Integer, ByVal scale_device As Mixed_Devices) As Single
        Dim tmp_his_data As New ScaleHistory_Struct
        ' As in the sexed version, growth_day is 1-based and the weight is converted with
        ' WeightToViewNoFormat.
        If growth_day > _scaleMixedHistoryData.GetNumberOfItemsInList(scale_device) Then
            Return 0
        End If
        _scaleMixedHistoryData.GetItem(growth_day - 1, tmp_his_data, scale_device)
        Dim weight As Single = WeightToViewNoFormat(tmp_his_data.Weight)
        Return weight
    End Function


#End Region

#End Region

End Class
