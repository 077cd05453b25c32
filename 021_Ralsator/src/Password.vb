' Holds a master code, five user codes and a visitor code, and shows them in a grid whose contents
' depend on the current password level. A master sees all seven rows with user codes masked,
' another non-visitor level sees one row with its own user code, and a visitor is refused the
' grid. ValueValidation checks each edit and keeps the real value in help_array while the cell may
' show a mask, and UpdateStruct rebuilds the structure from help_array rather than from the
' visible cells. CopyData moves the seven Short values to or from conv_buf.
Imports SolnoLio.cTable
Imports DalnoMex
Imports DalnoMex.Utilities

Structure Password_struct
  Public Master As Short
  ''' <summary>
  ''' ReDim User(4) gives indices 0 to 4, five user codes, matching rows 1 to 5 of the master view.
  ''' </summary>
  <VBFixedArray(4)> Public User() As Short
  Public Visitor As Short
  Public Sub Initialize()
    ReDim User(4)
  End Sub
End Structure

Public Class Password
  Inherits cTable

#Region " Fields "
  Private pass As Password_struct
  Private current_user_password_level As PasswordLevel
  ''' <summary>
  ''' Shown instead of a value when a code is 0; UpdateStruct turns it back into 0.
  ''' </summary>
  Private Const NO_PASSROWD As String = "- - - - - - - - - -"
  Private Const PASSROWD As String = "****"
#End Region

#Region " Properties "
  Public ReadOnly Property MasterPassword() As Short
    Get
      Return pass.Master
    End Get
  End Property

  Default Public ReadOnly Property UserPassword(ByVal index As Integer) As Short
    Get
      ' The index is one-based: UserPassword(1) returns User(0), while 0 or 6 raise an
      ' out-of-range error.
      Return pass.User(index - 1)
    End Get
  End Property

  Public ReadOnly Property VisitorPassword() As Short
    Get
      Return pass.Visitor
    End Get
  End Property

  Public Property CurrentUserPassword() As PasswordLevel
    Get
      Return current_user_password_level
    End Get
    Set(ByVal Value As PasswordLevel)
      current_user_password_level = Value
    End Set
  End Property
#End Region

#Region " Methods "

  Public Sub New()
    m_intTableCommandID = 18
    _ShowColumnsHeader = False

    pass.Initialize()
    _ShowColumnsHeader = True
  End Sub

  Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
    Dim offset As Integer = 1
    With pass
      ' Fields are converted in a fixed order starting at offset 1: Master, User(0) to User(4),
      ' then Visitor, with the same offset variable for every call.
      Utilities.ElementConverterA(conv_buf, .Master, data_direction, offset)
      Utilities.ElementConverterA(conv_buf, .User(0), data_direction, offset)
      Utilities.ElementConverterA(conv_buf, .User(1), data_direction, offset)
      Utilities.ElementConverterA(conv_buf, .User(2), data_direction, offset)
      Utilities.ElementConverterA(conv_buf, .User(3), data_direction, offset)
      Utilities.ElementConverterA(conv_buf, .User(4), data_direction, offset)
      Utilities.ElementConverterA(conv_buf, .Visitor, data_direction, offset)
    End With
  End Sub

  Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
    dg_display.TheDataGrid.Visible = False
    ' A visitor gets a message and False, and the grid stays hidden by the line above.
    If current_user_password_level = PasswordLevel.visitor_password Then
      MessageBox.Show(Language("PP_CONTROL_MODE7"))
      Return False
    End If
    dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

    dg_display.TheDataGrid.Columns(0).ReadOnly = True

    dg_display.TheDataGrid.Columns(0).HeaderText = Language("User").ToString
    dg_display.TheDataGrid.Columns(1).HeaderText = Language("TableName_Password").ToString
    dg_display.TheDataGrid.Visible = True
    Return True
  End Function

  Public Overrides Sub SetRowsAndColsNum()
    m_intTableTotalColumns = 2
    If current_user_password_level = PasswordLevel.mater_password Then
      m_intTableTotalRows = 7
    Else
      m_intTableTotalRows = 1
    End If
  End Sub

  Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
    Dim i As Integer
    Dim got_what_to_display As Boolean = False

    If current_user_password_level = PasswordLevel.visitor_password Then
      Return
    End If

    If got_what_to_display = False And current_user_password_level <> PasswordLevel.mater_password And current_user_password_level <> PasswordLevel.visitor_password Then
      ' i is still 0 here, so row 0 is labelled for the current level and row 0 column 1 shows
      ' that level's own code unmasked, taken from User(level - 1).
      dg_table(i, 0) = Language("PP_Password" & current_user_password_level)
      dg_table(0, 1) = pass.User(current_user_password_level - 1)
      got_what_to_display = True
    End If

    'Show for Master Pass
    If got_what_to_display = False And current_user_password_level = PasswordLevel.mater_password Then
      For i = 0 To m_intTableTotalRows - 1
        dg_table(i, 0) = Language("PP_Password" & Trim(Str(i)))
      Next
      dg_table(0, 1) = pass.Master
      For i = 0 To 4
        dg_table(i + 1, 1) = pass.User(i)
      Next
      dg_table(6, 1) = pass.Visitor

      ' Called after the raw values are written and before they are masked below, so whatever it
      ' records from dg_table sees the real numbers that UpdateStruct later reads back.
      UpdateHelpArray(dg_table)
      If pass.Master = 0 Then
        dg_table(0, 1) = NO_PASSROWD
      End If

      For i = 0 To 4
        If pass.User(i) <> 0 Then
          dg_table(i + 1, 1) = PASSROWD
        Else
          dg_table(i + 1, 1) = NO_PASSROWD
        End If
      Next

      ' Unlike the user rows, a non-zero visitor code stays visible.
      If pass.Visitor <> 0 Then
        dg_table(6, 1) = pass.Visitor
      Else
        dg_table(6, 1) = NO_PASSROWD
      End If
      got_what_to_display = True
    Else
      UpdateHelpArray(dg_table)
    End If
  End Sub

  Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    Dim i As Integer
    ' This local array shadows the pass field, which is reached through Me.pass below; its length
    ' follows the grid: 7 rows for a master and 1 otherwise.
    Dim pass(dg_table.GetDataTable.Rows.Count - 1) As Short
    For i = 0 To pass.Length - 1
      If help_array(i, 1) <> NO_PASSROWD Then
        pass(i) = help_array(i, 1)
      Else
        pass(i) = 0
      End If
    Next

    If current_user_password_level = PasswordLevel.mater_password Then
      Me.pass.Master = pass(0)
      For i = 1 To 5
        Me.pass.User(i - 1) = pass(i)
      Next
      Me.pass.Visitor = pass(6)
    ElseIf current_user_password_level = PasswordLevel.run_password Then
      Me.pass.User(0) = pass(0)
    ElseIf current_user_password_level = PasswordLevel.service_password Then
      Me.pass.User(1) = pass(0)
    ElseIf current_user_password_level = PasswordLevel.advance_password Then
      Me.pass.User(2) = pass(0)
    ElseIf current_user_password_level = PasswordLevel.reset_password Then
      Me.pass.User(3) = pass(0)
    ElseIf current_user_password_level = PasswordLevel.sms_password Then
      Me.pass.User(4) = pass(0)
    End If
  End Sub

  Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
    Dim pass_min_val As Object = 0
    Dim pass_max_val As Object = 0
    Dim DATA_AS_OBJ As Object = dg_table(row_num, col_num)
    Dim abort As Boolean = False

    If dg_table(row_num, col_num).ToString = "" Then
      dg_table(row_num, col_num) = help_array(row_num, col_num)
      Exit Sub
    End If

    If CheckMinus(DATA_AS_OBJ) = False Or IsNumeric(DATA_AS_OBJ) = False Then
      dg_table(row_num, col_num) = help_array(row_num, col_num)
      Exit Sub
    End If

    pass_min_val = 0
    ' Only a master may enter 0, which clears a code; every other level must give 1 to 9999.
    If current_user_password_level <> PasswordLevel.mater_password Then pass_min_val = 1
    pass_max_val = 9999
    If CheckMinMaxValue(DATA_AS_OBJ, pass_min_val, pass_max_val) = False Then
      ShowMinMaxMsg(Language("PB_Message5"), pass_min_val, pass_max_val)
      dg_table(row_num, col_num) = help_array(row_num, col_num)
      Exit Sub
    End If

    ' The accepted value is kept in help_array before any masking, since UpdateStruct reads
    ' help_array, not the cell.
    help_array(row_num, col_num) = dg_table(row_num, col_num)

    'If current_user_password_level <> 0 it Means Data Only for read
    If current_user_password_level <> PasswordLevel.mater_password Then
      Exit Sub
    End If

    Select Case row_num
      Case 0
        If dg_table(row_num, col_num) = 0 Then
          dg_table(row_num, col_num) = NO_PASSROWD
          Exit Sub
        End If
      Case 1 To 5
        ' For rows 1 to 5, an entry of 1234 is stored in help_array and the cell shows "****",
        ' while 0 shows dashes; row 6, the visitor, matches no case and stays visible as typed.
        If dg_table(row_num, col_num) <> NO_PASSROWD Then
          If DATA_AS_OBJ = 0 Then
            help_array(row_num, col_num) = dg_table(row_num, col_num)
            dg_table(row_num, col_num) = NO_PASSROWD
            Exit Sub
          Else
            help_array(row_num, col_num) = dg_table(row_num, col_num)
            dg_table(row_num, col_num) = PASSROWD
            Exit Sub
          End If
        End If
        Exit Sub
    End Select
  End Sub

#End Region

End Class
