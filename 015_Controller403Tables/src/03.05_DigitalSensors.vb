' Holds nine digital-sensor bytes and shows bytes 1 to 8 as an 8-row grid of input number and
' function. The function is picked from a combo list of Language texts for DigitalSensorsCodes.
' CopyData moves all nine bytes between the array and conv_buf, including byte 0, which the grid
' never shows. UpdateStruct writes grid edits back into bytes 1 to 8.
Imports SolnoLio.cPlatinumTable
Imports DalnoMex
Public Class DigitalSensors

	Inherits cPlatinumTable

	Private Const ARRAY_SIZE As Short = 9
	Protected digital_sensors(ARRAY_SIZE - 1) As Byte

	Public Sub New()

		m_intTableCommandID = 52
		_ShowColumnsHeader = True
	End Sub

	''' <summary>
	''' Accepts 1 to 8 and reads byte index. Any other index shows a message box and returns 0.
	''' </summary>
	Default Public ReadOnly Property Sensor(ByVal index As Integer)
		Get
			If index >= 1 And index <= 8 Then
				Return digital_sensors(index)
			Else
				MessageBox.Show("No sensor " & index)
				Return 0
			End If
		End Get
	End Property

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

		For array_index = 0 To 8
			' Byte n goes to buffer position n+1, so the nine bytes fill positions 1 to 9.
			Utilities.ElementConverter(conv_buf, digital_sensors(array_index), data_direction, array_index + 1)

		Next
	End Sub

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

		Dim j As Modconsts.DigitalSensorsCodes
    Dim i As Integer
    Dim loopend As Short

    loopend = 12
    If Me.Table_Version = 70 Then
      loopend += CShort(1)
    End If

		dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

		dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_In").ToString
		dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_in_fun").ToString
		dg_display.TheDataGrid.Columns(0).ReadOnly = True
		dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell

    For i = 0 To m_intTableTotalRows - 1

      ' Every row gets the same list, one Language text per code from None through IN15 in enum
      ' order.
      For j = Modconsts.DigitalSensorsCodes.None To Modconsts.DigitalSensorsCodes.IN15
				dg_display.ComboCellList(i, 1) = Language("DigitalSensorsCodes_" & j.ToString)
			Next
		Next

		Return True
	End Function


	Public Overrides Sub SetRowsAndColsNum()

		m_intTableTotalColumns = 2
		m_intTableTotalRows = 8


	End Sub

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		Dim i As Integer

		For i = 0 To m_intTableTotalRows - 1
			dg_table.AddData(i + 1, i, 0)
			' Row i shows byte i+1 as the Language text for its code's enum name.
			dg_table.AddData(Language("DigitalSensorsCodes_" & CType(digital_sensors(i + 1), Modconsts.DigitalSensorsCodes).ToString), i, 1)
		Next
	End Sub

	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		Dim i As Integer

		For i = 0 To m_intTableTotalRows - 1

			' Row i's column 1 value, converted to a byte, goes into slot i+1; slot 0 is not
			' written here.
			digital_sensors(i + 1) = CByte(dg_display.Item(i, 1))
		Next
	End Sub

	Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

  End Sub

  Public Function ToArray() As String()
		' Returns all nine bytes, slot 0 included, as strings.
		Dim ReturnTypeArray(8) As String
		Dim j As Integer = 0

		For i = 0 To 8
			ReturnTypeArray(i) = digital_sensors(i)
		Next

		Return ReturnTypeArray
	End Function


End Class
