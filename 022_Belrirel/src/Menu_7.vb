' Three grid editors for calibration settings, each a SolnoLio.cTable that maps a small in-memory
' structure to a grid and back. CopyData moves the structure's values between the structure and
' conv_buf in the given direction. ConvertDataFromStructureToDataTable fills the grid and ends
' with UpdateHelpArray, which records the values that ValueValidation falls back on.
' ValueValidation checks one edited cell against a range and puts the recorded value back when the
' edit is rejected, and UpdateStruct writes the grid back into the structure. Each public override
' dispatches on Table_Version, handles only one version per class, and does nothing for any other
' version.
Imports DalnoMex

''' <summary>
''' Edits two humidity calibration offsets, one per row, and shows the live humidity reading beside
''' each offset.
''' </summary>
Public Class HumidityCalibration
    Inherits SolnoLio.cTable

    Const ARRAY_SIZE As Short = 2

    ''' <summary>
    ''' Offsets are held in tenths, so an offset of 2.5 is stored as 25 and divided or multiplied by
    ''' 10 at the grid boundary.
    ''' </summary>
    Private hum_calib(ARRAY_SIZE - 1) As Short
    ''' <summary>
    ''' Per-row flag set by UpdateDataGridVer1: 1 when the analog sensor scan finds the code
    ''' belonging to that row (15 for row 0, 16 for row 1), otherwise 0.
    ''' </summary>
    Private In_Out(ARRAY_SIZE - 1) As Byte


    ''' <summary>
    ''' Both references are taken from the related objects in InitializeTable and stay Nothing if no
    ''' object of that type was passed.
    ''' </summary>
    Private m_objServiceHumidity As ServiceHumidity
    Private m_objAnalogSensors As AnalogSensors

    Public Sub New()
        m_intTableCommandID = 18
        _ShowColumnsHeader = True
        m_strTableName = "Menu_7_2P"
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Dim i As Integer

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Matches on the exact runtime type name, so if two related objects share a type, the
        ' later one replaces the earlier.
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case Is = "ServiceHumidity"
                    m_objServiceHumidity = _RelatedObjects(i)
                Case Is = "AnalogSensors"
                    m_objAnalogSensors = _RelatedObjects(i)
            End Select
        Next
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Select Case Me.Table_Version
            Case 1 : CopyDataVer1(data_direction)
            Case Else
        End Select
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        ' The order of the converter calls fixes the order of the elements in conv_buf, here
        ' hum_calib(0) then hum_calib(1).
        Dim item_index As Integer = 1
        For i As Integer = 0 To ARRAY_SIZE - 1
            Utilities.ElementConverter(conv_buf, hum_calib(i), data_direction, item_index, Me.IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' Versions other than 1 return the Boolean default, False.
        Select Case Me.Table_Version
            Case 1 : Return DisplayDataGridVer1(dg_display)
            Case 2 :
            Case Else
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer

        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        'Table titles
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PPE_Service_Hum_Head0")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PPE_Service_Hum_Head1")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PPE_Service_Hum_Head2")

        dg_display.ColumnFormat(1) = "{0:0.0}"
        dg_display.ColumnFormat(2) = "{0:0.0}"

        ' Only column 2, the offset, can be edited; the label and reading columns are locked.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True

        ' Rows whose sensor flag is 0 also lock and grey the offset cell. This reads the In_Out
        ' flags set by UpdateDataGridVer1, so the grid has to be filled before this runs, or the
        ' flags from an earlier or missing fill are used.
        For i = 0 To 1
            If In_Out(i) = 0 Then
                dg_display.TheDataGrid.Rows(i).Cells(2).ReadOnly = True
                dg_display.TheDataGrid.Rows(i).Cells(2).Style.BackColor = Color.LightGray
            End If
        Next i

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        Select Case Me.Table_Version
            Case 1
                m_intTableTotalColumns = 3
                m_intTableTotalRows = 2
            Case Else
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Select Case Me.Table_Version
            Case 1 : UpdateDataGridVer1(dg_table)
            Case Else
        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer, j As Integer

        ' Clears the flags on every refresh so that a sensor no longer assigned stops enabling its
        ' row.
        Array.Clear(In_Out, 0, ARRAY_SIZE)

        ' Scans indexes 1 to 2 and 0 to 11 of the analog sensor object's default property, so
        ' InitializeTable must have found an AnalogSensors object before this runs.
        For i = 1 To 2
            For j = 0 To 11
                If m_objAnalogSensors(i, j) = 15 Then
                    In_Out(0) = 1
                ElseIf m_objAnalogSensors(i, j) = 16 Then
                    In_Out(1) = 1
                End If
            Next j
        Next i

        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Language("PPE_Service_Hum" & i), i, 0)
        Next

        ' A flagged row shows the reading and the offset scaled back from tenths, for example 25
        ' becomes 2.5; an unflagged row shows the PP_na text in both value cells.
        For i = 0 To 1
            If In_Out(i) = 1 Then
                dg_table.AddData(m_objServiceHumidity(i), i, 1)
                dg_table.AddData(hum_calib(i) / 10, i, 2)
            Else
                dg_table.Data(i, 1) = Language("PP_na")
                dg_table.Data(i, 2) = Language("PP_na")
            End If
        Next i

        ' The recorded values come from the filled grid, so this has to stay after the data is
        ' added.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Me.Table_Version
            Case 1 : UpdateStructVer1(dg_table, dg_display)
            Case Else
        End Select
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i As Integer

        ' Only numeric cells are written back, so rows showing the PP_na text keep their stored
        ' offsets. The value is multiplied by 10 before it is stored as a Short, so 1.5 becomes
        ' 15.
        For i = 0 To m_intTableTotalRows - 1
            If IsNumeric(dg_table.Data(i, 2)) = True Then
                hum_calib(i) = Val(dg_table.Data(i, 2)) * 10
            End If
        Next i
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Select Case Me.Table_Version
            Case 1 : ValueValidationVer1(row_num, col_num, dg_table)
            Case 2 :
            Case Else
        End Select

    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0

        Dim returned_val As Object = dg_table.Data(row_num, col_num)

        ' Non-numeric input, or input that CheckMinus refuses, is replaced with the value recorded
        ' in help_array.
        If Utilities.CheckMinus(returned_val) = False Or IsNumeric(returned_val) = False Then
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Offsets are limited to the range -25 to 25 in displayed units.
        max_val = 25
        min_val = -25

        If Utilities.CheckMinMaxValue(returned_val, min_val, max_val) Then
            ' The change in offset is also applied to the reading shown to the left. For example,
            ' a reading of 40.0 with the offset changed from 2.0 to 3.5 shows 41.5. Updating
            ' help_array afterwards makes the next edit's change relative to this one.
            dg_table.Data(row_num, col_num - 1) = Val(dg_table.Data(row_num, col_num - 1)) + (Val(returned_val) - help_array(row_num, col_num))
            help_array(row_num, col_num) = returned_val
        Else
            DalnoMex.Utilities.ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
        End If
    End Sub
End Class

''' <summary>
''' Holds one Cool value and two Water values, all Single.
''' </summary>
Friend Structure WaterCalibration_Struct
    Dim Cool As Single
    ''' <summary>
    ''' VBFixedArray(1) declares indexes 0 to 1, but the array is only allocated when Initialize
    ''' runs.
    ''' </summary>
    <VBFixedArray(1)> Dim Water() As Single

    Public Sub Initialize()
        ' Without this ReDim, Water is Nothing and any indexed access fails.
        ReDim Water(1)
    End Sub
End Structure

''' <summary>
''' Edits three single-precision water calibration values in a grid of label and value, without a
''' column header.
''' </summary>
Public Class WaterCalibration
    Inherits SolnoLio.cTable

    Private water_calib As WaterCalibration_Struct

    Public Sub New()
        m_intTableCommandID = 56
        _ShowColumnsHeader = False
        ' Must run before CopyData or the grid methods touch Water.
        water_calib.Initialize()
        m_strTableName = "Menu_7_3P"
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Select Case Me.Table_Version
            Case 1 : CopyDataVer1(data_direction)
            Case Else
        End Select
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim item_index As Integer = 1

        ' The buffer order is Cool, Water(0), Water(1), while the grid shows the two Water rows
        ' first and Cool last.
        Utilities.ElementConverter(conv_buf, water_calib.Cool, data_direction, item_index, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, water_calib.Water(0), data_direction, item_index, Me.IsBigEndian)
        Utilities.ElementConverter(conv_buf, water_calib.Water(1), data_direction, item_index, Me.IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Select Case Me.Table_Version
            Case 1 : Return DisplayDataGridVer1(dg_display)
            Case Else
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' All three value cells show three decimals, which matches the 99.999 upper limit used in
        ' validation.
        dg_display.CellFormat(0, 1) = "{0:0.000}"
        dg_display.CellFormat(1, 1) = "{0:0.000}"
        dg_display.CellFormat(2, 1) = "{0:0.000}"
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        Select Case Me.Table_Version
            Case 1
                m_intTableTotalRows = 3
                m_intTableTotalColumns = 2
            Case Else
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Select Case Me.Table_Version
            Case 1 : UpdateDataGridVer1(dg_table)
            Case Else
        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            dg_table.Data(i, 0) = Language("PPE_Service_Water" & i)
        Next i

        ' Rows 0 and 1 are Water(0) and Water(1), and row 2 is Cool; UpdateStructVer1 reads them
        ' back in the same layout.
        dg_table.Data(0, 1) = water_calib.Water(0)
        dg_table.Data(1, 1) = water_calib.Water(1)
        dg_table.Data(2, 1) = water_calib.Cool

        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Me.Table_Version
            Case 1 : UpdateStructVer1(dg_table, dg_display)
            Case Else
        End Select
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' Grid objects are converted to Single by implicit conversion, which depends on validation
        ' having left only numeric text in these cells.
        water_calib.Water(0) = dg_table.Data(0, 1)
        water_calib.Water(1) = dg_table.Data(1, 1)
        water_calib.Cool = dg_table.Data(2, 1)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Select Case Me.Table_Version
            Case 1 : ValueValidationVer1(row_num, col_num, dg_table)
            Case Else
        End Select

    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0

        Dim returned_val As Object = dg_table.Data(row_num, col_num)

        ' An emptied cell gets the recorded value back instead of being checked further.
        If returned_val.ToString = "" Then
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Utilities.CheckMinus(returned_val) = False Or IsNumeric(returned_val) = False Then
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Every row shares the range 0 to 99.999.
        min_val = 0
        max_val = 99.999

        If Utilities.CheckMinMaxValue(returned_val, min_val, max_val) = False Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else
            ' The accepted value becomes the fallback for the next rejected edit of this cell.
            help_array(row_num, col_num) = returned_val
        End If
    End Sub
End Class

''' <summary>
''' Edits two feed calibration entries: rows 0 and 1 are combo boxes that choose each entry's
''' System, and rows 2 and 3 hold each entry's Amount as a weight.
''' </summary>
Public Class FeedCalibration
    Inherits SolnoLio.cTable

    Private feed_calib(1) As FeedCalibration_Struct

    Public Sub New()
        m_intTableCommandID = 57
        _ShowColumnsHeader = False
        m_strTableName = "Menu_7_4P"
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Select Case Me.Table_Version
            Case 6 : CopyDataVer6(data_direction)
            Case Else
        End Select
    End Sub

    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        Dim item_index As Integer = 1
        ' The fields are written per entry, System then Dummy then Amount for entry 0, then the
        ' same three for entry 1.
        For i As Integer = 0 To 1
            Utilities.ElementConverter(conv_buf, feed_calib(i).System, data_direction, item_index, Me.IsBigEndian)
            Utilities.ElementConverter(conv_buf, feed_calib(i).Dummy, data_direction, item_index, Me.IsBigEndian)
            Utilities.ElementConverter(conv_buf, feed_calib(i).Amount, data_direction, item_index, Me.IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Select Case Me.Table_Version
            Case 6 : Return DisplayDataGridVer6(dg_display)
            Case Else
        End Select
    End Function

    Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' Column 1 of rows 0 and 1 becomes a combo box filled from the Service_Feed_Combo language
        ' texts.
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell

        dg_display.ComboCellList(0, 1) = Language("Service_Feed_Combo0")
        dg_display.ComboCellList(0, 1) = Language("Service_Feed_Combo1")
        dg_display.ComboCellList(1, 1) = Language("Service_Feed_Combo0")
        dg_display.ComboCellList(1, 1) = Language("Service_Feed_Combo1")

        ' The amount rows show three decimals, matching the 999.999 upper limit in validation.
        dg_display.CellFormat(2, 1) = "{0:0.000}"
        dg_display.CellFormat(3, 1) = "{0:0.000}"

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        Select Case Me.Table_Version
            Case 6
                m_intTableTotalRows = 4
                m_intTableTotalColumns = 2

            Case Else
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Select Case Me.Table_Version
            Case 6 : UpdateDataGridVer6(dg_table)
            Case Else
        End Select
    End Sub

    Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)
        dg_table.AddData(Language("PPE_Servic_Feed0"), 0, 0)
        dg_table.AddData(Language("PPE_Servic_Feed1"), 1, 0)

        ' Each amount label gets a suffix chosen by its entry's System: the pulse text when System
        ' is 0 and the minute text for any other value. The labels are rebuilt on every refresh,
        ' so they follow the latest System.
        If (feed_calib(0).System = 0) Then
            dg_table.AddData(Language("PPE_Servic_Feed2") & " " & Language("PPE_Servic_Feed_Pulse"), 2, 0)
        Else

            dg_table.AddData(Language("PPE_Servic_Feed2") & " " & Language("PPE_Servic_Feed_Minute"), 2, 0)
        End If


        If (feed_calib(1).System = 0) Then
            dg_table.AddData(Language("PPE_Servic_Feed3") & " " & Language("PPE_Servic_Feed_Pulse"), 3, 0)
        Else

            dg_table.AddData(Language("PPE_Servic_Feed3") & " " & Language("PPE_Servic_Feed_Minute"), 3, 0)
        End If

        ' The combo text is looked up by appending System to the key, so a System of 1 reads
        ' Service_Feed_Combo1.
        dg_table.Data(0, 1) = Language("Service_Feed_Combo" & feed_calib(0).System)
        dg_table.Data(1, 1) = Language("Service_Feed_Combo" & feed_calib(1).System)
        ' Amounts pass through WeightToViewNoFormat and are formatted to three decimals;
        ' UpdateStructVer6 reverses this with WeightToTransmit.
        dg_table.Data(2, 1) = String.Format("{0:0.000}", WeightToViewNoFormat(feed_calib(0).Amount))
        dg_table.Data(3, 1) = String.Format("{0:0.000}", WeightToViewNoFormat(feed_calib(1).Amount))

        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case Me.Table_Version
            Case 6 : UpdateStructVer6(dg_table, dg_display)
            Case Else
        End Select
    End Sub

    Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' System is read from the display's Item for the combo cells, not from dg_table, unlike
        ' Amount.
        feed_calib(0).System = dg_display.Item(0, 1)
        feed_calib(1).System = dg_display.Item(1, 1)

        feed_calib(0).Amount = WeightToTransmit(dg_table.Data(2, 1))
        feed_calib(1).Amount = WeightToTransmit(dg_table.Data(3, 1))
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Select Case Me.Table_Version
            Case 6 : ValueValidationVer6(row_num, col_num, dg_table)
            Case Else
        End Select
    End Sub

    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0

        Dim returned_val As Object = dg_table.Data(row_num, col_num)

        ' Combo rows are not checked here, since their values come from the list.
        If row_num = 0 Or row_num = 1 Then
            Return
        End If

        If returned_val.ToString = "" Then
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Utilities.CheckMinus(returned_val) = False Or IsNumeric(returned_val) = False Then
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Only rows 2 and 3 reach this point, and both use the range 0 to 999.999.
        Select Case row_num
            Case 2, 3
                min_val = 0
                max_val = 999.999

        End Select
        If Utilities.CheckMinMaxValue(returned_val, min_val, max_val) = False Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else
            help_array(row_num, col_num) = returned_val
        End If
    End Sub
End Class
