Imports DalnoMex


''' <summary>
''' Access-dependent password table under command 18. The owner sees seven rows: 0 owner, 1 to 5
''' users, 6 visitor. Any other level sees one row holding its own password.
''' </summary>
Public Class Password

    Inherits cPlatinumProTable
    'Each of the text boxe in the data grid viewer is represented by a numeric
    'value: "0" references the owner password,while "5" references the visitor
    'password and values between 1 - 4 references the user (key holder) passwords

    ' ATTENTION : The password table go with the Control_Mode table in the Linkage group (the name under the image of the conmputer)

    Private m_intOwnerPassword As Int16
    ''' <summary>
    ''' Upper bound 4 gives five slots; index 0 holds user 1.
    ''' </summary>
    Private m_listIntUsersPaswwords(4) As Int16
    Private m_intVisitorPassword As Int16


    Private Const NO_PASSROWD = "- - - - - - - - - -"
    Private Const PASSROWD = "****"
    Private cm_enumCrrentUserPasswordLevel As PasswordLevel

    Public Sub New()
        m_intTableCommandID = 18
        _ShowColumnsHeader = False
        ' The second assignment wins, so column headers show with the captions set in
        ' PrepareGridForDisplay.
        _ShowColumnsHeader = True

    End Sub

    ReadOnly Property MasterPassword As Int16


        Get
            Return m_intOwnerPassword
        End Get
    End Property

    Default Public ReadOnly Property UserPassword(ByVal index As Integer) As Int16
        Get
            ' One-based: index 1 returns user 1, while 0 or 6 fall outside the array.
            Return m_listIntUsersPaswwords(index - 1)
        End Get

    End Property
    ReadOnly Property VisitorPassword As Int16
        Get
            Return m_intVisitorPassword
        End Get
    End Property
    Property CurrentUserPassword() As PasswordLevel
        Get
            Return cm_enumCrrentUserPasswordLevel
        End Get
        Set(value As PasswordLevel)
            cm_enumCrrentUserPasswordLevel = value
        End Set
    End Property
    Public Overloads Overrides Sub CopyData(ByVal data_direction As DataDirection)


        Dim counter As Integer = 1
        ' IF VERSION 0
        Utilities.ElementConverterA(conv_buf, m_intOwnerPassword, data_direction, counter)
        Utilities.ElementConverterA(conv_buf, m_listIntUsersPaswwords(0), data_direction, counter)  'each time ElementConverterA execute, "counter" decrement by SIZEOF the given element 
        Utilities.ElementConverterA(conv_buf, m_listIntUsersPaswwords(1), data_direction, counter)
        Utilities.ElementConverterA(conv_buf, m_listIntUsersPaswwords(2), data_direction, counter)
        Utilities.ElementConverterA(conv_buf, m_listIntUsersPaswwords(3), data_direction, counter)
        Utilities.ElementConverterA(conv_buf, m_listIntUsersPaswwords(4), data_direction, counter)
        Utilities.ElementConverterA(conv_buf, m_intVisitorPassword, data_direction, counter)
        ' END IF VERSION 0

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' Hidden first so a NoAccess user never sees the grid.
        dg_display.TheDataGrid.Visible = False
        If cm_enumCrrentUserPasswordLevel = PasswordLevel.NoAccess Then
            MessageBox.Show(Language("PP_CONTROL_MODE7"))
            Return False
        Else

            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True   ' column one is always read only
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("User").ToString
            dg_display.TheDataGrid.Columns(1).HeaderText = Language("TableName_Password").ToString
            dg_display.TheDataGrid.Visible = True
            Return True
        End If
    End Function

  
    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        If cm_enumCrrentUserPasswordLevel = PasswordLevel.OwnerPassword Then
            m_intTableTotalRows = 7
        Else 'If the current password is a user or VISITOR password
            m_intTableTotalRows = 1

        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim counter As Integer
        Dim handled As Boolean = False

        If cm_enumCrrentUserPasswordLevel = PasswordLevel.NoAccess Then

            'This will disabled the pass word tab and will displayed with a gray background

            Exit Sub

        End If

        ' handled is still False and counter is still 0 here, so this fills row 0. User levels
        ' must equal 1 to 5 for the slot index below, e.g. level 3 reads slot 2. The user sees the
        ' digits unmasked.
        If Not handled And Me.CurrentUserPassword <> PasswordLevel.OwnerPassword And Me.CurrentUserPassword <> PasswordLevel.NoAccess Then

            dg_table(counter, 0) = Language("PP_Password" & Me.CurrentUserPassword)
            If Me.CurrentUserPassword >= PasswordLevel.IstUserPassord And Me.CurrentUserPassword <= PasswordLevel.VthUserPassord Then
                dg_table(0, 1) = m_listIntUsersPaswwords(Me.CurrentUserPassword - 1)
            ElseIf Me.CurrentUserPassword = PasswordLevel.VISITOR Then
                dg_table(0, 1) = m_intVisitorPassword
            End If
            handled = True

        End If

        If Not handled And Me.CurrentUserPassword = PasswordLevel.OwnerPassword Then 'the password is of the owner

            For counter = 0 To m_intTableTotalRows - 1
                dg_table(counter, 0) = Language("PP_Password" & Trim(Str(counter)))
            Next

            dg_table(0, 1) = m_intOwnerPassword
            'each of the password tables row represent a different user
            'for easier access, each row index align with the user name upper index

            For counter = 1 To 5
                dg_table(counter, 1) = m_listIntUsersPaswwords(counter - 1)
            Next

            dg_table(6, 1) = m_intVisitorPassword

            ' Runs before the masking below so it sees the real numbers. UpdateStruct and
            ' ValueValidation later read help_array, and the masks only change the grid cells.
            UpdateHelpArray(dg_table)

            ' The owner's own password stays in clear digits unless it is zero. User passwords are
            ' masked, and the visitor's is shown in clear.
            If m_intOwnerPassword = 0 Then
                dg_table(0, 1) = NO_PASSROWD
            End If

            For counter = 1 To 5

                If m_listIntUsersPaswwords(counter - 1) <> 0 Then
                    dg_table(counter, 1) = PASSROWD
                Else
                    dg_table(counter, 1) = NO_PASSROWD
                End If
            Next

            If m_intVisitorPassword <> 0 Then
                dg_table(6, 1) = m_intVisitorPassword
            Else
                dg_table(6, 1) = NO_PASSROWD
            End If

            handled = True

        Else
            Me.UpdateHelpArray(dg_table)

        End If


    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim counter As Integer
        ' One entry per grid row: seven for the owner, who reads indices 0 to 6 below, and one for
        ' everyone else.
        Dim passwords(dg_table.GetDataTable.Rows.Count - 1) As Int16  'the number of rows
        For counter = 0 To passwords.Length - 1
            ' The no-password text maps back to 0, which means no password.
            If help_array(counter, 1) <> NO_PASSROWD Then
                passwords(counter) = help_array(counter, 1)

            Else
                passwords(counter) = 0
            End If

        Next

        ' Non-owners write only their own slot, taken from row 0. The other values keep what the
        ' controller sent.
        If Me.CurrentUserPassword = PasswordLevel.OwnerPassword Then

            m_intOwnerPassword = passwords(0)

            For counter = 1 To 5
                m_listIntUsersPaswwords(counter - 1) = passwords(counter)
            Next
            m_intVisitorPassword = passwords(6)

        ElseIf Me.CurrentUserPassword = PasswordLevel.IstUserPassord Then
            m_listIntUsersPaswwords(0) = passwords(0)

        ElseIf Me.CurrentUserPassword = PasswordLevel.IIndUserPassord Then
            m_listIntUsersPaswwords(1) = passwords(0)

        ElseIf Me.CurrentUserPassword = PasswordLevel.IIIrdUserPassord Then
            m_listIntUsersPaswwords(2) = passwords(0)

        ElseIf Me.CurrentUserPassword = PasswordLevel.IVthUserPassord Then
            m_listIntUsersPaswwords(3) = passwords(0)

        ElseIf Me.CurrentUserPassword = PasswordLevel.VthUserPassord Then
            m_listIntUsersPaswwords(4) = passwords(0)

        ElseIf Me.CurrentUserPassword = PasswordLevel.VISITOR Then
            m_intVisitorPassword = passwords(0)

        End If

    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim pre_val As Object = dg_table(row_num, col_num)
        Dim bn_display As Boolean = False 'boolean flag either newValue shoud be displayed (TRUE) or
        '                                              value from Help_array should be diplayed (FALSE).


        If dg_table(row_num, col_num).ToString = "" Then
            ' Empty, negative or non-numeric input reverts to the last accepted value from
            ' help_array.
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        ElseIf Utilities.CheckMinus(pre_val) = False Or Not IsNumeric(pre_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        min = 0
        ' Only the owner may enter 0, which clears a password. Everyone else needs 1 to 9999.
        If Me.CurrentUserPassword <> PasswordLevel.OwnerPassword Then min = 1
        max = 9999

        If Utilities.CheckMinMaxValue(pre_val, min, max) = False Then
            Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Accepted numbers are stored before the masks below replace the displayed text.
        help_array(row_num, col_num) = dg_table(row_num, col_num)

        If Me.CurrentUserPassword = PasswordLevel.OwnerPassword Then

            Select Case row_num

                Case 0 'This means that the user want to enter the password
                    If dg_table(row_num, col_num) = 0 Then 'if there is no password
                        dg_table(row_num, col_num) = NO_PASSROWD
                    End If


                ' Rows 1 to 5 only; the visitor in row 6 stays in clear digits.
                Case 1, 2, 3, 4, 5 'If a key holder wants to change his password(or the visitor, and therefor we need to make sure!
                    'that the current password right and then to ask the changing password
                    If dg_table(row_num, col_num) <> NO_PASSROWD Then

                        ' pre_val is the entered number. 0 shows as no password, anything else as
                        ' four asterisks.
                        If pre_val = 0 Then

                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                            dg_table(row_num, col_num) = NO_PASSROWD

                        Else
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                            dg_table(row_num, col_num) = PASSROWD
                        End If

                    End If


            End Select

        End If

    End Sub


End Class
