Imports DalnoMex

''' <summary>
''' Growth curve table: CURVE_SIZE day and weight pairs packed into or read from the buffer as one
''' block, and shown read-only in the grid.
''' </summary>
Public Class CurveBre
Inherits SolnoLio.cRSC2Table

    Private Const CURVE_SIZE As Integer = 71

    ''' <summary>
    ''' CopyData handles each entry day first, then weight, so changing the field order changes the
    ''' buffer layout the device must match.
    ''' </summary>
    Structure Curve_Struct
        Dim Dday As UInt16
        Dim Weight As UInt16
    End Structure

    ''' <summary>
    ''' An upper bound of CURVE_SIZE - 1 gives exactly CURVE_SIZE entries, indexes 0 to 70; any
    ''' other index throws.
    ''' </summary>
    Private m_objCurveBre(CURVE_SIZE - 1) As Curve_Struct
    Default Property Curve2(Index) As UInt16
        Get
            Return m_objCurveBre(Index).Weight
        End Get
        Set(ByVal value As UInt16)
            m_objCurveBre(Index).Weight = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 27
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    '''<summary>CopyData method was created in order to define one method to copy data from 
    '''the structure to communication data buffer and from the buffer back to the structure</summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim array_start_pos As Integer = 1 ' 1 because of the command ID which is item 0
        Try
            For counter As Integer = 0 To CURVE_SIZE - 1
                Utilities.ElementConverter(conv_buf, m_objCurveBre(counter).Dday, data_direction, array_start_pos, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objCurveBre(counter).Weight, data_direction, array_start_pos, IsBigEndian)
            Next

        Catch ex As Exception
            ' An exception ends the loop early, so later entries are left unconverted, and the
            ' caller only sees the message box.
            MessageBox.Show(ex.Message, "Curve::CopyData")
        End Try
    End Sub
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = CURVE_SIZE
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try
            Dim i As Integer
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("RSC2_Day"))
            dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("RSC2_Curve"))

            ' The whole grid is read-only, so curve values are shown here but cannot be edited.
            dg_display.TheDataGrid.ReadOnly = True
            dg_display.ColumnFormat(0) = "{0:0}"
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.TheDataGrid.Columns(1).ReadOnly = True
            If weight_unit = DalnoMex.WeightUnits.KG Then
                dg_display.ColumnFormat(1) = "{0:0.000}"
                dg_display.ColumnFormat(2) = "{0:0.000}"
            Else
                dg_display.ColumnFormat(1) = "{0:0.00}"
                dg_display.ColumnFormat(2) = "{0:0.00}"
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Curve::PrepareGridForDisplay")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' copy the data from structure to data table according to the selected language and units
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Try

            Dim m As Integer
            ' Relies on SetRowsAndColsNum having set the row count to CURVE_SIZE; a larger count
            ' would index past the array.
            For m = 0 To m_intTableTotalRows - 1
                dg_table(m, 0, -1) = CType((m_objCurveBre(m).Dday), Object)
                ' Dividing a UInt16 by 1000 gives a Double, so the fraction is kept: a stored 1234
                ' reaches WeightToView as 1.234.
                dg_table(m, 1, -1) = CType(WeightToView(CSng(m_objCurveBre(m).Weight / 1000), False), Object)
            Next m

            'Update the help array (to which the values are to be returned in case of error)
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Curve::ConvertDataFromStructureToDataTable")
        End Try
    End Sub
End Class
