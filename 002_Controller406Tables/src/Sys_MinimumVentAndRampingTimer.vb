' Shows a five-row, two-column settings grid for a minimum ventilation and ramping record and
' moves that record to and from the table's byte buffer. CopyData serializes the structure, and
' ConvertDataFromStructureToDataTable fills labels in column 0 and values in column 1.
' ValueValidation checks each edited cell against a per-row range and reverts bad input to the
' last accepted value kept in help_array. UpdateStruct reads the grid back, taking row 0 from the
' display's combo and converting row 4 with DiffToTransmit.
Imports DalnoMex
Public Class Sys_MinimumVentAndRampingTimer
    Inherits SolnoLio.cPlatinumTable

    Dim m_objStruct As Sys_MinimumVentAndRampingTimer_Struct

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    End Sub

    Public Sub New()
        m_intTableCommandID = 157

        Me._ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' The same pointer goes to each call in turn, starting at 1, so the order of these calls
        ' fixes the buffer layout for both reading and writing.
        Dim pointer As Integer = 1
        ElementConverterA(conv_buf, m_objStruct.Fan, data_direction, pointer)
        ElementConverterA(conv_buf, m_objStruct.RampingTime, data_direction, pointer)
        ElementConverterA(conv_buf, m_objStruct.VentilationChange, data_direction, pointer)
        ElementConverterA(conv_buf, m_objStruct.MinimumOff, data_direction, pointer)
        ElementConverterA(conv_buf, m_objStruct.Diff, data_direction, pointer)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = (DataGridViewContentAlignment.MiddleCenter)
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Row 0 becomes a yes/no combo whose two entries match the PP_Yes_No key that
        ' ConvertDataFromStructureToDataTable builds from Fan.
        dg_display.CellPresentation(0, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.ComboCellList(0, 1) = (Language("PP_Yes_No0"))
        dg_display.ComboCellList(0, 1) = (Language("PP_Yes_No1"))

        ' Row 4 holds the Diff value, shown with one decimal place.
        dg_display.CellFormat(4, 1) = ("{0:0.0}")

        Return (True)
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 5
        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        dg_table(0, 0, -1) = Language("Sys_MinimumVentAndRampingTimer_Struct.RampingEnable")
        dg_table(1, 0, -1) = Language("Sys_MinimumVentAndRampingTimer_Struct.IncreaseDecrease")
        dg_table(2, 0, -1) = Language("Sys_MinimumVentAndRampingTimer_Struct.VentilationChange")
        dg_table(3, 0, -1) = Language("Sys_MinimumVentAndRampingTimer_Struct.MinimumOff")
        dg_table(4, 0, -1) = Language("Sys_MinimumVentAndRampingTimer_Struct.Diff")

        ' Fan is appended to the key, so Fan 0 shows PP_Yes_No0 and Fan 1 shows PP_Yes_No1.
        dg_table.AddData(Language("PP_Yes_No" & m_objStruct.Fan), 0, 1)
        dg_table(1, 1, -1) = m_objStruct.RampingTime
        dg_table(2, 1, -1) = m_objStruct.VentilationChange
        dg_table(3, 1, -1) = m_objStruct.MinimumOff
        ' Diff is shown in view units, and UpdateStruct reverses this with DiffToTransmit.
        dg_table(4, 1, -1) = DiffToView(m_objStruct.Diff)

        ' Snapshots the shown values so that ValueValidation can restore a cell after rejected
        ' input.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)   'Convert data from datatable to data structure
        ' Fan is read from the display, where the combo lives, not from the data table.
        m_objStruct.Fan = dg_display(0, 1)
        m_objStruct.RampingTime = dg_table(1, 1, -1)
        m_objStruct.VentilationChange = dg_table(2, 1, -1)
        m_objStruct.MinimumOff = dg_table(3, 1, -1)
        m_objStruct.Diff = DiffToTransmit(dg_table(4, 1, -1))
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim MinVal As Object = 0, MaxVal As Object = 0
        Dim V_I As Object = dg_table(row_num, col_num, -1)

        ' Row 0 is the yes/no combo and has no numeric range.
        If row_num = 0 Then Exit Sub

        ' Input that is not numeric or that CheckMinus rejects is replaced by the last accepted
        ' value without a message.
        If CheckMinus(V_I) = False Or (IsNumeric(V_I) = False) Then
            dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            Case 1
                MinVal = 10 : MaxVal = 300
            Case 2
                MinVal = 5 : MaxVal = 50
            Case 3
                MinVal = 10 : MaxVal = 300
            Case 4
                ' The Diff bounds are given in stored units and converted with DiffToView, so they
                ' match what the grid shows.
                MaxVal = DiffToView(10)
                MinVal = DiffToView(0.56)
            Case Else
                Exit Sub
        End Select


        ' An out-of-range value shows the allowed range and is reverted. An accepted value is
        ' stored in help_array so later reverts return to it.
        If CheckMinMaxValue(V_I, MinVal, MaxVal) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), MinVal, MaxVal)
            dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
        Else
            Me.help_array(row_num, col_num) = V_I
        End If
    End Sub

    ''' <summary>
    ''' The field order and types here must match the order of the CopyData calls.
    ''' </summary>
    Private Structure Sys_MinimumVentAndRampingTimer_Struct
        Dim Fan As Int16
        Dim RampingTime As Int16
        Dim VentilationChange As Int16
        Dim MinimumOff As Int16
        Dim Diff As Single


    End Structure
End Class
