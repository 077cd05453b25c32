' Holds a fixed table of CURVE_SIZE day and weight pairs and moves it between the shared buffer
' conv_buf and the structure array in CopyData. It shows the table as a two-column, read-only
' grid. ConvertDataFromStructureToDataTable copies each entry into its grid row, dividing the
' weight by 1000 before WeightToView. PrepareGridForDisplay shows that weight with three decimals
' for kilograms and two otherwise.
Imports DalnoMex
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class Curve
    Inherits SolnoLio.cRSC2Table

    Public Structure Curve_Struct
        Dim Dday As UInt16
        Dim Weight As UInt16
    End Structure

    Private Const CURVE_SIZE = 71

    ''' <summary>
    ''' The array has exactly CURVE_SIZE entries, indexed 0 to CURVE_SIZE - 1. CopyData's loop and
    ''' the row count in SetRowsAndColsNum both depend on this one constant.
    ''' </summary>
    Dim m_objCurve(CURVE_SIZE - 1) As Curve_Struct

    Sub New()
        MyBase.New()
        m_intTableCommandID = 17
        _ShowColumnsHeader = True
    End Sub

    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' index is a single cursor shared by every ElementConverter call and starts at 1. The loop
        ' order (Dday then Weight for entry 0, then entry 1, and so on) therefore fixes where each
        ' pair sits in conv_buf, and the same order serves both values of data_direction.
        Dim index As Int32 = 1
        Try


            For i As Int32 = 0 To CURVE_SIZE - 1
                Utilities.ElementConverter(conv_buf, m_objCurve(i).Dday, data_direction, index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objCurve(i).Weight, data_direction, index, IsBigEndian)
            Next
        Catch ex As Exception
            ' A failure part way through leaves the earlier entries already transferred. The error
            ' is only shown, not rethrown.
            MessageBox.Show(ex.Message, "Curve::CopyData")
        End Try
    End Sub

    Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = CURVE_SIZE
    End Sub

    Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Try
            Dim i As Int32 = 0
            ' The loop count comes from m_intTableTotalColumns, which SetRowsAndColsNum sets to 2.
            ' That method must run first, or no column gets centred.
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("RSC2_Day")
            dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("RSC2_Curve")
            ' The whole grid and both columns are marked read-only, so the curve can only be
            ' viewed here.
            dg_display.TheDataGrid.ReadOnly = True
            dg_display.ColumnFormat(0) = "{0:0}"
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.TheDataGrid.Columns(1).ReadOnly = True
            ' Example: a stored weight of 1500 reaches the grid as WeightToView(1.5, False). It is
            ' shown as 1.500 when weight_unit is Kilogram, otherwise with two decimals.
            If weight_unit = WeightUnits.Kilogram Then
                dg_display.ColumnFormat(1) = "{0:0.000}"
            Else
                dg_display.ColumnFormat(1) = "{0:0.00}"
            End If

                Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Curve::PrepareGridForDisplay")

            Return False
        End Try
    End Function

    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        Try
            Dim i As Int32
            ' The row count equals CURVE_SIZE when it comes from SetRowsAndColsNum. A larger count
            ' would run past m_objCurve and land in the catch below, leaving the remaining rows
            ' unfilled.
            For i = 0 To m_intTableTotalRows - 1
                dg_table(i, 0) = m_objCurve(i).Dday
                ' Weight is a UInt16, and VB's / operator always yields a Double, so 1500 becomes
                ' 1.5 rather than being truncated to 1.
                dg_table(i, 1) = WeightToView(m_objCurve(i).Weight / 1000, False)
            Next

            ' UpdateHelpArray runs only after every row is filled, so it sees the complete table.
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Curve::ConvertDataFromStructureToDataTable")
        End Try
    End Sub

    Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Overrides Sub ValueValidation(ByVal row_num As Int32, ByVal col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)

        Dim minValue As Object = 0
        Dim maxValue As Object = 0

        Dim col0Value As Object = dg_table(row_num, col_num)

    End Sub

    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Return True


    End Function


End Class
