' Lets the user edit and send a controller's growth day, flock number and new-flock start option,
' shown as a three-row, two-column grid. GrowthDay owns the grid and finds its FlockNum and
' NewFlock companions among the related objects given to InitializeTable. UpdateStruct turns grid
' edits into growth day, flock number and new-flock values, and can ask the user for confirmation.
' TransmitData then sends the growth day, flock number and new-flock tables in that order.
' WeekOfFlock separately holds a four-byte date record with day of week for its own command.
Imports DalnoMex
Imports SolnoLio
Public Class GrowthDay
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Found by InitializeTable; every grid and transmit method dereferences it, so the related
    ''' objects must include a FlockNum.
    ''' </summary>
    Private m_objFlockNum As FlockNum
    ''' <summary>
    ''' Found by InitializeTable like the flock number table; holds the new-flock code that
    ''' TransmitData sends last.
    ''' </summary>
    Private m_objNewFlock As NewFlock

    ''' <summary>
    ''' Reset at the start of every UpdateStruct that finds a change, and set only when the user
    ''' confirms starting a new flock.
    ''' </summary>
    Private m_boolNewFlock As Boolean = False
    ''' <summary>
    ''' When set, UpdateStruct adds bit 7 to the new-flock code.
    ''' </summary>
    Private m_boolDeleteAlarmHistory As Boolean = False

    ''' <summary>
    ''' Captured when the grid is filled, before UpdateStruct can overwrite the FlockNum value, so
    ''' PrevFlockNumber still reports the earlier flock.
    ''' </summary>
    Private m_intCurrentControllerFlockNumber As Integer

    ''' <summary>
    ''' Growth day reported through UpdateVariables. It follows m_intGrowthDay, except when a new
    ''' flock is started; then it comes from the combo choice.
    ''' </summary>
    Private m_intControllerGrowthDay As Int16

    Sub New()
        m_intTableCommandID = 11
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public Property Day As Int16
        Get
            Return m_intGrowthDay
        End Get
        Set(value As Int16)
            m_intGrowthDay = value
        End Set
    End Property

    Public Property IsNewFlock() As Boolean
        Get
            Return m_boolNewFlock
        End Get
        Set(value As Boolean)
            m_boolNewFlock = value
        End Set
    End Property

    Public ReadOnly Property PrevFlockNumber As Integer
        Get
            Return m_intCurrentControllerFlockNumber
        End Get
    End Property

    Public ReadOnly Property NewFlock As Boolean
        Get
            ' True whenever any bit is set, including when only the bit 7 alarm-history flag is
            ' set.
            Return m_objNewFlock.jg <> 0
        End Get
    End Property

    ''' <summary>
    ''' Matches related objects by exact runtime type name. A list with no FlockNum or NewFlock
    ''' leaves those fields Nothing, and later calls fail inside their own Try blocks.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For x As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(x).GetType().Name
                Case "FlockNum"
                    m_objFlockNum = _RelatedObjects(x)
                Case "NewFlock"
                    m_objNewFlock = _RelatedObjects(x)
            End Select
        Next
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Try
            If (conv_buf Is Nothing) Then
                ' Allocated only once, so later calls reuse the same buffer.
                ReDim conv_buf(2)
            End If

            Utilities.ElementConverterA(conv_buf, m_intGrowthDay, data_direction, 1)
            ' Data just read from the controller is also the day to report, so the two day fields
            ' are synchronized here.
            If data_direction = DataDirection.FromConvertBuffer_To_Struct Then
                m_intControllerGrowthDay = m_intGrowthDay
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("GrowthDay & Flock", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Column 0 holds row labels and column 1 holds values; row 2's value cell is a combo box
    ''' instead of a number.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.CellFormat(0, 1) = "{0:0}"
            dg_display.CellFormat(1, 1) = "{0:0}"

            dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
            ' Controllers with memory version 23 or higher get ten combo entries, keys
            ' PP_Flock_Combo0 to PP_Flock_Combo9; older ones get five, keys 0 to 4.
            If MemoryVersion >= 23 Then
                For cnt As Integer = 0 To 9
                    dg_display.ComboCellList(2, 1) = Language("PP_Flock_Combo" & cnt)
                Next
            Else
                For cnt As Integer = 0 To 4
                    dg_display.ComboCellList(2, 1) = Language("PP_Flock_Combo" & cnt)
                Next
            End If

            Return True
        Catch ex As Exception
            Utilities.WriteErrorToFile("GrowthDay & Flock", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString())
        End Try

        Return True   '' must return true for the bottin to be populated
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 3
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        UpdateDataGridVer(dg_table)
    End Sub

    Private Sub UpdateDataGridVer(ByRef dg_table As datagridTable)
        'updates the datagridTable with the data from structure 
        Try
            m_intCurrentControllerFlockNumber = m_objFlockNum.FlockNumber

            ' The two FI controller types label rows with "Group" language keys and all others
            ' with "Flock" keys. For example, cnt 2 builds key PP_Day_Flock2 for row 1; Trim
            ' removes the leading space that Str puts before positive numbers.
            If m_enumPlatinumType = ControllerType.FI_1107_2_2_1 Or _
                m_enumPlatinumType = ControllerType.FIF_1107 Then
                For cnt As Int16 = 1 To m_intTableTotalRows
                    dg_table.AddData(Language("PP_Day_Group" + Trim(Str(cnt))), cnt - 1, 0)
                Next
            Else
                For cnt As Int16 = 1 To m_intTableTotalRows
                    dg_table.AddData(Language("PP_Day_Flock" + Trim(Str(cnt))), cnt - 1, 0)
                Next
            End If

            dg_table.AddData(m_intGrowthDay, 0, 1)
            dg_table.AddData(m_objFlockNum.FlockNumber, 1, 1)
            ' The combo always starts on entry 0, so DidGridChanged sees a new-flock request only
            ' after the user picks another entry.
            dg_table.AddData(Language("PP_Flock_Combo0"), 2, 1)

            ' Called after all three value cells are filled.
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            Utilities.WriteErrorToFile("GrowthDay & Flock", "ConvertDataFromStructureToDataTable", m_intControllerID, m_intTableCommandID, ex.ToString())
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            ' With no edits, the cells are recolored and AbortTransmit tells the caller to send
            ' nothing.
            If DidGridChanged(dg_table, dg_display) = False Then
                TurnGridCellsForeColorToBlack(dg_table, dg_display)
                AbortTransmit = True
                Exit Sub
            End If

            m_boolNewFlock = False
            m_boolDeleteAlarmHistory = False

            ' A nonzero combo entry means a new-flock start. The first prompt confirms it, and the
            ' second asks whether to also delete alarm history.
            If dg_display(2, 1) <> 0 Then
                Dim ans As DialogResult = MessageBox.Show(Language("PP_History_Setup_Msg0") & vbNewLine & Language("PP_History_Setup_Msg1"), My.Application.Info.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If ans = Windows.Forms.DialogResult.Yes Then
                    m_boolNewFlock = True
                    If MessageBox.Show(Language("COMMON_Question8"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        m_boolDeleteAlarmHistory = True
                    End If
                Else
                    ' On refusal, all three value cells are restored to the stored values and
                    ' transmission is aborted.
                    dg_table(2, 1, -1) = help_array(2, 1)
                    dg_table(0, 1, -1) = m_intGrowthDay
                    dg_table(1, 1, -1) = m_objFlockNum.FlockNumber

                    TurnGridCellsForeColorToBlack(dg_table, dg_display)
                    AbortTransmit = True
                    Exit Sub
                End If

                m_objFlockNum.FlockNumber = dg_table(1, 1, -1)
                m_objNewFlock.jg = dg_display(2, 1)

                ' In a new-flock start the typed day is discarded, and the grid shows the stored
                ' day again; the day sent comes from the combo mapping below.
                dg_table(0, 1, -1) = m_intGrowthDay

                If m_boolDeleteAlarmHistory = True Then
                    ' Bit 7 is 128. For example, combo entry 2 with history deletion gives a code
                    ' of 2 Or 128 = 130.
                    m_objNewFlock.jg = m_objNewFlock.jg Or (1 << 7)
                End If

                ' Entries 1 to 4 map to days 1, 0, -1 and -2. Every other nonzero entry, such as 5
                ' to 9 on newer memory versions, falls back to day 1.
                Select Case dg_display(2, 1)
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
                ' The plain edit path takes the typed day and flock number and clears the
                ' new-flock code, so no new flock is signalled.
                m_objFlockNum.FlockNumber = dg_table(1, 1, -1)
                m_intGrowthDay = dg_table(0, 1, -1)
                m_intControllerGrowthDay = m_intGrowthDay
                m_objNewFlock.jg = 0
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("GrowthDay & Flock", "UpdateStruct", m_intControllerID, m_intTableCommandID, ex.ToString())
        End Try
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Int32, ByVal col_num As Int32, ByRef dg_table As datagridTable)
        Dim min_val = 0
        Dim max_val = 0
        Dim val = dg_table(row_num, col_num, -1)

        Try
            ' Row 2 is the combo, so typed validation does not apply to it.
            If row_num = 2 Then Exit Sub  '' the flock must be decided only by the combobox

            ' Each rejection path copies back help_array's value for the cell, which is the last
            ' accepted or displayed value.
            If dg_table(row_num, col_num, -1).ToString = "" Then
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If

            ''checking if the user insert any decimal point
            If InStr(1, val, ".") Then
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If
            If Utilities.CheckMinus(val) = False Or IsNumeric(val) = False Then
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If

            Select Case row_num
                Case 0  ''' @day
                    max_val = 999
                    ' Memory versions 1 to 21 accept days from -2; all other versions, including
                    ' 0, accept days from -7. The maximum is 999 in both cases.
                    Select Case MemoryVersion
                        Case 1 To 21
                            min_val = -2
                        Case Else
                            min_val = -7
                    End Select

                    If Utilities.CheckMinMaxValue(val, min_val, max_val) = True Then
                        dg_table(row_num, col_num, -1) = val
                        help_array(row_num, col_num) = val
                    Else
                        Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                        Exit Sub
                    End If
                Case 1 ''' @day_jg
                    max_val = 999999
                    min_val = 0
                    ' Unlike row 0, an accepted flock number is only recorded in help_array; the
                    ' typed cell value is left as entered.
                    If Utilities.CheckMinMaxValue(val, min_val, max_val) = True Then
                        help_array(row_num, col_num) = val
                    Else
                        Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                        Exit Sub
                    End If
            End Select
        Catch ex As Exception
            Utilities.WriteErrorToFile("GrowthDay & Flock", "ValueValidation", m_intControllerID, m_intTableCommandID, ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' The new-flock and flock number buffers are filled before anything is sent. After the growth
    ''' day table goes out through the base class, the flock number and then the new-flock code
    ''' follow.
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean
        Try
            m_objNewFlock.CopyData(DataDirection.FromStruct_To_ConvertBuffer)

            m_objFlockNum.CopyData(DataDirection.FromStruct_To_ConvertBuffer)

            Dim result = MyBase.TransmitData(Primery, offset)
            ' Each failure is raised as an exception so the catch logs which stage failed and
            ' returns False, and the later tables are not sent.
            If result = False Then
                Throw New Exception("Transmitting growth day failed")
            End If

            result = result And result = m_objFlockNum.TransmitData(Primery, offset)
            If result = False Then
                Throw New Exception("Transmitting Flock Number failed")
            End If

            result = result And m_objNewFlock.TransmitData(Primery, offset)
            If result = False Then
                Throw New Exception("Transmitting New Flock failed")
            End If

            Return result
        Catch ex As Exception
            Utilities.WriteErrorToFile("GrowthDay & Flock", "TransmitData", m_intControllerID, m_intTableCommandID, ex.ToString())
            Return False
        End Try
    End Function

    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        ' Supplies the controller-side growth day, which can be a new-flock value from -2 to 1
        ' rather than the displayed day.
        VariablesList.Add(m_intControllerGrowthDay)
    End Sub

    ''' <summary>
    ''' Reports a change when the day or flock number differs from the stored value, or when any
    ''' combo entry other than 0 is selected.
    ''' </summary>
    Private Function DidGridChanged(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay) As Boolean
        Return ((m_intGrowthDay <> dg_table(0, 1, -1)) Or _
                (m_objFlockNum.FlockNumber <> dg_table(1, 1, -1)) Or _
                (dg_display(2, 1) > 0))
    End Function

    ''' <summary>
    ''' Resets the value column of all three rows to black whenever an update is abandoned.
    ''' </summary>
    Private Sub TurnGridCellsForeColorToBlack(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        dg_display.TheDataGrid.Rows(0).Cells(1).Style.ForeColor = Color.Black
        dg_display.TheDataGrid.Rows(1).Cells(1).Style.ForeColor = Color.Black
        dg_display.TheDataGrid.Rows(2).Cells(1).Style.ForeColor = Color.Black
    End Sub
End Class

''' <summary>
''' Flock number table, command 13. GrowthDay edits its value and transmits it.
''' </summary>
Public Class FlockNum
    Inherits cEmptyTable

    Private m_intFlockNumber As Integer

    Sub New()
        m_intTableCommandID = 13
        enable_send_to = True
    End Sub

    Public Property FlockNumber As Integer
        Get
            Return m_intFlockNumber
        End Get
        Set(value As Integer)
            m_intFlockNumber = value
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Try
            ' Uses whatever conv_buf the base class provides, because this method never allocates
            ' one. Errors go to a message box instead of the error log.
            Utilities.ElementConverterA(conv_buf, m_intFlockNumber, data_direction, 1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "FlockNum::CopyDataVer1")
        End Try
    End Sub
End Class

''' <summary>
''' Single-byte new-flock code, command 94. Its value is the combo entry, optionally with bit 7 set
''' for alarm-history deletion.
''' </summary>
Public Class NewFlock
    Inherits cEmptyTable

    Private m_intNewFlock As Byte

    Sub New()
        m_intTableCommandID = 94
        enable_send_to = True
    End Sub

    Public Property jg As Byte
        Get
            Return m_intNewFlock
        End Get
        Set(value As Byte)
            m_intNewFlock = value
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Try
            ' Reallocated on every call, so each copy starts from a new two-element buffer.
            ReDim conv_buf(1)

            Utilities.ElementConverterA(conv_buf, m_intNewFlock, data_direction, 1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "NewFlock::CopyDataVer1")
        End Try
    End Sub
End Class

''' <summary>
''' Date record for command 92, stored as four bytes: day, month, year and day of week.
''' </summary>
Public Class WeekOfFlock
    Inherits cEmptyTable

    Private Structure WeekOfFlock_Struct
        Public dd As Byte
        Public MM As Byte
        Public yy As Byte
        Public Day_Of_Week As Byte
    End Structure

    Private week_of_flock As WeekOfFlock_Struct

    Public ReadOnly Property Version As Byte
        Get
            Return Me.Table_Version
        End Get
    End Property

    Sub New()
        m_intTableCommandID = 92
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub


    ''' <summary>
    ''' The fields occupy positions 1 to 4 in the buffer, in the same order as the structure. Unlike
    ''' the other tables, a failure here is rethrown with the command number instead of being shown
    ''' or logged.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Try
            Utilities.ElementConverter(conv_buf, week_of_flock.dd, data_direction, 1)
            Utilities.ElementConverter(conv_buf, week_of_flock.MM, data_direction, 2)
            Utilities.ElementConverter(conv_buf, week_of_flock.yy, data_direction, 3)
            Utilities.ElementConverter(conv_buf, week_of_flock.Day_Of_Week, data_direction, 4)
        Catch ex As Exception
            Throw New Exception("Failed To Copy Data of command 92 (WeekOfFlock):" & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Property MM As Byte
        Get
            Return week_of_flock.MM
        End Get
        Set(value As Byte)
            week_of_flock.MM = value
        End Set
    End Property

    Public Property dd As Byte
        Get
            Return week_of_flock.dd
        End Get
        Set(value As Byte)
            week_of_flock.dd = value
        End Set
    End Property

    Public Property yy As Byte
        Get
            Return week_of_flock.yy
        End Get
        Set(value As Byte)
            week_of_flock.yy = value
        End Set
    End Property

    Public Property Day_Of_Week As Byte
        Get
            Return week_of_flock.Day_Of_Week
        End Get
        Set(value As Byte)
            week_of_flock.Day_Of_Week = value
        End Set
    End Property
End Class
