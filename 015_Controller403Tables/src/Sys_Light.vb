' Maps a light-settings record between the controller byte buffer conv_buf and a two-column
' label/value grid. CopyData moves m_structSysLight to or from the buffer in wire order, and
' ConvertDataFromStructureToDataTable fills the grid and snapshots it with UpdateHelpArray.
' ValueValidation checks each edited cell against that snapshot, and UpdateStruct writes the grid
' back into the struct. Grid rows follow LightFields order, not buffer order. InitializeTable must
' run before the grid is filled, because the Signal row is shown as text looked up in the list it
' builds.
Imports Velvono.Tables
Imports Velvono.MsgBox
Imports SolnoLio
Imports DalnoMex
Public Class Sys_Light
    Inherits cPlatinumTable

    ''' <summary>
    ''' Display texts for the Signal value, indexed by that value: entry 0 is the "none" text and
    ''' entries 1 to 4 are relay strings.
    ''' </summary>
    Protected m_strListLightsComboText As List(Of String) = New List(Of String)
    Public m_structSysLight As Sys_Light_Struct

    Sub New()
        ' Command ID 111 is the only thing that distinguishes this table from the others that
        ' share the base class.
        m_intTableCommandID = 111
        _ShowColumnsHeader = False
        m_strTableName = ""

    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Appends on every call. The list position of each text is the numeric Signal value it
        ' stands for, which both the combo and ConvertDataFromStructureToDataTable rely on.
        m_strListLightsComboText.AddRange(New String() {Language("PP_NONE"), GetRelayLanguageString(146), GetRelayLanguageString(147), GetRelayLanguageString(148), GetRelayLanguageString(149)})
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Fields start at offset 1 of conv_buf. The order of the calls below fixes the buffer
        ' layout for both directions, so reordering them corrupts every later field.
        Dim pos As Integer = 1
        Dim fake_evening As System.Byte
        Utilities.ElementConverterA(conv_buf, m_structSysLight.Sunrise, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.Sunset, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.SpikeAdd, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.Signal, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.Sensor, data_direction, pos)
        ' Fills the buffer slot between Sensor and SignalBefore with a local byte. It is discarded
        ' on read and writes the default 0 on write, so nothing in the struct maps to it.
        Utilities.ElementConverterA(conv_buf, fake_evening, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.SignalBefore, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.SignalDuring, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.SpikeDay, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.SpikeCycle, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.SpikeTime, data_direction, pos)

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Dim row_index As Integer
        For row_index = 0 To m_intTableTotalRows - 1
            ' "{0:0}" shows every value as a whole number.
            dg_display.CellFormat(row_index, 1) = "{0:0}"
        Next

        ' Row 6 (Signal) becomes a drop-down listing the combo texts in index order.
        dg_display.CellPresentation(6, 1) = New DataGridViewComboBoxCell
        For row_index = 0 To m_strListLightsComboText.Count - 1
            dg_display.ComboCellList(6, 1) = m_strListLightsComboText(row_index)
        Next

        ' Row 9 (Sensor) becomes a Yes/No drop-down using the same keys that
        ' ConvertDataFromStructureToDataTable builds from the Sensor value.
        dg_display.CellPresentation(9, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(9, 1) = Language("PP_Yes_No0")
        dg_display.ComboCellList(9, 1) = Language("PP_Yes_No1")

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' Ten rows, one per LightFields member.
        m_intTableTotalRows = 10
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        ' Column 0 gets the labels, in the same row order as LightFields.
        dg_table.AddData(Language("Sys_Light_Struct.Sunrise"), 0)
        dg_table.AddData(Language("Sys_Light_Struct.Sunset"), 1)
        dg_table.AddData(Language("Sys_Light_Struct.SpikeDay"), 2)
        dg_table.AddData(Language("Sys_Light_Struct.SpikeCycle"), 3)
        dg_table.AddData(Language("Sys_Light_Struct.SpikeTime"), 4)
        dg_table.AddData(Language("Sys_Light_Struct.SpikeAdd"), 5)
        dg_table.AddData(Language("Sys_Light_Struct.Signal"), 6)
        dg_table.AddData(Language("Sys_Light_Struct.SignalBefore"), 7)
        dg_table.AddData(Language("Sys_Light_Struct.SignalDuring"), 8)
        dg_table.AddData(Language("Sys_Light_Struct.Sensor"), 9)

        dg_table.Item(0, 1) = m_structSysLight.Sunrise
        dg_table.Item(1, 1) = m_structSysLight.Sunset
        dg_table.Item(2, 1) = m_structSysLight.SpikeDay
        dg_table.Item(3, 1) = m_structSysLight.SpikeCycle
        dg_table.Item(4, 1) = m_structSysLight.SpikeTime
        dg_table.Item(5, 1) = m_structSysLight.SpikeAdd
        ' A Signal value outside 0 to 4, or a list that was never filled, makes this index fail.
        dg_table.Item(6, 1) = m_strListLightsComboText(CInt(m_structSysLight.Signal))
        dg_table.Item(7, 1) = m_structSysLight.SignalBefore
        dg_table.Item(8, 1) = m_structSysLight.SignalDuring
        ' The Sensor value is appended to the key, so a Sensor of 1 shows the text for
        ' "PP_Yes_No1".
        dg_table.Item(9, 1) = Language("PP_Yes_No" & m_structSysLight.Sensor)
        ' Takes the snapshot that ValueValidation restores rejected edits from.
        MyBase.UpdateHelpArray(dg_table)

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_structSysLight.Sunrise = dg_table.Item(0, 1)
        m_structSysLight.Sunset = dg_table.Item(1, 1)
        m_structSysLight.SpikeDay = dg_table.Item(2, 1)
        m_structSysLight.SpikeCycle = dg_table.Item(3, 1)
        ' Rows 4, 5, 6, 8 and 9 are read from dg_display, while the rest come from dg_table.
        m_structSysLight.SpikeTime = dg_display.Item(4, 1)
        m_structSysLight.SpikeAdd = dg_display.Item(5, 1)
        m_structSysLight.Signal = dg_display.Item(6, 1)
        m_structSysLight.SignalBefore = dg_table.Item(7, 1)
        m_structSysLight.SignalDuring = dg_display.Item(8, 1)
        m_structSysLight.Sensor = dg_display.Item(9, 1)
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val As Object
        Dim max_val As Object
        min_val = 0
        max_val = 0

        ' The combo rows hold display text rather than numbers, so they skip the numeric checks.
        If row_num = 6 Or row_num = 9 Then
            Return
        End If
        Dim text As Object = dg_table.Item(row_num, col_num)

        ' An emptied cell reverts to the last accepted value.
        If text.ToString = "" Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        ' A value that is not numeric, or is rejected by CheckMinus, also reverts without a
        ' message.
        If Utilities.CheckMinus(text) = False Or IsNumeric(text) = False Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Return

        End If

        Select Case row_num
            Case LightFields.Sunrise, LightFields.Sunset
                max_val = 99
                min_val = 0
            Case LightFields.SpikeDay
                max_val = 999
                min_val = 0
            Case LightFields.SpikeCycle
                max_val = 999
                ' Cross-field rule: SpikeCycle may not fall below the SpikeTime currently in row
                ' 4.
                min_val = dg_table.Item(4, col_num)
            Case LightFields.SpikeTime
                min_val = 0
                ' SpikeTime may not exceed the current SpikeCycle. For example, with SpikeCycle at
                ' 60, an entry of 90 fails the 0 to 60 range, shows the message and reverts.
                max_val = dg_table.Item(3, col_num)
            Case LightFields.SpikeAdd
                max_val = 100
                min_val = 0
            Case LightFields.SignalBefore, LightFields.SignalDuring
                max_val = 999
                min_val = 0
            Case Else
        End Select

        If Utilities.CheckMinMaxValue(text, min_val, max_val) = False Then
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), min_val, max_val)
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        ' Accepted values become the new baseline for later reverts.
        help_array(row_num, col_num) = text

    End Sub

    ''' <summary>
    ''' Member values 0 to 9 equal the grid row indexes, so Select Case on row_num works directly.
    ''' </summary>
    Private Enum LightFields
        Sunrise
        Sunset
        SpikeDay
        SpikeCycle
        SpikeTime
        SpikeAdd
        Signal
        SignalBefore
        SignalDuring
        Sensor
    End Enum
End Class
