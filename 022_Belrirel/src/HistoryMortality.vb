''' <summary>
''' Holds up to 80 days of mortality history for three groups; each day records mortality, culled,
''' total, a percentage and an update value per group. CopyData unpacks the controller buffer into
''' his_mortality, and SetRowsAndColsNum sizes the grid from the growth day.
''' ConvertDataFromStructureToDataTable lays each group out as five columns, and LoadChart plots the
''' counts. The copy, sizing and grid steps act only for table version 1. The grid is read-only, and
''' UpdateStruct is empty, so nothing flows back into the records.
''' </summary>
Public Class HistoryMortality
    Inherits SolnoLio.cPlatinumTable

    Friend his_mortality(79) As HistoryMortality_Struct

    ''' <summary>
    ''' Day offset of the first row, set by SetRowsNumber: the growth day minus 80 once more than 80
    ''' days have passed, otherwise 0.
    ''' </summary>
    Private first_day As Int16


    Public Sub New()

        m_intTableCommandID = &H59

        ' Initialize allocates each record's five arrays; until then they are Nothing and cannot
        ' be indexed by the converters.
        For index As Integer = 0 To 79
            his_mortality(index).Initialize()
        Next
        struct_size = Len(his_mortality(0))
        select_last_row = True
        m_intRecordSize = struct_size

    End Sub

#Region "---------------->Public Properties"

    ''' <summary>
    ''' Default indexer returning the record at i, from 0 to 79. The structure comes back as a copy,
    ''' but its arrays are still shared with the stored record.
    ''' </summary>
    Default Public ReadOnly Property HisMortality(ByVal i As Integer) As HistoryMortality_Struct
        Get
            Return his_mortality(i)
        End Get
    End Property


#End Region

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If MyBase.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim pos As Integer
        Dim i As Integer

        Dim c As Integer = 1
        Try
            i = 0
            ' pos advances one record size at a time up to m_intTotalTableDataSize, so the
            ' received data size sets how many records are converted, while i counts them from 0.
            For pos = 1 To m_intTotalTableDataSize Step Len(his_mortality(0))

                ' Within each record the buffer order is Mortality 0 to 2, Culled 0 to 2, Total 0
                ' to 2, Precent 0 to 2, then Update 0 to 2, with c passed to every call.
                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Mortality(0), data_direction, c, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Mortality(1), data_direction, c, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Mortality(2), data_direction, c, MyBase.IsBigEndian)

                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Culled(0), data_direction, c, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Culled(1), data_direction, c, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Culled(2), data_direction, c, MyBase.IsBigEndian)

                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Total(0), data_direction, c, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Total(1), data_direction, c, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Total(2), data_direction, c, MyBase.IsBigEndian)

                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Precent(0), data_direction, c, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Precent(1), data_direction, c, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Precent(2), data_direction, c, MyBase.IsBigEndian)

                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Update(0), data_direction, c, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Update(1), data_direction, c, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, his_mortality(i).Update(2), data_direction, c, MyBase.IsBigEndian)

                i = i + 1
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Mortality::CopyDataVer1")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If (MyBase.Table_Version = 1) Then
            Return Me.DisplayDataGridVer1(dg_display)
        Else

        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try
            Dim c As Integer
            For c = 0 To m_intTableTotalColumns - 1
                ' Str puts a leading space before non-negative numbers, so Trim is needed to build
                ' the keys PPE_His_Mortality0 to PPE_His_Mortality15.
                dg_display.TheDataGrid.Columns(c).HeaderText = Language("PPE_His_Mortality" & Trim(Str(c)))
                dg_display.ColumnAlignment(c) = DataGridViewContentAlignment.MiddleCenter
            Next

            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.Columns(0).Frozen = True
            ' A wider divider separates the frozen day column from the group columns.
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Mortality::DisplayDataGridVer1")
            Return False
        End Try
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If (MyBase.Table_Version = 1) Then
            Call Me.SetRowsAndColsNumVer1()
        End If
    End Sub

    Private Sub SetRowsAndColsNumVer1()
        Try
            m_intTableTotalRows = SetRowsNumber()
            ' Sixteen columns: the day plus five per group.
            m_intTableTotalColumns = 16

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Mortality::SetRowsAndColsNumVer1")
        End Try
    End Sub


    Private Function SetRowsNumber() As Integer
        Try
            Dim row_cnt As Integer
            ' For example, growth day 100 gives 80 rows labeled 21 to 100. A growth day of 0 or
            ' less is set to 1 in the shared field and gives one row.
            If m_intGrowthDay > 80 Then
                row_cnt = 80
            Else
                If m_intGrowthDay <= 0 Then
                    m_intGrowthDay = 1
                End If
                row_cnt = m_intGrowthDay
            End If
            first_day = 0
            If m_intGrowthDay > 80 Then
                first_day = m_intGrowthDay - 80
            End If
            Return row_cnt
        Catch ex As Exception
            MessageBox.Show(ex.Message, "cHisTable::SetRowsNumber")
        End Try
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If (MyBase.Table_Version = 1) Then
            Call Me.UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Try

            Dim row_index As Integer
            For row_index = 0 To m_intTableTotalRows - 1

                ' Each group fills five columns starting at 1, 6 and 11: mortality, culled, total,
                ' percentage and update.
                dg_table(row_index, 0) = CStr(row_index + 1 + first_day)
                dg_table(row_index, 1) = his_mortality(row_index).Mortality(0)
                dg_table(row_index, 2) = his_mortality(row_index).Culled(0)
                dg_table(row_index, 3) = his_mortality(row_index).Total(0)
                ' Precent is stored in hundredths, so 1234 shows as 12.34.
                dg_table(row_index, 4) = String.Format("{0:0.00}", his_mortality(row_index).Precent(0) / 100)
                dg_table(row_index, 5) = his_mortality(row_index).Update(0)
                dg_table(row_index, 6) = his_mortality(row_index).Mortality(1)
                dg_table(row_index, 7) = his_mortality(row_index).Culled(1)
                dg_table(row_index, 8) = his_mortality(row_index).Total(1)
                dg_table(row_index, 9) = String.Format("{0:0.00}", his_mortality(row_index).Precent(1) / 100)
                dg_table(row_index, 10) = his_mortality(row_index).Update(1)
                dg_table(row_index, 11) = his_mortality(row_index).Mortality(2)
                dg_table(row_index, 12) = his_mortality(row_index).Culled(2)
                dg_table(row_index, 13) = his_mortality(row_index).Total(2)
                dg_table(row_index, 14) = String.Format("{0:0.00}", his_mortality(row_index).Precent(2) / 100)
                dg_table(row_index, 15) = his_mortality(row_index).Update(2)
            Next


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Mortality::UpdateDataGridVer1")
        End Try
    End Sub

    ''' <summary>
    ''' Left empty because DisplayDataGridVer1 sets the grid read-only.
    ''' </summary>
    Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Overrides Sub ValueValidation(ByVal col_num As Integer, ByVal row_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim MyDataTable As New DataTable
        MyDataTable = dg_table.GetDataTable.Copy
        ' Traced over columns 0 to 15: the two RemoveAt(4) calls drop columns 4 and 5, the two
        ' RemoveAt(7) calls drop 9 and 10, and the two RemoveAt(10) calls drop 14 and 15. This
        ' leaves the day plus mortality, culled and total for each group.
        MyDataTable.Columns.RemoveAt(4)
        MyDataTable.Columns.RemoveAt(4)
        MyDataTable.Columns.RemoveAt(7)
        MyDataTable.Columns.RemoveAt(7)
        MyDataTable.Columns.RemoveAt(10)
        MyDataTable.Columns.RemoveAt(10)
        m_objChart = New ZalviNo.Chart(MyDataTable, form_title, file_path, Me.TableCaption, 9, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function
End Class
''' <summary>
''' Describes the history mortality data structure.
''' </summary>
''' <remarks></remarks>
Public Structure HistoryMortality_Struct

    ''' <summary>
    ''' VBFixedArray(2) declares three elements, indexes 0 to 2, for Len sizing; the array itself
    ''' exists only after Initialize.
    ''' </summary>
    <VBFixedArray(2)> Public Mortality() As Int16
    <VBFixedArray(2)> Public Culled() As Int16
    <VBFixedArray(2)> Public Total() As Int16
    <VBFixedArray(2)> Public Precent() As Int16
    ''' <summary>
    ''' Update holds Integer values, while the other four fields hold Int16.
    ''' </summary>
    <VBFixedArray(2)> Public Update() As Integer

    ''' <summary>
    ''' initialize HistoryMortality_Struct
    ''' </summary>
    ''' <remarks></remarks>
    Sub Initialize()
        ' ReDim with upper bound 2 gives each array the three elements its VBFixedArray
        ' declaration describes.
        ReDim Mortality(2)
        ReDim Culled(2)
        ReDim Total(2)
        ReDim Precent(2)
        ReDim Update(2)
    End Sub

End Structure
