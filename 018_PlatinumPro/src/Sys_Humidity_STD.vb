' Shows a humidity treatment set point of four values as a two-column grid and moves the same
' values to and from conv_buf. The structure field is the state all members share. CopyData fills
' it from the buffer or writes it to the buffer. ConvertDataFromStructureToDataTable loads it into
' the grid and records each cell's value in help_array. ValueValidation checks each edit against
' those recorded values, and UpdateStruct writes the grid back into the structure. Grid rows run
' Band, Delay, MinOffTime, BelowHeat, which is not the structure's field order.
Imports DalnoMex

Public Class Sys_Humidity_STD
    Inherits cPlatinumProTable
    ''' <summary>
    ''' The properties below read and write this structure directly, so a value set through them
    ''' shows up at the next grid conversion or buffer copy.
    ''' </summary>
    Public Sys_Hum_Treatment_Struct As HumidityTreatmentSetPoint_STD
#Region "properties"


    Public Property Delay As Integer
        Get
            Return Sys_Hum_Treatment_Struct.Delay
        End Get
        Set(value As Integer)
            Sys_Hum_Treatment_Struct.Delay = value
        End Set
    End Property


    Public Property Band As Byte
        Get
            Return Sys_Hum_Treatment_Struct.Band
        End Get
        Set(value As Byte)
            Sys_Hum_Treatment_Struct.Band = value
        End Set
    End Property


    Public Property MinOffTime As Integer
        Get
            Return Sys_Hum_Treatment_Struct.MinOffTime
        End Get
        Set(value As Integer)
            Sys_Hum_Treatment_Struct.MinOffTime = value
        End Set
    End Property


    Public Property BelowHeat As Byte
        Get
            Return Sys_Hum_Treatment_Struct.BelowHeat
        End Get
        Set(value As Byte)
            Sys_Hum_Treatment_Struct.BelowHeat = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' CopyDataVer1 follows this field order, so reordering the fields here without changing it
    ''' leaves the two out of step.
    ''' </summary>
    Public Structure HumidityTreatmentSetPoint_STD
        Public Delay As Integer
        Public MinOffTime As Integer
        Public Band As Byte
        Public BelowHeat As Byte
    End Structure


    Public Sub New()
        m_intTableCommandID = 248
        Me._ShowColumnsHeader = False
        enable_send_to = True

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        CopyDataVer1(data_direction)
    End Sub

    ''' <summary>
    ''' The calls follow the structure's field order, not the grid's row order, and share one
    ''' running index, so swapping two calls changes which value lands where in conv_buf.
    ''' </summary>
    Public Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim index As Integer = 0
        ElementConverterA(conv_buf, Sys_Hum_Treatment_Struct.Delay, data_direction, index)
        ElementConverterA(conv_buf, Sys_Hum_Treatment_Struct.MinOffTime, data_direction, index)
        ElementConverterA(conv_buf, Sys_Hum_Treatment_Struct.Band, data_direction, index)
        ElementConverterA(conv_buf, Sys_Hum_Treatment_Struct.BelowHeat, data_direction, index)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim combocell As DataGridViewComboBoxCell

        ' Column 0 only holds translated labels, so only column 1 can be edited.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellFormat(0, 1) = "{0:0}"
        dg_display.CellFormat(1, 1) = "{0:0}"
        dg_display.CellFormat(2, 1) = "{0:0}"

        combocell = New DataGridViewComboBoxCell
        dg_display.CellPresentation(3, 1) = combocell
        ' Entries are added in order, so the first stands for BelowHeat 0 and the second for 1,
        ' the same keys that ConvertDataFromStructureToDataTable builds from the value.
        dg_display.ComboCellList(3, 1) = Language("PP_Yes_No0")
        dg_display.ComboCellList(3, 1) = Language("PP_Yes_No1")


        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 4

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        dg_table.AddData(Language("Sys_Hum_Treatment_Struct.Band"), 0, 0)
        dg_table.AddData(Language("Sys_Hum_Treatment_Struct.Delay"), 1, 0)
        dg_table.AddData(Language("Sys_Hum_Treatment_Struct.MinOffTime"), 2, 0)
        dg_table.AddData(Language("Sys_Hum_Treatment_Struct.BelowHeat"), 3, 0)

        dg_table.Item(0, 1) = Sys_Hum_Treatment_Struct.Band
        dg_table.Item(1, 1) = Sys_Hum_Treatment_Struct.Delay
        dg_table.Item(2, 1) = Sys_Hum_Treatment_Struct.MinOffTime
        ' The cell gets text rather than a number: BelowHeat 1 becomes Language("PP_Yes_No1"),
        ' which matches the second combo entry.
        dg_table.Item(3, 1) = Language("PP_Yes_No" & Sys_Hum_Treatment_Struct.BelowHeat)
        ' This runs after all cells are filled, so help_array holds the loaded values that
        ' ValueValidation restores when an edit is rejected.
        MyBase.UpdateHelpArray(dg_table)

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Sys_Hum_Treatment_Struct.Band = dg_table.Item(0, 1)
        Sys_Hum_Treatment_Struct.Delay = dg_table.Item(1, 1)
        Sys_Hum_Treatment_Struct.MinOffTime = dg_table.Item(2, 1)
        ' BelowHeat comes from dg_display instead of dg_table, because the table cell holds the
        ' translated yes/no text set during conversion.
        Sys_Hum_Treatment_Struct.BelowHeat = dg_display.Item(3, 1)


    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim MinVal As Object
        Dim MaxVal As Object
        Dim cell_value As Object
        MinVal = 0
        MaxVal = 0

        cell_value = dg_table.Item(row_num, col_num)


        ' Row 3 is the yes/no combo, which only offers fixed choices, so it skips the checks.
        If row_num = 3 Then
            Exit Sub
        End If
        ' Empty input puts back the last accepted value instead of raising an error.
        If cell_value.ToString = "" Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If


        ' The range depends on the row: Band 1 to 10, Delay 0 to 999, MinOffTime 10 to 300. For
        ' example, a Band of 12 fails, shows the message with 1 and 10, and the cell reverts.
        Select Case row_num
            Case 0
                MinVal = 1
                MaxVal = 10
            Case 1
                MinVal = 0
                MaxVal = 999
            Case 2
                MinVal = 10
                MaxVal = 300
        End Select


        If CheckMinMaxValue(cell_value, MinVal, MaxVal) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), MinVal, MaxVal)
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Only a value that passes becomes the new fallback for later rejected edits.
        help_array(row_num, col_num) = cell_value

    End Sub

End Class
