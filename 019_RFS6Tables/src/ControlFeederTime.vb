' Edits a version-1 table of ten feeder time windows, each a pair of short values for start and
' end, and moves them between a buffer, a fixed array and a three-column grid. SetRowsAndColsNum
' sizes the grid, ConvertDataFromStructureToDataTable fills it from the array, UpdateStruct reads
' edited cells back, and CopyData moves the array to or from conv_buf in the given direction. Each
' version switch acts only for version 1, and any other version leaves the data and the grid
' untouched.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Partial Public Class ControlFeederTime
    Inherits cRFS6Table
    ''' <summary>
    ''' Used for both the array length and the grid row count. The array is declared with
    ''' FEEDER_ROWS - 1 because a Visual Basic array bound is the last index, which gives ten slots,
    ''' 0 to 9.
    ''' </summary>
    Private Const FEEDER_ROWS As Integer = 10

    Private m_dgt As datagridTable
    Private m_structFeederTime(FEEDER_ROWS - 1) As FeederTime_Struct

    Public Sub New()
        m_intTableCommandID = 32
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub
#Region " Copy Data "

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case Else

        End Select
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim element_len As Integer
        Dim i As Integer

        ' All twenty values are converted in row order, From before To, so the buffer holds From0,
        ' To0, From1, To1 and so on. Swapping the two calls would swap the fields in the buffer.
        element_len = 1

        For i = 0 To FEEDER_ROWS - 1
            ElementConverter(conv_buf, m_structFeederTime(i).FromTime, data_direction, element_len, isBigEndian)
            ElementConverter(conv_buf, m_structFeederTime(i).ToTime, data_direction, element_len, isBigEndian)
        Next

    End Sub

#End Region

#Region " Preparing Functions "

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else

                ' Unhandled versions report success without styling the grid.
                Return True
        End Select
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        ' Column 0 carries the row number and has no header. Columns 1 and 2 take their headers
        ' from keys RFS_FeedTime_Col0 and RFS_FeedTime_Col1, because the key index is the column
        ' index minus one.
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        For i = 1 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("RFS_FeedTime_Col" & i - 1).ToString
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        Return True

    End Function


#End Region

    Public Overrides Sub SetRowsAndColsNum()

        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = 3
                m_intTableTotalRows = FEEDER_ROWS
            Case Else

        End Select

    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case Else

        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            ' Column 0 shows the one-based row number, so array slot 0 appears as row 1.
            dg_table.AddData(i + 1, i, 0)

            dg_table.AddData(FromNumToTime(m_structFeederTime(i).FromTime), i, 1)
            dg_table.AddData(FromNumToTime(m_structFeederTime(i).ToTime), i, 2)
        Next

        ' Runs after every row is filled, so whatever UpdateHelpArray records reflects the whole
        ' table.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case Else

        End Select
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            ' Column 0 is not read back. Only columns 1 and 2 are parsed with FromTimeToNum into
            ' the matching array slot.
            m_structFeederTime(i).FromTime = FromTimeToNum(dg_table(i, 1))
            m_structFeederTime(i).ToTime = FromTimeToNum(dg_table(i, 2))
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
            Case Else

        End Select
    End Sub

#Region " Structure "

    Public Structure FeederTime_Struct
        Public FromTime As Short
        Public ToTime As Short
    End Structure

#End Region


End Class
