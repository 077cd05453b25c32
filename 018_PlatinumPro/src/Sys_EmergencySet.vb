' Defines the emergency and backup settings table, which moves these values between a byte buffer,
' a seven-row grid and the struct m_structEmergency. CopyData packs or unpacks the struct in a
' fixed field order, and ConvertDataFromStructureToDataTable fills the grid from the struct.
' ValueValidation then checks each edited cell against help_array, which holds the last accepted
' value for every cell. UpdateStruct writes the grid back into the struct, so a full edit runs
' from struct to grid, through validation, then back to struct.
Imports DalnoMex
Imports System.Windows.Forms
Public Class Sys_EmergencySet
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Holds the backup diff values as stored values; the grid, LowDiff and HighDiff show them
    ''' through DiffToView.
    ''' </summary>
    Public m_structEmergency As Sys_EmergencySet_Struct

#Region "Properties"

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

#End Region

#Region "Methods"

    Public Sub New()
        ' Command ID 113 and the table name identify this table; the header row is hidden because
        ' each row carries its own label in column 0.
        m_intTableCommandID = 113
        enable_send_to = True
        _ShowColumnsHeader = False
        m_strTableName = "PB_Menu_S_8_8"
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Every field uses the same conv_buf and the running position num, which starts at 1, so
        ' the order of these calls is the buffer layout; reordering them changes what is read or
        ' written.
        Dim num As Integer = 1
        ElementConverterA(conv_buf, m_structEmergency.Fans_Delay, data_direction, num)
        ElementConverterA(conv_buf, m_structEmergency.Dummy, data_direction, num)
        ElementConverterA(conv_buf, m_structEmergency.MV_Day_1_On, data_direction, num)
        ElementConverterA(conv_buf, m_structEmergency.MV_Day_1_Off, data_direction, num)
        ElementConverterA(conv_buf, m_structEmergency.MV_Day_50_On, data_direction, num)
        ElementConverterA(conv_buf, m_structEmergency.MV_Day_50_Off, data_direction, num)
        ElementConverterA(conv_buf, m_structEmergency.Backup_Low_Diff, data_direction, num)
        ElementConverterA(conv_buf, m_structEmergency.Back_High_Diff, data_direction, num)
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True

        ' Rows 2 to 6 hold whole-number values, while rows 0 and 1 hold converted diffs and show
        ' one decimal.
        For i = 2 To m_intTableTotalRows - 1
            dg_display.CellFormat(i, 1) = "{0:0}"
        Next
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0.0}"

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 7
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Because + binds tighter than &, the label keys run from PP_Set_Points72 for row 0 to
            ' PP_Set_Points78 for row 6.
            dg_table(i, 0) = Language("PP_Set_Points" & i + 72)
        Next
        ' The grid lists the high diff first, the reverse of the buffer order, so row indexes here
        ' do not follow CopyData.
        dg_table(0, 1) = DiffToView(m_structEmergency.Back_High_Diff)
        dg_table(1, 1) = DiffToView(m_structEmergency.Backup_Low_Diff)
        dg_table(2, 1) = m_structEmergency.MV_Day_1_On
        dg_table(3, 1) = m_structEmergency.MV_Day_1_Off
        dg_table(4, 1) = m_structEmergency.MV_Day_50_On
        dg_table(5, 1) = m_structEmergency.MV_Day_50_Off
        dg_table(6, 1) = m_structEmergency.Fans_Delay
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_structEmergency.Back_High_Diff = DiffToTransmit(CSng(dg_table(0, 1)))
        m_structEmergency.Backup_Low_Diff = DiffToTransmit(CSng(dg_table(1, 1)))
        m_structEmergency.MV_Day_1_On = CShort(dg_table(2, 1))
        m_structEmergency.MV_Day_1_Off = CShort(dg_table(3, 1))
        m_structEmergency.MV_Day_50_On = CShort(dg_table(4, 1))
        m_structEmergency.MV_Day_50_Off = CShort(dg_table(5, 1))
        ' Row 6 is converted with CByte; the 0 to 250 limit in ValueValidation keeps it in range.
        m_structEmergency.Fans_Delay = CByte(dg_table(6, 1))

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim temp_object As Object = dg_table(row_num, col_num)

        ' An empty cell is restored from help_array instead of being rejected with a message.
        If temp_object.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If


        Dim minus As Boolean = CheckMinus(temp_object)
        If Not minus Or Not IsNumeric(temp_object) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Row 0 accepts DiffToView(0) up to DiffToView(25), and row 1 accepts DiffToView(-25) up
        ' to DiffToView(0), so the high diff is never negative and the low diff is never positive.
        Select Case row_num
            Case 0
                max = DiffToView(25)
                min = DiffToView(0)
            Case 1
                max = DiffToView(0)
                min = DiffToView(-25)
            Case 2 To 5
                max = 999
                min = 0
            Case 6
                max = 250
                min = 0
        End Select
        If Not CheckMinMaxValue(temp_object, min, max) Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Only an accepted value updates help_array, so later bad input falls back to it.
            help_array(row_num, col_num) = temp_object
        End If
    End Sub

#End Region
End Class
