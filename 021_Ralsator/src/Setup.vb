' Holds a device's one-byte installation settings, moves them to and from the shared conv_buf in
' CopyData, and edits them through an 11-row, 2-column grid. The grid is built in stages:
' ConvertDataFromStructureToDataTable turns each byte into a language-key lookup,
' PrepareGridForDisplay turns most value cells into combo boxes, ValueValidation checks the one
' free-text row, and UpdateStruct writes the edits back into install_setup. InitializeTable must
' run before PrepareGridForDisplay and UpdateVariables, because both read
' m_objStaticPressureFailed, which only InitializeTable assigns. VentsModeForReceiveOnce reuses
' the same buffer mechanism to receive just three bytes.
Imports DalnoMex.Utilities
Imports DalnoMex
Imports SolnoLio

Public Class Setup : Inherits cPlatinumTable

#Region "Constructor"

    ''' <summary>
    ''' Fixed table identity; the subclass inherits these values unchanged.
    ''' </summary>
    Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 49
        Me._ShowColumnsHeader = False
        Me.m_strTableName = "Setup"
        Me.enable_send_to = True
    End Sub
#End Region
#Region "Variables"

#Region "Install I/O Defintion"

    ''' <summary>
    ''' The declaration order matches the order in which CopyData walks conv_buf, one byte per
    ''' field.
    ''' </summary>
    Protected Structure Setup_Struct
        Dim Vent_Mode As Byte
        Dim Language As Byte
        Dim Temp_Unit As Byte
        Dim Pressure_Unit As Byte
        Dim Growing_Zone As Byte
        Dim MinimumVent As Byte
        Dim C_Natural As Byte
        Dim C_Tunnel As Byte
        Dim History_Setup As Byte
        Dim Length_Unit As Byte
        Dim Capacity_unit As Byte
        Dim Weight_Unit As Byte
    End Structure

#End Region
    '########  Variables
    Protected install_setup As Setup_Struct
    ''' <summary>
    ''' Assigned only in InitializeTable, and only when a PressureCardFailedFlag is among the
    ''' related objects.
    ''' </summary>
    Private m_objStaticPressureFailed As PressureCardFailedFlag
#End Region
#Region "Properties"

    ''' <summary>
    ''' 0 means Fahrenheit; any other byte, such as 1 or 7, falls to Celsius.
    ''' </summary>
    Public ReadOnly Property TempUnitSetup() As TempUnits

        Get
            Select Case Me.install_setup.Temp_Unit
                Case 0
                    Return TempUnits.F
                Case Else
                    Return TempUnits.C

            End Select
        End Get
    End Property
    ''' <summary>
    ''' Bytes 0 to 5 map one to one. A larger byte leaves the Select without a Return, so the getter
    ''' yields the default value of PressureUnits.
    ''' </summary>
    Public ReadOnly Property PressUnitSetup() As PressureUnits

        Get
            Select Case Me.install_setup.Pressure_Unit
                Case 0
                    Return PressureUnits.MBAR
                Case 1
                    Return PressureUnits.PA
                Case 2
                    Return PressureUnits.PSI
                Case 3
                    Return PressureUnits.INH2O
                Case 4
                    Return PressureUnits.MMH2O
                Case 5
                    Return PressureUnits.PERCENT
            End Select
        End Get
    End Property
    ''' <summary>
    ''' 0 means kilograms; every other byte means pounds.
    ''' </summary>
    Public ReadOnly Property WeightUnitSetup() As WeightUnits

        Get
            Select Case Me.install_setup.Weight_Unit
                Case 0
                    Return WeightUnits.Kg
                Case Else
                    Return WeightUnits.LBS

            End Select
        End Get
    End Property
    ''' <summary>
    ''' 0 maps to L; every other byte maps to Q.
    ''' </summary>
    Public ReadOnly Property CapacityUnitSetup() As CapcityUnits

        Get
            Select Case Me.install_setup.Capacity_unit
                Case 0
                    Return CapcityUnits.L
                Case Else
                    Return CapcityUnits.Q

            End Select
        End Get
    End Property
    ''' <summary>
    ''' 0 maps to M; every other byte maps to F.
    ''' </summary>
    Public ReadOnly Property LengthUnitSetup() As LengthUnits

        Get
            Select Case Me.install_setup.Length_Unit
                Case 0
                    Return LengthUnits.M
                Case Else
                    Return LengthUnits.F

            End Select
        End Get
    End Property
    ''' <summary>
    ''' These four getters return the raw stored bytes without any mapping.
    ''' </summary>
    Public ReadOnly Property GrowingZones As Byte
        Get
            Return Me.install_setup.Growing_Zone
        End Get
    End Property
    Public ReadOnly Property Tunnel As Byte
        Get
            Return Me.install_setup.C_Tunnel
        End Get
    End Property
    Public ReadOnly Property NaturalVent As Byte
        Get
            Return Me.install_setup.C_Natural
        End Get
    End Property
    Public ReadOnly Property MinimumVent As Byte
        Get
            Return Me.install_setup.MinimumVent
        End Get
    End Property
#End Region
#Region "Methods"


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Related objects are matched by their simple runtime type name. If several match, the
        ' last one wins.
        For i As Integer = 0 To Me._RelatedObjects.Count - 1
            Select Case Me._RelatedObjects(i).GetType.Name
                Case "PressureCardFailedFlag" : Me.m_objStaticPressureFailed = Me._RelatedObjects(i)
            End Select
        Next
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' The buffer is read from position 1. Because the same ptr is threaded through every call,
        ' the order of these calls is the buffer layout, and moving one line shifts every later
        ' field.
        Dim ptr As Integer = 1

        ElementConverterA(conv_buf, Me.install_setup.Vent_Mode, data_direction, ptr)
        ElementConverterA(conv_buf, Me.install_setup.Language, data_direction, ptr)
        ElementConverterA(conv_buf, Me.install_setup.Temp_Unit, data_direction, ptr)
        ElementConverterA(conv_buf, Me.install_setup.Pressure_Unit, data_direction, ptr)
        ElementConverterA(conv_buf, Me.install_setup.Growing_Zone, data_direction, ptr)
        ElementConverterA(conv_buf, Me.install_setup.MinimumVent, data_direction, ptr)
        ElementConverterA(conv_buf, Me.install_setup.C_Natural, data_direction, ptr)
        ElementConverterA(conv_buf, Me.install_setup.C_Tunnel, data_direction, ptr)
        ElementConverterA(conv_buf, Me.install_setup.History_Setup, data_direction, ptr)
        ElementConverterA(conv_buf, Me.install_setup.Length_Unit, data_direction, ptr)
        ElementConverterA(conv_buf, Me.install_setup.Capacity_unit, data_direction, ptr)
        ElementConverterA(conv_buf, Me.install_setup.Weight_Unit, data_direction, ptr)

        ' Runs in both directions, so m_enumVentMode always ends up equal to the stored vent mode.
        Me.m_enumVentMode = Me.install_setup.Vent_Mode
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' Column 0 holds the row labels. Row 6 (growing zone) is the only value cell left as plain
        ' text and is checked in ValueValidation.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(4, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(5, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(8, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(9, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(10, 1) = New DataGridViewComboBoxCell

        ' Vent mode is shown but cannot be edited; UpdateStruct never reads row 0 back.
        dg_display.TheDataGrid.Rows(0).Cells(1).ReadOnly = True
        dg_display.TheDataGrid.Rows(0).Cells(1).Style.BackColor = Drawing.Color.LightGray

        ' The unit and yes/no rows all take their entries from the same index range. The index is
        ' appended to a language key, so index 0 looks up "PP_Yes_No0".
        For i As Integer = TempUnits.C To TempUnits.F
            dg_display.ComboCellList(1, 1) = Me.Language("PP_Temp_Unit" & i)
            dg_display.ComboCellList(3, 1) = Me.Language("PP_Capacity_Unit" & i)
            dg_display.ComboCellList(4, 1) = Me.Language("PP_Length_Unit" & i)
            dg_display.ComboCellList(5, 1) = Me.Language("PP_Weight_Unit" & i)
            dg_display.ComboCellList(7, 1) = Me.Language("PP_Yes_No" & i)
            dg_display.ComboCellList(8, 1) = Me.Language("PP_Yes_No" & i)
            dg_display.ComboCellList(9, 1) = Me.Language("PP_Yes_No" & i)
        Next
        Dim p_unit As PressureUnits = PressureUnits.MMH2O
        ' The pressure list normally stops at MMH2O and gains PERCENT only while the pressure card
        ' is flagged as failed.
        If (Me.m_objStaticPressureFailed.PressureCardFailed = YES_NO.YES) Then p_unit = PressureUnits.PERCENT
        For i As Integer = PressureUnits.MBAR To p_unit
            dg_display.ComboCellList(2, 1) = Me.Language("PP_Pressure_Unit" & i)
        Next

        ' The history row offers thirteen choices, keys "PP_Install_Setup_His_Res0" through
        ' "PP_Install_Setup_His_Res12".
        For i As Integer = 0 To 12
            dg_display.ComboCellList(10, 1) = Me.Language("PP_Install_Setup_His_Res" & i)
        Next
        Return True


    End Function
    Public Overrides Sub SetRowsAndColsNum()
        ' Eleven rows cover every struct field except Language, which is carried in the buffer but
        ' never shown.
        Me.m_intTableTotalColumns = 2
        Me.m_intTableTotalRows = 11
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer

        For i = 0 To Me.m_intTableTotalRows - 1
            ' Label keys are one-based, for example row 0 reads "PP_Instl_Setup1".
            dg_table.AddData(Language("PP_Instl_Setup" & (i + 1)), i, 0)
        Next
        ' Each byte is appended to its key, so a Temp_Unit of 1 displays the text of
        ' "PP_Temp_Unit1". The row order here must match the combo rows set up in
        ' PrepareGridForDisplay.
        dg_table.AddData(Language("PP_Vent_Mode" & Me.install_setup.Vent_Mode), 0, 1)
        dg_table.AddData(Language("PP_Temp_Unit" & Me.install_setup.Temp_Unit), 1, 1)
        dg_table.AddData(Language("PP_Pressure_Unit" & Me.install_setup.Pressure_Unit), 2, 1)
        dg_table.AddData(Language("PP_Capacity_Unit" & Me.install_setup.Capacity_unit), 3, 1)
        dg_table.AddData(Language("PP_Length_Unit" & Me.install_setup.Length_Unit), 4, 1)
        dg_table.AddData(Language("PP_Weight_Unit" & Me.install_setup.Weight_Unit), 5, 1)
        ' The growing zone is written as a number rather than looked up, because it is edited as
        ' free text.
        dg_table.AddData(Me.install_setup.Growing_Zone, 6, 1)
        dg_table.AddData(Language("PP_Yes_No" & Me.install_setup.MinimumVent), 7, 1)
        dg_table.AddData(Language("PP_Yes_No" & Me.install_setup.C_Natural), 8, 1)
        dg_table.AddData(Language("PP_Yes_No" & Me.install_setup.C_Tunnel), 9, 1)
        dg_table.AddData(Language("PP_Install_Setup_His_Res" & Me.install_setup.History_Setup), 10, 1)
        ' Called after every cell is filled, so it sees the final table.
        UpdateHelpArray(dg_table)

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Combo rows are read from dg_display, while the text row 6 is read from dg_table.
        ' Vent_Mode and Language are not touched, so they keep the values last received.
        Me.install_setup.Temp_Unit = dg_display(1, 1)
        Me.install_setup.Pressure_Unit = dg_display(2, 1)
        Me.install_setup.Capacity_unit = dg_display(3, 1)
        Me.install_setup.Length_Unit = dg_display(4, 1)
        Me.install_setup.Weight_Unit = dg_display(5, 1)
        Me.install_setup.Growing_Zone = dg_table(6, 1)
        Me.install_setup.MinimumVent = dg_display(7, 1)
        Me.install_setup.C_Natural = dg_display(8, 1)
        Me.install_setup.C_Tunnel = dg_display(9, 1)
        Me.install_setup.History_Setup = dg_display(10, 1)

    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim val As Object = dg_table(row_num, col_num)
        ' Only row 6 is validated; every other row returns at once.
        Select Case row_num
            Case 6
                ' A value that fails CheckMinus or is non-numeric is replaced by the value in
                ' help_array, without any message.
                If (Not CheckMinus(val) Or Not IsNumeric(val)) Then
                    dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
                    Return
                End If
                min_value = 1
                max_value = 4
            Case Else
                Return
        End Select
        ' With limits 1 to 4, entering 5 shows the range message and restores the value in
        ' help_array. Entering 3 is kept and becomes the new fallback in help_array.
        If (Not CheckMinMaxValue(val, min_value, max_value)) Then
            ShowMinMaxMsg(Me.Language("PP_Message5"), min_value, max_value)
            dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
        Else
            Me.help_array(row_num, col_num) = val
        End If
    End Sub

    Public Function ToArray() As String()
        ' Returns four strings in a fixed order: vent mode, growing zone, natural vent, tunnel.
        Return {CStr(Me.install_setup.Vent_Mode), CStr(Me.install_setup.Growing_Zone), CStr(Me.install_setup.C_Natural), CStr(Me.install_setup.C_Tunnel)}
    End Function
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        ' Consumers depend on this position order, which differs from the struct order. Eleven
        ' entries are added, with the pressure-card flag last, so m_objStaticPressureFailed must
        ' already be set.
        VariablesList.Add(Me.install_setup.Temp_Unit)
        VariablesList.Add(Me.install_setup.Weight_Unit)
        VariablesList.Add(Me.install_setup.Pressure_Unit)
        VariablesList.Add(Me.install_setup.Capacity_unit)
        VariablesList.Add(Me.install_setup.Length_Unit)
        VariablesList.Add(Me.install_setup.Growing_Zone)
        VariablesList.Add(Me.install_setup.MinimumVent)
        VariablesList.Add(Me.install_setup.C_Natural)
        VariablesList.Add(Me.install_setup.C_Tunnel)
        VariablesList.Add(Me.install_setup.Vent_Mode)
        VariablesList.Add(Me.m_objStaticPressureFailed.PressureCardFailed)

    End Sub

#End Region

End Class

Public Class VentsModeForReceiveOnce : Inherits Setup
#Region "Methods"

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UInt16) As Boolean
        ' Ignores the offset it is given and always passes the fixed arguments 3 and 5 to the base
        ' read.
        Return MyBase.ReadData(Primary, 3, 5)
    End Function

    ''' <summary>
    ''' Reads three consecutive bytes from position 1 through a single temporary. The first goes to
    ''' minimum ventilation, the second to natural ventilation, and the third to the stored tunnel
    ''' byte. The rest of install_setup is left as it was.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim ptr As Integer = 1
        Dim temp As Byte

        ElementConverterA(Me.conv_buf, temp, data_direction, ptr)
        Me.m_enumMinimumVentilation = temp
        ElementConverterA(Me.conv_buf, temp, data_direction, ptr)
        Me.m_enumNaturalVentilation = temp
        ElementConverterA(Me.conv_buf, temp, data_direction, ptr)
        Me.install_setup.C_Tunnel = temp

    End Sub

#End Region
End Class
