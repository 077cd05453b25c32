' Holds one emergency-settings structure and moves it between the controller buffer, a two-column
' grid and back, for table version 2 only. CopyData packs or unpacks the structure through
' conv_buf, and ConvertDataFromStructureToDataTable fills the grid and snapshots it with
' UpdateHelpArray. ValueValidation checks each edited cell against that snapshot, and UpdateStruct
' writes the grid back into the structure before CopyData packs it again. The two differential
' fields pass through DiffToView on the way to the screen and DiffToTransmit on the way back,
' while the other fields are copied unchanged.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex

Public Class Sys_EmergencySet
    Inherits cTable


    ''' <summary>
    ''' Shared state: it is filled by CopyData from the buffer or by UpdateStruct from the grid, and
    ''' it is read by the properties and the grid methods.
    ''' </summary>
    Public m_structEmergency As Sys_EmergencySet_Struct


    Public Sub New()
        m_intTableCommandID = &H71
        _ShowColumnsHeader = False
        m_strTableName = "PB_Menu_S_8_8"
    End Sub

    ''' <summary>
    ''' Returns the low differential converted to display units, the same conversion the grid
    ''' applies to row 1.
    ''' </summary>
    Public ReadOnly Property LowDiff() As Single
        Get
            Return DiffToView(m_structEmergency.Backup_Low_Diff)
        End Get
    End Property
    Public ReadOnly Property HighDiff() As Single
        Get
            Return DiffToView(m_structEmergency.Back_High_Diff)
        End Get
    End Property

    ''' <summary>
    ''' Any Table_Version other than 2 leaves both the structure and the buffer untouched.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 2 Then CopyDataVer2(data_direction)

    End Sub
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)


        ' The fields are converted in this fixed sequence and share one offset that starts at 1,
        ' so their order here decides which buffer position each field uses. Dummy keeps its slot
        ' even though no grid row shows it.
        Dim offset As Integer = 1

        Utilities.ElementConverterA(conv_buf, m_structEmergency.Fans_Delay, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structEmergency.Dummy, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structEmergency.MV_Day_1_On, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structEmergency.MV_Day_1_Off, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structEmergency.MV_Day_50_On, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structEmergency.MV_Day_50_Off, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structEmergency.Backup_Low_Diff, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structEmergency.Back_High_Diff, data_direction, offset)

    End Sub
    ''' <summary>
    ''' For other versions the function ends without a Return, so it yields the Boolean default
    ''' False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean


        If Table_Version = 2 Then
            Return DisplayDataGridVer2(dg_display)


        Else 'Table Version = 1
        End If


    End Function
    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Integer

        With dg_display
            .set_ColumnAlignment(1, DataGridViewContentAlignment.MiddleCenter)
            .TheDataGrid.Columns(0).ReadOnly = True
            'select query format for values
            For i = 2 To m_intTableTotalRows - 1
                .set_CellFormat(i, 1, "{0:0}")
            Next
            .set_CellFormat(0, 1, "{0:0.0}")
            .set_CellFormat(1, 1, "{0:0.0}")

        End With

        Return True

    End Function
    Public Overrides Sub SetRowsAndColsNum()


        If Table_Version = 2 Then
            m_intTableTotalColumns = 2
            ' The seven rows are two differentials, four MV day on/off values and the fan delay.
            m_intTableTotalRows = 7
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


        If Table_Version = 2 Then
            UpdateDataGridVer2(dg_table)
        End If

    End Sub
    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)

        Dim i As Integer
        ' Labels come from consecutive language keys because + binds tighter than &: i = 0 gives
        ' PP_Set_Points72 and i = 6 gives PP_Set_Points78.
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0, -1) = Language("PP_Set_Points" & i + 72)
        Next

        ' The grid order differs from the buffer order: the high differential is row 0 and the low
        ' one is row 1, and UpdateStructVer2 must read them back with the same mapping.
        dg_table(0, 1, -1) = DiffToView(m_structEmergency.Back_High_Diff)
        dg_table(1, 1, -1) = DiffToView(m_structEmergency.Backup_Low_Diff)
        dg_table(2, 1, -1) = m_structEmergency.MV_Day_1_On
        dg_table(3, 1, -1) = m_structEmergency.MV_Day_1_Off
        dg_table(4, 1, -1) = m_structEmergency.MV_Day_50_On
        dg_table(5, 1, -1) = m_structEmergency.MV_Day_50_Off
        dg_table(6, 1, -1) = m_structEmergency.Fans_Delay

        ' Snapshots the loaded values into help_array, which validation uses as the fallback for
        ' rejected input.
        UpdateHelpArray(dg_table)

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)


        If Table_Version = 2 Then
            UpdateStructVer2(dg_table, dg_display)
        End If

    End Sub

    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        ' Mirrors the row mapping of UpdateDataGridVer2 exactly, and DiffToTransmit reverses the
        ' DiffToView conversion applied for display.
        m_structEmergency.Back_High_Diff = DiffToTransmit(dg_table(0, 1, -1))
        m_structEmergency.Backup_Low_Diff = DiffToTransmit(dg_table(1, 1, -1))
        m_structEmergency.MV_Day_1_On = dg_table(2, 1, -1)
        m_structEmergency.MV_Day_1_Off = dg_table(3, 1, -1)
        m_structEmergency.MV_Day_50_On = dg_table(4, 1, -1)
        m_structEmergency.MV_Day_50_Off = dg_table(5, 1, -1)
        m_structEmergency.Fans_Delay = dg_table(6, 1, -1)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)


        If Table_Version = 2 Then
            ValueValidationVer2(row_num, col_num, dg_table)
        End If

    End Sub

    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        'variables set min & max values for the table
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim entered_val As Object = dg_table(row_num, col_num, -1)


        ' An empty cell gets the last accepted value back instead of being stored.
        If entered_val.ToString = "" Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' A value that fails CheckMinus or is not numeric is reverted the same way.
        If (Utilities.CheckMinus(entered_val) = False) Or (Not IsNumeric(entered_val)) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' The high differential must lie between the display forms of 0 and 25, and the low one
        ' between those of -25 and 0, so the two cannot cross. Rows 2 to 5 allow 0 to 999, and the
        ' fan delay allows 0 to 250.
        Select Case row_num
            Case 0
                max_val = DiffToView(25)
                min_val = DiffToView(0)
            Case 1
                max_val = DiffToView(0)
                min_val = DiffToView(-25)
            Case 2 To 5
                max_val = 999
                min_val = 0
            Case 6
                max_val = 250
                min_val = 0
        End Select

        If Utilities.CheckMinMaxValue(entered_val, min_val, max_val) = False Then
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), min_val, max_val) ' error message: value outside min/max limits
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            ' An accepted value replaces the snapshot, so it becomes the fallback for the next
            ' failed edit.
            help_array(row_num, col_num) = entered_val
        End If

    End Sub


End Class
