' Serves as the abstract base for controller tables: each derived table holds a raw byte buffer
' (conv_buf), moves it into its own structure and then into a grid, and validates edited cells.
' InitializeTable copies same-named preference values onto the table by reflection, then looks up
' the table's size and version in the controller's command XML by command ID, and adds the sizes
' of any related tables to a byte total. DoRefresh reads the table and its related tables, copies
' the buffer into the structure and fills the grid, optionally on a UI thread. Buffers can be
' saved to and loaded from XML settings as hex strings, and help_array keeps a snapshot of cell
' values that GeneralValidationOK writes back when a cell fails.
Imports System.Reflection
Imports DalnoMex
Imports ZalviNo
Imports System.Windows.Forms
Imports System.Xml.Linq

Partial Public MustInherit Class cTable
	Inherits cUnits
	Implements IDisposable

	''' <summary>
	''' Callback that receives the lower grid's properties; the base class only stores it, and
	''' DownGridProperties returns Nothing here.
	''' </summary>
	Protected m_objUpdateLowerGridMethod As Action(Of GridProperties) = Nothing
	Protected m_boolShowDownGrid As Boolean = False
	Protected m_boolShowUpLabel As Boolean = False
	Protected m_boolShowVentPanel As Boolean = False

	Public Delegate Function GetRelayLanguageStringDelegate(ByVal RelayCode As Integer) As String
	Protected m_enumTableVersion As DalnoMex.TableVersion
	''' <summary>
	''' Raw table bytes: ElementConverter reads from it by index, and it is converted to and from
	''' hex for the XML settings file.
	''' </summary>
	Protected conv_buf() As Byte
	Protected m_intTableCommandID As Short
	Protected m_intTotalTableDataSize As Integer
	Protected m_intRecordSize As Long
	Protected m_intTableTotalColumns As Integer
	Protected m_intNumberOFColumnsToDisplay As Integer
	Protected m_intTableTotalRows As Integer
	Protected rows_to_display As Integer
	Protected m_strTableCaption As String
	Protected Language As DalnoMex.LanguageCollection
	''' <summary>
	''' Snapshot of cell values taken by UpdateHelpArray; GeneralValidationOK restores a rejected
	''' cell from it, so it must match the grid's current row and column indexes.
	''' </summary>
	Protected help_array(,) As Object
	Protected m_intControllerID As Integer
	Protected date_format As String
	Protected _ShowColumnsHeader As Boolean = True
	Private refresh_flag As Boolean
	Protected m_strTableName As String
	Protected m_strTableLangaugeName As String
	Protected enable_send_to As Boolean
	Protected select_last_row As Boolean
	Protected m_objChart As Chart
	Protected m_boolUseGraph As Boolean	 '---  true->use chart false -> read data from table like ep class
	Protected _IsBigEndian As Boolean
	Protected _RelatedObjects As List(Of Object) = New List(Of Object)

	Protected m_intGrowthDay As Short
	Protected _EventManager As clsEventsManager
	Protected struct_size As Integer
	Protected _BytesToRead As UShort
	Protected m_enumScaleMode As ScaleMode
	Protected m_enumScaleModeBro As ScaleModeBro
	Protected m_enumCurveSelectorBre As CurveSelectorBre
	Protected m_byteAuxValue As Byte

	''' <summary>
	''' Lock object used only by the ReadRelatedTables overload that reports a status.
	''' </summary>
	Private _SyncLockObj As New Object()

	''' <summary>
	''' Own table size plus the TableSize of every related table, computed at the end of
	''' InitializeTable.
	''' </summary>
	Private m_intTotalBytesForTable As Integer

	Protected _RelaysLayout() As Object

	Protected m_structVentPanelProperties As VentPanelProperties
	Protected m_strUpperInfoLabelText As String

#Region "Properties"

	Protected m_boolRefreshTable As Boolean = False
	Protected m_listIntTotalDevicesInGroup As List(Of Integer)
	Protected m_listStrColumnsCaptionsKeys As List(Of String)

	Protected m_boolConvertDataForUpload As Boolean = False
	Protected m_intStartColumnIndexForConvertDataForUpload As Short
	Protected m_intStartRowIndexForConvertDataForUpload As Short
	Protected m_boolReadTableSizeFromController As Boolean = False
	Protected m_intMemoryVersion As Short
	Protected m_intTableHistorySignature As UInt32

	Protected _SetRelayLanguageGetStringFunction As GetRelayLanguageStringDelegate

	''' <summary>
	''' Preferences object passed to InitializeTable; later code casts it to
	''' TablesPreferencesInitiator and reads its controller command set, and it is reused to
	''' initialize child tables and the size command.
	''' </summary>
	Protected m_objTableInitSet As Object
	Private m_objFuncCreateReferenceToTableObject As Func(Of String, cTable)
	Private m_objFuncGetTableSizeAndVersion As FuncGetTableSizeAndVersion

	Protected DUMMY_COMMAND_ID As Short = 99

	Protected m_byteCheckCachChange As Byte
	Protected m_byteCheckCachChangeCompare As Byte

	Protected m_objCheckValidationResult As New CheckValidationResult

	''' <summary>
	''' Derived tables supply these steps; DoRefresh calls CopyData(FromBufferToTable) and then
	''' ConvertDataFromStructureToDataTable, in that order.
	''' </summary>
	Public Overloads MustOverride Sub CopyData(ByVal data_direction As DataDirection)
	Public Overloads MustOverride Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
	Public Overloads MustOverride Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
	Public Overloads MustOverride Sub SetRowsAndColsNum()
	Public Overloads MustOverride Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
	Public Overloads MustOverride Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

	Protected m_objDataTable As System.Data.DataTable
	Public Property IsHistoryTable As Boolean = False
	''' <summary>
	''' Created on first use by GetCommandSize and reused for every later size query.
	''' </summary>
	Protected m_objGetSizeCommand As cCommandSize
	Private disposedValue As Boolean

	Public Sub New()
		m_boolRefreshTable = False
	End Sub

	''' <summary>
	''' The argument is ignored and no fields are set.
	''' </summary>
	Public Sub New(ByVal obj As Object)
	End Sub

#Region "Properties"

	Public Property GetTableSizeAndVersion As FuncGetTableSizeAndVersion
		Get
			Return m_objFuncGetTableSizeAndVersion
		End Get
		Set(value As FuncGetTableSizeAndVersion)
			m_objFuncGetTableSizeAndVersion = value
		End Set
	End Property

	''' <summary>
	''' Default property, so table(code) forwards the relay code to the delegate set through
	''' SetRelayLanguageGetStringFunction; that delegate must be assigned before any lookup.
	''' </summary>
	Default Public ReadOnly Property GetRelayLanguageString(ByVal RelayCode As Integer) As String
		Get
			Return _SetRelayLanguageGetStringFunction(RelayCode)
		End Get
	End Property

	Public Property SetRelayLanguageGetStringFunction() As GetRelayLanguageStringDelegate
		Get
			Return _SetRelayLanguageGetStringFunction
		End Get
		Set(value As GetRelayLanguageStringDelegate)
			_SetRelayLanguageGetStringFunction = value
		End Set
	End Property

	Public Property MemoryVersion As Short
		Get
			Return m_intMemoryVersion
		End Get
		Set(value As Short)
			m_intMemoryVersion = value
		End Set
	End Property

	Public Property CheckCachChange As Byte
		Get
			Return m_byteCheckCachChange
		End Get
		Set(value As Byte)
			m_byteCheckCachChange = value
		End Set
	End Property

	Public Property CheckCachChangeCompare As Byte
		Get
			Return m_byteCheckCachChangeCompare
		End Get
		Set(value As Byte)
			m_byteCheckCachChangeCompare = value
		End Set
	End Property

	Public Overridable ReadOnly Property ReadTableSizeFromController As Boolean
		Get
			Return m_boolReadTableSizeFromController
		End Get
	End Property

	Public ReadOnly Property StartColumnIndexForConvertDataForUpload As Short
		Get
			Return m_intStartColumnIndexForConvertDataForUpload
		End Get
	End Property

	Public ReadOnly Property StartRowIndexForConvertDataForUpload As Short
		Get
			Return m_intStartRowIndexForConvertDataForUpload
		End Get
	End Property

	Public ReadOnly Property ConvertDataForUpload As Boolean
		Get
			Return m_boolConvertDataForUpload
		End Get
	End Property

	Public ReadOnly Property ColumnsCaptionsKeys As List(Of String)
		Get
			Return m_listStrColumnsCaptionsKeys
		End Get
	End Property

	Public ReadOnly Property RefreshTable As Boolean
		Get
			Return m_boolRefreshTable
		End Get
	End Property

	''' <summary>
	''' Copies the elements rather than keeping the caller's list. Nothing or an empty list is
	''' ignored, so the previous contents stay; for example, setting {4, 2} then an empty list
	''' leaves {4, 2}.
	''' </summary>
	Public Property TotalDevicesInGroup As List(Of Integer)
		Get
			Return m_listIntTotalDevicesInGroup
		End Get
		Set(value As List(Of Integer))
			If value Is Nothing OrElse value.Count = 0 Then
				Return
			End If

			If m_listIntTotalDevicesInGroup Is Nothing Then
				m_listIntTotalDevicesInGroup = New List(Of Integer)
			End If

			m_listIntTotalDevicesInGroup.Clear()

			For iLoopDevices As Integer = 0 To value.Count - 1
				m_listIntTotalDevicesInGroup.Add(value(iLoopDevices))
			Next
		End Set
	End Property

	Public Overridable ReadOnly Property UpperInfoLabelText As String
		Get
			Return m_strUpperInfoLabelText
		End Get
	End Property

	Public Overridable ReadOnly Property DownGridProperties As GridProperties
		Get
			Return Nothing
		End Get
	End Property

	Public Property ShowDownGrid As Boolean
		Get
			Return m_boolShowDownGrid
		End Get
		Set(ByVal value As Boolean)
			m_boolShowDownGrid = value
		End Set
	End Property

	Public Property UpdateLowerGridMethod As Action(Of GridProperties)
		Get
			Return m_objUpdateLowerGridMethod
		End Get

		Set(ByVal value As Action(Of GridProperties))
			m_objUpdateLowerGridMethod = value
		End Set
	End Property

	Public ReadOnly Property ShowUpLabel As Boolean
		Get
			Return m_boolShowUpLabel
		End Get
	End Property

	Public ReadOnly Property ShowVentPanel As Boolean
		Get
			Return m_boolShowVentPanel
		End Get
	End Property

	Public ReadOnly Property VentPanelProperties As VentPanelProperties
		Get
			Return m_structVentPanelProperties
		End Get
	End Property

	Public Overloads Property RelaysLayout As Object()
		Get
			Return _RelaysLayout
		End Get
		Set(ByVal value As Object())
			_RelaysLayout = value
		End Set
	End Property

	Public Overridable Overloads Property RelatedObjects As List(Of Object)
		Get
			Return _RelatedObjects
		End Get
		Set(ByVal value As List(Of Object))
			_RelatedObjects = value
		End Set
	End Property

	''' <summary>
	''' Exposes the TableVersion enum as an Integer in both directions; GetCommandData also sets it
	''' from the XML Version element.
	''' </summary>
	Public Property Table_Version() As Integer
		Get
			Return m_enumTableVersion
		End Get
		Set(ByVal value As Integer)
			m_enumTableVersion = value
		End Set
	End Property

	Public Overridable Property TableSize() As Integer
		Get
			Return m_intTotalTableDataSize
		End Get
		Set(ByVal value As Integer)
			m_intTotalTableDataSize = value
		End Set
	End Property

	Public Overridable Property TableCmd() As Short
		Get
			Return m_intTableCommandID
		End Get
		Set(ByVal value As Short)
			m_intTableCommandID = value
		End Set
	End Property

	Public Overridable Property TableCaption() As String
		Get
			Return m_strTableCaption
		End Get
		Set(ByVal value As String)
			m_strTableCaption = value
		End Set
	End Property

	Public Overridable Property TableName() As String
		Get
			Return m_strTableName
		End Get
		Set(ByVal value As String)
			m_strTableName = value
		End Set
	End Property

	Public Overridable Property TableLangaugeName() As String
		Get
			Return m_strTableLangaugeName
		End Get
		Set(ByVal value As String)
			m_strTableLangaugeName = value
		End Set
	End Property

	Public Overridable ReadOnly Property ShowColumnsHeader() As Boolean
		Get
			Return _ShowColumnsHeader
		End Get
	End Property

	Public Overridable ReadOnly Property TableTotalRows() As Integer
		Get
			Return m_intTableTotalRows
		End Get
	End Property

	Public Overridable ReadOnly Property TableTotalColumns() As Integer
		Get
			Return m_intTableTotalColumns
		End Get
	End Property

	Public Overridable ReadOnly Property ColumnsToDisplay As Integer
		Get
			Return m_intNumberOFColumnsToDisplay
		End Get
	End Property

	Public ReadOnly Property DateFormat As String
		Get
			Return date_format
		End Get
	End Property

	Public Property RefreshFlag As Boolean
		Get
			Return refresh_flag
		End Get
		Set(ByVal value As Boolean)
			refresh_flag = value
		End Set
	End Property

	Public Property LangCollection() As LanguageCollection
		Get
			Return Language
		End Get
		Set(ByVal strLang As LanguageCollection)
			Language = strLang
		End Set
	End Property

	Public Overridable ReadOnly Property InnerDataGridDisplay As datagridDisplay
		Get
			Return Nothing
		End Get
	End Property

	Public Overridable ReadOnly Property InnerDataGridTable As datagridTable
		Get
			Return Nothing
		End Get
	End Property

	Public Property EnableDisableGraph() As Boolean
		Get
			Return m_boolUseGraph
		End Get
		Set(ByVal Value As Boolean)
			m_boolUseGraph = Value
		End Set
	End Property

	Public Property ChartObj As Chart
		Get
			Return m_objChart
		End Get
		Set(value As Chart)
			m_objChart = value
		End Set
	End Property

	Public Property GrowthDay As Short
		Get
			Return m_intGrowthDay
		End Get
		Set(ByVal value As Short)
			m_intGrowthDay = value
		End Set
	End Property

	Public Property IsBigEndian As Boolean
		Get
			Return _IsBigEndian
		End Get
		Set(ByVal value As Boolean)
			_IsBigEndian = value
		End Set
	End Property

	Public Property ControllerID As Integer
		Get
			Return m_intControllerID
		End Get
		Set(ByVal value As Integer)
			m_intControllerID = value
		End Set
	End Property

	''' <summary>
	''' Write-only; DoRefresh raises PauseRefreshing through this manager, so it must be set before
	''' a refresh runs.
	''' </summary>
	Public WriteOnly Property EventManager As clsEventsManager
		Set(ByVal value As clsEventsManager)
			_EventManager = value
		End Set
	End Property

	Public ReadOnly Property EnableSendTo As Boolean
		Get
			Return enable_send_to
		End Get
	End Property

	Public ReadOnly Property SelectLastRow As Boolean
		Get
			Return select_last_row
		End Get
	End Property

	Public Overridable Property ScaleMode() As ScaleMode
		Get
			Return m_enumScaleMode
		End Get
		Set(ByVal value As ScaleMode)
			m_enumScaleMode = value
		End Set
	End Property

	Public Property TableHistorySignature As UInt32
		Get
			Return m_intTableHistorySignature
		End Get
		Set(value As UInt32)
			m_intTableHistorySignature = value
		End Set
	End Property

#End Region

#End Region ' Variables

	Public Property FuncCreateReferenceToTableObject As Func(Of String, cTable)
		Get
			Return m_objFuncCreateReferenceToTableObject
		End Get
		Set(value As Func(Of String, cTable))
			m_objFuncCreateReferenceToTableObject = value
		End Set
	End Property

	''' <summary>
	''' Builds a child table by class name through FuncCreateReferenceToTableObject, so both that
	''' delegate and GetTableSizeAndVersion must be assigned and m_objTableInitSet must be a
	''' TablesPreferencesInitiator. Any exception is logged, and whatever objTable holds at that
	''' point is returned, possibly Nothing.
	''' </summary>
	Protected Function CreateObjectReference(ByVal TableClassName As String,
		Optional AddAsRelaytedTable As Boolean = False, Optional OverrideTableCmdAndVersion As Boolean = True) As cTable

		Dim objTable As cTable = Nothing
		Dim shtCurrentTableVersion As Short
		Dim intCurrentTableSize As Integer

		Try
			objTable = m_objFuncCreateReferenceToTableObject(TableClassName)
			' The delegate fills the current version and size for the new table's command through
			' its by-reference arguments.
			m_objFuncGetTableSizeAndVersion(objTable.TableCmd, shtCurrentTableVersion, intCurrentTableSize)
			' The version is written into the shared preferences object so the child's
			' InitializeTable picks it up when its preference values are copied.
			DirectCast(m_objTableInitSet, TablesPreferencesInitiator).Table_Version = shtCurrentTableVersion

			' InitializeTable may already set TableSize from the command XML; the next step
			' replaces that value with the size reported by the delegate.
			objTable.InitializeTable(m_objTableInitSet)

			If OverrideTableCmdAndVersion Then
				objTable.TableSize = intCurrentTableSize
			End If

			' The child is appended to this table's related list, so later ReadRelatedTables calls
			' read it and the next InitializeTable call counts its size.
			If AddAsRelaytedTable Then
				If _RelatedObjects Is Nothing Then
					_RelatedObjects = New List(Of Object)
				End If
				_RelatedObjects.Add(objTable)
			End If
		Catch ex As Exception
			WriteErrorToFile("cTable", "CreateObjectReference", m_intControllerID, 0, TableClassName & ":" & ex.ToString)
		End Try

		Return objTable
	End Function

	''' <summary>
	''' Reads Alarm_Info and then five Short alarm slots from conv_buf, passing the same
	''' by-reference index to each ElementConverter call. Only positive slots are kept, so slots 3,
	''' 0, 7, -1, 0 leave Alarm holding 3 and 7.
	''' </summary>
	Protected Sub GetAlarmsPart(ByRef index As Integer, ByRef NetAlarm As cNetAlarm)
		Dim i As Integer
		Dim val As Short

		ElementConverter(conv_buf, NetAlarm.Alarm_Info, DataDirection.FromBufferToTable, index, IsBigEndian)

		Utilities.WriteLoggerFile("", "", m_intControllerID, 0, "Alarm Info:" & NetAlarm.Alarm_Info)
		' The list is cleared first so alarms from an earlier read are not carried over.
		NetAlarm.Alarm.Clear()

		For i = 0 To 4
			ElementConverter(conv_buf, val, DataDirection.FromBufferToTable, index, IsBigEndian)

			If val > 0 Then
				NetAlarm.Alarm.Add(val)
				Utilities.WriteLoggerFile("cTable", "GetAlarmsPart", m_intControllerID, 0,
				"Alarm Received: " & NetAlarm.AlarmString(NetAlarm.Alarm.Count) & "  Alarm count: " & NetAlarm.Alarm.Count)
			End If

		Next i
	End Sub

	''' <summary>
	''' The order matters: preferences are applied first because they can set properties such as
	''' TableCmd that GetCommandData then uses to find the command in the XML. When RelatedObjects
	''' is Nothing or empty, the existing related list is kept and the byte total holds only this
	''' table's size.
	''' </summary>
	Public Overridable Sub InitializeTable(ByVal TablePreferncesSet As Object,
		Optional ByVal RelatedObjects As List(Of Object) = Nothing)

		Dim iLoopRelatedTables As Integer

		m_objTableInitSet = TablePreferncesSet

		' A vent panel table gets a fresh VentPanelProperties on each initialization.
		If m_boolShowVentPanel Then
			DisposeObject(m_structVentPanelProperties)
			m_structVentPanelProperties = New VentPanelProperties()
		End If

		If TablePreferncesSet IsNot Nothing Then
			SetPreferencesValues(TablePreferncesSet)
		End If

		GetCommandData()

		m_intTotalBytesForTable = m_intTotalTableDataSize
		'---  Add related tables number of bytes to total variable.

		If RelatedObjects Is Nothing Then
			Return
		ElseIf RelatedObjects.Count = 0 Then
			Return
		End If

		DisposeObject(_RelatedObjects)

		' Copies the caller's list so later additions or removals on either list do not affect the
		' other.
		_RelatedObjects = New List(Of Object)(RelatedObjects)

		If _RelatedObjects.Count > 0 Then

			' Elements are late-bound Objects, so each must expose TableSize; for example, an own
			' size of 120 with related sizes 40 and 16 gives a total of 176.
			For iLoopRelatedTables = 0 To _RelatedObjects.Count - 1
				m_intTotalBytesForTable += _RelatedObjects(iLoopRelatedTables).TableSize
			Next
		End If
	End Sub

	''' <summary>
	''' A member matches a property when the names are equal ignoring case, or when the property is
	''' named GET_ plus the member name. Only properties with a setter are assigned, and a failed
	''' read or set is logged and the scan continues.
	''' </summary>
	Protected Overridable Sub SetPreferencesValues(ByVal TablePreferncesSet As Object)
		'---  This function will set property value for each property with the same name that exists
		'---  in the table preferences object (i.e _TablePreferences.TableCaption will set TablesPreference.TbpaleCaption variable).
		Dim ObjInstance As MemberInfo
		Dim PropertyValue As Object

		'---  Table Preferences - Properties
		For Each ObjInstance In TablePreferncesSet.GetType().GetMembers()

			Dim objFieldInfoObject As Object = TablePreferncesSet.GetType().GetFields()
			Dim objPropertyInfoObject As Object = Me.GetType().GetProperties()

			For Each MyMem As PropertyInfo In Me.GetType().GetProperties()

				Dim objMethodInfo As MethodInfo = MyMem.GetSetMethod()

				If MyMem.Name.ToUpper = ObjInstance.Name.ToUpper OrElse
					MyMem.Name.ToUpper = "GET_" & ObjInstance.Name.ToUpper Then

					Try
						' Properties are read through PropertyInfo; any other matching member is
						' cast to FieldInfo, and a member that is neither throws and is caught
						' below.
						If ObjInstance.GetType().Name = "RuntimePropertyInfo" Then

							PropertyValue = DirectCast(ObjInstance, PropertyInfo).GetValue(TablePreferncesSet,
								BindingFlags.GetProperty, Nothing, Nothing, Nothing)
						Else
							PropertyValue = DirectCast(ObjInstance, FieldInfo).GetValue(TablePreferncesSet)
						End If

						If PropertyValue IsNot Nothing Then
							Dim NullValues As Integer = 0

							' When every element of an array value is Nothing, including an empty
							' array where the count 0 equals the length 0, the value is not
							' applied and the search over this table's properties for that member
							' stops.
							If PropertyValue.GetType().IsArray Then
								For i As Integer = 0 To (PropertyValue.length - 1)
									If PropertyValue(i) Is Nothing Then
										'---  "<SET>property = Nothing"
										NullValues += 1
									End If
								Next
								If NullValues = PropertyValue.length Then Exit For
							End If

							'---  if method is valid setting property
							If objMethodInfo IsNot Nothing Then objMethodInfo.Invoke(Me, {PropertyValue})

						End If

					Catch ex As Exception
						WriteErrorToFile("CTable", "SetPreferencesValues", 0, 1, "While try to invoke " & MyMem.Name & " the follow error occurred: " & vbNewLine & ex.ToString())
					End Try

				End If
			Next
		Next

	End Sub

	''' <summary>
	''' Returns without changes when no preferences or command set are present. Otherwise it looks
	''' for the element named Command_ plus the command ID (command 12 finds Command_12) and takes
	''' Size and Version from the first match; errors are logged.
	''' </summary>
	Private Sub GetCommandData()


		If m_objTableInitSet Is Nothing OrElse m_objTableInitSet.m_objControllerCommandsSet Is Nothing Then Return

		'---  get command data layout (size and version)
		Dim selected_command As IEnumerable(Of XElement)

		Try
			selected_command =
				From el In DirectCast(m_objTableInitSet, TablesPreferencesInitiator).m_objControllerCommandsSet.Elements()
				Where el.Name = "Command_" & m_intTableCommandID
				Select el

			If selected_command.Count() > 0 Then
				' Tables that read their size from the controller keep their current size, and
				' only the version comes from the XML.
				If Not m_boolReadTableSizeFromController Then
					m_intTotalTableDataSize = selected_command(0).<Size>.Value
				End If

				'---  get command version and set it
				m_enumTableVersion = CType(selected_command(0).<Version>.Value, TableVersion)
			End If
		Catch ex As Exception
			WriteErrorToFile("Utilities", "GetCommandData", 0, 0, ex.ToString)
		End Try

		DisposeObject(selected_command)

	End Sub

	''' <summary>
	''' Uses the table's stored row and column counts, so SetRowsAndColsNum or its equivalent must
	''' have set them to match dg_table.
	''' </summary>
	Public Sub UpdateHelpArray(ByVal dg_table As datagridTable)
		Dim i, j As Integer

		'---  create new array for readable data
		ReDim help_array(0 To m_intTableTotalRows - 1, 0 To m_intTableTotalColumns - 1)

		For i = 0 To m_intTableTotalRows - 1
			For j = 0 To m_intTableTotalColumns - 1
				help_array(i, j) = dg_table.Item(i, j)
			Next
		Next
	End Sub

	Public Sub UpdateHelpArray(ByVal table As DataTable)
		Dim i, j As Integer

		'---  create new array for readable data
		ReDim help_array(0 To table.Rows.Count - 1, 0 To table.Columns.Count - 1)

		For i = 0 To table.Rows.Count - 1

			For j = 0 To table.Columns.Count - 1
				help_array(i, j) = table.Rows(i).Item(j)
			Next
		Next
	End Sub

	''' <summary>
	''' DataGridView.Item takes the column first and then the row, so the indexes are swapped
	''' relative to help_array.
	''' </summary>
	Public Sub UpdateHelpArray(ByVal dgv As DataGridView)
		Dim i, j As Integer

		'---  create new array for readable data
		ReDim help_array(0 To dgv.RowCount - 1, 0 To dgv.ColumnCount - 1)

		For i = 0 To dgv.RowCount - 1
			For j = 0 To dgv.ColumnCount - 1
				help_array(i, j) = dgv.Item(j, i).Value
			Next
		Next
	End Sub

	''' <summary>
	''' Uses the stored row and column counts as they stand, so they must already hold the table's
	''' dimensions.
	''' </summary>
	Public Overridable Sub AddRowsAndColumnsToDatatable(ByRef dg_table As datagridTable)
		dg_table.AddColumns(m_intTableTotalColumns)
		dg_table.AddRows(m_intTableTotalRows)
	End Sub

	''' <summary>
	''' Runs only when m_boolRefreshTable is set. It reads the main buffer and the related tables,
	''' then moves the buffer into the structure and then into the grid. That order matters because
	''' each step uses the result of the one before. _EventManager must be assigned before this
	''' runs. The grid's table is bound, so it is filled on UiThread's thread when one is given.
	''' </summary>
	Public Overridable Sub DoRefresh(ByRef dg_table As datagridTable, Optional ByVal UiThread As System.ComponentModel.ISynchronizeInvoke = Nothing)

		If Not m_boolRefreshTable Then
			Return
		End If

		'---  read data from controller and put all fields in dg_table value
		ReadData(m_intControllerID, 0)
		' Its Boolean result is not checked here, so the copy and display below run even when a
		' related table fails to read.
		ReadRelatedTables()
		CopyData(DataDirection.FromBufferToTable)
		' A VB lambda cannot use a ByRef parameter, so the grid is copied into a local that the
		' lambda captures.
		Dim table As datagridTable = dg_table
		Dim show As Action = Sub()
								 ConvertDataFromStructureToDataTable(table)

								 If m_objChart IsNot Nothing Then
									 If m_objChart.RealTimeData Then
										 RefreshChart(table)
									 End If
								 End If
							 End Sub
		OnUiThread(UiThread, show)

		' Raised after the display work has finished, because Invoke waits for the UI thread to
		' run it.
		_EventManager.Raise_Event(clsEventsManager.Events.PauseRefreshing, Nothing)

	End Sub

	''' <summary>
	''' Runs work on UiThread's thread when one is given and the caller is on another; else here.
	''' </summary>
	Protected Shared Sub OnUiThread(ByVal UiThread As System.ComponentModel.ISynchronizeInvoke, ByVal work As Action)
		' ISynchronizeInvoke.Invoke is synchronous, so the caller resumes only after work has run
		' on the UI thread.
		If UiThread IsNot Nothing AndAlso UiThread.InvokeRequired Then UiThread.Invoke(work, Nothing) Else work()
	End Sub

	Protected Overridable Sub RefreshChart(ByVal dg_table As datagridTable)

	End Sub

	Protected Overridable Sub SetVentPanelProperties()

	End Sub

	Public Overridable Sub Set_LablesAndPanels(ByRef AdditionalControls() As Object)

	End Sub

	Public Overridable Function DisplayDataGrid(ByRef dg_display As datagridDisplay, ByVal dg_table As datagridTable) As Boolean
		Return True
	End Function

	''' <summary>
	''' Rejects a cell that is DBNull, empty, fails CheckMinus or is not numeric, and restores it
	''' from help_array. For example, "12a" fails IsNumeric, so the cell gets back its snapshot
	''' value and the call returns False. Or evaluates both checks.
	''' </summary>
	Public Function GeneralValidationOK(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable) As Boolean
		Dim aux_y As Object

		Try
			aux_y = dg_table.Item(row_num, col_num)

			If IsDBNull(dg_table.Item(row_num, col_num)) Then
				Throw New Exception
			ElseIf dg_table.Item(row_num, col_num).ToString = "" Then
				Throw New Exception
			ElseIf Not CheckMinus(aux_y) Or Not IsNumeric(aux_y) Then
				Throw New Exception
			End If

			Return True
		Catch ex As Exception
			dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
			Return False
		End Try
	End Function

	Public Overridable Function LoadSettingValueValidation() As Boolean
		Return True
	End Function

	Public Overridable Sub SetDateFormat()
		' Language must be a MyCol instance, otherwise the cast throws. The result is a composite
		' format string for String.Format.
		If DirectCast(Language, MyCol).CurrentSelectedLanguage = Lang.Hebrew Then
			date_format = "{0:yyyy-M-dd}"
		Else
			date_format = "{0:dd-MMM-yyyy}"
		End If
	End Sub

	''' <summary>
	''' Stores conv_buf as hex in the data tag keyed by the table's command ID.
	''' </summary>
	Public Sub UpdateXmlSettingsFile(ByVal file_path As String)
		'---  this function will save all information settings of this table
		'---  in xml file tag.
		Dim hex_string As String

		hex_string = BytesToHex(conv_buf)
		WriteValueToDataTag(m_intTableCommandID, hex_string, file_path)
	End Sub

	''' <summary>
	''' Also writes the table's localized name, version and size; returns the write result, or False
	''' after logging an exception.
	''' </summary>
	Public Function UpdateXmlSettingsFile(ByVal file_path As String, ByVal controller_info As Object) As Boolean
		'---  this function will save all information settings of this table
		'---  in xml file tag.
		Dim hex_string As String

		Try
			hex_string = BytesToHex(conv_buf)
			UpdateXmlSettingsFile = WriteValueToDataTag(Language.Item(TableName).ToString, m_intTableCommandID, m_enumTableVersion, m_intTotalTableDataSize, hex_string, file_path, controller_info)
		Catch ex As Exception
			WriteErrorToFile("cTable", "UpdateXmlSettingsFile", controller_info.ControllerID, TableCmd, ex.ToString)
			Return False
		End Try
	End Function

	Public Function ConvertTableBufferToHexString() As String
		Dim sHextData As String

		Try
			sHextData = BytesToHex(conv_buf)
			ConvertTableBufferToHexString = sHextData
		Catch ex As Exception
			WriteErrorToFile("cTable", "GetTableBufferAsHexString", 0, TableCmd, ex.ToString)
			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Replaces conv_buf with the bytes decoded from the command's tag, so a structure built from
	''' the old buffer is unchanged until CopyData runs again.
	''' </summary>
	Public Sub LoadTableFromXml(ByVal file_path As String)
		Dim hex_string As String

		hex_string = ReadDataTagValue(m_intTableCommandID, file_path)
		conv_buf = HexToBytes(hex_string)
	End Sub

	Public Sub ConvertSettingHexStringToByteBuffer(ByVal str_hex As String)
		conv_buf = HexToBytes(str_hex)
	End Sub

	''' <summary>
	''' Holds _SyncLockObj while reading each related table and copying its buffer into its
	''' structure. Status becomes ReadingRelatedTables at the first failed read, and later tables
	''' are skipped; when every read succeeds, and also when the list is empty, it becomes
	''' TableAndRelatedTablesReadedSucceed.
	''' </summary>
	Public Overridable Sub ReadRelatedTables(ByRef Status As Object)
		Dim iLoopRelatedTables As Integer

		SyncLock _SyncLockObj
			Dim fReadStatus As Boolean = True

			If fReadStatus Then
				For iLoopRelatedTables = 0 To _RelatedObjects.Count - 1

					'---  ReadData Also Copy New Data From Table Too, So No EXeed
					'---  To Create Return Parmater - Need To Exceed The ReadData In The Table Aswell As In the
					'---  Controller Class (has used) while it is Not using table yet.
					fReadStatus = CType(_RelatedObjects(iLoopRelatedTables), cTable).ReadData(m_intControllerID, 0)

					If fReadStatus Then
						CType(_RelatedObjects(iLoopRelatedTables), cTable).CopyData(DataDirection.FromBufferToTable)
					Else
						Status = ReadWriteTablesStates.ReadingRelatedTables
						Exit For
					End If
				Next
			End If

			If fReadStatus Then
				Status = ReadWriteTablesStates.TableAndRelatedTablesReadedSucceed
			End If

		End SyncLock

	End Sub

	''' <summary>
	''' Asks the controller for Table's size with the shared cCommandSize and writes the answer into
	''' Table.TableSize. A failed read or a reported size of 0 is logged and returns False, and
	''' Table.TableSize then keeps its old value.
	''' </summary>
	Protected Overridable Function GetCommandSize(ByRef Table As cTable) As Boolean
		Try
			If m_objGetSizeCommand Is Nothing Then
				m_objGetSizeCommand = New cCommandSize
				m_objGetSizeCommand.InitializeTable(m_objTableInitSet)
			End If

			' The same size command object is retargeted on every call, so its command and
			' controller are set each time.
			m_objGetSizeCommand.TableCmd = Table.TableCmd
			m_objGetSizeCommand.ControllerID = m_intControllerID

			If m_objGetSizeCommand.ReadData(m_intControllerID, 0) Then
				m_objGetSizeCommand.CopyData(DataDirection.FromBufferToTable)

				If m_objGetSizeCommand.RequestedTableSize = 0 Then
					Throw New Exception("Table size 0")
				End If

				Table.TableSize = m_objGetSizeCommand.RequestedTableSize

				Return True
			Else
				Throw New Exception("Read Command " & Table.TableCmd.ToString &
					" (Table: " & Table.TableCaption & ") Size Failed")
			End If
		Catch ex As Exception

			If m_objGetSizeCommand.RequestedTableSize = 0 Then
				WriteErrorToFile("cController", "GetCommandSize", m_intControllerID, m_objGetSizeCommand.TableCmd, "Table Size = 0")
			Else
				WriteErrorToFile("cController", "GetCommandSize", m_intControllerID, m_objGetSizeCommand.TableCmd, ex.ToString)
			End If

			Return False
		End Try

	End Function

	''' <summary>
	''' Holds a lock on Me for the whole pass. For each related table, its size is queried first
	''' when it reads that from the controller, so ReadData uses the new size; then the table is
	''' read and its buffer copied into its structure.
	''' </summary>
	Public Overridable Function ReadRelatedTables() As Boolean
		Dim iLoopRelatedTables As Integer
		SyncLock Me
			Dim fReadStatus As Boolean = True
			Dim iCurrentTableCommand As Integer = 0

			If fReadStatus Then

				For iLoopRelatedTables = 0 To _RelatedObjects.Count - 1

					Try
						iCurrentTableCommand = _RelatedObjects(iLoopRelatedTables).TableCmd
						If CType(_RelatedObjects(iLoopRelatedTables), cTable).ReadTableSizeFromController Then

							If Not GetCommandSize(CType(_RelatedObjects(iLoopRelatedTables), cTable)) Then
								Throw New Exception("Failed To Read Command Size.")
							End If

						End If

						fReadStatus = CType(_RelatedObjects(iLoopRelatedTables), cTable).ReadData(m_intControllerID, 0)
						'---  ReadData Also Copy New Data From Table Too, So No EXeed
						'---  To Create Return Parmater - Need To Exceed The ReadData In The Table Aswell As In the
						'---  Controller Class (has used) while it is Not using table yet.

						If fReadStatus Then
							CType(_RelatedObjects(iLoopRelatedTables), cTable).CopyData(DataDirection.FromBufferToTable)
						Else
							' The first failure returns False at once, and the tables after it are
							' not read in this pass.
							WriteErrorToFile("cTable", "ReadRelatedTables", m_intControllerID, iCurrentTableCommand,
								"Failed to read related table " & _RelatedObjects(iLoopRelatedTables).ToString() &
								"(#" & iLoopRelatedTables & " in the list)")

							Return False
						End If
					Catch ex As Exception
						WriteErrorToFile("cTable", "ReadRelatedTables", m_intControllerID, iCurrentTableCommand, ToString() & ":" & ex.ToString)
						Return False
					End Try
				Next

			End If

			' Also reached with an empty related list.
			Return True

		End SyncLock

	End Function


	''' <summary>
	''' Base version reports success without reading anything.
	''' </summary>
	Public Overridable Function ReadRelatedTables(ByVal SetStatusOnly As Boolean) As Boolean
		Return True
	End Function

	''' <summary>
	''' The UpdateVariables overloads do nothing here; each derived table overrides the one that
	''' fits its data.
	''' </summary>
	Public Overridable Sub UpdateVariables(ByRef temp_unit As TempUnits, ByRef weight_unit As WeightUnits,
		ByRef pressure_unit As PressureUnits, ByRef capacity_unit As CapcityUnits,
		ByRef length_unit As LengthUnits, ByRef speed_unit As SpeedUnits,
		ByRef growing_zones As Byte, ByRef weather_station_number As Byte,
		ByRef rain_unit As RainUnits)

	End Sub


	Public Overridable Sub UpdateVariables(ByRef temp_unit As TempUnits, ByRef weight_unit As WeightUnits,
		ByRef pressure_unit As PressureUnits, ByRef capacity_unit As CapcityUnits,
		ByRef length_unit As LengthUnits, ByRef speed_unit As SpeedUnits,
		ByRef growing_zones As Byte, ByRef weather_station_number As Byte,
		ByRef rain_unit As RainUnits, ByRef param1 As Object, ByRef param2 As Object, ByRef param3 As Object)

	End Sub

	Public Overridable Sub UpdateVariables(ByRef paramsList() As Object)

	End Sub

	Public Overridable Sub UpdateVariables(ByRef param As Byte)

	End Sub

	Public Overridable Sub UpdateVariables(ByRef param As Single)

	End Sub

	Public Overridable Sub UpdateVariables(ByRef param_array As Byte())

	End Sub

	Public Overridable Sub UpdateVariables(ByRef VariablesList As List(Of Object))

	End Sub

	Public Overridable Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
		Return False
	End Function

	Public Overridable Sub OpenHelpFile(ByVal file_path As String, ByVal ctrl As System.Windows.Forms.Control)

	End Sub

	Public Overridable Sub Remove_Handler()

	End Sub

	''' <summary>
	''' Matches on the runtime type's simple name and removes only the first match for each name
	''' given, so a name listed twice removes two instances.
	''' </summary>
	Protected Overridable Sub RemoveUnUsedRelatedTables(ParamArray objNamesToRemove() As String)

		For iLoopToRemoveRelatedObjs As Integer = 0 To objNamesToRemove.Length - 1

			For iLoopRelatedObjs As Integer = 0 To _RelatedObjects.Count - 1

				If _RelatedObjects(iLoopRelatedObjs).GetType.Name = objNamesToRemove(iLoopToRemoveRelatedObjs) Then
					_RelatedObjects(iLoopRelatedObjs) = Nothing
					_RelatedObjects.RemoveAt(iLoopRelatedObjs)
					' Needed because the loop bound was fixed before the loop started; after
					' RemoveAt, continuing would index past the end of the shorter list.
					Exit For
				End If
			Next
		Next
	End Sub

	Public Overridable Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))

	End Sub

	Public Overridable Sub UpdateRelayArray(ByRef RelaysLayout() As Object)

	End Sub

	''' <summary>
	''' 255 shows as "- - -"; any other value builds a language key, so 1 looks up "PP_Yes_No1".
	''' </summary>
	Public Function RainToView(ByVal RainData As Single) As String
		If RainData = 255 Then
			Return "- - -"
		Else
			Return Language("PP_Yes_No" & RainData)
		End If
	End Function

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)

		' Releases the related tables and the lock object only on the first explicit Dispose;
		' later calls do nothing.
		If Not Me.disposedValue Then

			If disposing Then
				DisposeObject(_RelatedObjects)
				DisposeObject(_SyncLockObj)
			End If

		End If
		Me.disposedValue = True
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose

		Dispose(True)
		GC.SuppressFinalize(Me)

	End Sub

End Class
