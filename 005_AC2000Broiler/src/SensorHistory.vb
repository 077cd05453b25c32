Imports ZalviNo
Imports DalnoMex
Imports DalnoMex.Utilities

''' <summary>
''' Display sensor histories : temperature in controllers, humadity  on chambers humadity sensor, C02 on acu sensors and 
''' active tunnels
''' </summary>
Public Class SensorHistory
    Inherits HistoryBaseClass

    Public Sub New(TableName As String)

        _ShowColumnsHeader = True
        m_objHistoryRecord = New SensorHistoryRecordData
        ' GrowthDay is not in the controller buffer, so its 2 bytes are left out of the record
        ' size. With four 2-byte fields, 8 - 2 = 6, which matches the three values CopyData reads
        ' per record.
        struct_size = sizeof(m_objHistoryRecord) - 2
        DisposeObject(m_objHistoryRecord)

        m_strListDBTableColumnsNames.AddRange(New String() {"MinimumValue", "AverageValue", "MaximumValue"})
        m_strTableName = TableName

        CreateHistoryDBTable()

        select_last_row = True

        ' This record size is the stride that CopyData uses to advance m_intCurrentPCIndex and to
        ' derive GrowthDay, so it must equal the bytes actually read per record.
        m_intRecordSize = struct_size
    End Sub


    ''' <summary>
    ''' insert a record that was received from the controller into the database. This function can be 
    '''  overrided by the upper class in order to handle the controller specific data handling
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        Dim record As SensorHistoryRecordData = m_objRecordsQueue.Dequeue
        AddDayRecord(record.GrowthDay, record.MinimumValue, record.AverageValue, record.MaximumValue)
    End Sub

    ''' <summary>
    ''' One temperature history record. Only Minimum, Average and Maximum come from the buffer;
    ''' GrowthDay is computed in CopyData. The field order here is not the buffer order.
    ''' </summary>
    Protected Structure SensorHistoryRecordData

        Dim GrowthDay As Short
        Dim AverageValue As Short
        Dim MinimumValue As Short
        Dim MaximumValue As Short


    End Structure

    ''' <summary>
    ''' set the language column names
    ''' </summary>
    Protected Overrides Sub SetLanguageColumnsNames()

        Dim i As Integer

        ' Both lists are cleared first so that repeated calls neither append duplicate names nor
        ' add the table name key twice.
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        For i = 0 To m_strListDBTableColumnsNames.Count - 2
            ' The header key is built from the index, so column N gets the text for key
            ' "Ac2_Temp1_Col" & N, and this list must stay in grid column order.
            m_strListLanguageColumnsNames.Add(Language.Item("Ac2_Temp1_Col" & i))
        Next i

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub
    ''' <summary>
    ''' Initialize the table definitions 
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, _
                                        Optional ByVal RelatedObjects As List(Of Object) = Nothing)


        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Table_Version is read only after the base initialization. The buffer size is the number
        ' of records times the record size, e.g. 500 * 6 = 3000 bytes for version 1 and 299 * 6 =
        ' 1794 bytes by default.
        Select Case Table_Version
            Case 1
                m_intControllersHistoryBufferSizeInBytes = 500 * m_intRecordSize
            Case 2
                m_intControllersHistoryBufferSizeInBytes = 359 * m_intRecordSize


            Case Else
                m_intControllersHistoryBufferSizeInBytes = 299 * m_intRecordSize
        End Select
        CountRecordsOnBuffer()

    End Sub
    ''' <summary>
    ''' Copy the history data from the controllers history data buffer and handle the incoming packets
    ''' </summary>
    ''' <remarks>when data_direction=ToControl functions should copy data from conv_buf into the data structure
    ''' when data_direction=ToRead functions should copy data from the data structure into conv_buf</remarks>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer, byte_index As Integer

        ' Reading starts at byte_index 1 for every block.
        byte_index = 1


        For i = 0 To m_intNofRecordsInBlock - 1

            m_objHistoryRecord = New SensorHistoryRecordData
            ' The calls follow the buffer order (Minimum, Average, Maximum), not the structure's
            ' declaration order. Reordering them would swap the columns.
            ElementConverter(conv_buf, m_objHistoryRecord.MinimumValue, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, m_objHistoryRecord.AverageValue, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, m_objHistoryRecord.MaximumValue, data_direction, byte_index, IsBigEndian)

            m_intCurrentPCIndex += m_intRecordSize
            ' This counts down one record for each record parsed, so it must move together with
            ' m_intCurrentPCIndex.
            m_intTotalNofRecordsToComplete -= 1

            ' This must come after the index is advanced. Starting from index 0, the first record
            ' gets day 6 / 6 = 1 and the third gets 18 / 6 = 3. Moving it above the increment
            ' shifts every day down by one.
            m_objHistoryRecord.GrowthDay = m_intCurrentPCIndex / m_intRecordSize

            m_objRecordsQueue.Enqueue(m_objHistoryRecord)

            DisposeObject(m_objHistoryRecord)
        Next i

    End Sub
    ''' <summary>
    ''' prepare the data grid before displaying the table
    ''' </summary>
    ''' <param name="dg_display">the data grid that is being prepared</param>
    ''' <returns>True on success, else false</returns>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Try
            Dim l As Integer

            For l = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(l) = DataGridViewContentAlignment.MiddleCenter

                ' If there are fewer language names than grid columns, the exception is caught and
                ' the method returns False.
                dg_display.TheDataGrid.Columns(l).HeaderText = m_strListLanguageColumnsNames(l)
            Next l

            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.ReadOnly = True

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' load a chart that represents the table data
    ''' </summary>
    ''' <param name="dg_table">the data grid that we need to present on the chart</param>
    ''' <param name="file_path">the path for saving the chart image when print or save commands are executed</param>
    ''' <param name="form_title">the tab form title</param>
    ''' <returns>True on success, else false</returns>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim LTable As New DataTable

        ' The chart works on a copy, so changes made by the chart do not reach the grid's table.
        LTable = dg_table.GetDataTable.Copy

        m_objChart = New Chart(LTable, form_title, file_path, TableCaption, 7, 0)

        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True

        m_objChart.InitializeChart()

        m_objChart.ShowChart()


        Return True
    End Function

End Class
''' <summary>
''' Display sensor histories : temperature in controllers, humadity  on chambers humadity sensor, C02 on acu sensors and 
''' active tunnels
''' </summary>
Public Class SensorHistory_Ver8_13
    Inherits HistoryBaseClass

    Public Sub New(TableName As String)

        _ShowColumnsHeader = True
        m_objHistoryRecord = New SensorHistoryRecordData
        ' In this layout GrowthDay is part of the buffer, so the whole structure is the record.
        ' Ten 2-byte fields give a 20-byte stride.
        struct_size = sizeof(m_objHistoryRecord)
        DisposeObject(m_objHistoryRecord)

        m_strListDBTableColumnsNames.AddRange(New String() {"MinimumValue", "AverageValue", "MaximumValue"})
        m_strTableName = TableName

        CreateHistoryDBTable()

        select_last_row = True

        m_intRecordSize = struct_size
    End Sub


    ''' <summary>
    ''' insert a record that was received from the controller into the database. This function can be 
    '''  overrided by the upper class in order to handle the controller specific data handling
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        Dim record As SensorHistoryRecordData = m_objRecordsQueue.Dequeue
        AddDayRecord(record.GrowthDay, record.MinimumValue, record.AverageValue, record.MaximumValue)
    End Sub

    ''' <summary>
    ''' One record of this layout. Every field counts toward struct_size, so adding or removing a
    ''' field changes the stride even though only the temperature values are stored.
    ''' </summary>
    Protected Structure SensorHistoryRecordData

        Dim GrowthDay As Short
        Dim AverageValue As Short
        Dim MinimumValue As Short
        Dim MaximumValue As Short

        Dim HumAverageValue As Short
        Dim HumMinimumValue As Short
        Dim HumMaximumValue As Short
        Dim CO2AverageValue As Short
        Dim CO2MinimumValue As Short
        Dim CO2MaximumValue As Short

    End Structure

    ''' <summary>
    ''' set the language column names
    ''' </summary>
    Protected Overrides Sub SetLanguageColumnsNames()

        Dim i As Integer

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        For i = 0 To m_strListDBTableColumnsNames.Count - 2
            m_strListLanguageColumnsNames.Add(Language.Item("Ac2_Temp1_Col" & i))
        Next i

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub
    ''' <summary>
    ''' Initialize the table definitions 
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, _
                                        Optional ByVal RelatedObjects As List(Of Object) = Nothing)


        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Here the size does not depend on Table_Version: 299 * 20 = 5980 bytes.
        m_intControllersHistoryBufferSizeInBytes = 299 * m_intRecordSize
        CountRecordsOnBuffer()

    End Sub
    ''' <summary>
    ''' Copy the history data from the controllers history data buffer and handle the incoming packets
    ''' </summary>
    ''' <remarks>when data_direction=ToControl functions should copy data from conv_buf into the data structure
    ''' when data_direction=ToRead functions should copy data from the data structure into conv_buf</remarks>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer, byte_index As Integer

        byte_index = 1
        Dim dump As Short

        For i = 0 To m_intNofRecordsInBlock - 1

            m_objHistoryRecord = New SensorHistoryRecordData
            ' GrowthDay is read from the buffer here instead of being derived from the index, so
            ' it comes first, before the temperature values.
            ElementConverter(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, byte_index, IsBigEndian)

            ElementConverter(conv_buf, m_objHistoryRecord.MinimumValue, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, m_objHistoryRecord.AverageValue, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, m_objHistoryRecord.MaximumValue, data_direction, byte_index, IsBigEndian)

            ' The six humidity and CO2 values are read into dump only to step past them, so the
            ' next record starts at the right offset. Removing these calls would misalign every
            ' following record.
            ElementConverter(conv_buf, dump, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, dump, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, dump, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, dump, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, dump, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, dump, data_direction, byte_index, IsBigEndian)


            m_intCurrentPCIndex += m_intRecordSize
            m_intTotalNofRecordsToComplete -= 1
            ' Unlike the other layouts, this one has no GrowthDay computation after the index
            ' update; the day comes from the buffer.
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)

            DisposeObject(m_objHistoryRecord)
        Next i

    End Sub
    ''' <summary>
    ''' prepare the data grid before displaying the table
    ''' </summary>
    ''' <param name="dg_display">the data grid that is being prepared</param>
    ''' <returns>True on success, else false</returns>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Try
            Dim l As Integer

            For l = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(l) = DataGridViewContentAlignment.MiddleCenter

                dg_display.TheDataGrid.Columns(l).HeaderText = m_strListLanguageColumnsNames(l)
            Next l

            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.ReadOnly = True

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' load a chart that represents the table data
    ''' </summary>
    ''' <param name="dg_table">the data grid that we need to present on the chart</param>
    ''' <param name="file_path">the path for saving the chart image when print or save commands are executed</param>
    ''' <param name="form_title">the tab form title</param>
    ''' <returns>True on success, else false</returns>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim LTable As New DataTable

        LTable = dg_table.GetDataTable.Copy

        m_objChart = New Chart(LTable, form_title, file_path, TableCaption, 7, 0)

        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True

        m_objChart.InitializeChart()

        m_objChart.ShowChart()


        Return True
    End Function

End Class


''' <summary>
''' Display sensor histories : temperature in controllers, humadity  on chambers humadity sensor, C02 on acu sensors and 
''' active tunnels
''' </summary>
Public Class SensorHumidity_Co2_History
    Inherits HistoryBaseClass

    Public Sub New(TableName As String)

        _ShowColumnsHeader = True
        m_objHistoryRecord = New SensorHistoryRecordData
        ' As in SensorHistory, GrowthDay is excluded: seven 2-byte fields give 14 - 2 = 12 bytes,
        ' matching the six values read per record.
        struct_size = sizeof(m_objHistoryRecord) - 2
        DisposeObject(m_objHistoryRecord)

        ' The order of these DB columns must match the order of the language keys
        ' "Ac2_Hum_CO2_Col" & N used for the grid headers.
        m_strListDBTableColumnsNames.AddRange(New String() {"Hum_MinimumValue", "Hum_AverageValue", "Hum_MaximumValue", _
                                                            "CO2_MinimumValue", "CO2_AverageValue", "CO2_MaximumValue"})
        m_strTableName = TableName

        CreateHistoryDBTable()

        select_last_row = True

        m_intRecordSize = struct_size
    End Sub


    ''' <summary>
    ''' insert a record that was received from the controller into the database. This function can be 
    '''  overrided by the upper class in order to handle the controller specific data handling
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        Dim record As SensorHistoryRecordData = m_objRecordsQueue.Dequeue
        AddDayRecord(record.GrowthDay, record.HumMinimumValue, record.HumAverageValue, record.HumMaximumValue, record.CO2MinimumValue, record.CO2AverageValue, record.CO2MaximumValue)
    End Sub

    ''' <summary>
    ''' One humidity and CO2 record. GrowthDay is derived in CopyData; the other six fields are read
    ''' from the buffer in Minimum, Average, Maximum order per sensor.
    ''' </summary>
    Protected Structure SensorHistoryRecordData

        Dim GrowthDay As Short

        Dim HumAverageValue As Short
        Dim HumMinimumValue As Short
        Dim HumMaximumValue As Short
        Dim CO2AverageValue As Short
        Dim CO2MinimumValue As Short
        Dim CO2MaximumValue As Short

    End Structure

    ''' <summary>
    ''' set the language column names
    ''' </summary>
    Protected Overrides Sub SetLanguageColumnsNames()

        Dim i As Integer

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        For i = 0 To m_strListDBTableColumnsNames.Count - 2
            m_strListLanguageColumnsNames.Add(Language.Item("Ac2_Hum_CO2_Col" & i))
        Next i

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub
    ''' <summary>
    ''' Initialize the table definitions 
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, _
                                        Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' 299 * 12 = 3588 bytes, independent of Table_Version.
        m_intControllersHistoryBufferSizeInBytes = 299 * m_intRecordSize
        CountRecordsOnBuffer()
    End Sub
    ''' <summary>
    ''' Copy the history data from the controllers history data buffer and handle the incoming packets
    ''' </summary>
    ''' <remarks>when data_direction=ToControl functions should copy data from conv_buf into the data structure
    ''' when data_direction=ToRead functions should copy data from the data structure into conv_buf</remarks>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer, byte_index As Integer

        byte_index = 1


        For i = 0 To m_intNofRecordsInBlock - 1

            m_objHistoryRecord = New SensorHistoryRecordData
            ' Humidity is read before CO2 and Minimum before Average. The buffer order differs
            ' from the declaration order in SensorHistoryRecordData.
            ElementConverter(conv_buf, m_objHistoryRecord.HumMinimumValue, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, m_objHistoryRecord.HumAverageValue, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, m_objHistoryRecord.HumMaximumValue, data_direction, byte_index, IsBigEndian)

            ElementConverter(conv_buf, m_objHistoryRecord.CO2MinimumValue, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, m_objHistoryRecord.CO2AverageValue, data_direction, byte_index, IsBigEndian)
            ElementConverter(conv_buf, m_objHistoryRecord.CO2MaximumValue, data_direction, byte_index, IsBigEndian)

            m_intCurrentPCIndex += m_intRecordSize
            m_intTotalNofRecordsToComplete -= 1

            ' As in SensorHistory, this is computed after the index advances, so with a 12-byte
            ' stride the first record from index 0 gets day 12 / 12 = 1.
            m_objHistoryRecord.GrowthDay = m_intCurrentPCIndex / m_intRecordSize

            m_objRecordsQueue.Enqueue(m_objHistoryRecord)

            DisposeObject(m_objHistoryRecord)
        Next i

    End Sub
    ''' <summary>
    ''' prepare the data grid before displaying the table
    ''' </summary>
    ''' <param name="dg_display">the data grid that is being prepared</param>
    ''' <returns>True on success, else false</returns>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Try
            Dim l As Integer

            For l = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(l) = DataGridViewContentAlignment.MiddleCenter

                dg_display.TheDataGrid.Columns(l).HeaderText = m_strListLanguageColumnsNames(l)
            Next l

            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.ReadOnly = True

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' This builds and shows the chart from a copy of the grid's table. It always returns True.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim LTable As New DataTable

        LTable = dg_table.GetDataTable.Copy

        m_objChart = New Chart(LTable, form_title, file_path, TableCaption, 3, 0)

        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True

        m_objChart.InitializeChart()

        m_objChart.ShowChart()


        Return True
    End Function

End Class
