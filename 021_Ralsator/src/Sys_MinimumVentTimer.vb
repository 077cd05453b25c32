''' <summary>
''' Edits five yes/no curtain flags that are packed as bits 0 to 4 of the Curtain field in the
''' minimum ventilation settings of the system parameters. CopyData takes Min_Vent after the base
''' class copies the system parameters. ConvertDataFromStructureToDataTable unpacks the bits into
''' five grid rows of Yes/No text. UpdateStruct packs the edited rows back and stores them in
''' m_objSystemParameters.Min_Vent. Only table versions 5, 7 and 9 are handled; others leave the
''' grid and the settings untouched.
''' </summary>
Public Class Sys_MinimumVentTimer
    Inherits SystemParameters

    Private min_vent As Sys_MinVent_Struct
    Const ARRAY_SIZE As Byte = 5
    Dim curtains(ARRAY_SIZE - 1) As Byte

    Sub New()
        m_intTableCommandID = TableCommandType.SystemParameters
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' The base copy runs first so that m_objSystemParameters.Min_Vent holds current values
        ' before they are taken.
        MyBase.CopyData(data_direction)
        min_vent = m_objSystemParameters.Min_Vent
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 5 Or Table_Version = 7 Or _
            Table_Version = 9 Then
            Return DisplayDataGridVer5(dg_display)
        Else
            'ver 301 and above
        End If
    End Function

    Private Function DisplayDataGridVer5(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' The value column becomes a combo box, and the PP_Yes_No0 and PP_Yes_No1 texts are
        ' assigned to each row's list; the label column is read-only.
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
        For i = 0 To m_intTableTotalRows - 1
            dg_display.ComboCellList(i, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(i, 1) = Language("PP_Yes_No1")
        Next
        Return True
    End Function


    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 5 Or Table_Version = 7 Or _
            Table_Version = 9 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 5
        End If
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 5 Or Table_Version = 7 Or _
           Table_Version = 9 Then
            UpdateDataGridVer5(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer5(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Row labels use the language keys PP_S_Set_Points15 to PP_S_Set_Points19.
            dg_table(i, 0) = Language("PP_S_Set_Points" & 15 + i)
        Next
        ' Each bit is masked and divided by its weight to give 0 or 1, which selects PP_Yes_No0 or
        ' PP_Yes_No1; with Curtain = 5, rows 0 and 2 show PP_Yes_No1.
        dg_table(0, 1) = Language("PP_Yes_No" & (min_vent.Curtain And &H1))
        dg_table(1, 1) = Language("PP_Yes_No" & ((min_vent.Curtain And &H2) / 2))
        dg_table(2, 1) = Language("PP_Yes_No" & ((min_vent.Curtain And &H4) / 4))
        dg_table(3, 1) = Language("PP_Yes_No" & ((min_vent.Curtain And &H8) / 8))
        dg_table(4, 1) = Language("PP_Yes_No" & ((min_vent.Curtain And &H10) / 16))

        UpdateHelpArray(dg_table)
    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_Display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 5 Or Table_Version = 7 Or _
            Table_Version = 9 Then
            UpdateStructVer5(dg_table, dg_Display)
        End If
    End Sub


    Private Sub UpdateStructVer5(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i As Integer

        ' Reset before summing, because the loop below adds weights onto it.
        min_vent.Curtain = 0
        For i = 0 To ARRAY_SIZE - 1
            ' Any cell text other than the PP_Yes_No0 string counts as set.
            If dg_table(i, 1) = Language("PP_Yes_No0") Then
                curtains(i) = 0
            Else
                curtains(i) = 1
            End If
        Next
        ' Weights 1 to 16 restore each row's bit, and each weighted value fits in a Byte; with
        ' rows 0 and 2 set, the sum is 1 + 4 = 5.
        curtains(0) *= 1
        curtains(1) *= 2
        curtains(2) *= 4
        curtains(3) *= 8
        curtains(4) *= 16
        For i = 0 To ARRAY_SIZE - 1
            min_vent.Curtain += curtains(i)
        Next
        m_objSystemParameters.Min_Vent = min_vent

    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
End Class
