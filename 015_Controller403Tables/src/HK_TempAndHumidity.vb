' Holds the controller's temperature, CO2 and humidity readings (command 80) and shows them as a
' two-column, read-only grid of labels and values. CopyData exchanges the fields with the record
' buffer in declaration order, with the brood sensors handled in a loop. InitializeTable clears
' m_boolShowWindChill in Standard_Vent mode. SetRowsAndColsNum and
' ConvertDataFromStructureToDataTable both read that flag, so it must be set before the grid is
' sized and filled. Raw marker values (10000 for temperatures, -1 for CO2, -100 for humidity) are
' shown as "----".
Imports DalnoMex
Imports SolnoLio
Public Class HK_TempAndHumidity
    Inherits cPlatinumTable

    Private Structure HK_TempAndHumidity_Struct
        Dim AvgTemp As Short              ' Average House Temperature
        Dim OutTemp As Short           ' Outside Temperature Sensor
        Dim AtticTemp As Short         ' Attic Temperature Sensor
        Dim TunnelTemp As Short        ' Tunnel Temperature Sensor
        Dim WindChillTemp As Short
        ''' <summary>
        ''' VBFixedArray(3) declares four elements, indices 0 to 3.
        ''' </summary>
        <VBFixedArray(3)>
        Dim BroodTemp() As Short   ' Brood Temperature Sensors #1-4
        Dim CO2 As Short                 ' CO2 Concentration
        Dim InsideRH As Short         ' Inside Relative Humidity Sensor
        Dim OursideRH As Short         ' Outside Relative Humidity Sensor

        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so this one takes an unused
        ''' argument to reach the ReDim; without it BroodTemp stays Nothing and the Length calls in
        ''' CopyData and the display code fail.
        ''' </summary>
        Public Sub New(ByVal dummy As Integer)
            ReDim BroodTemp(3)
        End Sub
    End Structure
    Private m_structHK As HK_TempAndHumidity_Struct

    Sub New()
        Me.m_intTableCommandID = 80
        ' Passing 0 runs the constructor above, so BroodTemp is allocated before sizeof and
        ' CopyData touch it.
        Me.m_structHK = New HK_TempAndHumidity_Struct(0)
        Me.struct_size = DalnoMex.Utilities.sizeof(Me.m_structHK)
        Me.m_intRecordSize = Me.struct_size
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If Me.m_enumVentMode = VentMode.Standard_Vent Then
            m_boolShowWindChill = False
        End If
    End Sub

    ''' <summary>
    ''' True by default; InitializeTable clears it only for Standard_Vent, which removes the
    ''' wind-chill row from both the row count and the grid.
    ''' </summary>
    Protected m_boolShowWindChill As Boolean = True
    Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim data_len As Integer = 1
        ElementConverterA(conv_buf, m_structHK.AvgTemp, data_direction, data_len)
        ElementConverterA(conv_buf, m_structHK.OutTemp, data_direction, data_len)
        ElementConverterA(conv_buf, m_structHK.AtticTemp, data_direction, data_len)
        ElementConverterA(conv_buf, m_structHK.TunnelTemp, data_direction, data_len)
        ' Wind chill is exchanged whether or not its row is shown, so the record layout does not
        ' depend on the flag.
        ElementConverterA(conv_buf, m_structHK.WindChillTemp, data_direction, data_len)
        For i = 0 To m_structHK.BroodTemp.Length - 1
            ElementConverterA(conv_buf, m_structHK.BroodTemp(i), data_direction, data_len)
        Next
        ElementConverterA(conv_buf, m_structHK.CO2, data_direction, data_len)
        ElementConverterA(conv_buf, m_structHK.InsideRH, data_direction, data_len)
        ElementConverterA(conv_buf, m_structHK.OursideRH, data_direction, data_len)
    End Sub 'CopyData

    'Display the table's values on the screen
    Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = ""
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        Return True  'Setup was successful
    End Function

    Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' 13 rows: four temperatures, wind chill, a blank separator, four brood values and three
        ' CO2/humidity rows; without wind chill this gives 12.
        m_intTableTotalRows = 13

        If Not Me.m_boolShowWindChill Then
            m_intTableTotalRows -= 1
        End If
    End Sub

    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim row_index As Integer = 0

        dg_table(increase(row_index), 0) = Language("HK_TempAndRHAvgTemperature")
        dg_table(increase(row_index), 0) = Language("HK_TempAndRHOutTemperature")
        dg_table(increase(row_index), 0) = Language("HK_TempAndRHAtticTemperature")
        dg_table(increase(row_index), 0) = Language("HK_TempAndRHTunnelTemperature")
        If Me.m_boolShowWindChill Then
            dg_table(increase(row_index), 0) = Language("HK_TempAndRHWindChillTemperature")
        End If
        ' Blank separator row; the value pass skips it with a bare increase call, keeping labels
        ' and values on the same rows.
        dg_table(increase(row_index), 0) = ""
        dg_table(increase(row_index), 0) = Language("HK_TempAndRHFullHouseTemperature")
        dg_table(increase(row_index), 0) = Language("HK_TempAndRH1stBroodTemperature")
        dg_table(increase(row_index), 0) = Language("HK_TempAndRH2ndBroodTemperature")
        dg_table(increase(row_index), 0) = Language("HK_TempAndRH3rdBroodTemperature")
        dg_table(increase(row_index), 0) = Language("HK_TempAndRHCO2Level")
        dg_table(increase(row_index), 0) = Language("HK_TempAndRHInsideRH")
        dg_table(increase(row_index), 0) = Language("HK_TempAndRHOutsideRH")

        row_index = 0
        dg_table(increase(row_index), 1) = Me.TempToView_Int(m_structHK.AvgTemp)
        If m_structHK.OutTemp = 10000 Then dg_table(increase(row_index), 1) = "----" Else dg_table(increase(row_index), 1) = Me.TempToView_Int(m_structHK.OutTemp)
        If m_structHK.AtticTemp = 10000 Then dg_table(increase(row_index), 1) = "----" Else dg_table(increase(row_index), 1) = Me.TempToView_Int(m_structHK.AtticTemp)
        If m_structHK.TunnelTemp = 10000 Then dg_table(increase(row_index), 1) = "----" Else dg_table(increase(row_index), 1) = Me.TempToView_Int(m_structHK.TunnelTemp)
        If Me.m_boolShowWindChill Then
            If m_structHK.WindChillTemp = 10000 Then dg_table(increase(row_index), 1) = "----" Else dg_table(increase(row_index), 1) = Me.TempToView_Int(m_structHK.WindChillTemp)
        End If
        increase(row_index)
        ' The four brood readings fall under the full-house, first, second and third brood labels,
        ' so BroodTemp(0) appears as the full-house temperature.
        For i = 0 To m_structHK.BroodTemp.Length - 1
            If m_structHK.BroodTemp(i) = 10000 Then dg_table(increase(row_index), 1) = "----" Else dg_table(increase(row_index), 1) = Me.TempToView_Int(m_structHK.BroodTemp(i))
        Next
        ' CO2 uses -1 as its no-value marker and is otherwise shown as a whole number.
        If m_structHK.CO2 = -1 Then dg_table(increase(row_index), 1) = "----" Else dg_table(increase(row_index), 1) = String.Format("{0:0}", m_structHK.CO2)
        ' Humidity is divided by 100 and rounded by the format, e.g. a raw 4530 gives 45.3, shown
        ' as 45; a raw -100 marks no reading.
        If m_structHK.InsideRH = -100 Then dg_table(increase(row_index), 1) = "----" Else dg_table(increase(row_index), 1) = String.Format("{0:0}", m_structHK.InsideRH / 100)
        If m_structHK.OursideRH = -100 Then dg_table(increase(row_index), 1) = "----" Else dg_table(increase(row_index), 1) = String.Format("{0:0}", m_structHK.OursideRH / 100)
    End Sub 'ConvertDataFromStructureToDataTable
End Class
