' Manages one settings table of global scale parameters (table command 132) in two layouts,
' version 5 and version 6, choosing between them with Table_Version in every public entry point.
' Values live in global_setting: CopyData moves them to and from conv_buf,
' ConvertDataFromStructureToDataTable and PrepareGridForDisplay fill the upper grid from them,
' ValueValidation checks each edit, and UpdateStruct writes the grid back. Version 6 adds a
' skip-a-day cycle row whose chosen cycle drives a lower "down grid" of one checkbox per cycle
' day. The checked days are kept as bitmasks in weight_Days and kept in step by ValidateDownGrid,
' CopyDataVer6 and UpdateDownGrid.
Imports ZalviNo
Imports DalnoMex
Imports SolnoLio

Public Class GlobalSetting
    Inherits cPlatinumTable
    ''' <summary>
    ''' The ordinal values matter: WEEK_CYCLE (0) and DAY_CYCLE (1) are used directly as indices
    ''' into weight_Days, so reordering the members would swap which mask is read and written.
    ''' NO_CYCLE (2) means no down grid is shown.
    ''' </summary>
    Private Enum Weight_Cycle
        WEEK_CYCLE
        DAY_CYCLE
        NO_CYCLE
    End Enum
#Region "Variables"

    ''' <summary>
    ''' Holds the table's current values; it is the shared state that the copy, display, validation
    ''' and save paths all read or write.
    ''' </summary>
    Dim global_setting As GlobalSetting_Struct
    ''' <summary>
    ''' Seven localized skip-a-day texts, where index i corresponds to a Weight_Cycle value of i;
    ''' UpdateDataGridVer6 fills them.
    ''' </summary>
    Private skip_option(6) As String
    ''' <summary>
    ''' List copy of skip_option, so that FindIndex can map a chosen text back to its Weight_Cycle
    ''' index.
    ''' </summary>
    Private skip_optionList As List(Of Object)
    ''' <summary>
    ''' Set by ValueValidationVer6 just before FindIndex, and read by the predicate
    ''' FindValueIndexInArray, which has no other way to receive it.
    ''' </summary>
    Private SearchedValue As Object
    ''' <summary>
    ''' Two day bitmasks: element 0 mirrors Weight_Week and element 1 mirrors Weight_Days. Bit n set
    ''' means cycle day n+1 is checked.
    ''' </summary>
    Dim weight_Days(1) As Byte
    ''' <summary>
    ''' Derived from Weight_Cycle (0 gives none, 6 gives week, anything else gives day) in
    ''' CopyDataVer6 and ValueValidationVer6.
    ''' </summary>
    Dim selected_weight_cycle As Weight_Cycle

    ''' <summary>
    ''' Property bag handed to the lower grid; this class fills it but does not create it.
    ''' </summary>
    Private m_objDownGridProperties As GridProperties = Nothing
    ''' <summary>
    ''' Localized weekday names loaded by InitializeTable and used as column headers when the week
    ''' cycle is active.
    ''' </summary>
    Private m_listStrDays As New List(Of String)
#End Region

    ''' <summary>
    ''' Sets the table's command ID, hides the upper grid header, enables sending, and starts with
    ''' an empty DataTable for the down grid.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 132
        Me._ShowColumnsHeader = False
        enable_send_to = True
        m_boolShowDownGrid = True
        m_objDtForDownGrid = New DataTable()
    End Sub
    ''' <summary>
    ''' Only refreshes the size, data and editability from m_objDtForDownGrid while a cycle is
    ''' active; with no cycle the properties are returned as they were last left.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties As GridProperties
        Get
            If Me.selected_weight_cycle <> GlobalSetting.Weight_Cycle.NO_CYCLE Then
                Me.m_objDownGridProperties.TotalColumns = Me.m_objDtForDownGrid.Columns.Count
                Me.m_objDownGridProperties.TotalRows = Me.m_objDtForDownGrid.Rows.Count
                Me.m_objDownGridProperties.Data = Me.m_objDtForDownGrid
                Me.m_objDownGridProperties.ShowColumnsHeaders = True
                Me.m_objDownGridProperties.IsReadOnly = False
            End If
            Return Me.m_objDownGridProperties
        End Get
    End Property
    ''' <summary>
    ''' The getter derives the mode from the struct's Sexed_Or_Mixed byte, while the setter only
    ''' stores into the base field m_enumScaleMode.
    ''' </summary>
    Public Overrides Property ScaleMode As ScaleMode
        Get
            Return CType(Me.global_setting.Sexed_Or_Mixed, ScaleMode)
        End Get
        Set(value As ScaleMode)
            m_enumScaleMode = value
        End Set
    End Property

    ''' <summary>
    ''' Hooks ValidateDownGrid to value changes in the down grid cells, with Save as the action and
    ''' PerformActionInUpperLevel off.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of DalnoMex.TableGridEventsHandlerDefinition))
        Dim objClientHandleDefinition As New DalnoMex.TableGridEventsHandlerDefinition()
        objClientHandleDefinition.GridEvent = DalnoMex.DataGridViewEvents.CellValueChanged
        objClientHandleDefinition.EventHandler = AddressOf ValidateDownGrid
        objClientHandleDefinition.PerformActionInUpperLevel = False
        objClientHandleDefinition.ActionToPerform = ActionToPerformInUpperLevel.Save
        TableGridEventListObject.Add(objClientHandleDefinition)
    End Sub

    ''' <summary>
    ''' Takes the edited DataTable from the grid, then recomputes the active cycle's mask by
    ''' subtracting the bit weight of every unchecked day column from the stored mask.
    ''' </summary>
    Private Sub ValidateDownGrid(ByVal DownGridData As GridProperties)
        Me.m_objDownGridProperties.EditedCellColumn = DownGridData.EditedCellColumn
        Me.m_objDownGridProperties.EditedCellRow = DownGridData.EditedCellRow
        If DownGridData.Data IsNot Nothing Then
            Me.m_objDtForDownGrid = DownGridData.Data
        End If
        ' Starts from the mask stored for the active cycle, so WEEK_CYCLE reads element 0 and
        ' DAY_CYCLE reads element 1.
        Dim weightdays As Short = Me.weight_Days(Me.selected_weight_cycle)
        ' Column 0 holds the row label, so the day columns run from 1 to Weight_Cycle+1, one
        ' column per cycle day.
        For index As Short = 1 To Me.global_setting.Weight_Cycle + 1
            ' The checkbox cell's value is "1"/"0" or, as Mono's grid commits a tick, "True"/"False".
            Dim value As Integer = CInt(CBool(Me.m_objDtForDownGrid.Rows(0).Item(index)))
            ' CInt(True) is -1 and Not -1 is 0, while Not 0 is -1, so this branch runs only for
            ' unchecked boxes. Example: stored mask 7, three columns, column 2 unchecked gives 7 -
            ' 2 = 5.
            If ((Not value) <> 0) Then
                weightdays -= CShort((2 ^ (index - 1)))
                ' Floors the result at zero so that the later store into a Byte cannot go
                ' negative.
                If weightdays < 0 Then
                    weightdays = 0
                End If
            End If
        Next
        Me.weight_Days(Me.selected_weight_cycle) = weightdays
    End Sub

    ''' <summary>
    ''' After the base initialization, loads the seven day names PP_Time_Date_Day0 to
    ''' PP_Time_Date_Day6 in order. A language lookup failure is logged to file rather than thrown.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Try
            ' Seven entries are needed because the week cycle shows seven columns, and they are
            ' indexed 0..6 by UpdateDownGrid.
            For iCount As Integer = 0 To 6
                Me.m_listStrDays.Add(CStr(Me.Language("PP_Time_Date_Day" & iCount)))
            Next
        Catch ex As Exception
            Utilities.WriteErrorToFile("GlobalSetting", "InitializeTable", 0, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Grid data-error handler that marks constraint violations on the row and cell and logs them.
    ''' </summary>
    Private Sub HandleGridError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs)
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        ' Cancel the error and display an error message.
        If TypeOf (e.Exception) Is ConstraintException Then
            ' Only constraint errors get visible error text and a log entry; other errors are
            ' silenced by the lines below.
            dgv.Rows(e.RowIndex).ErrorText = "an error"
            dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "an error"
            Utilities.WriteErrorToFile("Scale-GlobalSetting", "HandleGridError", m_intControllerID, TableCmd, "TypeOf (e.Exception) Is ConstraintException {A}", 0, True, "MainScreenGridError", False)
            e.ThrowException = False
        End If
        Dim str As String
        If (CObj(e.RowIndex) IsNot Nothing) Then
            str = e.RowIndex.ToString()
        End If
        Dim colint As String

        If (CObj(e.ColumnIndex) IsNot Nothing) Then
            colint = e.ColumnIndex.ToString()
        End If

        ' Every data error, of any type, is swallowed and the edit is cancelled, so the cell keeps
        ' its previous value.
        e.ThrowException = False
        e.Cancel = True
    End Sub

#Region "Copy Data"
    ''' <summary>
    ''' Dispatches on Table_Version; for any version other than 5 or 6 no fields are copied.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Me.Table_Version
            Case 5
                CopyDataVer5(data_direction)
            Case 6
                CopyDataVer6(data_direction)
        End Select

        ' Runs after the copy in either direction, so the base curve selector always mirrors the
        ' struct's Curve_select.
        Me.m_enumCurveSelector = Me.global_setting.Curve_select
    End Sub
    ''' <summary>
    ''' Copies five fields; the positional index passed to ElementConverter fixes each field's place
    ''' in conv_buf, so the order and numbers must match the controller layout.
    ''' </summary>
    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        Try
            Utilities.ElementConverter(conv_buf, global_setting.Sexed_Or_Mixed, data_direction, 1)
            Utilities.ElementConverter(conv_buf, global_setting.Tare_Sensitivity, data_direction, 2)
            Utilities.ElementConverter(conv_buf, global_setting.Weight_Sensitivity, data_direction, 3)
            Utilities.ElementConverter(conv_buf, global_setting.Uniformity, data_direction, 4)
            Utilities.ElementConverter(conv_buf, global_setting.Curve_select, data_direction, 5)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "GlobalSetting::CopyDataVer5")
        End Try
    End Sub
    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)
        Try
            ' Before converting in the WindowsToTable direction, the mask is rebuilt from the down
            ' grid so that checkbox edits reach the struct before ElementConverter moves it.
            If data_direction = DataDirection.WindowsToTable And Me.selected_weight_cycle <> GlobalSetting.Weight_Cycle.NO_CYCLE Then
                Dim checked_weight_days As Short = 0
                For i As Short = 1 To Me.global_setting.Weight_Cycle + 1
                    ' Row 0 holds 1 or 0 in each day column, as written by UpdateDownGrid.
                    Dim j As Integer = CInt(Me.m_objDtForDownGrid.Rows(0).Item(i))
                    If (j <> 0) Then
                        ' Example: Weight_Cycle 2 with values 1, 0, 1 gives 1 + 4 = 5.
                        checked_weight_days += CShort((2 ^ (i - 1)))
                        If checked_weight_days < 0 Then
                            checked_weight_days = 0
                        End If
                    End If
                Next
                ' A cycle of 6 is the week cycle, whose mask lives in Weight_Week; every other
                ' cycle stores its mask in Weight_Days.
                If Me.global_setting.Weight_Cycle = 6 Then
                    Me.global_setting.Weight_Week = checked_weight_days
                Else
                    Me.global_setting.Weight_Days = checked_weight_days
                End If
            End If
            Utilities.ElementConverter(conv_buf, global_setting.Sexed_Or_Mixed, data_direction, 1)
            Utilities.ElementConverter(conv_buf, global_setting.Tare_Sensitivity, data_direction, 2)
            Utilities.ElementConverter(conv_buf, global_setting.Weight_Sensitivity, data_direction, 3)
            Utilities.ElementConverter(conv_buf, global_setting.Uniformity, data_direction, 4)
            Utilities.ElementConverter(conv_buf, global_setting.Curve_select, data_direction, 5)
            ' Positions 6 to 8 exist only in the version 6 layout.
            Utilities.ElementConverter(conv_buf, global_setting.Weight_Cycle, data_direction, 6)
            Utilities.ElementConverter(conv_buf, global_setting.Weight_Days, data_direction, 7)
            Utilities.ElementConverter(conv_buf, global_setting.Weight_Week, data_direction, 8)
            ' Recomputes the cycle from the just-converted Weight_Cycle; a value of 0 also hides
            ' the down grid.
            Select Case global_setting.Weight_Cycle
                Case 0
                    Me.selected_weight_cycle = GlobalSetting.Weight_Cycle.NO_CYCLE
                    Me.m_boolShowDownGrid = False
                Case 6
                    Me.selected_weight_cycle = GlobalSetting.Weight_Cycle.WEEK_CYCLE
                Case Else
                    Me.selected_weight_cycle = GlobalSetting.Weight_Cycle.DAY_CYCLE
            End Select
            ' Mirrors the struct's masks into weight_Days so that UpdateDownGrid and
            ' ValidateDownGrid work from the same values.
            Me.weight_Days(0) = Me.global_setting.Weight_Week
            Me.weight_Days(1) = Me.global_setting.Weight_Days
        Catch ex As Exception
            MessageBox.Show(ex.Message, "GlobalSetting::CopyDataVer6")
        End Try
    End Sub
#End Region

#Region "Display Data"
    ''' <summary>
    ''' Because a Function without a Return yields its default value, versions other than 5 and 6
    ''' return False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Me.Table_Version
            Case 5
                Return Me.DisplayDataGridVer5(dg_display)
            Case 6
                Return Me.DisplayDataGridVer6(dg_display)
        End Select
    End Function

    ''' <summary>
    ''' Sets up the five-row version 5 grid: a read-only label column, combo cells in rows 0 and 4,
    ''' and integer formatting in rows 1 to 3.
    ''' </summary>
    Private Function DisplayDataGridVer5(ByRef dg_display As datagridDisplay) As Boolean
        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            ' UpdateStructVer5 reads rows 0 and 4 back from dg_display as bytes, so these combo
            ' rows carry the stored index.
            dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell()
            dg_display.CellPresentation(4, 1) = New DataGridViewComboBoxCell()
            dg_display.ComboCellList(0, 1) = CStr(Me.Language("PP_Sexed_Mixed0"))
            dg_display.ComboCellList(0, 1) = CStr(Me.Language("PP_Sexed_Mixed1"))
            dg_display.ComboCellList(4, 1) = CStr(Me.Language("PP_Curve_Selector0"))
            dg_display.ComboCellList(4, 1) = CStr(Me.Language("PP_Curve_Selector1"))
            dg_display.ComboCellList(4, 1) = CStr(Me.Language("PP_Curve_Selector2"))
            ' The format "{0:0}" shows rows 1 to 3 as whole numbers.
            dg_display.CellFormat(1, 1) = "{0:0}"
            dg_display.CellFormat(2, 1) = "{0:0}"
            dg_display.CellFormat(3, 1) = "{0:0}"
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "GlobalSetting::DisplayDataGrid")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same setup as version 5, plus a combo in row 5 for the skip-a-day options.
    ''' </summary>
    Private Function DisplayDataGridVer6(ByRef dg_display As datagridDisplay) As Boolean
        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell()
            dg_display.CellPresentation(4, 1) = New DataGridViewComboBoxCell()
            dg_display.CellPresentation(5, 1) = New DataGridViewComboBoxCell()
            dg_display.ComboCellList(0, 1) = CStr(Me.Language("PP_Sexed_Mixed0"))
            dg_display.ComboCellList(0, 1) = CStr(Me.Language("PP_Sexed_Mixed1"))
            dg_display.ComboCellList(4, 1) = CStr(Me.Language("PP_Curve_Selector0"))
            dg_display.ComboCellList(4, 1) = CStr(Me.Language("PP_Curve_Selector1"))
            dg_display.ComboCellList(4, 1) = CStr(Me.Language("PP_Curve_Selector2"))
            ' These texts are loaded by UpdateDataGridVer6; until it has run, the entries are
            ' Nothing.
            For i As Short = 0 To Me.skip_option.Length - 1
                dg_display.ComboCellList(5, 1) = CStr(Me.skip_option(i))
            Next
            dg_display.CellFormat(1, 1) = "{0:0}"
            dg_display.CellFormat(2, 1) = "{0:0}"
            dg_display.CellFormat(3, 1) = "{0:0}"
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "GlobalSetting::DisplayDataGrid")
            Return False
        End Try
    End Function

#End Region

#Region "Print Data"
    ''' <summary>
    ''' Older two-row down grid layout: a header row with day labels, then a checkbox row at row 1.
    ''' This row 1 layout is the one ValidateDownGridOld reads.
    ''' </summary>
    Private Sub UpdateDownGridOLD(Optional ByVal UpdateGrid As Boolean = True)
        Dim weight_names(6) As String
        Me.m_objDtForDownGrid.Clear()
        Me.m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)

        Dim checked_days As Byte = Me.weight_Days(selected_weight_cycle)
        ' The week cycle needs a seventh bit, so the array is grown to eight slots.
        If Me.global_setting.Weight_Cycle = 6 Then
            ReDim weight_names(7)
        End If

        ' Each entry becomes "1" or "0": masking isolates one bit, and dividing by that bit's
        ' weight gives 1 or 0.
        weight_names(0) = (checked_days And 1).ToString
        weight_names(1) = ((checked_days And 2) / 2).ToString
        weight_names(2) = ((checked_days And 4) / 4).ToString
        weight_names(3) = ((checked_days And 8) / 8).ToString
        weight_names(4) = ((checked_days And 16) / 16).ToString
        weight_names(5) = ((checked_days And 32) / 32).ToString
        If Me.global_setting.Weight_Cycle = 6 Then
            weight_names(6) = ((checked_days And 64) / 64).ToString
        End If

        For index As Short = 0 To weight_names.Length - 1
            Me.m_objDtForDownGrid.Columns.Add("")
        Next

        Dim dataRow As DataRow = Me.m_objDtForDownGrid.NewRow()
        dataRow.Item(0) = Me.Language("PP_Version6")
        SetDownGridCellsDefinition(Me.m_objDownGridProperties.GridCellsDefinition, 0, 0)

        Dim i As Short = 1
        Dim index2 As Short
        For index2 = 1 To CShort(Me.m_objDtForDownGrid.Columns.Count - 1)
            dataRow(index2) = index2
            If Me.selected_weight_cycle = GlobalSetting.Weight_Cycle.WEEK_CYCLE Then
                dataRow(index2) = Me.m_listStrDays(index2 - 1)
                SetDownGridCellsDefinition(Me.m_objDownGridProperties.GridCellsDefinition, 0, index2)
            End If
        Next index2
        Me.m_objDtForDownGrid.Rows.Add(dataRow)

        dataRow = Me.m_objDtForDownGrid.NewRow()
        dataRow.Item(0) = Me.Language("PP_Weight")
        SetDownGridCellsDefinition(Me.m_objDownGridProperties.GridCellsDefinition, 1, 0)

        i = 1
        For index2 = 1 To CShort(Me.m_objDtForDownGrid.Columns.Count - 1)
            If weight_names(index2 - 1) = "1" Then
                dataRow.Item(index2) = 1
            Else
                dataRow.Item(index2) = 0
            End If
            SetDownGridCellsDefinition(Me.m_objDownGridProperties.GridCellsDefinition, 1, index2, GridCellType.CheckBox, False)
        Next index2
        Me.m_objDtForDownGrid.Rows.Add(dataRow)

        Try
            Me.m_objDownGridProperties.Data = Me.m_objDtForDownGrid
            If UpdateGrid Then
                Me.m_objUpdateLowerGridMethod.Invoke(Me.m_objDownGridProperties)
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("Scale - GlobalSetting", "show_cycle_grid", CByte(m_intControllerID), "132", ex.ToString, 0, False)
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the down grid for the active cycle as a single checkbox row, or clears it when no
    ''' cycle is selected.
    ''' </summary>
    Private Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)
        If Me.selected_weight_cycle = GlobalSetting.Weight_Cycle.NO_CYCLE Then
            ' With no cycle, the data is cleared and the lower grid is updated whatever the
            ' UpdateGrid argument says.
            Me.m_objDownGridProperties.Data = Nothing
            Me.m_objUpdateLowerGridMethod.Invoke(Me.m_objDownGridProperties)
        Else
            Dim weight_names(6) As String
            Dim checked_days As Byte = Me.weight_Days(selected_weight_cycle)
            ' Reset drops columns as well as rows, so the column count can follow the new cycle
            ' length.
            Me.m_objDtForDownGrid.Reset()
            If Me.global_setting.Weight_Cycle = 6 Then
                ReDim weight_names(7)
            End If
            ' Example: mask 5 gives "1", "0", "1", "0", "0", "0".
            weight_names(0) = (checked_days And 1).ToString
            weight_names(1) = ((checked_days And 2) / 2).ToString
            weight_names(2) = ((checked_days And 4) / 4).ToString
            weight_names(3) = ((checked_days And 8) / 8).ToString
            weight_names(4) = ((checked_days And 16) / 16).ToString
            weight_names(5) = ((checked_days And 32) / 32).ToString
            If Me.global_setting.Weight_Cycle = 6 Then
                weight_names(6) = ((checked_days And 64) / 64).ToString
            End If
            Me.m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)
            Me.m_objDtForDownGrid.Columns.Add(Me.Language("PP_Day") & ":")
            ' Adds Weight_Cycle+1 day columns after the label column; week columns are headed with
            ' day names, other cycles with 1..n.
            For index As Short = 1 To Me.global_setting.Weight_Cycle + 1
                If Me.selected_weight_cycle = GlobalSetting.Weight_Cycle.WEEK_CYCLE Then
                    Me.m_objDtForDownGrid.Columns.Add(m_listStrDays(index - 1))
                Else
                    Me.m_objDtForDownGrid.Columns.Add(CStr(index))
                End If
            Next
            Dim dataRow As DataRow = Me.m_objDtForDownGrid.NewRow()
            dataRow.Item(0) = Me.Language("PP_Weight")
            SetDownGridCellsDefinition(Me.m_objDownGridProperties.GridCellsDefinition, 0, 0)
            ' Columns.Count-1 equals Weight_Cycle+1, so only weight_names 0..Weight_Cycle are
            ' read, which are all set above.
            For index As Short = 1 To CShort(Me.m_objDtForDownGrid.Columns.Count - 1)
                If weight_names(index - 1) = "1" Then
                    dataRow.Item(index) = 1
                Else
                    dataRow.Item(index) = 0
                End If
                ' Day cells are defined as editable checkboxes; the label cell at (0,0) keeps the
                ' default type.
                SetDownGridCellsDefinition(Me.m_objDownGridProperties.GridCellsDefinition, 0, index, GridCellType.CheckBox, False)
            Next
            Me.m_objDtForDownGrid.Rows.Add(dataRow)
            Me.m_objDtForDownGrid.TableName = CStr(Me.Language("DaysCycleHeader"))
            Try
                Me.m_objDownGridProperties.ShowColumnsHeaders = True
                Me.m_objDownGridProperties.Data = Me.m_objDtForDownGrid
                ' ConvertDataFromStructureToDataTable passes False to build the data without
                ' pushing it, while ValueValidationVer6 passes True.
                If UpdateGrid Then
                    Me.m_objUpdateLowerGridMethod.Invoke(Me.m_objDownGridProperties)
                End If
            Catch ex As Exception
                Utilities.WriteErrorToFile("System Parameters - Water And Feed", "UpdateDownGrid", m_intControllerID, 0, ex.ToString, 0, False)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Appends a definition for one down grid cell, recording its row, column and type.
    ''' </summary>
    Private Sub SetDownGridCellsDefinition(ByRef Cells As List(Of GridCellDefinition), ByVal CellRow As Integer, ByVal cellColumn As Integer, Optional ByVal CellType As GridCellType = DalnoMex.GridCellType.Default, Optional ByVal IsReadOnly As Boolean = True)
        Dim CellInfo As New GridCellDefinition()
        CellInfo.CellColumn = cellColumn
        CellInfo.CellRow = CellRow
        CellInfo.CellType = CellType
        Cells.Add(CellInfo)
    End Sub

    ''' <summary>
    ''' The grid is 5 rows by 2 columns; version 6 adds the skip-a-day row, making 6 rows.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 5
        m_intTableTotalColumns = 2
        Select Case Me.Table_Version
            Case 6
                Me.m_intTableTotalRows += 1
        End Select
    End Sub

    ''' <summary>
    ''' Fills the upper grid for the current version, then rebuilds the down grid without pushing
    ''' it.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Me.Table_Version
            Case 5
                Me.UpdateDataGridVer5(dg_table)
            Case 6
                Me.UpdateDataGridVer6(dg_table)
        End Select
        Me.UpdateDownGrid(False)
    End Sub
    ''' <summary>
    ''' Fills labels and values for rows 0 to 4, then snapshots the grid into help_array for
    ''' ValueValidation to restore from.
    ''' </summary>
    Private Sub UpdateDataGridVer5(ByRef dg_table As datagridTable)
        Try
            For Row_Index As Integer = 0 To m_intTableTotalRows - 1
                ' Trim is needed because Str puts a leading space before non-negative numbers; the
                ' keys used are PP_Scale_General0 to PP_Scale_General4.
                dg_table(Row_Index, 0) = Me.Language("PP_Scale_General" & Trim(Str(Row_Index)))
            Next
            ' Combo rows show the language text keyed by the stored index, for example
            ' PP_Sexed_Mixed1.
            dg_table(0, 1) = Me.Language("PP_Sexed_Mixed" & CStr(global_setting.Sexed_Or_Mixed))
            dg_table(1, 1) = global_setting.Tare_Sensitivity
            dg_table(2, 1) = global_setting.Weight_Sensitivity
            dg_table(3, 1) = global_setting.Uniformity
            dg_table(4, 1) = Me.Language("PP_Curve_Selector" & CStr(global_setting.Curve_select))
            MyBase.UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "GlobalSetting::UpdateDataGridVer5")
        End Try
    End Sub
    ''' <summary>
    ''' Loads the skip-a-day texts first, because both row 5 and DisplayDataGridVer6 depend on them.
    ''' </summary>
    Private Sub UpdateDataGridVer6(ByRef dg_table As datagridTable)
        Try
            Me.skip_option(0) = CStr(Me.Language("Skip_A_Day_Options_No"))
            Me.skip_option(1) = CStr(Me.Language("Skip_A_Day_Options_2_Day"))
            Me.skip_option(2) = CStr(Me.Language("Skip_A_Day_Options_3_Day"))
            Me.skip_option(3) = CStr(Me.Language("Skip_A_Day_Options_4_Day"))
            Me.skip_option(4) = CStr(Me.Language("Skip_A_Day_Options_5_Day"))
            Me.skip_option(5) = CStr(Me.Language("Skip_A_Day_Options_6_Day"))
            Me.skip_option(6) = CStr(Me.Language("Skip_A_Day_Options_Week"))
            Me.skip_optionList = New List(Of Object)(Me.skip_option)
            Dim Row_Index As Integer
            ' Labels every row except the last; the loop exits with Row_Index at 5, which becomes
            ' the skip-a-day row.
            While Row_Index <= m_intTableTotalRows - 2
                dg_table(Row_Index, 0) = Me.Language("PP_Scale_General" & Trim(Str(Row_Index)))
                Row_Index += 1
            End While
            dg_table(Row_Index, 0) = Me.Language("Skip_A_Day")
            dg_table(0, 1) = Me.Language("PP_Sexed_Mixed" & CStr(Me.global_setting.Sexed_Or_Mixed))
            dg_table(1, 1) = Me.global_setting.Tare_Sensitivity
            dg_table(2, 1) = Me.global_setting.Weight_Sensitivity
            dg_table(3, 1) = Me.global_setting.Uniformity
            dg_table(4, 1) = Me.Language("PP_Curve_Selector" & CStr(Me.global_setting.Curve_select))
            ' Weight_Cycle is used directly as an index into the seven texts, so it must be
            ' between 0 and 6.
            dg_table(5, 1) = Me.skip_option(Me.global_setting.Weight_Cycle)
            MyBase.UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "GlobalSetting::UpdateDataGridVer5")
        End Try
    End Sub
#End Region

#Region "Save Data"

    ''' <summary>
    ''' Dispatches on Table_Version; for other versions the struct is left unchanged.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Me.Table_Version
            Case 5
                Me.UpdateStructVer5(dg_table, dg_display)
            Case 6
                Me.UpdateStructVer6(dg_table, dg_display)
        End Select
    End Sub

    ''' <summary>
    ''' Combo rows are read from dg_display as byte indices, and numeric rows are read from
    ''' dg_table.
    ''' </summary>
    Private Sub UpdateStructVer5(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Try
            global_setting.Sexed_Or_Mixed = CByte(dg_display(0, 1))
            global_setting.Tare_Sensitivity = CByte(dg_table(1, 1))
            global_setting.Weight_Sensitivity = CByte(dg_table(2, 1))
            global_setting.Uniformity = CByte(dg_table(3, 1))
            global_setting.Curve_select = CByte(dg_display(4, 1))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "GlobalSetting::UpdateStructVer5")
        End Try
    End Sub
    ''' <summary>
    ''' As in version 5, plus the cycle index from row 5 and the two masks kept in weight_Days.
    ''' </summary>
    Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Try
            Me.global_setting.Sexed_Or_Mixed = CByte(dg_display(0, 1))
            Me.global_setting.Tare_Sensitivity = CByte(dg_table(1, 1))
            Me.global_setting.Weight_Sensitivity = CByte(dg_table(2, 1))
            Me.global_setting.Uniformity = CByte(dg_table(3, 1))
            Me.global_setting.Curve_select = CByte(dg_display(4, 1))
            ' The row 5 index becomes Weight_Cycle, matching the skip_option order.
            Me.global_setting.Weight_Cycle = CByte(dg_display(5, 1))
            global_setting.Weight_Days = Me.weight_Days(1)
            global_setting.Weight_Week = Me.weight_Days(0)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "GlobalSetting::UpdateStructVer5")
        End Try
    End Sub


    ''' <summary>
    ''' Dispatches a single-cell check on Table_Version.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Me.Table_Version
            Case 5
                Me.ValueValidationVer5(row_num, col_num, dg_table)
            Case 6
                Me.ValueValidationVer6(row_num, col_num, dg_table)
        End Select
    End Sub
    ''' <summary>
    ''' Rows 1 to 3 must be numeric and in range; otherwise the last accepted value is restored from
    ''' help_array.
    ''' </summary>
    Private Sub ValueValidationVer5(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim value As Object = dg_table(row_num, col_num)

        Try
            ' Rows 0 and 4 are combos and are not checked here.
            If row_num = 0 Or row_num = 4 Then Exit Sub

            ' An empty cell restores the previous value instead of reporting an error.
            If dg_table(row_num, col_num).ToString = "" Then
                dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
                Exit Sub
            End If

            If Utilities.CheckMinus(value) = False Or IsNumeric(value) = False Then
                dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
                Exit Sub
            End If
            ' Rows 1 and 2 allow 1 to 10, and row 3 allows 5 to 30.
            Select Case row_num
                Case 1, 2
                    min_value = 1
                    max_value = 10
                Case 3
                    min_value = 5
                    max_value = 30
            End Select
            ' Example: 12 entered in row 1 is outside 1..10, so a message is shown and the old
            ' value returns. An entry of 7 is accepted and stored in help_array as the new
            ' fallback.
            If Utilities.CheckMinMaxValue(value, min_value, max_value) Then
                dg_table(row_num, col_num) = value
                CType(help_array, Object(,))(row_num, col_num) = dg_table(row_num, col_num)
            Else
                Utilities.ShowMinMaxMsg(CStr(Me.Language("PP_Message5")), min_value, max_value)
                dg_table(row_num, col_num) = CType(help_array, Object(,))(row_num, col_num)
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "GlobalSetting::ValueValidationVer2")
        End Try
    End Sub
    ''' <summary>
    ''' Rows 0 to 4 follow the version 5 rules. Row 5 turns the chosen text into Weight_Cycle,
    ''' switches the cycle mode and redraws the down grid at once.
    ''' </summary>
    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If row_num < 5 And dg_table IsNot Nothing Then
            ValueValidationVer5(row_num, col_num, dg_table)
        Else
            Dim value As Object = dg_table(row_num, col_num)
            Me.SearchedValue = value
            ' FindIndex returns the position of the first text that the predicate matches against
            ' SearchedValue.
            value = Me.skip_optionList.FindIndex(New Predicate(Of Object)(AddressOf FindValueIndexInArray))
            Me.global_setting.Weight_Cycle = CByte(value)
            Me.m_boolShowDownGrid = True
            ' Index 6 selects the week cycle, indices 1 to 5 select day cycles, and 0 hides the
            ' down grid.
            If value > 0 Then
                Me.selected_weight_cycle = GlobalSetting.Weight_Cycle.DAY_CYCLE
                If value = 6 Then
                    Me.selected_weight_cycle = GlobalSetting.Weight_Cycle.WEEK_CYCLE
                End If
                Utilities.WriteLoggerFile("Scale - GlobalSetting", "ValueValidationVer6", CByte(m_intControllerID), "132", "CALL show cycle", 0, True)
            Else
                Me.selected_weight_cycle = GlobalSetting.Weight_Cycle.NO_CYCLE
                Me.m_boolShowDownGrid = False
            End If
            Me.UpdateDownGrid(True)
        End If
    End Sub
    ''' <summary>
    ''' Older counterpart of ValidateDownGrid for the two-row layout: it reads row 1 and subtracts
    ''' the weight of each checked column from the stored mask.
    ''' </summary>
    Private Sub ValidateDownGridOld()
        Dim weightdays As Short = Me.weight_Days(Me.selected_weight_cycle)
        For index As Short = 1 To Me.global_setting.Weight_Cycle + 1
            Dim value As Boolean = CBool(Me.m_objDtForDownGrid.Rows(1).Item(index))
            If value Then
                weightdays -= CShort((2 ^ (index - 1)))
                If weightdays < 0 Then
                    weightdays = 0
                End If
            End If
        Next
        Me.weight_Days(Me.selected_weight_cycle) = weightdays
    End Sub
    ''' <summary>
    ''' Predicate for FindIndex that compares strings ignoring case, and compares other values with
    ''' late-bound equality against SearchedValue.
    ''' </summary>
    Private Function FindValueIndexInArray(ByVal s As Object) As Boolean
        Dim str As String = s.GetType().Name
        If (str = "String") Then
            If s.ToLower = Me.SearchedValue.ToLower Then
                Return True
            End If
        Else
            If s = Me.SearchedValue Then
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region "Update variables"
    ''' <summary>
    ''' Passes the scale mode out through the ByRef byte parameter.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef param As Byte)
        param = CByte(Me.ScaleMode)
    End Sub
#End Region

End Class
