' Keeps a feed calibration record for each silo, holding a method byte and an amount, and moves it
' between the conversion buffer and a two-column grid. InitializeTable sizes the record array from
' the silo count, and CopyData packs or unpacks the records. ConvertDataFromStructureToDataTable
' fills the grid for the first two silos only, and ValueValidation checks each edited amount
' against the last accepted value in help_array. UpdateStruct reads the grid back into the
' records. Every grid step acts only when the table version is 5.
Imports DalnoMex
Imports SolnoLio

Public Class FeedCalibration
	Inherits cPlatinumTable
    ''' <summary>
    ''' Holds one entry per silo; it stays Nothing until InitializeTable has run, so every other
    ''' member needs that call first.
    ''' </summary>
    Protected m_structFeedCalibration() As FeedCalibration_Struct
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 47
        _ShowColumnsHeader = False
    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The upper bound is the silo count minus one, giving one record per silo; the grid code
        ' reads entries 0 and 1, so at least two silos are needed.
        ReDim m_structFeedCalibration(m_intNumberOfSilos - 1)
    End Sub

#Region "****************************** Copy Data *******************************"
    'This section handles the copy data functions from the Conversion buffer to a table structure and back.
    '****************************************************************************
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim index As New Integer
        Dim byTemp As Byte
        ' Buffer positions start at 1, and the call order below sets each silo's layout: System,
        ' then one byte passed through byTemp and not kept, then Amount.
        Dim StartIndex As Integer = 1
        For index = 0 To m_intNumberOfSilos - 1
            Utilities.ElementConverterA(conv_buf, m_structFeedCalibration(index).System, data_direction, StartIndex)
            Utilities.ElementConverterA(conv_buf, byTemp, data_direction, StartIndex)
            Utilities.ElementConverterA(conv_buf, m_structFeedCalibration(index).Amount, data_direction, StartIndex)
        Next
    End Sub
#End Region

#Region "*************************** Grid Display Preparation *******************"
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True
        ' For any version other than 5 the grid is still made read-only, but the function returns
        ' False, the default for an unset Boolean result.
        If Table_Version() = 5 Then
            PrepareGridForDisplay = DisplayDataGridVer5(dg_display)
        End If
    End Function

	Private Function DisplayDataGridVer5(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Rows 2 and 3 hold the amounts and show three decimals; rows 0 and 1 hold the method
        ' text.
        dg_display.CellFormat(2, 1) = "{0:0.000}"
        dg_display.CellFormat(3, 1) = "{0:0.000}"
		dg_display.TheDataGrid.Columns(0).ReadOnly = True
		Return True
	End Function
#End Region

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version() = 5 Then
            ' Four rows, a method row and an amount row for each of the first two silos; other
            ' versions leave the counts unchanged.
            m_intTableTotalRows = 4
            m_intTableTotalColumns = 2
        End If
    End Sub

#Region "********* Convert Data From Structure To DataTable *****************"
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version() = 5 Then UpdateDataGridVer5(dg_table)
	End Sub
	Private Sub UpdateDataGridVer5(ByRef dg_table As datagridTable)
		' System is used as an index into this list, so only 0 (pulse) and 1 (time) are valid, and
		' any other value makes the lookups below throw.
		Dim PulseTimeList() = {Language("PP_Pulse"), Language("PP_Time")}
        dg_table.AddData(Language("PP_Feed") & " 1 " & Language("PP_CountMethod"), 0, 0)
        dg_table.AddData(Language("PP_Feed") & " 2 " & Language("PP_CountMethod"), 1, 0)
        ' The amount label depends on the method: System 0 takes the FeedWater3 text, and any
        ' other value takes the FeedWater4 text.
        If m_structFeedCalibration(0).System = 0 Then
            dg_table.AddData(Language("PP_Feed") & " 1 - " & Language("PP_Service_FeedWater3"), 2, 0)
        Else
            dg_table.AddData(Language("PP_Feed") & " 1 - " & Language("PP_Service_FeedWater4"), 2, 0)
        End If

        If m_structFeedCalibration(1).System = 0 Then
            dg_table.AddData(Language("PP_Feed") & " 2 - " & Language("PP_Service_FeedWater3"), 3, 0)
        Else
            dg_table.AddData(Language("PP_Feed") & " 2 - " & Language("PP_Service_FeedWater4"), 3, 0)
        End If

        dg_table(0, 1) = PulseTimeList(m_structFeedCalibration(0).System)
        dg_table(1, 1) = PulseTimeList(m_structFeedCalibration(1).System)
        ' Amounts pass through WeightToViewNoFormat for display, and UpdateStructVer5 applies
        ' WeightToTransmit on the way back.
        dg_table(2, 1) = WeightToViewNoFormat(m_structFeedCalibration(0).Amount)
        dg_table(3, 1) = WeightToViewNoFormat(m_structFeedCalibration(1).Amount)
        ' Snapshots the shown values into help_array, which ValueValidationVer5 uses to revert a
        ' rejected edit.
        UpdateHelpArray(dg_table)
    End Sub
#End Region

#Region "************************* Update Structure ****************************"
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version() = 5 Then UpdateStructVer5(dg_table, dg_display)
	End Sub
	Private Sub UpdateStructVer5(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
		' Methods are read from the display grid and amounts from the data table; CByte throws
		' when the cell value isn't a number in 0–255.
		m_structFeedCalibration(0).System = CByte(dg_display(0, 1))
		m_structFeedCalibration(1).System = CByte(dg_display(1, 1))
        m_structFeedCalibration(0).Amount = WeightToTransmit(CSng(dg_table(2, 1)))
        m_structFeedCalibration(1).Amount = WeightToTransmit(CSng(dg_table(3, 1)))
    End Sub
#End Region

#Region "Value Validation"
	Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version() = 5 Then ValueValidationVer5(row_num, col_num, dg_table)
	End Sub

	Private Sub ValueValidationVer5(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
		Dim MinValue = 0
		Dim MaxValue = 0
		Dim value_to_check = dg_table(row_num, col_num)
		' Rows 0 and 1 hold the method and are not range-checked.
		If row_num = 0 Or row_num = 1 Then Exit Sub
		' An emptied cell gets back its last accepted value.
		If value_to_check.ToString = "" Then
			dg_table(row_num, col_num) = help_array(row_num, col_num)
			Exit Sub
		End If
		' And evaluates both checks, and a value that fails either one is replaced by the last
		' accepted value.
		If Not (Utilities.CheckMinus(value_to_check) And IsNumeric(value_to_check)) Then
			dg_table(row_num, col_num) = help_array(row_num, col_num)
		Else
			' Both amount rows share the range 0–999: for example, 1000 shows the min/max message
			' and is reverted, while 12.5 is accepted and stored in help_array as the new
			' fallback.
			Select Case row_num
				Case 2
                    MinValue = 0
                    MaxValue = 999
				Case 3
                    MinValue = 0
                    MaxValue = 999
			End Select
            If Not Utilities.CheckMinMaxValue(value_to_check, MinValue, MaxValue) Then
                Utilities.ShowMinMaxMsg(Language("PB_Message5"), MinValue, MaxValue)
				dg_table(row_num, col_num) = help_array(row_num, col_num)
			Else
				help_array(row_num, col_num) = value_to_check
			End If
		End If
	End Sub
#End Region


#Region "****************************** Feed Calibration ************************"
    Protected Structure FeedCalibration_Struct
        ''' <summary>
        ''' 0 selects pulse counting and 1 selects time counting, matching the order of
        ''' PulseTimeList.
        ''' </summary>
        Dim System As Byte
        ''' <summary>
        ''' Held in transmit units, converted by WeightToTransmit and WeightToViewNoFormat.
        ''' </summary>
        Dim Amount As Single
    End Structure
#End Region
End Class
