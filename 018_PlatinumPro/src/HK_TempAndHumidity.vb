' Holds one live snapshot of house temperatures, brood temperatures, CO2, humidity and ammonia
' readings, and turns it into a two-column label/value grid. The constructor picks the table
' command ID from the memory version and sizes the record from a structure whose brood array is
' already allocated. CopyData moves the fields between conv_buf and m_structHK in a fixed order,
' and SetRowsAndColsNum counts the rows. ConvertDataFromStructureToDataTable then fills the labels
' in one pass and the values in a second. All of them test the same switches (platinum type,
' memory version, wind-chill flag), so the row count, labels and values stay aligned only if they
' are changed together.
Imports System.Windows.Forms
Imports DalnoMex

Public Class HK_TempAndHumidity
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' CopyData converts these fields in the declared order, so adding or moving a field means
    ''' changing both places; every reading is a signed 16-bit value.
    ''' </summary>
    Private Structure HK_TempAndHumidity_Struct
        Dim AvgTemp As Int16
        Dim OutTemp As Int16
        Dim AtticTemp As Int16
        Dim TunnelTemp As Int16
        Dim WindChillTemp As Int16
        ''' <summary>
        ''' The default structure constructor leaves this as Nothing; New(dummy) gives it four
        ''' slots, since ReDim BroodTemp(3) means indices 0 to 3.
        ''' </summary>
        Dim BroodTemp() As Int16
        Dim CO2 As Int16
        Dim InsideRH_1 As Int16
        Dim InsideRH_2 As Int16
        Dim OutsideRH As Int16
        Dim Ammonia As Int16

        ''' <summary>
        ''' The argument is ignored: a structure cannot declare its own parameterless Sub New, and
        ''' this constructor is where BroodTemp gets allocated.
        ''' </summary>
        Sub New(ByVal dummy As Integer)
            ReDim BroodTemp(3)
        End Sub

    End Structure

    Private m_structHK As HK_TempAndHumidity_Struct
    ''' <summary>
    ''' Initialised True, it gates the wind-chill row in the row count and in both fill passes.
    ''' </summary>
    Private m_boolShowWindChill As Boolean = True

    Public Sub New(ByVal memory_version As Memory_Version)

        ' Memory versions from mr_159 onward use command ID 300, and older ones use 80.
        If memory_version >= Memory_Version.memory_version_mr_159_electra_vent_cloce Then
            m_intTableCommandID = 300
        Else
            m_intTableCommandID = 80
        End If
        ' Must run before sizeof: with a default structure BroodTemp would be Nothing, and the
        ' BroodTemp.Length loop in CopyData would throw.
        m_structHK = New HK_TempAndHumidity_Struct(0)

        struct_size = sizeof(m_structHK)
        m_intRecordSize = struct_size
        _ShowColumnsHeader = False

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Conversion starts at buffer index 1, not 0, and the same index variable goes to every
        ' call, so the call order fixes the buffer layout.
        Dim conv_buf_index As Integer = 1

        ElementConverterA(conv_buf, m_structHK.AvgTemp, data_direction, conv_buf_index)
        ElementConverterA(conv_buf, m_structHK.OutTemp, data_direction, conv_buf_index)
        ElementConverterA(conv_buf, m_structHK.AtticTemp, data_direction, conv_buf_index)
        ElementConverterA(conv_buf, m_structHK.TunnelTemp, data_direction, conv_buf_index)
        ElementConverterA(conv_buf, m_structHK.WindChillTemp, data_direction, conv_buf_index)

        ' All four brood slots are converted whatever the platinum type, even though AC 10 Plus
        ' tables display only the first.
        For BroodTempLoop As Integer = 0 To m_structHK.BroodTemp.Length - 1
            ElementConverterA(conv_buf, m_structHK.BroodTemp(BroodTempLoop), data_direction, conv_buf_index)
        Next

        ElementConverterA(conv_buf, m_structHK.CO2, data_direction, conv_buf_index)
        ElementConverterA(conv_buf, m_structHK.InsideRH_1, data_direction, conv_buf_index)
        ElementConverterA(conv_buf, m_structHK.InsideRH_2, data_direction, conv_buf_index)
        ElementConverterA(conv_buf, m_structHK.OutsideRH, data_direction, conv_buf_index)
        ' Ammonia is only converted from mr_144 onward; the same test adds its row in
        ' SetRowsAndColsNum and its label and value in the fill method.
        If (Me.MemoryVersion >= Memory_Version.memory_version_mr_144_electra_vent_131012) Then
            ElementConverterA(conv_buf, m_structHK.Ammonia, data_direction, conv_buf_index)
        End If
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Column 0 holds labels and column 1 holds values; both headers are blanked because the
        ' grid is a plain label/value list.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = ""

        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Worked count: 4 house temperatures, wind chill, a blank separator, 4 brood rows, CO2 and
        ' 3 humidity rows give 14; AC 10 Plus types show one brood row, giving 11.
        m_intTableTotalColumns = 2
        If Me.m_enumPlatinumType = Platinum_Type.AC_10_Plus_Table Or Me.m_enumPlatinumType = Platinum_Type.nuwave_ac10_plus_table_id Then
            m_intTableTotalRows = 11
        Else
            m_intTableTotalRows = 14
        End If

        ' Example: a non-AC 10 Plus table on mr_144 or later with wind chill hidden gets 14 + 1 -
        ' 1 = 14 rows.
        If MemoryVersion >= Memory_Version.memory_version_mr_144_electra_vent_131012 Then
            m_intTableTotalRows += 1
        End If

        If m_boolShowWindChill = False Then
            m_intTableTotalRows -= 1
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim BroodTempLoop As Integer
        Dim rows_index As Integer = 0

        ' This first pass writes labels in column 0; its order and conditions must match the value
        ' pass below and the total from SetRowsAndColsNum.
        dg_table(rows_index.increase, 0) = Language("HK_TempAndRHAvgTemperature")
        dg_table(rows_index.increase, 0) = Language("HK_TempAndRHOutTemperature")
        dg_table(rows_index.increase, 0) = Language("HK_TempAndRHAtticTemperature")
        dg_table(rows_index.increase, 0) = Language("HK_TempAndRHTunnelTemperature")
        If m_boolShowWindChill Then dg_table(rows_index.increase, 0) = Language("HK_TempAndRHWindChillTemperature")

        ' Blank separator row between the house and brood temperatures; the value pass steps over
        ' it with a bare increase call.
        dg_table(rows_index.increase, 0) = ""

        ' The full-house label pairs with BroodTemp(0), and the three brood labels pair with
        ' BroodTemp(1) to BroodTemp(3).
        dg_table(rows_index.increase, 0) = Language("HK_TempAndRHFullHouseTemperature")
        If Me.m_enumPlatinumType <> Platinum_Type.AC_10_Plus_Table And Me.m_enumPlatinumType <> Platinum_Type.nuwave_ac10_plus_table_id Then
            dg_table(rows_index.increase, 0) = Language("HK_TempAndRH1stBroodTemperature")
            dg_table(rows_index.increase, 0) = Language("HK_TempAndRH2ndBroodTemperature")
            dg_table(rows_index.increase, 0) = Language("HK_TempAndRH3rdBroodTemperature")
        End If

        dg_table(rows_index.increase, 0) = Language("HK_TempAndRHCO2Level")
        dg_table(rows_index.increase, 0) = Language("HK_TempAndRHInsideRH_1")
        dg_table(rows_index.increase, 0) = Language("HK_TempAndRHInsideRH_2")
        dg_table(rows_index.increase, 0) = Language("HK_TempAndRHOutsideRH")
        If (MemoryVersion >= Memory_Version.memory_version_mr_144_electra_vent_131012) Then
            dg_table(rows_index.increase, 0) = Language("HK_TempAndRHAmmonia")
        End If


        ' The second pass restarts at row 0 and writes values in column 1.
        rows_index = 0
        dg_table(rows_index.increase, 1) = TempToView_Int(m_structHK.AvgTemp)

        ' A reading equal to 10000 is shown as "----" instead of being converted; the same test
        ' applies to every temperature below.
        If m_structHK.OutTemp = 10000 Then
            dg_table(rows_index.increase, 1) = "----"
        Else
            dg_table(rows_index.increase, 1) = TempToView_Int(m_structHK.OutTemp)
        End If

        If m_structHK.AtticTemp = 10000 Then
            dg_table(rows_index.increase, 1) = "----"
        Else
            dg_table(rows_index.increase, 1) = TempToView_Int(m_structHK.AtticTemp)
        End If

        If m_structHK.TunnelTemp = 10000 Then
            dg_table(rows_index.increase, 1) = "----"
        Else
            dg_table(rows_index.increase, 1) = TempToView_Int(m_structHK.TunnelTemp)
        End If

        If m_boolShowWindChill Then
            If m_structHK.WindChillTemp = 10000 Then
                dg_table(rows_index.increase, 1) = "----"
            Else
                dg_table(rows_index.increase, 1) = TempToView_Int(m_structHK.WindChillTemp)
            End If
        End If

        ' Steps over the value cell of the blank separator row.
        rows_index.increase()

        If Me.m_enumPlatinumType = Platinum_Type.AC_10_Plus_Table Or Me.m_enumPlatinumType = Platinum_Type.nuwave_ac10_plus_table_id Then
            If m_structHK.BroodTemp(0) = 10000 Then
                dg_table(rows_index.increase, 1) = "----"
            Else
                ' Brood readings are divided by 100 before TempToView, unlike the house
                ' temperatures, which go whole to TempToView_Int; / gives a Double, so 2350
                ' becomes 23.5.
                dg_table(rows_index.increase, 1) = TempToView(m_structHK.BroodTemp(0) / 100, True)
            End If
        Else
            For BroodTempLoop = 0 To m_structHK.BroodTemp.Length - 1
                If m_structHK.BroodTemp(BroodTempLoop) = 10000 Then
                    dg_table(rows_index.increase, 1) = "----"
                Else
                    dg_table(rows_index.increase, 1) = TempToView(m_structHK.BroodTemp(BroodTempLoop) / 100, True)
                End If
            Next
        End If

        ' CO2 and ammonia show "----" for -1 and otherwise show the raw integer.
        If m_structHK.CO2 = -1 Then
            dg_table(rows_index.increase, 1) = "----"
        Else
            dg_table(rows_index.increase, 1) = String.Format("{0:0}", m_structHK.CO2)
        End If

        ' Humidity shows "----" for -100; otherwise it is divided by 100 and rounded by the {0:0}
        ' format, so 6543 shows as 65 and 6550 as 66.
        If m_structHK.InsideRH_1 = -100 Then
            dg_table(rows_index.increase, 1) = "----"
        Else
            dg_table(rows_index.increase, 1) = String.Format("{0:0}", m_structHK.InsideRH_1 / 100)
        End If

        If m_structHK.InsideRH_2 = -100 Then
            dg_table(rows_index.increase, 1) = "----"
        Else
            dg_table(rows_index.increase, 1) = String.Format("{0:0}", m_structHK.InsideRH_2 / 100)
        End If

        If m_structHK.OutsideRH = -100 Then
            dg_table(rows_index.increase, 1) = "----"
        Else
            dg_table(rows_index.increase, 1) = String.Format("{0:0}", m_structHK.OutsideRH / 100)
        End If

        If (MemoryVersion >= Memory_Version.memory_version_mr_144_electra_vent_131012) Then
            If m_structHK.Ammonia = -1 Then
                dg_table(rows_index.increase, 1) = "----"
            Else
                dg_table(rows_index.increase, 1) = String.Format("{0:0}", m_structHK.Ammonia)
            End If
        End If

    End Sub

End Class
