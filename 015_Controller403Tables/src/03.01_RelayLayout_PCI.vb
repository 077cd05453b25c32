' Holds 81 relay records, each a function code and a mode byte, and shows records 1 to 80 as an
' 80-row grid. A one-cell lower grid names the card that the edited row's relay sits on. CopyData
' moves records 0 to 80 between the structure array and conv_buf.
' ConvertDataFromStructureToDataTable and UpdateStruct move the same data to and from the grid. In
' PCI vent mode each of the mode byte's three low bits gets its own check-box column. Grid edit
' events run UpdateRelayStatus, which finds the row's card type and pushes it to the lower grid.
Imports SolnoLio.cPlatinumTable
Imports DalnoMex
Imports Ralsator.modConsts

Public Class RelayLayout_PCI

	Inherits cPlatinumTable

	''' <summary>
	''' Elements 0 to 80 are transferred, and grid row i maps to element i+1, so element 0 is never
	''' shown.
	''' </summary>
	Protected m_structRelaysLayout(81) As RelayLayout_Struct

	Public Sub New()


		m_intTableCommandID = 50

    _ShowColumnsHeader = True

		' The record size comes from Len of one element, so it follows the structure's layout if
		' its fields change.
		m_intRecordSize = Len(m_structRelaysLayout(1))

		' The lower grid is a one-column, one-row table; UpdateRelayStatus and DisplayDataGridVer8
		' write its only cell.
		m_boolShowDownGrid = True
		m_objDtForDownGrid = New DataTable
		m_objDtForDownGrid.Columns.Add()
		m_objDtForDownGrid.Rows.Add()

	End Sub

	Default Public ReadOnly Property Relay(ByVal index As Integer) As Relays
		Get

			' Accepts 1 to 80; any other index shows a message box and returns Relays.NONE.
			If index > 0 And index < 81 Then
				Return CType(m_structRelaysLayout(index).Func, Relays)
			Else
				MessageBox.Show("No relay number " & index)
				Return Relays.NONE
			End If
		End Get
	End Property

	Public ReadOnly Property RelayExist(ByVal number As Integer) As Boolean
		Get
			' Scans elements 1 to 81 for the function code, so element 0's code never counts.
			For i = 1 To 81
				If m_structRelaysLayout(i).Func = number Then
					Return True
				End If
			Next
			Return False
		End Get
	End Property

	Public Overrides ReadOnly Property DownGridProperties As GridProperties
		Get
			Dim properties As GridProperties

			properties.TotalColumns = 1
			properties.TotalRows = 1
			properties.ColumnsAlignment = New List(Of DataGridViewContentAlignment)
			properties.ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)
			properties.Data = m_objDtForDownGrid
			Return properties
		End Get
	End Property

	''' <summary>
	''' The same handler runs at both the start and the end of a grid edit, so the lower grid
	''' follows the row being edited.
	''' </summary>
	Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
		Dim handler_global As TableGridEventsHandlerDefinition
		handler_global.GridEvent = DataGridViewEvents.BeginGridEdit
		handler_global.EventHandler = AddressOf UpdateRelayStatus
		handler_global.PerformActionInUpperLevel = False
		handler_global.ActionToPerform = ActionToPerformInUpperLevel.UpdateData
		TableGridEventListObject.Add(handler_global)

		' Starts a fresh definition before filling in the second registration.
		handler_global = New TableGridEventsHandlerDefinition
		handler_global.GridEvent = DataGridViewEvents.EndGridEdit
		handler_global.EventHandler = AddressOf UpdateRelayStatus
		handler_global.PerformActionInUpperLevel = False
		handler_global.ActionToPerform = ActionToPerformInUpperLevel.UpdateData
		TableGridEventListObject.Add(handler_global)
	End Sub

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

		Dim conv_buf_index As Integer = 1

		Try

			' Records 0 through 80 each move Func then Mode; the same conv_buf_index variable,
			' starting at 1, goes to every call, and this loop never changes it itself.
			For ArrayIndex = 0 To 80

				Utilities.ElementConverterA(conv_buf, m_structRelaysLayout(ArrayIndex).Func, data_direction, conv_buf_index)
				Utilities.ElementConverterA(conv_buf, m_structRelaysLayout(ArrayIndex).Mode, data_direction, conv_buf_index)
			Next
		Catch ex As Exception
			MsgBox("error")
		End Try
	End Sub

	Private Sub UpdateRelayStatus(ByVal DownGridData As GridProperties)

		Dim CurrentCardType As String

		' Grid row 0 is relay 1, hence the +1.
		Dim selected = DownGridData.EditedCellRow
		CurrentCardType = GetCardTypeByRelayNumber(selected + 1)
		Dim NewDataForLowerGrid As New GridProperties
		Try
			' The lower grid is pushed only when the card type text changes, so edits within one
			' card's five relays cause no update; an exception is swallowed and leaves the cell as
			' it was.
			If m_objDtForDownGrid.Rows(0)(0) <> CurrentCardType Then
				m_objDtForDownGrid.Rows(0)(0) = CurrentCardType
				NewDataForLowerGrid.Data = m_objDtForDownGrid
				m_objUpdateLowerGridMethod.Invoke(NewDataForLowerGrid)
			End If

		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' A card slot at location L covers relays 5L-4 to 5L, so location 3 covers 11 to 15. The first
	''' slot whose range holds the number decides: NOT_CONNECTED gives the not-available text, any
	''' other status gives the text for the card's type. No match also gives the not-available text.
	''' </summary>
	Public Function GetCardTypeByRelayNumber(ByVal switch_number As Integer) As String
		Dim min As Integer
		Dim max As Integer

		For Each card As Relay_Card_Info In _RelaysCardInfo
			For i = 0 To card.status.Length - 1
				min = card.card_location(i) * 5 - 4
				max = card.card_location(i) * 5

				If Utilities.CheckMinMaxValue(switch_number, min, max) Then
					If card.status(i) = CARD_STATUS.NOT_CONNECTED Then
						Return Language("RelayCardTypeNames_NOT_AVIALBLE")
					Else
						Return Language("RelayCardTypeNames_" & card.type.ToString)
					End If
				End If
			Next
		Next

		Return Language("RelayCardTypeNames_NOT_AVIALBLE")
	End Function

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		Return DisplayDataGridVer8(dg_display)
	End Function

	Private Function DisplayDataGridVer8(ByRef dg_display As datagridDisplay) As Boolean

		Dim i As Integer

		dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
		dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_R_Layout0")
		dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_R_Layout1")
		dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True


		' Only PCI mode has mode columns 2 to 4, each shown as a check box with its own header.
		If m_enumVentMode = VentMode.PCI Then
			For i = 2 To m_intTableTotalColumns - 1
				dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_R_Layout" & i)
				dg_display.ColumnPresentation(i) = New DataGridViewCheckBoxCell
				dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter

			Next
		End If

		' Seeds the lower grid with relay 1's card type to match the first row.
		m_objDtForDownGrid.Rows(0)(0) = GetCardTypeByRelayNumber(1)
		dg_display.TheDataGrid.ReadOnly = True
		Return True

	End Function

	Public Overrides Sub SetRowsAndColsNum()
		' 80 rows for relays 1 to 80; PCI mode adds three mode-bit columns after number and
		' function.
		m_intTableTotalRows = 80

		If m_enumVentMode = VentMode.PCI Then
			m_intTableTotalColumns = 5
		Else
			m_intTableTotalColumns = 2
		End If

	End Sub

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		Dim i As Integer

		For i = 0 To m_intTableTotalRows - 1
			dg_table.AddData(i + 1, i, 0)
			dg_table.AddData(GetRelayLanguageString(Me.Relay(i + 1)), i, 1)
			If m_enumVentMode = VentMode.PCI Then
				' Each mode bit becomes 0 or 1: bit 0 goes to column 2, bit 1 to column 3 and bit
				' 2 to column 4, so Mode 5 shows 1, 0, 1.
				dg_table.AddData(m_structRelaysLayout(i + 1).Mode And 1, i, 2)
				dg_table.AddData((m_structRelaysLayout(i + 1).Mode And 2) / 2, i, 3)
				dg_table.AddData((m_structRelaysLayout(i + 1).Mode And 4) / 4, i, 4)
			End If

		Next

		UpdateHelpArray(dg_table)
	End Sub

	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

		Dim i As Integer
		Dim k(2) As Byte

		' Element 0's function code is set to 10 on every update, before any row is read.
		m_structRelaysLayout(0).Func = 10

    For i = 0 To m_intTableTotalRows - 1
      ' Column 1 shows the function's name and the grid is read-only, so Func keeps its loaded
      ' code.
      If m_enumVentMode = VentMode.PCI Then
        ' A check-box cell counts as set only when its text is exactly "True".
        If dg_table(i, 2) = "True" Then
          k(0) = 1
        Else
          k(0) = 0
        End If

        If dg_table(i, 3) = "True" Then
          k(1) = 1
        Else
          k(1) = 0
        End If

        If dg_table(i, 4) = "True" Then
          k(2) = 1
        Else
          k(2) = 0
        End If

        ' Rebuilds the mode byte from the three flags, undoing the split done for display; flags
        ' 1, 0, 1 give 5.
        m_structRelaysLayout(i + 1).Mode = k(0) + k(1) * 2 + k(2) * 4

      End If

    Next

	End Sub

	Public Function ToArray() As String()
		' Records 0 to 80 are stored as Func and Mode pairs in 162 entries, so entry 2n is record
		' n's Func and entry 2n+1 its Mode.
		Dim ReturnTypeArray(161) As String
		Dim j As Integer = 0

		For i = 0 To 80
			ReturnTypeArray(j) = m_structRelaysLayout(i).Func
			j += 1
			ReturnTypeArray(j) = m_structRelaysLayout(i).Mode
			j += 1
		Next

		Return ReturnTypeArray
	End Function

	Public Overrides Sub UpdateRelayArray(ByRef relay_array() As Object)
		' Fills slots 1 to 80 with each relay's function; slot 0 of the caller's array is not
		' written.
		For i = 1 To 80
			relay_array(i) = Relay(i)
		Next
	End Sub

End Class
