' Holds the master code, five user codes and a visitor code as Int16 values, copies them through
' conv_buf, and shows them in a two-column grid whose content depends on
' current_user_password_level. CurrentUserPassword must be set before SetRowsAndColsNum and
' ConvertDataFromStructureToDataTable are called. A master sees all seven codes, most of them
' masked; any other level sees one row with its own code; a Force level gets no data and a failed
' display. Edits are checked cell by cell by ValueValidationVer1, which keeps accepted numbers in
' help_array. UpdateStructVer1 later reads help_array, not the grid, back into the structure.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' User holds five codes, indexes 0 to 4, for Level1 to Level5 in that order, as UpdateStructVer1
''' maps them.
''' </summary>
Friend Structure Password_struct
    Public Master As Int16
    <VBFixedArray(4)> Public User() As Int16
    Public Visitor As Int16

    ''' <summary>
    ''' Needed before use, since the User array starts as Nothing; ReDim (4) gives five elements.
    ''' </summary>
    Public Sub Initialize()
        ReDim User(4)
    End Sub
End Structure
Public Class Password
    Inherits SolnoLio.cTable

    Private pass As Password_struct
    Private current_user_password_level As PasswordLevel
    ''' <summary>
    ''' Display text for a code of 0; UpdateStructVer1 turns this text back into 0.
    ''' </summary>
    Private Const NO_PASSROWD As String = "- - - - - - - - - -"
    ''' <summary>
    ''' Shown in place of a nonzero master or user code when a master views the table.
    ''' </summary>
    Private Const PASSROWD As String = "****"

    Public Sub New()

        m_intTableCommandID = 20
        _ShowColumnsHeader = False

        pass.Initialize()

    End Sub

    Public ReadOnly Property MasterPassword() As Int16
        Get
            Return (pass.Master)
        End Get
    End Property

    ''' <summary>
    ''' The index is 1-based: UserPassword(1) returns User(0) and UserPassword(5) returns User(4),
    ''' while 0 or 6 is out of range.
    ''' </summary>
    Default Public ReadOnly Property UserPassword(ByVal index As Integer) As Int16
        Get
            Return (pass.User(index - 1))
        End Get
    End Property

    Public ReadOnly Property VisitorPassword() As Int16
        Get
            Return (pass.Visitor)
        End Get
    End Property

    Public Property CurrentUserPassword() As PasswordLevel
        Get
            Return current_user_password_level
        End Get
        Set(ByVal value As PasswordLevel)
            current_user_password_level = value
        End Set
    End Property

    ''' <summary>
    ''' Only version 1 moves data; other versions leave the buffer and the structure alone.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If (Table_Version = 1) Then
            CopyDataVer1(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim i As Integer

        ' Conversion starts at position 1 with the same i for every call, in the order Master,
        ' User(0) to User(4), Visitor.
        i = 1

        Utilities.ElementConverter(conv_buf, pass.Master, data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, pass.User(0), data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, pass.User(1), data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, pass.User(2), data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, pass.User(3), data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, pass.User(4), data_direction, i, IsBigEndian)
        Utilities.ElementConverter(conv_buf, pass.Visitor, data_direction, i, IsBigEndian)

    End Sub

    Public Overloads Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim bInitSuccssesful As Boolean

        If (Table_Version = 1) Then
            bInitSuccssesful = DisplayDataGridVer1(dg_display)
        Else
            'Implement for next versions
        End If

        Return bInitSuccssesful

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.Visible = False
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        ' Column 0 holds the labels and is locked, so only the code column can be edited.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Visible = True

        ' A Force level always fails, after the grid has already been set up.
        If current_user_password_level = PasswordLevel.Force Then
            Return False
        End If

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 1 Then
            m_intTableTotalColumns = 2
            ' A master gets one row each for the master, the five users and the visitor; every
            ' other level gets a single row for its own code.
            If (current_user_password_level = PasswordLevel.Master) Then
                m_intTableTotalRows = 7
            Else
                m_intTableTotalRows = 1
            End If
        Else
            'Implement for next versions
        End If


    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        Else
            'Implement for next versions
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim bDataConverted As Boolean = False

        ' Force gets no labels, no values and no UpdateHelpArray call.
        If (current_user_password_level = PasswordLevel.Force) Then Return

        ' For non-master levels i is still 0 here, so the one label goes to row 0, and the code is
        ' shown as a plain number, not masked.
        If (bDataConverted = False And current_user_password_level <> PasswordLevel.Master And _
          current_user_password_level <> PasswordLevel.Force) Then

            dg_table(i, 0) = Language("PPE_Login_Password13")
            If current_user_password_level = PasswordLevel.VISITOR Then
                dg_table(0, 1) = pass.Visitor
            Else
                ' Relies on LevelN having the enum value N, so Level3 reads User(2), matching the
                ' mapping in UpdateStructVer1.
                dg_table(0, 1) = pass.User(current_user_password_level - 1)
            End If

            bDataConverted = True

        End If

        If (bDataConverted = False And current_user_password_level = PasswordLevel.Master) Then

            For i = 0 To m_intTableTotalRows - 1
                ' Str puts a leading space before a positive number, which Trim removes, so i = 3
                ' gives the key PPE_Login_Password3.
                dg_table(i, 0) = Language("PPE_Login_Password" + Trim(Str(i)))
            Next

            'Locals
            dg_table(0, 1) = pass.Master
            For i = 0 To 4
                dg_table(i + 1, 1) = pass.User(i)
            Next

            dg_table(6, 1) = pass.Visitor

            ' Called while the grid still holds the numeric codes, before the masking below
            ' replaces them.
            UpdateHelpArray(dg_table)

            'Master
            If pass.Master = 0 Then
                dg_table(0, 1) = NO_PASSROWD
            End If

            'Local
            For i = 0 To 4
                ' Any nonzero Int16 counts as True, so every set user code is masked and only 0
                ' shows the no-password text.
                If pass.User(i) Then
                    dg_table(i + 1, 1) = PASSROWD
                Else
                    dg_table(i + 1, 1) = NO_PASSROWD
                End If
            Next

            ' Visitor
            If pass.Visitor Then
                ' When set, the visitor code is shown as its number, unlike the master and user
                ' codes.
                dg_table(6, 1) = pass.Visitor
            Else
                dg_table(6, 1) = NO_PASSROWD
            End If
            bDataConverted = True
        Else
            ' Reached by non-master levels after their single row was filled; Force has already
            ' returned.
            UpdateHelpArray(dg_table)
        End If

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        Else
            'Implement for next versions
        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i As Integer
        ' One slot per grid row: 7 for a master and 1 otherwise. Values come from help_array
        ' column 1, so a master's row 2 ends up in User(1).
        Dim CountRows(dg_table.GetDataTable.Rows.Count - 1) As Int16

        For i = 0 To CountRows.Length - 1
            ' The no-password text becomes 0, so clearing a code stores 0 in the structure.
            If help_array(i, 1) <> NO_PASSROWD Then
                CountRows(i) = help_array(i, 1)
            Else
                CountRows(i) = 0
            End If
        Next

        ' A master writes back all seven rows. A single-row level writes row 0 into its own slot
        ' only, and any other level changes nothing.
        If current_user_password_level = PasswordLevel.Master Then
            pass.Master = CountRows(0)
            For i = 1 To 5
                pass.User(i - 1) = CountRows(i)
            Next
            pass.Visitor = CountRows(6)
        ElseIf current_user_password_level = PasswordLevel.Level1 Then
            pass.User(0) = CountRows(0)
        ElseIf current_user_password_level = PasswordLevel.Level2 Then
            pass.User(1) = CountRows(0)
        ElseIf current_user_password_level = PasswordLevel.Level3 Then
            pass.User(2) = CountRows(0)
        ElseIf current_user_password_level = PasswordLevel.Level4 Then
            pass.User(3) = CountRows(0)
        ElseIf current_user_password_level = PasswordLevel.Level5 Then
            pass.User(4) = CountRows(0)
        ElseIf current_user_password_level = PasswordLevel.VISITOR Then
            pass.Visitor = CountRows(0)

        End If
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If

    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim maxval, minval As Object
        ' Raw cell value, kept for the numeric, range and zero checks below even after the cell is
        ' restored.
        Dim temp_val As Object = dg_table(row_num, col_num)
        Dim bDataConverted As Boolean = False

        minval = 0
        maxval = 0

        ' An empty cell is put back to the last accepted value in help_array, and no further check
        ' runs.
        If dg_table(row_num, col_num).ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            bDataConverted = True
        End If

        If bDataConverted = False Then
            ' Failing either check restores the last accepted value; with VB And both checks are
            ' evaluated.
            If Not (Utilities.CheckMinus(temp_val) And IsNumeric(temp_val)) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                bDataConverted = True
            End If
        End If

        If bDataConverted = False Then
            minval = 0
            ' Accepted codes lie between 0 and 9999, which fits Int16 when UpdateStructVer1
            ' converts them.
            maxval = 9999

            If Not Utilities.CheckMinMaxValue(temp_val, minval, maxval) Then
                Utilities.ShowMinMaxMsg(Language("PPE_Message3"), minval, maxval)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                help_array(row_num, col_num) = dg_table(row_num, col_num)
            End If
        End If

        If bDataConverted = False Then
            ' Entering 0 means no password: both help_array and the cell get the no-password text,
            ' which UpdateStructVer1 later reads back as 0.
            If temp_val = 0 Then

                help_array(row_num, col_num) = 0
                help_array(row_num, col_num) = NO_PASSROWD
                dg_table(row_num, col_num) = NO_PASSROWD
                bDataConverted = True

            End If
        End If


        ' Only a master's entries are masked. A nonzero code typed in rows 0 to 5 is copied to
        ' help_array and the cell shows the mask; row 6, the visitor, stays visible.
        If current_user_password_level = PasswordLevel.Master Then
            Select Case row_num
                Case 0 'Master
                    If dg_table(row_num, col_num) <> NO_PASSROWD Then
                        If dg_table(row_num, col_num) = 0 Then
                            'The user deleted the code
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                            dg_table(row_num, col_num) = NO_PASSROWD
                        Else
                            'The user changed the code
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                            dg_table(row_num, col_num) = PASSROWD
                        End If
                    Else
                        If dg_table(row_num, col_num).ToString = "0" Then
                            'The user enterd 0
                            dg_table(row_num, col_num) = NO_PASSROWD
                        End If
                    End If

                Case 1 To 5 'Locals
                    If dg_table(row_num, col_num) <> NO_PASSROWD Then
                        If dg_table(row_num, col_num) = 0 Then
                            'The user deleted the code
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                            dg_table(row_num, col_num) = NO_PASSROWD
                        Else
                            'The user changed the code
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                            dg_table(row_num, col_num) = PASSROWD
                        End If
                    End If

            End Select
        End If
    End Sub
End Class
