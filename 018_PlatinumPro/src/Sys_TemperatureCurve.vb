' Maps one parameter table between its stored form, a two-column editing grid and transmission: a
' temperature-curve record plus up to four attached heater sub tables. InitializeTable picks the
' sub tables out of the related objects. SetRowsAndColsNum sizes the grid,
' ConvertDataFromStructureToDataTable fills labels and display values, and PrepareGridForDisplay
' sets formats, header rows and combo cells. ValueValidation checks each edit against per-row
' limits and uses help_array as the last accepted value, and UpdateStruct writes the edited grid
' back into the record and sub tables. Each row layout depends on memory version, controller type,
' the variable heater Table_Version and the program HeatMode, so all four grid methods must use
' the same row numbers for the same case.
Imports Ralsator
Imports DalnoMex

Public Class Sys_TemperatureCurve
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Sub tables whose values share this grid. They stay Nothing until InitializeTable or the
    ''' setters assign them. TransmitData skips a sub table that is Nothing, but the grid methods
    ''' read them directly, so the layout in use needs every sub table it refers to.
    ''' </summary>
    Dim m_objSysRadiantHeaters As Sys_RadiantHeaters
    Dim m_objSysVariabletHeaters As Sys_VariabletHeaters
    Dim m_objSysFloorHeater As Sys_FloorHeater
    Dim m_objSysCycleHeater As Sys_CycleHeaters

    ''' <summary>
    ''' Main record read and written by CopyData and by the grid methods. It is public, so outside
    ''' code can read or change fields between a fill and a transmit.
    ''' </summary>
    Public m_structSysTempCurve As Sys_TempCurve_Struct
    ''' <summary>
    ''' Exposes the record's Reminder field as it is stored, without the DiffToView conversion that
    ''' the grid applies to it.
    ''' </summary>
    ReadOnly Property Reminder As Single
        Get
            Reminder = m_structSysTempCurve.Reminder
        End Get
    End Property

    ''' <summary>
    ''' Takes Object and assigns it to a typed field, so the value is converted at run time. An
    ''' object of an incompatible type fails at this assignment rather than at compile time.
    ''' </summary>
    WriteOnly Property RadiantHeatersSetPointTable As Object
        Set(ByVal value As Object)
            m_objSysRadiantHeaters = value
        End Set
    End Property

    ''' <summary>
    ''' Same run-time conversion as the radiant setter. Any later InitializeTable call that finds a
    ''' matching related object replaces what was set here.
    ''' </summary>
    WriteOnly Property VariabletHeatersSetPointTable As Object
        Set(ByVal value As Object)
            m_objSysVariabletHeaters = value
        End Set
    End Property


    ''' <summary>
    ''' Fixes the command identifier, hides the column header row and turns on enable_send_to. No
    ''' sub table is attached here, so all four sub table fields stay Nothing after construction.
    ''' </summary>
    Sub New()
        m_intTableCommandID = 101
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' Runs the base initialization first, then scans _RelatedObjects, which the loop reads only
    ''' after the base call. Each object whose runtime type name matches one of four names is stored
    ''' in the matching field.
    ''' </summary>
    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'Reading related objects and associate them to the appropriate sub table
        For i = 0 To _RelatedObjects.Count - 1
            ' Matches on the exact runtime type name, so an object of a derived type with another
            ' name is ignored. If two objects share a name, the later one in the list replaces the
            ' earlier one. Objects with other names are skipped.
            Select Case _RelatedObjects.Item(i).GetType.Name
                Case "Sys_RadiantHeaters"
                    m_objSysRadiantHeaters = _RelatedObjects.Item(i)
                Case "Sys_VariabletHeaters"
                    m_objSysVariabletHeaters = _RelatedObjects.Item(i)
                Case "Sys_FloorHeater"
                    m_objSysFloorHeater = _RelatedObjects.Item(i)
                Case "Sys_CycleHeaters"
                    m_objSysCycleHeater = _RelatedObjects.Item(i)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Sends the main table through the base class at offset 0, whatever offset is passed, and then
    ''' sends the sub tables at the caller's offset. The order is variable, radiant, floor, cycle.
    ''' The first failure returns False and the remaining sub tables are not sent.
    ''' </summary>
    Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean
        'Transmitting sub tables
        If MyBase.TransmitData(Primery, 0) Then
            ' Each present sub table first copies its structure into its send array, so changes
            ' written by UpdateStruct are in the array before it is transmitted.
            If m_objSysVariabletHeaters IsNot Nothing Then
                m_objSysVariabletHeaters.CopyData(DataDirection.StructToArr)
                ' An early return here leaves the radiant, floor and cycle sub tables unsent,
                ' while the main table has already gone out.
                If Not m_objSysVariabletHeaters.TransmitData(Primery, offset) Then Return False
            End If
            If m_objSysRadiantHeaters IsNot Nothing Then
                m_objSysRadiantHeaters.CopyData(DataDirection.StructToArr)
                If Not m_objSysRadiantHeaters.TransmitData(Primery, offset) Then Return False
            End If
            If m_objSysFloorHeater IsNot Nothing Then
                m_objSysFloorHeater.CopyData(DataDirection.StructToArr)
                If Not m_objSysFloorHeater.TransmitData(Primery, offset) Then Return False
            End If
            If m_objSysCycleHeater IsNot Nothing Then
                m_objSysCycleHeater.CopyData(DataDirection.StructToArr)
                If Not m_objSysCycleHeater.TransmitData(Primery, offset) Then Return False
            End If
        Else
            ' If the main table fails, no sub table is copied or sent.
            Return False
        End If
        ' Reached only when the base send succeeded and every present sub table sent too; missing
        ' sub tables count as success.
        Return True
    End Function

    ''' <summary>
    ''' Moves the main record's ten fields between the record and conv_buf in one direction, chosen
    ''' by data_direction. Both directions use the same call sequence, so the record and the buffer
    ''' stay field-for-field aligned. Inserting, removing or reordering a call shifts every later
    ''' field for both packing and unpacking.
    ''' </summary>
    Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' index1 starts at 1 and is handed to every call in turn, so each field is converted at
        ' the position that follows from the calls before it.
        Dim index1 As Integer = 1 '(1)One element in the array 
        'Main struct
        Utilities.ElementConverterA(conv_buf, m_structSysTempCurve.Min_Tun_Fan_On, data_direction, index1)
        Utilities.ElementConverterA(conv_buf, m_structSysTempCurve.Min_Heater, data_direction, index1)
        Utilities.ElementConverterA(conv_buf, m_structSysTempCurve.Temp_Comp_Percent, data_direction, index1)
        ' Dummy holds a slot in the sequence and is not shown in the grid. Removing it would move
        ' Offset and every later field to a different place in the buffer.
        Utilities.ElementConverterA(conv_buf, m_structSysTempCurve.Dummy, data_direction, index1)
        Utilities.ElementConverterA(conv_buf, m_structSysTempCurve.Offset, data_direction, index1)
        Utilities.ElementConverterA(conv_buf, m_structSysTempCurve.Reminder, data_direction, index1)
        Utilities.ElementConverterA(conv_buf, m_structSysTempCurve.Target_Hyst, data_direction, index1)
        Utilities.ElementConverterA(conv_buf, m_structSysTempCurve.Heater_Hyst, data_direction, index1)
        Utilities.ElementConverterA(conv_buf, m_structSysTempCurve.Fast_Cool_respond, data_direction, index1)
        Utilities.ElementConverterA(conv_buf, m_structSysTempCurve.Non_Brood_diff, data_direction, index1)
    End Sub

    ''' <summary>
    ''' Sets column alignment, numeric display formats, header rows and combo cells for the rows
    ''' that ConvertDataFromStructureToDataTable fills. The row numbers follow the same memory
    ''' version, controller type and HeatMode cases. "{0:0.0}" shows one decimal and "{0:0}" shows a
    ''' whole number.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        'Columns allignment
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Column 0 holds the translated labels and stays read-only, so only the value column can
        ' be edited.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Create combobox cells
        If m_objProgramSetup.VentMode = VentMode.Brood_Non_Brood Then
            ' In Brood_Non_Brood vent mode, only the first two value rows get a format and no
            ' combo cells or header rows are set, whatever the memory version.
            dg_display.CellFormat(0, 1) = "{0:0.0}"
            dg_display.CellFormat(1, 1) = "{0:0.0}"

        Else
            ' Rows 0 to 5 are the same in every other layout: four one-decimal differences, a
            ' whole-number percentage at row 4, and a one-decimal value at row 5.
            dg_display.CellFormat(0, 1) = "{0:0.0}"
            dg_display.CellFormat(1, 1) = "{0:0.0}"
            dg_display.CellFormat(2, 1) = "{0:0.0}"
            dg_display.CellFormat(3, 1) = "{0:0.0}"
            dg_display.CellFormat(4, 1) = "{0:0}"
            dg_display.CellFormat(5, 1) = "{0:0.0}"
            ' Row 6 is turned into a combo cell. UpdateStruct reads its value from the display
            ' grid because the table cell holds a translated label, not a number.
            dg_display.CellPresentation(6, 1) = New DataGridViewComboBoxCell
            ' The three translated entries are assigned in order through ComboCellList for the
            ' same cell. The order matches the suffix that ConvertDataFromStructureToDataTable
            ' appends to "PP_Min_Vent_Combo".
            dg_display.ComboCellList(6, 1) = Language.Item("PP_Min_Vent_Combo0")
            dg_display.ComboCellList(6, 1) = Language.Item("PP_Min_Vent_Combo1")
            dg_display.ComboCellList(6, 1) = Language.Item("PP_Min_Vent_Combo2")
            ' Memory version 8 has its own case with the same body as this one, so changes here
            ' need the same change there. Version 0 uses this case as well.
            Select Case m_intMemoryVersion
                ' This grouping differs from ConvertDataFromStructureToDataTable, where versions 8
                ' to 10 share one case. Here versions 9 and 10 fall with 0 to 5 and 7, and version
                ' 8 gets its own case with the same body.
                Case 0 To 5, 7, 9 To 10
                    Select Case m_enumPlatinumType
                        ' For the first two controller types, row 7 is a header (no Non_Brood_diff
                        ' row), rows 8 to 10 are the radiant values, and row 11 heads the variable
                        ' heater rows 12 to 15. Row 14 is the heat-mode combo.
                        Case ControllerType.EXPRESSHP4, ControllerType.EXPRESSHP5
                            dg_display.SetRowAsHeader(7, 0)
                            dg_display.CellFormat(8, 1) = "{0:0.0}"
                            dg_display.CellFormat(9, 1) = "{0:0.0}"
                            dg_display.CellFormat(10, 1) = "{0:0}"
                            dg_display.SetRowAsHeader(11, 0)
                            dg_display.CellFormat(12, 1) = "{0:0.0}"
                            dg_display.CellFormat(13, 1) = "{0:0.0}"
                            dg_display.CellPresentation(14, 1) = New DataGridViewComboBoxCell
                            dg_display.ComboCellList(14, 1) = Language.Item("PP_VarHeatMode0")
                            dg_display.ComboCellList(14, 1) = Language.Item("PP_VarHeatMode1")
                            dg_display.CellFormat(15, 1) = "{0:0}"

                            ' Rows 16 to 20 repeat the heater pattern for the floor heater:
                            ' header, two one-decimal differences, a mode combo at row 19 and a
                            ' whole-number response time at row 20.
                            dg_display.SetRowAsHeader(16, 0)
                            dg_display.CellFormat(17, 1) = "{0:0.0}"
                            dg_display.CellFormat(18, 1) = "{0:0.0}"
                            dg_display.CellPresentation(19, 1) = New DataGridViewComboBoxCell
                            dg_display.ComboCellList(19, 1) = Language.Item("PP_VarHeatMode0")
                            dg_display.ComboCellList(19, 1) = Language.Item("PP_VarHeatMode1")
                            dg_display.CellFormat(20, 1) = "{0:0}"
                        ' The other controller types keep Non_Brood_diff at row 7, so the radiant
                        ' header and values move down to rows 8 to 11 and the variable heater
                        ' block to rows 12 to 15.
                        Case Else
                            dg_display.CellFormat(7, 1) = "{0:0.0}"
                            dg_display.SetRowAsHeader(8, 0)
                            dg_display.CellFormat(9, 1) = "{0:0.0}"
                            dg_display.CellFormat(10, 1) = "{0:0.0}"
                            dg_display.CellFormat(11, 1) = "{0:0}"

                            dg_display.SetRowAsHeader(12, 0)
                            dg_display.CellFormat(13, 1) = "{0:0.0}"
                            dg_display.CellFormat(14, 1) = "{0:0.0}"
                            dg_display.CellPresentation(15, 1) = New DataGridViewComboBoxCell
                            dg_display.ComboCellList(15, 1) = Language.Item("PP_VarHeatMode0")
                            dg_display.ComboCellList(15, 1) = Language.Item("PP_VarHeatMode1")
                            ' Row 16 exists only when the variable heater Table_Version is 2, the
                            ' same condition under which ConvertDataFromStructureToDataTable fills
                            ' the response time there.
                            If m_objSysVariabletHeaters.Table_Version = 2 Then
                                dg_display.CellFormat(16, 1) = "{0:0}"
                            End If
                    End Select
                ' Memory version 6 has no Non_Brood_diff row and no floor heater, so it uses only
                ' rows 7 to 15: header, radiant values, header, variable heater values and mode
                ' combo, then response time.
                Case 6
                    dg_display.SetRowAsHeader(7, 0)
                    dg_display.CellFormat(8, 1) = "{0:0.0}"
                    dg_display.CellFormat(9, 1) = "{0:0.0}"
                    dg_display.CellFormat(10, 1) = "{0:0}"
                    dg_display.SetRowAsHeader(11, 0)
                    dg_display.CellFormat(12, 1) = "{0:0.0}"
                    dg_display.CellFormat(13, 1) = "{0:0.0}"
                    dg_display.CellPresentation(14, 1) = New DataGridViewComboBoxCell
                    dg_display.ComboCellList(14, 1) = Language.Item("PP_VarHeatMode0")
                    dg_display.ComboCellList(14, 1) = Language.Item("PP_VarHeatMode1")
                    dg_display.CellFormat(15, 1) = "{0:0}"

                ' The row numbers here match version 6 up to row 15, with the floor heater block
                ' added for the first two controller types.
                Case 8
                    Select Case m_enumPlatinumType
                        Case ControllerType.EXPRESSHP4, ControllerType.EXPRESSHP5
                            dg_display.SetRowAsHeader(7, 0)
                            dg_display.CellFormat(8, 1) = "{0:0.0}"
                            dg_display.CellFormat(9, 1) = "{0:0.0}"
                            dg_display.CellFormat(10, 1) = "{0:0}"
                            dg_display.SetRowAsHeader(11, 0)
                            dg_display.CellFormat(12, 1) = "{0:0.0}"
                            dg_display.CellFormat(13, 1) = "{0:0.0}"
                            dg_display.CellPresentation(14, 1) = New DataGridViewComboBoxCell
                            dg_display.ComboCellList(14, 1) = Language.Item("PP_VarHeatMode0")
                            dg_display.ComboCellList(14, 1) = Language.Item("PP_VarHeatMode1")
                            dg_display.CellFormat(15, 1) = "{0:0}"

                            dg_display.SetRowAsHeader(16, 0)
                            dg_display.CellFormat(17, 1) = "{0:0.0}"
                            dg_display.CellFormat(18, 1) = "{0:0.0}"
                            dg_display.CellPresentation(19, 1) = New DataGridViewComboBoxCell
                            dg_display.ComboCellList(19, 1) = Language.Item("PP_VarHeatMode0")
                            dg_display.ComboCellList(19, 1) = Language.Item("PP_VarHeatMode1")
                            dg_display.CellFormat(20, 1) = "{0:0}"
                        Case Else
                            dg_display.CellFormat(7, 1) = "{0:0.0}"
                            dg_display.SetRowAsHeader(8, 0)
                            dg_display.CellFormat(9, 1) = "{0:0.0}"
                            dg_display.CellFormat(10, 1) = "{0:0.0}"
                            dg_display.CellFormat(11, 1) = "{0:0}"

                            dg_display.SetRowAsHeader(12, 0)
                            dg_display.CellFormat(13, 1) = "{0:0.0}"
                            dg_display.CellFormat(14, 1) = "{0:0.0}"
                            dg_display.CellPresentation(15, 1) = New DataGridViewComboBoxCell
                            dg_display.ComboCellList(15, 1) = Language.Item("PP_VarHeatMode0")
                            dg_display.ComboCellList(15, 1) = Language.Item("PP_VarHeatMode1")

                            If m_objSysVariabletHeaters.Table_Version = 2 Then
                                dg_display.CellFormat(16, 1) = "{0:0}"
                            End If
                    End Select

                ' For memory versions above 10, no heat-mode combo is created, because the heat
                ' mode comes from m_objProgramSetup and decides which rows exist.
                Case Else
                    Select Case m_enumPlatinumType
                        Case ControllerType.EXPRESSHP4, ControllerType.EXPRESSHP5
                            dg_display.SetRowAsHeader(7, 0)
                            dg_display.CellFormat(8, 1) = "{0:0.0}"
                            dg_display.CellFormat(9, 1) = "{0:0.0}"
                            dg_display.CellFormat(10, 1) = "{0:0}"
                            dg_display.SetRowAsHeader(11, 0)
                            dg_display.CellFormat(12, 1) = "{0:0.0}"
                            dg_display.CellFormat(13, 1) = "{0:0.0}"
                            ' Row 14 is the radiant ignition time, shown as a whole number. In
                            ' this layout the cycle heater rows 7 to 10 come before the radiant
                            ' rows 11 to 14.
                            dg_display.CellFormat(14, 1) = "{0:0}"

                            dg_display.SetRowAsHeader(15, 0)
                            dg_display.CellFormat(16, 1) = "{0:0.0}"
                            dg_display.CellFormat(17, 1) = "{0:0.0}"

                            ' In Speed mode the variable heater has two difference rows (16, 17)
                            ' followed directly by the floor heater header at 18. Otherwise a
                            ' response-time row at 18 pushes the floor header to 19 and its rows
                            ' to 20 to 22. This matches the 21 or 23 rows set in
                            ' SetRowsAndColsNum.
                            If m_objProgramSetup.HeatMode = VarHeatMode.Speed Then
                                dg_display.SetRowAsHeader(18, 0)
                                dg_display.CellFormat(19, 1) = "{0:0.0}"
                                dg_display.CellFormat(20, 1) = "{0:0.0}"
                            Else
                                dg_display.CellFormat(18, 1) = "{0:0}"

                                dg_display.SetRowAsHeader(19, 0)
                                dg_display.CellFormat(20, 1) = "{0:0.0}"
                                dg_display.CellFormat(21, 1) = "{0:0.0}"
                                dg_display.CellFormat(22, 1) = "{0:0}"
                            End If
                        Case Else
                            ' Other controller types keep Non_Brood_diff at row 7, so the cycle
                            ' heater block starts at 8, the radiant block at 12, and the variable
                            ' heater header at 16.
                            dg_display.CellFormat(7, 1) = "{0:0.0}"
                            dg_display.SetRowAsHeader(8, 0)
                            dg_display.CellFormat(9, 1) = "{0:0.0}"
                            dg_display.CellFormat(10, 1) = "{0:0.0}"
                            dg_display.CellFormat(11, 1) = "{0:0}"

                            dg_display.SetRowAsHeader(12, 0)
                            dg_display.CellFormat(13, 1) = "{0:0.0}"
                            dg_display.CellFormat(14, 1) = "{0:0.0}"
                            dg_display.CellFormat(15, 1) = "{0:0}"
                            dg_display.SetRowAsHeader(16, 0)
                            dg_display.CellFormat(17, 1) = "{0:0.0}"
                            dg_display.CellFormat(18, 1) = "{0:0.0}"
                            ' Only Normal mode has the response-time row at 19. Speed mode stops
                            ' at row 18, giving the 19 or 20 rows set for Table_Version 3.
                            If m_objProgramSetup.HeatMode = VarHeatMode.Normal Then
                                dg_display.CellFormat(19, 1) = "{0:0}"
                            End If
                    End Select
            End Select
        End If
        ' Always reports success; no case here can return False.
        Return True
    End Function

    ''' <summary>
    ''' Fixes the grid at two columns (label and value) and picks the row count, which
    ''' ConvertDataFromStructureToDataTable also uses as a loop bound. For example, memory version
    ''' 11 on one of the first two controller types gives 23 rows in Normal heat mode (rows 0 to 22)
    ''' and 21 in Speed mode (rows 0 to 20).
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        'Number of columns
        m_intTableTotalColumns = 2

        'Number of rows
        Select Case m_intMemoryVersion
            ' For versions 0 to 7, Table_Version 1 gives 16 rows (no response-time row). Otherwise
            ' version 6 keeps 16 because it has no Non_Brood_diff row, and the rest get 17 so that
            ' row 16 can hold the response time.
            Case 0 To 7
                If m_objSysVariabletHeaters.Table_Version = 1 Then
                    m_intTableTotalRows = 16
                Else
                    If m_intMemoryVersion = 6 Then
                        m_intTableTotalRows = 16
                    Else
                        m_intTableTotalRows = 17
                    End If
                End If
            Case Else
                Select Case m_enumPlatinumType
                    Case ControllerType.EXPRESSHP4, ControllerType.EXPRESSHP5
                        ' Versions 8 to 10 on these controller types always get 21 rows (with the
                        ' floor heater). Only versions above 10 vary with HeatMode.
                        If m_intMemoryVersion > 10 Then
                            If m_objProgramSetup.HeatMode = VarHeatMode.Speed Then
                                m_intTableTotalRows = 21
                            Else
                                m_intTableTotalRows = 23
                            End If
                        Else
                            m_intTableTotalRows = 21
                        End If

                    ' These four controller types show only Offset and Reminder, so the grid has
                    ' just two rows.
                    Case ControllerType.ROTEMGEM, ControllerType.ROTEMGEMP, ControllerType.PLATINUMPRO, ControllerType.G5COMMBOX
                        m_intTableTotalRows = 2

                    Case Else
                        ' The other controller types use the variable heater's Table_Version: 1
                        ' gives 16 rows, 3 depends on HeatMode, and any other value gives 17.
                        If m_objSysVariabletHeaters.Table_Version = 1 Then
                            m_intTableTotalRows = 16
                        Else
                            If m_intMemoryVersion = 6 Then
                                m_intTableTotalRows = 16
                            Else
                                ' With Table_Version 3, Speed mode gives 19 rows (rows 0 to 18)
                                ' and Normal mode 20 rows (rows 0 to 19), matching where the value
                                ' rows end in the layouts for versions above 10.
                                If m_objSysVariabletHeaters.Table_Version = 3 Then
                                    If m_objProgramSetup.HeatMode = VarHeatMode.Speed Then
                                        m_intTableTotalRows = 19
                                    Else
                                        m_intTableTotalRows = 20
                                    End If
                                Else
                                    m_intTableTotalRows = 17
                                End If
                            End If
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Fills the label column with translated text and the value column with record and sub table
    ''' values. Temperature differences go through DiffToView. Counts, times and percentages are
    ''' copied as they are, and mode fields are turned into translated combo labels. It ends by
    ''' storing the filled table in help_array, which ValueValidation then uses as the fallback for
    ''' rejected edits.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        'In this sub we planing the data for the Datagrid.
        'We changing the data types in to string

        Dim i As Integer

        Select Case m_intMemoryVersion
            ' Version 6 labels are keyed by row number with one key skipped. Rows 0 to 6 use keys
            ' 1 to 7 and row 7 uses key 9, so the Non_Brood_diff label (key 8) never appears.
            Case 6
                'Temperature set points
                For i = 0 To 6
                    dg_table(i, 0) = Language.Item("PP_Set_Points" & i + 1)
                Next
                ' From row 7 on, the key is the row number plus 2. Row 8 gets key 10 and row 10
                ' gets key 12, matching the labels the other layouts put at rows 9 to 11.
                dg_table(7, 0) = Language.Item("PP_Set_Points9")
                For i = 8 To 10
                    dg_table(i, 0) = Language.Item("PP_Set_Points" & i + 2)
                Next

                ' These calls pass the key straight to Language rather than through Language.Item,
                ' the same lookup style used for the other named keys in this method.
                dg_table(11, 0) = Language("PP_Set_Points.Var_Heater0")
                dg_table(12, 0) = Language("PP_Set_Points.Var_Heater1")
                dg_table(13, 0) = Language("PP_Set_Points.Var_Heater2")
                dg_table(14, 0) = Language("Sys_VariableHeaters_Struct.VarHeatMode")
                dg_table(15, 0) = Language("Sys_VariableHeaters_Struct.ResponseTime") ' "Response time"


                'temperature curve variables
                dg_table(0, 1) = DiffToView(m_structSysTempCurve.Offset)
                ' Values that use DiffToView here are read back through DiffToTransmit in
                ' UpdateStruct, so the grid shows the converted form while the record keeps its
                ' own form.
                dg_table(1, 1) = DiffToView(m_structSysTempCurve.Reminder)
                dg_table(2, 1) = DiffToView(m_structSysTempCurve.Target_Hyst)
                dg_table(3, 1) = DiffToView(m_structSysTempCurve.Heater_Hyst)
                dg_table(4, 1) = m_structSysTempCurve.Temp_Comp_Percent
                dg_table(5, 1) = DiffToView(m_structSysTempCurve.Fast_Cool_respond)
                ' The stored Min_Heater number, trimmed after conversion to text, picks the combo
                ' label. A value of 2 shows the text for "PP_Min_Vent_Combo2".
                dg_table(6, 1) = Language.Item("PP_Min_Vent_Combo" & Trim(m_structSysTempCurve.Min_Heater))
                ' An empty value marks the header row that PrepareGridForDisplay sets in the label
                ' column.
                dg_table(7, 1) = ""

                ' The radiant values are read from the sub table's public structure, so
                ' m_objSysRadiantHeaters must be set for this layout.
                dg_table(8, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff)
                dg_table(9, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
                dg_table(10, 1) = m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time
                'empty row
                dg_table(11, 1) = ""

                ' The variable heater values come through the sub table's own members rather than
                ' a structure field, and its mode is shown as a "PP_VarHeatMode" label.
                dg_table(12, 1) = DiffToView(m_objSysVariabletHeaters.LowOutputTemperatureDiff)
                dg_table(13, 1) = DiffToView(m_objSysVariabletHeaters.HighOutputTemperatureDiff)
                dg_table(14, 1) = Language("PP_VarHeatMode" & Trim(m_objSysVariabletHeaters.VarHeatMode))
                dg_table(15, 1) = m_objSysVariabletHeaters.ResponseTime

            ' Labels are numbered by row up to m_intTableTotalRows - 3. With 17 rows that covers
            ' rows 0 to 14, and rows 12 to 14 are then overwritten with the variable heater
            ' labels. With 16 rows the loop stops at 13.
            Case 0 To 5, 7
                For i = 0 To m_intTableTotalRows - 3
                    dg_table(i, 0) = Language.Item("PP_Set_Points" & i + 1)
                Next

                ' These overwrite the numbered labels the loop placed at rows 12 to 14 and set row
                ' 15. Moving them before the loop would let the numbered keys win.
                dg_table(12, 0) = Language("PP_Set_Points.Var_Heater0")
                dg_table(13, 0) = Language("PP_Set_Points.Var_Heater1")
                dg_table(14, 0) = Language("PP_Set_Points.Var_Heater2")
                dg_table(15, 0) = Language("Sys_VariableHeaters_Struct.VarHeatMode")
                ' Row 16 is labeled and filled only for Table_Version 2, which is also the only
                ' case here with 17 rows.
                If m_objSysVariabletHeaters.Table_Version = 2 Then
                    dg_table(16, 0) = Language("Sys_VariableHeaters_Struct.ResponseTime") ' "Response time"
                End If
                'Main struct
                dg_table(0, 1) = DiffToView(m_structSysTempCurve.Offset)
                dg_table(1, 1) = DiffToView(m_structSysTempCurve.Reminder)
                dg_table(2, 1) = DiffToView(m_structSysTempCurve.Target_Hyst)
                dg_table(3, 1) = DiffToView(m_structSysTempCurve.Heater_Hyst)
                dg_table(4, 1) = m_structSysTempCurve.Temp_Comp_Percent
                dg_table(5, 1) = DiffToView(m_structSysTempCurve.Fast_Cool_respond)
                dg_table(6, 1) = Language.Item("PP_Min_Vent_Combo" & Trim(m_structSysTempCurve.Min_Heater))
                ' This layout includes Non_Brood_diff at row 7, so the radiant block starts at row
                ' 9 with a blank header at row 8.
                dg_table(7, 1) = DiffToView(m_structSysTempCurve.Non_Brood_diff)

                'rad header
                dg_table(8, 1) = ""
                ' The radiant rows are one lower than in version 6, and UpdateStruct reads them
                ' from rows 9 to 11 for the same reason.
                dg_table(9, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff)
                dg_table(10, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
                dg_table(11, 1) = m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time
                'var heaters hedaer
                dg_table(12, 1) = ""
                dg_table(13, 1) = DiffToView(m_objSysVariabletHeaters.LowOutputTemperatureDiff)
                dg_table(14, 1) = DiffToView(m_objSysVariabletHeaters.HighOutputTemperatureDiff)
                dg_table(15, 1) = Language("PP_VarHeatMode" & Trim(m_objSysVariabletHeaters.VarHeatMode))
                If m_objSysVariabletHeaters.Table_Version = 2 Then
                    dg_table(16, 1) = m_objSysVariabletHeaters.ResponseTime
                End If

            ' Versions 8 to 10 use one case here. PrepareGridForDisplay splits them (8 alone, 9
            ' and 10 with the older versions), but its row numbers agree with the ones filled
            ' below.
            Case 8 To 10
                Select Case m_enumPlatinumType
                    Case ControllerType.EXPRESSHP4, ControllerType.EXPRESSHP5
                        For i = 0 To 6
                            dg_table(i, 0) = Language.Item("PP_Set_Points" & i + 1)
                        Next
                        dg_table(7, 0) = Language.Item("PP_Set_Points9")
                        For i = 8 To 10
                            dg_table(i, 0) = Language.Item("PP_Set_Points" & i + 2)
                        Next

                        dg_table(11, 0) = Language("PP_Set_Points.Var_Heater0")
                        dg_table(12, 0) = Language("PP_Set_Points.Var_Heater1")
                        dg_table(13, 0) = Language("PP_Set_Points.Var_Heater2")
                        dg_table(14, 0) = Language("Sys_VariableHeaters_Struct.VarHeatMode")
                        dg_table(15, 0) = Language("Sys_VariableHeaters_Struct.ResponseTime") ' "Response time"

                        ' The floor heater block uses rows 16 to 20, giving 21 rows in total as
                        ' set in SetRowsAndColsNum for these controller types.
                        dg_table(16, 0) = Language("m_objSysFloorHeater.Header")
                        dg_table(17, 0) = Language("m_objSysFloorHeater.LowOutputTemperatureDiff")
                        dg_table(18, 0) = Language("m_objSysFloorHeater.HighOutputTemperatureDiff")
                        dg_table(19, 0) = Language("m_objSysFloorHeater.Mode") ' "Mode"
                        dg_table(20, 0) = Language("m_objSysFloorHeater.ResponseTime") ' "Response time"


                        dg_table(0, 1) = DiffToView(m_structSysTempCurve.Offset)
                        dg_table(1, 1) = DiffToView(m_structSysTempCurve.Reminder)
                        dg_table(2, 1) = DiffToView(m_structSysTempCurve.Target_Hyst)
                        dg_table(3, 1) = DiffToView(m_structSysTempCurve.Heater_Hyst)
                        dg_table(4, 1) = m_structSysTempCurve.Temp_Comp_Percent
                        dg_table(5, 1) = DiffToView(m_structSysTempCurve.Fast_Cool_respond)
                        dg_table(6, 1) = Language.Item("PP_Min_Vent_Combo" & Trim(m_structSysTempCurve.Min_Heater))
                        dg_table(7, 1) = ""

                        dg_table(8, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff)
                        dg_table(9, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
                        dg_table(10, 1) = m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time
                        dg_table(11, 1) = "" 'empty row

                        dg_table(12, 1) = DiffToView(m_objSysVariabletHeaters.LowOutputTemperatureDiff)
                        dg_table(13, 1) = DiffToView(m_objSysVariabletHeaters.HighOutputTemperatureDiff)
                        dg_table(14, 1) = Language("PP_VarHeatMode" & Trim(m_objSysVariabletHeaters.VarHeatMode))
                        dg_table(15, 1) = m_objSysVariabletHeaters.ResponseTime

                        dg_table(16, 1) = "" 'empty row
                        dg_table(17, 1) = DiffToView(m_objSysFloorHeater.LowOutputTemperatureDiff)
                        dg_table(18, 1) = DiffToView(m_objSysFloorHeater.HighOutputTemperatureDiff)
                        ' The floor heater mode is shown with the same "PP_VarHeatMode" labels as
                        ' the variable heater mode.
                        dg_table(19, 1) = Language("PP_VarHeatMode" & Trim(m_objSysFloorHeater.Mode))
                        dg_table(20, 1) = m_objSysFloorHeater.ResponseTime

                    ' With the two-row size, the loop labels only rows 0 and 1 and only Offset and
                    ' Reminder are shown. No sub table is read in this case.
                    Case ControllerType.ROTEMGEM, ControllerType.ROTEMGEMP, ControllerType.PLATINUMPRO, ControllerType.G5COMMBOX
                        For i = 0 To m_intTableTotalRows - 1
                            dg_table(i, 0) = Language.Item("PP_Set_Points" & i + 1)
                        Next
                        dg_table(0, 1) = DiffToView(m_structSysTempCurve.Offset)
                        dg_table(1, 1) = DiffToView(m_structSysTempCurve.Reminder)

                    Case Else
                        ' The loop bound follows the row count. With 17 rows it labels rows 0 to
                        ' 14, and the Table_Version cases below overwrite the labels from row 12
                        ' on.
                        For i = 0 To m_intTableTotalRows - 3
                            dg_table(i, 0) = Language.Item("PP_Set_Points" & i + 1)
                        Next

                        dg_table(0, 1) = DiffToView(m_structSysTempCurve.Offset)
                        dg_table(1, 1) = DiffToView(m_structSysTempCurve.Reminder)
                        dg_table(2, 1) = DiffToView(m_structSysTempCurve.Target_Hyst)
                        dg_table(3, 1) = DiffToView(m_structSysTempCurve.Heater_Hyst)
                        dg_table(4, 1) = m_structSysTempCurve.Temp_Comp_Percent
                        dg_table(5, 1) = DiffToView(m_structSysTempCurve.Fast_Cool_respond)
                        dg_table(6, 1) = Language.Item("PP_Min_Vent_Combo" & Trim(m_structSysTempCurve.Min_Heater))
                        dg_table(7, 1) = DiffToView(m_structSysTempCurve.Non_Brood_diff)

                        dg_table(8, 1) = ""
                        dg_table(9, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff)
                        dg_table(10, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
                        dg_table(11, 1) = m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time

                        dg_table(12, 1) = ""
                        ' The variable heater block changes with Table_Version. Versions 1 and 2
                        ' show the two output differences and the mode, and version 2 adds a
                        ' response time at row 16. Any other value uses the HeatMode cases.
                        Select Case m_objSysVariabletHeaters.Table_Version
                            Case 1, 2
                                dg_table(12, 0) = Language("PP_Set_Points.Var_Heater0")
                                dg_table(13, 0) = Language("PP_Set_Points.Var_Heater1")
                                dg_table(14, 0) = Language("PP_Set_Points.Var_Heater2")
                                dg_table(15, 0) = Language("Sys_VariableHeaters_Struct.VarHeatMode")

                                dg_table(13, 1) = DiffToView(m_objSysVariabletHeaters.LowOutputTemperatureDiff)
                                dg_table(14, 1) = DiffToView(m_objSysVariabletHeaters.HighOutputTemperatureDiff)
                                dg_table(15, 1) = Language("PP_VarHeatMode" & Trim(m_objSysVariabletHeaters.VarHeatMode))

                                If m_objSysVariabletHeaters.Table_Version = 2 Then
                                    dg_table(16, 0) = Language("Sys_VariableHeaters_Struct.ResponseTime") ' "Response time"
                                    dg_table(16, 1) = m_objSysVariabletHeaters.ResponseTime
                                End If

                            Case Else
                                ' In Normal mode the variable heater rows show DiffAboveHeat,
                                ' DiffBelowHeat and ResponseTime instead of the output differences
                                ' and mode.
                                If m_objProgramSetup.HeatMode = VarHeatMode.Normal Then
                                    dg_table(12, 0) = Language("PP_Set_Points.Var_Heater0")
                                    dg_table(13, 0) = Language("Sys_VariableHeaters_Struct.Diff_Above_Heat")
                                    dg_table(14, 0) = Language("Sys_VariableHeaters_Struct.Diff_Below_Heat")
                                    dg_table(15, 0) = Language("Sys_VariableHeaters_Struct.ResponseTime") ' "Response time"

                                    dg_table(13, 1) = DiffToView(m_objSysVariabletHeaters.DiffAboveHeat)
                                    dg_table(14, 1) = DiffToView(m_objSysVariabletHeaters.DiffBelowHeat)
                                    dg_table(15, 1) = m_objSysVariabletHeaters.ResponseTime
                                Else
                                    ' In Speed mode only the two output differences are filled, at
                                    ' rows 13 and 14, under the row-12 header.
                                    dg_table(12, 0) = Language("PP_Set_Points.Var_Heater0")
                                    dg_table(13, 0) = Language("PP_Set_Points.Var_Heater1")
                                    dg_table(14, 0) = Language("PP_Set_Points.Var_Heater2")
                                    dg_table(13, 1) = DiffToView(m_objSysVariabletHeaters.LowOutputTemperatureDiff)
                                    dg_table(14, 1) = DiffToView(m_objSysVariabletHeaters.HighOutputTemperatureDiff)
                                End If
                        End Select

                End Select

            ' Versions above 10 label each row with a key named after the field it shows, not with
            ' numbered keys, so the loop bound no longer affects the labels.
            Case Else
                Select Case m_enumPlatinumType
                    Case ControllerType.EXPRESSHP4, ControllerType.EXPRESSHP5
                        ' These two controller types have no Non_Brood_diff row, so the cycle
                        ' heater header comes right after Min_Heater at row 7.
                        dg_table(0, 0) = Language("Sys_TempCurve_Struct.Offset")
                        dg_table(1, 0) = Language("Sys_TempCurve_Struct.Reminder")
                        dg_table(2, 0) = Language("Sys_TempCurve_Struct.Target_Hyst")
                        dg_table(3, 0) = Language("Sys_TempCurve_Struct.Heater_Hyst")
                        dg_table(4, 0) = Language("Sys_TempCurve_Struct.Temp_Comp_Percent")
                        dg_table(5, 0) = Language("Sys_TempCurve_Struct.Fast_Cool_respond")
                        dg_table(6, 0) = Language("Sys_TempCurve_Struct.Min_Heater")

                        ' The cycle heater block (header, two differences, minimum on time) comes
                        ' before the radiant block in this layout, unlike versions 10 and below.
                        dg_table(7, 0) = Language("PP_Set_Points.Var_CycleHeater0")
                        dg_table(8, 0) = Language("m_objSysCycleHeater.Low_Diff")
                        dg_table(9, 0) = Language("m_objSysCycleHeater.High_Diff")
                        dg_table(10, 0) = Language("m_objSysCycleHeater.Min_On_Time")

                        dg_table(11, 0) = Language("Sys_Param_Radiant_Header")
                        dg_table(12, 0) = Language("Sys_RadiantHeaters_Struct.Rad_Diff")
                        dg_table(13, 0) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff")
                        dg_table(14, 0) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
                        dg_table(15, 0) = Language("PP_Set_Points.Var_Heater0")

                        dg_table(0, 1) = DiffToView(m_structSysTempCurve.Offset)
                        dg_table(1, 1) = DiffToView(m_structSysTempCurve.Reminder)
                        dg_table(2, 1) = DiffToView(m_structSysTempCurve.Target_Hyst)
                        dg_table(3, 1) = DiffToView(m_structSysTempCurve.Heater_Hyst)
                        dg_table(4, 1) = m_structSysTempCurve.Temp_Comp_Percent
                        dg_table(5, 1) = DiffToView(m_structSysTempCurve.Fast_Cool_respond)
                        dg_table(6, 1) = Language.Item("PP_Min_Vent_Combo" & Trim(m_structSysTempCurve.Min_Heater))
                        dg_table(7, 1) = ""

                        ' m_objSysCycleHeater is read directly, so it must have been attached in
                        ' InitializeTable for this layout.
                        dg_table(8, 1) = DiffToView(m_objSysCycleHeater.Low_Diff)
                        dg_table(9, 1) = DiffToView(m_objSysCycleHeater.High_Diff)
                        dg_table(10, 1) = m_objSysCycleHeater.Min_On_Time

                        dg_table(11, 1) = ""
                        dg_table(12, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff)
                        dg_table(13, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
                        dg_table(14, 1) = m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time
                        dg_table(15, 1) = ""

                        ' In Speed mode the variable heater shows output differences at rows 16
                        ' and 17, then the floor heater header and its two output differences at
                        ' rows 18 to 20.
                        If m_objProgramSetup.HeatMode = VarHeatMode.Speed Then
                            dg_table(16, 0) = Language("PP_Set_Points.Var_Heater1")
                            dg_table(17, 0) = Language("PP_Set_Points.Var_Heater2")
                            dg_table(18, 0) = Language("m_objSysFloorHeater.Header")
                            dg_table(19, 0) = Language("m_objSysFloorHeater.LowOutputTemperatureDiff")
                            dg_table(20, 0) = Language("m_objSysFloorHeater.HighOutputTemperatureDiff")

                            dg_table(16, 1) = DiffToView(m_objSysVariabletHeaters.LowOutputTemperatureDiff)
                            dg_table(17, 1) = DiffToView(m_objSysVariabletHeaters.HighOutputTemperatureDiff)
                            dg_table(18, 1) = ""
                            dg_table(19, 1) = DiffToView(m_objSysFloorHeater.LowOutputTemperatureDiff)
                            dg_table(20, 1) = DiffToView(m_objSysFloorHeater.HighOutputTemperatureDiff)
                        Else
                            ' In Normal mode each heater shows above/below differences and a
                            ' response time. The variable heater uses rows 16 to 18, and the floor
                            ' heater has its header at 19 and values at 20 to 22.
                            dg_table(16, 0) = Language("Sys_VariableHeaters_Struct.Diff_Above_Heat")
                            dg_table(17, 0) = Language("Sys_VariableHeaters_Struct.Diff_Below_Heat")
                            dg_table(18, 0) = Language("Sys_VariableHeaters_Struct.ResponseTime") ' "Response time"
                            dg_table(19, 0) = Language("m_objSysFloorHeater.Header")
                            dg_table(20, 0) = Language("Sys_VariableHeaters_Struct.Diff_Above_Heat")
                            dg_table(21, 0) = Language("Sys_VariableHeaters_Struct.Diff_Below_Heat")
                            dg_table(22, 0) = Language("m_objSysFloorHeater.ResponseTime") ' "Response time"

                            dg_table(16, 1) = DiffToView(m_objSysVariabletHeaters.DiffAboveHeat)
                            dg_table(17, 1) = DiffToView(m_objSysVariabletHeaters.DiffBelowHeat)
                            dg_table(18, 1) = m_objSysVariabletHeaters.ResponseTime
                            dg_table(19, 1) = ""
                            dg_table(20, 1) = DiffToView(m_objSysFloorHeater.DiffAboveHeat)
                            dg_table(21, 1) = DiffToView(m_objSysFloorHeater.DiffBelowHeat)
                            dg_table(22, 1) = m_objSysFloorHeater.ResponseTime
                        End If

                    ' Same two-row content as in versions 8 to 10.
                    Case ControllerType.ROTEMGEM, ControllerType.ROTEMGEMP, ControllerType.PLATINUMPRO, ControllerType.G5COMMBOX
                        For i = 0 To m_intTableTotalRows - 1
                            dg_table(i, 0) = Language.Item("PP_Set_Points" & i + 1)
                        Next
                        dg_table(0, 1) = DiffToView(m_structSysTempCurve.Offset)
                        dg_table(1, 1) = DiffToView(m_structSysTempCurve.Reminder)

                    ' Other controller types add Non_Brood_diff at row 7, so each later block is
                    ' one row lower than in the case above, and no floor heater rows exist.
                    Case Else
                        dg_table(0, 0) = Language("Sys_TempCurve_Struct.Offset")
                        dg_table(1, 0) = Language("Sys_TempCurve_Struct.Reminder")
                        dg_table(2, 0) = Language("Sys_TempCurve_Struct.Target_Hyst")
                        dg_table(3, 0) = Language("Sys_TempCurve_Struct.Heater_Hyst")
                        dg_table(4, 0) = Language("Sys_TempCurve_Struct.Temp_Comp_Percent")
                        dg_table(5, 0) = Language("Sys_TempCurve_Struct.Fast_Cool_respond")
                        dg_table(6, 0) = Language("Sys_TempCurve_Struct.Min_Heater")
                        ' Row 7 is the field that the first two controller types leave out, and it
                        ' is why their block rows differ by one.
                        dg_table(7, 0) = Language("Sys_TempCurve_Struct.Non_Brood_diff")

                        dg_table(8, 0) = Language("PP_Set_Points.Var_CycleHeater0")
                        dg_table(9, 0) = Language("m_objSysCycleHeater.Low_Diff")
                        dg_table(10, 0) = Language("m_objSysCycleHeater.High_Diff")
                        dg_table(11, 0) = Language("m_objSysCycleHeater.Min_On_Time")

                        dg_table(12, 0) = Language("Sys_Param_Radiant_Header")
                        dg_table(13, 0) = Language("Sys_RadiantHeaters_Struct.Rad_Diff")
                        dg_table(14, 0) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff")
                        dg_table(15, 0) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
                        dg_table(16, 0) = Language("PP_Set_Points.Var_Heater0")

                        dg_table(0, 1) = DiffToView(m_structSysTempCurve.Offset)
                        dg_table(1, 1) = DiffToView(m_structSysTempCurve.Reminder)
                        dg_table(2, 1) = DiffToView(m_structSysTempCurve.Target_Hyst)
                        dg_table(3, 1) = DiffToView(m_structSysTempCurve.Heater_Hyst)
                        dg_table(4, 1) = m_structSysTempCurve.Temp_Comp_Percent
                        dg_table(5, 1) = DiffToView(m_structSysTempCurve.Fast_Cool_respond)
                        dg_table(6, 1) = Language.Item("PP_Min_Vent_Combo" & Trim(m_structSysTempCurve.Min_Heater))
                        dg_table(7, 1) = DiffToView(m_structSysTempCurve.Non_Brood_diff)

                        dg_table(8, 1) = ""
                        ' Cycle heater values at rows 9 to 11 line up with the rows UpdateStruct
                        ' reads for this case.
                        dg_table(9, 1) = DiffToView(m_objSysCycleHeater.Low_Diff)
                        dg_table(10, 1) = DiffToView(m_objSysCycleHeater.High_Diff)
                        dg_table(11, 1) = m_objSysCycleHeater.Min_On_Time

                        dg_table(12, 1) = ""
                        dg_table(13, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff)
                        dg_table(14, 1) = DiffToView(m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
                        dg_table(15, 1) = m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time

                        dg_table(16, 1) = ""
                        ' Speed mode ends at row 18 and Normal mode at row 19, giving the 19 and
                        ' 20 rows that SetRowsAndColsNum sets for Table_Version 3.
                        If m_objProgramSetup.HeatMode = VarHeatMode.Speed Then
                            dg_table(17, 0) = Language("PP_Set_Points.Var_Heater1")
                            dg_table(18, 0) = Language("PP_Set_Points.Var_Heater2")

                            dg_table(17, 1) = DiffToView(m_objSysVariabletHeaters.LowOutputTemperatureDiff)
                            dg_table(18, 1) = DiffToView(m_objSysVariabletHeaters.HighOutputTemperatureDiff)
                        Else
                            dg_table(17, 0) = Language("Sys_VariableHeaters_Struct.Diff_Above_Heat")
                            dg_table(18, 0) = Language("Sys_VariableHeaters_Struct.Diff_Below_Heat")
                            dg_table(19, 0) = Language("Sys_VariableHeaters_Struct.ResponseTime") ' "Response time"
                            dg_table(17, 1) = DiffToView(m_objSysVariabletHeaters.DiffAboveHeat)
                            dg_table(18, 1) = DiffToView(m_objSysVariabletHeaters.DiffBelowHeat)
                            dg_table(19, 1) = m_objSysVariabletHeaters.ResponseTime
                        End If
                End Select
        End Select
        ' Called after every value is in place, so help_array holds the full filled table. Later
        ' edits that ValueValidation rejects fall back to these values.
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Writes the edited grid back into the record and the sub tables, using the same row numbers
    ''' ConvertDataFromStructureToDataTable used for the current case. DiffToTransmit reverses the
    ''' display conversion, and plain values are assigned with implicit conversion. Combo rows are
    ''' read from dg_display rather than dg_table. Rows left out of a case keep their previous
    ''' stored values. AbortTransmit is never set here.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        'In this sub we converting the data from the dg_table array to the desired data structures

        Select Case m_intMemoryVersion
            ' Version 6 skips row 7 (blank header) and row 11 (blank header), so the radiant
            ' values come from rows 8 to 10 and the variable heater values from rows 12 to 15.
            Case 6
                'Temperature set points
                m_structSysTempCurve.Offset = DiffToTransmit(dg_table(0, 1))
                m_structSysTempCurve.Reminder = DiffToTransmit(dg_table(1, 1))
                m_structSysTempCurve.Target_Hyst = DiffToTransmit(dg_table(2, 1))
                m_structSysTempCurve.Heater_Hyst = DiffToTransmit(dg_table(3, 1))
                m_structSysTempCurve.Temp_Comp_Percent = dg_table(4, 1)
                m_structSysTempCurve.Fast_Cool_respond = DiffToTransmit(dg_table(5, 1))
                ' dg_table(6, 1) holds the translated combo label, so the value is taken from the
                ' display grid instead.
                m_structSysTempCurve.Min_Heater = dg_display.Item(6, 1)

                m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff = DiffToTransmit(dg_table(8, 1))
                m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(dg_table(9, 1))
                m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = dg_table(10, 1)
                'empty line 11
                m_objSysVariabletHeaters.LowOutputTemperatureDiff = DiffToTransmit(dg_table(12, 1))
                m_objSysVariabletHeaters.HighOutputTemperatureDiff = DiffToTransmit(dg_table(13, 1))
                m_objSysVariabletHeaters.VarHeatMode = dg_display.Item(14, 1)
                m_objSysVariabletHeaters.ResponseTime = dg_table(15, 1)

            ' This layout includes Non_Brood_diff at row 7, so each sub table row is one higher
            ' than in version 6.
            Case 0 To 5, 7
                'Main struct
                m_structSysTempCurve.Offset = DiffToTransmit(dg_table(0, 1))
                m_structSysTempCurve.Reminder = DiffToTransmit(dg_table(1, 1))
                m_structSysTempCurve.Target_Hyst = DiffToTransmit(dg_table(2, 1))
                m_structSysTempCurve.Heater_Hyst = DiffToTransmit(dg_table(3, 1))
                m_structSysTempCurve.Temp_Comp_Percent = dg_table(4, 1)
                m_structSysTempCurve.Fast_Cool_respond = DiffToTransmit(dg_table(5, 1))
                ' Same combo read as above: the value comes from the display grid, not the label
                ' text in the table.
                m_structSysTempCurve.Min_Heater = dg_display.Item(6, 1)
                m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(dg_table(7, 1))

                'rad header
                m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff = DiffToTransmit(dg_table(9, 1))
                ' Radiant rows 9 to 11 follow the blank header at row 8 that
                ' ConvertDataFromStructureToDataTable writes.
                m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(dg_table(10, 1))
                m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = dg_table(11, 1)
                'var heaters hedaer
                m_objSysVariabletHeaters.LowOutputTemperatureDiff = DiffToTransmit(dg_table(13, 1))
                m_objSysVariabletHeaters.HighOutputTemperatureDiff = DiffToTransmit(dg_table(14, 1))

                ' The heat mode is read from the combo at row 15. Row 16 is read only for
                ' Table_Version 2, the only version that displays it.
                m_objSysVariabletHeaters.VarHeatMode = dg_display.Item(15, 1)
                If m_objSysVariabletHeaters.Table_Version = 2 Then
                    m_objSysVariabletHeaters.ResponseTime = dg_table(16, 1)
                End If

            ' Row numbers match the versions 8 to 10 case of ConvertDataFromStructureToDataTable,
            ' grouped by the same controller types.
            Case 8 To 10
                Select Case m_enumPlatinumType
                    ' Same layout as version 6 with the floor heater block added at rows 17 to 20.
                    ' All three sub tables are written, so all three must be attached.
                    Case ControllerType.EXPRESSHP4, ControllerType.EXPRESSHP5
                        'Main struct
                        m_structSysTempCurve.Offset = DiffToTransmit(dg_table(0, 1))
                        m_structSysTempCurve.Reminder = DiffToTransmit(dg_table(1, 1))
                        m_structSysTempCurve.Target_Hyst = DiffToTransmit(dg_table(2, 1))
                        m_structSysTempCurve.Heater_Hyst = DiffToTransmit(dg_table(3, 1))
                        m_structSysTempCurve.Temp_Comp_Percent = dg_table(4, 1)
                        m_structSysTempCurve.Fast_Cool_respond = DiffToTransmit(dg_table(5, 1))
                        m_structSysTempCurve.Min_Heater = dg_display.Item(6, 1)

                        m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff = DiffToTransmit(dg_table(8, 1))
                        m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(dg_table(9, 1))
                        m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = dg_table(10, 1)
                        'var heaters hedaer
                        m_objSysVariabletHeaters.LowOutputTemperatureDiff = DiffToTransmit(dg_table(12, 1))
                        m_objSysVariabletHeaters.HighOutputTemperatureDiff = DiffToTransmit(dg_table(13, 1))
                        m_objSysVariabletHeaters.VarHeatMode = dg_display.Item(14, 1)
                        m_objSysVariabletHeaters.ResponseTime = dg_table(15, 1)
                        ' The floor heater values come from rows 17 to 20, below the blank header
                        ' row 16. Its mode comes from the combo at row 19.
                        m_objSysFloorHeater.LowOutputTemperatureDiff = DiffToTransmit(dg_table(17, 1))
                        m_objSysFloorHeater.HighOutputTemperatureDiff = DiffToTransmit(dg_table(18, 1))
                        m_objSysFloorHeater.Mode = dg_display.Item(19, 1)
                        m_objSysFloorHeater.ResponseTime = dg_table(20, 1)

                    ' Only Offset and Reminder are written, matching the two-row grid, and no sub
                    ' table is changed.
                    Case ControllerType.ROTEMGEM, ControllerType.ROTEMGEMP, ControllerType.PLATINUMPRO, ControllerType.G5COMMBOX
                        'Main struct
                        m_structSysTempCurve.Offset = DiffToTransmit(dg_table(0, 1))
                        m_structSysTempCurve.Reminder = DiffToTransmit(dg_table(1, 1))

                    ' Rows 0 to 7 and the radiant rows 9 to 11 have the same positions for every
                    ' Table_Version. Only the variable heater rows depend on it.
                    Case Else
                        'Main struct
                        m_structSysTempCurve.Offset = DiffToTransmit(dg_table(0, 1))
                        m_structSysTempCurve.Reminder = DiffToTransmit(dg_table(1, 1))
                        m_structSysTempCurve.Target_Hyst = DiffToTransmit(dg_table(2, 1))
                        m_structSysTempCurve.Heater_Hyst = DiffToTransmit(dg_table(3, 1))
                        m_structSysTempCurve.Temp_Comp_Percent = dg_table(4, 1)
                        m_structSysTempCurve.Fast_Cool_respond = DiffToTransmit(dg_table(5, 1))
                        m_structSysTempCurve.Min_Heater = dg_display.Item(6, 1)
                        m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(dg_table(7, 1))

                        m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff = DiffToTransmit(dg_table(9, 1))
                        m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(dg_table(10, 1))
                        m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = dg_table(11, 1)

                        ' Table_Version 1 and 2 write the output differences and mode. Version 2
                        ' also writes the response time from row 16. Any other version uses
                        ' HeatMode, as the fill method did.
                        Select Case m_objSysVariabletHeaters.Table_Version
                            Case 1
                                m_objSysVariabletHeaters.LowOutputTemperatureDiff = DiffToTransmit(dg_table(13, 1))
                                m_objSysVariabletHeaters.HighOutputTemperatureDiff = DiffToTransmit(dg_table(14, 1))
                                m_objSysVariabletHeaters.VarHeatMode = dg_display.Item(15, 1)
                            Case 2
                                m_objSysVariabletHeaters.LowOutputTemperatureDiff = DiffToTransmit(dg_table(13, 1))
                                m_objSysVariabletHeaters.HighOutputTemperatureDiff = DiffToTransmit(dg_table(14, 1))
                                m_objSysVariabletHeaters.VarHeatMode = dg_display.Item(15, 1)
                                m_objSysVariabletHeaters.ResponseTime = dg_table(16, 1)
                            Case Else
                                ' Normal mode writes DiffAboveHeat, DiffBelowHeat and ResponseTime
                                ' from rows 13 to 15. Speed mode writes only the two output
                                ' differences from the same rows 13 and 14.
                                If m_objProgramSetup.HeatMode = VarHeatMode.Normal Then
                                    m_objSysVariabletHeaters.DiffAboveHeat = DiffToTransmit(dg_table(13, 1))
                                    m_objSysVariabletHeaters.DiffBelowHeat = DiffToTransmit(dg_table(14, 1))
                                    m_objSysVariabletHeaters.ResponseTime = dg_table(15, 1)
                                Else
                                    m_objSysVariabletHeaters.LowOutputTemperatureDiff = DiffToTransmit(dg_table(13, 1))
                                    m_objSysVariabletHeaters.HighOutputTemperatureDiff = DiffToTransmit(dg_table(14, 1))
                                End If
                        End Select

                End Select

            ' Versions above 10 read the cycle heater block too, and for the first two controller
            ' types the floor heater as well, so those sub tables must be attached.
            Case Else
                Select Case m_enumPlatinumType
                    Case ControllerType.EXPRESSHP4, ControllerType.EXPRESSHP5
                        'Main struct
                        m_structSysTempCurve.Offset = DiffToTransmit(dg_table(0, 1))
                        m_structSysTempCurve.Reminder = DiffToTransmit(dg_table(1, 1))
                        m_structSysTempCurve.Target_Hyst = DiffToTransmit(dg_table(2, 1))
                        m_structSysTempCurve.Heater_Hyst = DiffToTransmit(dg_table(3, 1))
                        m_structSysTempCurve.Temp_Comp_Percent = dg_table(4, 1)
                        m_structSysTempCurve.Fast_Cool_respond = DiffToTransmit(dg_table(5, 1))
                        m_structSysTempCurve.Min_Heater = dg_display.Item(6, 1)

                        ' For these controller types the cycle heater rows are 8 to 10 and the
                        ' radiant rows 12 to 14, the order used by the display layout for versions
                        ' above 10.
                        m_objSysCycleHeater.Low_Diff = DiffToTransmit(dg_table(8, 1))
                        m_objSysCycleHeater.High_Diff = DiffToTransmit(dg_table(9, 1))
                        m_objSysCycleHeater.Min_On_Time = dg_table(10, 1)

                        m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff = DiffToTransmit(dg_table(12, 1))
                        m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(dg_table(13, 1))
                        m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = dg_table(14, 1)

                        ' Speed mode reads output differences from rows 16, 17, 19 and 20,
                        ' skipping the floor header at 18. Normal mode reads the variable heater
                        ' at 16 to 18 and the floor heater at 20 to 22, skipping its header at 19.
                        If m_objProgramSetup.HeatMode = VarHeatMode.Speed Then
                            m_objSysVariabletHeaters.LowOutputTemperatureDiff = DiffToTransmit(dg_table(16, 1))
                            m_objSysVariabletHeaters.HighOutputTemperatureDiff = DiffToTransmit(dg_table(17, 1))
                            m_objSysFloorHeater.LowOutputTemperatureDiff = DiffToTransmit(dg_table(19, 1))
                            m_objSysFloorHeater.HighOutputTemperatureDiff = DiffToTransmit(dg_table(20, 1))
                        Else
                            m_objSysVariabletHeaters.DiffAboveHeat = DiffToTransmit(dg_table(16, 1))
                            m_objSysVariabletHeaters.DiffBelowHeat = DiffToTransmit(dg_table(17, 1))
                            m_objSysVariabletHeaters.ResponseTime = dg_table(18, 1)
                            m_objSysFloorHeater.DiffAboveHeat = DiffToTransmit(dg_table(20, 1))
                            m_objSysFloorHeater.DiffBelowHeat = DiffToTransmit(dg_table(21, 1))
                            m_objSysFloorHeater.ResponseTime = dg_table(22, 1)
                        End If

                    ' Only the two values shown in the two-row grid are written back.
                    Case ControllerType.ROTEMGEM, ControllerType.ROTEMGEMP, ControllerType.PLATINUMPRO, ControllerType.G5COMMBOX
                        'Main struct
                        m_structSysTempCurve.Offset = DiffToTransmit(dg_table(0, 1))
                        m_structSysTempCurve.Reminder = DiffToTransmit(dg_table(1, 1))

                    ' With Non_Brood_diff at row 7, the cycle heater rows are 9 to 11, the radiant
                    ' rows 13 to 15 and the variable heater rows from 17.
                    Case Else
                        'Main struct
                        m_structSysTempCurve.Offset = DiffToTransmit(dg_table(0, 1))
                        m_structSysTempCurve.Reminder = DiffToTransmit(dg_table(1, 1))
                        m_structSysTempCurve.Target_Hyst = DiffToTransmit(dg_table(2, 1))
                        m_structSysTempCurve.Heater_Hyst = DiffToTransmit(dg_table(3, 1))
                        m_structSysTempCurve.Temp_Comp_Percent = dg_table(4, 1)
                        m_structSysTempCurve.Fast_Cool_respond = DiffToTransmit(dg_table(5, 1))
                        m_structSysTempCurve.Min_Heater = dg_display.Item(6, 1)
                        m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(dg_table(7, 1))

                        m_objSysCycleHeater.Low_Diff = DiffToTransmit(dg_table(9, 1))
                        m_objSysCycleHeater.High_Diff = DiffToTransmit(dg_table(10, 1))
                        m_objSysCycleHeater.Min_On_Time = dg_table(11, 1)

                        m_objSysRadiantHeaters.m_structRadiantHeaters.Rad_Diff = DiffToTransmit(dg_table(13, 1))
                        m_objSysRadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(dg_table(14, 1))
                        m_objSysRadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = dg_table(15, 1)

                        ' Speed mode writes the two output differences from rows 17 and 18. Normal
                        ' mode writes the above/below differences and the response time from rows
                        ' 17 to 19.
                        If m_objProgramSetup.HeatMode = VarHeatMode.Speed Then
                            m_objSysVariabletHeaters.LowOutputTemperatureDiff = DiffToTransmit(dg_table(17, 1))
                            m_objSysVariabletHeaters.HighOutputTemperatureDiff = DiffToTransmit(dg_table(18, 1))
                        Else
                            m_objSysVariabletHeaters.DiffAboveHeat = DiffToTransmit(dg_table(17, 1))
                            m_objSysVariabletHeaters.DiffBelowHeat = DiffToTransmit(dg_table(18, 1))
                            m_objSysVariabletHeaters.ResponseTime = dg_table(19, 1)
                        End If
                End Select
        End Select
    End Sub

    'In this sub we are validating each value entered by the user for erroneous values that we must avoid from getting into the data structure
    'We are before putting the new value in to the result datagrid and we can cancel this change if needed.

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        ' Checks one edited cell before it is accepted. Combo rows are skipped, an empty or
        ' non-numeric entry is replaced by the last accepted value in help_array, and any other
        ' entry is checked against limits chosen for its row. A rejected value shows a message and
        ' is reverted. An accepted value is stored in help_array as the new fallback. Rows with no
        ' case below keep both limits at 0.
        Dim LowLim, HiLim As Object
        LowLim = 0
        HiLim = 0
        Dim user_val As Object
        ' The raw entry is kept as typed; only the checks below look at it, and it is stored as it
        ' is if accepted.
        user_val = dg_table(row_num, col_num)

        ' Combo rows hold translated labels, not numbers, so they leave before the numeric checks.
        ' The list of these rows follows each layout.
        Select Case m_intMemoryVersion
            Case 6
                ' In version 6, row 6 is Min_Heater and row 14 is the variable heater mode.
                If row_num = 6 Or row_num = 14 Then Exit Sub

            Case 0 To 5, 7
                ' In versions 0 to 5 and 7 the variable heater mode is one row lower, at 15,
                ' because of the Non_Brood_diff row.
                If row_num = 6 Or row_num = 15 Then Exit Sub
            Case Else
                Select Case m_enumPlatinumType
                    Case ControllerType.EXPRESSHP4, ControllerType.EXPRESSHP5
                        Select Case m_intMemoryVersion
                            Case 8 To 10
                                ' Versions 8 to 10 on these controller types also skip row 19, the
                                ' floor heater mode. Versions above 10 have only the Min_Heater
                                ' combo.
                                If row_num = 6 Or row_num = 14 Or row_num = 19 Then Exit Sub
                            Case Else
                                If row_num = 6 Then Exit Sub
                        End Select

                    Case Else
                        Select Case m_objSysVariabletHeaters.Table_Version
                            Case 1, 2
                                ' Only Table_Version 1 and 2 show a heat-mode combo at row 15.
                                ' Other versions use that row for a numeric response time, which
                                ' is validated.
                                If row_num = 6 Or row_num = 15 Then Exit Sub
                            Case Else
                                If row_num = 6 Then Exit Sub
                        End Select
                End Select
        End Select


        ' An emptied cell is put back to its last accepted value rather than left blank.
        If (user_val.ToString = "") Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' A value that fails either Utilities.CheckMinus or IsNumeric is reverted without a
        ' message.
        Select Case (Utilities.CheckMinus(user_val) = False) Or IsNumeric(user_val) = False
            Case True
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
        End Select

        ' Limit ranges repeat across layouts: Offset from -5.5 to 5.5, Reminder from 0 to 55,
        ' Target_Hyst from 0.2 to 2, Heater_Hyst from 0.2 to 10, Temp_Comp_Percent from 0 to 30,
        ' Fast_Cool_respond from 0.5 to 10. Only the row numbers change between layouts.
        Select Case m_intMemoryVersion
            Case 6
                'Temperature set points
                Select Case row_num
                    Case 0
                        ' Limits that apply to temperature differences go through DiffToView, so
                        ' they are in the same form as the displayed values they are compared
                        ' with.
                        LowLim = DiffToView(-5.5)
                        HiLim = DiffToView(5.5)
                    Case 1
                        LowLim = DiffToView(0)
                        HiLim = DiffToView(55)

                    Case 2
                        LowLim = DiffToView(0.2)
                        HiLim = DiffToView(2)
                    Case 3
                        LowLim = DiffToView(0.2)
                        HiLim = DiffToView(10)
                    Case 4
                        ' The percentage is displayed without DiffToView, so its limits are plain
                        ' numbers too.
                        LowLim = 0
                        HiLim = 30
                    Case 5
                        LowLim = DiffToView(0.5)
                        HiLim = DiffToView(10)

                    ' Version 6 radiant rows 8 to 10: Rad_Diff from -20 to 10, High_Rad_Diff from
                    ' 0 to 10, ignition time from 0 to 240.
                    Case 8
                        LowLim = DiffToView(-20)
                        HiLim = DiffToView(10)
                    Case 9
                        LowLim = DiffToView(0)
                        HiLim = DiffToView(10)
                    Case 10
                        LowLim = 0
                        HiLim = 240

                    ' When a new low output difference within range is above the high one in the
                    ' next row, the high row is raised to match. For example, low 4 with high 2.5
                    ' turns the high cell into "4.0".
                    Case 12
                        LowLim = DiffToView(0.5)
                        HiLim = DiffToView(18)
                        'This part raises the next row if needed
                        If Utilities.CheckMinMaxValue(user_val, LowLim, HiLim) = True Then
                            If Val(dg_table(row_num, col_num)) > Val(dg_table(row_num + 1, col_num)) Then
                                ' The raised value is written to help_array too, so a later
                                ' rejected edit of the high row falls back to the raised value and
                                ' not the old one.
                                dg_table(row_num + 1, col_num) = String.Format("{0:0.0}", Val(dg_table(row_num, col_num)))
                                help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                            End If
                        End If
                    Case 13
                        ' The high difference cannot go below the low row's current value. With
                        ' the low row at 4.0, entering 3 in this row is rejected.
                        LowLim = dg_table(row_num - 1, col_num)
                        HiLim = DiffToView(18)


                    ' Response time range is 0 to 999 as a plain number.
                    Case 15
                        LowLim = 0
                        HiLim = 999
                End Select

            Case 0 To 5, 7
                'Temperature set points
                Select Case row_num
                    Case 0
                        LowLim = DiffToView(-5.5)
                        HiLim = DiffToView(5.5)
                    Case 1
                        LowLim = DiffToView(0)
                        HiLim = DiffToView(55)

                    Case 2
                        LowLim = DiffToView(0.2)
                        HiLim = DiffToView(2)
                    Case 3
                        LowLim = DiffToView(0.2)
                        HiLim = DiffToView(10)
                    Case 4
                        LowLim = 0
                        HiLim = 30
                    Case 5
                        LowLim = DiffToView(0.5)
                        HiLim = DiffToView(10)
                    Case 7
                        ' Non_Brood_diff accepts from -55.5 to 10.
                        LowLim = DiffToView(-55.5)
                        HiLim = DiffToView(10)

                    Case 9
                        LowLim = DiffToView(-20)
                        HiLim = DiffToView(10)
                    Case 10
                        LowLim = DiffToView(0)
                        HiLim = DiffToView(10)
                    Case 11
                        LowLim = 0
                        HiLim = 240

                    Case 13
                        LowLim = DiffToView(0.5)
                        HiLim = DiffToView(18)
                        'This part raises the next row if needed
                        If Utilities.CheckMinMaxValue(user_val, LowLim, HiLim) = True Then
                            If Val(dg_table(row_num, col_num)) > Val(dg_table(row_num + 1, col_num)) Then
                                dg_table(row_num + 1, col_num) = String.Format("{0:0.0}", Val(dg_table(row_num, col_num)))
                                help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                            End If
                        End If
                    Case 14
                        LowLim = dg_table(row_num - 1, col_num)
                        HiLim = DiffToView(18)

                    Case 16
                        LowLim = 0
                        HiLim = 999
                End Select

                'Variable heaters
            Case 8 To 10
                Select Case m_enumPlatinumType

                    ' These controller types use the version 6 row numbers, plus the floor heater
                    ' pair at 17 and 18 and its response time at row 20.
                    Case ControllerType.EXPRESSHP4, ControllerType.EXPRESSHP5
                        Select Case row_num
                            'Temperature set points
                            Case 0
                                LowLim = DiffToView(-5.5)
                                HiLim = DiffToView(5.5)
                            Case 1
                                LowLim = DiffToView(0)
                                HiLim = DiffToView(55)

                            Case 2
                                LowLim = DiffToView(0.2)
                                HiLim = DiffToView(2)
                            Case 3
                                LowLim = DiffToView(0.2)
                                HiLim = DiffToView(10)
                            Case 4
                                LowLim = 0
                                HiLim = 30
                            Case 5
                                LowLim = DiffToView(0.5)
                                HiLim = DiffToView(10)

                            Case 8
                                LowLim = DiffToView(-20)
                                HiLim = DiffToView(10)
                            Case 9
                                LowLim = DiffToView(0)
                                HiLim = DiffToView(10)
                            Case 10
                                LowLim = 0
                                HiLim = 240

                            ' Rows 12 and 17 are the low output differences of the variable and
                            ' floor heaters. Each can raise the high value in the row below it.
                            Case 12, 17
                                LowLim = DiffToView(0.5)
                                HiLim = DiffToView(18)
                                'This part raises the next row if needed
                                If Utilities.CheckMinMaxValue(user_val, LowLim, HiLim) = True Then
                                    If Val(dg_table(row_num, col_num)) > Val(dg_table(row_num + 1, col_num)) Then
                                        dg_table(row_num + 1, col_num) = String.Format("{0:0.0}", Val(dg_table(row_num, col_num)))
                                        help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                                    End If
                                End If
                            Case 13, 18
                                LowLim = dg_table(row_num - 1, col_num)
                                HiLim = DiffToView(18)

                            ' Rows 15 and 20 are the two response times, each from 0 to 999.
                            Case 15, 20
                                LowLim = 0
                                HiLim = 999

                        End Select

                    ' The shared rows 0 to 11 are checked first. The Table_Version cases below
                    ' then set limits only for the variable heater rows.
                    Case Else
                        Select Case row_num
                            Case 0
                                LowLim = DiffToView(-5.5)
                                HiLim = DiffToView(5.5)
                            Case 1
                                LowLim = DiffToView(0)
                                HiLim = DiffToView(55)

                            Case 2
                                LowLim = DiffToView(0.2)
                                HiLim = DiffToView(2)
                            Case 3
                                LowLim = DiffToView(0.2)
                                HiLim = DiffToView(10)
                            Case 4
                                LowLim = 0
                                HiLim = 30
                            Case 5
                                LowLim = DiffToView(0.5)
                                HiLim = DiffToView(10)
                            Case 7
                                LowLim = DiffToView(-55.5)
                                HiLim = DiffToView(10)

                            Case 9
                                LowLim = DiffToView(-20)
                                HiLim = DiffToView(10)
                            Case 10
                                LowLim = DiffToView(0)
                                HiLim = DiffToView(10)
                            Case 11
                                LowLim = 0
                                HiLim = 240
                        End Select

                        ' Both Table_Version groups give rows 13 and 14 the same paired check.
                        ' They differ only in the response-time row: 16 for versions 1 and 2, 15
                        ' for any other version.
                        Select Case m_objSysVariabletHeaters.Table_Version
                            Case 1, 2
                                Select Case row_num
                                    Case 13
                                        LowLim = DiffToView(0.5)
                                        HiLim = DiffToView(18)
                                        'This part raises the next row if needed
                                        If Utilities.CheckMinMaxValue(user_val, LowLim, HiLim) = True Then
                                            If Val(dg_table(row_num, col_num)) > Val(dg_table(row_num + 1, col_num)) Then
                                                dg_table(row_num + 1, col_num) = String.Format("{0:0.0}", Val(dg_table(row_num, col_num)))
                                                help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                                            End If
                                        End If
                                    Case 14
                                        LowLim = dg_table(row_num - 1, col_num)
                                        HiLim = DiffToView(18)
                                    Case 16
                                        LowLim = 0
                                        HiLim = 999
                                End Select
                            ' Rows 13 and 14 get the paired difference check here in either heat
                            ' mode, although in Normal mode they display DiffAboveHeat and
                            ' DiffBelowHeat.
                            Case Else
                                Select Case row_num
                                    Case 13
                                        LowLim = DiffToView(0.5)
                                        HiLim = DiffToView(18)
                                        'This part raises the next row if needed
                                        If Utilities.CheckMinMaxValue(user_val, LowLim, HiLim) = True Then
                                            If Val(dg_table(row_num, col_num)) > Val(dg_table(row_num + 1, col_num)) Then
                                                dg_table(row_num + 1, col_num) = String.Format("{0:0.0}", Val(dg_table(row_num, col_num)))
                                                help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                                            End If
                                        End If
                                    Case 14
                                        LowLim = dg_table(row_num - 1, col_num)
                                        HiLim = DiffToView(18)
                                    Case 15
                                        LowLim = 0
                                        HiLim = 999
                                End Select
                        End Select
                End Select

            Case Else
                Select Case m_enumPlatinumType
                    ' For versions above 10 on these controller types, the cycle heater rows 8 to
                    ' 10 come before the radiant rows 12 to 14, as in the display layout.
                    Case ControllerType.EXPRESSHP4, ControllerType.EXPRESSHP5

                        Select Case row_num
                            'Temperature set points
                            Case 0
                                LowLim = DiffToView(-5.5)
                                HiLim = DiffToView(5.5)
                            Case 1
                                LowLim = DiffToView(0)
                                HiLim = DiffToView(55)

                            Case 2
                                LowLim = DiffToView(0.2)
                                HiLim = DiffToView(2)
                            Case 3
                                LowLim = DiffToView(0.2)
                                HiLim = DiffToView(10)
                            Case 4
                                LowLim = 0
                                HiLim = 30
                            Case 5
                                LowLim = DiffToView(0.5)
                                HiLim = DiffToView(10)

                            ' Cycle heater Low_Diff accepts from 0.5 to 18.
                            Case 8
                                LowLim = DiffToView(0.5)
                                HiLim = DiffToView(18)
                            Case 9
                                ' High_Diff cannot go below the Low_Diff value currently in the
                                ' row above. Unlike the output difference pairs, a higher Low_Diff
                                ' does not raise it automatically.
                                LowLim = Val(dg_table(row_num - 1, col_num))
                                HiLim = DiffToView(18)
                            Case 10
                                LowLim = 0
                                HiLim = 999

                            Case 12
                                LowLim = DiffToView(-20)
                                HiLim = DiffToView(10)
                            Case 13
                                LowLim = DiffToView(0)
                                HiLim = DiffToView(10)
                            Case 14
                                LowLim = 0
                                HiLim = 240
                        End Select

                        ' Speed mode pairs rows 16 and 17 (variable heater) and rows 19 and 20
                        ' (floor heater), with the same raise-and-floor rule as the other output
                        ' difference pairs.
                        If m_objProgramSetup.HeatMode = VarHeatMode.Speed Then
                            Select Case row_num

                                Case 16, 19
                                    LowLim = DiffToView(0.5)
                                    HiLim = DiffToView(18)
                                    'This part raises the next row if needed
                                    If Utilities.CheckMinMaxValue(user_val, LowLim, HiLim) = True Then
                                        If Val(dg_table(row_num, col_num)) > Val(dg_table(row_num + 1, col_num)) Then
                                            dg_table(row_num + 1, col_num) = String.Format("{0:0.0}", Val(dg_table(row_num, col_num)))
                                            help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                                        End If
                                    End If
                                Case 17, 20
                                    LowLim = dg_table(row_num - 1, col_num)
                                    HiLim = DiffToView(18)
                            End Select
                        Else
                            ' Normal mode checks each above/below difference from 0.5 to 18 on its
                            ' own, without pairing, and the response times at rows 18 and 22 from
                            ' 0 to 999.
                            Select Case row_num
                                Case 16, 17, 20, 21
                                    LowLim = DiffToView(0.5)
                                    HiLim = DiffToView(18)
                                Case 18, 22
                                    LowLim = 0
                                    HiLim = 999
                            End Select
                        End If
                    ' For other controller types, Non_Brood_diff at row 7 moves the cycle heater
                    ' rows to 9 to 11 and the radiant rows to 13 to 15.
                    Case Else
                        Select Case row_num
                            'Temperature set points
                            Case 0
                                LowLim = DiffToView(-5.5)
                                HiLim = DiffToView(5.5)
                            Case 1
                                LowLim = DiffToView(0)
                                HiLim = DiffToView(55)

                            Case 2
                                LowLim = DiffToView(0.2)
                                HiLim = DiffToView(2)
                            Case 3
                                LowLim = DiffToView(0.2)
                                HiLim = DiffToView(10)
                            Case 4
                                LowLim = 0
                                HiLim = 30
                            Case 5
                                LowLim = DiffToView(0.5)
                                HiLim = DiffToView(10)

                            Case 7
                                LowLim = DiffToView(-55.5)
                                HiLim = DiffToView(10)

                            Case 9
                                LowLim = DiffToView(0.5)
                                HiLim = DiffToView(18)
                            Case 10
                                LowLim = Val(dg_table(row_num - 1, col_num))
                                HiLim = DiffToView(18)
                            Case 11
                                LowLim = 0
                                HiLim = 999

                            Case 13
                                LowLim = DiffToView(-20)
                                HiLim = DiffToView(10)
                            Case 14
                                LowLim = DiffToView(0)
                                HiLim = DiffToView(10)
                            Case 15
                                LowLim = 0
                                HiLim = 240
                        End Select

                        ' In Speed mode only the variable heater pair at rows 17 and 18 exists,
                        ' linked as in the other layouts.
                        If m_objProgramSetup.HeatMode = VarHeatMode.Speed Then
                            Select Case row_num
                                Case 17
                                    LowLim = DiffToView(0.5)
                                    HiLim = DiffToView(18)
                                    'This part raises the next row if needed
                                    If Utilities.CheckMinMaxValue(user_val, LowLim, HiLim) = True Then
                                        If Val(dg_table(row_num, col_num)) > Val(dg_table(row_num + 1, col_num)) Then
                                            dg_table(row_num + 1, col_num) = String.Format("{0:0.0}", Val(dg_table(row_num, col_num)))
                                            help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)
                                        End If
                                    End If
                                Case 18
                                    LowLim = dg_table(row_num - 1, col_num)
                                    HiLim = DiffToView(18)
                            End Select
                        Else
                            ' In Normal mode rows 17 and 18 are checked on their own and row 19 is
                            ' the response time from 0 to 999.
                            Select Case row_num
                                Case 17, 18
                                    LowLim = DiffToView(0.5)
                                    HiLim = DiffToView(18)
                                Case 19
                                    LowLim = 0
                                    HiLim = 999
                            End Select
                        End If

                End Select
        End Select

        ' Runs for every numeric, non-combo row. A row that got no case keeps limits of 0 and 0
        ' from the start of the method.
        If Not Utilities.CheckMinMaxValue(user_val, LowLim, HiLim) Then
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), LowLim, HiLim)
            ' Reverting to help_array undoes only this cell. A high row raised earlier in this
            ' call stays raised.
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        'Update help array
        help_array(row_num, col_num) = user_val
    End Sub

    ''' <summary>
    ''' Copies the stored Reminder into the caller's variable, in the same form as the Reminder
    ''' property.
    ''' </summary>
    Overrides Sub UpdateVariables(ByRef temp_reminder As Single)
        temp_reminder = m_structSysTempCurve.Reminder
    End Sub

End Class
