' Holds the installation setup table, a set of one-byte settings for measurement units, zone and
' station counts, ventilation options and history resolution. CopyData converts the bytes and then
' refreshes the derived unit fields. The grid has 12 rows: combo choices are built from language
' entries keyed by each stored code, and two rows are numeric and checked by ValueValidation.
' UpdateStruct reads the display back into the record. The read-only properties and
' UpdateVariables pass these settings to other parts of the program.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio


Public Class Setup
    Inherits cPlatinumTable

    ''' <summary>
    ''' Each field is one byte in the buffer and is edited in a fixed grid row. The rows are 0
    ''' Measure, 1 Pressure_Unit, 2 Capacity_Unit, 3 Length_Unit, 4 Weight_Unit, 5 Speed_Unit, 6
    ''' Growth_Cisons, 7 Weather_Station, 8 Power, 9 Natural, 10 Tunnel_Level and 11 History_Res.
    ''' </summary>
    Private install_setup As Setup_Struct
    Private m_objStaticPressureFailed As PressureCardFailedFlag

    ''' <summary>
    ''' Command 59 identifies this table. The grid has no column header, and enable_send_to is
    ''' switched on.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 59
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public ReadOnly Property GrowingZones() As Byte
        Get
            Return install_setup.Growth_Cisons
        End Get
    End Property

    Public ReadOnly Property Tunnel() As Byte
        Get
            Return install_setup.Tunnel_Level
        End Get
    End Property

    Public ReadOnly Property NaturalVent() As Byte
        Get
            Return install_setup.Natural
        End Get
    End Property

    ''' <summary>
    ''' Reads the Power field, the same byte edited as a yes/no choice in row 8.
    ''' </summary>
    Public ReadOnly Property MinimumVent() As Byte
        Get
            Return install_setup.Power
        End Get
    End Property

    Public ReadOnly Property WeatherStation() As Byte
        Get
            Return install_setup.Weather_Station
        End Get
    End Property

    ''' <summary>
    ''' Keeps the related table whose runtime type name is PressureCardFailedFlag. Other related
    ''' objects are ignored.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i = 0 To CType(_RelatedObjects, List(Of Object)).Count - 1
            Dim str_class_name As String = CType(_RelatedObjects, List(Of Object)).Item(i).GetType.Name

            Select Case str_class_name
                Case "PressureCardFailedFlag"
                    m_objStaticPressureFailed = CType(_RelatedObjects, List(Of Object)).Item(i)
            End Select
        Next

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If MyBase.Table_Version = 6 Then    'x.53
            CopyDataVer6(data_direction)
        End If

    End Sub

#Region "copy data"

    ''' <summary>
    ''' The 13 fields are converted in this exact order, one byte each, so the sequence must match
    ''' the buffer layout.
    ''' </summary>
    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)     '.27 - x.53
        Dim len As Integer = 1

        ElementConverter(conv_buf, install_setup.Language, data_direction, len, IsBigEndian)
        ElementConverter(conv_buf, install_setup.Measure, data_direction, len, IsBigEndian)
        ElementConverter(conv_buf, install_setup.Pressure_Unit, data_direction, len, IsBigEndian)
        ElementConverter(conv_buf, install_setup.Growth_Cisons, data_direction, len, IsBigEndian)
        ElementConverter(conv_buf, install_setup.Power, data_direction, len, IsBigEndian)
        ElementConverter(conv_buf, install_setup.Natural, data_direction, len, IsBigEndian)
        ElementConverter(conv_buf, install_setup.Tunnel_Level, data_direction, len, IsBigEndian)
        ElementConverter(conv_buf, install_setup.History_Res, data_direction, len, IsBigEndian)
        ElementConverter(conv_buf, install_setup.Length_Unit, data_direction, len, IsBigEndian)
        ElementConverter(conv_buf, install_setup.Capacity_Unit, data_direction, len, IsBigEndian)
        ElementConverter(conv_buf, install_setup.Speed_Unit, data_direction, len, IsBigEndian)
        ElementConverter(conv_buf, install_setup.Weight_Unit, data_direction, len, IsBigEndian)
        ElementConverter(conv_buf, install_setup.Weather_Station, data_direction, len, IsBigEndian)

        ' The derived unit fields are recomputed after every copy, in either direction, so they
        ' always reflect the record just converted.
        temp_unit = CType(install_setup.Measure, DalnoMex.TempUnits)
        ' Only code 1 selects cubic feet, so 0, 2 or any other value selects cubic meters.
        If install_setup.Capacity_Unit = 1 Then
            capacity_unit = CapcityUnits.CUBICFT
        Else
            capacity_unit = CapcityUnits.CUBICMT
        End If
        ' Only code 0 selects feet; any nonzero code selects centimeters.
        If install_setup.Length_Unit = 0 Then
            length_unit = LengthUnits.FT
        Else
            length_unit = LengthUnits.CM
        End If
        _PressureUnit = CType(install_setup.Pressure_Unit, PressureUnits)
        speed_unit = CType(install_setup.Speed_Unit, SpeedUnits)
        weight_unit = CType(install_setup.Weight_Unit, WeightUnits)

    End Sub

#End Region

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If MyBase.Table_Version = 6 Then
            Return DisplayDataGridVer6(dg_display)
        Else
        End If
    End Function

    Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean      '.27 - x.53

        ' Column 0 holds labels and is locked. Rows 6 and 7 get no combo and stay free-text cells,
        ' which ValueValidation checks.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Define necesery combo cell and its list of values

        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(4, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(5, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(8, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(9, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(10, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(11, 1) = New DataGridViewComboBoxCell

        ' Each pass supplies entry j of the language list to that row's combo, so the loop bounds
        ' set the choice counts. Rows 0, 2, 3, 4, 8, 9 and 10 get two choices, speed gets three,
        ' pressure gets six and history resolution gets thirteen.
        For j = 0 To 1
            dg_display.ComboCellList(0, 1) = Language.Item("PPE_Temp_Combo" & j)
            dg_display.ComboCellList(2, 1) = Language.Item("PPE_Fan_Air_Combo" & j)
            dg_display.ComboCellList(3, 1) = Language.Item("PPE_Length_Combo" & j)
            dg_display.ComboCellList(4, 1) = Language.Item("PPE_Scale_Set_Weight_Combo" & j)
            dg_display.ComboCellList(8, 1) = Language.Item("PPE_Combo_Yes_No" & j)
            dg_display.ComboCellList(9, 1) = Language.Item("PPE_Combo_Yes_No" & j)
            dg_display.ComboCellList(10, 1) = Language.Item("PPE_Combo_Yes_No" & j)
        Next

        For k = 0 To 2
            dg_display.ComboCellList(5, 1) = Language.Item("PPE_Speed_Combo" & k)
        Next

        For k = 0 To 5
            dg_display.ComboCellList(1, 1) = Language.Item("PPE_Pressure_Unit_Combo" & k)
        Next

        For k = 0 To 12
            dg_display.ComboCellList(11, 1) = Language.Item("PPE_His_Res_Combo" & k)
        Next

        Return True
    End Function

    '--- See if there is a need to Add / Remove rows\cols ------------------------------------------

    Public Overrides Sub SetRowsAndColsNum()

        If MyBase.Table_Version = 6 Then        'x.53
            m_intTableTotalColumns = 2
            ' Twelve setting rows, each with a label column and a value column.
            m_intTableTotalRows = 12
        End If

    End Sub

    ' --- Convert data from the structure to the datatable ---

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 6 Then
            UpdateDataGridVer6(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)    'x.53
        Dim index As Integer

        For index = 0 To (m_intTableTotalRows - 1)
            ' Labels come from PPE_Instal_Setup0 to PPE_Instal_Setup11, in the same row order as
            ' the values below.
            dg_table.AddData(Language.Item("PPE_Instal_Setup" & CStr(index)), index, 0)
        Next
        ' A combo row shows the language entry whose key ends in the stored code. For example,
        ' Speed_Unit 2 shows PPE_Speed_Combo2.
        dg_table.Item(0, 1) = Language.Item("PPE_Temp_Combo" & install_setup.Measure)
        dg_table.Item(1, 1) = Language.Item("PPE_Pressure_Unit_Combo" & install_setup.Pressure_Unit)
        dg_table.Item(2, 1) = Language.Item("PPE_Fan_Air_Combo" & install_setup.Capacity_Unit)
        dg_table.Item(3, 1) = Language.Item("PPE_Length_Combo" & install_setup.Length_Unit)
        dg_table.Item(4, 1) = Language.Item("PPE_Scale_Set_Weight_Combo" & install_setup.Weight_Unit)
        dg_table.Item(5, 1) = Language.Item("PPE_Speed_Combo" & install_setup.Speed_Unit)
        ' The zone count and weather station count are shown as raw numbers.
        dg_table.Item(6, 1) = install_setup.Growth_Cisons
        dg_table.Item(7, 1) = install_setup.Weather_Station
        dg_table.Item(8, 1) = Language.Item("PPE_Combo_Yes_No" & install_setup.Power)
        dg_table.Item(9, 1) = Language.Item("PPE_Combo_Yes_No" & install_setup.Natural)
        dg_table.Item(10, 1) = Language.Item("PPE_Combo_Yes_No" & install_setup.Tunnel_Level)
        dg_table.Item(11, 1) = Language.Item("PPE_His_Res_Combo" & install_setup.History_Res)

        ' This runs after all values are written, because ValueValidation treats help_array as the
        ' last accepted value to restore.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    ' --- Update the global structure from the data grid ---

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If MyBase.Table_Version = 6 Then
            UpdateStructVer6(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)    'x.53
        ' Values are read from the display rather than dg_table, in the same row order used to
        ' fill the grid.
        install_setup.Measure = dg_display.Item(0, 1)
        install_setup.Pressure_Unit = dg_display.Item(1, 1)
        install_setup.Capacity_Unit = dg_display.Item(2, 1)
        install_setup.Length_Unit = dg_display.Item(3, 1)
        install_setup.Weight_Unit = dg_display.Item(4, 1)
        install_setup.Speed_Unit = dg_display.Item(5, 1)
        install_setup.Growth_Cisons = dg_display.Item(6, 1)
        install_setup.Weather_Station = dg_display.Item(7, 1)
        install_setup.Power = dg_display.Item(8, 1)
        install_setup.Natural = dg_display.Item(9, 1)
        install_setup.Tunnel_Level = dg_display.Item(10, 1)
        install_setup.History_Res = dg_display.Item(11, 1)

    End Sub

    ' --- Validate  Values ---

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ' Only rows 6 and 7 are checked; every other row returns without a change.
        Dim lower_limit As Object = 0
        Dim upper_limit As Object = 0
        Dim current_value As Object = dg_table.Item(row_num, col_num)

        Select Case row_num
            Case 6
                ' Input that is not numeric or is rejected by CheckMinus silently reverts to the
                ' last accepted value, with no range message.
                If CheckMinus(current_value) = False Or Not IsNumeric(current_value) Then
                    dg_table.Item(row_num, col_num) = CType(help_array(row_num, col_num), Object)
                    Return
                Else
                    ' Growing zones must be 1 to 4, while the weather station row allows 0 to 4.
                    lower_limit = 1
                    upper_limit = 4
                End If

            Case 7
                If CheckMinus(current_value) = False Or Not IsNumeric(current_value) Then
                    dg_table.Item(row_num, col_num) = CType(help_array(row_num, col_num), Object)
                    Return
                Else
                    lower_limit = 0
                    upper_limit = 4
                End If
            Case Else
                Return
        End Select

        ' Out of range, the range is shown and the cell reverts. For example, 5 in row 6 reports 1
        ' to 4 and restores the old value. A value in range becomes the new value to restore.
        If CheckMinMaxValue(current_value, lower_limit, upper_limit) = False Then   'x.25
            ShowMinMaxMsg(Language.Item("PPE_Message3"), lower_limit, upper_limit)
            dg_table.Item(row_num, col_num) = CType(help_array(row_num, col_num), Object)
        Else
            help_array(row_num, col_num) = current_value
        End If

    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        ' Appends nine values in a fixed order: temperature, weight, pressure, capacity, speed,
        ' length, weather station, growing zones and the pressure card flag.
        VariablesList.Add(CType(install_setup.Measure, Object))
        VariablesList.Add(CType(install_setup.Weight_Unit, Object))
        VariablesList.Add(CType(install_setup.Pressure_Unit, Object))
        VariablesList.Add(CType(install_setup.Capacity_Unit, Object))       'x.06
        VariablesList.Add(CType(install_setup.Speed_Unit, Object))
        ' This uses the derived length_unit enum set in CopyDataVer6, not the raw Length_Unit
        ' byte, so any nonzero code arrives as CM.
        VariablesList.Add(CType(length_unit, Object))                       'x.54
        VariablesList.Add(CType(install_setup.Weather_Station, Object))     'x.56
        VariablesList.Add(CType(install_setup.Growth_Cisons, Object))     'x.72
        VariablesList.Add(CType(m_enumPressureCardFailed, Object))     'x.13
    End Sub

End Class       ' Setup
