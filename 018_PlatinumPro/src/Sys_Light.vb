' Presents the light settings as a ten-row grid of labels and values, and moves them between
' m_structSysLight and the transmit buffer. InitializeTable builds the Signal combo list, which
' PrepareGridForDisplay and ConvertDataFromStructureToDataTable then read, so it must run before
' them. ConvertDataFromStructureToDataTable fills the grid from the structure. ValueValidation
' checks each edited cell against its range and keeps the last accepted value in help_array, and
' UpdateStruct copies the grid back. CopyData reads or writes the structure in conv_buf in a fixed
' field order that differs from the grid row order.
Imports DalnoMex

Public Class Sys_Light
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Each member's value is the grid row of that setting, not its position in conv_buf.
    ''' </summary>
    Private Enum LightFields
        Sunrise = 0
        Sunset = 1
        SpikeDay = 2
        SpikeCycle = 3
        SpikeTime = 4
        SpikeAdd = 5
        Signal = 6
        SignalBefore = 7
        SignalDuring = 8
        Sensor = 9
    End Enum


    Public m_structSysLight As Sys_Light_Struct
    ''' <summary>
    ''' Display texts for the Signal combo: index 0 is "None" and index n is the light output group
    ''' name followed by n, so a stored Signal value is used directly as an index into it.
    ''' </summary>
    Protected m_strListLightsComboText As New List(Of String)

    Public Sub New()
        m_intTableCommandID = 111
        enable_send_to = True
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_strListLightsComboText.Clear()
        m_strListLightsComboText.Add("None")
        ' Number of light output circuits; with zero the list holds only "None", and with 3 it
        ' holds None followed by the group name with 1, 2 and 3.
        Dim NumOfCircuits As Integer = m_objDevicesGroupsManager.MaxDevicesInGroup("Light", TypeOfIO.Output)
        For i As Integer = 1 To NumOfCircuits
            m_strListLightsComboText.Add((m_objDevicesGroupsManager.GroupNameForDisplay("Light", TypeOfIO.Output)) & " " & i)
        Next
    End Sub
    ''' <summary>
    ''' The call order, not LightFields, fixes the layout in conv_buf: Sunrise, Sunset, SpikeAdd,
    ''' Signal, Sensor, one spare byte, SignalBefore, SignalDuring, SpikeDay, SpikeCycle, SpikeTime;
    ''' moving a call would shift every later field. The same calls serve both directions, chosen by
    ''' data_direction.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim InstanceCounter As Integer = 1
        Dim SpareByte As Byte

        Utilities.ElementConverterA(conv_buf, m_structSysLight.Sunrise, data_direction, InstanceCounter)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.Sunset, data_direction, InstanceCounter)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.SpikeAdd, data_direction, InstanceCounter)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.Signal, data_direction, InstanceCounter)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.Sensor, data_direction, InstanceCounter)
        ' Fills the slot after Sensor; when writing it carries the Byte default 0, and when
        ' reading the value is dropped because SpareByte is local.
        Utilities.ElementConverterA(conv_buf, SpareByte, data_direction, InstanceCounter)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.SignalBefore, data_direction, InstanceCounter)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.SignalDuring, data_direction, InstanceCounter)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.SpikeDay, data_direction, InstanceCounter)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.SpikeCycle, data_direction, InstanceCounter)
        Utilities.ElementConverterA(conv_buf, m_structSysLight.SpikeTime, data_direction, InstanceCounter)
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        With dg_display
            ' Column 0 holds the labels and is locked; column 1 holds the values, centred and
            ' shown as whole numbers by the format set in the loop below.
            .ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            .TheDataGrid.Columns(0).ReadOnly = True

            Dim i As Integer
            For i = 0 To m_intTableTotalRows - 1
                .CellFormat(i, 1) = "{0:0}"
            Next
            '**************************************************************************************
            'Setting the list of device in the Signal Combo box
            .CellPresentation(LightFields.Signal, 1) = New DataGridViewComboBoxCell  'define the CellPresentation as ComboBox
            ' Entries are added in list order, so the combo position matches the index stored in
            ' Signal.
            For i = 0 To m_strListLightsComboText.Count - 1
                .ComboCellList(LightFields.Signal, 1) = m_strListLightsComboText(i)  'set the list of contents in the ComboCell
            Next
            '**************************************************************************************
            'Setting the list of device in the Sensor Combo box
            .CellPresentation(LightFields.Sensor, 1) = New DataGridViewComboBoxCell  'define the CellPresentation as ComboBox
            ' Entries 0 and 1 use the same keys that ConvertDataFromStructureToDataTable builds
            ' from Sensor, so the shown text matches a combo item.
            .ComboCellList(LightFields.Sensor, 1) = Language("PP_Yes_No0")  'set the list of contents in the ComboCell
            .ComboCellList(LightFields.Sensor, 1) = Language("PP_Yes_No1")  'set the list of contents in the ComboCell

        End With
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        ' Ten rows, one per LightFields member.
        m_intTableTotalColumns = 2 'help & data columns
        m_intTableTotalRows = 10
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Adds one labelled row per setting in LightFields order, so each row number equals its
        ' enum value before the values are written into column 1.
        dg_table.AddData(Language("Sys_Light_Struct.Sunrise"), LightFields.Sunrise)
        dg_table.AddData(Language("Sys_Light_Struct.Sunset"), LightFields.Sunset)
        dg_table.AddData(Language("Sys_Light_Struct.SpikeDay"), LightFields.SpikeDay)
        dg_table.AddData(Language("Sys_Light_Struct.SpikeCycle"), LightFields.SpikeCycle)
        dg_table.AddData(Language("Sys_Light_Struct.SpikeTime"), LightFields.SpikeTime)
        dg_table.AddData(Language("Sys_Light_Struct.SpikeAdd"), LightFields.SpikeAdd)
        dg_table.AddData(Language("Sys_Light_Struct.Signal"), LightFields.Signal)
        dg_table.AddData(Language("Sys_Light_Struct.SignalBefore"), LightFields.SignalBefore)
        dg_table.AddData(Language("Sys_Light_Struct.SignalDuring"), LightFields.SignalDuring)
        dg_table.AddData(Language("Sys_Light_Struct.Sensor"), LightFields.Sensor)

        dg_table.Data(LightFields.Sunrise, 1) = m_structSysLight.Sunrise
        dg_table.Data(LightFields.Sunset, 1) = m_structSysLight.Sunset
        dg_table.Data(LightFields.SpikeDay, 1) = m_structSysLight.SpikeDay
        dg_table.Data(LightFields.SpikeCycle, 1) = m_structSysLight.SpikeCycle
        dg_table.Data(LightFields.SpikeTime, 1) = m_structSysLight.SpikeTime
        dg_table.Data(LightFields.SpikeAdd, 1) = m_structSysLight.SpikeAdd
        ' Signal is used as a list index, so it must lie between 0 and the circuit count; 0 shows
        ' "None".
        dg_table.Data(LightFields.Signal, 1) = m_strListLightsComboText(m_structSysLight.Signal)
        dg_table.Data(LightFields.SignalBefore, 1) = m_structSysLight.SignalBefore
        dg_table.Data(LightFields.SignalDuring, 1) = m_structSysLight.SignalDuring

        ' Sensor selects the language key by suffix: 0 gives PP_Yes_No0 and 1 gives PP_Yes_No1.
        dg_table.Data(LightFields.Sensor, 1) = Language("PP_Yes_No" & m_structSysLight.Sensor)

        MyBase.UpdateHelpArray(dg_table)
    End Sub
    ''' <summary>
    ''' Plain numbers come from dg_table.Data and the rest, including the Signal and Sensor combo
    ''' rows, through the dg_display indexer; AbortTransmit is never set here.
    ''' </summary>
    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_structSysLight.Sunrise = dg_table.Data(LightFields.Sunrise, 1)
        m_structSysLight.Sunset = dg_table.Data(LightFields.Sunset, 1)
        m_structSysLight.SpikeDay = dg_table.Data(LightFields.SpikeDay, 1)
        m_structSysLight.SpikeCycle = dg_table.Data(LightFields.SpikeCycle, 1)
        m_structSysLight.SpikeTime = dg_display(LightFields.SpikeTime, 1)
        m_structSysLight.SpikeAdd = dg_display(LightFields.SpikeAdd, 1)
        m_structSysLight.Signal = dg_display(LightFields.Signal, 1)
        m_structSysLight.SignalBefore = dg_table.Data(LightFields.SignalBefore, 1)
        m_structSysLight.SignalDuring = dg_display(LightFields.SignalDuring, 1)
        m_structSysLight.Sensor = dg_display(LightFields.Sensor, 1)
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0

        ' Combo rows take only list values, so they skip the numeric checks.
        If row_num = LightFields.Signal Or row_num = LightFields.Sensor Then Exit Sub
        Dim cell_display_value = dg_table.Data(row_num, col_num)  'contains the value as presented on screen
        '*******************************************************************************
        If cell_display_value.ToString = "" Then
            ' An emptied cell gets back the last accepted value from help_array.
            dg_table.Data(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
            Exit Sub
        End If
        '*******************************************************************************
        If Not CheckMinus(cell_display_value) Or Not IsNumeric(cell_display_value) Then
            ' A value rejected by CheckMinus or not numeric is restored the same way.
            dg_table.Data(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
            Exit Sub
        End If
        '*******************************************************************************
        '           Check Min Max
        '*******************************************************************************
        Select Case row_num
            Case LightFields.Sunrise, LightFields.Sunset
                max_value = 99
                min_value = 0
            Case LightFields.SpikeDay
                max_value = 999
                min_value = 0
            Case LightFields.SpikeCycle
                max_value = 999
                ' SpikeCycle and SpikeTime bound each other through the other row's current value,
                ' keeping the cycle at least the time: with SpikeTime 5, a SpikeCycle of 3 fails
                ' the 5 to 999 range and is reverted.
                min_value = dg_table.Data(LightFields.SpikeTime, col_num)
            Case LightFields.SpikeTime
                min_value = 0
                max_value = dg_table.Data(LightFields.SpikeCycle, col_num)
            Case LightFields.SpikeAdd
                max_value = 100
                min_value = 0
            Case LightFields.SignalBefore, LightFields.SignalDuring
                max_value = 999
                min_value = 0
        End Select
        ' On failure the range is shown and the old value restored; on success help_array takes
        ' the new value, making it the fallback for later edits.
        If Not CheckMinMaxValue(cell_display_value, min_value, max_value) Then
            ShowMinMaxMsg(Language("PP_Message5"), min_value, max_value)
            dg_table.Data(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
        Else
            CType(help_array, Object(,))(row_num, col_num) = cell_display_value
        End If
    End Sub
End Class
