' Maps a fogger settings record (temperature and humidity hysteresis plus a start and a last
' level) between conv_buf and a two-column, four-row grid. CopyData serializes the record, and
' ConvertDataFromStructureToDataTable fills the grid and snapshots it into help_array.
' ValueValidation checks each edit, and UpdateStruct writes the grid back. All of it runs only
' when Table_Version is 1. Validation links rows 2 and 3, so an edit cannot leave the last level
' below the start level.
Imports System.Windows.Forms

Public Class Sys_Foggers
    Inherits SolnoLio.cTable
    Dim foggers As Sys_Foggers_Struct

    Public Sub New()
        Me.m_intTableCommandID = 107
        Me._ShowColumnsHeader = False
        Me.m_strTableName = ""
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If MyBase.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        ' The fields are passed with the levels first and the hysteresis values last, the reverse
        ' of the grid, whose first row is temperature hysteresis.
        DalnoMex.Utilities.ElementConverter(conv_buf, foggers.FoggMinLevel, data_direction, 1, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, foggers.FoggMaxLevel, data_direction, 1, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, foggers.Foog_Temp_Hyst, data_direction, 1, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, foggers.Foog_Hum_Hyst, data_direction, 1, Me.IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If MyBase.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Column 0 holds the labels and is locked against editing.
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.CellFormat(0, 1) = "{0:0.0}"         'Tempetature Hysterisis
        dg_display.CellFormat(1, 1) = "{0:0.0}"         'Humidity Hysterisis
        dg_display.CellFormat(2, 1) = "{0:0}"           'StartLevel
        dg_display.CellFormat(3, 1) = "{0:0}"           'LastLevel
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If MyBase.Table_Version = 1 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 4
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        For i As Integer = 0 To Me.m_intTableTotalRows - 1
            ' Row labels come from PPE_Set_Point67 through PPE_Set_Point70.
            dg_table(i, 0) = Me.Language.Item("PPE_Set_Point" & (i + 67).ToString)
        Next
        ' Only the temperature hysteresis passes through DiffToView; humidity hysteresis and the
        ' levels are shown as stored.
        dg_table(0, 1) = DiffToView(foggers.Foog_Temp_Hyst)
        dg_table(1, 1) = foggers.Foog_Hum_Hyst
        dg_table(2, 1) = foggers.FoggMinLevel
        dg_table(3, 1) = foggers.FoggMaxLevel
        Me.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If MyBase.Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' DiffToTransmit undoes the DiffToView from loading, so the temperature hysteresis returns
        ' to stored units.
        foggers.Foog_Temp_Hyst = Me.DiffToTransmit(dg_table(0, 1))
        foggers.Foog_Hum_Hyst = dg_table(1, 1)
        foggers.FoggMinLevel = dg_table(2, 1)
        foggers.FoggMaxLevel = dg_table(3, 1)
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim tmp_val As Object = dg_table(row_num, col_num)

        If tmp_val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If DalnoMex.Utilities.CheckMinus(tmp_val) = False Or IsNumeric(tmp_val) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            Case 0
                ' The bounds 0.2 to 10 are converted with DiffToView so they match what the grid
                ' displays.
                min_val = DiffToView(0.2)
                max_val = DiffToView(10)
            Case 1
                max_val = 10
                min_val = 1
            Case 2
                max_val = 30
                min_val = 0
                ' A valid start level above the current last level raises the last level to match.
                ' For example, entering 20 while row 3 holds 15 sets both to 20 and records both
                ' in help_array. Val compares the numeric forms of the two cells.
                If DalnoMex.Utilities.CheckMinMaxValue(tmp_val, min_val, max_val) Then
                    If Val(tmp_val) > Val(dg_table(row_num + 1, col_num)) Then
                        dg_table(row_num + 1, col_num) = tmp_val
                        help_array(row_num, col_num) = tmp_val
                        help_array(row_num + 1, col_num) = tmp_val
                    Else
                        help_array(row_num, col_num) = tmp_val
                    End If
                Else
                    ' An out-of-range start level shows the allowed range and reverts to the last
                    ' accepted value.
                    DalnoMex.Utilities.ShowMinMaxMsg(Me.Language.Item("PPE_Message3"), min_val, max_val)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                End If
                ' Returns here so the shared range check below does not run a second time for row
                ' 2.
                Exit Sub
            Case 3
                ' The last level's lower bound is the start level now in the grid. With row 2 at
                ' 12, an entry of 10 is rejected and the message shows 12 to 30.
                min_val = dg_table(row_num - 1, 1)
                max_val = 30
        End Select

        If DalnoMex.Utilities.CheckMinMaxValue(tmp_val, min_val, max_val) = False Then
            DalnoMex.Utilities.ShowMinMaxMsg(Me.Language.Item("PPE_Message3"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = tmp_val
        End If
    End Sub
End Class
