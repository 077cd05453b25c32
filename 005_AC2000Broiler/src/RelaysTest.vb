' Shows 28 relays in a read-only grid of six columns and fourteen rows, with two cards side by
' side, giving each relay its number, its localized function name and an on/off icon.
' InitializeTable must run first, because it finds the RelaysStatus object whose status word
' RelayLight reads. PrepareGridForDisplay then builds the grid and remembers it, and later
' ConvertDataFromStructureToDataTable calls refresh only the icon cells from the current bits. The
' label properties turn card mode and relay position into the captions that SetRelayLabels and
' SetCardLabels hand out.
Imports System.Drawing
Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMex.SharedComponents

Public Class RelaysTest
    Inherits InstRelayLayout

	''' <summary>
	''' Index 0 holds the Relay Off icon and index 1 the Relay On icon, so the 0 or 1 that
	''' RelayLight returns selects the image directly.
	''' </summary>
	Private relay_images As New ImageList
	''' <summary>
	''' Set by the first PrepareGridForDisplay call; while it is Nothing,
	''' ConvertDataFromStructureToDataTable does nothing.
	''' </summary>
	Private my_dgd As datagridDisplay

	''' <summary>
	''' Last table handed to ConvertDataFromStructureToDataTable; CopyDataToNewGrid copies its cells
	''' into the rebuilt grid.
	''' </summary>
	Private my_dt As New datagridTable
	Private m_objRelaysStatus As RelaysStatus
#Region " Functions/subs to address relays array properties "
	''' <summary>
	''' Default property, so Me(card_num) reads it; card numbers are 1-based here and map to
	''' Relay(card_num - 1).Mode.
	''' </summary>
	Default Public ReadOnly Property SwitchCardType(ByVal index As Integer) As RelayCardType
		Get
			Return CType(Me.Relay(index - 1).Mode, RelayCardType)
		End Get
	End Property
	Public ReadOnly Property RelayMode(ByVal index As Integer) As Byte
		Get
			' Mode 1 gives 0; every other mode gives 2.
			Return IIf(Me.Relay(index - 1).Mode = 1, 0, 2)
		End Get
	End Property
	Public ReadOnly Property RelayName(ByVal index As Integer) As String
		Get
			' The relay index is 1-based into the installed relay function list.
			Return MyBase.GetRelayLanguageString(m_listIntInstalledRelaysFunc(index - 1))
		End Get
	End Property
	Public ReadOnly Property RelayImage(ByVal index As Integer, ByVal card_num As Integer) As Integer
		Get
			Return Me.RelayLight(index)
		End Get
	End Property
	''' <summary>
	''' Controller type 8 uses bit (32 - index) of the status word and other controllers use bit (28
	''' - index), so relay 1 is bit 31 or bit 27 and relay 28 is bit 4 or bit 0.
	''' </summary>
	Public ReadOnly Property RelayLight(ByVal index As Integer) As Byte
		Get
			' Widening the UInt32 to Long keeps it unsigned, so bit 31 shifts down as a plain 1.
			Dim mask As Long = m_objRelaysStatus.Relays_Status
			If Me.ControllerType = 8 Then
				If (mask >> 32 - index) And &H1 Then
					Return 1
				Else
					Return 0
				End If
			Else
				If (mask >> 28 - index) And &H1 Then
					Return 1
				Else
					Return 0
				End If
			End If
		End Get
	End Property
	Public ReadOnly Property IsNormallyClosed(ByVal index As Integer) As Byte
		Get
			Return Me.Relay(index - 1).Mode
		End Get
	End Property
	Public ReadOnly Property ShowRelayLabels(ByVal relay_num As Integer, ByVal card_num As Integer) As Boolean
		Get
			' Only the 16-relay NO card shows labels; any non-negative relay_num Mod 5 falls in 0
			' to 4, so every such relay on that card shows them and a negative one does not.
			Select Case Me(card_num)
				Case RelayCardType.data_relay_16_NO_card
					Select Case relay_num Mod 5
						Case Is < 0
						Case Is > 4
						Case Else
							Return True
					End Select
			End Select

			Return False
		End Get
	End Property
	Public ReadOnly Property RelayUpperLabel(ByVal relay_num As Integer) As String
		Get
			' The position within each group of five picks the caption: relay 7 gives 2, so Close
			' goes above and Open below; multiples of 5 get no caption.
			Select Case (relay_num Mod 5)
				Case 1, 3
					Return "Manual"
				Case 2, 4
					Return "Close"
				Case Else
					Return ""
			End Select
		End Get
	End Property
	Public ReadOnly Property RelayLowerLabel(ByVal relay_num As Integer) As String
		Get
			Select Case (relay_num Mod 5)
				Case 1, 3
					Return "Auto"
				Case 2, 4
					Return "Open"
				Case Else
					Return ""
			End Select
		End Get
	End Property

	Public ReadOnly Property CardLabelUpper(ByVal card_num As Integer) As String
		Get
			' Normally-closed cards put Off above On, normally-open cards reverse it, and other
			' card types get empty strings.
			Select Case Me(card_num)
				Case RelayCardType.data_relay_16_NC_card, RelayCardType.data_only_relay_NC_card
					Return "Off"
				Case RelayCardType.data_relay_16_NO_card, RelayCardType.data_only_relay_NO_card
					Return "On"
			End Select
			Return ""
		End Get
	End Property
	Public ReadOnly Property CardLabelMiddle(ByVal card_num As Integer) As String
		Get
			Select Case Me(card_num)
				Case RelayCardType.data_relay_16_NC_card, RelayCardType.data_only_relay_NC_card
					Return "On"
				Case RelayCardType.data_relay_16_NO_card, RelayCardType.data_only_relay_NO_card
					Return "Off"
			End Select
			Return ""
		End Get
	End Property
	Public ReadOnly Property CardLabelLower(ByVal card_num As Integer) As String
		Get
			' Every card type except the data-only card shows Auto at the bottom.
			Select Case Me(card_num)
				Case RelayCardType.data_only_card
					Return ""
			End Select

			Return "Auto"
		End Get
	End Property
	Public ReadOnly Property GetRelayLayout() As InstRelayLayout
		Get
			Return Me
		End Get
	End Property
#End Region

	Public Sub New()
		Dim open_icon As New System.Drawing.Icon(SkinFolder & "\CommonIcons\Relay On.ico")
		Dim close_icon As New System.Drawing.Icon(SkinFolder & "\CommonIcons\Relay Off.ico")

		Me.relay_images.Images.Add(close_icon)
		Me.relay_images.Images.Add(open_icon)
		' The image list keeps copies; the icons are disposed here rather than by the finalizer.
		close_icon.Dispose()
		open_icon.Dispose()
	End Sub
	Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
		' Keeps the related object whose runtime type name is RelaysStatus; RelayLight reads it,
		' so one must be supplied.
		For index As Integer = 0 To _RelatedObjects.Count - 1
			Select Case _RelatedObjects.Item(index).GetType.Name
				Case "RelaysStatus"
					Me.m_objRelaysStatus = _RelatedObjects.Item(index)
			End Select
		Next
	End Sub

	Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UInt16) As Boolean
		' The requested offset is ignored and the table is always read from offset 0.
		Return MyBase.ReadData(Primary, 0)
	End Function

	Public Sub SetRelayLabels(ByVal relay_num As Integer, ByVal card_num As Integer, _
								  ByRef Lowerlbl As Label, ByRef Upperlbl As Label)
		' Both labels share the visibility from ShowRelayLabels, and their text is set even when
		' they are hidden.
		Upperlbl.Visible = Me.ShowRelayLabels(relay_num, card_num)
		Lowerlbl.Visible = Me.ShowRelayLabels(relay_num, card_num)

		Upperlbl.Text = Me.RelayUpperLabel(relay_num)
		Lowerlbl.Text = Me.RelayLowerLabel(relay_num)
	End Sub
	Public Sub SetCardLabels(ByVal card_num As Integer, ByRef Upperlbl As String, ByRef MiddleLabel As String, _
								ByRef Lowerlbl As String)
		Upperlbl = Me.CardLabelUpper(card_num)
		MiddleLabel = Me.CardLabelMiddle(card_num)
		Lowerlbl = Me.CardLabelLower(card_num)
	End Sub

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		Dim cell As DataGridViewImageCell
		Dim row As Short = 0, index As Short = 1
		' Only the first display passed in is stored; the grid is rebuilt through my_dgd, while
		' headers and cells are written through dg_display.
		If my_dgd Is Nothing Then
			my_dgd = dg_display
		End If

		' A bound DataGridView does not allow rows to be added by hand, so the data source is
		' detached first.
		dg_display.TheDataGrid.DataSource = Nothing
		Me.my_dgd.TheDataGrid.Columns.Clear()
		' CreateNewGrid must run before CopyDataToNewGrid, which indexes the rows and cells it
		' creates.
		Me.CreateNewGrid()
		Me.CopyDataToNewGrid()
		dg_display.TheDataGrid.Refresh()

		dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Me.Language.Item("Ac2_RelaysTest_Col0"))
		dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Me.Language.Item("Ac2_RelaysTest_Col1"))
		dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Me.Language.Item("Ac2_RelaysTest_Col2"))

		' The second card block repeats the same three headers.
		dg_display.TheDataGrid.Columns(3).HeaderText = CStr(Me.Language.Item("Ac2_RelaysTest_Col0"))
		dg_display.TheDataGrid.Columns(4).HeaderText = CStr(Me.Language.Item("Ac2_RelaysTest_Col1"))
		dg_display.TheDataGrid.Columns(5).HeaderText = CStr(Me.Language.Item("Ac2_RelaysTest_Col2"))


		For i As Integer = 0 To 6 - 1
			dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
		Next

		' Relays are numbered down card 0 and then down card 1: index 16 lands on card 1, row 1,
		' in columns 3 to 5.
		For card_num As Integer = 0 To 1

			For row = 0 To Me.m_intTableTotalRows - 1
				cell = New DataGridViewImageCell()
				cell.Value = CType(Me.relay_images.Images(Me.RelayLight(index)), Image)

				dg_display.TheDataGrid(0 + (3) * card_num, row).Value = index
				dg_display.TheDataGrid(1 + (3) * card_num, row).Value = MyBase.GetRelayLanguageString(m_listIntInstalledRelaysFunc(index - 1))
				' A fresh image cell replaces the text cell that CreateNewGrid created in the
				' status column.
				dg_display.TheDataGrid.Rows(row).Cells(2 + (3) * card_num) = cell

				index += 1
			Next
		Next

		dg_display.TheDataGrid.ReadOnly = True
		Return True
	End Function
	Private Sub CreateNewGrid()
		Try
			Dim col_index As Integer, row_index As Integer
			For col_index = 0 To Me.m_intTableTotalColumns - 1
				Me.my_dgd.TheDataGrid.Columns.Add(col_index, col_index)
			Next
			For row_index = 0 To Me.m_intTableTotalRows - 1
				Me.my_dgd.TheDataGrid.Rows.Add()
			Next
		Catch ex As Exception
			Throw
		End Try
	End Sub
	Private Sub CopyDataToNewGrid()
		Try
			Dim col_index As Integer, row_index As Integer
			' Loops run over the data table's size, not the grid's; a table larger than 6 by 14
			' raises an error that is shown in a message box.
			For col_index = 0 To Me.my_dt.GetDataTable.Columns.Count - 1
				For row_index = 0 To Me.my_dt.GetDataTable.Rows.Count - 1
					' Image cells are skipped so the status icons are not overwritten with table
					' values.
					If TypeOf (Me.my_dgd.TheDataGrid.Rows(row_index).Cells(col_index)) Is DataGridViewImageCell Then
						Continue For
					End If
					Me.my_dgd.Item(row_index, col_index) = Me.my_dt.GetDataTable.Rows(row_index).Item(col_index)
				Next
			Next
		Catch ex As Exception
			MessageBox.Show(ex.Message, "VentilationLevels::CopyDataToNewGrid")
		End Try
	End Sub

	''' <summary>
	''' Two cards of 14 relays each, with three columns per card.
	''' </summary>
	Public Overrides Sub SetRowsAndColsNum()
		MyBase.m_intTableTotalColumns = 6
		MyBase.m_intTableTotalRows = 14
	End Sub

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
		Dim cell As DataGridViewImageCell
		Dim card_num As Integer = 0
		Dim index As Short = 1
		Dim row As Short = 0
		Me.my_dt = dg_table

		' Until PrepareGridForDisplay has stored a grid there is nothing to refresh, and
		' UpdateHelpArray is skipped as well.
		If Me.my_dgd Is Nothing Then
			Exit Sub
		End If

		' Only the icon column is refreshed, with the same numbering as PrepareGridForDisplay, so
		' the number and name cells keep their values.
		For card_num = 0 To 1
			For row = 0 To Me.m_intTableTotalRows - 1
				cell = New DataGridViewImageCell()
				cell.Value = CType(Me.relay_images.Images(Me.RelayLight(index)), Image)

				Me.my_dgd.TheDataGrid.Rows(row).Cells(2 + (3) * card_num) = cell
				index += 1
			Next
		Next

		MyBase.UpdateHelpArray(dg_table)
	End Sub

	''' <summary>
	''' Nothing is written back from the read-only grid.
	''' </summary>
	Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
	End Sub

	Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

	End Sub

End Class
