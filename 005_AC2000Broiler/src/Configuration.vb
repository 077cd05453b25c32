' Keeps a controller's configuration table and moves it between a byte buffer, a two-column grid
' and a parameter list, with the layout chosen by table_version. InitializeTable must run before
' the data members are used, because it picks which nested record class backs m_structConfig and
' everything after that reaches the record through late binding. CopyData converts the record to
' or from conv_buf. ConvertDataFromStructureToDataTable and PrepareGridForDisplay fill and set up
' the grid, ValueValidation checks a cell against help_array, and UpdateStruct reads the grid back
' into the record for the next CopyData. Versions 4 and 5 add length and capacity unit rows only
' for types other than Broiler.
Imports DalnoMex

Public Class Configuration
    Inherits SolnoLio.cAC2000Table

    ''' <summary>
    ''' Declared As Object so one field can hold ConfigData, ConfigForVersion3 or ConfigForVersion4,
    ''' with members resolved at run time. Members such as analog_out or Length_Unit exist only on
    ''' the later classes, so code that touches them relies on table_version having selected a
    ''' matching class.
    ''' </summary>
    Protected m_structConfig As Object

    ''' <summary>
    ''' Version 2 record. Every later version inherits these fields and adds its own.
    ''' </summary>
    Private Class ConfigData
        Public measure As Byte
        Public speed As Byte
        Public auto_reduction As Byte
        Public feed_method As Byte
        Public tunnel_level As Byte
        Public levels As Byte
        Public zones As Byte
        Public empty_house As Byte
        ''' <summary>
        ''' Bounds 0 To 4 give five Int16 entries each for open and close. Each pair shows as one
        ''' open row followed by one close row in the grid.
        ''' </summary>
        Public open(4) As Int16 '10byte
        Public close(4) As Int16 '10byte

    End Class

    Private Class ConfigForVersion3
        Inherits ConfigData
        ''' <summary>
        ''' Two analog output selections, each a code from 0 to 4 as decoded by
        ''' GetAnalogOutputSelect.
        ''' </summary>
        Public analog_out(1) As Byte

    End Class
    Private Class ConfigForVersion4
        Inherits ConfigForVersion3
        ''' <summary>
        ''' Used for both versions 4 and 5, so the two versions share one buffer layout.
        ''' </summary>
        Public Length_Unit As Byte
        Public Capacity_unit As Byte
    End Class

#Region "Interface Properties"

    ''' <summary>
    ''' Levels and TunnelsLevel read the record directly, so they reflect the last CopyData or
    ''' UpdateStruct.
    ''' </summary>
    Public ReadOnly Property Levels() As Byte
        Get
            Levels = m_structConfig.levels
        End Get
    End Property

    Public ReadOnly Property TunnelsLevel() As Byte
        Get
            TunnelsLevel = m_structConfig.tunnel_level
        End Get
    End Property

    ''' <summary>
    ''' Only a raw value of 0 means Celsius, and any nonzero measure byte reports Fahrenheit.
    ''' </summary>
    Public ReadOnly Property ConfigTempUnit() As TempUnits
        Get
            If m_structConfig.measure = 0 Then
                ConfigTempUnit = TempUnits.Celsius
            Else
                ConfigTempUnit = TempUnits.Fahrenheit
            End If

        End Get
    End Property

    ''' <summary>
    ''' FeedMethod, Measure and EmptyHouse are typed TempUnits but pass the raw byte through
    ''' unchanged, so the enum value equals the stored byte. feed_method is never set from the grid
    ''' and keeps whatever CopyData last read.
    ''' </summary>
    Public ReadOnly Property FeedMethod() As TempUnits
        Get
            FeedMethod = CType(m_structConfig.feed_method, Byte)
        End Get
    End Property

    Public ReadOnly Property Measure() As TempUnits
        Get
            Measure = CType(m_structConfig.measure, Byte)
        End Get
    End Property

    Public ReadOnly Property EmptyHouse() As TempUnits
        Get
            EmptyHouse = CType(m_structConfig.empty_house, Byte)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Identifies this table to the base class by command ID and name, and marks it as sendable.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = Tablesi.Configuration
        m_strTableName = "Configuration"
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' The base initialization runs first because it sets table_version, which the branches below
    ''' test. For a version outside 2 to 5, this method leaves m_structConfig unassigned.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' 2 → ConfigData, 3 → ConfigForVersion3, and 4 or 5 → ConfigForVersion4.
        If table_version = 2 Then
            m_structConfig = New ConfigData
        ElseIf table_version = 3 Then
            m_structConfig = New ConfigForVersion3
        ElseIf table_version = 4 Or table_version = 5 Then
            m_structConfig = New ConfigForVersion4
        End If

    End Sub

    ''' <summary>
    ''' One routine serves both directions, so the order of calls here is the buffer layout. For
    ''' version 4 the order is measure, analog_out(0..1), auto_reduction, feed_method, tunnel_level,
    ''' levels, zones, empty_house, Length_Unit, Capacity_unit, then five open and five close Int16
    ''' values. Version 3 drops the two unit bytes and moves empty_house to the end, and version 2
    ''' puts speed where analog_out would be.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Dim i As Integer
        ' The buffer position starts at 1, not 0, and is shared by every converter call below,
        ' including those inside CopyDataVer3 and CopyDataVer4.
        Dim index As Integer = 1

        Utilities.ElementConverter(conv_buf, m_structConfig.measure, data_direction, index, IsBigEndian)
        ' speed exists only in the version 2 layout. From version 3 on, its slot holds the two
        ' analog output bytes.
        If table_version = 2 Then
            Utilities.ElementConverter(conv_buf, m_structConfig.speed, data_direction, index, IsBigEndian)
        ElseIf table_version >= 3 Then
            CopyDataVer3(data_direction, index)
        End If

        Utilities.ElementConverter(conv_buf, m_structConfig.auto_reduction, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structConfig.feed_method, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structConfig.tunnel_level, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structConfig.levels, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structConfig.zones, data_direction, index, IsBigEndian)
        ' From version 4 on, empty_house sits before the unit bytes. Earlier versions carry it as
        ' the last byte, as handled at the end of this method.
        If (table_version >= 4) Then
            Utilities.ElementConverter(conv_buf, m_structConfig.empty_house, data_direction, index, IsBigEndian)
        End If


        If (table_version >= 4) Then
            CopyDataVer4(data_direction, index)
        End If

        ' The loop bounds come from the arrays themselves, so the five open values go out before
        ' any close value and are not interleaved as they are in the grid.
        For i = 0 To m_structConfig.open.Length - 1
            Utilities.ElementConverter(conv_buf, m_structConfig.open(i), data_direction, index, IsBigEndian)
        Next

        For i = 0 To m_structConfig.close.Length - 1
            Utilities.ElementConverter(conv_buf, m_structConfig.close(i), data_direction, index, IsBigEndian)
        Next

        ' Completes the rule above, so empty_house is converted exactly once in every version.
        If table_version < 4 Then
            Utilities.ElementConverter(conv_buf, m_structConfig.empty_house, data_direction, index, IsBigEndian)
        End If

    End Sub

    ''' <summary>
    ''' Runs right after measure, with index passed ByRef so the following fields continue after the
    ''' two analog bytes.
    ''' </summary>
    Private Sub CopyDataVer3(ByVal data_direction As DalnoMex.DataDirection, ByRef index As Integer)
        Dim i As Integer
        For i = 0 To m_structConfig.analog_out.Length - 1
            Utilities.ElementConverter(conv_buf, m_structConfig.analog_out(i), data_direction, index, IsBigEndian)
        Next

    End Sub

    ''' <summary>
    ''' After conversion, the unit bytes are copied into the base length_unit and capacity_unit
    ''' fields. Those fields then mirror the record whichever way the data moved.
    ''' </summary>
    Private Sub CopyDataVer4(ByVal data_direction As DalnoMex.DataDirection, ByRef index As Integer)
        Utilities.ElementConverter(conv_buf, m_structConfig.Length_Unit, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structConfig.Capacity_unit, data_direction, index, IsBigEndian)
        length_unit = CType(m_structConfig.Length_Unit, Byte)
        capacity_unit = CType(m_structConfig.Capacity_unit, Byte)
    End Sub

    ''' <summary>
    ''' Versions outside 2 to 5 match no branch, so the function falls through and returns its
    ''' default, False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If table_version = 2 Then
            Return DisplayDataGridVer2(dg_display)
        ElseIf table_version = 3 Then
            Return DisplayDataGridVer3(dg_display)
        ElseIf table_version = 4 Or table_version = 5 Then
            Return DisplayDataGridVer4(dg_display)
        End If

    End Function

    ''' <summary>
    ''' Column 0 holds the read-only row labels and column 1 the values. Each combo list is filled
    ''' in code order, so entry n is the label that UpdateDataGrid shows for stored value n.
    ''' </summary>
    Public Overridable Function DisplayDataGridVer2(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        'value fields column are centered
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ''display column header 
        dg_display.TheDataGrid.Columns(0).HeaderText() = Language("Ac2_Config_Col1").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText() = Language("Ac2_Config_Col2").ToString

        'row 0 - empty house
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        ' Row 0 gets two entries, Ac2_Yes_No0 and Ac2_Yes_No1, matching the two texts
        ' UpdateDataGridVer2 writes for empty_house.
        For i = 0 To 1
            dg_display.ComboCellList(0, 1) = Language("Ac2_Yes_No" & i)
        Next

        'row 1 - measure select
        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
        For i = 0 To 1
            dg_display.ComboCellList(1, 1) = Language("Measure" & i)
        Next

        'row 3 - ventilation select
        dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell

        ' And binds tighter than Or, so this reads as (ACB4 with major version 7) or any ACB5.
        ' Those controllers get three ventilation choices, and all others get two.
        If ControllerType = ControllerTypeEnum.ACB4 And ControllerVersionMajor = 7 Or ControllerType = ControllerTypeEnum.ACB5 Then
            ''version 7 config
            For i = 0 To 2
                dg_display.ComboCellList(3, 1) = Language("Ac2_Config_Vent" & i)
            Next

        Else
            For i = 0 To 1
                dg_display.ComboCellList(3, 1) = Language("Ac2_Config_Vent" & i)
            Next
        End If

        ' The row 6 curve combo is set only for version 2. DisplayDataGridVer3 calls this method
        ' and builds its own curve combo on row 7 instead.
        If table_version <= 2 Then
            'row 6 - CMM mode
            dg_display.CellPresentation(6, 1) = New DataGridViewComboBoxCell
            If MinMaxMode = MinMaxDefinition.BY_DAY Then
                'CMM curve
                For i = 0 To 2
                    dg_display.ComboCellList(6, 1) = Language("Curve" & i)
                Next
            Else
                'Ver 7 - SMAC
                For i = 0 To 1
                    dg_display.ComboCellList(6, 1) = Language("Curve" & i)
                Next
            End If

        End If

        'temp display
        dg_display.CellFormat(0, 1) = "{0:0}"

        Return True
    End Function

    ''' <summary>
    ''' Builds on the version 2 setup, then replaces the row 3 ventilation combo with an analog
    ''' output combo. The entry order None, fan, Light, VariableHeat, then VariableFan2 on version
    ''' 5, follows codes 0 to 4 in GetAnalogOutputSelect.
    ''' </summary>
    Public Overridable Function DisplayDataGridVer3(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        DisplayDataGridVer2(dg_display)
        'analog out
        dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell

        dg_display.ComboCellList(3, 1) = Language("None")
        If table_version >= 5 Then
            'row 3&4 - analog out
            dg_display.ComboCellList(3, 1) = Language("VariableFan1")
        Else
            dg_display.ComboCellList(3, 1) = Language("VariableFan")
        End If

        dg_display.ComboCellList(3, 1) = Language("Light")
        dg_display.ComboCellList(3, 1) = Language("VariableHeat")
        If table_version >= 5 Then
            'row 3&4 - analog out
            dg_display.ComboCellList(3, 1) = Language("VariableFan2")
        End If

        ' Row 4 is the second analog output and repeats the row 3 list so both use the same codes.
        dg_display.CellPresentation(4, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(4, 1) = Language("None")
        If table_version >= 5 Then
            'row 3&4 - analog out
            dg_display.ComboCellList(4, 1) = Language("VariableFan1")
        Else
            dg_display.ComboCellList(4, 1) = Language("VariableFan")
        End If
        dg_display.ComboCellList(4, 1) = Language("Light")
        dg_display.ComboCellList(4, 1) = Language("VariableHeat")
        If table_version >= 5 Then
            'row 3&4 - analog out
            dg_display.ComboCellList(4, 1) = Language("VariableFan2")
        End If

        'row 7 - CMM mode
        Dim i As Integer

        ' BY_DAY mode offers three curve entries (Curve0 to Curve2), and any other mode offers
        ' two.
        dg_display.CellPresentation(7, 1) = New DataGridViewComboBoxCell
        If MinMaxMode = MinMaxDefinition.BY_DAY Then
            'CMM curve
            For i = 0 To 2
                dg_display.ComboCellList(7, 1) = Language("Curve" & i)
            Next
        Else
            'Ver 7 - SMAC
            For i = 0 To 1
                dg_display.ComboCellList(7, 1) = Language("Curve" & i)
            Next
        End If

        'temp display
        dg_display.CellFormat(0, 1) = "{0:0}"

        Return True
    End Function

    ''' <summary>
    ''' Version 4 and 5 setup is the version 3 setup plus the unit combos on rows 18 and 19, and the
    ''' unit combos are added only when the type is not Broiler.
    ''' </summary>
    Public Overridable Function DisplayDataGridVer4(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer

        DisplayDataGridVer3(dg_display)
        If Me.ACType <> DalnoMex.AC2000Type.Broiler Then

            'Rows(18)-Length Unit
            dg_display.CellPresentation(18, 1) = New DataGridViewComboBoxCell
            dg_display.CellPresentation(19, 1) = New DataGridViewComboBoxCell

            For i = 0 To 1
                dg_display.ComboCellList(18, 1) = Language("Length_Unit" & i)
                dg_display.ComboCellList(19, 1) = Language("Capacity_Unit" & i)
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' The row count must match the row indexes used by the UpdateDataGrid and UpdateStruct
    ''' methods.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        Me.m_intTableTotalColumns = 2

        ' 17 rows cover rows 0 to 16 of the version 2 layout.
        Me.m_intTableTotalRows = 17

        ' Adds row 17, because the second analog output shifts every later row down by one.
        If Table_Version >= 3 Then
            ''Version 3
            m_intTableTotalRows += 1
        End If

        ' Not applies to the comparison before And, so this means "not Broiler and version 4 or
        ' later". For example, version 4 gives 20 rows (0 to 19) for a type other than Broiler and
        ' 18 rows for Broiler.
        If Not Me.ACType = DalnoMex.AC2000Type.Broiler And Table_Version >= 4 Then
            ''Version 4
            m_intTableTotalRows += 2
        End If

    End Sub

    ''' <summary>
    ''' Like PrepareGridForDisplay, this dispatches on version, and a version outside 2 to 5 leaves
    ''' the grid untouched.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If table_version = 2 Then
            UpdateDataGridVer2(dg_table)
        ElseIf table_version = 3 Then
            UpdateDataGridVer3(dg_table, m_intTableTotalRows)
        ElseIf table_version = 4 Or table_version = 5 Then
            UpdateDataGridVer4(dg_table)
        End If

    End Sub

    ''' <summary>
    ''' Fills column 0 with labels for every row, then column 1 with values. Combo rows get
    ''' translated text built from the stored byte, and numeric rows get the raw value.
    ''' </summary>
    Public Overridable Sub UpdateDataGridVer2(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0, -1) = Language("Ac2_Config_Row" & i)
        Next

        ' Only a stored 1 shows Ac2_Yes_No0. Any other byte, including values above 1, shows
        ' Ac2_Yes_No1, which is the inverse of the rule UpdateStructVer2 applies.
        If m_structConfig.empty_house = 1 Then
            dg_table(0, 1, -1) = Language("Ac2_Yes_No0")
        Else
            dg_table(0, 1, -1) = Language("Ac2_Yes_No1")
        End If

        dg_table(1, 1, -1) = Language("Measure" & m_structConfig.measure)
        dg_table(2, 1, -1) = m_structConfig.levels
        dg_table(3, 1, -1) = Language("Ac2_Config_Vent" & m_structConfig.speed)
        dg_table(4, 1, -1) = m_structConfig.tunnel_level
        dg_table(5, 1, -1) = m_structConfig.zones
        dg_table(6, 1, -1) = Language("Curve" & m_structConfig.auto_reduction)
        ' open(k) goes to row 7+2k and close(k) to row 8+2k. For example, open(3) lands on row 13
        ' and close(3) on row 14.
        dg_table(7, 1, -1) = m_structConfig.open(0)
        dg_table(8, 1, -1) = m_structConfig.close(0)
        dg_table(9, 1, -1) = m_structConfig.open(1)
        dg_table(10, 1, -1) = m_structConfig.close(1)
        dg_table(11, 1, -1) = m_structConfig.open(2)
        dg_table(12, 1, -1) = m_structConfig.close(2)
        dg_table(13, 1, -1) = m_structConfig.open(3)
        dg_table(14, 1, -1) = m_structConfig.close(3)
        dg_table(15, 1, -1) = m_structConfig.open(4)
        dg_table(16, 1, -1) = m_structConfig.close(4)

        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' NumberOfRows limits only the label loop, which lets UpdateDataGridVer4 leave the unit rows
    ''' unlabelled here. Value rows are written up to row 17 whatever the count.
    ''' </summary>
    Public Overridable Sub UpdateDataGridVer3(ByRef dg_table As DalnoMex.datagridTable, ByVal NumberOfRows As Integer)

        Dim i As Integer
        For i = 0 To (NumberOfRows - 1)
            dg_table(i, 0, -1) = Language("Ac2_Config_Row" & i & "_Ver3")
        Next

        If m_structConfig.empty_house = 1 Then
            dg_table(0, 1, -1) = Language("Ac2_Yes_No0")
        Else
            dg_table(0, 1, -1) = Language("Ac2_Yes_No1")
        End If

        dg_table(1, 1, -1) = Language("Measure" & m_structConfig.measure)
        dg_table(2, 1, -1) = m_structConfig.levels
        ' Rows 3 and 4 hold the analog outputs, so from here on every row sits one lower than in
        ' version 2.
        dg_table(3, 1, -1) = GetAnalogOutputSelect(m_structConfig.analog_out(0))
        dg_table(4, 1, -1) = GetAnalogOutputSelect(m_structConfig.analog_out(1))
        dg_table(5, 1, -1) = m_structConfig.tunnel_level
        dg_table(6, 1, -1) = m_structConfig.zones
        dg_table(7, 1, -1) = Language("Curve" & m_structConfig.auto_reduction)
        ' In this layout open(k) sits at row 8+2k and close(k) at row 9+2k.
        dg_table(8, 1, -1) = m_structConfig.open(0)
        dg_table(9, 1, -1) = m_structConfig.close(0)
        dg_table(10, 1, -1) = m_structConfig.open(1)
        dg_table(11, 1, -1) = m_structConfig.close(1)
        dg_table(12, 1, -1) = m_structConfig.open(2)
        dg_table(13, 1, -1) = m_structConfig.close(2)
        dg_table(14, 1, -1) = m_structConfig.open(3)
        dg_table(15, 1, -1) = m_structConfig.close(3)
        dg_table(16, 1, -1) = m_structConfig.open(4)
        dg_table(17, 1, -1) = m_structConfig.close(4)

        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' For a type other than Broiler, the row count is 20 and the version 3 fill labels rows 0 to
    ''' 17; rows 18 and 19 then get their own labels and unit values.
    ''' </summary>
    Public Overridable Sub UpdateDataGridVer4(ByRef dg_table As DalnoMex.datagridTable)

        UpdateDataGridVer3(dg_table, m_intTableTotalRows - 2)

        If Me.ACType <> DalnoMex.AC2000Type.Broiler Then

            UpdateDataGridVer3(dg_table, m_intTableTotalRows - 2)

            dg_table(18, 0, -1) = Language("Ac2_Config_Row18")
            dg_table(19, 0, -1) = Language("Ac2_Config_Row19")
            dg_table(18, 1, -1) = Language("Length_Unit" & m_structConfig.Length_Unit)
            dg_table(19, 1, -1) = Language("Capacity_Unit" & m_structConfig.Capacity_unit)
        Else
            ' For Broiler the row count is 18, so this final fill labels all 18 rows (0 to 17)
            ' with the version 3 labels.
            UpdateDataGridVer3(dg_table, m_intTableTotalRows)
        End If
        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Maps an analog output code to display text: 0 None, 1 a fan label that depends on version, 2
    ''' Light, 3 VariableHeat, 4 VariableFan2.
    ''' </summary>
    Function GetAnalogOutputSelect(ByVal analog_output As Byte) As String
        ' Any code outside 0 to 4 falls through the Select and returns this empty string.
        GetAnalogOutputSelect = ""
        Select Case analog_output
            Case 0
                GetAnalogOutputSelect = Language("None")
            Case 1
                If table_version >= 5 Then
                    'row 3&4 - analog out
                    GetAnalogOutputSelect = Language("VariableFan1")
                Else

                    GetAnalogOutputSelect = Language("VariableFan")
                End If
            Case 2
                GetAnalogOutputSelect = Language("Light")
            Case 3
                GetAnalogOutputSelect = Language("VariableHeat")
            Case 4
                GetAnalogOutputSelect = Language("VariableFan2")
        End Select
    End Function

    ''' <summary>
    ''' AbortTransmit is not read or set here. Versions outside 2 to 5 leave the record unchanged.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If table_version = 2 Then
            UpdateStructVer2(dg_table, dg_display)
        ElseIf table_version = 3 Then
            UpdateStructVer3(dg_table, dg_display)
        ElseIf table_version = 4 Or table_version = 5 Then
            UpdateStructVer4(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' Numeric rows are read from dg_table, while combo rows (1, 3 and 6) are read from dg_display
    ''' and converted straight to Byte. Those combo values are stored as the codes that the display
    ''' list orders.
    ''' </summary>
    Private Sub UpdateStructVer2(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        Dim i As Integer

        ' empty_house becomes 1 only when the cell text is exactly the Ac2_Yes_No0 text. Any other
        ' text stores 0.
        If dg_table(0, 1, -1).ToString = CType(Language("Ac2_Yes_No0"), String) Then
            m_structConfig.empty_house = CType("1", Byte)
        Else
            m_structConfig.empty_house = CType("0", Byte)
        End If

        ' The speed byte comes from the row 3 combo, which version 2 alone sends in CopyData.
        m_structConfig.measure = CType(dg_display(1, 1), Byte)
        m_structConfig.levels = CType(dg_table(2, 1, -1), Byte)
        m_structConfig.speed = CType(dg_display(3, 1), Byte)
        m_structConfig.tunnel_level = CType(dg_table(4, 1, -1), Byte)
        m_structConfig.zones = CType(dg_table(5, 1, -1), Byte)
        m_structConfig.auto_reduction = CType(dg_display(6, 1), Byte)

        ' This reverses the grid layout: open values come from rows 7, 9, 11, 13 and 15, and the
        ' loop steps by two over the interleaved rows.
        Dim index As Integer = 7
        For i = 0 To m_structConfig.open.Length - 1
            m_structConfig.open(i) = CType(dg_table(index, 1, -1), Int16)
            index += 2
        Next

        ' Close values start one row later, at rows 8, 10, 12, 14 and 16.
        index = 8
        For i = 0 To m_structConfig.close.Length - 1
            m_structConfig.close(i) = CType(dg_table(index, 1, -1), Int16)
            index += 2
        Next

    End Sub

    ''' <summary>
    ''' Mirrors UpdateStructVer2 with every row after 2 moved down by one, and the row 3 and 4
    ''' combos feed analog_out instead of speed.
    ''' </summary>
    Public Overridable Sub UpdateStructVer3(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        Dim i As Integer

        If dg_table(0, 1, -1).ToString = CType(Language("Ac2_Yes_No0"), String) Then
            m_structConfig.empty_house = CType("1", Byte)
        Else
            m_structConfig.empty_house = CType("0", Byte)
        End If

        m_structConfig.measure = CType(dg_display(1, 1), Byte)
        m_structConfig.levels = CType(dg_table(2, 1, -1), Byte)
        m_structConfig.analog_out(0) = CType(dg_display(3, 1), Byte)
        m_structConfig.analog_out(1) = CType(dg_display(4, 1), Byte)
        m_structConfig.tunnel_level = CType(dg_table(5, 1, -1), Byte)
        m_structConfig.zones = CType(dg_table(6, 1, -1), Byte)
        ' auto_reduction comes from the curve combo, which has moved to row 7 in this layout.
        m_structConfig.auto_reduction = CType(dg_display(7, 1), Byte)

        ' Open values come from rows 8 to 16 (even rows) and close values from rows 9 to 17 (odd
        ' rows).
        Dim index As Integer = 8
        For i = 0 To m_structConfig.open.Length - 1
            m_structConfig.open(i) = CType(dg_table(index, 1, -1), Int16)
            index += 2
        Next

        index = 9
        For i = 0 To m_structConfig.close.Length - 1
            m_structConfig.close(i) = CType(dg_table(index, 1, -1), Int16)
            index += 2
        Next

    End Sub

    ''' <summary>
    ''' For Broiler the unit bytes keep whatever CopyData last read, because the grid has no rows 18
    ''' and 19 for them.
    ''' </summary>
    Public Overridable Sub UpdateStructVer4(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        UpdateStructVer3(dg_table, dg_display)
        If Me.ACType <> DalnoMex.AC2000Type.Broiler Then

            m_structConfig.Length_Unit = CType(dg_display(18, 1), Byte)
            m_structConfig.Capacity_unit = CType(dg_display(19, 1), Byte)
        End If
    End Sub

    ''' <summary>
    ''' Versions 4 and 5 share the version 3 checker, which also skips the unit rows 18 and 19.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        If table_version = 2 Then
            ValueValidationVer2(row_num, col_num, dg_table)
        ElseIf table_version >= 3 Then
            ValueValidationVer3(row_num, col_num, dg_table)
        End If
    End Sub

    ''' <summary>
    ''' help_array holds the last accepted value for each cell. A rejected edit is put back from it,
    ''' and an accepted edit replaces it.
    ''' </summary>
    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim min_val As Object = 0
        Dim max_val As Object = 0

        Dim val_row As Integer = row_num
        Dim val_col As Integer = col_num

        Dim current_value As Object = dg_table(val_row, val_col, -1)

        ' Combo rows are left alone because their values come from fixed lists.
        If row_num = 0 Or row_num = 1 Or row_num = 3 Or row_num = 6 Then
            Exit Sub
        End If

        ' A value that fails CheckMinus, is not numeric, or makes either check throw is replaced
        ' by the stored value without a message.
        Try
            ''Check if the value is a negative number
            If Not Utilities.CheckMinus(current_value) Or Not IsNumeric(current_value) Then
                dg_table(val_row, val_col, -1) = help_array(val_row, val_col)
                Exit Sub
            End If
        Catch ex As Exception
            dg_table(val_row, val_col, -1) = help_array(val_row, val_col)
            Exit Sub
        End Try

        ' Ranges for version 2: levels (row 2) and tunnel level (row 4) run 0 to 20, zones (row 5)
        ' runs 1 to 6, and the open and close rows 7 to 16 run 0 to 999.
        Select Case val_row
            Case 0
                min_val = 0 : max_val = 1
            Case 2
                min_val = 0 : max_val = 20
            Case 3
                min_val = 0 : max_val = 1
            Case 4
                min_val = 0 : max_val = 20
            Case 5
                min_val = 1 : max_val = 6
            Case 7 To 16
                min_val = 0 : max_val = 999
        End Select

        ' For example, entering 7 for zones fails the 1 to 6 range, so the message shows those
        ' limits and the cell reverts to its help_array value.
        If Not Utilities.CheckMinMaxValue(current_value, min_val, max_val) Then
            Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), min_val, max_val)
            dg_table(val_row, val_col, -1) = help_array(val_row, val_col)
        Else
            help_array(val_row, val_col) = current_value
        End If

    End Sub

    ''' <summary>
    ''' Uses the version 3 row layout, where every row from 3 onwards is one lower than in version
    ''' 2.
    ''' </summary>
    Private Sub ValueValidationVer3(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim min_val As Object = 0
        Dim max_val As Object = 0

        Dim val_row As Integer = row_num
        Dim val_col As Integer = col_num

        Dim current_value As Object = dg_table(val_row, val_col, -1)

        ' Skips the empty house, measure, both analog output and curve rows, and the two unit
        ' rows, all of which are combo rows.
        If row_num = 0 Or row_num = 1 Or row_num = 3 Or row_num = 4 Or row_num = 7 Or row_num = 18 Or row_num = 19 Then
            Exit Sub
        End If

        Try
            ''Check if the value is a negative number
            If Not Utilities.CheckMinus(current_value) Or Not IsNumeric(current_value) Then
                dg_table(val_row, val_col, -1) = help_array(val_row, val_col)
                Exit Sub
            End If
        Catch ex As Exception
            dg_table(val_row, val_col, -1) = help_array(val_row, val_col)
            Exit Sub
        End Try

        ' Ranges for version 3: levels (row 2) and tunnel level (row 5) run 0 to 20, zones (row 6)
        ' runs 1 to 6, and open and close values (rows 8 to 17) run 0 to 999.
        Select Case val_row
            Case 0
                min_val = 0 : max_val = 1
            Case 2, 5
                min_val = 0 : max_val = 20
            Case 6
                min_val = 1 : max_val = 6
            Case 8 To 17
                min_val = 0 : max_val = 999
        End Select

        If Not Utilities.CheckMinMaxValue(current_value, min_val, max_val) Then
            Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), min_val, max_val)
            dg_table(val_row, val_col, -1) = help_array(val_row, val_col)
        Else
            help_array(val_row, val_col) = current_value
        End If

    End Sub
    ''' <summary>
    ''' Appends six values in a fixed order, so a reader of the list finds each value at its
    ''' position: measure, empty house, length unit, capacity unit, levels, tunnels level.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef paramsList As System.Collections.Generic.List(Of Object))
        paramsList.Add(Measure)
        paramsList.Add(EmptyHouse)
        paramsList.Add(LengthUnit)
        paramsList.Add(CapacityUnit)
        paramsList.Add(Levels)
        paramsList.Add(TunnelsLevel)
    End Sub

    ''' <summary>
    ''' For versions 0 to 3 the Get returns nothing, so it yields the enum's zero value. Any other
    ''' version reads Length_Unit from the record, which only version 4 and 5 records have.
    ''' </summary>
    Public Overrides Property LengthUnit As LengthUnits
        Get
            Select Case Me.Table_Version
                Case 0 To 3
                Case Else
                    Return CType(CByte(m_structConfig.Length_Unit), LengthUnits)

            End Select
        End Get
        Set(value As LengthUnits)
            ' The base field changes, and for versions 4 and 5 so does m_structConfig.Length_Unit,
            ' which CopyData writes to the buffer.
            length_unit = value
            If table_version = 4 Or table_version = 5 Then
                m_structConfig.Length_Unit = CByte(value)
            End If


        End Set
    End Property

End Class
