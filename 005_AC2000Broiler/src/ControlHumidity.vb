' Holds a target humidity and, from table version 2, a target CO2 value, and moves them between
' conv_buf and a two-column grid. Version 1 transfers only the humidity byte; version 2 transfers
' the CO2 Short first and then the humidity, and the grid gains a second row for CO2. Each public
' method dispatches on Table_Version with Select Case, so versions other than 1 and 2 do nothing,
' and PrepareGridForDisplay then reaches its end and returns the Boolean default, False. Edits are
' checked cell by cell against fixed ranges, and a rejected value is restored from help_array, the
' snapshot taken when the grid is filled.
Imports SolnoLio.cTable
Imports System.Windows.Forms.DataGridView
Imports System.Windows.Forms.DataGridTextBoxColumn
Imports System.Windows.Forms
Imports DalnoMex.Utilities
Imports DalnoMex.datagridDisplay
Imports DalnoMex.DataDirection


Public Class ControlHumidity
    Inherits cTable

    'humdity

    Private m_intTargetHumidity As Byte

    ''' <summary>
    ''' Used only in version 2, where it is transferred and shown in row 1 and validated against 0
    ''' to 5000.
    ''' </summary>
    Private m_intTargetCO2 As Short


    Public Sub New()

        m_intTableCommandID = Tablesi.Control_Humidity
        m_strTableName = "Humidity"
        enable_send_to = True

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Select Case Table_Version

            Case 1

                Call CopyDataVer1(data_direction)

            Case 2

                Call CopyDataVer2(data_direction)

        End Select

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim j As Integer

        j = 1
        ' The version 1 buffer carries only the humidity, converted with j starting at 1.
        ElementConverter(conv_buf, m_intTargetHumidity, data_direction, j, isBigEndian)

    End Sub

    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)

        Dim j As Integer

        j = 1
        ' In the version 2 buffer CO2 comes before humidity, so these two calls must stay in this
        ' order.
        ElementConverter(conv_buf, m_intTargetCO2, data_direction, j, isBigEndian)
        ElementConverter(conv_buf, m_intTargetHumidity, data_direction, j, isBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Select Case Table_Version

            Case 1

                Return DisplayDataGridVer1(dg_display)

            Case 2

                Return DisplayDataGridVer2(dg_display)

        End Select


    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = (Language("Ac2_Config_Col1")).ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = (Language("Ac2_Config_Col2")).ToString

        ' Only row 0 exists in version 1, so only the humidity cell gets a whole-number format.
        dg_display.CellFormat(0, 1) = "{0:0}"

        Return True

    End Function

    Private Function DisplayDataGridVer2(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = (Language("Ac2_Config_Col1")).ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = (Language("Ac2_Config_Col2")).ToString

        dg_display.CellFormat(0, 1) = "{0:0}"
        ' Version 2 adds the same whole-number format for the CO2 row.
        dg_display.CellFormat(1, 1) = "{0:0}"

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        ' The grid always has two columns, a label and a value. The row count follows the version;
        ' any other version leaves m_intTableTotalRows unchanged.
        m_intTableTotalColumns = 2

        Select Case Table_Version

            Case 1

                m_intTableTotalRows = 1

            Case 2

                m_intTableTotalRows = 2

        End Select

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        Select Case Table_Version

            Case 1

                Call UpdateDataGridVer1(dg_table)

            Case 2

                Call UpdateDataGridVer2(dg_table)

        End Select

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        ' Column 0 holds the translated row label and column 1 holds the value.
        dg_table(0, 0) = (Language("Ac2_Hum_Row")).ToString
        dg_table(0, 1) = m_intTargetHumidity

        ' The snapshot is taken after the values are in place, so help_array matches what the user
        ' first sees.
        Call UpdateHelpArray(dg_table)

    End Sub

    Private Sub UpdateDataGridVer2(ByRef dg_table As DalnoMex.datagridTable)

        dg_table(0, 0) = (Language("Ac2_Hum_Row")).ToString
        dg_table(1, 0) = (Language("Ac2_Hum_Row1")).ToString

        dg_table(0, 1) = m_intTargetHumidity
        dg_table(1, 1) = m_intTargetCO2

        ' Both rows are in place before the snapshot, so either one can be restored.
        Call UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case Table_Version

            Case 1

                Call UpdateStructVer1(dg_table, dg_display)

            Case 2

                Call UpdateStructVer2(dg_table, dg_display)

        End Select

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As datagridDisplay)

        ' The cell value is converted to Byte here; the 0 to 100 validation range keeps it within
        ' Byte range.
        m_intTargetHumidity = dg_table(0, 1)

    End Sub

    Private Sub UpdateStructVer2(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As datagridDisplay)

        m_intTargetHumidity = dg_table(0, 1)
        ' Row 1 holds CO2, so the row order here must match UpdateDataGridVer2.
        m_intTargetCO2 = dg_table(1, 1)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Select Case Table_Version

            Case 1

                Call ValueValidationVer1(row_num, col_num, dg_table)

            Case 2

                Call ValueValidationVer2(row_num, col_num, dg_table)

        End Select

    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        ' Both limits start at 0, so any row not listed in the Select Case would accept only 0.
        Dim Min_Human As Object = 0
        Dim Max_Human As Object = 0
        Dim dg_value As Object

        dg_value = dg_table(row_num, col_num)

        ' A value that fails CheckMinus or is not numeric is put back to the snapshot. VB Or
        ' evaluates both checks.
        If Not CheckMinus(dg_value) Or Not IsNumeric(dg_value) Then

            dg_table(row_num, col_num) = help_array(row_num, col_num)

        Else

            Select Case row_num
                Case 0
                    Min_Human = 0
                    Max_Human = 100
            End Select

            ' For example, 120 typed in the humidity row fails the 0 to 100 check: the message
            ' shows 0 and 100, and the cell reverts to the snapshot.
            If Not CheckMinMaxValue(dg_value, Min_Human, Max_Human) Then

                Call ShowMinMaxMsg(Language("Ac2_Msg0"), Min_Human, Max_Human)
                dg_table(row_num, col_num) = help_array(row_num, col_num)

            Else

                ' An accepted value becomes the new snapshot, so a later rejected edit reverts to
                ' it and not to the value first loaded.
                help_array(row_num, col_num) = dg_value

            End If

        End If

    End Sub

    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim Min_Human As Object = 0
        Dim Max_Human As Object = 0
        Dim dg_value As Object

        dg_value = dg_table(row_num, col_num)

        ' Same checks as in version 1, applied to either row.
        If Not CheckMinus(dg_value) Or Not IsNumeric(dg_value) Then

            dg_table(row_num, col_num) = help_array(row_num, col_num)

        Else

            Select Case row_num
                Case 0
                    Min_Human = 0
                    Max_Human = 100
                ' CO2 row range: 800 is accepted and stored in help_array(1, 1), while 6000 shows
                ' the message and reverts.
                Case 1
                    Min_Human = 0
                    Max_Human = 5000
            End Select

            If Not CheckMinMaxValue(dg_value, Min_Human, Max_Human) Then

                Call ShowMinMaxMsg(Language("Ac2_Msg0"), Min_Human, Max_Human)
                dg_table(row_num, col_num) = help_array(row_num, col_num)

            Else

                help_array(row_num, col_num) = dg_value

            End If

        End If

    End Sub

End Class
