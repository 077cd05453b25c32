''' <summary>
''' Moves ventilation-level settings between a byte buffer, a structure and a two-column grid of
''' label and value rows, and builds a second screen that mixes settings owned by four sibling
''' tables. Sys_VentilationLevels acts only when the base table version is 2. In that case CopyData
''' moves ten fields between conv_buf and SysVentLevels, ConvertDataFromStructureToDataTable shows
''' nine of them, UpdateStruct writes edits back and ValueValidation checks each edited cell against
''' per-row limits. Sys_TempAndTimerSetting keeps no data of its own: InitializeTable finds its
''' related tables by type name, its grid methods read and write their structures directly, and
''' TransmitData sends them one after another. SetRowsAndColsNum must run before the other grid
''' methods, because the CheckRadiant call inside it sets m_CheckRadiant, which decides whether the
''' radiant rows 7 to 9 exist.
''' </summary>
Public Class Sys_VentilationLevels
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Friend so that Sys_TempAndTimerSetting can read and write Tunnel_Exit_Delay in place; this
    ''' structure is the one store shared by the buffer path and the grid path.
    ''' </summary>
    Friend SysVentLevels As Sys_VentLevels_Struct
    Public ReadOnly Property FirstTunnelLevel As Byte
        Get
            Return SysVentLevels.First_Tunnel_Level
        End Get
    End Property
    Public ReadOnly Property CycleTimeSec As Int16
        Get
            Return SysVentLevels.Cycle_Time_Sec
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 103
        ' Only the label column and the value column are shown, with no header row above them.
        _ShowColumnsHeader = False
        m_strTableName = "PP_Set_Points13"
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)

        ' Only the version 2 layout is handled; for any other version the structure and buffer are
        ' left unchanged.
        If MyBase.Table_Version = 2 Then
            CopyDataVer2(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        ' The same indx is passed to every converter call in turn, so the order of these lines is
        ' the buffer layout. Dummy keeps its place in that sequence even though the grid never
        ' shows it, and reordering or removing a line shifts every field after it.
        Dim indx As Integer = 1

        DalnoMex.Utilities.ElementConverterA(conv_buf, SysVentLevels.Max_levels, data_direction, indx)
        DalnoMex.Utilities.ElementConverterA(conv_buf, SysVentLevels.First_Tunnel_Level, data_direction, indx)
        DalnoMex.Utilities.ElementConverterA(conv_buf, SysVentLevels.Max_Fan_To_Tunnel, data_direction, indx)
        DalnoMex.Utilities.ElementConverterA(conv_buf, SysVentLevels.Dummy, data_direction, indx)
        DalnoMex.Utilities.ElementConverterA(conv_buf, SysVentLevels.High_Level_Delay, data_direction, indx)
        DalnoMex.Utilities.ElementConverterA(conv_buf, SysVentLevels.Low_Level_Delay, data_direction, indx)
        DalnoMex.Utilities.ElementConverterA(conv_buf, SysVentLevels.Cycle_Time_Sec, data_direction, indx)
        DalnoMex.Utilities.ElementConverterA(conv_buf, SysVentLevels.Tunnel_Exit_Delay, data_direction, indx)
        DalnoMex.Utilities.ElementConverterA(conv_buf, SysVentLevels.Diff_To_Exit_Tunnel, data_direction, indx)
        DalnoMex.Utilities.ElementConverterA(conv_buf, SysVentLevels.T_Out_To_Exit_Tunnel, data_direction, indx)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Any other version falls through and returns the default False.
        If MyBase.Table_Version = 2 Then
            Return DisplayDataGridVer2(dg_display)
        Else
        End If
    End Function

    Private Function DisplayDataGridVer2(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Rows 3 and 4 are shown with one decimal because they hold temperature differences passed
        ' through DiffToView.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.CellFormat(3, 1) = "{0:0.0}"
        dg_display.CellFormat(4, 1) = "{0:0.0}"
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        If MyBase.Table_Version = 2 Then
            ' Nine rows, one for each structure field except Dummy.
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 9
        End If

    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If MyBase.Table_Version = 2 Then
            UpdateDataGridVer2(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer2(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        ' Labels come from keys "PP_Set_Points33" through "PP_Set_Points41" for rows 0 to 8. The
        ' grid order differs from the buffer order: the two differences sit at rows 3 and 4 here
        ' but come last in the buffer.
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language.Item("PP_Set_Points" & (i + 33))
        Next i
        dg_table(0, 1) = SysVentLevels.Max_levels
        dg_table(1, 1) = SysVentLevels.First_Tunnel_Level
        dg_table(2, 1) = SysVentLevels.Max_Fan_To_Tunnel
        ' Differences are converted for display here and converted back with DiffToTransmit in
        ' UpdateStructVer2, so the grid works in the display unit.
        dg_table(3, 1) = MyBase.DiffToView(SysVentLevels.Diff_To_Exit_Tunnel)
        dg_table(4, 1) = MyBase.DiffToView(SysVentLevels.T_Out_To_Exit_Tunnel)
        dg_table(5, 1) = SysVentLevels.High_Level_Delay
        dg_table(6, 1) = SysVentLevels.Low_Level_Delay
        dg_table(7, 1) = SysVentLevels.Cycle_Time_Sec
        dg_table(8, 1) = SysVentLevels.Tunnel_Exit_Delay
        ' Records the shown values in help_array so that ValueValidation can put a rejected entry
        ' back.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If MyBase.Table_Version = 2 Then
            UpdateStructVer2(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same row-to-field mapping as UpdateDataGridVer2; each cell is converted implicitly
    ''' to the field's type on assignment.
    ''' </summary>
    Private Sub UpdateStructVer2(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        SysVentLevels.Max_levels = dg_table(0, 1)
        SysVentLevels.First_Tunnel_Level = dg_table(1, 1)
        SysVentLevels.Max_Fan_To_Tunnel = dg_table(2, 1)
        SysVentLevels.Diff_To_Exit_Tunnel = MyBase.DiffToTransmit(dg_table(3, 1))
        SysVentLevels.T_Out_To_Exit_Tunnel = MyBase.DiffToTransmit(dg_table(4, 1))
        SysVentLevels.High_Level_Delay = dg_table(5, 1)
        SysVentLevels.Low_Level_Delay = dg_table(6, 1)
        SysVentLevels.Cycle_Time_Sec = dg_table(7, 1)
        SysVentLevels.Tunnel_Exit_Delay = dg_table(8, 1)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 2 Then
            ValueValidationVer2(row_num, col_num, dg_table)
        End If
    End Sub

    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim lowest_value As Object = 0
        Dim highest_value As Object = 0
        Dim the_val As Object = dg_table(row_num, col_num)

        ' An empty cell, or one failing CheckMinus or not numeric, silently reverts to its last
        ' accepted value with no message.
        If the_val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        ElseIf Not DalnoMex.Utilities.CheckMinus(the_val) Or (Not IsNumeric(the_val)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If


        ' Limits for each row. Rows 3 and 4 depend on temp_unit, and the Fahrenheit bounds are the
        ' Celsius ones times 1.8: 0.5 to 20 becomes 0.9 to 36, and -50 to 50 becomes -90 to 90.
        Select Case row_num
            Case 0
                highest_value = 30
                lowest_value = 1
            Case 1
                highest_value = 30
                lowest_value = 0
            Case 2
                highest_value = 20
                lowest_value = 0
            Case 3  'diff to exit tunnel
                If temp_unit = DalnoMex.TempUnits.Fahrenheit Then
                    highest_value = 36
                    lowest_value = 0.9
                Else
                    highest_value = 20
                    lowest_value = 0.5
                End If
            Case 4  'T out to exit tunnel
                If temp_unit = DalnoMex.TempUnits.Fahrenheit Then
                    highest_value = 90
                    lowest_value = -90
                Else
                    highest_value = 50
                    lowest_value = -50
                End If
            Case 5, 6  'high level time, low level time
                highest_value = 300
                lowest_value = 10
            Case 7
                highest_value = 9999
                lowest_value = 0
            Case 8
                highest_value = 300
                lowest_value = 1
        End Select

        ' An out-of-range entry shows the allowed bounds and is restored. An accepted entry
        ' becomes the new help_array value, so a later rejection reverts to it rather than to the
        ' originally loaded value.
        If Not DalnoMex.Utilities.CheckMinMaxValue(the_val, lowest_value, highest_value) Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), lowest_value, highest_value)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        Else
            help_array(row_num, col_num) = the_val
        End If

    End Sub

End Class


'Sys_TempAndTimerSetting
Public Class Sys_TempAndTimerSetting
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' The sibling tables whose structures this screen edits; they are assigned in InitializeTable.
    ''' </summary>
    Private _Sys_RadiantHeaters As Sys_RadiantHeaters
    Private _Sys_VentilationLevels As Sys_VentilationLevels
    Private _Sys_StirFan As Sys_StirFan
    Private _Sys_Temp_Curve As Sys_Temp_Curve
    ''' <summary>
    ''' Set only by CheckRadiant and read by PrepareGridForDisplay,
    ''' ConvertDataFromStructureToDataTable and UpdateStruct to include or skip rows 7 to 9.
    ''' </summary>
    Private m_CheckRadiant As Boolean

    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = False
        m_strTableName = ""

        ' This is the base layout until InitializeTable replaces it with the one from
        ' Sys_Temp_Curve.
        _RelaysLayout = MyBase.RelaysLayout
    End Sub


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Matching is done by runtime type name, and an object whose type is not listed here is
        ' ignored.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "Sys_VentilationLevels"
                    _Sys_VentilationLevels = _RelatedObjects(i)
                Case "Sys_Temp_Curve"
                    _Sys_Temp_Curve = _RelatedObjects(i)
                Case "Sys_StirFan"
                    _Sys_StirFan = _RelatedObjects(i)
                Case "Sys_RadiantHeaters"
                    _Sys_RadiantHeaters = _RelatedObjects(i)
            End Select
        Next

        ' Relay layout, language and temperature unit are taken from the siblings, so this screen
        ' labels and converts values the same way they do.
        _RelaysLayout = _Sys_Temp_Curve.RelaysLayout

        Language = _Sys_RadiantHeaters.LangCollection
        MyBase.TemperatureUnit = _Sys_RadiantHeaters.TemperatureUnit

    End Sub

    ''' <summary>
    ''' Both ReadData overloads report success without reading anything; the grid is filled from the
    ''' related tables' structures.
    ''' </summary>
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UInt16) As Boolean
        Return True
    End Function

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal bytes_to_read As UInt16, ByVal offset As UInt16) As Boolean
        Return True
    End Function


    Public Overrides Function TransmitData(ByVal Primary As Byte, ByVal offset As UInt16) As Boolean

        ' All four structures are copied into their buffers before any send. The sends then run in
        ' a fixed order, and the first failure returns False: tables already sent stay sent and
        ' later ones are skipped.
        _Sys_RadiantHeaters.CopyData(DalnoMex.DataDirection.Farenheit_to_struct)
        _Sys_VentilationLevels.CopyData(DalnoMex.DataDirection.Farenheit_to_struct)
        _Sys_StirFan.CopyData(DalnoMex.DataDirection.Farenheit_to_struct)
        _Sys_Temp_Curve.CopyData(DalnoMex.DataDirection.Farenheit_to_struct)

        If Not _Sys_RadiantHeaters.TransmitData(Primary, offset) Then
            Return False
        End If

        If Not _Sys_VentilationLevels.TransmitData(Primary, offset) Then
            Return False
        End If

        If Not _Sys_StirFan.TransmitData(Primary, offset) Then
            Return False
        End If

        Return _Sys_Temp_Curve.TransmitData(Primary, offset)
    End Function

    ''' <summary>
    ''' Empty because this table has no buffer of its own; each sibling copies its own data in
    ''' TransmitData.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Row 6 becomes a drop-down whose two entries are the stop and continue texts added below.
        dg_display.CellPresentation(6, 1) = New System.Windows.Forms.DataGridViewComboBoxCell  'Fix For Stir Drive on MTG screen

        dg_display.ComboCellList(6, 1) = Language.Item("PP_Stop_Cont0")
        dg_display.ComboCellList(6, 1) = Language.Item("PP_Stop_Cont1")

        ' Row 3, and row 7 when the radiant rows exist, act as section headers with an empty
        ' value. Rows 2 and 8 show differences with one decimal.
        dg_display.SetRowAsHeader(3, 0)
        dg_display.CellFormat(2, 1) = "{0:0.0}"
        If m_CheckRadiant = True Then
            dg_display.SetRowAsHeader(7, 0)
            dg_display.CellFormat(8, 1) = "{0:0.0}"
        End If

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        ' Ten rows when any radiant relay is present, otherwise seven, with rows 7 to 9 dropped.
        If CheckRadiant() = True Then
            m_intTableTotalRows = 10
        Else
            m_intTableTotalRows = 7
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            ' Labels come from keys "PP_S_Set_Points21" upward, ending at 27 or 30 depending on
            ' the row count.
            dg_table(i, 0) = Language.Item("PP_S_Set_Points" & (i + 21))

        Next i
        dg_table(0, 1) = _Sys_Temp_Curve.SysTempCurve.Min_Tun_Fan_On
        dg_table(1, 1) = _Sys_VentilationLevels.SysVentLevels.Tunnel_Exit_Delay
        dg_table(2, 1) = MyBase.DiffToView(_Sys_Temp_Curve.SysTempCurve.Non_Brood_diff)
        dg_table(3, 1) = ""
        dg_table(4, 1) = _Sys_StirFan.stir_fan.Stir_Dev
        dg_table(5, 1) = _Sys_StirFan.stir_fan.stir_Duration
        ' The flag value picks the text: a StirFlag of 1 shows the "PP_Stop_Cont1" entry, matching
        ' the second drop-down item.
        dg_table(6, 1) = Language.Item("PP_Stop_Cont" & _Sys_StirFan.stir_fan.StirFlag)
        If m_CheckRadiant = True Then
            dg_table(7, 1) = ""
            dg_table(8, 1) = MyBase.DiffToView(_Sys_RadiantHeaters.rad.High_Rad_Diff)
            dg_table(9, 1) = _Sys_RadiantHeaters.rad.Ignition_Rad_Time

        End If
        MyBase.UpdateHelpArray(dg_table)

    End Sub
    ''' <summary>
    ''' Header rows 3 and 7 are not read back. StirFlag is taken from the display grid's row 6 cell,
    ''' while every other value comes from dg_table.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        _Sys_Temp_Curve.SysTempCurve.Min_Tun_Fan_On = dg_table(0, 1)
        _Sys_VentilationLevels.SysVentLevels.Tunnel_Exit_Delay = dg_table(1, 1)
        _Sys_Temp_Curve.SysTempCurve.Non_Brood_diff = MyBase.DiffToTransmit(dg_table(2, 1))
        _Sys_StirFan.stir_fan.Stir_Dev = dg_table(4, 1)
        _Sys_StirFan.stir_fan.stir_Duration = dg_table(5, 1)
        _Sys_StirFan.stir_fan.StirFlag = dg_display(6, 1)
        If m_CheckRadiant = True Then
            _Sys_RadiantHeaters.rad.High_Rad_Diff = MyBase.DiffToTransmit(dg_table(8, 1))
            _Sys_RadiantHeaters.rad.Ignition_Rad_Time = dg_table(9, 1)

        End If
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim lowest_value As Object = 0
        Dim highest_value As Object = 0
        Dim the_val As Object = dg_table(row_num, col_num)

        ' Row 6 is the drop-down and is not range-checked.
        If row_num = 6 Then
            Exit Sub

        ElseIf the_val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        ElseIf Not DalnoMex.Utilities.CheckMinus(the_val) Or (Not IsNumeric(the_val)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If


        Select Case row_num
            Case 0 'Min_Tun_Fan_On
                highest_value = 60
                lowest_value = 0
            Case 1 'Tunnel_Exit_Delay
                highest_value = 300
                lowest_value = 1
            Case 2  'Non_Brood_diff
                ' The bounds go through the same DiffToView used to show the value, so they are in
                ' the unit the user sees.
                highest_value = MyBase.DiffToView(10)
                lowest_value = MyBase.DiffToView(-55.5)
            Case 4 'stir_Dev
                highest_value = 999
                lowest_value = -999
            Case 5  'stir_Duration
                highest_value = 999
                lowest_value = 0
            Case 8 'High_Rad_Diff
                highest_value = MyBase.DiffToView(10)
                lowest_value = 0
            Case 9 'Ignition_Rad_Time
                highest_value = 240
                lowest_value = 0
        End Select

        If Not DalnoMex.Utilities.CheckMinMaxValue(the_val, lowest_value, highest_value) Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), lowest_value, highest_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else
            help_array(row_num, col_num) = the_val
        End If

    End Sub
    ''' <summary>
    ''' Each value from RADIANT1LOW to RADIANT4HIGH is placed in the shared SearchedValue before
    ''' Array.Exists runs, because FindItemInArray compares array items against that value. The
    ''' first relay found sets the flag and stops the scan.
    ''' </summary>
    Private Function CheckRadiant() As Boolean
        Dim i As Relays

        For i = Relays.RADIANT1LOW To Relays.RADIANT4HIGH
            DalnoMex.Utilities.SearchedValue = i
            If Array.Exists(_RelaysLayout, AddressOf DalnoMex.Utilities.FindItemInArray) = True Then
                m_CheckRadiant = True
                Return True
            End If


        Next i
        ' No radiant relay was found, which also covers an empty layout.
        m_CheckRadiant = False
        Return False
    End Function
End Class
