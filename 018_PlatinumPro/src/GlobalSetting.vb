' Holds the scale's global settings as a structure of byte and Int16 fields, copied to and from
' conv_buf in a fixed order and shown as a two-column grid of label and value. SetRowsAndColsNum
' and PrepareGridForDisplay size the grid and build its combo lists,
' ConvertDataFromStructureToDataTable fills it from the structure, ValueValidation checks edits,
' and UpdateStruct writes the edited values back. The weigh-on-feed row exists only when
' Table_Version is at least 2 and m_boolFeedCycleInCycle is set, a test repeated in each of those
' methods. UpdateStruct also pushes the sexed-or-mixed choice into the program setup's scale mode,
' which ScaleMode and UpdateVariables then read.
Imports System.Windows.Forms
Imports DalnoMex

' ****************************************************************************
' * Purpose: Global Setting Table
' * Module:  PlatinumPro
' ****************************************************************************
Public Class GlobalSetting
	Inherits cPlatinumProTable

#Region "struct"
	''' <summary>
	''' Only SexedOrMixed, UniformityRange, CurveSelect and WeighOnFeed appear in the grid; the
	''' range and time fields are still carried through the buffer copy, so a transmit sends back
	''' whatever they last held.
	''' </summary>
	Protected Structure GlobalSetting_Struct
		Dim SexedOrMixed As Byte
		Dim UniformityRange As Byte
		Dim CurveSelect As Byte
		Dim HiRangeForSexed As Byte
		Dim LowRangeForSexed As Byte
		Dim FemaleHiRangeForMixed As Byte
		Dim FemaleLowRangeForMixed As Byte
		Dim MaleHiRangeForMixed As Byte
		Dim MaleLowRangeForMixed As Byte
		Dim WeighOnFeed As Byte
		Dim BeginTime As Int16
		Dim EndTime As Int16
	End Structure
#End Region

#Region "Variables"
	Protected m_structGlobalSetting As GlobalSetting_Struct

#End Region


#Region "Properties"

	' ****************************************************************************
	' Curve Selector in graphic
	' ****************************************************************************
	Public ReadOnly Property CurveSelector() As Byte
		Get
			' Returns the value last received or last chosen in the grid row 2 combo.
			Return m_structGlobalSetting.CurveSelect
		End Get
	End Property

#End Region

#Region "Constructors & Destructors"

	' ****************************************************************************
	' Constructor
	' ****************************************************************************
	Public Sub New()
		MyBase.New()
		m_intTableCommandID = 58
		_ShowColumnsHeader = False 'no col's header

		enable_send_to = True
	End Sub

#End Region


#Region "Methods"
	Public Overrides Property ScaleMode() As ScaleMode
		Get
			' Reads the program setup's scale mode, which UpdateStruct sets from SexedOrMixed,
			' rather than the value the setter stores.
			Return m_objProgramSetup.ScaleMode
		End Get
		Set(value As ScaleMode)
			m_enumScaleMode = value
		End Set
	End Property


#Region "Copy To Structures"

	' ****************************************************************************
	' Copy To Structure
	' ****************************************************************************
	Protected Overrides Sub CopyDataForReceive()
		' Starts at 1, and the same index variable is handed to every conversion call in turn, so
		' the call order fixes each field's position in conv_buf; reordering or removing a call
		' shifts every field after it.
		Dim index As Integer = 1

		' An exception stops the sequence and goes on to the caller.
		Try
			' m_enumDataDirection decides whether each field is read from or written to conv_buf,
			' so this one sequence serves both directions.
			Utilities.ElementConverterA(conv_buf, m_structGlobalSetting.SexedOrMixed, m_enumDataDirection, index)
			Utilities.ElementConverterA(conv_buf, m_structGlobalSetting.UniformityRange, m_enumDataDirection, index)
			Utilities.ElementConverterA(conv_buf, m_structGlobalSetting.CurveSelect, m_enumDataDirection, index)
			Utilities.ElementConverterA(conv_buf, m_structGlobalSetting.HiRangeForSexed, m_enumDataDirection, index)
			Utilities.ElementConverterA(conv_buf, m_structGlobalSetting.LowRangeForSexed, m_enumDataDirection, index)
			Utilities.ElementConverterA(conv_buf, m_structGlobalSetting.FemaleHiRangeForMixed, m_enumDataDirection, index)
			Utilities.ElementConverterA(conv_buf, m_structGlobalSetting.FemaleLowRangeForMixed, m_enumDataDirection, index)
			Utilities.ElementConverterA(conv_buf, m_structGlobalSetting.MaleHiRangeForMixed, m_enumDataDirection, index)
			Utilities.ElementConverterA(conv_buf, m_structGlobalSetting.MaleLowRangeForMixed, m_enumDataDirection, index)
			Utilities.ElementConverterA(conv_buf, m_structGlobalSetting.WeighOnFeed, m_enumDataDirection, index)
			Utilities.ElementConverterA(conv_buf, m_structGlobalSetting.BeginTime, m_enumDataDirection, index)
			Utilities.ElementConverterA(conv_buf, m_structGlobalSetting.EndTime, m_enumDataDirection, index)

		Catch ex As Exception
			Throw
		End Try
	End Sub

	' ****************************************************************************
	' Copy To conv_buf
	' ****************************************************************************
	Protected Overrides Sub CopyDataForTransmit()
		' Transmit reuses the receive sequence, so the two layouts cannot drift apart.
		CopyDataForReceive()
	End Sub



#End Region

#Region "Methods for Layout & Data representation"

	' ****************************************************************************
	' Purpose : Initialize Grid Setting & Parameters
	' ****************************************************************************	
	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		Try
			dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft

			dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

			dg_display.TheDataGrid.Columns(0).ReadOnly = True

			' Rows 0 and 2 become drop-downs; row 1, the uniformity range, stays a typed number.
			dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
			dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell

			' Each assignment adds one option, and UpdateStruct stores the selected position as
			' the byte, so option order must match the numeric suffix: SexedOrMixed = 1 is shown
			' as PP_Sexed_Mixed1, the second entry.
			dg_display.ComboCellList(0, 1) = Language("PP_Sexed_Mixed0")
			dg_display.ComboCellList(0, 1) = Language("PP_Sexed_Mixed1")
			' Memory version 23 or later offers four sexed/mixed choices instead of two.
			If m_intMemoryVersion >= 23 Then
				dg_display.ComboCellList(0, 1) = Language("PP_Sexed_Mixed2")
				dg_display.ComboCellList(0, 1) = Language("PP_Sexed_Mixed3")
			End If
			dg_display.ComboCellList(2, 1) = Language("PP_Curve_Selector0")
			dg_display.ComboCellList(2, 1) = Language("PP_Curve_Selector1")
			dg_display.ComboCellList(2, 1) = Language("PP_Curve_Selector2")

			' Shows the uniformity range as a whole number with no decimals.
			dg_display.CellFormat(1, 1) = "{0:0}"

			' Same condition as SetRowsAndColsNum; if they disagree, row 3 is either missing or
			' left without its combo.
			If Me.Table_Version >= 2 Then
				If m_boolFeedCycleInCycle Then
					dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell
					dg_display.ComboCellList(3, 1) = Language("PP_Yes_No0")
					dg_display.ComboCellList(3, 1) = Language("PP_Yes_No1")
				End If
			End If

			Return True
		Catch ex As Exception
			' Any grid setup failure is reported to the caller as False instead of an exception.
			Return False
		End Try
	End Function

	' ****************************************************************************
	' Purpose : Set Number of Rows and Columns
	' ****************************************************************************	
	Public Overrides Sub SetRowsAndColsNum()
		' For example, Table_Version 2 with feed cycle on gives 4 rows; Table_Version 1 gives 3
		' whatever the flag says.
		If Me.Table_Version >= 2 Then
			If m_boolFeedCycleInCycle Then
				m_intTableTotalRows = 4
			Else
				m_intTableTotalRows = 3
			End If
		Else
			m_intTableTotalRows = 3
		End If
		m_intTableTotalColumns = 2

	End Sub

	' ****************************************************************************
	' Purpose : Converts Structure Data for datagridTable
	' ****************************************************************************
	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		Try
			' General Line 0
			dg_table.Item(0, 0, -1) = Language("PP_Scale_General0")
			' General Line 3
			dg_table.Item(1, 0, -1) = Language("PP_Scale_General3")
			' General Line 4
			dg_table.Item(2, 0, -1) = Language("PP_Scale_General4")

			' The stored byte is appended to the key, so a value with no matching language entry
			' gives a label that is not in the combo list.
			dg_table.Item(0, 1, -1) = Language("PP_Sexed_Mixed" & m_structGlobalSetting.SexedOrMixed)
			dg_table.Item(1, 1, -1) = m_structGlobalSetting.UniformityRange
			dg_table.Item(2, 1, -1) = Language("PP_Curve_Selector" & m_structGlobalSetting.CurveSelect)

			If Me.Table_Version >= 2 Then
				If m_boolFeedCycleInCycle Then
					dg_table.Item(3, 0, -1) = Language("PP_Scale_General5")
					dg_table.Item(3, 1, -1) = Language("PP_Yes_No" & m_structGlobalSetting.WeighOnFeed)
				End If
			End If

			' Takes a snapshot of the grid values that ValueValidation uses to restore a rejected
			' edit.
			UpdateHelpArray(dg_table)
		Catch ex As Exception
		End Try

	End Sub

	' ****************************************************************************
	' Purpose : Update Structure from Grid
	' ****************************************************************************
	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		Try
			' Combo rows are read from dg_display as the selected position, while the numeric
			' uniformity range comes from dg_table.
			m_structGlobalSetting.SexedOrMixed = dg_display.Item(0, 1)
			m_structGlobalSetting.UniformityRange = dg_table.Item(1, 1, -1)
			m_structGlobalSetting.CurveSelect = dg_display.Item(2, 1)
			'
			' update important variables
			'
			m_objProgramSetup.ScaleMode = m_structGlobalSetting.SexedOrMixed
			' The weigh-on-feed byte is only updated when row 3 exists; otherwise it keeps its
			' received value.
			If Me.Table_Version >= 2 Then
				If m_boolFeedCycleInCycle Then
					m_structGlobalSetting.WeighOnFeed = dg_display.Item(3, 1)
				End If
			End If

		Catch ex As Exception
		End Try
	End Sub

	' ****************************************************************************
	' Purpose : Validation Check
	' ****************************************************************************	
	Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
		Dim Value, MinVal, MaxVal
		' These bounds apply only to row 1, the uniformity range; other rows are combos and are
		' not checked here.
		MinVal = 5
		MaxVal = 30
		If row_num = 1 Then
			Value = dg_table.Item(row_num, col_num, -1)
			' With 12 the value is kept and becomes the new restore point in help_array; with 40 a
			' message shows the 5 to 30 range and the cell reverts to the last accepted value.
			If Utilities.CheckMinMaxValue(Value, MinVal, MaxVal) Then
				dg_table.Item(row_num, col_num, -1) = Value
				help_array(row_num, col_num) = dg_table.Item(row_num, col_num, -1)
			Else
				Utilities.ShowMinMaxMsg(Language("PP_Message5"), MinVal, MaxVal)
				dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
				Exit Sub
			End If
		Else
		End If
	End Sub

	' ****************************************************************************
	' Purpose : Update Variables Relevant According to CurveType
	' ****************************************************************************	
	Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
		'important variable
		VariablesList.Add(m_objProgramSetup.ScaleMode)
	End Sub

#End Region

#End Region

End Class
