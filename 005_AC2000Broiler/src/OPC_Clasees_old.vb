' Defines the controller's management tables (flock number, new-flock request, alarm reset, alarm
' test, mortality update). Each table holds a small record that CopyData reads from or writes to
' the shared conv_buf through ElementConverter, according to data_direction. For the editor,
' ConvertDataFromStructureToDataTable fills a two-column grid of label and value and then calls
' UpdateHelpArray. ValueValidation checks each edit and falls back on help_array, which holds the
' last accepted value of each cell. UpdateStruct writes the edited grid back into the record. Most
' overrides only act for the Table_Version their private Ver1 method handles. A module adds shared
' constants and a factory that picks the weights table by controller minor version.
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities

''' <summary>
''' Carries one byte, the flock number (a group number on BR2000 controllers), shown as a single
''' editable row.
''' </summary>
Public Class ManagementFlockNumber
    Inherits cAC2000Table

    Public Structure FlockNumber
        Public Flock As Byte
    End Structure

    ''' <summary>
    ''' CopyData moves this byte through conv_buf, and the grid shows it in row 0, column 1.
    ''' </summary>
    Public m_structFlock As FlockNumber

    Public ReadOnly Property Flock As Byte
        Get
            Return m_structFlock.Flock
        End Get

    End Property

    Public Sub New()
        m_intTableCommandID = Tablesi.ManagementFlockNumber
        m_strTableName = "AC_Menu_2_5"
        Me.enable_send_to = True
    End Sub

    ''' <summary>
    ''' Only version 1 is handled; for any other version neither the buffer nor the struct is
    ''' touched.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)

        Select Case Me.Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select

    End Sub

    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)

        ' The literal 1 is the same starting value that the two-field tables put in their index
        ' variable.
        ElementConverter(conv_buf, m_structFlock.Flock, data_direction, 1, IsBigEndian)

    End Sub

    ''' <summary>
    ''' For versions other than 1 no Return is reached, so the function yields False, the Boolean
    ''' default.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Me.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        ' Column 0 holds the labels and is locked, so only the value column can be edited.
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).HeaderText() = Language("Ac2_Config_Col1").ToString()
        dg_display.TheDataGrid.Columns.Item(1).HeaderText() = Language("Ac2_Config_Col2").ToString()
        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        ' Only the label text depends on the controller type; the value cell is filled the same
        ' way for both.
        If Me.ACType = DalnoMex.AC2000Type.BR2000 Then
            dg_table(0, 0) = Language("Ac2_Group_Row0")
        Else
            dg_table(0, 0) = Language("Ac2_Flock_Row0")
        End If

        dg_table(0, 1) = m_structFlock.Flock

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Me.Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        ' Validation keeps row 0 within 0 to 99, so the narrowing conversion to Byte always fits
        ' for accepted entries.
        m_structFlock.Flock = dg_table(0, 1)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If

    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min_value = 0
        Dim max_value = 0
        Dim Changed_val = dg_table(row_num, col_num)

        ' A negative or non-numeric entry is rejected silently by putting back the last accepted
        ' value from help_array. Because Or is used, both checks are evaluated.
        If CheckMinus(Changed_val) = False Or IsNumeric(Changed_val) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else

            ' There is only row 0, so the bounds are 0 to 99. Typing 120 shows the range message
            ' and restores the previous value; typing 42 is kept and becomes the new fallback in
            ' help_array.
            Select Case row_num
                Case 0
                    min_value = 0
                    max_value = 99
            End Select

            If Not CheckMinMaxValue(Changed_val, min_value, max_value) Then
                ShowMinMaxMsg(Language("Ac2_Msg0"), min_value, max_value)

                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                help_array(row_num, col_num) = Changed_val
            End If

        End If

    End Sub
End Class

''' <summary>
''' Holds a one-byte yes/no request to start a new flock (a new group on BR2000), edited through a
''' combo box.
''' </summary>
Public Class ManagementNewFlock
    Inherits cAC2000Table

    Public Sub New()
        m_intTableCommandID = Tablesi.ManagementNewFlock
        m_strTableName = "AC_Menu_2_6"
        Me.enable_send_to = True
    End Sub


    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)

        ' Uses >= 1, so every later table version reuses the version 1 layout.
        If Table_Version >= 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub

    ''' <summary>
    ''' Holds 0 or 1, and that number is appended to the Ac2_No_Yes key to pick the shown label.
    ''' </summary>
    Dim m_intNewFlock As Byte

    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)

        ElementConverter(conv_buf, m_intNewFlock, data_direction, 1, IsBigEndian)

        ' After the value has been written to the buffer it is cleared, so a "yes" is sent once
        ' and the next refresh shows the "no" label.
        If data_direction = DataDirection.WriteToBuf Then
            m_intNewFlock = 0

        End If
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version >= 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Byte
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' The value cell becomes a combo box whose list is filled below with the Ac2_No_Yes0 and
        ' Ac2_No_Yes1 texts.
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        dg_display.TheDataGrid.Columns.Item(0).HeaderText() = Language("Ac2_Config_Col1").ToString()
        dg_display.TheDataGrid.Columns.Item(1).HeaderText() = Language("Ac2_Config_Col2").ToString()

        For i = 0 To 1
            dg_display.ComboCellList(0, 1) = Language("Ac2_No_Yes" & i)
        Next

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version >= 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)


        If Me.ACType = DalnoMex.AC2000Type.BR2000 Then
            dg_table(0, 0) = Language("Ac2_GroupNew_Row1")
        Else
            dg_table(0, 0) = Language("Ac2_FlockNew_Row1")
        End If

        ' The stored number picks the label directly: 1 gives the text of "Ac2_No_Yes1", and 0
        ' gives "Ac2_No_Yes0".
        dg_table(0, 1) = Language("Ac2_No_Yes" & m_intNewFlock)

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version >= 1 Then
            UpdateStructVer1(dg_table, dg_display)
        Else

        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        ' Reads the value from the display grid rather than from dg_table and narrows it to Byte.
        m_intNewFlock = dg_display.Item(0, 1)

    End Sub

    ''' <summary>
    ''' Does nothing, so an edit in this table is neither checked nor reverted here.
    ''' </summary>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min_value = 0
        Dim max_value = 0
        Dim Changed_val = dg_table(row_num, col_num)

        If CheckMinus(Changed_val) = False Or IsNumeric(Changed_val) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else

            Select Case row_num
                Case 0
                    min_value = 0
                    max_value = 1
            End Select

            If Not CheckMinMaxValue(Changed_val, min_value, max_value) Then
                ShowMinMaxMsg(Language("Ac2_Msg0"), min_value, max_value)

                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                help_array(row_num, col_num) = Changed_val
            End If

        End If

    End Sub
    ''' <summary>
    ''' Adds the current request byte to the caller's list.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        VariablesList.Add(m_intNewFlock)
    End Sub
End Class
''' <summary>
''' Derives from cTable rather than cAC2000Table, and every override here acts only when
''' Table_Version is 0.
''' </summary>
Public Class ManagementAlarm
    Inherits cTable

    Public Structure AlarmReset
        Public Alarm As Byte
    End Structure

    ''' <summary>
    ''' Alarm holds 0, 1 or 2, chosen from the three combo texts Ac2_AlarmNew_Row0 to Row2.
    ''' </summary>
    Public m_structAlarmReset As AlarmReset

    Public Sub New()
        m_intTableCommandID = Tablesi.ManagementAlarmReset
        m_strTableName = "AC_Menu_2_7"
        Me.enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If Table_Version = 0 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        ' Sends or receives the single Alarm byte using the same literal starting value of 1.
        ElementConverter(conv_buf, m_structAlarmReset.Alarm, data_direction, 1, IsBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version = 0 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Integer

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns.Item(0).HeaderText() = Language("Ac2_Config_Col1").ToString()
        dg_display.TheDataGrid.Columns.Item(1).HeaderText() = Language("Ac2_Config_Col2").ToString()
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        ' Fills the combo list in the order Row0, Row1, Row2, which matches the numbers
        ' UpdateStructVer1 maps them to.
        For i = 0 To 2
            dg_display.ComboCellList(0, 1) = Language("Ac2_AlarmNew_Row" & i)
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 0 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        ' The label uses Row3, and the value cell is reset to the Row0 text on every refresh
        ' whatever Alarm holds, so the editor always opens on the first choice.
        dg_table(0, 0) = Language("Ac2_AlarmNew_Row3")
        dg_table(0, 1) = Language("Ac2_AlarmNew_Row0")

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 0 Then
            UpdateStructVer1(dg_table, dg_display)
        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' Maps the chosen text back to a number: Row0 text gives 0, Row1 text gives 1, and any
        ' other text, including the Row2 choice, gives 2.
        If dg_table(0, 1) = Language("Ac2_AlarmNew_Row0") Then
            m_structAlarmReset.Alarm = 0
        ElseIf dg_table(0, 1) = Language("Ac2_AlarmNew_Row1") Then
            m_structAlarmReset.Alarm = 1
        Else
            m_structAlarmReset.Alarm = 2
        End If
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 0 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Empty, so the combo selection is taken as chosen with no range check.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)


    End Sub

End Class
Partial Public Class ManagementAlarmTest
    Inherits cTable

    ''' <summary>
    ''' Both fields are 16-bit; m_intTime is kept as a number and shown as a time of day, and
    ''' m_intDuration is shown as a plain count.
    ''' </summary>
    Dim m_intTime As Int16
    Dim m_intDuration As Int16

    Public Sub New()
        m_intTableCommandID = Tablesi.ManagementAlarmTest
        m_strTableName = "Alarm Test"
        Me.enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        ' The same index variable is passed to both calls, so where the second field lands depends
        ' on the position ElementConverter leaves in index after the first.
        Dim index As Integer = 1
        ElementConverter(conv_buf, m_intTime, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_intDuration, data_direction, index, IsBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns.Item(0).HeaderText() = Language("Ac2_Config_Col1").ToString()
        dg_display.TheDataGrid.Columns.Item(1).HeaderText() = Language("Ac2_Config_Col2").ToString()

        ' Row labels are written straight into the display grid, while UpdateDataGridVer1 fills
        ' only column 1.
        dg_display.Item(0, 0) = Language("Ac2_AlarmTest_Col0")
        dg_display.Item(1, 0) = Language("Ac2_AlarmTest_Col1")

        ' Row 0 gets a two-part time pattern and row 1 a two-digit pattern.
        dg_display.CellFormat(0, 1) = "{00:00}"
        dg_display.CellFormat(1, 1) = "{00}"

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 2

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)

        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        ' The stored number is turned into time text for display; UpdateStructVer1 turns the text
        ' back with FromTimeToNum, so the two must stay inverse.
        dg_table(0, 1) = DalnoMex.Utilities.FromNumToTime(m_intTime)
        dg_table(1, 1) = m_intDuration

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        m_intTime = DalnoMex.Utilities.FromTimeToNum(dg_table(0, 1))

        ' The duration cell is converted implicitly into the Int16 field.
        m_intDuration = dg_table(1, 1)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If

    End Sub


End Class
''' <summary>
''' Lets the user add daily mortality and culled counts. Each entry row is followed by a read-only
''' row showing the running total.
''' </summary>
Public Class NewMortalityUpdate
    Inherits cTable

    Protected m_intDailyMortality As UInt16
    Protected m_intDailyCulled As UInt16


    ''' <summary>
    ''' Values pass between the UInt16 field and the Int16 property through Visual Basic's checked
    ''' conversion, so both sides agree only within 0 to 32767.
    ''' </summary>
    Public Property AddMortality As Int16
        Get
            Return m_intDailyMortality
        End Get
        Set(value As Int16)
            m_intDailyMortality = value
        End Set
    End Property

    Public Property AddedCulled As Int16
        Get
            Return m_intDailyCulled
        End Get
        Set(value As Int16)
            m_intDailyCulled = value
        End Set
    End Property

    Public Sub New()
        ' Only the command ID is set; no table name or send flag is assigned here.
        m_intTableCommandID = 68
    End Sub

    ''' <summary>
    ''' Has no version check: the mortality count is always copied first and the culled count
    ''' second, with a shared index.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)

        Dim index As Integer = 1
        ElementConverter(conv_buf, m_intDailyMortality, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_intDailyCulled, data_direction, index, IsBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' Rows 1 and 3 show totals and are locked; only rows 0 and 2 take input.
        dg_display.TheDataGrid.Rows(1).ReadOnly = True
        dg_display.TheDataGrid.Rows(3).ReadOnly = True

        dg_display.TheDataGrid.Columns.Item(0).HeaderText() = Language("Ac2_Config_Col1").ToString()
        dg_display.TheDataGrid.Columns.Item(1).HeaderText() = Language("Ac2_Config_Col2").ToString()

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 4

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


        ' Entry rows start at 0 on each refresh, and the total rows show the stored fields.
        ' UpdateHelpArray then records those zeros, which the running-total arithmetic in
        ' ValueValidation starts from.
        dg_table(0, 0) = Language("Ac2_Mort_Row0")
        dg_table(0, 1) = 0
        dg_table(1, 0) = Language("Ac2_Mort_Row1")
        dg_table(1, 1) = m_intDailyMortality
        dg_table(2, 0) = Language("Ac2_Mort_Row2")
        dg_table(2, 1) = 0
        dg_table(3, 0) = Language("Ac2_Mort_Row3")
        dg_table(3, 1) = m_intDailyCulled

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' The fields receive the amounts typed in the entry rows, not the totals shown below them.
        ' Val reads the leading number of the cell text, so an empty cell gives 0.
        m_intDailyMortality = Val(dg_table(0, 1))
        m_intDailyCulled = Val(dg_table(2, 1))

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        Dim min_value = 0
        Dim max_value = 0

        Dim Changed_val = dg_table(row_num, col_num)
        Dim runningTotal As Int16 = 0
        Dim mortalityType As MortalityTypes = MortalityTypes.Mortality

        If CheckMinus(Changed_val) = False Or IsNumeric(Changed_val) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else

            ' For rows 0 and 2 this reads the total shown in the read-only row directly below the
            ' edited row.
            runningTotal = Val(dg_table(row_num + 1, 1))

            Select Case row_num

                Case 0, 2
                    min_value = 0
                    max_value = 9999

                    ' An out-of-range entry restores the previous value and exits before the total
                    ' row is touched, so the shown total is unchanged.
                    If Not CheckMinMaxValue(Changed_val, min_value, max_value) Then
                        ShowMinMaxMsg(Language("Ac2_Msg0"), min_value, max_value)

                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Exit Sub
                    Else
                        ' help_array still holds the previously accepted entry at this point, so
                        ' subtracting it first removes that entry from the total before the new
                        ' one is added.
                        runningTotal -= Val(help_array(row_num, col_num))
                        help_array(row_num, col_num) = Changed_val

                        runningTotal += Changed_val
                        ' Rows 0 and 2 take the amount to add, and the read-only row below each
                        ' shows the running total. An accepted entry replaces the previous entry
                        ' in that total, so typing 5 under a total of 12 shows 17, and typing 3
                        ' next shows 15.
                        dg_table(row_num + 1, col_num) = runningTotal
                        Exit Sub

                    End If

            End Select

            ' This is reached only for rows other than 0 and 2, where both bounds are still 0, so
            ' only 0 is accepted there.
            If Not CheckMinMaxValue(Changed_val, min_value, max_value) Then
                ShowMinMaxMsg(Language("Ac2_Msg0"), min_value, max_value)

                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                help_array(row_num, col_num) = Changed_val
            End If

        End If

    End Sub

End Class
''' <summary>
''' Shared sizing and scaling constants, plus the factory that chooses the weights table.
''' </summary>
Public Module modConsts
    Public Const MAX_DAY As Short = 501
    Public Const MAX_DAY_NEW As Short = 360
    Public Const MAX_DAY_VER11 As Short = 299
    Public Const RELAY_LAYOUT As Integer = 28
    Public Const RELAY_LAYOUT_HP As Integer = 32
    Public Const AD_HUM As Double = 2.55
    Public Const A_D_multiplier As Double = 5.1
    Public Const TOTAL_STIR_FAN As Short = 15
    Public Const SENSORS_NUM As Short = 18
    Public Const SENSORS_NUM_VER4 As Short = 19
    Public Const TOTAL_HEATERS As Short = 6
    Public Const TOTAL_RAD_HEATERS As Short = 8
    Public Const TOTAL_CURTAINS As Short = 4
    Public Const TOTAL_LIGHT As Short = 1
    Public Const MAX_SCREEN_ROW As Short = 23
    Public Const TOTAL_EXT_SYS As Short = 4
    Public Const ALARM_TYPE As Short = 121
    Public Const CURVE_SIZE As Short = 30

    ''' <summary>
    ''' A controller minor version below 13 gets Last_100_Weights, and a WeightPointer is added to
    ''' RelatedTables alongside it. Version 13 or above gets NewLast100Weights, and the list is left
    ''' unchanged. For example, minor 12 adds one entry to the list, while minor 13 adds none.
    ''' </summary>
    Public Function Last100WeightsFactory(ControllerVersionMinor As Int16, ByRef RelatedTables As List(Of Object)) As cAC2000Table
        If ControllerVersionMinor < 13 Then
            RelatedTables.Add(New WeightPointer)
            Return New Last_100_Weights
        Else
            Return New NewLast100Weights
        End If
    End Function



End Module
