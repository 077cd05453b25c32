Imports SolnoLio
Imports DalnoMex

''' <summary>
''' Bird scale settings in mixed scale mode, command 134 as BirdScaleSetting_SEXED (the controller
''' keeps one table and the scale mode tells how to read it): the weighing start and end time (from
''' ScaleTimes) and the upper and lower range of the female and of the male weighing, as
''' BirdScaleSetting_MIXED_Struct lays them out. Only table version 5 is handled, as in the sexed
''' table.
''' </summary>
Public Class BirdScaleSetting_MIXED
    Inherits cTable

    Private scale_mixed As BirdScaleSetting_MIXED_Struct
    Private _ScaleTimes As ScaleTimes

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 134
        _ShowColumnsHeader = False
        scale_mixed.Initialize()
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For RO As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(RO).GetType().Name
                Case "ScaleTimes"
                    _ScaleTimes = DirectCast(_RelatedObjects(RO), ScaleTimes)
            End Select
        Next RO
    End Sub

    ''' <summary>
    ''' The times go to the controller with the scale times table.
    ''' </summary>
    Public Overrides Function TransmitData(Primery As Byte, offset As UShort) As Boolean
        TransmitData = MyBase.TransmitData(Primery, offset)
        If Not TransmitData Then Exit Function
        TransmitData = _ScaleTimes.TransmitData(Primery, offset)
    End Function

    ''' <summary>
    ''' The scale times go along both ways, so the times edited here reach its buffer before it is
    ''' sent.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)
        If Table_Version = 5 Then CopyDataVer5(data_direction)
        _ScaleTimes.CopyData(data_direction)
    End Sub

    ''' <summary>
    ''' The male range comes first in the buffer, then the female one.
    ''' </summary>
    Private Sub CopyDataVer5(data_direction As DataDirection)
        Dim converters_count As Integer = 1
        ElementConverterA(conv_buf, scale_mixed.Male_Range(0), data_direction, converters_count)
        ElementConverterA(conv_buf, scale_mixed.Male_Range(1), data_direction, converters_count)
        ElementConverterA(conv_buf, scale_mixed.Female_Range(0), data_direction, converters_count)
        ElementConverterA(conv_buf, scale_mixed.Female_Range(1), data_direction, converters_count)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version <> 5 Then Return False
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.RowFormat(0) = "{0:00:00}"
        dg_display.RowFormat(1) = "{0:00:00}"
        Dim i As Integer
        For i = 2 To m_intTableTotalRows - 1
            dg_display.RowFormat(i) = "{0:0}"
        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 5 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 6
        End If
    End Sub

    ''' <summary>
    ''' Rows: start and end time, female upper and lower range, male upper and lower range; labels
    ''' PP_Scale_Mixed0 to 5.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version <> 5 Then Exit Sub
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Language("PP_Scale_Mixed" & i), i, 0)
        Next
        dg_table(0, 1) = FromNumToTime(_ScaleTimes.BeginTime)
        dg_table(1, 1) = FromNumToTime(_ScaleTimes.EndTime)
        dg_table(2, 1) = scale_mixed.Female_Range(0)
        dg_table(3, 1) = scale_mixed.Female_Range(1)
        dg_table(4, 1) = scale_mixed.Male_Range(0)
        dg_table(5, 1) = scale_mixed.Male_Range(1)
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version <> 5 Then Exit Sub
        _ScaleTimes.BeginTime = FromTimeToNum(CStr(dg_table(0, 1)))
        _ScaleTimes.EndTime = FromTimeToNum(CStr(dg_table(1, 1)))
        scale_mixed.Female_Range(0) = CByte(dg_table(2, 1))
        scale_mixed.Female_Range(1) = CByte(dg_table(3, 1))
        scale_mixed.Male_Range(0) = CByte(dg_table(4, 1))
        scale_mixed.Male_Range(1) = CByte(dg_table(5, 1))
    End Sub

    ''' <summary>
    ''' Times are HH:MM and each range 0 to 255, as in the sexed table.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version <> 5 Then Exit Sub
        Dim value As Object = dg_table(row_num, col_num)
        If value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If row_num <= 1 Then
            If Not IsTimeOfDay(value) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        Else
            If CheckMinus(value) = False Or IsNumeric(value) = False Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            If CheckMinMaxValue(value, 0, 255) = False Then
                ShowMinMaxMsg(CStr(Language("PB_Message5")), 0, 255)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        End If
        help_array(row_num, col_num) = value
    End Sub

End Class
