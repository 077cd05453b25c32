' Holds the sexed-mode bird scale settings: two range bytes of its own, plus begin and end times
' from a ScaleTimes table and two weights from a ReferenceWeight table, both taken from the
' related objects in InitializeTable. The grid has one label column and one value column over six
' rows. ConvertDataFromStructureToDataTable fills it, ValueValidation checks each edit against a
' kept copy, UpdateStruct writes the values back to the three holders, CopyData packs them, and
' TransmitData sends this table and then the two related ones. Only table version 5 branches
' exist, and InitializeTable must run before anything touches the related tables.
#Region "Option Statements"

Option Explicit On
Option Strict Off

#End Region

#Region "Imports Statements"

Imports SolnoLio
Imports DalnoMex

#End Region

Partial Public Class BirdScaleSetting_SEXED
    Inherits cTable

#Region "Variables Deceleration"

    ''' <summary>
    ''' The two range bytes; the constructor sizes the array so indexes 0 and 1 are valid.
    ''' </summary>
    Private scale_sexed As BirdScale_Struct

    ''' <summary>
    ''' Both related tables are assigned in InitializeTable and are Nothing until then.
    ''' </summary>
    Private _ReferenceWeight As ReferenceWeight
    Private _ScaleTimes As ScaleTimes

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 134
        _ShowColumnsHeader = False
        scale_sexed.Initialize()
        enable_send_to = True
    End Sub

#End Region

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'Get related objects
        For RO As Integer = 0 To _RelatedObjects.Count - 1
            ' Matches by run-time type name; a related table that is not in the list leaves its
            ' field as Nothing.
            Select Case _RelatedObjects(RO).GetType().Name
                Case "ReferenceWeight"
                    _ReferenceWeight = DirectCast(_RelatedObjects(RO), ReferenceWeight)
                Case "ScaleTimes"
                    _ScaleTimes = DirectCast(_RelatedObjects(RO), ScaleTimes)
            End Select
        Next RO

    End Sub

    Public Overrides Function TransmitData(Primery As Byte, offset As UShort) As Boolean


        ' Sends this table, then the weights, then the times; the first failure returns False and
        ' stops, so later tables are not sent.
        TransmitData = MyBase.TransmitData(Primery, offset)
        If Not TransmitData Then Exit Function

        TransmitData = _ReferenceWeight.TransmitData(Primery, offset)
        If Not TransmitData Then Exit Function

        TransmitData = _ScaleTimes.TransmitData(Primery, offset)
        If Not TransmitData Then Exit Function


    End Function

    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' Only version 5 packs the own range bytes, but the related tables are copied in every
        ' case and each checks its own version.
        If Table_Version = 5 Then CopyDataVer5(data_direction)

        ' The related tables are copied in the same direction, so edited times and reference
        ' weights are packed before TransmitData sends them.
        _ReferenceWeight.CopyData(data_direction)
        _ScaleTimes.CopyData(data_direction)

    End Sub

#Region "CopyData"
    Private Sub CopyDataVer5(data_direction As DataDirection)
        Try
            ' Each range is one byte, so they sit at consecutive positions 1 and 2 of conv_buf.
            ElementConverter(conv_buf, scale_sexed.Range(0), data_direction, 1)
            ElementConverter(conv_buf, scale_sexed.Range(1), data_direction, 2)
        Catch ex As Exception
            ' The error is shown rather than thrown, so CopyData still goes on to copy the related
            ' tables.
            MessageBox.Show(ex.Message, "BirdScaleSetting_SEXED::CopyDataVer5")
        End Try

    End Sub

#End Region

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' For any other version the function value is never set, so False is returned.
        If Table_Version = 5 Then PrepareGridForDisplay = DisplayDataGridVer5(dg_display)


    End Function

#Region "PrepareGridForDisplay"
    Private Function DisplayDataGridVer5(ByRef dg_display As datagridDisplay) As Boolean

        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True


            ' Rows 0 and 1 are the time rows, rows 2 and 3 show the ranges as whole numbers, and
            ' weights get three decimals in Kg or two otherwise.
            dg_display.RowFormat(0) = "{0:00:00}"
            dg_display.RowFormat(1) = "{0:00:00}"
            dg_display.RowFormat(2) = "{0:0}"
            dg_display.RowFormat(3) = "{0:0}"

            If weight_unit = WeightUnits.Kg Then
                dg_display.RowFormat(4) = "{0:0.000}"
                dg_display.RowFormat(5) = "{0:0.000}"
            Else
                dg_display.RowFormat(4) = "{0:0.00}"
                dg_display.RowFormat(5) = "{0:0.00}"
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdScaleSetting_SEXED::DisplayDataGrid5")
        End Try
        ' Returns True even after a caught error, so display goes ahead.
        Return True
    End Function

#End Region

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 5 Then
            ' The 2 columns are label and value, and the 6 rows match the rows filled by
            ' UpdateDataGridVer5.
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 6
        End If

    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 5 Then UpdateDataGridVer5(dg_table)

    End Sub

#Region "UpdateDataGrid"
    Private Sub UpdateDataGridVer5(ByRef dg_table As datagridTable)

        Try
            'UPDATE_DATA_TABLE


            dg_table.Item(0, 0) = Language("BirdScaleSetting_StartTime")
            ' Column 0 holds language labels; column 1 holds the values read from the three
            ' holders.
            dg_table.Item(1, 0) = Language("BirdScaleSetting_EndTime")
            dg_table.Item(2, 0) = Language("BirdScaleSetting_UpperRange")
            dg_table.Item(3, 0) = Language("BirdScaleSetting_LowerRange")
            dg_table.Item(4, 0) = Language("BirdScaleSetting_ReferenceWeight1")
            dg_table.Item(5, 0) = Language("BirdScaleSetting_ReferenceWeight2")


            ' Times go through fromNumToTime and weights through WeightToView before display;
            ' Weight(1) and Weight(2) read reference_weight elements 0 and 1.
            dg_table.Item(0, 1) = fromNumToTime(_ScaleTimes.BeginTime)
            dg_table.Item(1, 1) = fromNumToTime(_ScaleTimes.EndTime)
            dg_table.Item(2, 1) = scale_sexed.Range(0)
            dg_table.Item(3, 1) = scale_sexed.Range(1)
            dg_table.Item(4, 1) = WeightToView(_ReferenceWeight.Weight(1), False)
            dg_table.Item(5, 1) = WeightToView(_ReferenceWeight.Weight(2), False)

            ' Records the current cells as the last accepted values, which ValueValidationVer5
            ' restores on a rejected edit.
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdScaleSetting_SEXED::UpdateDataGridVer5")
        End Try

    End Sub

#End Region

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' AbortTransmit is never set here, so it stays False.
        If Table_Version = 5 Then UpdateStructVer5(dg_table, dg_display)

    End Sub

#Region "UpdateStruct"
    Private Sub UpdateStructVer5(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        Try
            'Write your conversion code here from dg_display
            _ScaleTimes.BeginTime = fromTimeToNum(CType(dg_table.Item(0, 1), String))
            _ScaleTimes.EndTime = fromTimeToNum(CType(dg_table.Item(1, 1), String))
            scale_sexed.Range(0) = CType(dg_display.Item(2, 1), Byte)
            scale_sexed.Range(1) = CType(dg_display.Item(3, 1), Byte)
            ' Weights are converted back through WeightToTransmit before storing, the reverse of
            ' the WeightToView step in UpdateDataGridVer5.
            _ReferenceWeight.Weight(1) = WeightToTransmit(CType(dg_table.Item(4, 1), Single))
            _ReferenceWeight.Weight(2) = WeightToTransmit(CType(dg_table.Item(5, 1), Single))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdScaleSetting_SEXED::UpdateStructVer2")
        End Try
    End Sub

#End Region

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        If Table_Version = 5 Then ValueValidationVer5(row_num, col_num, dg_table)


    End Sub


    ''' <summary>
    ''' Rows 0 and 1 are the start and end times (HH:MM), rows 2 and 3 the range bytes (0 to 255)
    ''' and rows 4 and 5 the reference weights (not negative). A rejected entry gives back the
    ''' last accepted value.
    ''' </summary>
    Private Sub ValueValidationVer5(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' Example: entering 300 in row 2 is numeric and not negative, fails the 0 to 255 check,
        ' shows the message and puts back the old value; an empty entry is restored at once.
        Dim value As Object = dg_table(row_num, col_num)
        If value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        Select Case row_num
            Case 0, 1
                If Not IsTimeOfDay(value) Then
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If
            Case Else
                If Utilities.CheckMinus(value) = False Or IsNumeric(value) = False Then
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If
                If (row_num = 2 Or row_num = 3) AndAlso Utilities.CheckMinMaxValue(value, 0, 255) = False Then
                    Utilities.ShowMinMaxMsg(CStr(Language("PB_Message5")), 0, 255)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If
        End Select
        ' An accepted value becomes the new fallback for later rejected edits of that cell.
        help_array(row_num, col_num) = value
    End Sub

End Class
