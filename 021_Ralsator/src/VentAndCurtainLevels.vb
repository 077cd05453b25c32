' Edits a 31 by 6 byte table of per-level positions: array columns 0 to 3 are four curtain
' percentages, column 4 a tunnel minimum position and column 5 a vent minimum position.
' InitializeTable stores the Setup, Sys_StaticPressure and Sys_VentilationLevels objects found
' among the related objects. SetRowsAndColsNumVer3 then uses the Setup and static pressure
' settings to decide which of these groups get grid columns and where, recording the positions in
' _MinPosTunnelColumnNumber and _MinPosVentColumnNumber, or -1 when hidden. CopyData moves the
' whole array through conv_buf, and the display, fill, struct-update and validation steps all
' follow the column positions chosen there, acting only for table version 3.
Imports DalnoMex
Imports SolnoLio

Public Class VentAndCurtainLevels
    Inherits cPlatinumTable

    Private _Setup As Setup
    Private _Sys_StaticPressure As Sys_StaticPressure

#Region "Fields"
    ''' <summary>
    ''' Holds a reference to the Sys_VentilationLevels set
    ''' </summary>
    Private m_objSysVentilationLevels As Object

    ''' <summary>
    ''' Table size
    ''' </summary>
    Private Const ARRAY_SIZE As Integer = 31
    ''' <summary>
    ''' Array columns: 0 to 3 are curtains 1 to 4, 4 is the tunnel minimum position and 5 is the
    ''' vent minimum position; rows 1 to 30 are the levels shown, and row 0 is only transferred.
    ''' </summary>
    Private Const MAX_COLS As Integer = 6
    ''' <summary>
    ''' Holds the duct values
    ''' </summary>
    Private vc_levels(ARRAY_SIZE - 1, MAX_COLS - 1) As Byte
    ''' <summary>
    ''' Flag values compared with the Setup fields NaturalVent, Tunnel and MinimumVent.
    ''' </summary>
    Private Const YES As Byte = 1
    Private Const NO As Byte = 0

    ''' <summary>
    ''' Grid column indexes for array columns 4 and 5, or -1 when that group is not shown;
    ''' SetRowsAndColsNumVer3 resets and sets them.
    ''' </summary>
    Private _MinPosVentColumnNumber As Integer = -1
    Private _MinPosTunnelColumnNumber As Integer = -1


    ''' <summary>
    ''' Holds the first tunnel level
    ''' </summary>
    Private m_intFirstTunnelLevel As Integer

#End Region

#Region "Initialization"

    Public Sub New()

        'Set the relevant command number
        m_intTableCommandID = 55
        _ShowColumnsHeader = True
        enable_send_to = True
        ' The vent panel is shown from the start; DisplayDataGridVer3 enables its tunnel helper
        ' only when a first tunnel level is known.
        m_boolShowVentPanel = True

    End Sub

    ''' <summary>
    ''' Init the table with the right preference
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Dim ObjectLoop As Integer
        Dim ObjectType As String

        ' Matches each related object by runtime type name, so a later object of the same type
        ' replaces an earlier one; SetRowsAndColsNumVer3 dereferences _Setup and
        ' _Sys_StaticPressure, so both must have been found here before it runs.
        For ObjectLoop = 0 To _RelatedObjects.Count - 1

            'Save the type of the current object
            ObjectType = _RelatedObjects(ObjectLoop).GetType.Name

            'Save the object in its relevant variable
            Select Case ObjectType

                Case "Setup" : _Setup = DirectCast(_RelatedObjects(ObjectLoop), Setup)
                Case "Sys_StaticPressure" : _Sys_StaticPressure = DirectCast(_RelatedObjects(ObjectLoop), Sys_StaticPressure)
                Case "Sys_VentilationLevels" : m_objSysVentilationLevels = _RelatedObjects(ObjectLoop)
            End Select
        Next


        ' Writes into m_structVentPanelProperties directly, with no creation step here, so that
        ' object must already exist when InitializeTable runs.
        m_structVentPanelProperties.TunnelHelperString = Language("PP_TunnelLevel")

    End Sub

#End Region

#Region "Copy data"

    ''' <summary>
    ''' Copy data from boards to structure
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)


        ' Read late-bound before the version check and used by DisplayDataGridVer3 for row
        ' coloring, so CopyData has to run after InitializeTable and before the grid is prepared.
        m_intFirstTunnelLevel = m_objSysVentilationLevels.FirstTunnelLevel

        If Me.Table_Version = 3 Then
            CopyDataVer3(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer3(ByVal data_direction As DataDirection)
        Dim data_index As Integer = 1

        Try
            ' All 31 x 6 = 186 bytes go through the converter row by row, whichever columns are
            ' shown.
            For rowloop = 0 To ARRAY_SIZE - 1
                For counterloop = 0 To MAX_COLS - 1
                    Utilities.ElementConverterA(Me.conv_buf, vc_levels(rowloop, counterloop), data_direction, data_index)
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

        ' Any table version other than 3 reports failure without touching the grid.
        If Me.Table_Version = 3 Then
            Return DisplayDataGridVer3(dg_display)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Display grid for Table_Version = 3
    ''' </summary>
    Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean

        Try
            dg_display.TheDataGrid.Visible = False

            ' A single column means only the level column would show; the user is told and False
            ' is returned with the grid still hidden.
            If m_intTableTotalColumns = 1 Then
                MessageBox.Show(Language("Massage_No_Var_Fan"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnFormat(i) = "{0:0}"
            Next

            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Level")
            ' Column 0 holds level numbers; it is read-only and frozen so it stays in view when
            ' the value columns scroll sideways.
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 2

            ' More than three columns occurs only in natural vent mode, which has at least 5
            ' columns, and there grid columns 1 to 4 are the curtains.
            If m_intTableTotalColumns > 3 Then
                For counterloop = 1 To 4
                    dg_display.TheDataGrid.Columns(counterloop).HeaderText = Language("PP_Curtain") & counterloop & " %"
                Next
            End If
            ' Headers of the minimum position columns follow the indexes chosen in
            ' SetRowsAndColsNumVer3 and are set after the curtain headers.
            If _MinPosTunnelColumnNumber <> -1 Then
                dg_display.TheDataGrid.Columns(_MinPosTunnelColumnNumber).HeaderText = Language("CurtainSetupTunnel")
            End If
            If _MinPosVentColumnNumber <> -1 Then
                dg_display.TheDataGrid.Columns(_MinPosVentColumnNumber).HeaderText = Language("CurtainSetupVent")
            End If

            'Loop on all rows and change color of specific rows
            If m_intFirstTunnelLevel > 0 Then
                m_structVentPanelProperties.ShowTunnelHelper = True

                For rowloop = 0 To m_intTableTotalRows - 1

                    ' With FirstTunnelLevel 20, rows 19 to 29 (levels 20 to 30) get a salmon
                    ' header.
                    If rowloop >= m_intFirstTunnelLevel - 1 Then
                        dg_display.TheDataGrid.Rows(rowloop).HeaderCell.Style.BackColor = Color.LightSalmon
                    End If
                Next
            End If

            dg_display.TheDataGrid.Visible = True
            Return True
        Catch ex As Exception
            'Error
            MessageBox.Show(ex.Message, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

#End Region

#Region "Set number of columns and rows"

    Public Overrides Sub SetRowsAndColsNum()

        If Me.Table_Version = 3 Then
            SetRowsAndColsNumVer3()
        End If


    End Sub

    ''' <summary>
    ''' Set row and col for Table_Version = 3
    ''' </summary>
    Private Sub SetRowsAndColsNumVer3()
        Try
            Dim Curtain As Boolean
            Curtain = True
            'Columns
            m_intTableTotalRows = 30
            m_intTableTotalColumns = 1
            _MinPosTunnelColumnNumber = -1
            _MinPosVentColumnNumber = -1

            'Check whether the Natural Vent radio is checked
            If _Setup.NaturalVent = NO Then 'Not Natural ventilation mode

                ' Outside natural mode the layout starts as the level column plus the tunnel
                ' minimum position in column 1, so at most 3 columns result and curtain columns
                ' never appear.
                m_intTableTotalColumns += 1 'setup
                _MinPosTunnelColumnNumber = 1 'setup
                'If the system mode is neither tunnel nor side mode
                If _Setup.Tunnel = NO And _Sys_StaticPressure.SideVent = SIDE_VENT.Disable Then
                    ' With neither tunnel nor side vent enabled, the tunnel column is removed and
                    ' both indexes go back to -1.
                    _MinPosTunnelColumnNumber = -1
                    _MinPosVentColumnNumber = -1
                    m_intTableTotalColumns -= 1

                End If

                'Check whether the min position is non active
                If _Setup.MinimumVent = YES And _Sys_StaticPressure.SideVent = SIDE_VENT.Disable Then
                    'If the Min Pos Vent isn't active - don't enable the next select
                    m_intTableTotalColumns += 1 'min_pos
                    ' The vent column is appended last: with tunnel on, side vent disabled and
                    ' minimum vent YES this gives 3 columns, tunnel at 1 and vent at 2; with
                    ' tunnel off instead it gives 2 columns and vent at 1.
                    _MinPosVentColumnNumber = m_intTableTotalColumns - 1
                End If
            Else            'Natural Vent Mode
                ' Natural mode adds four curtain columns and puts the tunnel minimum position at
                ' column 5, giving 6 columns.
                m_intTableTotalColumns += 5 'setup
                _MinPosTunnelColumnNumber = 5
                If _Setup.Tunnel = NO And _Sys_StaticPressure.SideVent = SIDE_VENT.Disable Then
                    _MinPosTunnelColumnNumber = -1
                    m_intTableTotalColumns -= 1
                End If
                'Check whether the min position is non active
                If _Setup.MinimumVent = YES And _Sys_StaticPressure.SideVent = SIDE_VENT.Disable Then
                    'If the Min Pos Vent isn't active - don't enable the next select
                    m_intTableTotalColumns += 1 'min_pos
                    ' With tunnel on, side vent disabled and minimum vent YES the result is 7
                    ' columns, tunnel at 5 and vent at 6; with tunnel off, 6 columns and vent
                    ' takes column 5.
                    _MinPosVentColumnNumber = m_intTableTotalColumns - 1
                End If
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

#End Region

#Region "Update datagrid"

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.Table_Version = 3 Then
            UpdateDataGridVer3(dg_table)
        End If
    End Sub

    ''' <summary>
    ''' UpdateDataGrid method for table_version = 3 
    ''' </summary>
    Private Sub UpdateDataGridVer3(ByRef dg_table As datagridTable)
        Dim col As Integer
        Dim row As Integer
        ' Returns early when no column count has been set yet; after SetRowsAndColsNumVer3 the
        ' count is at least 1.
        If m_intTableTotalColumns = 0 Then
            Exit Sub
        End If

        Try
            '#8268
            If m_intTableTotalColumns > 3 Then
                For row = 0 To m_intTableTotalRows - 1
                    For col = 0 To 3
                        ' Grid row r shows array row r + 1; curtains fill grid columns 1 to 4 from
                        ' array columns 0 to 3.
                        dg_table(row, col + 1) = vc_levels(row + 1, col)
                    Next
                Next row
            End If

            If _MinPosTunnelColumnNumber <> -1 Then
                For row = 0 To m_intTableTotalRows - 1
                    dg_table(row, _MinPosTunnelColumnNumber) = vc_levels(row + 1, 4)
                Next
            End If
            If _MinPosVentColumnNumber <> -1 Then
                For row = 0 To m_intTableTotalRows - 1
                    dg_table(row, _MinPosVentColumnNumber) = vc_levels(row + 1, 5)
                Next
            End If
            ' The level numbers 1 to 30 in column 0 are written after the value columns.
            For row = 0 To m_intTableTotalRows - 1
                dg_table(row, 0) = row + 1
            Next


            ' help_array receives the loaded values, the baseline ValueValidation restores from.
            UpdateHelpArray(dg_table)

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Update struct"

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                               ByRef dg_display As datagridDisplay, _
                              Optional ByRef AbortTransmit As Boolean = False)
        If Me.Table_Version = 3 Then
            UpdateStructVer3(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' Update struct for Table_Version = 3
    ''' </summary>
    Private Sub UpdateStructVer3(ByVal dg_table As datagridTable, _
                                 ByVal dg_display As datagridDisplay)

        Dim row As Integer, col As Integer

        Try
            If m_intTableTotalColumns > 3 Then
                For row = 0 To m_intTableTotalRows - 1
                    For col = 1 To 4
                        ' Inverse of UpdateDataGridVer3: only shown groups are written back, so
                        ' array columns of hidden groups and row 0 keep their previous values.
                        vc_levels(row + 1, col - 1) = dg_table(row, col)
                    Next
                Next
            End If


            If _MinPosTunnelColumnNumber <> -1 Then
                For row = 0 To m_intTableTotalRows - 1
                    vc_levels(row + 1, 4) = dg_table(row, _MinPosTunnelColumnNumber)
                Next
            End If

            If _MinPosVentColumnNumber <> -1 Then
                For row = 0 To m_intTableTotalRows - 1
                    vc_levels(row + 1, 5) = dg_table(row, _MinPosVentColumnNumber)
                Next
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

#End Region

#Region "Cell validation"

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, _
                                         ByRef dg_table As datagridTable)

        If Me.Table_Version = 3 Then
            ValueValidationVer3(row_num, col_num, dg_table)
        End If


    End Sub

    ''' <summary>
    ''' Validate value for Table_Version = 3
    ''' </summary>
    Private Sub ValueValidationVer3(ByVal row_num As Integer, ByVal col_num As Integer, _
                                    ByRef dg_table As datagridTable)

        Dim obj_value As Object
        Dim MinValue As Object = 0
        Dim MaxValue As Object = 100
        Dim strValue As String

        obj_value = dg_table(row_num, col_num)

        strValue = obj_value.ToString

        Try
            ' Rejected input is reverted to help_array: empty input, non-numeric input and input
            ' failing Utilities.CheckMinus silently, and a value outside 0 to 100 after a range
            ' message; only a value that passes all three checks becomes the new help_array entry.
            If strValue = "" Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

            If Utilities.CheckMinus(obj_value) = False Or _
                                    IsNumeric(obj_value) = False Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

            If Utilities.CheckMinMaxValue(obj_value, MinValue, MaxValue) = False Then
                Utilities.ShowMinMaxMsg(Language("PB_Message5"), MinValue, MaxValue)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            Else
                help_array(row_num, col_num) = dg_table(row_num, col_num)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region


End Class
