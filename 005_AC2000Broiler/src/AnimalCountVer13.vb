' Presents the same two-row animal count view on top of the NewVerHistoryMortality base. Row 0 is
' the editable initial count, taken from and stored into m_objInitiatePoultry. Row 1 is read-only
' and shows that count less mortality. Each accepted edit of row 0 rewrites row 1, and
' transmitting sends only the poultry table after copying it to the buffer.
Imports DalnoMex
Imports ZalviNo
Imports SolnoLio
Public Class AnimalCountVer13 : Inherits NewVerHistoryMortality

    Sub New()
        Me.m_listStrColumnsCaptionsKeys = New List(Of String)({"Animal Count", "Updated Count"})
        m_intNofRecordsInBlockSizeInBytes = 4
        m_intCurrentPCIndex = 0
        m_intStartColumnIndexForConvertDataForUpload = 1
        m_intStartRowIndexForConvertDataForUpload = 0
        m_boolConvertDataForUpload = True
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' The indexer takes column then row, so this is the remaining-count cell.
        dg_display.TheDataGrid(1, 1).ReadOnly = True
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("Ac2_Config_Col1")).ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("Ac2_Config_Col2")).ToString

        Return True

    End Function
    
    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 2
        Me.m_intTableTotalRows = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language("Ac2_Animal_Count_Row0")
        dg_table(0, 1) = m_objInitiatePoultry.InitPoultry
        dg_table(1, 0) = Language("Ac2_Port_Row1")
        ' The remaining count is initial birds minus m_intMortalitySum; 500 with 12 dead shows
        ' 488.
        dg_table(1, 1) = m_objInitiatePoultry.InitPoultry - m_intMortalitySum
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_objInitiatePoultry.InitPoultry = dg_table(0, 1)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim Min As Object = 0
        Dim Max As Object = 0


        Dim CellValue As Object = dg_table(row_num, col_num)
        ' Negative or non-numeric input is rolled back to the snapshot in help_array without any
        ' message.
        If ((Utilities.CheckMinus(CellValue)) = False) Or (IsNumeric(CellValue) = False) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        ' Only row 0 is bounded, from 0 to 99999; other rows keep both limits at 0.
        Select Case row_num
            Case 0
                Min = 0
                Max = 99999
        End Select

        If Utilities.CheckMinMaxValue(CellValue, Min, Max) = False Then
            Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), Min, Max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            ' A rejected count also restores the row below, so the derived figure does not drift.
            dg_table(row_num + 1, col_num) = help_array(row_num + 1, col_num)
            Return
        End If

        ' This recalculation subtracts element 2 of m_intAccumulateForDay. For example, 800
        ' entered with 25 there gives 775, which is written to both the grid and the snapshot.
        Dim NewMortality As Integer = CellValue - (m_intAccumulateForDay(2))
        dg_table(row_num + 1, col_num) = NewMortality
        help_array(row_num + 1, col_num) = NewMortality
        help_array(row_num, col_num) = CellValue

        Return

    End Sub

    ''' <summary>
    ''' Only the initiate-poultry table is copied and sent; the offset argument is unused.
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        m_objInitiatePoultry.CopyData(0)
        Return MyBase.m_objInitiatePoultry.TransmitData(Primery)
    End Function

End Class
