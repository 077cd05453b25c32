Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio
''' <summary>
''' Holds the last hundred weighings of each of two scales, read as a ring per scale whose fill
''' position comes from a WeightPointer table.
''' </summary>
Public Class Last_100_Weights
    Inherits cAC2000Table
    Private weights_reads(,) As Single
    Private new_weight_pointer() As Integer
    Private Const SCALE_1 As Byte = 0
    Private Const SCALE_2 As Byte = 1
    Private Const NOF_READ As Byte = 100
    Private m_objWeightPointer As WeightPointer
    Public Sub New()
        ' Row 0 is scale 1 and row 1 is scale 2, with one slot per reading.
        ReDim weights_reads(1, NOF_READ - 1)
        ReDim new_weight_pointer(1)
        m_intTableCommandID = Tablesi.Last100Weights
        struct_size = 18
        m_intRecordSize = struct_size
        m_strTableName = "AC_Menu_3_10"
        m_boolUseGraph = True

    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object,
        Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' A WeightPointer must be among the related objects; every read, copy and row count here
        ' goes through it.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(i).GetType.Name
                Case "WeightPointer"
                    m_objWeightPointer = _RelatedObjects.Item(i)
            End Select
        Next
    End Sub
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        Dim flg_read_data As Boolean = False

        Try
            ' The pointer table is read first because its values decide whether the weights are
            ' read at all.
            If m_objWeightPointer.ReadData(Primary, offset) = False Then
                Return False
            End If

            m_objWeightPointer.CopyData(DataDirection.FromByteArrayToStructure)
            ' if both scales are empty (first day of weighing - no data is available)
            ' no need to read weights
            '----------------------------------------------------------------------------
            ' "The larger" of the scales weight_pointer_array holds the "higher" value of the two,
            ' while the "smaller" holds the "lower"
            '----------------------------------------------------------------------------
            If Math.Max(m_objWeightPointer(SCALE_1), m_objWeightPointer(SCALE_2)) = 0 Then
                ' Returning True with no weights read keeps this from counting as a failed read.
                Return True
            End If

            ReDim conv_buf(m_intTotalTableDataSize)
            flg_read_data = MyBase.ReadData(conv_buf, Primary, CType(m_intTableCommandID, Byte), CType(m_intTotalTableDataSize, UShort), offset, Me.Table_Version)
            Return (flg_read_data)

        Catch ex As Exception
            ' An exception here ends the function without a Return, so the caller gets False.
            MessageBox.Show(ex.Message, "ReadDataVer1::ReadDataVer1")
        End Try
    End Function
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' data converter table nuber version 1
        ' if both scales are empty (first day of weighing - no data is available
        If Math.Max(m_objWeightPointer(SCALE_1), m_objWeightPointer(SCALE_2)) = 0 Then
            Exit Sub
        End If
        If Me.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim i As Integer
        ' Conversion starts at buffer index 1, and one index runs through both loops.
        Dim index As Integer = 1
        Try
            For i = 0 To NOF_READ - 1
                ' Order matters: all of scale 1's readings come before scale 2's.
                ElementConverter(conv_buf, weights_reads(SCALE_1, i), data_direction, index, IsBigEndian)
            Next
            For i = 0 To NOF_READ - 1
                ElementConverter(conv_buf, weights_reads(SCALE_2, i), data_direction, index, IsBigEndian)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Last100Weights::CopyDataVer1")
        End Try
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' check if there is data in the table
        If m_intTableTotalRows = 0 Then
            MessageBox.Show(Language("NoHistoryToView"),
        My.Application.Info.ProductName,
        MessageBoxButtons.OK,
        MessageBoxIcon.Information)
            Return False
        End If
        If Me.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If


    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        dg_display.TheDataGrid.ReadOnly = True
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        ' building grid title
        dg_display.TheCaption.RightToLeft = RightToLeft.No
        ' set the grid to
        ' right to left if working in hebrew
        If Language.CurrentSelectedLanguage = Lang.Hebrew Then
            dg_display.TheCaption.RightToLeft = RightToLeft.Yes
        End If

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("AC2_Last_100_Weight_Count1").ToString()
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("Scale") & " 1"
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("AC2_Last_100_Weight_Count2").ToString()
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("Scale") & " 2"

        dg_display.TheDataGrid.ReadOnly = True
        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.ColumnFormat(1) = "{0:0.000}"
        dg_display.ColumnFormat(2) = "{0:0}"
        dg_display.ColumnFormat(3) = "{0:0.000}"
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        Dim max As Integer
        m_intTableTotalColumns = 4
        ' "The larger" of the scales weight_pointer_array holds the "higher" value of the two
        max = Math.Max(m_objWeightPointer(SCALE_1), m_objWeightPointer(SCALE_2))
        ' A scale's pointer counts its weighings and can run past 100, but only the newest 100 are
        ' kept. For example, pointers 37 and 250 give 100 rows.
        m_intTableTotalRows = max
        If m_intTableTotalRows > 100 Then
            m_intTableTotalRows = NOF_READ
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' no histroy exist - nothing to show
        If m_intTableTotalRows = 0 Then
            Exit Sub
        End If
        If Me.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim array_index(3) As Integer
        Dim row_index As Integer
        Dim read_index As Integer
        Dim weights_array(1, NOF_READ - 1) As String
        Dim readings_num(1, NOF_READ - 1) As String
        Dim str_weight As String
        Dim nof_scales As Byte = 2
        Dim adjusted_weight_pointer(1) As Integer
        Try
            ' if weight_pointer>100, it means that there were more than 100 weighings on that day.
            ' we need to keep the remaining weights equals to the modulo 100 of weight_pointer
            For i = 0 To 1
                ' A pointer past 100 means the ring wrapped. For example, 250 gives adjusted 50
                ' and new_weight_pointer 50: slots 49 down to 0 hold the newest readings, then 99
                ' down to 50 the older ones.
                If m_objWeightPointer(i) > 100 Then
                    adjusted_weight_pointer(i) = m_objWeightPointer(i) Mod 100
                    new_weight_pointer(i) = 100 - adjusted_weight_pointer(i)
                Else
                    new_weight_pointer(i) = 0
                End If

                ' This writes the reduced pointer back into the shared WeightPointer. Exact
                ' multiples such as 200 are left as they are, because their slot index still works
                ' out to 99.
                If (m_objWeightPointer(i) Mod 100) <> 0 Then
                    m_objWeightPointer(i) = m_objWeightPointer(i) Mod 100
                End If
                ' VB's Mod keeps the sign of the left operand, so a pointer of 0 gives -1 and the
                ' loop below reads nothing for that scale.
                array_index(i) = (m_objWeightPointer(i) - 1) Mod 100
            Next
            For i = 0 To 1
                ' we will use row_index to create the dummy histrory starting from 0 to 99
                ' while read_index will be used to read from the data we have got from the controller
                row_index = 0
                read_index = array_index(i)
                While read_index >= 0
                    ' The raw value is divided by 1000 before any unit conversion. For example,
                    ' 2345 becomes "2.345".
                    str_weight = CStr(weights_reads(i, read_index) / 1000)
                    If weight_unit = WeightUnits.KG Then
                        weights_array(i, row_index) = str_weight
                    Else
                        weights_array(i, row_index) = String.Format("{0:0.000}", WeightToViewNoFormat(str_weight))
                    End If
                    readings_num(i, row_index) = CStr(row_index + 1)
                    read_index -= 1 ' next reading to read source ( weights read )
                    row_index += 1 ' next reading to place destination( array[index,i]=reading)
                End While
                ' Handling case sircled weighin, we first read until array_index[index]
                ' and now we read bakward until table end ( last element is 99 )
                ' we need to start to from new_weight_pointer[index]
                If new_weight_pointer(i) Then
                    row_index = 0
                    ' With a pointer of 200, adjusted is 0, so the first loop is skipped and slots
                    ' 99 to 0 fill all 100 rows.
                    read_index = adjusted_weight_pointer(i) - 1
                    While read_index >= 0
                        str_weight = CStr(weights_reads(i, read_index) / 1000)
                        If weight_unit = WeightUnits.KG Then
                            weights_array(i, row_index) = str_weight
                        Else
                            weights_array(i, row_index) = String.Format("{0:0.000}", WeightToViewNoFormat(str_weight))
                        End If

                        readings_num(i, row_index) = CStr(row_index + 1)
                        read_index -= 1 ' next reading to read source ( weights read )
                        row_index += 1  ' (next reading to place destination( array[index,i]=reading) 
                    End While
                    read_index = NOF_READ - 1
                    While read_index >= adjusted_weight_pointer(i)
                        str_weight = CStr(weights_reads(i, read_index) / 1000)
                        If weight_unit = WeightUnits.KG Then
                            weights_array(i, row_index) = str_weight
                        Else
                            weights_array(i, row_index) = String.Format("{0:0.000}", WeightToViewNoFormat(str_weight))
                        End If
                        readings_num(i, row_index) = CStr(row_index + 1)
                        read_index -= 1 ' next reading to read source ( weights read )
                        row_index += 1 ' (next reading to place destination( array[index,i]=reading) 
                    End While

                End If

            Next
            Dim s1_Last_Measure_Str As String
            ' second part - filling the grid
            '----------------------------------------------------------------
            ' template : weight_number - ( last measure time )
            ' no need to concate last measure for other records
            '----------------------------------------------------------------
            s1_Last_Measure_Str = " (" & Language("AC2_Last_100_Weight_Last_Weight") & ")"
            ' Rows past a scale's own count stay Nothing, because the row count follows the fuller
            ' scale.
            For row_index = 0 To m_intTableTotalRows - 1
                If row_index > 0 Then
                    ' Only the first row, the newest weighing, carries the last-weight label on
                    ' both scales.
                    s1_Last_Measure_Str = "" ' remove extra concatination
                End If
                dg_table(row_index, 0) = readings_num(SCALE_1, row_index) + s1_Last_Measure_Str
                dg_table(row_index, 1) = weights_array(SCALE_1, row_index)
                dg_table(row_index, 2) = readings_num(SCALE_2, row_index) + s1_Last_Measure_Str
                dg_table(row_index, 3) = weights_array(SCALE_2, row_index)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Last100Weights::UpdateDataGridVer1")
        End Try
    End Sub
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        ' since there are two Grid's linked to same table - we will clone the table for the second chart
        Dim temp_chart_table As New DataTable
        ' The chart gets its own copy of the table, so a second grid on the same table is not
        ' affected.
        temp_chart_table = dg_table.GetDataTable.Copy
        ' creating new chart 
        m_objChart = New ZalviNo.Chart(temp_chart_table, form_title, file_path, Me.TableCaption, ZalviNo.Chart.ChartTypes.WEIGHT_CHART, 0)
        ' seting the chart to be bilangual
        m_objChart.Language = Me.LangCollection
        ' after we are finish to modify the chart, we will create it
        m_objChart.AllowUpdateChart = False
        ' Chart settings are made while updates are off. The chart is built only by the calls
        ' below.
        m_objChart.ShowUpToMax = True

        ' inttilaizing the chart window
        m_objChart.InitializeChart()
        ' creating the chart
        m_objChart.ShowChart()
        Return True

    End Function
End Class
