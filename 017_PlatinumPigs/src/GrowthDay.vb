' Edits and sends the controller's growth day together with two related tables, the flock number
' (FlockNum) and the new flock choice (NewFlock), which InitializeTable finds among the related
' objects. ConvertDataFromStructureToDataTable fills a three-row grid, ValueValidation checks an
' edited cell against help_array, and UpdateStruct writes the edits back, asking for confirmation
' when a new flock is chosen. TransmitData serializes both related tables and sends this table,
' then the flock number, then the new flock. UpdateVariables reports the day the controller is
' taken to be on, set either from received data or from the new flock choice.
Imports System.Drawing
Imports System.Windows.Forms
Imports Ralsator
Imports DalnoMex
Imports SolnoLio
Public Class GrowthDay
    Inherits cTable


    ''' <summary>
    ''' Assigned only in InitializeTable; it stays Nothing if no related object has the type name
    ''' FlockNum.
    ''' </summary>
    Private m_objFlockNum As FlockNum
    Private m_objNewFlock As NewFlock
    ''' <summary>
    ''' Set in UpdateStructVer1 only when the user confirms a new flock; cleared at the start of
    ''' every save that changed the grid.
    ''' </summary>
    Private m_boolNewFlock As Boolean = False
    ''' <summary>
    ''' True only when the user answered Yes to the second question after confirming a new flock; it
    ''' decides whether NewFlock gets the alarm history flag.
    ''' </summary>
    Private m_boolDeleteAlarmHistory As Boolean = False
    ''' <summary>
    ''' Flock number as it was when the grid was last filled, taken before any edit so
    ''' PrevFlockNumber still gives the old number after a new flock is saved.
    ''' </summary>
    Private m_intCurrentControllerFlockNumber As Integer
    ''' <summary>
    ''' Value handed out by UpdateVariables: the received day after a receive, the edited day after
    ''' a plain save, or 1, 0, -1 or -2 after a new flock save.
    ''' </summary>
    Private m_intControllerGrowthDay As Int16

    Sub New()
        MyBase.New()
        ' Command id 11 identifies this table to the base class; the grid has no column headers,
        ' since its labels come from the header column instead.
        m_intTableCommandID = 11
        _ShowColumnsHeader = False
    End Sub

    Public Property Day() As Int16
        Get
            Return m_intGrowthDay
        End Get
        Set(ByVal value As Int16)
            m_intGrowthDay = value
        End Set
    End Property

    Public Property IsNewFlock() As Boolean
        Get
            Return m_boolNewFlock
        End Get
        Set(ByVal value As Boolean)
            m_boolNewFlock = value
        End Set
    End Property

    Public ReadOnly Property PrevFlockNumber() As Integer
        Get
            PrevFlockNumber = m_intCurrentControllerFlockNumber
        End Get
    End Property

    Public ReadOnly Property NewFlock() As Boolean
        Get
            NewFlock = m_objNewFlock.NewFlock
        End Get
    End Property

#Region "Overrides"

    ''' <summary>
    ''' Matches related objects by runtime type name, so each is found whatever its position in the
    ''' list; if two share a type, the later one wins.
    ''' </summary>
    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i As Integer = 0 To (CType(_RelatedObjects, List(Of Object))).Count - 1
            Select Case CType(_RelatedObjects, List(Of Object))(i).[GetType]().Name
                Case "FlockNum"
                    m_objFlockNum = CType(_RelatedObjects, List(Of Object))(i)
                Case "NewFlock"
                    m_objNewFlock = CType(_RelatedObjects, List(Of Object))(i)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Only version 1 has a layout; for any other version nothing is copied in either direction.
    ''' </summary>
    Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub
    ''' <summary>
    ''' The growth day goes into element 1 of conv_buf. On receive, the value reported through
    ''' UpdateVariables is set to the day just converted.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Try
            If (conv_buf Is Nothing) Then
                ReDim conv_buf(2)
            End If
            Utilities.ElementConverter(conv_buf, m_intGrowthDay, data_direction, 1)
            ' On send the controller day is left alone, so a value set by a new flock save (such
            ' as -1) still reaches UpdateVariables.
            If data_direction <> DataDirection.SendDataFromPcToSPU3000 Then
                m_intControllerGrowthDay = m_intGrowthDay
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("GrowthDay & Flock", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try
    End Sub

    Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = TableVersion.VER1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            Return True
        End If
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.CellFormat(GrowthDayDgv.DayCol, GrowthDayDgv.ValueCol) = "{0:0}"
            dg_display.CellFormat(GrowthDayDgv.FlockCol, GrowthDayDgv.ValueCol) = "{0:0}"


            dg_display.CellPresentation(GrowthDayDgv.FlockNewCol, GrowthDayDgv.ValueCol) = New DataGridViewComboBoxCell

            ' The combo's entries depend on the NewFlock table's own version: two choices for
            ' version 1, five (PP_Flock_Combo0 to 4) otherwise. The chosen position is what
            ' UpdateStructVer1 stores in NewFlock.
            If m_objNewFlock.TableVersion = TableVersion.VER1 Then
                dg_display.ComboCellList(GrowthDayDgv.FlockNewCol, GrowthDayDgv.ValueCol) = Language.Item("PP_CONTROL_MODE14")
                dg_display.ComboCellList(GrowthDayDgv.FlockNewCol, GrowthDayDgv.ValueCol) = Language.Item("PP_CONTROL_MODE15")
            Else
                For i As Integer = 0 To 4
                    dg_display.ComboCellList(GrowthDayDgv.FlockNewCol, GrowthDayDgv.ValueCol) = Language.Item("PP_Flock_Combo" & i)
                Next
            End If
            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("GrowthDay & Flock", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString)
            Return False
        End Try
    End Function
    Overrides Sub SetRowsAndColsNum()
        If Table_Version = TableVersion.VER1 Then
            m_intTableTotalColumns = GrowthDayDgv.GridColumnCount
            m_intTableTotalRows = GrowthDayDgv.GridRowCount
        End If
    End Sub
    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = TableVersion.VER1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Try
            ' Captured before the grid is filled, so PrevFlockNumber reflects the number the user
            ' started from.
            m_intCurrentControllerFlockNumber = m_objFlockNum.FlockNumber
            For i As Integer = 1 To m_intTableTotalRows
                ' Str puts a leading space before positive numbers; Trim removes it, so row 0 gets
                ' the label PP_Day_Group1, row 1 PP_Day_Group2 and row 2 PP_Day_Group3.
                dg_table.AddData(Language.Item("PP_Day_Group" & Trim(Str(i))), i - 1, GrowthDayDgv.HeaderCol)
            Next
            dg_table.AddData(m_intGrowthDay, GrowthDayDgv.DayRow, GrowthDayDgv.ValueCol)
            dg_table.AddData(m_objFlockNum.FlockNumber, GrowthDayDgv.FlockRow, GrowthDayDgv.ValueCol)
            ' The new flock row always starts on choice 0, so it counts as changed only when the
            ' user picks another choice.
            If m_objNewFlock.TableVersion = TableVersion.VER1 Then
                dg_table.AddData(Language.Item("PP_CONTROL_MODE14"), GrowthDayDgv.FlockNewRow, GrowthDayDgv.ValueCol)
            Else
                dg_table.AddData(Language.Item("PP_Flock_Combo0"), GrowthDayDgv.FlockNewRow, GrowthDayDgv.ValueCol)
            End If
            ' Snapshots the grid into help_array; ValueValidation and a declined new flock restore
            ' cells from this copy.
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            Utilities.WriteErrorToFile("GrowthDay & Flock", "ConvertDataFromStructureToDataTable", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try
    End Sub

    Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = TableVersion.VER1 Then
            UpdateStructVer1(dg_table, dg_display, AbortTransmit)
        End If
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay, ByRef AbortTransmit As Boolean)
        Try
            ' Nothing changed: transmission is cancelled through AbortTransmit.
            If DidGridChanged(dg_table, dg_display) = False Then
                TurnGridCellsForeColorToBlack(dg_table, dg_display)
                AbortTransmit = True
                Exit Sub
            End If

            m_boolNewFlock = False
            m_boolDeleteAlarmHistory = False
            ' A new flock choice (combo position above 0) takes a different path from a plain edit
            ' of day and flock number.
            If dg_display(GrowthDayDgv.FlockNewCol, GrowthDayDgv.ValueCol) <> enumFlockNewCombo.NothingSelected Then
                Dim d As DialogResult
                d = MessageBox.Show(Language.Item("PP_History_Setup_Msg0") & vbCrLf & Language.Item("PP_History_Setup_Msg1"), My.Application.Info.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If d = DialogResult.Yes Then
                    m_boolNewFlock = True
                    d = MessageBox.Show(Language.Item("COMMON_Question8"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If d = DialogResult.Yes Then
                        m_boolDeleteAlarmHistory = True
                    End If
                Else
                    ' Declined: the grid goes back to the stored day, flock number and snapshot
                    ' combo choice, and the send is cancelled, so no field is changed.
                    dg_table(GrowthDayDgv.FlockNewCol, GrowthDayDgv.ValueCol) = help_array(GrowthDayDgv.FlockNewCol, GrowthDayDgv.ValueCol)
                    dg_table(GrowthDayDgv.DayCol, GrowthDayDgv.ValueCol) = m_intGrowthDay
                    dg_table(GrowthDayDgv.FlockCol, GrowthDayDgv.ValueCol) = m_objFlockNum.FlockNumber
                    TurnGridCellsForeColorToBlack(dg_table, dg_display)
                    AbortTransmit = True
                    Exit Sub
                End If
                m_objFlockNum.FlockNumber = dg_table(GrowthDayDgv.FlockCol, GrowthDayDgv.ValueCol)
                m_objNewFlock.NewFlock = dg_display(GrowthDayDgv.FlockNewCol, GrowthDayDgv.ValueCol)
                ' On the new flock path the edited day is discarded: the grid shows the stored day
                ' again and m_intGrowthDay is not updated; only the controller day below changes.
                dg_table(GrowthDayDgv.DayCol, GrowthDayDgv.ValueCol) = m_intGrowthDay
                ' Version 1 replaces the choice with 2; later versions keep it and set bit 128,
                ' e.g. choice 3 with history deletion gives 3 Or 128 = 131.
                If (m_boolDeleteAlarmHistory) Then
                    If m_objNewFlock.TableVersion = TableVersion.VER1 Then
                        m_objNewFlock.NewFlock = 2
                    Else
                        m_objNewFlock.NewFlock = m_objNewFlock.NewFlock Or 128
                    End If
                End If
                ' Maps the combo position to the starting day reported by UpdateVariables: 1 gives
                ' 1, 2 gives 0, 3 gives -1, 4 gives -2, and any other value gives 1.
                Select Case dg_display(GrowthDayDgv.FlockNewCol, GrowthDayDgv.ValueCol)
                    Case 1
                        m_intControllerGrowthDay = 1
                    Case 2
                        m_intControllerGrowthDay = 0
                    Case 3
                        m_intControllerGrowthDay = -1
                    Case 4
                        m_intControllerGrowthDay = -2
                    Case Else
                        m_intControllerGrowthDay = 1
                End Select
            Else
                ' Plain edit: day and flock number are taken from the grid and NewFlock is cleared
                ' to 0, so the controller is told no new flock starts.
                m_objFlockNum.FlockNumber = dg_table(GrowthDayDgv.FlockCol, GrowthDayDgv.ValueCol)
                m_intGrowthDay = dg_table(GrowthDayDgv.DayCol, GrowthDayDgv.ValueCol)
                m_intControllerGrowthDay = m_intGrowthDay
                m_objNewFlock.NewFlock = 0
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("GrowthDay & Flock", "UpdateStruct", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try
    End Sub

    Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = TableVersion.VER1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim minvalue As Object = 0
        Dim maxvalue As Object = 0
        Dim cellvalue As Object = dg_table(row_num, col_num)
        Try
            ' The new flock row is a combo with fixed choices and needs no check.
            If row_num = GrowthDayDgv.FlockNewRow Then
                Exit Sub
            End If
            ' An emptied cell, a value with a decimal point, or one failing CheckMinus or
            ' IsNumeric is reverted to its help_array value without a message, so only whole
            ' numbers get through.
            If dg_table(row_num, col_num).ToString = "" Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            If InStr(1, cellvalue, ".") Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            If Utilities.CheckMinus(cellvalue) = False Or IsNumeric(cellvalue) = False Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            Select Case row_num
                Case GrowthDayDgv.DayRow
                    ' Day accepts -2 to 999, so the lowest new flock starting day (-2) is also a
                    ' valid entry; e.g. 1000 shows the range message and reverts.
                    maxvalue = 999
                    minvalue = -2
                    ' On success help_array is updated too, so a later revert goes back to this
                    ' value and not to the one loaded from the controller.
                    If Utilities.CheckMinMaxValue(cellvalue, minvalue, maxvalue) = True Then
                        dg_table(row_num, col_num) = cellvalue
                        help_array(row_num, col_num) = cellvalue
                    Else
                        Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), minvalue, maxvalue)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Exit Sub
                    End If
                Case GrowthDayDgv.FlockRow
                    ' Flock number accepts 0 to 999999.
                    maxvalue = 999999
                    minvalue = 0
                    If Utilities.CheckMinMaxValue(cellvalue, minvalue, maxvalue) = True Then
                        help_array(row_num, col_num) = cellvalue
                    Else
                        Utilities.ShowMinMaxMsg(Language.Item("PB_Message5"), minvalue, maxvalue)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Exit Sub
                    End If
            End Select
        Catch ex As Exception
            Utilities.WriteErrorToFile("GrowthDay & Flock", "ValueValidation", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Both related tables serialize their values before anything is sent. The order is fixed:
    ''' growth day first, then flock number, then new flock. A failure throws, which skips the
    ''' remaining sends and returns False.
    ''' </summary>
    Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean
        Dim transmit_status As Boolean
        Try
            m_objNewFlock.CopyData(DataDirection.SendDataFromPcToSPU3000)
            m_objFlockNum.CopyData(DataDirection.SendDataFromPcToSPU3000)

            transmit_status = MyBase.TransmitData(Primery, offset)
            If transmit_status = False Then
                Throw New Exception("Transmitting growth day failed")
            End If
            ' At this point transmit_status is True, so the expression reduces to the flock number
            ' send's result.
            transmit_status = transmit_status And (transmit_status = m_objFlockNum.TransmitData(Primery, offset))
            If transmit_status = False Then
                Throw New Exception("Transmitting Flock Number failed")
            End If
            transmit_status = transmit_status And m_objNewFlock.TransmitData(Primery, offset)
            If transmit_status = False Then
                Throw New Exception("Transmitting New Flock failed")
            End If
            Return transmit_status
        Catch ex As Exception
            Utilities.WriteErrorToFile("GrowthDay & Flock", "TransmitData", m_intControllerID, m_intTableCommandID, ex.ToString)
            ' Reached only on failure, where transmit_status is still False, including when a
            ' CopyData call threw before any send.
            Return transmit_status
        End Try
    End Function

    Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        VariablesList.Add(m_intControllerGrowthDay)
    End Sub

#End Region

#Region "Privates"

    ''' <summary>
    ''' True if the day or flock number in the grid differs from the stored values, or if any new
    ''' flock choice above 0 is selected.
    ''' </summary>
    Private Function DidGridChanged(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay) As Boolean
        DidGridChanged = (m_intGrowthDay <> dg_table(GrowthDayDgv.DayCol, GrowthDayDgv.ValueCol)) Or _
                           (m_objFlockNum.FlockNumber <> dg_table(GrowthDayDgv.FlockCol, GrowthDayDgv.ValueCol)) Or _
                           (dg_display(GrowthDayDgv.FlockNewCol, GrowthDayDgv.ValueCol) > enumFlockNewCombo.NothingSelected)
    End Function

    ''' <summary>
    ''' Used on both paths that cancel a save, so the day, flock and new flock value cells are all
    ''' set back to black text.
    ''' </summary>
    Private Sub TurnGridCellsForeColorToBlack(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        dg_display.TheDataGrid.Rows.Item(GrowthDayDgv.DayRow).Cells(GrowthDayDgv.ValueCol).Style.ForeColor = Color.Black
        dg_display.TheDataGrid.Rows.Item(GrowthDayDgv.FlockRow).Cells(GrowthDayDgv.ValueCol).Style.ForeColor = Color.Black
        dg_display.TheDataGrid.Rows.Item(GrowthDayDgv.FlockNewRow).Cells(GrowthDayDgv.ValueCol).Style.ForeColor = Color.Black
    End Sub

#End Region

End Class
