' Keeps one block of feeding-system parameters and moves it between a byte buffer, a two-column,
' sixteen-row grid and back. CopyData converts the fields to or from conv_buf in a fixed order.
' ConvertDataFromStructureToDataTable writes them into grid rows in a different order, and
' UpdateStruct reads edited rows back into the same shared structure. ValueValidation checks each
' edit against limits for its row. The Public Overrides that test Table_Version pass work to their
' Ver1 routines only when it is 1; otherwise they leave the data unchanged.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio

Public Class ControlSystemParameterBre
	Inherits cRSW2Table

	''' <summary>
	''' The fields are listed in the same order that CopyDataVer1 converts them, so the buffer holds
	''' three Singles followed by three Bytes.
	''' </summary>
	Public Structure SYS_BRE
		Dim Min_Fill As Single
		Dim Low_Limit1 As Single
		Dim Low_Limit2 As Single
		Dim Resume_Time As Byte
		Dim Midnight As Byte
		''' <summary>
		''' This unit selector is copied into weight_unit after each CopyData. It also picks the
		''' "RSW2_Unit" language key and is read back from grid row 0.
		''' </summary>
		Dim kg_lb As Byte
	End Structure
	
	''' <summary>
	''' These fields follow SYS_BRE in the buffer as four Singles, one UShort and five Bytes, in the
	''' order they are listed here.
	''' </summary>
	Public Structure COMM_PARAMETERS
		Dim Auger_rate As Single
		Dim Food_pulse As Single
		Dim Min_portion As Single
		Dim Stop_diff As Single
		Dim Max_auger_time As UShort
           Dim Usa_Europe As Byte
           Dim Valve_Mode As Byte
           Dim Skip_Cycle As Byte
		Dim Conpenseption As Byte
		Dim Stop_diff_correction As Byte
	End Structure
	
	''' <summary>
	''' Wraps both structures so that a single object holds the whole table.
	''' </summary>
	Private Class SYS_PARAMETERS
		Public BRE As SYS_BRE
		Public PARAMETERS As COMM_PARAMETERS
	End Class
	
	''' <summary>
	''' This one instance is shared by every conversion method. CopyData fills or empties it,
	''' ConvertDataFromStructureToDataTable reads it and UpdateStructVer1 overwrites it.
	''' </summary>
	Private m_structParameter_Struct As New SYS_PARAMETERS
	Private m_dgt As DalnoMex.datagridTable
	
       Sub New()
           ' Stores the table's command identifier for the base class and hides the column
           ' headers. The grid's size is set separately in SetRowsAndColsNum.
           m_intTableCommandID = 79
           _ShowColumnsHeader = False
       End Sub
       Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
           If Table_Version = 1 Then
               CopyDataVer1(data_direction)
           End If
       End Sub

       ''' <summary>
       ''' The same index variable is passed to every call, so each field is converted at the
       ''' position where the previous one ended, starting from 1. Reordering, adding or removing a
       ''' call changes the buffer layout in both directions.
       ''' </summary>
       Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
           Dim index As Integer = 1
           ElementConverter(conv_buf, m_structParameter_Struct.BRE.Min_Fill, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.BRE.Low_Limit1, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.BRE.Low_Limit2, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.BRE.Resume_Time, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.BRE.Midnight, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.BRE.kg_lb, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.PARAMETERS.Auger_rate, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.PARAMETERS.Food_pulse, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.PARAMETERS.Min_portion, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.PARAMETERS.Stop_diff, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.PARAMETERS.Max_auger_time, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.PARAMETERS.Usa_Europe, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.PARAMETERS.Valve_Mode, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.PARAMETERS.Skip_Cycle, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.PARAMETERS.Conpenseption, data_direction, index, IsBigEndian)
           ElementConverter(conv_buf, m_structParameter_Struct.PARAMETERS.Stop_diff_correction, data_direction, index, IsBigEndian)

           'set weight_unit for CopyFromRSW2() function
           weight_unit = m_structParameter_Struct.BRE.kg_lb
       End Sub
	
       ''' <summary>
       ''' For any version other than 1 this returns True without configuring the grid.
       ''' </summary>
       Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

           If Table_Version = 1 Then
               Return DisplayDataGridVer1(dg_display)
           Else
               Return True
           End If

       End Function

       ''' <summary>
       ''' Column 0 holds read-only labels and column 1 holds the values. Rows 0, 9, 10 and 11
       ''' become drop-down lists, and the other rows get numeric display formats.
       ''' </summary>
       Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
           Dim index As Byte

           dg_display.TheDataGrid.Columns(0).ReadOnly = True
           dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
           dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

           ' This loop depends on SetRowsAndColsNum having set m_intTableTotalRows to 16, which
           ' gives labels keyed "RSW2_Sys_Bre0" through "RSW2_Sys_Bre15".
           For index = 0 To m_intTableTotalRows - 1
               dg_display.Item(index, 0) = Language("RSW2_Sys_Bre" & index.ToString)
           Next index

           dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
           dg_display.CellPresentation(9, 1) = New DataGridViewComboBoxCell
           dg_display.CellPresentation(10, 1) = New DataGridViewComboBoxCell
           dg_display.CellPresentation(11, 1) = New DataGridViewComboBoxCell

           ' The option texts use the same keys that UpdateDataGridVer1 builds from the stored
           ' byte, so a stored 0 or 1 appears as one of these entries.
           dg_display.ComboCellList(0, 1) = Language("RSW2_Unit0")
           dg_display.ComboCellList(0, 1) = Language("RSW2_Unit1")
           dg_display.ComboCellList(9, 1) = Language("RSW2_Bre_Sys_Valve0")
           dg_display.ComboCellList(9, 1) = Language("RSW2_Bre_Sys_Valve1")
           dg_display.ComboCellList(10, 1) = Language("RSW2_Bre_Sys_Cycle0")
           dg_display.ComboCellList(10, 1) = Language("RSW2_Bre_Sys_Cycle1")
           dg_display.ComboCellList(11, 1) = Language("RSW2_Bre_Sys_Region0")
           dg_display.ComboCellList(11, 1) = Language("RSW2_Bre_Sys_Region1")

           ' Rows 3, 7 and 14 show one decimal place, row 12 shows three and all other numeric
           ' rows show whole numbers. For rows 1, 5 and 6 this matches the Fix(RoundNumber(...))
           ' applied when they are filled.
           dg_display.CellFormat(1, 1) = "{0:0}"
           dg_display.CellFormat(2, 1) = "{0:0}"
           dg_display.CellFormat(3, 1) = "{0:0.0}"
           dg_display.CellFormat(4, 1) = "{0:0}"
           dg_display.CellFormat(5, 1) = "{0:0}"
           dg_display.CellFormat(6, 1) = "{0:0}"
           dg_display.CellFormat(7, 1) = "{0:0.0}"
           dg_display.CellFormat(8, 1) = "{0:0}"
           dg_display.CellFormat(12, 1) = "{0:0.000}"
           dg_display.CellFormat(13, 1) = "{0:0}"
           dg_display.CellFormat(14, 1) = "{0:0.0}"
           dg_display.CellFormat(15, 1) = "{0:0}"

           Return True
       End Function

       ''' <summary>
       ''' Two columns hold the label and the value. The sixteen rows match the sixteen fields, one
       ''' field per row.
       ''' </summary>
       Public Overrides Sub SetRowsAndColsNum()
           m_intTableTotalColumns = 2
           m_intTableTotalRows = 16
       End Sub

       Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
           If Table_Version = 1 Then
               UpdateDataGridVer1(dg_table)
           End If
       End Sub

       ''' <summary>
       ''' The row order differs from the buffer order: for example, row 2 is Resume_Time and row 5
       ''' is Low_Limit1. Weight fields pass through WeightToView for the current unit. Byte
       ''' selectors become language strings made from a key prefix plus the byte value.
       ''' </summary>
       Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
           dg_table.AddData(Language("RSW2_Unit" & m_structParameter_Struct.BRE.kg_lb), 0, 1)
           ' The weight is rounded to zero decimals and then Fix removes any fraction that
           ' remains, so rows 1, 5 and 6 always hold whole numbers.
           dg_table.AddData(Fix(RoundNumber(WeightToViewNoFormat(m_structParameter_Struct.BRE.Min_Fill), 0)), 1, 1)
           dg_table.AddData(m_structParameter_Struct.BRE.Resume_Time, 2, 1)
           dg_table.AddData(WeightToView(m_structParameter_Struct.PARAMETERS.Auger_rate, False), 3, 1)
           dg_table.AddData(m_structParameter_Struct.PARAMETERS.Max_auger_time, 4, 1)
           dg_table.AddData(Fix(RoundNumber(WeightToViewNoFormat(m_structParameter_Struct.BRE.Low_Limit1), 0)), 5, 1)
           dg_table.AddData(Fix(RoundNumber(WeightToViewNoFormat(m_structParameter_Struct.BRE.Low_Limit2), 0)), 6, 1)
           dg_table.AddData(WeightToView(m_structParameter_Struct.PARAMETERS.Food_pulse, False), 7, 1)
           dg_table.AddData(m_structParameter_Struct.BRE.Midnight, 8, 1)
           dg_table.AddData(Language("RSW2_Bre_Sys_Valve" & m_structParameter_Struct.PARAMETERS.Valve_Mode), 9, 1)
           dg_table.AddData(Language("RSW2_Bre_Sys_Cycle" & m_structParameter_Struct.PARAMETERS.Skip_Cycle), 10, 1)
           dg_table.AddData(Language("RSW2_Bre_Sys_Region" & m_structParameter_Struct.PARAMETERS.Usa_Europe), 11, 1)
           dg_table.AddData(WeightToView(m_structParameter_Struct.PARAMETERS.Stop_diff, False), 12, 1)
           dg_table.AddData(m_structParameter_Struct.PARAMETERS.Stop_diff_correction, 13, 1)
           dg_table.AddData(WeightToView(m_structParameter_Struct.PARAMETERS.Min_portion, False), 14, 1)
           dg_table.AddData(m_structParameter_Struct.PARAMETERS.Conpenseption, 15, 1)

           ' This runs after every row is filled. ValueValidationVer1 restores a rejected edit
           ' from help_array and stores an accepted edit there.
           UpdateHelpArray(dg_table)
       End Sub

       'AbortTransmit - may be used to cancel the call to the Table.write function in case newtwork not available
	Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
           ' For versions other than 1 the structure keeps its previous contents.
           If Table_Version = 1 Then
               UpdateStructVer1(dg_table, dg_display)
           End If
       End Sub

       ''' <summary>
       ''' The drop-down rows 0, 9, 10 and 11 are read from dg_display, and all other rows from
       ''' dg_table. Weight rows go back through WeightToTransmit. The row-to-field mapping must
       ''' stay the mirror of UpdateDataGridVer1.
       ''' </summary>
       Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

           ' With Option Strict Off, grid Object values are converted implicitly to Byte, Single
           ' or UShort. A non-numeric value, or one outside the target type's range, raises an
           ' exception at run time.
           m_structParameter_Struct.BRE.kg_lb = dg_display.Item(0, 1)
           m_structParameter_Struct.BRE.Min_Fill = WeightToTransmit(dg_table.Item(1, 1))
           m_structParameter_Struct.BRE.Resume_Time = dg_table.Item(2, 1)
           m_structParameter_Struct.PARAMETERS.Auger_rate = WeightToTransmit(dg_table.Item(3, 1))
           m_structParameter_Struct.PARAMETERS.Max_auger_time = dg_table.Item(4, 1)
           m_structParameter_Struct.BRE.Low_Limit1 = WeightToTransmit(dg_table.Item(5, 1))
           m_structParameter_Struct.BRE.Low_Limit2 = WeightToTransmit(dg_table.Item(6, 1))
           m_structParameter_Struct.PARAMETERS.Food_pulse = WeightToTransmit(dg_table.Item(7, 1))
           m_structParameter_Struct.BRE.Midnight = dg_table.Item(8, 1)
           m_structParameter_Struct.PARAMETERS.Valve_Mode = dg_display.Item(9, 1)
           m_structParameter_Struct.PARAMETERS.Skip_Cycle = dg_display.Item(10, 1)
           m_structParameter_Struct.PARAMETERS.Usa_Europe = dg_display.Item(11, 1)
           m_structParameter_Struct.PARAMETERS.Stop_diff = WeightToTransmit(dg_table.Item(12, 1))
           m_structParameter_Struct.PARAMETERS.Stop_diff_correction = dg_table.Item(13, 1)
           m_structParameter_Struct.PARAMETERS.Min_portion = WeightToTransmit(dg_table.Item(14, 1))
           m_structParameter_Struct.PARAMETERS.Conpenseption = dg_table.Item(15, 1)

       End Sub

       ''' <summary>
       ''' Appends the unit selector and then Skip_Cycle to the caller's list without clearing it
       ''' first.
       ''' </summary>
       Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
           VariablesList.Add(m_structParameter_Struct.BRE.kg_lb)
           VariablesList.Add(m_structParameter_Struct.PARAMETERS.Skip_Cycle)
       End Sub

       Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
           If Table_Version = 1 Then
               ValueValidationVer1(row_num, col_num, dg_table)
           End If
       End Sub

       ''' <summary>
       ''' Bounds for weight rows are passed through WeightToView, so they follow the unit currently
       ''' shown. For example, row 1 accepts values from WeightToView(150) up to WeightToView(2000).
       ''' </summary>
       Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
           Dim min As Object = 0
           Dim max As Object = 0
           Dim value As Object = dg_table.Item(row_num, col_num)

           Select Case row_num
               ' The drop-down rows are not range-checked, because their values come from the
               ' fixed option lists.
               Case 0, 9, 10, 11
                   Exit Sub
               Case 1
                   min = WeightToView(150, False)
                   max = WeightToView(2000, False)
               Case 2
                   min = 0
                   max = 99
               Case 3
                   min = WeightToView(30, False)
                   max = WeightToView(300, False)
               Case 4
                   min = 0
                   max = 999
               ' Rows 5 and 6 share the same bounds.
               Case 5, 6
                   min = 0
                   max = WeightToView(65000, False)
               Case 7
                   min = 0
                   max = WeightToView(65, False)
               Case 8
                   min = 0
                   max = 23
               Case 12
                   min = 0
                   max = WeightToView(20, False)
               Case 13
                   min = 0
                   max = 50
               Case 14
                   min = 0
                   max = WeightToView(99.9F, False)
               Case 15
                   min = 0
                   max = 1
           End Select

           ' Out-of-range input shows the message with its limits and puts the cell back to the
           ' last accepted value. Valid input becomes the new accepted value.
           If Not CheckMinMaxValue(value, min, max) Then
               ShowMinMaxMsg(Language("RSW2_Msg0"), min, max)
               dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
           Else
               help_array(row_num, col_num) = value
           End If

       End Sub

   End Class
