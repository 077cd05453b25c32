' Exposes a controller's ventilation-level settings table as a two-column grid of labels and
' values, using one of two binary layouts chosen by the table version. InitializeTable picks the
' structure for version 1 or 2 and records its size. CopyData moves that structure's fields to or
' from conv_buf in declaration order. ConvertDataFromStructureToDataTable fills the grid and
' snapshots it into help_array, ValueValidation checks each edited cell against per-row limits and
' restores the snapshot on bad input, and UpdateStruct writes the grid back into the structure.
' Version 2 inserts heading rows 0 and 5 and reorders the values, so row numbers in the display,
' conversion, update and validation methods must change together.
Imports System.Windows.Forms
Imports DalnoMex
Public Class Sys_VentilationLevels
    Inherits cPlatinumProTable

    ''' <summary>
    ''' The current settings structure, held as Object and created in InitializeTable. It is Nothing
    ''' until then, and its actual type decides which fields exist, since every access below is
    ''' resolved by name at run time.
    ''' </summary>
    Private m_structSysVentLevels As Object


#Region "Properties"
    ''' <summary>
    ''' Every property reads and writes through the late-bound structure, so each name used must
    ''' match a structure field exactly. Only this setter skips the write when the structure has not
    ''' been created yet.
    ''' </summary>
    Public Property FirstTunnelLevel() As Byte
        Get
            Return m_structSysVentLevels.FirstTunnelLevel
        End Get
        Set(ByVal value As Byte)
            If (m_structSysVentLevels IsNot Nothing) _
            Then m_structSysVentLevels.FirstTunnelLevel = value
        End Set
    End Property
    Public Property CycleTimeSec() As Int16
        Get
            Return m_structSysVentLevels.CycleTimeSec
        End Get
        Set(ByVal value As Int16)
            m_structSysVentLevels.CycleTimeSec = value
        End Set
    End Property
    Public Property TunnelExitDelay() As Int16
        Get
            Return m_structSysVentLevels.TunnelExitDelay
        End Get
        Set(ByVal value As Int16)
            m_structSysVentLevels.TunnelExitDelay = value
        End Set
    End Property
    Public Property Maxlevels() As Byte
        Get
            Return m_structSysVentLevels.Maxlevels
        End Get
        Set(ByVal value As Byte)
            m_structSysVentLevels.Maxlevels = value
        End Set
    End Property
    Public Property MaxFanToTunnel() As Byte
        Get
            Return m_structSysVentLevels.MaxFanToTunnel
        End Get
        Set(ByVal value As Byte)
            m_structSysVentLevels.MaxFanToTunnel = value
        End Set
    End Property
    Public Property DiffToExitTunnel() As Single
        Get
            Return m_structSysVentLevels.DiffToExitTunnel
        End Get
        Set(ByVal value As Single)
            m_structSysVentLevels.DiffToExitTunnel = value
        End Set
    End Property
    ''' <summary>
    ''' Exposed as TOutToExitTunnel but backed by the OutToExitTunnel field.
    ''' </summary>
    Public Property TOutToExitTunnel() As Single
        Get
            Return m_structSysVentLevels.OutToExitTunnel
        End Get
        Set(ByVal value As Single)
            m_structSysVentLevels.OutToExitTunnel = value
        End Set
    End Property
    ''' <summary>
    ''' EnableWindChill, WindChillLimit and RHEffect are fields only of Sys_VentLevels_Struct_Ver15,
    ''' so they resolve only when Table_Version is 2.
    ''' </summary>
    Public Property EnableWindChill() As Byte
        Get
            Return m_structSysVentLevels.EnableWindChill
        End Get
        Set(ByVal value As Byte)
            m_structSysVentLevels.EnableWindChill = value
        End Set
    End Property
    Public Property WindChillLimit() As Single
        Get
            Return m_structSysVentLevels.WindChillLimit
        End Get
        Set(ByVal value As Single)
            m_structSysVentLevels.WindChillLimit = value
        End Set
    End Property
    Public Property RHEffect() As Single
        Get
            Return m_structSysVentLevels.RHEffect
        End Get
        Set(ByVal value As Single)
            m_structSysVentLevels.RHEffect = value
        End Set
    End Property
    Public Property HighLevelDelay() As Int16
        Get
            Return m_structSysVentLevels.HighLevelDelay
        End Get
        Set(ByVal value As Int16)
            m_structSysVentLevels.HighLevelDelay = value
        End Set
    End Property
    Public Property LowLevelDelay() As Int16
        Get
            Return m_structSysVentLevels.LowLevelDelay
        End Get
        Set(ByVal value As Int16)
            m_structSysVentLevels.LowLevelDelay = value
        End Set
    End Property
#End Region

#Region "Class Functions"
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 103
        ' Column headers are hidden because column 0 carries each row's label text.
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' Table_Version is read only after the base call, so the layout choice sees whatever the
        ' base initialization left in it.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Version 1 gets fields totalling 20 bytes (four Byte, four Int16, two Single). Version 2
        ' adds two more Single fields for 28 bytes. Any other version leaves the field as it was.
        If (MyBase.Table_Version = 1) Then
            m_structSysVentLevels = New Sys_VentLevels_Struct
        ElseIf (MyBase.Table_Version = 2) Then
            m_structSysVentLevels = New Sys_VentLevels_Struct_Ver15
        End If

        ' The data size is taken from whichever structure was just chosen, so it follows the
        ' version.
        m_intTotalTableDataSize = Utilities.sizeof(m_structSysVentLevels)
    End Sub

#Region "Class Structuares"
    ''' <summary>
    ''' Version 1 layout, with Dummy filling the fourth byte ahead of the Int16 fields. Its field
    ''' order must stay in step with CopyDataVer1.
    ''' </summary>
    Private Structure Sys_VentLevels_Struct
        Dim Maxlevels As Byte
        Dim FirstTunnelLevel As Byte
        Dim MaxFanToTunnel As Byte
        Dim Dummy As Byte
        Dim HighLevelDelay As Int16
        Dim LowLevelDelay As Int16
        Dim CycleTimeSec As Int16
        Dim TunnelExitDelay As Int16
        Dim DiffToExitTunnel As Single
        Dim OutToExitTunnel As Single

    End Structure
    ''' <summary>
    ''' Version 2 layout: the same first ten positions as version 1, with EnableWindChill in Dummy's
    ''' place, and WindChillLimit and RHEffect appended.
    ''' </summary>
    Private Structure Sys_VentLevels_Struct_Ver15
        Dim Maxlevels As Byte
        Dim FirstTunnelLevel As Byte
        Dim MaxFanToTunnel As Byte
        Dim EnableWindChill As Byte
        Dim HighLevelDelay As Int16
        Dim LowLevelDelay As Int16
        Dim CycleTimeSec As Int16
        Dim TunnelExitDelay As Int16
        Dim DiffToExitTunnel As Single
        Dim OutToExitTunnel As Single
        Dim WindChillLimit As Single
        Dim RHEffect As Single
    End Structure
#End Region
#Region "Class Methods (Inherited)"
    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' The same t_int32 variable, starting at 1, is handed to every ElementConverterA call in
        ' turn. The calls follow the field order of Sys_VentLevels_Struct, and data_direction
        ' decides which way each field moves relative to conv_buf.
        Dim t_int32 As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.Maxlevels, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.FirstTunnelLevel, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.MaxFanToTunnel, data_direction, t_int32)
        ' Dummy is still converted, keeping the call sequence in step with every field of the
        ' structure.
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.Dummy, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.HighLevelDelay, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.LowLevelDelay, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.CycleTimeSec, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.TunnelExitDelay, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.DiffToExitTunnel, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.OutToExitTunnel, data_direction, t_int32)
    End Sub
    Public Sub CopyDataVer2(ByVal data_direction As DataDirection)
        ' Same sequence as CopyDataVer1 through OutToExitTunnel, with EnableWindChill in Dummy's
        ' slot and the two Ver15 fields last.
        Dim t_int32 As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.Maxlevels, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.FirstTunnelLevel, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.MaxFanToTunnel, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.EnableWindChill, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.HighLevelDelay, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.LowLevelDelay, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.CycleTimeSec, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.TunnelExitDelay, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.DiffToExitTunnel, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.OutToExitTunnel, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.WindChillLimit, data_direction, t_int32)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.RHEffect, data_direction, t_int32)
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Only version 2 uses the longer sequence; every other version falls back to CopyDataVer1.
        If (MyBase.Table_Version = 2) _
        Then CopyDataVer2(data_direction) _
        Else CopyDataVer1(data_direction)

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Column 0 holds the label texts, so it is never editable.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        If (MyBase.Table_Version = 1) _
        Then
            ' Rows 3 and 4 hold DiffToExitTunnel and OutToExitTunnel, shown with one decimal.
            dg_display.CellFormat(3, 1) = "{0:0.0}"
            dg_display.CellFormat(4, 1) = "{0:0.0}"
        Else
            ' Rows 0 and 5 are section headings whose values ConvertDataFromStructureToDataTable
            ' sets to empty strings, so they are locked and drawn as headers.
            dg_display.TheDataGrid.Rows(0).ReadOnly = True
            dg_display.SetRowAsHeader(0, 0)
            dg_display.TheDataGrid.Rows(5).ReadOnly = True
            dg_display.SetRowAsHeader(5, 0)

            dg_display.CellFormat(9, 1) = "{0:0.0}"
            dg_display.CellFormat(10, 1) = "{0:0.0}"

            ' Row 11 is EnableWindChill, edited as a combo box given the PP_Yes_No0 and PP_Yes_No1
            ' texts. These are the same keys ConvertDataFromStructureToDataTable builds from the
            ' stored byte.
            dg_display.CellPresentation(11, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(11, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(11, 1) = Language("PP_Yes_No1")
            ' Rows 12 and 13 are WindChillLimit and RHEffect.
            dg_display.CellFormat(12, 1) = "{0:0.0}"
            dg_display.CellFormat(13, 1) = "{0:0.0}"

        End If
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2

        ' Version 2 has 14 rows: twelve values plus the two heading rows. Other versions have 9,
        ' one per version 1 field except Dummy.
        If (MyBase.Table_Version = 2) _
        Then m_intTableTotalRows = 14 _
        Else m_intTableTotalRows = 9
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i_row_index As Integer
        If (MyBase.Table_Version = 1) _
        Then
            For i_row_index = 0 To m_intTableTotalRows - 1
                ' Labels come from keys PP_Set_Points33 through PP_Set_Points41, the row index
                ' offset by 33.
                dg_table(i_row_index, 0) = Language("PP_Set_Points" & CStr(i_row_index + 33))
            Next
            dg_table(0, 1) = m_structSysVentLevels.Maxlevels
            dg_table(1, 1) = m_structSysVentLevels.FirstTunnelLevel
            dg_table(2, 1) = m_structSysVentLevels.MaxFanToTunnel

            ' Temperature-type values pass through DiffToView for display. UpdateStruct sends them
            ' back through DiffToTransmit.
            dg_table(3, 1) = DiffToView(m_structSysVentLevels.DiffToExitTunnel)
            dg_table(4, 1) = DiffToView(m_structSysVentLevels.OutToExitTunnel)
            dg_table(5, 1) = m_structSysVentLevels.HighLevelDelay
            dg_table(6, 1) = m_structSysVentLevels.LowLevelDelay
            dg_table(7, 1) = m_structSysVentLevels.CycleTimeSec
            dg_table(8, 1) = m_structSysVentLevels.TunnelExitDelay
        Else
            For i_row_index = 0 To m_intTableTotalRows - 1
                ' Labels use keys PP_Set_Points_VentLevel0 through PP_Set_Points_VentLevel13,
                ' heading rows included.
                dg_table(i_row_index, 0) = Language("PP_Set_Points_VentLevel" & CStr(i_row_index))
            Next
            dg_table(0, 1) = ""
            dg_table(1, 1) = m_structSysVentLevels.Maxlevels
            dg_table(2, 1) = m_structSysVentLevels.CycleTimeSec
            dg_table(3, 1) = m_structSysVentLevels.HighLevelDelay
            dg_table(4, 1) = m_structSysVentLevels.LowLevelDelay

            dg_table(5, 1) = ""
            dg_table(6, 1) = m_structSysVentLevels.FirstTunnelLevel
            dg_table(7, 1) = m_structSysVentLevels.MaxFanToTunnel
            dg_table(8, 1) = m_structSysVentLevels.TunnelExitDelay

            dg_table(9, 1) = DiffToView(m_structSysVentLevels.DiffToExitTunnel)
            dg_table(10, 1) = DiffToView(m_structSysVentLevels.OutToExitTunnel)
            ' The stored byte selects the key; for example, 1 gives PP_Yes_No1.
            dg_table(11, 1) = Language("PP_Yes_No" & m_structSysVentLevels.EnableWindChill)
            dg_table(12, 1) = DiffToView(m_structSysVentLevels.WindChillLimit)
            dg_table(13, 1) = DiffToView(m_structSysVentLevels.RHEffect)

        End If
        ' Snapshots the filled grid into help_array, which ValueValidation restores from when an
        ' edit is rejected.
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' The row-to-field mapping here must mirror ConvertDataFromStructureToDataTable. The CByte
        ' and CShort conversions rely on ValueValidation having kept each cell within its limits.
        If (MyBase.Table_Version() = 1) _
        Then
            m_structSysVentLevels.Maxlevels = CByte(dg_table(0, 1))
            m_structSysVentLevels.FirstTunnelLevel = CByte(dg_table(1, 1))
            m_structSysVentLevels.MaxFanToTunnel = CByte(dg_table(2, 1))
            m_structSysVentLevels.DiffToExitTunnel = DiffToTransmit(CSng(dg_table(3, 1)))
            m_structSysVentLevels.OutToExitTunnel = DiffToTransmit(CSng(dg_table(4, 1)))
            m_structSysVentLevels.HighLevelDelay = CShort(dg_table(5, 1))
            m_structSysVentLevels.LowLevelDelay = CShort(dg_table(6, 1))
            m_structSysVentLevels.CycleTimeSec = CShort(dg_table(7, 1))
            m_structSysVentLevels.TunnelExitDelay = CShort(dg_table(8, 1))
        Else
            ' Heading rows 0 and 5 carry no value and are skipped.
            m_structSysVentLevels.Maxlevels = CByte(dg_table(1, 1))
            m_structSysVentLevels.CycleTimeSec = CShort(dg_table(2, 1))
            m_structSysVentLevels.HighLevelDelay = CShort(dg_table(3, 1))
            m_structSysVentLevels.LowLevelDelay = CShort(dg_table(4, 1))
            m_structSysVentLevels.FirstTunnelLevel = CByte(dg_table(6, 1))
            m_structSysVentLevels.MaxFanToTunnel = CByte(dg_table(7, 1))
            m_structSysVentLevels.TunnelExitDelay = CShort(dg_table(8, 1))

            m_structSysVentLevels.DiffToExitTunnel = DiffToTransmit(CSng(dg_table(9, 1)))
            m_structSysVentLevels.OutToExitTunnel = DiffToTransmit(CSng(dg_table(10, 1)))
            ' Unlike every other row, EnableWindChill is read from dg_display rather than
            ' dg_table.
            m_structSysVentLevels.EnableWindChill = CByte(dg_display(11, 1))
            m_structSysVentLevels.WindChillLimit = DiffToTransmit(CSng(dg_table(12, 1)))
            m_structSysVentLevels.RHEffect = DiffToTransmit(CSng(dg_table(13, 1)))
        End If
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim curr_str As Object
        curr_str = dg_table(row_num, col_num)
        ' An emptied cell is reverted to its last accepted value instead of being validated.
        If curr_str.ToString = "" _
            Then
            dg_table(row_num, col_num) = help_array(row_num, col_num) 'Return previous value
            Return
        End If

        ' Version 2 row 11 is the wind-chill combo, whose texts are not numeric, so it bypasses
        ' the numeric and range checks.
        If (MyBase.Table_Version = 2) And (row_num = 11) Then Return

        ' Non-numeric input, or input rejected by CheckMinus, reverts the cell.
        If Not Utilities.CheckMinus(curr_str) Or Not IsNumeric(curr_str) _
        Then
            dg_table(row_num, col_num) = help_array(row_num, col_num) 'Return previous value
            Return
        End If
        If (MyBase.Table_Version = 1) Then
            ' Limits for version 1 rows. Each temperature row's Celsius limits are 1.8 times those
            ' of the other unit; for example, row 3 allows 0.9 to 36 in Celsius against 0.5 to 20.
            Select Case row_num
                Case 0
                    max_val = 30
                    min_val = 1
                Case 1
                    max_val = 30
                    min_val = 0
                Case 2
                    ' MaxFanToTunnel is capped at 20 on UnitgPLmkV controllers and at 50 on all
                    ' others.
                    If m_enumPlatinumType = ControllerType.UnitgPLmkV Then max_val = 20 Else max_val = 50
                    min_val = 0
                Case 3
                    If temp_unit = TempUnits.Cel Then max_val = 36 : min_val = 0.9 Else max_val = 20 : min_val = 0.5
                Case 4
                    If temp_unit = TempUnits.Cel Then max_val = 90 : min_val = -90 Else max_val = 50 : min_val = -50
                Case 5, 6
                    max_val = 300
                    min_val = 10
                Case 7
                    max_val = 9999
                    min_val = 0
                Case 8
                    max_val = 300
                    min_val = 1
            End Select
        Else
            ' Version 2 applies the same limits at the new row positions; for example,
            ' FirstTunnelLevel is row 6 here but row 1 in version 1. Heading rows 0 and 5 match no
            ' case, so min and max stay 0.
            Select Case row_num
                Case 1
                    max_val = 30
                    min_val = 1
                Case 2
                    max_val = 9999
                    min_val = 0
                Case 3, 4
                    max_val = 300
                    min_val = 10
                Case 6
                    max_val = 30
                    min_val = 0
                Case 7
                    If m_enumPlatinumType = ControllerType.UnitgPLmkV Then max_val = 20 Else max_val = 50
                    min_val = 0
                Case 8
                    max_val = 300
                    min_val = 1
                Case 9
                    If temp_unit = TempUnits.Cel Then max_val = 36 : min_val = 0.9 Else max_val = 20 : min_val = 0.5
                Case 10
                    If temp_unit = TempUnits.Cel Then max_val = 90 : min_val = -90 Else max_val = 50 : min_val = -50
                Case 12
                    ' WindChillLimit allows 0 to 36 in Celsius or 0 to 20 otherwise. RHEffect
                    ' below allows 0 to 3.6 against 0 to 2, again a ratio of 1.8.
                    If temp_unit = TempUnits.Cel Then max_val = 36 : min_val = 0.0 Else max_val = 20 : min_val = 0
                Case 13
                    If temp_unit = TempUnits.Cel Then max_val = 3.6 : min_val = 0.0 Else max_val = 2 : min_val = 0

            End Select
        End If
        ' On rejection the message shows the applicable limits and the cell is restored. On
        ' acceptance help_array takes the new value, so a later bad edit reverts to it.
        If Not Utilities.CheckMinMaxValue(curr_str, min_val, max_val) Then
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), min_val, max_val)

            dg_table(row_num, col_num) = help_array(row_num, col_num) 'Return previous value
        Else
            help_array(row_num, col_num) = curr_str 'update old value for next time
        End If
    End Sub
#End Region 'Class Methods (Inherited)
#End Region 'Class Functions
End Class
