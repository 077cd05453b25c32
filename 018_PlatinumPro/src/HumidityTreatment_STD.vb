' Variant of the humidity treatment table with 10 rows of three shorts each (day, humidity target
' and vent change) that reuses the parent's list, working record, chart and edit flow. Rows are
' stored as HumidityTreatment_StructSTD objects so that the extra VentChange field fits the
' parent's list type, and each access casts back to it. The buffer has no leading record, and the
' inherited Duration and _On fields are not read or written here, so each row takes three
' elements.
Imports DalnoMex

''' <summary>
''' LoadChart and ChangeChartValues are inherited unchanged, so chart series i still maps to grid
''' column i + 1.
''' </summary>
Public Class HumidityTreatment_STD
    Inherits PlatinumPro.HumidityTreatment

    Private Const DAY_COL As Byte = 0
    Private Const HUMIDITY_COL As Byte = 1
    Private Const VENT_COL As Byte = 2

    ''' <summary>
    ''' Derives from the parent record so its objects fit the parent's list. The casts below succeed
    ''' for items created by this class's CopyDataForReceive.
    ''' </summary>
    Private Class HumidityTreatment_StructSTD
        Inherits HumidityTreatment_Struct

        Public VentChange As Short

    End Class

    Public Sub New()

        m_intTableCommandID = 20
        ' The buffer carries 10 rows of 3 shorts, 30 elements.
        m_intTableTotalRows = 10
        enable_send_to = True

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Three headers, so the inherited SetRowsAndColsNum yields three columns.
        m_listColumnsHeader.Clear()
        m_listColumnsHeader.AddRange(New String() {Language("PP_Day"), _
                                                   Language("PP_Humidity") & " %", _
                                                   Language("HumidityTreatment.VentChange")})

    End Sub

    Protected Overrides Sub CopyDataForReceive()

        Dim i As Integer

        Dim step_size As Integer = 1

        m_listStructHumidityTreatment.Clear()

        For i = 0 To m_intTableTotalRows - 1

            ' The derived type is required here, or the VentChange casts would fail.
            m_structHumidityTreatment = New HumidityTreatment_StructSTD

            Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Day, m_enumDataDirection, step_size)
            Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Target, m_enumDataDirection, step_size)
            Utilities.ElementConverterA(conv_buf, CType(m_structHumidityTreatment, HumidityTreatment_StructSTD).VentChange, m_enumDataDirection, step_size)

            m_listStructHumidityTreatment.Add(m_structHumidityTreatment)

        Next

    End Sub

    Protected Overrides Sub CopyDataForTransmit()

        Dim i As Integer

        Dim step_size As Integer = 1
        For i = 0 To m_intTableTotalRows - 1

            ' The list must already hold 10 rows from a receive, or Item(i) throws.
            m_structHumidityTreatment = m_listStructHumidityTreatment.Item(i)

            Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Day, m_enumDataDirection, step_size)
            Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Target, m_enumDataDirection, step_size)
            Utilities.ElementConverterA(conv_buf, CType(m_structHumidityTreatment, HumidityTreatment_StructSTD).VentChange, m_enumDataDirection, step_size)

        Next


    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.CaptionText = m_strTableCaption
        dg_display.TheDataGrid.Columns(DAY_COL).HeaderText = m_listColumnsHeader.Item(DAY_COL)
        dg_display.TheDataGrid.Columns(HUMIDITY_COL).HeaderText = m_listColumnsHeader.Item(HUMIDITY_COL)
        dg_display.TheDataGrid.Columns(VENT_COL).HeaderText = m_listColumnsHeader.Item(VENT_COL)


        Dim i As Integer

        For i = 0 To m_intTableTotalColumns - 1

            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnFormat(i) = "{0:0}"

        Next

        Return True

    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim i As Integer

        For i = 0 To m_listStructHumidityTreatment.Count - 1

            m_structHumidityTreatment = m_listStructHumidityTreatment.Item(i)

            dg_table.AddData(m_structHumidityTreatment.Day, i, DAY_COL)
            dg_table.AddData(m_structHumidityTreatment.Target, i, HUMIDITY_COL)
            dg_table.AddData(CType(m_structHumidityTreatment, HumidityTreatment_StructSTD).VentChange, i, VENT_COL)

        Next

        ' Refreshes the base fallback values after the table is filled, as in the parent.
        MyBase.UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim i As Integer

        ' The loop runs over m_intTableTotalRows rather than the list count, so the list must
        ' already hold 10 rows.
        For i = 0 To m_intTableTotalRows - 1

            m_structHumidityTreatment = m_listStructHumidityTreatment.Item(i)

            m_listStructHumidityTreatment.RemoveAt(i)

            m_structHumidityTreatment.Day = dg_table(i, DAY_COL)
            m_structHumidityTreatment.Target = dg_table(i, HUMIDITY_COL)
            CType(m_structHumidityTreatment, HumidityTreatment_StructSTD).VentChange = dg_table(i, VENT_COL)

            m_listStructHumidityTreatment.Insert(i, m_structHumidityTreatment)

        Next

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min As Object = 0
        Dim max As Object = 0

        Dim grid_value As Object


        grid_value = dg_table(row_num, col_num)
        If grid_value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Both branches apply the same numeric and CheckMinus test before the range check.
        If MemoryVersion >= 24 And col_num = DAY_COL Then
            If Not Utilities.CheckMinus(grid_value) Or Not IsNumeric(grid_value) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        Else
            If Not Utilities.CheckMinus(grid_value) Or Not IsNumeric(grid_value) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        End If


        ' Day 0 to 999, or -7 to 999 when MemoryVersion is 24 or more; humidity and vent change
        ' both 0 to 100. A vent value of 120 shows the message and restores the previous value.
        Select Case col_num

            Case DAY_COL
                If MemoryVersion < 24 Then min = 0 Else min = -7
                max = 999

            Case VENT_COL, HUMIDITY_COL
                min = 0
                max = 100

        End Select

        If Not Utilities.CheckMinMaxValue(grid_value, min, max) Then

            Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)

            dg_table(row_num, col_num) = help_array(row_num, col_num)

        Else
            ' An accepted value becomes the fallback that later rejections restore.
            help_array(row_num, col_num) = grid_value
        End If

    End Sub

End Class
