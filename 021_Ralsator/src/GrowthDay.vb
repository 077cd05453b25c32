' Keeps the controller's growth day together with a flock number and a new-flock choice, and sends
' all three together. InitializeTable picks the FlockNum and NewFlock objects out of the related
' objects. The methods that read, update or send flock data use those objects, so InitializeTable
' must run first. The grid rows are growth day, flock number and a combo of new-flock options.
' UpdateStructVer1 takes either a plain edit of the first two rows or, after two confirmations,
' turns the combo choice into a NewFlock code and a controller growth day. TransmitData and
' UpdateVariables then pass these on.
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities


Public Class GrowthDay
    Inherits cTable

    Private m_objFlockNum As FlockNum
    Private m_objNewFlock As NewFlock
    ''' <summary>
    ''' Set only through MainFormSendBtn. ValueValidationVer1 enables and disables this button, so
    ''' it must be set before cells are validated.
    ''' </summary>
    Private m_objMainFormSendButton As Button
    ''' <summary>
    ''' Both flags are cleared in each UpdateStructVer1 that finds a change. Only the user's answers
    ''' there set them.
    ''' </summary>
    Private m_boolNewFlock As Boolean = False
    Private m_boolDeleteAlarmHistory As Boolean = False

    ''' <summary>
    ''' This is the growth day handed to the controller. After a new-flock choice it holds 1, 0, -1
    ''' or -2, while m_intGrowthDay keeps its value.
    ''' </summary>
    Private m_intControllerGrowthDay As Int16

    Public Sub New()
        m_intTableCommandID = 11
        _ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub

    Public Property Day() As Int16
        Get
            Return Me.m_intGrowthDay
        End Get
        Set(ByVal Value As Int16)
            Me.m_intGrowthDay = Value
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, _
   Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Dim intObjectCounter As Int32
        ' Objects are matched by exact runtime type name. If two share a type, the later one wins.
        For intObjectCounter = 0 To Me._RelatedObjects.Count - 1
            Select Case Me._RelatedObjects(intObjectCounter).GetType.Name
                Case "FlockNum"
                    Me.m_objFlockNum = CType(Me._RelatedObjects(intObjectCounter), FlockNum)
                Case "NewFlock"
                    Me.m_objNewFlock = CType(Me._RelatedObjects(intObjectCounter), NewFlock)
            End Select
        Next
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Me.Table_Version = 1 Then CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Try
            If Me.conv_buf Is Nothing Then
                ' ReDim(2) gives a three-element buffer, created only when none exists yet.
                ReDim Me.conv_buf(2)
            End If

            Dim intDummy As Integer = 1

            ' The growth day is the only field this table converts, at position 1 with the
            ' IsBigEndian setting.
            ElementConverter(Me.conv_buf, Me.m_intGrowthDay, data_direction, intDummy, IsBigEndian)       'Growth Day - Signed integer 16bit

            ' Toward the device, the flock number is also read for this controller and converted
            ' in the same direction. A controller ID above 255 makes CByte throw, and the Catch
            ' reports it.
            If data_direction = DataDirection.DataToDevise Then
                'GetFlock Nummber
                m_objFlockNum.ReadData(CByte(Me.m_intControllerID))
                m_objFlockNum.CopyData(DataDirection.DataToDevise)
            Else
                ' From the device, the controller growth day starts equal to the day just read.
                Me.m_intControllerGrowthDay = Me.m_intGrowthDay
            End If


        Catch ex As Exception
            ' A failure is only shown in a message box; the caller gets no sign of it.
            MessageBox.Show(ex.Message, "GrowthDayAndFlock::CopyDataVer1")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Me.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.CellFormat(0, 1) = "{0:0}"
            dg_display.CellFormat(1, 1) = "{0:0}"
            ' Row 2's value cell becomes a combo with entries PPE_New_Flock0 to PPE_New_Flock4.
            ' UpdateStructVer1 reads the choice as a number through dg_display.Item(2, 1), and 0
            ' leads to a plain update.
            dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell

            For i = 0 To 4
                dg_display.ComboCellList(2, 1) = Language("PPE_New_Flock" + CStr(i))
            Next

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "GrowthDayAndFlock::DisplayDataGridVer1")
        End Try
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            Me.m_intTableTotalColumns = 2
            Me.m_intTableTotalRows = 3
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.Table_Version = 1 Then UpdateDataGridVer1(dg_table)
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Try

            ' The flock number is read fresh for this controller before it is shown.
            m_objFlockNum.ReadData(CByte(Me.m_intControllerID))
            m_objFlockNum.CopyData(DataDirection.DataToDataTable)


            For i = 1 To Me.m_intTableTotalRows
                ' Str puts a leading space before a non-negative number and Trim removes it, so
                ' row 0's key is PPE_Growth_Day0.
                dg_table.AddData(Language("PPE_Growth_Day" + Trim(Str(i - 1))), (i - 1))
            Next

            dg_table.AddData(Me.m_intGrowthDay, 0, 1)
            dg_table.AddData(Me.m_objFlockNum.FlockNumber, 1, 1)
            ' The combo always starts on its first entry, so loading the table never selects a new
            ' flock by itself.
            dg_table.AddData(Language("PPE_New_Flock0"), 2, 1)
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::UpdateDataGridVer1")
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Me.Table_Version = 1 Then UpdateStructVer1(dg_table, dg_display, AbortTransmit)
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay, ByRef AbortTransmit As Boolean)
        Try
            ' An unchanged grid is not sent. Colours are reset, and AbortTransmit tells the caller
            ' to stop.
            If DidGridChanged(dg_table, dg_display) = False Then
                TurnGridCellsForeColorToBlack(dg_table, dg_display)
                AbortTransmit = True
                Exit Sub
            End If

            m_boolNewFlock = False
            m_boolDeleteAlarmHistory = False

            ' A non-zero combo choice needs the user's confirmation. Refusing puts all three cells
            ' back to the stored values and aborts the send.
            If dg_display.Item(2, 1) <> 0 Then
                Dim dg_result As DialogResult = MessageBox.Show(Me.Language("PPE_Message6"), m_strTableCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If dg_result = DialogResult.Yes Then
                    m_boolNewFlock = True

                    If MessageBox.Show(Me.Language("PPE_New_Flock6"), m_strTableCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        m_boolDeleteAlarmHistory = True
                    End If
                Else
                    dg_table.Item(2, 1, -1) = help_array(2, 1)
                    dg_table.Item(0, 1, -1) = m_intGrowthDay
                    dg_table.Item(1, 1, -1) = m_objFlockNum.FlockNumber
                    TurnGridCellsForeColorToBlack(dg_table, dg_display)

                    AbortTransmit = True

                    Exit Sub
                End If


                ' With a new flock, the flock number is still taken from the grid, but the typed
                ' growth day is discarded. Its cell goes back to m_intGrowthDay, and only
                ' m_intControllerGrowthDay changes below.
                m_objFlockNum.FlockNumber = CInt(dg_table.Item(1, 1, -1))
                m_objNewFlock.NewFlock = CByte(dg_display.Item(2, 1))
                dg_table.Item(0, 1, -1) = m_intGrowthDay

                ' Bit 128 rides on top of the choice. For example, choice 2 with deletion sends 2
                ' Or 128 = 130.
                If m_boolDeleteAlarmHistory Then m_objNewFlock.NewFlock = m_objNewFlock.NewFlock Or 128       'In case the user wants to delet alarm history from the controller

                ' Choices 1 to 4 map to controller days 1, 0, -1 and -2, and anything else falls
                ' back to 1. All of these lie inside the -2 to 999 range that ValueValidationVer1
                ' allows for the day.
                Select Case dg_display.Item(2, 1)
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

                ' A plain edit takes both values from the grid, gives the controller the same
                ' growth day and sends NewFlock 0.
                m_objFlockNum.FlockNumber = CInt(dg_table.Item(1, 1, -1))
                m_intGrowthDay = CShort(dg_table.Item(0, 1, -1))
                m_intControllerGrowthDay = Me.m_intGrowthDay
                m_objNewFlock.NewFlock = 0

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::UpdateStructVer1")
        End Try
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Me.Table_Version = 1 Then ValueValidationVer1(row_num, col_num, dg_table)
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim value As Object = dg_table.Item(row_num, col_num, -1)
        Try

            'there is no validation since the if an invalid value will been inserted
            'an error msg will be shown to the user when pressing the send button
            If row_num = 2 Then Exit Sub

            ' InStr returns the position of a dot, and any non-zero position counts as True. Any
            ' value with a dot therefore reverts, so both rows take whole numbers only.
            If InStr(1, value, ".", 0) Then
                dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If


            Select Case row_num
                Case 0
                    max_val = 999
                    min_val = -2
                    ' Row 0 accepts -2 to 999. An out-of-range value disables the main form's send
                    ' button and reverts the cell.
                    If CheckMinMaxValue(value, min_val, max_val) Then
                        dg_table.Item(row_num, col_num, -1) = value
                        help_array(row_num, col_num) = value
                        If help_array(row_num, col_num) <> value Then
                            m_objMainFormSendButton.Enabled = True
                        End If
                    Else
                        m_objMainFormSendButton.Enabled = False
                        ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
                        dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                        Exit Sub
                    End If

                Case 1
                    max_val = 999999
                    min_val = 0
                    If CheckMinMaxValue(value, min_val, max_val) Then
                        help_array(row_num, col_num) = value
                        If help_array(row_num, col_num) <> value Then
                            m_objMainFormSendButton.Enabled = True
                        End If
                    Else
                        m_objMainFormSendButton.Enabled = False
                        ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
                        dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                        Exit Sub
                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdInventory::ValueValidationVer1")
        End Try
    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean
        Try
            ' NewFlock is converted for the device before any send, so the code chosen in
            ' UpdateStructVer1 is what goes out.
            Me.m_objNewFlock.CopyData(DataDirection.DataToDevise)


            Dim boolTransmitResult As Boolean

            ' All three sends are always attempted, and the results are combined, so success is
            ' returned only if every send succeeded.
            boolTransmitResult = MyBase.TransmitData(Primery, offset)

            boolTransmitResult = Me.m_objFlockNum.TransmitData(Primery, offset) And boolTransmitResult
            boolTransmitResult = Me.m_objNewFlock.TransmitData(Primery, offset) And boolTransmitResult

            Return boolTransmitResult

        Catch ex As Exception
            ' After a failure the function ends without a Return, so it yields False.
            MessageBox.Show(ex.Message, "GrowthDayAndFlock::TransmitData")
        End Try

    End Function


    Public Sub MainFormSendBtn(ByRef MainFormSendButton As Button)
        Me.m_objMainFormSendButton = MainFormSendButton
    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        ' Int16 is a value type, so the list receives a boxed copy of the controller growth day as
        ' it is now. Later changes to the field do not reach it.
        VariablesList.Add(Me.m_intControllerGrowthDay)
    End Sub

    ''' <summary>
    ''' Returns True if either value cell differs from the stored values or any new-flock choice is
    ''' made. Or evaluates all three tests.
    ''' </summary>
    Private Function DidGridChanged(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay) As Boolean
        Return (Me.m_intGrowthDay <> dg_table(0, 1, -1)) Or _
        (Me.m_objFlockNum.FlockNumber <> dg_table(1, 1, -1)) Or _
        (dg_display.Item(2, 1) > 0)
    End Function

    Private Sub TurnGridCellsForeColorToBlack(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        dg_display.TheDataGrid.Rows(0).Cells(1).Style.ForeColor = Color.Black
        dg_display.TheDataGrid.Rows(1).Cells(1).Style.ForeColor = Color.Black
        dg_display.TheDataGrid.Rows(2).Cells(1).Style.ForeColor = Color.Black
    End Sub

End Class
