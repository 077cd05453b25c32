' Shows raw readings for four scales in a read-only grid of two rows and five columns. CopyData
' fills a_to_d from the conversion buffer. The grid fill then puts each scale's type name, taken
' from a related ScaleLayout, above its reading. Only table version 1 is handled. Errors while
' copying or filling are shown in a message box captioned with the class and method name, and are
' not passed on.
Imports DalnoMex
Imports SolnoLio
Imports System.Windows.Forms


Public Class ScaleTest
    Inherits cTable 

    ''' <summary>
    ''' Holds four raw readings, one for each grid column from 1 to 4.
    ''' </summary>
    Private a_to_d(3) As UShort
    Private m_objScaleLayout As ScaleLayout

    Public Sub New()
        ' Command ID 91 identifies this table to the cTable base.
        m_intTableCommandID = 91
        _ShowColumnsHeader = True
        m_boolRefreshTable = True

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object,
                                         Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'look for the object of the scale layout
        For i = 0 To _RelatedObjects.Count - 1
            ' Finds the layout by its simple runtime type name. UpdateDataGridVer1 reads it to
            ' label the columns.
            Select Case _RelatedObjects(i).GetType().Name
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
        Dim i, num_of_obj_elements, j As Integer

        num_of_obj_elements = 1

        Try
            j = 0
            ' Takes one step per two bytes of table data, so a data size of 8 gives i = 1, 3, 5, 7
            ' and fills a_to_d(0) to a_to_d(3).
            For i = 1 To m_intTotalTableDataSize Step 2
                Utilities.ElementConverter(conv_buf, a_to_d(j), data_direction, num_of_obj_elements, IsBigEndian)
                j = j + 1
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ScaleTest::CopyDataVer1")
        End Try

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If

    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).HeaderText = " "
        dg_display.TheDataGrid.ReadOnly = True

        ' Column 0 holds the row labels. Data columns get numbered headers such as "-- 1 --".
        For i = 1 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = "-- " & i & " --"
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intTableTotalRows = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim column_num As Integer

        Try
            dg_table.Item(0, 0) = Language("PPE_Test_Scale0")
            dg_table.Item(1, 0) = Language("PPE_Test_Scale1")

            ' Grid column n shows scale n - 1: its layout name in row 0 and its raw reading in row
            ' 1.
            For column_num = 1 To m_intTableTotalColumns - 1
                dg_table.Item(0, column_num) = Language("PPE_Scale_Combo" + m_objScaleLayout(column_num - 1).ToString())
                dg_table.Item(1, column_num) = a_to_d(column_num - 1)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ScaleTest::UpdateDataGridVer1")
        End Try
    End Sub

    ''' <summary>
    ''' The grid is read-only, so there is nothing to write back or validate.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable,
                                  ByRef dg_display As datagridDisplay,
                         Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
End Class
