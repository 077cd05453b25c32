' Edits fan speed values, 31 rows of one byte for each of analog outputs 1 to 4, where grid row i
' shows speed_level row i + 1 and only outputs listed in m_arrayAnalogOutputs get a column.
' InitializeTable picks the Sys_VentilationLevels object out of the related objects, and CopyData
' reads its FirstTunnelLevel and transfers the whole array through conv_buf. SetRowsAndColsNum
' sizes the grid before ConvertDataFromStructureToDataTable and UpdateStruct copy values between
' the array and the grid, and PrepareGridForDisplay sets headers and colors tunnel rows. Each of
' these acts only for table version 5. ValueValidation checks every edited cell against
' help_array, which holds the last accepted values.
Imports DalnoMex
Imports SolnoLio

Public Class SpeedFanLevels
    Inherits cPlatinumTable


#Region "Fields"

    Private Const ARRAY_SIZE As Integer = 31
    ''' <summary>
    ''' Indexed (row 0 to 30, output 0 to 3); row 0 is transferred by CopyDataVer5 but never shown,
    ''' since grid rows 0 to 29 map to array rows 1 to 30.
    ''' </summary>
    Private speed_level(ARRAY_SIZE - 1, 3) As Byte
    Private dead_cell(3) As Boolean

#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Holds a reference to the Sys_VentilationLevels set
    ''' </summary>
    Private m_objSysVentilationLevels As Object

    ''' <summary>
    ''' Holds the first tunnel level
    ''' </summary>
    Private m_intFirstTunnelLevel As Integer
#End Region

#Region "Init"

    Public Sub New()

        'Set the relevant command number
        m_intTableCommandID = 68
        _ShowColumnsHeader = True
        enable_send_to = True
        ' The vent panel starts hidden; PrepareGridForDisplay turns it on only when a first tunnel
        ' level is known.
        m_boolShowVentPanel = False
    End Sub

    ''' <summary>
    ''' Init the table with the right preference
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Dim ObjectLoop As Integer
        Dim ObjectType As String

        ' Matches by runtime type name, so a later Sys_VentilationLevels object in the list
        ' replaces an earlier one and other types are ignored; the loop reads _RelatedObjects
        ' rather than the RelatedObjects parameter.
        For ObjectLoop = 0 To _RelatedObjects.Count - 1

            'Save the type of the current object
            ObjectType = _RelatedObjects(ObjectLoop).GetType.Name

            'Save the object in its relevant variable
            Select Case ObjectType

                Case "Sys_VentilationLevels" : m_objSysVentilationLevels = _RelatedObjects(ObjectLoop)

            End Select

        Next
    End Sub

#End Region

#Region "Copy data"

    ''' <summary>
    ''' Copy data from boards to structure
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Read late-bound through Object before the version check, so CopyData needs
        ' InitializeTable to have stored the object first; PrepareGridForDisplay later uses this
        ' value to color tunnel rows.
        m_intFirstTunnelLevel = m_objSysVentilationLevels.FirstTunnelLevel

        If Me.Table_Version = 5 Then
            CopyDataVer5(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        Dim data_index As Integer = 1


        Try
            ' All 31 x 4 = 124 bytes are handed over row by row (i outer, j inner), including row
            ' 0 and the columns of absent outputs, so the transfer does not depend on which
            ' outputs exist.
            For i = 0 To ARRAY_SIZE - 1
                For j = 0 To 3
                    Utilities.ElementConverterA(Me.conv_buf, speed_level(i, j), data_direction, data_index)
                Next
            Next
        Catch ex As Exception
            Throw
        End Try

    End Sub

#End Region

#Region "Display datagrid"

    ''' <summary>
    ''' Prepare dategridview columns - Adjust cells size
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Dim exist_col_counter As Integer
        Dim i As Integer, c As Integer

        Try
            dg_display.TheDataGrid.Visible = False

            ' Counts present outputs; with none the user is told and False is returned before any
            ' header is set, and the grid stays hidden on that path.
            For i = 0 To 3
                If AnalogExist(i + 1) Then
                    exist_col_counter += 1
                End If
            Next
            If exist_col_counter = 0 Then
                MessageBox.Show(Language("COMMON_Massage_Speed_Fan"))
                Return False
            End If

            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Level")

            c = 1
            ' c walks visible columns while i walks outputs, so with outputs {1, 3} column 1 is
            ' headed -1- and column 2 is headed -3-.
            For i = 0 To 3
                If AnalogExist(i + 1) Then
                    dg_display.TheDataGrid.Columns(c).HeaderText = "-" & (i + 1) & "-"
                    c += 1
                End If
            Next

            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnFormat(i) = "{0:0}"
            Next

            'Enable the Vent Panel and Tunnel helper
            If m_intFirstTunnelLevel > 0 Then
                ' The panel properties are created once and reused on later calls, so the tunnel
                ' helper text is set only when they are first created.
                If m_structVentPanelProperties Is Nothing Then
                    m_structVentPanelProperties = New VentPanelProperties
                    m_structVentPanelProperties.TunnelHelperString = Language("PP_TunnelLevel")
                End If
                m_structVentPanelProperties.ShowTunnelHelper = True
                m_boolShowVentPanel = True

                'Loop on all rows and change color of specific rows
                For c = 0 To m_intTableTotalRows - 1

                    ' Rows are zero-based but levels start at 1: with FirstTunnelLevel 20, rows 19
                    ' to 29 (levels 20 to 30) get a salmon header.
                    If c >= m_intFirstTunnelLevel - 1 Then
                        dg_display.TheDataGrid.Rows(c).HeaderCell.Style.BackColor = Color.LightSalmon
                    End If

                Next

            End If

            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.TheDataGrid.Visible = True
            Return True
        Catch ex As Exception
            'Error
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Grays every cell of grid column num and makes that column read-only; num is a grid column
    ''' index, not an output number.
    ''' </summary>
    Private Sub DisableColumn(ByVal num As Integer, ByRef dg_display As datagridDisplay)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            dg_display.TheDataGrid.Item(num, i).Style.BackColor = Color.LightGray
        Next
        dg_display.TheDataGrid.Columns(num).ReadOnly = True

    End Sub

#End Region

#Region "Set number of columns and rows"

    Public Overrides Sub SetRowsAndColsNum()

        If Me.Table_Version = 5 Then
            SetRowsAndColsNumVer5()
        End If

    End Sub

    Private Sub SetRowsAndColsNumVer5()

        Dim i As Integer

        'set num of visible columns
        m_intTableTotalColumns = 1
        ' One level column plus one per present output 1 to 4, giving 1 to 5 columns; rows stay
        ' fixed at 30 while the array holds 31.
        For i = 0 To 3
            If AnalogExist(i + 1) Then
                m_intTableTotalColumns += 1
            End If
        Next

        m_intTableTotalRows = 30
    End Sub

#End Region

#Region "Update datagrid"

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.Table_Version = 5 Then
            UpdateDataGridVer5(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer5(ByRef dg_table As datagridTable)
        Dim i As Integer, j As Integer, c As Integer
        Try
            For i = 0 To m_intTableTotalRows - 1

                ' Column 0 shows the level number i + 1, the same index used for speed_level.
                dg_table(i, 0) = i + 1

                c = 1
                For j = 0 To 3
                    If AnalogExist(j + 1) Then
                        ' Absent outputs are skipped without using up a grid column, matching the
                        ' header numbering in PrepareGridForDisplay.
                        dg_table(i, c) = speed_level(i + 1, j)
                        c += 1
                    End If
                Next

            Next i

            ' Snapshots the loaded grid into help_array so ValueValidation can restore a cell to
            ' its last accepted value.
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Linear search of m_arrayAnalogOutputs for the 1-based output number num.
    ''' </summary>
    Private Function AnalogExist(ByVal num As Integer) As Boolean

        Dim i As Integer

        For i = 0 To m_arrayAnalogOutputs.Length - 1
            If m_arrayAnalogOutputs(i) = num Then
                Return True
            End If
        Next

        Return False

    End Function

#End Region

#Region "Update struct"

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                               ByRef dg_display As datagridDisplay, _
                              Optional ByRef AbortTransmit As Boolean = False)
        If Me.Table_Version = 5 Then
            UpdateStructVer5(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer5(ByVal dg_table As datagridTable, _
                                 ByVal dg_display As datagridDisplay)

        Dim i As Integer, c As Integer, j As Integer

        Try
            For i = 0 To m_intTableTotalRows - 1
                c = 1
                For j = 0 To 3
                    If AnalogExist(j + 1) Then
                        ' Mirror of UpdateDataGridVer5: array columns of absent outputs and row 0
                        ' keep their previous values, and each cell is converted to Byte, which
                        ' values accepted by ValueValidation (0 to 100) fit.
                        speed_level(i + 1, j) = dg_table(i, c)
                        c += 1
                    End If
                Next
            Next
        Catch ex As Exception
            Throw
        End Try

    End Sub

#End Region

#Region "Cell validation"

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, _
                                          ByRef dg_table As datagridTable)

        If Me.Table_Version = 5 Then
            ValueValidationVer5(row_num, col_num, dg_table)
        End If
    End Sub

    Private Sub ValueValidationVer5(ByVal row_num As Integer, ByVal col_num As Integer, _
                                      ByRef dg_table As datagridTable)

        Dim strValue As String 'Use string for text box empty cell checking
        Dim MinValue As Object = 0
        Dim MaxValue As Object = 100
        Dim obj_value_holder As Object
        'Value validation

        obj_value_holder = dg_table(row_num, col_num)

        ' Empty input, non-numeric input and input failing Utilities.CheckMinus are silently
        ' reverted to help_array; only a value outside 0 to 100, as judged by
        ' Utilities.CheckMinMaxValue, shows a message before reverting. help_array changes only
        ' when the value passes every check.
        strValue = obj_value_holder.ToString

        If strValue = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        'Make sure that the value is numeric - legal.
        If Utilities.CheckMinus(obj_value_holder) = False Or _
                                IsNumeric(obj_value_holder) = False Then

            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        'Make sure that the value is in range.
        If Utilities.CheckMinMaxValue(obj_value_holder, MinValue, MaxValue) = False Then
            Utilities.ShowMinMaxMsg(Language("PB_Message5"), MinValue, MaxValue)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        'Accept the value
        help_array(row_num, col_num) = dg_table(row_num, col_num)

    End Sub

#End Region

End Class
