' Displays a read-only test view of four scale channels: each channel's type text from the related
' ScaleLayout object and its raw A to D reading. For table version 1, CopyData unpacks four
' unsigned 16-bit readings from the conversion buffer. UpdateDataGridVer1 lays them out as two
' rows across four channel columns. Edits are never written back.
Imports DalnoMex

Public Class ScaleTest
    Inherits SolnoLio.cTable

    Private m_objScaleLayout As ScaleLayout
    ''' <summary>
    ''' Bounds 0 to 3 give one reading per channel.
    ''' </summary>
    Private a_to_d(3) As UInt16

    Public Sub New()
        m_intTableCommandID = 90
        _ShowColumnsHeader = True
        m_boolRefreshTable = True

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'finding the needed objects out of the related objects
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "ScaleLayout"
                    m_objScaleLayout = _RelatedObjects(i)
            End Select
        Next

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)

        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Try
            Dim j As Integer = 0
            ' Each reading takes two buffer positions. A data size of 8 steps i through 1, 3, 5
            ' and 7 and fills a_to_d(0) to a_to_d(3); a larger size moves j past 3, and the
            ' resulting exception ends in the message box.
            For i As Integer = 1 To m_intTotalTableDataSize Step 2


                ElementConverter(conv_buf, a_to_d(j), data_direction, i)
                j += 1

            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ScaleTest::CopyDataVer1")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        ' Column 0 holds the row labels, so it gets a blank header and left alignment. The channel
        ' columns are headed -- 1 -- to -- 4 --.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).HeaderText = " "
        dg_display.TheDataGrid.ReadOnly = True

        For col As Integer = 1 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(col).HeaderText = "-- " & col & " --"
            dg_display.ColumnAlignment(col) = DataGridViewContentAlignment.MiddleCenter
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Row 0 holds the type and row 1 the reading. Column 0 holds the labels, followed by four
        ' channel columns.
        m_intTableTotalColumns = 5
        m_intTableTotalRows = 2

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Try
            dg_table(0, 0, -1) = Language("PP_Type")
            dg_table(1, 0, -1) = Language("PP_A2D")

            If Table_Version >= 65 Then
                For col As Integer = 1 To m_intTableTotalColumns - 1
                    dg_table(0, col, -1) = Language("PP_SiloLayoutCombo_" & m_objScaleLayout(col - 1).ToString)
                    dg_table(1, col, -1) = a_to_d(col - 1)

                Next
            Else
                For col As Integer = 1 To m_intTableTotalColumns - 1
                    ' Column col shows channel col - 1, so columns 1 to 4 map to layout entries
                    ' and readings 0 to 3.
                    dg_table(0, col, -1) = Language("PP_ScaleLayoutCombo_" & m_objScaleLayout(col - 1).ToString)

                    dg_table(1, col, -1) = a_to_d(col - 1)

                Next
            End If

        Catch ex As Exception
            ' Any exception, such as one from a missing ScaleLayout object, ends here and leaves
            ' the cells set so far.
            MessageBox.Show(ex.Message, "ScaleTest::UpdateDataGridVer1")
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is written back, because the grid is read-only.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

End Class
