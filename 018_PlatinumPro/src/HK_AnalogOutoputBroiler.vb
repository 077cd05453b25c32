' Reads a per-channel table of analog output hot key records from the controller buffer and shows
' it as a read-only three-column grid. InitializeTable sets the row count from the configurator's
' analog output channel count and picks the record layout by MemoryVersion: 15 or above adds a
' Single voltage field. CopyData then walks conv_buf once per row, filling one of two lists under
' the same version test. ConvertDataFromStructureToDataTable reads back the matching list. The
' calls must run in that order, because the conversion indexes its list up to the row count.
Imports DalnoMex
Public Class HK_AnalogOutoputBroiler
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Record layout used when MemoryVersion is below 15: a function code and one output byte per
    ''' channel.
    ''' </summary>
    Private Structure HK_AnalogOutoput_Struct
        Public FunctionCode As Integer ' Function code bit wise
        Public Output As Byte
    End Structure
    ''' <summary>
    ''' Holds whichever record type suits MemoryVersion; because it is declared as Object, member
    ''' access such as FunctionCode is resolved at run time.
    ''' </summary>
    Private m_structHK As Object
    ''' <summary>
    ''' Filled by CopyData for memory versions below 15, with one entry per table row.
    ''' </summary>
    Private m_listStructHK As New List(Of HK_AnalogOutoput_Struct)
    ''' <summary>
    ''' Filled by CopyData for memory version 15 and above, with one entry per table row.
    ''' </summary>
    Private m_listStructHKNew As New List(Of HK_AnalogOutoput_Struct_New)
    ''' <summary>
    ''' The newer layout appends a voltage after the output byte; CopyData converts it, but the grid
    ''' never displays it.
    ''' </summary>
    Private Structure HK_AnalogOutoput_Struct_New
        Public FunctionCode As Integer ' Function code bit wise
        Public Output As Byte
        Public Voltage As Single
    End Structure
    ''' <summary>
    ''' Command 125, the analog output hot key of the 4.03 tables whose hot key numbers (80, 82, 86,
    ''' 156) this family shares.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 125
    End Sub
    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The columns are row number, function name and output percent.
        m_intTableTotalColumns = 3
        m_intTableTotalRows = m_objConfigurator.TotalAnalogOutputChannels
        ' InitializeTable, CopyData and the conversion all use the same version threshold, so the
        ' data size, parsing and display agree on one layout.
        If MemoryVersion >= 15 Then
            m_structHK = New HK_AnalogOutoput_Struct_New
        Else
            m_structHK = New HK_AnalogOutoput_Struct
        End If
        ' For example, 4 channels give 4 times the size of the chosen structure.
        m_intTotalTableDataSize = (m_intTableTotalRows * Utilities.sizeof(m_structHK))
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer
        Dim data_size As Integer = 1
        If MemoryVersion >= 15 Then
            ' Clearing first keeps repeated reads from growing the list past the row count.
            m_listStructHKNew.Clear()
            For i = 0 To m_intTableTotalRows - 1
                m_structHK = New HK_AnalogOutoput_Struct_New
                ' Each row's fields are converted in declaration order (function code, output,
                ' then voltage), one row after another.
                Utilities.ElementConverterA(conv_buf, m_structHK.FunctionCode, data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, m_structHK.Output, data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, m_structHK.Voltage, data_direction, data_size)
                m_listStructHKNew.Add(m_structHK)
            Next
        Else
            m_listStructHK.Clear()
            For i = 0 To m_intTableTotalRows - 1
                m_structHK = New HK_AnalogOutoput_Struct
                Utilities.ElementConverterA(conv_buf, m_structHK.FunctionCode, data_direction, data_size)
                Utilities.ElementConverterA(conv_buf, m_structHK.Output, data_direction, data_size)
                m_listStructHK.Add(m_structHK)
            Next
        End If
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("HK_ScalesAndFeedNo")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Function")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Analog Output") & " (%)"
        Return True
    End Function
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        If MemoryVersion >= 15 Then
            For i = 0 To m_intTableTotalRows - 1
                m_structHK = m_listStructHKNew(i)
                dg_table(i, 0) = i + 1
                ' A function code equal to NONE_DEVICE_ID marks a channel with no assigned device,
                ' so the row shows NONE and a dash placeholder instead of an output value.
                If m_structHK.FunctionCode <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                    ' The label joins the group's display name with the device number, so device 2
                    ' of a group shows as that name followed by "2".
                    dg_table(i, 1) = m_objDevicesGroupsManager.GroupNameForDisplay(m_structHK.FunctionCode) + m_objDevicesGroupsManager.DeviceNumber(m_structHK.FunctionCode).ToString
                    dg_table(i, 2) = m_structHK.Output
                Else
                    dg_table(i, 1) = "NONE"
                    dg_table(i, 2) = "- - -"
                End If
            Next
        Else
            For i = 0 To m_intTableTotalRows - 1
                m_structHK = m_listStructHK(i)
                dg_table(i, 0) = i + 1
                If m_structHK.FunctionCode <> m_objDevicesGroupsManager.NONE_DEVICE_ID Then
                    dg_table(i, 1) = m_objDevicesGroupsManager.GroupNameForDisplay(m_structHK.FunctionCode) + m_objDevicesGroupsManager.DeviceNumber(m_structHK.FunctionCode).ToString
                    dg_table(i, 2) = m_structHK.Output
                Else
                    dg_table(i, 1) = "NONE"
                    dg_table(i, 2) = "- - -"
                End If
            Next
        End If
    End Sub

End Class
