' Edits a curtain-level table whose version-4 layout carries three fields, of which two are shown
' in a two-row grid. CopyData moves the structure to and from conv_buf, and
' ConvertDataFromStructureToDataTable fills the grid and snapshots it into help_array.
' ValueValidation checks each edited cell against that snapshot, and UpdateStruct copies the grid
' back into the structure. The curtain step is also exposed read-only as StagesForCalibration.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex.Utilities

Public Class Sys_CurtainLevel
    Inherits cTable

    Friend curt_level As Sys_CurtainLevel_Struct

    Public Sub New()

        m_intTableCommandID = 110
        _ShowColumnsHeader = False
        m_strTableName = "PP_Set_Points13"
    End Sub

    Public ReadOnly Property StagesForCalibration As Byte
        Get
            StagesForCalibration = curt_level.Curtain_Step
        End Get
    End Property

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If Table_Version = 4 Then
            CopyDataVer4(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' The Dummy field sits between the two shown values in the buffer layout. It never appears in
    ''' the grid, so it keeps whatever CopyData last read into it.
    ''' </summary>
    Private Sub CopyDataVer4(data_direction As DalnoMex.DataDirection)
        Dim size As Int32 = 1

        ElementConverter(conv_buf, curt_level.Curtain_Step, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, curt_level.Dummy, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, curt_level.TR_CurtStopFan, data_direction, size, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Table_Version = 4 Then
            ' For any version other than 4 nothing is assigned, and the function returns False.
            PrepareGridForDisplay = DisplayDataGridVer4(dg_display)
        Else

        End If

    End Function

    Private Function DisplayDataGridVer4(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Int32
        Dim note_label As Label = New Label

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        'Set Format
        For i = 0 To 1
            dg_display.CellFormat(i, 1) = "{0:0}"
        Next

        'Add label - Note
        note_label = dg_display.TheDataGrid.Parent.Controls("lblNote")
        note_label.Visible = True

        note_label.Text = Language("PPE_Message_Curtain1") & vbNewLine
        note_label.Text = note_label.Text & Language("PPE_Message_Curtain2") & vbNewLine
        note_label.Text = note_label.Text & Language("PPE_Message_Curtain3")
        note_label.Text = note_label.Text & Language("PPE_Message_Curtain4")

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 4 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 2
        Else

        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 4 Then
            UpdateDataGridVer4(dg_table)
        Else

        End If
    End Sub

    Private Sub UpdateDataGridVer4(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Int32

        'First colum
        For i = 1 To m_intTableTotalRows
            ' The loop is 1-based, so i - 1 is the row, and the keys are PPE_Set_Point58 and
            ' PPE_Set_Point59.
            dg_table(i - 1, 0) = Language("PPE_Set_Point" & i + 57)
        Next
        dg_table(0, 1) = curt_level.Curtain_Step
        dg_table(1, 1) = curt_level.TR_CurtStopFan

        ' Run after both values are set, so help_array holds the values just loaded, which later
        ' rejected edits fall back to.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 4 Then
            UpdateStructVer4(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer4(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        With dg_table
            curt_level.Curtain_Step = .Data(0, 1)
            curt_level.TR_CurtStopFan = .Data(1, 1)
        End With
    End Sub

    Public Overrides Sub ValueValidation(row_num As Int32, col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 4 Then
            ValueValidationVer4(row_num, col_num, dg_table)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Each rejected entry is replaced by the cell's help_array value, the last accepted or loaded
    ''' value; only an accepted entry updates help_array.
    ''' </summary>
    Private Sub ValueValidationVer4(row_num As Int32, col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)

        Dim minumum As Object = 0
        Dim maximum As Object = 0
        Dim wanted_value As Object

        wanted_value = dg_table.Data(row_num, col_num)

        ' A cleared cell is treated as a cancel and restored, not validated.
        If (wanted_value.ToString = "") Then
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If (Not CheckMinus(wanted_value) Or Not IsNumeric(wanted_value)) Then
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Row 0 (curtain step) accepts 3 to 99 and row 1 accepts 0 to 999. For example, entering 2
        ' in row 0 fails CheckMinMaxValue, so the message is shown with 3 and 99 and the old value
        ' returns.
        Select Case row_num
            Case 0
                minumum = 3
                maximum = 99
            Case 1
                maximum = 999
                minumum = 0
        End Select

        If (Not CheckMinMaxValue(wanted_value, minumum, maximum)) Then
            ShowMinMaxMsg(Language("PPE_Message3"), minumum, maximum)
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = wanted_value
        End If

    End Sub

End Class
