' Defines the management tables of the RSW2 set: alarm time windows (four rows, or six in the
' breeder variant), growth day with flock number, a standalone flock number table, and a new-flock
' reset flag. Each table class runs the same cycle: CopyData moves fields between conv_buf and
' private storage in a fixed order, ConvertDataFromStructureToDataTable fills the grid and
' snapshots it with UpdateHelpArray, ValueValidation checks an edited cell against that snapshot,
' and UpdateStruct writes grid values back. Every public entry point first tests Table_Version and
' does nothing unless it matches the layout its Ver method handles. ManagmentGrowthDay keeps its
' flock number in a related FlockNum table and transmits that table before its own.
Option Infer Off

Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex

Partial Public Class ManagmentAlarmTime : Inherits cRSW2Table

#Region " Declarations "

	''' <summary>
	''' One alarm window; both ends are kept as Short numbers and shown in the grid as time text
	''' through Utilities.FromNumToTime and FromTimeToNum.
	''' </summary>
	Public Structure AlarmTime_Struct
		Dim FromTime As Short
		Dim ToTime As Short
	End Structure

	''' <summary>
	''' ALARM_LINE fixes both the array length (indices 0..3) and the grid row count set in
	''' SetRowsAndColsNum, so changing it also changes the packed layout.
	''' </summary>
	Private Const ALARM_LINE As Integer = 4
	Private m_structAlarmTime(ALARM_LINE - 1) As AlarmTime_Struct

	Private m_dgt As datagridTable

#End Region

#Region " Constructor "

	Public Sub New()
		MyBase.New()

		' Command ID 12 and this table name are shared with ManagmentAlarmTimeBreeder; the two
		' classes differ in the Table_Version they accept (1 or higher here, exactly 2 there).
		m_intTableCommandID = 12
		m_strTableName = "Menu_Item_12"
		_ShowColumnsHeader = False
		enable_send_to = True

	End Sub

#End Region

#Region " Copy Data "

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
		' For versions below 1 neither conv_buf nor the struct array is touched.
		If Table_Version < 1 Then Exit Sub
		CopyDataVer1(data_direction)
	End Sub

	Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
		Dim i As Int32

		' Packed layout is row by row, FromTime then ToTime, with one intIndex starting at 1 for
		' every call; reordering these calls changes the byte layout.
		Dim intIndex As Integer = 1
		For i = 0 To ALARM_LINE - 1
			Utilities.ElementConverter(conv_buf, m_structAlarmTime(i).FromTime, data_direction, intIndex, IsBigEndian)
			Utilities.ElementConverter(conv_buf, m_structAlarmTime(i).ToTime, data_direction, intIndex, IsBigEndian)
		Next
	End Sub

#End Region

#Region " Prepare Grid For Display "

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		If Table_Version < 1 Then Return True

		Return DisplayDataGridVer1(dg_display)
	End Function

	Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
		' Column 0 holds the read-only row labels, columns 1 and 2 the From and To times.
		dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
		dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
		dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

		dg_display.TheDataGrid.Columns(0).ReadOnly = True

		dg_display.Item(0, 0) = Language("RSW2_AlarmTime_Row0")
		dg_display.Item(1, 0) = Language("RSW2_AlarmTime_Row1")
		dg_display.Item(2, 0) = Language("RSW2_AlarmTime_Row2")
		dg_display.Item(3, 0) = Language("RSW2_AlarmTime_Row3")
		Return True
	End Function

	Public Overrides Sub SetRowsAndColsNum()
		' One label column plus the two time columns.
		m_intTableTotalColumns = 2 + 1
		m_intTableTotalRows = ALARM_LINE
	End Sub

#End Region

#Region " Update Datagrid And Struct "

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		If Table_Version < 1 Then Exit Sub
		UpdateDataGridVer1(dg_table)
	End Sub

	Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
		' The bound comes from m_intTableTotalRows, which equals ALARM_LINE once SetRowsAndColsNum
		' has run, so it stays within the array.
		For count As Integer = 0 To m_intTableTotalRows - 1
			dg_table.AddData(Utilities.FromNumToTime(m_structAlarmTime(count).FromTime), count, 1)
			dg_table.AddData(Utilities.FromNumToTime(m_structAlarmTime(count).ToTime), count, 2)
		Next
		' UpdateHelpArray snapshots the filled grid into help_array, which validation uses as the
		' last accepted value to restore.
		UpdateHelpArray(dg_table)
	End Sub

	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		If Table_Version < 1 Then Exit Sub
		UpdateStructVer1(dg_table, dg_display)
	End Sub

	Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
		' Reverse of UpdateDataGridVer1: each time text in columns 1 and 2 is turned back into its
		' stored number.
		For count As Integer = 0 To m_intTableTotalRows - 1
			m_structAlarmTime(count).FromTime = Utilities.FromTimeToNum(dg_table.Item(count, 1))
			m_structAlarmTime(count).ToTime = Utilities.FromTimeToNum(dg_table.Item(count, 2))
		Next
	End Sub

#End Region

	Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
		' Edited cells are checked only for version 1 or later; otherwise the edit stands
		' unchecked.
		If Table_Version < 1 Then Exit Sub
		ValueValidationVer1(row_num, col_num, dg_table)
	End Sub

End Class

Partial Public Class ManagmentAlarmTimeBreeder : Inherits cRSW2Table

#Region " Declarations "

	Public Structure AlarmTime_Struct
		Dim FromTime As Short
		Dim ToTime As Short
	End Structure

	''' <summary>
	''' Six windows instead of four; the array, the grid rows and the packed size all follow this
	''' constant.
	''' </summary>
	Private Const ALARM_LINE As Integer = 6
	Private m_structAlarmTime(ALARM_LINE - 1) As AlarmTime_Struct

	Private m_dgt As datagridTable

#End Region

#Region " Constructor "

	Public Sub New()
		MyBase.New()

		' Same command ID and table name as ManagmentAlarmTime; only version 2 is handled here.
		m_intTableCommandID = 12
		m_strTableName = "Menu_Item_12"
		_ShowColumnsHeader = False
		enable_send_to = True

	End Sub

#End Region

#Region " Initialize Table "

	Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
		' Size of one entry times six; element 1 is used but all entries share one type, so any
		' index gives the same size. If sizeof reports 4 bytes for the two Shorts, TableSize is 4
		' * 6 = 24.
		TableSize = Utilities.sizeof(m_structAlarmTime(1)) * ALARM_LINE
	End Sub

#End Region

#Region " Copy Data "

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
		' Only exactly version 2 is packed or unpacked; other versions leave the buffer alone.
		If Table_Version <> 2 Then Exit Sub
		CopyDataVer2(data_direction)
	End Sub

	Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
		Dim i As Int32

		Dim intIndex As Integer = 1
		' Same per-row order as the four-row table, FromTime then ToTime, just for six rows.
		For i = 0 To ALARM_LINE - 1
			Utilities.ElementConverter(conv_buf, m_structAlarmTime(i).FromTime, data_direction, intIndex, IsBigEndian)
			Utilities.ElementConverter(conv_buf, m_structAlarmTime(i).ToTime, data_direction, intIndex, IsBigEndian)
		Next
	End Sub

#End Region

#Region " Prepare Grid For Display "

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		If Table_Version <> 2 Then Return True

		Return DisplayDataGridVer2(dg_display)
	End Function

	Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean
		dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
		dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
		dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

		dg_display.TheDataGrid.Columns(0).ReadOnly = True

		' Label keys do not follow row order: rows 2 and 3 take Row4 and Row5, rows 4 and 5 take
		' Row2 and Row3.
		dg_display.Item(0, 0) = Language("RSW2_AlarmTime_Row0")
		dg_display.Item(1, 0) = Language("RSW2_AlarmTime_Row1")
		dg_display.Item(2, 0) = Language("RSW2_AlarmTime_Row4")
		dg_display.Item(3, 0) = Language("RSW2_AlarmTime_Row5")
		dg_display.Item(4, 0) = Language("RSW2_AlarmTime_Row2")
		dg_display.Item(5, 0) = Language("RSW2_AlarmTime_Row3")

		Return True
	End Function

	Public Overrides Sub SetRowsAndColsNum()
		m_intTableTotalColumns = 2 + 1
		m_intTableTotalRows = ALARM_LINE
	End Sub

#End Region

#Region " Update Datagrid And Struct "

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		If Table_Version <> 2 Then Exit Sub
		UpdateDataGridVer2(dg_table)
	End Sub

	Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
		For count As Integer = 0 To m_intTableTotalRows - 1
			dg_table.AddData(Utilities.FromNumToTime(m_structAlarmTime(count).FromTime), count, 1)
			dg_table.AddData(Utilities.FromNumToTime(m_structAlarmTime(count).ToTime), count, 2)
		Next
		UpdateHelpArray(dg_table)
	End Sub

	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		If Table_Version <> 2 Then Exit Sub
		UpdateStructVer2(dg_table, dg_display)
	End Sub

	Private Sub UpdateStructVer2(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
		For count As Integer = 0 To m_intTableTotalRows - 1
			m_structAlarmTime(count).FromTime = Utilities.FromTimeToNum(dg_table.Item(count, 1))
			m_structAlarmTime(count).ToTime = Utilities.FromTimeToNum(dg_table.Item(count, 2))
		Next
	End Sub

#End Region

	Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
		If Table_Version <> 2 Then Exit Sub
		ValueValidationVer2(row_num, col_num, dg_table)
	End Sub

End Class

Public Class ManagmentGrowthDayFlockBreeder : Inherits cRSW2Table

#Region " Declarations "

	''' <summary>
	''' Unlike ManagmentGrowthDay, this table keeps the flock number itself and packs it in its own
	''' buffer.
	''' </summary>
	Private FlockNum As Int32
	Private m_IntGrowth_Day As Short

#End Region

#Region " Constructor "

	Public Sub New()
		MyBase.New()

		' Command ID 17 is shared with ManagmentGrowthDay, which checks only for version 3 or
		' higher and so also acts on version 4.
		m_intTableCommandID = 17
		enable_send_to = True
		_ShowColumnsHeader = False

	End Sub

#End Region

#Region " Initialize Table "

	Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
		' Packed size is the sum of the two fields that CopyDataVer4 converts.
		TableSize = Utilities.sizeof(m_IntGrowth_Day) + Utilities.sizeof(FlockNum)
	End Sub

#End Region

#Region " Copy Data "

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
		If Table_Version <> 4 Then Exit Sub
		CopyDataVer4(data_direction)
	End Sub

	Private Sub CopyDataVer4(ByVal data_direction As DataDirection)


		' Wire order is flock number first, then growth day, the opposite of the grid's row order.
		Dim intIndex As Integer = 1
		Utilities.ElementConverter(conv_buf, FlockNum, data_direction, intIndex, IsBigEndian)
		Utilities.ElementConverter(conv_buf, m_IntGrowth_Day, data_direction, intIndex, IsBigEndian)

	End Sub

#End Region

#Region " Prepare Grid For Display "

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		If Table_Version <> 4 Then Return True

		' Called for version 4 despite its name.
		Return DisplayDataGridVer3(dg_display)
	End Function

	Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean
		dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
		dg_display.TheDataGrid.Columns(0).ReadOnly = True
		dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
		' Format "{0:0}" shows both values with no decimal places.
		dg_display.CellFormat(0, 1) = "{0:0}"
		dg_display.CellFormat(1, 1) = "{0:0}"

		Return True
	End Function

	Public Overrides Sub SetRowsAndColsNum()
		m_intTableTotalColumns = 1 + 1
		m_intTableTotalRows = 2
	End Sub

#End Region

#Region " Update Datagrid And Struct "

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		If Table_Version <> 4 Then Exit Sub
		UpdateDataGridVer4(dg_table)
	End Sub

	Private Sub UpdateDataGridVer4(ByRef dg_table As datagridTable)
		' The grid shows m_IntGrowth_Day, the same field that UpdateStruct and CopyData
		' use.
		dg_table.Item(0, 1) = m_IntGrowth_Day
		' Row 1 carries the flock number; row 0 the growth day.
		dg_table.Item(1, 1) = FlockNum
		dg_table.Item(0, 0) = Language("RSW2_Growth_Day_Row0")
		dg_table.Item(1, 0) = Language("RSW2_Growth_Day_Row1")
		UpdateHelpArray(dg_table)
	End Sub

	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		If Table_Version <> 4 Then Exit Sub
		UpdateStructVer4(dg_table, dg_display)
	End Sub

	Private Sub UpdateStructVer4(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
		' Row 0 goes through CUShort before being stored in the Short field; row 1 is assigned
		' directly to the Int32 field.
		m_IntGrowth_Day = CUShort(dg_table.Item(0, 1))
		FlockNum = dg_table.Item(1, 1)
	End Sub

#End Region

	Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
		If Table_Version <> 4 Then Exit Sub
		ValueValidationVer4(row_num, col_num, dg_table)
	End Sub

	Private Sub ValueValidationVer4(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
		Dim minVal As Object = 0
		Dim maxVal As Object = 0

		' help_array holds the last accepted value per cell, so every rejection below puts that
		' value back.
		Dim NewVal As Object = dg_table(row_num, col_num)
		' Only row 1 gets the sign and numeric pre-check; row 0 goes straight to the range check.
		If (row_num <> 0) Then

			If (Utilities.CheckMinus(NewVal) = False Or IsNumeric(NewVal) = False) Then
				dg_table(row_num, col_num) = help_array(row_num, col_num)
				Exit Sub
			End If

		End If

		' Row 0 is limited to 1..MAX_DAY_NEW, row 1 to 1..99999.
		Select Case row_num
			Case 0
				minVal = 1
				maxVal = MAX_DAY_NEW
			Case 1
				minVal = 1
				maxVal = 99999

		End Select
		' Example: typing 100000 in row 1 shows the message with 1 and 99999 and restores the old
		' cell; typing 250 is accepted and saved in help_array, so a later bad edit reverts to
		' 250.
		If (Utilities.CheckMinMaxValue(NewVal, minVal, maxVal) = False) Then
			Utilities.ShowMinMaxMsg(Language("RSW2_Msg0"), minVal, maxVal)
			dg_table(row_num, col_num) = help_array(row_num, col_num)
		Else
			help_array(row_num, col_num) = NewVal
		End If
	End Sub

	Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
		' Only the growth day is added to the shared variables list, not the flock number.
		VariablesList.Add(m_IntGrowth_Day)
	End Sub

End Class

Public Class ManagmentGrowthDay : Inherits cRSW2Table

#Region " Declarations "

	''' <summary>
	''' Flock number lives in this related FlockNum table, found in InitializeTable, rather than in
	''' this table's buffer.
	''' </summary>
	Private m_objFlockNum As FlockNum
	Private Growth_Day As Short

#End Region

#Region " Constructor "

	Public Sub New()
		MyBase.New()

		m_intTableCommandID = 17
		enable_send_to = True
		_ShowColumnsHeader = False

	End Sub

#End Region

#Region " Initialize Table "

	Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

		' Related objects are matched by runtime type name; if several match, the last one wins. A
		' FlockNum must be among them before TransmitData, the grid fill or UpdateStruct run,
		' since all three use m_objFlockNum.
		For i As Integer = 0 To _RelatedObjects.Count - 1
			Select Case _RelatedObjects.Item(i).GetType().Name
				Case "FlockNum"
					m_objFlockNum = _RelatedObjects.Item(i)
			End Select
		Next
	End Sub

#End Region

#Region " Transmit Data "

	Public Overrides Function TransmitData(Primery As Byte, offset As UShort) As Boolean
		' The flock number is packed and sent as its own table first, with the same Primery and
		' offset, and only then is this table's growth day packed and sent by the base class.
		m_objFlockNum.CopyData(DataDirection.VelvonoStructToByteArray)
		m_objFlockNum.TransmitData(Primery, offset)
		CopyData(DataDirection.VelvonoStructToByteArray)
		Return MyBase.TransmitData(Primery, offset)
	End Function

#End Region

#Region " Copy Data "

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
		' Any version from 3 upward uses the version 3 layout.
		If Table_Version < 3 Then Exit Sub
		CopyDataVer3(data_direction)
	End Sub

	Private Sub CopyDataVer3(ByVal data_direction As DataDirection)


		Dim intIndex As Integer = 1

		' Only the growth day goes into conv_buf at index 1; the flock number travels in
		' FlockNum's buffer.
		Utilities.ElementConverter(conv_buf, m_intGrowthDay, data_direction, intIndex, IsBigEndian)


	End Sub

#End Region

#Region " Prepare Grid For Display "

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		If Table_Version < 3 Then Return True

		Return DisplayDataGridVer3(dg_display)
	End Function

	Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean
		dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
		dg_display.TheDataGrid.Columns(0).ReadOnly = True
		dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
		dg_display.CellFormat(0, 1) = "{0:0}"
		dg_display.CellFormat(1, 1) = "{0:0}"

		Return True
	End Function

	Public Overrides Sub SetRowsAndColsNum()
		m_intTableTotalColumns = 1 + 1
		m_intTableTotalRows = 2
	End Sub

#End Region

#Region " Update Datagrid And Struct "

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		If Table_Version < 3 Then Exit Sub
		UpdateDataGridVer3(dg_table)
	End Sub

	Private Sub UpdateDataGridVer3(ByRef dg_table As datagridTable)
		dg_table.Item(0, 1) = m_intGrowthDay
		' Row 1 reads the flock number from the related object, not from this table.
		dg_table.Item(1, 1) = m_objFlockNum.FlockNumber
		dg_table.Item(0, 0) = Language("RSW2_Growth_Day_Row0")
		dg_table.Item(1, 0) = Language("RSW2_Growth_Day_Row1")
		UpdateHelpArray(dg_table)
	End Sub

	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		If Table_Version < 3 Then Exit Sub
		UpdateStructVer3(dg_table, dg_display)
	End Sub

	Private Sub UpdateStructVer3(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
		m_intGrowthDay = CUShort(dg_table.Item(0, 1))
		' Edits to the flock row go straight into the shared FlockNum object, so the next
		' TransmitData sends them.
		m_objFlockNum.FlockNumber = dg_table.Item(1, 1)
	End Sub

#End Region

	Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
		If Table_Version < 3 Then Exit Sub
		ValueValidationVer3(row_num, col_num, dg_table)
	End Sub

	Private Sub ValueValidationVer3(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
		Dim minVal As Object = 0
		Dim maxVal As Object = 0

		Dim NewVal As Object = dg_table(row_num, col_num)
		' Same checks as ManagmentGrowthDayFlockBreeder, except that row 0's upper bound is
		' MAX_DAY instead of MAX_DAY_NEW.
		If (row_num <> 0) Then

			If (Utilities.CheckMinus(NewVal) = False Or IsNumeric(NewVal) = False) Then
				dg_table(row_num, col_num) = help_array(row_num, col_num)
				Exit Sub
			End If

		End If

		Select Case row_num
			Case 0
				minVal = 1
				maxVal = MAX_DAY
			Case 1
				minVal = 1
				maxVal = 99999

		End Select
		' Out-of-range values show the limits and revert to help_array; accepted values become the
		' new restore point.
		If (Utilities.CheckMinMaxValue(NewVal, minVal, maxVal) = False) Then
			Utilities.ShowMinMaxMsg(Language("RSW2_Msg0"), minVal, maxVal)
			dg_table(row_num, col_num) = help_array(row_num, col_num)
		Else
			help_array(row_num, col_num) = NewVal
		End If
	End Sub

	Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
		VariablesList.Add(m_intGrowthDay)
	End Sub

End Class

''' <summary>
''' Minimal table under command ID 58 holding only the flock number; it has no grid methods and is
''' read and written through ManagmentGrowthDay.
''' </summary>
Public Class FlockNum : Inherits cEmptyTable

	Private m_intFlockNumber As Int32

	Public Sub New()
		MyBase.New()

		m_intTableCommandID = 58

	End Sub

	Public Property FlockNumber As Int32
		Get
			Return m_intFlockNumber
		End Get
		Set(value As Int32)
			m_intFlockNumber = value
		End Set
	End Property

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
		If Table_Version < 1 Then Exit Sub
		CopyDataVer1(data_direction)
	End Sub

	Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
		Try
			' The single Int32 sits at index 1; any exception is shown in a message box titled
			' with class and method and is not rethrown, so the caller carries on.
			Utilities.ElementConverter(conv_buf, m_intFlockNumber, data_direction, 1, IsBigEndian)
		Catch ex As Exception
			MessageBox.Show(ex.Message, "FlockNum::CopyDataVer1")
		End Try
	End Sub

End Class

Public Class ManagmentNewFlock : Inherits cRSW2Table

#Region " Declarations "

	''' <summary>
	''' Reset flag packed alone at index 1 under command ID 50, version 1 only.
	''' </summary>
	Private Flock_Reset As UShort

	Private m_dgt As datagridTable

#End Region

#Region " Constructor "

	Public Sub New()
		MyBase.New()

		m_intTableCommandID = 50
		_ShowColumnsHeader = False
		enable_send_to = True
	End Sub

#End Region

#Region " Copy Data "

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
		If Table_Version <> 1 Then Exit Sub
		CopyDataVer1(data_direction)
	End Sub

	Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

		Utilities.ElementConverter(conv_buf, Flock_Reset, data_direction, 1, IsBigEndian)


	End Sub

#End Region

#Region " Prepare Grid For Display "

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		If Table_Version <> 1 Then Return True

		Return DisplayDataGridVer1(dg_display)
	End Function

	Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
		dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
		dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

		' Cell (0,1) is shown as a combo box, whose entries come from the two ComboCellList
		' assignments below.
		dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell

		dg_display.TheDataGrid.Columns(0).ReadOnly = True

		dg_display.Item(0, 0) = Language("RSW2_FlockReset")

		dg_display.ComboCellList(0, 1) = Language("RSW2_NO_YES0")

		dg_display.ComboCellList(0, 1) = Language("RSW2_NO_YES1")

		Return True
	End Function

	Public Overrides Sub SetRowsAndColsNum()
		m_intTableTotalColumns = 1 + 1
		m_intTableTotalRows = 1
	End Sub

#End Region

#Region " Update Datagrid And Struct "

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		If Table_Version <> 1 Then Exit Sub
		UpdateDataGridVer1(dg_table)
	End Sub

	Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

		' The grid always starts on the NO_YES0 entry, whatever Flock_Reset holds, so the reset is
		' chosen anew each time the grid is built.
		dg_table.AddData(Language("RSW2_NO_YES0"), 0, 1)


		UpdateHelpArray(dg_table)
	End Sub

	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		If Table_Version <> 1 Then Exit Sub
		UpdateStructVer1(dg_table, dg_display)
	End Sub

	Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

		' The value is read from the display grid, not dg_table, and must convert with CByte or
		' the conversion raises an exception.
		Flock_Reset = CByte(dg_display(0, 1))


	End Sub

#End Region

	Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
		If Table_Version <> 1 Then Exit Sub
		ValueValidationVer1(row_num, col_num, dg_table)
	End Sub


	''' <summary>
	''' No range check and no help_array update; the combo box alone limits what can be chosen.
	''' </summary>
	Private Sub ValueValidationVer1(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

	End Sub

End Class
