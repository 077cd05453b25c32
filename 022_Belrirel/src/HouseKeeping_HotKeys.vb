''' <summary>
''' Builds read-only screens that show housekeeping readings as two-column label/value grids and
''' 24-row hourly consumption tables. Each table class follows the same base-class cycle:
''' SetRowsAndColsNum fixes the grid size, PrepareGridForDisplay styles it, CopyData moves fields
''' between the record and conv_buf, and ConvertDataFromStructureToDataTable writes display strings
''' into the cells. Row labels and headers are localized through Language.Item keys made from a
''' prefix plus a row or column index. The weather and consumption tables only act when
''' Table_Version is 1; for any other version their copy and fill methods do nothing. The two
''' consumption tables share the Last24 layout and differ only in which of its two blocks they
''' display.
''' </summary>
Public Class HK_NaturalStatus : Inherits SolnoLio.cTable
    Private m_objHotKeyFlag As HotKeyFlag
    Private m_objHotKeys As HotKeys

    Public Sub New()
        _ShowColumnsHeader = True
    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Related objects are matched by runtime type name, so a subclass or any other type is
        ' ignored; if no object of a type is supplied, its field stays Nothing and ReadData and
        ' CopyData will fail on it.
        For i As Int32 = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(i).GetType().Name
                Case "HotKeyFlag"
                    m_objHotKeyFlag = _RelatedObjects.Item(i)
                Case "HotKeys"
                    m_objHotKeys = _RelatedObjects.Item(i)
            End Select
        Next
    End Sub
    Public Overrides Function ReadData(Primary As Byte, offset As UInt16) As Boolean
        ' The flag is set before the flag object is read, then copied in the Read direction, and
        ' only after that does this table transmit and the hot keys get read; the result is True
        ' whatever those calls do.
        m_objHotKeyFlag.flag = 1
        m_objHotKeyFlag.ReadData(Primary, offset)
        m_objHotKeyFlag.CopyData(DalnoMex.DataDirection.Read)
        ' Transmits with offset 0 rather than the caller's offset, which is passed only to the two
        ' related objects.
        MyBase.TransmitData(Primary, 0)

        m_objHotKeys.ReadData(Primary, offset)

        Return True
    End Function
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        ' Copying is delegated wholly to the hot keys object; the flag object is copied only
        ' inside ReadData.
        m_objHotKeys.CopyData(data_direction)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        ' The header key uses suffix 6, one past the six row-label keys 0 to 5 used in
        ' ConvertDataFromStructureToDataTable.
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PPE_HK_Natural_Status6")

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 6
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        For i As Int32 = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language.Item("PPE_HK_Natural_Status" & i)
        Next
        ' Min_Vent items 2 and 3 are shown as whole percentages; CInt rounds half to even, so 12.5
        ' shows as "12%" and 13.5 as "14%". Items 0, 1, 4 and 5 are shown unconverted.
        dg_table(0, 1) = CInt(m_objHotKeys.hot_keys.Min_Vent(2)) & "%"
        dg_table(1, 1) = CInt(m_objHotKeys.hot_keys.Min_Vent(3)) & "%"
        dg_table(2, 1) = m_objHotKeys.hot_keys.Min_Vent(0)
        dg_table(3, 1) = m_objHotKeys.hot_keys.Min_Vent(1)
        dg_table(4, 1) = m_objHotKeys.hot_keys.Min_Vent(4)
        dg_table(5, 1) = m_objHotKeys.hot_keys.Min_Vent(5)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub

End Class

Public Class HK_SensorOutScreen : Inherits MainScreen
    Private m_objMainScreen As MainScreen

    Public Sub New()
        _ShowColumnsHeader = False
    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 6
    End Sub
    ''' <summary>
    ''' Each reading is checked against its own sentinel value, and a match shows "- - -" instead of
    ''' a converted number.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        For i As Int32 = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language.Item("PPE_HK_SensorOutScreen" & i)
        Next

        If v.OutTemp = 10000 Then
            dg_table(0, 1) = "- - -"
        Else
            dg_table(0, 1) = TempToView_Int(v.OutTemp)
        End If

        If v.Hum_Sensors(1) = -10 Then
            dg_table(1, 1) = "- - -"
        Else
            ' The stored value holds one decimal place as an integer, so 653 shows as "65.3".
            dg_table(1, 1) = String.Format("{0:0.0}", v.Hum_Sensors(1) / Math.Pow(10, 1))
        End If

        If v.Wind_Dir = -1 Then
            dg_table(2, 1) = "- - -"
        Else
            dg_table(2, 1) = v.Wind_Dir
        End If

        If v.Wind_Speed = -10 Then
            dg_table(3, 1) = "- - -"
        Else
            ' Wind speed is scaled by ten before WindSpeedViewOld converts it, so 42 is passed on
            ' as 4.2.
            dg_table(3, 1) = WindSpeedViewOld(v.Wind_Speed / Math.Pow(10, 1))
        End If

        If v.Rain_Flow = -10 Then
            dg_table(4, 1) = "- - -"
        Else
            dg_table(4, 1) = String.Format("{0:0.0}", v.Rain_Flow / Math.Pow(10, 1))
        End If

        If v.Rain = 255 Then
            dg_table(5, 1) = "- - -"
        Else
            ' The rain value picks the localized yes/no text by appending it to the key, so it
            ' must be a value that has such a key.
            dg_table(5, 1) = Language.Item("PPE_Combo_Yes_No" & v.Rain)
        End If
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub

End Class

Public Class HK_WeatherStationScreen : Inherits SolnoLio.cTable

    Private weather_screen As HK_WeatherStationScreen_Struct
    Public Sub New()
        ' Command ID 7 selects this table's record when the base class exchanges data.
        m_intTableCommandID = &H7
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' The call order defines the record layout in conv_buf, which is not the display order; moving
    ''' or adding a call shifts every later field.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim data_len As Int32 = 1
        DalnoMex.Utilities.ElementConverter(conv_buf, weather_screen.House_No, data_direction, data_len, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, weather_screen.Rain, data_direction, data_len, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, weather_screen.Rain_Flow, data_direction, data_len, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, weather_screen.Daily_Rain, data_direction, data_len, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, weather_screen.Pressure, data_direction, data_len, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, weather_screen.Radiation, data_direction, data_len, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, weather_screen.Wind_Dir, data_direction, data_len, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, weather_screen.Wind_Speed, data_direction, data_len, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, weather_screen.Humidity, data_direction, data_len, IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, weather_screen.temp, data_direction, data_len, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 10
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub
    ''' <summary>
    ''' A House_No of 0 fills every value cell with the not-available text and leaves the readings
    ''' unshown.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        For i As Int32 = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language.Item("PPE_HK_WeatherStationScreen" & i)
            If weather_screen.House_No = 0 Then
                dg_table(i, 1) = Language.Item("PP_na")
            End If
        Next
        If weather_screen.House_No <> 0 Then
            dg_table(0, 1) = weather_screen.House_No
            ' Temperature is stored in hundredths, so 2345 is passed to TempToView as 23.45.
            dg_table(1, 1) = TempToView(weather_screen.temp / Math.Pow(10, 2), False)
            dg_table(2, 1) = String.Format("{0:0.0}", weather_screen.Humidity / Math.Pow(10, 1))
            ' Rows 3 and 4 hold wind direction and wind speed, the reverse of their order in the
            ' record.
            dg_table(4, 1) = String.Format("{0:0.0}", WindSpeedViewOld(weather_screen.Wind_Speed / Math.Pow(10, 1)))
            dg_table(3, 1) = weather_screen.Wind_Dir
            dg_table(5, 1) = weather_screen.Radiation
            ' Pressure is stored in thousandths and shown with three decimals, so 1013 shows as
            ' "1.013".
            dg_table(6, 1) = String.Format("{0:0.000}", (weather_screen.Pressure / Math.Pow(10, 3)))
            dg_table(7, 1) = String.Format("{0:0.0}", (weather_screen.Rain_Flow / Math.Pow(10, 1)))
            dg_table(8, 1) = String.Format("{0:0.0}", (weather_screen.Daily_Rain / Math.Pow(10, 1)))
            dg_table(9, 1) = Language.Item("PPE_Combo_Yes_No" & weather_screen.Rain)
        End If
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
End Class


''' <summary>
''' Holds two series of 24 hourly values for today and for the previous day; the first index selects
''' the series (0 or 1) and the second the hour slot.
''' </summary>
Structure Last24

    ''' <summary>
    ''' VBFixedArray does not allocate the array, so Today and Last_Day stay Nothing until
    ''' Initialize runs.
    ''' </summary>
    <VBFixedArray(1, 23)> Public Today(,) As Single
    <VBFixedArray(1, 23)> Public Last_Day(,) As Single

    ''' <summary>
    ''' Must run before any copy or display, since both arrays are written and read by index; the
    ''' table constructors call it for each element.
    ''' </summary>
    Sub Initialize()
        ReDim Today(1, 23)
        ReDim Last_Day(1, 23)
    End Sub
End Structure

Public Class HK_WaterConsumption : Inherits SolnoLio.cTable
    ''' <summary>
    ''' Two Last24 blocks are held; this table displays block 0 but copies both, because the record
    ''' carries both blocks.
    ''' </summary>
    Private last(1) As Last24
    Public Sub New()
        m_intTableCommandID = 129
        _ShowColumnsHeader = True
        last(0).Initialize()
        last(1).Initialize()
        m_intRecordSize = 184
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Per block the order is Today series 0, Today series 1, Last_Day series 0, Last_Day series 1,
    ''' 24 values each, then the second block follows; that gives 192 values in all.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim data_len As Int32 = 1

        For k As Int32 = 0 To 1
            For i As Int32 = 0 To 23
                DalnoMex.Utilities.ElementConverter(conv_buf, last(k).Today(0, i), data_direction, data_len, IsBigEndian)
            Next
            For i As Int32 = 0 To 23
                DalnoMex.Utilities.ElementConverter(conv_buf, last(k).Today(1, i), data_direction, data_len, IsBigEndian)
            Next
            For i As Int32 = 0 To 23
                DalnoMex.Utilities.ElementConverter(conv_buf, last(k).Last_Day(0, i), data_direction, data_len, IsBigEndian)
            Next
            For i As Int32 = 0 To 23
                DalnoMex.Utilities.ElementConverter(conv_buf, last(k).Last_Day(1, i), data_direction, data_len, IsBigEndian)
            Next
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True

        ' Relies on SetRowsAndColsNum having set ten columns first; header keys run from suffix 0
        ' to 9.
        For i As Int32 = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Language.Item("PPE_HK_Water_Consumption" & i)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.ColumnHeadersHeight = 35

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 10
        m_intTableTotalRows = 24
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        For i As Int32 = 0 To m_intTableTotalRows - 1
            ' Slot i is labelled as the hour ending at i+1, so row 0 reads "01:00" and row 23
            ' reads "24:00".
            dg_table(i, 0) = String.Format("{0:00}", i + 1) & ":00"
            ' Columns 1 and 2 add both series for the previous day and today, rounded to whole
            ' numbers.
            dg_table(i, 1) = String.Format("{0:0}", last(0).Last_Day(0, i) + last(0).Last_Day(1, i))
            dg_table(i, 2) = String.Format("{0:0}", last(0).Today(0, i) + last(0).Today(1, i))
            If Val(dg_table(i, 1)) <> 0 Then
                ' The change is computed from the rounded totals read back with Val, not the raw
                ' sums; previous 200 and today 250 give (250/200 - 1) × 100 = "25", and a previous
                ' total that rounds to 0, such as 0.4, shows "---".
                dg_table(i, 3) = String.Format("{0:0}", ((Val(dg_table(i, 2)) / Val(dg_table(i, 1))) - 1) * 100)
            Else
                dg_table(i, 3) = "---"
            End If
            dg_table(i, 4) = String.Format("{0:0}", last(0).Last_Day(0, i))
            dg_table(i, 5) = String.Format("{0:0}", last(0).Today(0, i))
            ' Columns 4 to 6 cover series 0 alone and use the unrounded values, so the "---" case
            ' arises only for an exact zero.
            If last(0).Last_Day(0, i) <> 0 Then
                dg_table(i, 6) = String.Format("{0:0}", ((last(0).Today(0, i) / last(0).Last_Day(0, i)) - 1) * 100)
            Else
                dg_table(i, 6) = "---"
            End If
            ' Columns 7 to 9 repeat the same comparison for series 1.
            dg_table(i, 7) = String.Format("{0:0}", last(0).Last_Day(1, i))
            dg_table(i, 8) = String.Format("{0:0}", last(0).Today(1, i))
            If last(0).Last_Day(1, i) <> 0 Then
                dg_table(i, 9) = String.Format("{0:0}", ((last(0).Today(1, i) / last(0).Last_Day(1, i)) - 1) * 100)
            Else
                dg_table(i, 9) = "---"
            End If
        Next
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
End Class


''' <summary>
''' Same record, layout and command ID as the water table, but the grid is filled from block 1 and
''' the headers use the feed key prefix.
''' </summary>
Public Class HK_FeedConsumption : Inherits SolnoLio.cTable
    Private last(1) As Last24
    Public Sub New()
        m_intTableCommandID = 129
        _ShowColumnsHeader = True
        last(0).Initialize()
        last(1).Initialize()
        m_intRecordSize = 184
    End Sub
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Must keep the same order as the water table's copy, since both read the same record layout.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim data_len As Int32 = 1

        For k As Int32 = 0 To 1
            For i As Int32 = 0 To 23
                DalnoMex.Utilities.ElementConverter(conv_buf, last(k).Today(0, i), data_direction, data_len, IsBigEndian)
            Next
            For i As Int32 = 0 To 23
                DalnoMex.Utilities.ElementConverter(conv_buf, last(k).Today(1, i), data_direction, data_len, IsBigEndian)
            Next
            For i As Int32 = 0 To 23
                DalnoMex.Utilities.ElementConverter(conv_buf, last(k).Last_Day(0, i), data_direction, data_len, IsBigEndian)
            Next
            For i As Int32 = 0 To 23
                DalnoMex.Utilities.ElementConverter(conv_buf, last(k).Last_Day(1, i), data_direction, data_len, IsBigEndian)
            Next
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True

        For i As Int32 = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Language.Item("PPE_HK_Feed_Consumption" & i)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.ColumnHeadersHeight = 35

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 10
        m_intTableTotalRows = 24
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        For i As Int32 = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = String.Format("{0:00}", i + 1) & ":00"
            ' Totals and percentage changes follow the water table's rules but read block 1 of the
            ' record.
            dg_table(i, 1) = String.Format("{0:0}", last(1).Last_Day(0, i) + last(1).Last_Day(1, i))
            dg_table(i, 2) = String.Format("{0:0}", last(1).Today(0, i) + last(1).Today(1, i))
            If Val(dg_table(i, 1)) <> 0 Then
                dg_table(i, 3) = String.Format("{0:0}", ((Val(dg_table(i, 2)) / Val(dg_table(i, 1))) - 1) * 100)
            Else
                dg_table(i, 3) = "---"
            End If
            dg_table(i, 4) = String.Format("{0:0}", last(1).Last_Day(0, i))
            dg_table(i, 5) = String.Format("{0:0}", last(1).Today(0, i))
            If last(1).Last_Day(0, i) <> 0 Then
                dg_table(i, 6) = String.Format("{0:0}", ((last(1).Today(0, i) / last(1).Last_Day(0, i)) - 1) * 100)
            Else
                dg_table(i, 6) = "---"
            End If
            dg_table(i, 7) = String.Format("{0:0}", last(1).Last_Day(1, i))
            dg_table(i, 8) = String.Format("{0:0}", last(1).Today(1, i))
            If last(1).Last_Day(1, i) <> 0 Then
                dg_table(i, 9) = String.Format("{0:0}", ((last(1).Today(1, i) / last(1).Last_Day(1, i)) - 1) * 100)
            Else
                dg_table(i, 9) = "---"
            End If
        Next
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
End Class
