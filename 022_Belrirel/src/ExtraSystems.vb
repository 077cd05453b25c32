' Holds settings for four extra systems and moves them between a communication buffer and an
' editable grid. Each system is one record with two times, two temperatures, two humidity values
' and an on/off pair of seconds. Every public override checks Table_Version and passes the work to
' its Ver1 routine, so any other version does nothing. A grid column shows one system: column 0
' holds the row labels and columns 1 to 4 hold systems 0 to 3.
Imports DalnoMex

Partial Public Class ExtraSystems
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Four records, indices 0 to 3, one per grid column 1 to 4.
    ''' </summary>
    Private extra_systems(3) As ExtraSystems_Struct

    Sub New()
        m_intTableCommandID = 49
        ' Each record is initialized here, before any copy or grid routine reads its Time, Hum or
        ' Temp elements.
        For t = 0 To 3
            extra_systems(t).Initialize()
        Next

        _ShowColumnsHeader = True

        m_strTableName = "Menu_2_10P"

        enable_send_to = True

    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select

    End Sub

    ''' <summary>
    ''' The same code both fills and reads conv_buf, chosen by data_direction, so the element order
    ''' here is the buffer layout. It differs from the grid row order. Reordering these calls breaks
    ''' both directions at once.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        ' The buffer position starts at 1 and the same index variable is passed to every call,
        ' record after record.
        Dim index As Integer = 1
        For i = 0 To 3
            DalnoMex.Utilities.ElementConverter(conv_buf, extra_systems(i).Time(0), data_direction, index, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, extra_systems(i).Time(1), data_direction, index, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, extra_systems(i).Hum(0), data_direction, index, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, extra_systems(i).Hum(1), data_direction, index, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, extra_systems(i).On_Sec, data_direction, index, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, extra_systems(i).Off_Sec, data_direction, index, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, extra_systems(i).Temp(0), data_direction, index, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, extra_systems(i).Temp(1), data_direction, index, IsBigEndian)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' For an unknown version this stays False, its default.
        Dim retval As Boolean
        Select Case Table_Version
            Case 1
                retval = DisplayDataGridVer1(dg_display)

            Case Else
        End Select

        Return retval
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Integer
        ' Columns 1 to 4 are headed 1 to 4, the system number.
        For i = 1 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = i
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PPE_Extra_Sysytem9")
        dg_display.TheDataGrid.Columns(0).ReadOnly = True


        ' Formats go by row: the two time rows, then one decimal for the two temperature rows,
        ' then whole numbers for humidity and on/off seconds.
        dg_display.RowFormat(0) = "{0:00:00}"
        dg_display.RowFormat(1) = "{0:00:00}"
        dg_display.RowFormat(2) = "{0:0.0}"
        dg_display.RowFormat(3) = "{0:0.0}"
        dg_display.RowFormat(4) = "{0:0}"
        dg_display.RowFormat(5) = "{0:0}"
        dg_display.RowFormat(6) = "{0:0}"
        dg_display.RowFormat(7) = "{0:0}"


        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                ' Five columns give one label column plus one column for each of the four records.
                m_intTableTotalColumns = 5
                m_intTableTotalRows = 8
        End Select
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)

        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer

        ' Label keys end in 1 to 8 and go to rows 0 to 7. Key 9 is the column 0 header.
        For i = 1 To m_intTableTotalRows
            dg_table.AddData(Language("PPE_Extra_Sysytem" & Trim(Str(i))), i - 1, 0)
        Next

        ' With 5 columns, i runs 0 to 3 and record i fills column i + 1. For example, record 2
        ' goes to column 3.
        For i = 0 To m_intTableTotalColumns - 2
            dg_table.AddData(DalnoMex.Utilities.FromNumToTime(extra_systems(i).Time(0)), 0, i + 1)
            dg_table.AddData(DalnoMex.Utilities.FromNumToTime(extra_systems(i).Time(1)), 1, i + 1)
            ' Temperatures are converted for display here and converted back by TempToTransmit in
            ' UpdateStructVer1.
            dg_table.AddData(TempToView(extra_systems(i).Temp(0), False), 2, i + 1)
            dg_table.AddData(TempToView(extra_systems(i).Temp(1), False), 3, i + 1)
            dg_table.AddData(extra_systems(i).Hum(0), 4, i + 1)
            dg_table.AddData(extra_systems(i).Hum(1), 5, i + 1)
            dg_table.AddData(extra_systems(i).On_Sec, 6, i + 1)
            dg_table.AddData(extra_systems(i).Off_Sec, 7, i + 1)
        Next

        ' This runs only after every cell has been filled.
        UpdateHelpArray(dg_table)


    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table)

        End Select
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable)
        Dim i As Integer
        ' This is the reverse of the mapping above: column i is written back to record i - 1, with
        ' rows read in the same order they were filled.
        For i = 1 To m_intTableTotalColumns - 1
            extra_systems(i - 1).Time(0) = DalnoMex.Utilities.FromTimeToNum(dg_table(0, i, -1))
            extra_systems(i - 1).Time(1) = DalnoMex.Utilities.FromTimeToNum(dg_table(1, i, -1))
            extra_systems(i - 1).Temp(0) = TempToTransmit(dg_table(2, i, -1))
            extra_systems(i - 1).Temp(1) = TempToTransmit(dg_table(3, i, -1))
            extra_systems(i - 1).Hum(0) = dg_table(4, i, -1)
            extra_systems(i - 1).Hum(1) = dg_table(5, i, -1)
            extra_systems(i - 1).On_Sec = dg_table(6, i, -1)
            extra_systems(i - 1).Off_Sec = dg_table(7, i, -1)

        Next


    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)

        End Select

    End Sub


End Class
