' Holds one record of water, feed and auger relay states, water and feed quantities, a feed cycle
' and, from table version 3 on, two WOD pressure values, and moves it between the byte buffer
' conv_buf and a three-column display grid. InitializeTable must run first: it loads the two
' status strings, picks how many water and feed entries are read, sizes the arrays and sets the
' record size. CopyData then chooses one of three byte layouts by table version, each walking
' conv_buf with a single running offset. SetRowsAndColsNum, PrepareGridForDisplay and
' ConvertDataFromStructureToDataTable lay the record out as device rows, then cycle rows, then
' pressure rows for later versions.
Imports DalnoMex
Imports ZalviNo

Public Class HK_WaterAndFeed
    Inherits cPlatinumProTable

    ''' <summary>
    ''' In-memory form of the record; the byte order on the buffer is set by the CopyDataVer
    ''' methods, not by the field order here.
    ''' </summary>
    Protected Structure HK_WaterAndFeedStruct
        Public Cycle As Byte
        Public CycleSize As Byte
        Public CycleDay As Byte

        ''' <summary>
        ''' Relay states are signed so that a buffer byte of 255 can be held as -1; the display adds
        ''' 1 to use the value as an index into the status strings.
        ''' </summary>
        Public WaterRelay() As SByte
        Public FeedRelay() As SByte
        Public AugerRelay() As SByte

        ''' <summary>
        ''' Quantities exist only for water and feed; augers have a relay state but no quantity.
        ''' </summary>
        Public WaterQty() As Integer
        Public FeedQty() As Integer
        ''' <summary>
        ''' The two pressures are read and written only by the version 3 layout and shown only when
        ''' Table_Version is above 2.
        ''' </summary>
        Public WOD_Req_Pressure As UInt32
        Public WOD_Cur_Pressure As UInt32

        ''' <summary>
        ''' WaterQty is sized like WaterRelay and FeedQty like FeedRelay, so the same loop bound can
        ''' index both arrays of a pair.
        ''' </summary>
        Public Sub New(ByVal TotalWaters As Integer, ByVal TotalFeeds As Integer, ByVal TotalAugers As Integer)
            ' A total of 0 gives an empty array.
            ReDim WaterRelay(TotalWaters - 1)
            ReDim FeedRelay(TotalFeeds - 1)
            ReDim AugerRelay(TotalAugers - 1)
            ReDim WaterQty(TotalWaters - 1)
            ReDim FeedQty(TotalFeeds - 1)
        End Sub
    End Structure

    Protected m_structHK As HK_WaterAndFeedStruct
    ''' <summary>
    ''' Filled by InitializeTable with two strings: index 0 for relay value -1 and index 1 for relay
    ''' value 0.
    ''' </summary>
    Protected m_listStrStatusDisplay As List(Of String)

    Protected Const WEEK As Byte = 6

    Protected m_strListWaterMultiLang As List(Of String)
    Protected m_strListFeedMultiLang As List(Of String)
    Protected m_strListAugerMultiLang As List(Of String)

    ''' <summary>
    ''' These counts size the water and feed arrays and bound the version 3 water and feed loops;
    ''' they can differ from the device group counts the other layouts and the grid use.
    ''' </summary>
    Protected MAX_FEEDER_FOR_READING_DATA As Byte
    Protected MAX_WATER_FOR_READING_DATA As Byte


    ''' <summary>
    ''' Example of the sizing: with memory version 18 or 19 the arrays get 4 water and 10 feed
    ''' entries whatever the controller type.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_listStrStatusDisplay.Add(Language("PP_On_Off0"))
        m_listStrStatusDisplay.Add(Language("PP_On_Off1"))

        ' A default structure has no arrays; the sized one is built below once the counts are
        ' known.
        m_structHK = New HK_WaterAndFeedStruct

        ' Memory versions up to 17 take both counts from the device groups; 18 and 19 use fixed
        ' counts.
        Select Case m_intMemoryVersion
            Case 0 To 17
                MAX_WATER_FOR_READING_DATA = m_objDevicesGroupsManager.MaxDevicesInGroup("Water", TypeOfIO.Relay)
                MAX_FEEDER_FOR_READING_DATA = m_objDevicesGroupsManager.MaxDevicesInGroup("Feed", TypeOfIO.Relay)

            Case 18 To 19
                MAX_FEEDER_FOR_READING_DATA = 10
                MAX_WATER_FOR_READING_DATA = 4

            ' For later memory versions the feeder count is fixed at 10, and the water count comes
            ' from the device group only for the listed controller types, else 4.
            Case Else
                Select Case m_enumPlatinumType
                    Case ControllerType.em_PlatinumPro_TS_HK, ControllerType.em_PlatinumPro_HK_TS, _
                         ControllerType.em_PlatinumPro_HK_BD_TS, ControllerType.em_PlatinumPro_HK_RGF_TS, _
                         ControllerType.em_PlatinumPro_BD_TS, ControllerType.em_PlatinumPro_BD_HK_TS, _
                         ControllerType.em_PlatinumPro_HK_TS_Bakery, _
                         ControllerType.em_PlatinumPro_HK_TS_BD_Bakery, ControllerType.em_PlatinumPro_HK_TS_RGF_Bakery, _
                         ControllerType.em_PlatinumPlus_HK_TS
                        MAX_WATER_FOR_READING_DATA = m_objDevicesGroupsManager.MaxDevicesInGroup("Water", TypeOfIO.Relay)
                    Case Else
                        MAX_WATER_FOR_READING_DATA = 4
                End Select
                MAX_FEEDER_FOR_READING_DATA = 10
        End Select

        m_structHK = New HK_WaterAndFeedStruct(MAX_WATER_FOR_READING_DATA, MAX_FEEDER_FOR_READING_DATA, _
                    m_objDevicesGroupsManager.MaxDevicesInGroup("Auger", TypeOfIO.Relay))

        ' Table versions 1 and 2 carry no pressures, so the size of the two pressure fields is
        ' taken off the record size.
        Select Case Table_Version
            Case 1, 2
                struct_size = Utilities.sizeof(m_structHK) - (Utilities.sizeof(m_structHK.WOD_Cur_Pressure) + _
                                                               Utilities.sizeof(m_structHK.WOD_Req_Pressure))
            Case Else
                struct_size = Utilities.sizeof(m_structHK)
        End Select
        ' The table holds a single record, so the total data size equals the record size.
        m_intRecordSize = struct_size
        m_intTotalTableDataSize = m_intRecordSize
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                ' A version 1 table on memory version 3 uses the version 2 byte layout.
                If MemoryVersion = 3 Then
                    CopyDataVer2(data_direction)
                Else
                    CopyDataVer1(data_direction)
                End If

            Case 2
                CopyDataVer2(data_direction)

            Case 3, 4
                CopyDataVer3(data_direction)


        End Select
    End Sub

    ''' <summary>
    ''' Layout: cycle, cycle size and cycle day first, then water, feed and auger relay bytes, one
    ''' spare byte, then water and feed quantities; pressures are not carried.
    ''' </summary>
    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim counter As Integer

        Dim byte_val As Byte
        ' The running offset starts at 1 and is passed to every converter call, so the order of
        ' calls is the byte layout and any reordering shifts every later field.
        Dim inside_array_ptr As Integer = 1

        Utilities.ElementConverterA(conv_buf, m_structHK.Cycle, data_direction, inside_array_ptr)
        Utilities.ElementConverterA(conv_buf, m_structHK.CycleSize, data_direction, inside_array_ptr)
        Utilities.ElementConverterA(conv_buf, m_structHK.CycleDay, data_direction, inside_array_ptr)

        ' Each relay is one byte; 255 is stored as -1, any other value is kept as is.
        For counter = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Water", TypeOfIO.Relay) - 1
            Utilities.ElementConverterA(conv_buf, byte_val, data_direction, inside_array_ptr)
            If byte_val = 255 Then
                m_structHK.WaterRelay(counter) = -1
            Else
                m_structHK.WaterRelay(counter) = byte_val
            End If
        Next

        For counter = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Feed", TypeOfIO.Relay) - 1
            Utilities.ElementConverterA(conv_buf, byte_val, data_direction, inside_array_ptr)
            If byte_val = 255 Then
                m_structHK.FeedRelay(counter) = -1
            Else
                m_structHK.FeedRelay(counter) = byte_val
            End If
        Next

        For counter = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Auger", TypeOfIO.Relay) - 1
            Utilities.ElementConverterA(conv_buf, byte_val, data_direction, inside_array_ptr)
            If byte_val = 255 Then
                m_structHK.AugerRelay(counter) = -1
            Else
                m_structHK.AugerRelay(counter) = byte_val
            End If
        Next

        ' One byte after the auger relays is passed through byte_val and not stored, keeping the
        ' offset aligned for the quantities that follow.
        Utilities.ElementConverterA(conv_buf, byte_val, data_direction, inside_array_ptr)

        '*******NO USE IN QTY*************
        For counter = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Water", TypeOfIO.Relay) - 1
            Utilities.ElementConverterA(conv_buf, m_structHK.WaterQty(counter), data_direction, inside_array_ptr)
        Next

        For counter = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Feed", TypeOfIO.Relay) - 1
            Utilities.ElementConverterA(conv_buf, m_structHK.FeedQty(counter), data_direction, inside_array_ptr)
        Next
    End Sub

    ''' <summary>
    ''' Layout: water and feed quantities, then water, feed and auger relay bytes, then the three
    ''' cycle bytes; pressures are not carried.
    ''' </summary>
    Public Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Dim counter As Integer
        Dim inside_array_ptr As Integer = 1
        Dim byte_val As Byte

        For counter = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Water", TypeOfIO.Relay) - 1
            Utilities.ElementConverterA(conv_buf, m_structHK.WaterQty(counter), data_direction, inside_array_ptr)
        Next

        For counter = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Feed", TypeOfIO.Relay) - 1
            Utilities.ElementConverterA(conv_buf, m_structHK.FeedQty(counter), data_direction, inside_array_ptr)
        Next

        For counter = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Water", TypeOfIO.Relay) - 1
            Utilities.ElementConverterA(conv_buf, byte_val, data_direction, inside_array_ptr)
            If byte_val = 255 Then
                m_structHK.WaterRelay(counter) = -1
            Else
                m_structHK.WaterRelay(counter) = byte_val
            End If
        Next

        For counter = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Feed", TypeOfIO.Relay) - 1
            Utilities.ElementConverterA(conv_buf, byte_val, data_direction, inside_array_ptr)
            If byte_val = 255 Then
                m_structHK.FeedRelay(counter) = -1
            Else
                m_structHK.FeedRelay(counter) = byte_val
            End If
        Next

        For counter = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Auger", TypeOfIO.Relay) - 1
            Utilities.ElementConverterA(conv_buf, byte_val, data_direction, inside_array_ptr)
            If byte_val = 255 Then
                m_structHK.AugerRelay(counter) = -1
            Else
                m_structHK.AugerRelay(counter) = byte_val
            End If
        Next

        Utilities.ElementConverterA(conv_buf, m_structHK.Cycle, data_direction, inside_array_ptr)
        Utilities.ElementConverterA(conv_buf, m_structHK.CycleSize, data_direction, inside_array_ptr)
        Utilities.ElementConverterA(conv_buf, m_structHK.CycleDay, data_direction, inside_array_ptr)
    End Sub

    ''' <summary>
    ''' Layout: request and current pressure first, then the version 2 order of quantities, relays
    ''' and cycle bytes.
    ''' </summary>
    Public Sub CopyDataVer3(ByVal data_direction As DataDirection)
        Dim counter As Integer
        Dim inside_array_ptr As Integer = 1
        Dim byte_val As Byte

        Utilities.ElementConverterA(conv_buf, m_structHK.WOD_Req_Pressure, data_direction, inside_array_ptr)
        Utilities.ElementConverterA(conv_buf, m_structHK.WOD_Cur_Pressure, data_direction, inside_array_ptr)

        ' Water and feed loops here are bounded by the reading counts from InitializeTable, which
        ' match the array sizes; the auger loop still uses the device group count.
        For counter = 0 To MAX_WATER_FOR_READING_DATA - 1
            Utilities.ElementConverterA(conv_buf, m_structHK.WaterQty(counter), data_direction, inside_array_ptr)
        Next

        For counter = 0 To MAX_FEEDER_FOR_READING_DATA - 1
            Utilities.ElementConverterA(conv_buf, m_structHK.FeedQty(counter), data_direction, inside_array_ptr)
        Next

        For counter = 0 To MAX_WATER_FOR_READING_DATA - 1
            Utilities.ElementConverterA(conv_buf, byte_val, data_direction, inside_array_ptr)
            If byte_val = 255 Then
                m_structHK.WaterRelay(counter) = -1
            Else
                m_structHK.WaterRelay(counter) = byte_val
            End If
        Next

        For counter = 0 To MAX_FEEDER_FOR_READING_DATA - 1
            Utilities.ElementConverterA(conv_buf, byte_val, data_direction, inside_array_ptr)
            If byte_val = 255 Then
                m_structHK.FeedRelay(counter) = -1
            Else
                m_structHK.FeedRelay(counter) = byte_val
            End If
        Next

        For counter = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Auger", TypeOfIO.Relay) - 1
            Utilities.ElementConverterA(conv_buf, byte_val, data_direction, inside_array_ptr)
            If byte_val = 255 Then
                m_structHK.AugerRelay(counter) = -1
            Else
                m_structHK.AugerRelay(counter) = byte_val
            End If
        Next

        Utilities.ElementConverterA(conv_buf, m_structHK.Cycle, data_direction, inside_array_ptr)
        Utilities.ElementConverterA(conv_buf, m_structHK.CycleSize, data_direction, inside_array_ptr)
        Utilities.ElementConverterA(conv_buf, m_structHK.CycleDay, data_direction, inside_array_ptr)
    End Sub

    ''' <summary>
    ''' Columns 1 and 2 are centred and the grid is read-only; the three headers are function,
    ''' status and quantity.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Function")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Status")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("Qty")

        ' The row marked as a header sits at index water count plus feed count plus 2; for example
        ' 4 water and 10 feed relays mark row 16.
        dg_display.SetRowAsHeader(m_objDevicesGroupsManager.MaxDevicesInGroup("Water", TypeOfIO.Relay) + 1 + _
                                  m_objDevicesGroupsManager.MaxDevicesInGroup("Feed", TypeOfIO.Relay) + 1, 0)

        Return True
    End Function

    ''' <summary>
    ''' Rows are one per water, feed and auger relay, plus three cycle rows, plus two pressure rows
    ''' after version 2; for example 4, 10 and 2 relays give 19 rows for version 1 or 2 and 21
    ''' otherwise.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 3
        Select Case Table_Version
            Case 1, 2
                Me.m_intTableTotalRows = m_objDevicesGroupsManager.MaxDevicesInGroup("Water", TypeOfIO.Relay) + _
                            (m_objDevicesGroupsManager.MaxDevicesInGroup("Feed", TypeOfIO.Relay) + m_objDevicesGroupsManager.MaxDevicesInGroup("Auger", TypeOfIO.Relay) + 3)

            Case Else
                Me.m_intTableTotalRows = m_objDevicesGroupsManager.MaxDevicesInGroup("Water", TypeOfIO.Relay) + _
                            m_objDevicesGroupsManager.MaxDevicesInGroup("Feed", TypeOfIO.Relay) + m_objDevicesGroupsManager.MaxDevicesInGroup("Auger", TypeOfIO.Relay) + 5

        End Select
    End Sub

    ''' <summary>
    ''' Writes the device rows in the order water, feed, auger, then the cycle rows and, for
    ''' Table_Version above 2, the pressure rows, with current_row carried from one block into the
    ''' next.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim current_row As Integer
        Dim inner_counter As Byte
        Dim inner_table_counter As Integer = 0

        ' The name lists are rebuilt on every call so each list index matches the running device
        ' number of its block.
        m_strListWaterMultiLang.Clear()
        m_strListFeedMultiLang.Clear()
        m_strListAugerMultiLang.Clear()

        inner_counter = 0
        ' The label is the translated word followed by the device number, since + binds tighter
        ' than &; the first water relay gets the word followed by 1.
        For current_row = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("Water", TypeOfIO.Relay) - 1
            m_strListWaterMultiLang.Add(Language("PP_WATER") & inner_counter + 1)

            dg_table(current_row, 0, -1) = m_strListWaterMultiLang(inner_counter)
            ' Status index is relay value plus 1: a stored -1 (buffer byte 255) picks entry 0 and
            ' a stored 0 picks entry 1.
            dg_table(current_row, 1, -1) = m_listStrStatusDisplay(m_structHK.WaterRelay(inner_table_counter) + 1)
            dg_table(current_row, 2, -1) = String.Format("{0:0}", m_structHK.WaterQty(inner_table_counter))

            inner_table_counter += 1
            inner_counter += 1
        Next

        inner_table_counter = 0
        inner_counter = 0
        ' After the previous For loop current_row holds one past its last row, so this block
        ' starts right below it; with 4 water relays the first feed row is 4, and with no water
        ' relays it is 0.
        For current_row = current_row To current_row + m_objDevicesGroupsManager.MaxDevicesInGroup("Feed", TypeOfIO.Relay) - 1
            m_strListFeedMultiLang.Add(Language("PP_FEED") & inner_counter + 1)

            dg_table(current_row, 0, -1) = m_strListFeedMultiLang(inner_counter)
            dg_table(current_row, 1, -1) = m_listStrStatusDisplay(m_structHK.FeedRelay(inner_table_counter) + 1)
            ' Feed quantities go through WeightToViewNoFormat before formatting, while water
            ' quantities are shown as stored.
            dg_table(current_row, 2, -1) = String.Format("{0:0}", WeightToViewNoFormat(m_structHK.FeedQty(inner_table_counter)))

            inner_table_counter += 1
            inner_counter += 1
        Next

        inner_table_counter = 0
        inner_counter = 0
        ' Auger rows show only a status; the quantity column gets a placeholder.
        For current_row = current_row To current_row + m_objDevicesGroupsManager.MaxDevicesInGroup("Auger", TypeOfIO.Relay) - 1
            m_strListAugerMultiLang.Add(Language("PP_AUGER") & inner_counter + 1)

            dg_table(current_row, 0, -1) = m_strListAugerMultiLang(inner_counter)
            dg_table(current_row, 1, -1) = m_listStrStatusDisplay(m_structHK.AugerRelay(inner_table_counter) + 1)
            dg_table(current_row, 2, -1) = "- - -"

            inner_table_counter += 1
            inner_counter += 1
        Next


        inner_table_counter = 0


        ' The first two rows after the devices hold labels only; the third cell's call to
        ' Utilities.increase moves current_row on to the next row.
        dg_table(current_row, 0, -1) = Language("PP_Feed")
        dg_table(current_row, 1, -1) = Language("PP_Cycle")
        dg_table(Utilities.increase(current_row), 2, -1) = Language("PP_Status")

        dg_table(current_row, 0, -1) = Language("PP_Status")
        dg_table(current_row, 1, -1) = Language("PP_Feed") + " " + Language("PP_Day")
        dg_table(Utilities.increase(current_row), 2, -1) = Language("PP_Cycle")
        ' The translation key is built by appending the Cycle byte to the prefix, so each Cycle
        ' value needs its own key.
        dg_table(current_row, 0, -1) = Language("PP_Yes_No" & m_structHK.Cycle)

        ' A cycle size equal to WEEK shows a translated day name; size 0 shows no day and the none
        ' text; any other size shows the raw day and the size plus 1, so a size of 2 shows 3.
        If m_structHK.CycleSize = WEEK Then
            dg_table(current_row, 1, -1) = Language("PP_Time_Date_Day" & m_structHK.CycleDay)
            dg_table(Utilities.increase(current_row), 2, -1) = Language("Skip_A_Day_Options_Week")
        ElseIf m_structHK.CycleSize = 0 Then
            dg_table(current_row, 1, -1) = ""
            dg_table(Utilities.increase(current_row), 2, -1) = Language("PP_NONE")
        Else
            dg_table(current_row, 1, -1) = m_structHK.CycleDay
            dg_table(Utilities.increase(current_row), 2, -1) = m_structHK.CycleSize + 1
        End If

        ' Pressure rows are added only for tables that carry pressures, matching the two extra
        ' rows counted in SetRowsAndColsNum.
        If (Table_Version > 2) Then
            dg_table(current_row, 0, -1) = Language("PP_WOD_Request")
            dg_table(current_row, 1, -1) = PressureToView(m_structHK.WOD_Req_Pressure)
            dg_table(Utilities.increase(current_row), 2, -1) = "- - -"

            dg_table(current_row, 0, -1) = Language("PP_WOD_Current")
            dg_table(current_row, 1, -1) = PressureToView(m_structHK.WOD_Cur_Pressure)
            dg_table(current_row, 2, -1) = "- - -"
        End If

    End Sub
End Class
