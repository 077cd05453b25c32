' Holds three silo fill settings that are exchanged with the controller as one fixed record and
' edited as a three-row grid. CopyData converts the record in either direction. The grid lists
' minimum fill, fill detection and resume time, with the weights converted to and from display
' units. ValueValidation keeps each value in range and keeps fill detection no larger than minimum
' fill, restoring the last accepted value on a bad entry.
Imports System.Windows.Forms
Imports DalnoMex

Public Class SiloSetting
    Inherits cPlatinumProTable

    Private m_structSiloSetting As FeedBinSetting_Struct
    ''' <summary>
    ''' Field order is the wire order used by CopyData and differs from the grid row order.
    ''' </summary>
    Public Structure FeedBinSetting_Struct
        Dim Resume_Time As Byte '1 bytes, in seconds
        Dim Min_Fill As Single '4 bytes, in gram
        Dim Fill_Detection As Single '4 bytes
    End Structure

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 69
        _ShowColumnsHeader = False
        enable_send_to = True
        ' Size of one record, taken from the structure itself.
        m_intRecordSize = Utilities.sizeof(m_structSiloSetting)
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The whole table is a single record.
        m_intTotalTableDataSize = m_intRecordSize
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' One routine serves both directions; the buffer starts at index 1 and ElementConverterA
        ' moves iByte past each field.
        Dim iByte As Integer = 1
        ElementConverterA(conv_buf, m_structSiloSetting.Resume_Time, data_direction, iByte)
        ElementConverterA(conv_buf, m_structSiloSetting.Min_Fill, data_direction, iByte)
        ElementConverterA(conv_buf, m_structSiloSetting.Fill_Detection, data_direction, iByte)
    End Sub


#Region "Display Table"

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True        
        dg_display.ColumnFormat(1) = "{0:0}"


        Return True
    End Function

#Region "Setups"

    Public Overrides Sub SetRowsAndColsNum()
        ' Rows are 0 minimum fill, 1 fill detection and 2 resume time; column 0 holds the label
        ' and column 1 the value.
        m_intTableTotalRows = 3
        m_intTableTotalColumns = 2
    End Sub

#End Region

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Labels use keys PP_Silo_Set1 to PP_Silo_Set3.
            dg_table.Item(i, 0) = Language("PP_Silo_Set" & (i + 1).ToString)
        Next

        ' Weights are shown in display units, and UpdateStruct converts them back with
        ' WeightToTransmit.
        dg_table.Item(0, 1) = WeightToViewNoFormat(m_structSiloSetting.Min_Fill)
        dg_table.Item(1, 1) = WeightToViewNoFormat(m_structSiloSetting.Fill_Detection)
        dg_table.Item(2, 1) = m_structSiloSetting.Resume_Time



        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_structSiloSetting.Min_Fill = WeightToTransmit(dg_table.Item(0, 1))
        m_structSiloSetting.Fill_Detection = WeightToTransmit(dg_table.Item(1, 1))
        m_structSiloSetting.Resume_Time = dg_table.Item(2, 1)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Int32, col_num As Int32, ByRef dg_table As datagridTable)
        Dim max_val As Object = 0
        Dim min_val As Object = 0
        Dim tmp_val As Object = dg_table.Item(row_num, col_num)


        ' An empty cell restores the last accepted value.
        If dg_table.Item(row_num, col_num).ToString = "" Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If


        ' Entries that are not numeric or that fail CheckMinus are reverted as well.
        If Not CheckMinus(tmp_val) Or Not IsNumeric(tmp_val) Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If


        Select Case row_num
            Case 0 'Min/Max weight in silo
                ' The limits 150 and 2000 pass through WeightToViewNoFormat and are then formatted
                ' without decimals.
                max_val = String.Format("{0:0}", WeightToViewNoFormat(2000))

                min_val = String.Format("{0:0}", WeightToViewNoFormat(150))

                If CheckMinMaxValue(tmp_val, min_val, max_val) Then
                    ' Lowering the minimum fill below the detection weight pulls detection down to
                    ' the same value. Example: detection 500 and a new minimum of 300 give
                    ' detection 300.
                    If (Val(dg_table.Item(row_num, col_num))) < (Val(dg_table.Item(row_num + 1, col_num))) Then
                        dg_table.Item(row_num + 1, col_num) = dg_table.Item(row_num, col_num)
                        help_array(row_num, col_num) = dg_table.Item(row_num, col_num)
                        help_array(row_num + 1, col_num) = dg_table.Item(row_num + 1, col_num)
                        Return
                    Else
                        dg_table.Item(row_num, col_num) = tmp_val
                        help_array(row_num, col_num) = dg_table.Item(row_num, col_num)
                        Return
                    End If
                Else
                    ShowMinMaxMsg(Language("PP_Message5"), min_val, max_val)
                    dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                    Return
                End If
            Case 1 'Min/Max detection weight 
                ' Detection weight may range from 0 up to the current minimum fill.
                max_val = dg_table.Item(row_num - 1, col_num)
                min_val = String.Format("{0:0}", WeightToViewNoFormat(0))
            Case 2
                ' Resume time, held in a byte, is limited to 0 to 60.
                min_val = 0
                max_val = 60

        End Select

       ' A value in range is accepted and becomes the new fallback. Otherwise a message shows the
       ' limits and the old value returns.
       If CheckMinMaxValue(tmp_val, min_val, max_val) Then
            dg_table.Item(row_num, col_num) = tmp_val
            help_array(row_num, col_num) = dg_table.Item(row_num, col_num)
        Else

            ShowMinMaxMsg(Language("PP_Message5"), min_val, max_val)
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)

        End If

    End Sub

#End Region

End Class
