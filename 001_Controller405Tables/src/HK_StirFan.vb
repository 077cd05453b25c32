' Displays and converts the stir-fan table of a controller: six level rows, each holding a mode
' byte for each of 15 relay stir fans and a speed byte for each of 4 variable-speed outputs.
' InitializeTable records which of those fans exist in the layout. CopyData moves all six records
' through the conversion buffer. PrepareGridForDisplay builds one grid column per existing fan,
' showing modes as icons and speeds as numbers. A second class, Setup, extends the 403 setup table
' to show installation units and yes/no options as combo cells and to write the chosen values back
' into install_setup.
Imports DalnoMex
Imports SolnoLio
Imports Ralsator


Public Class HK_StirFan
    Inherits cPlatinumTable


#Region "Structurs and Enumirtions"

    ''' <summary>
    ''' Settings of one level, with FanModes first and VariableStirFan second, which is the order
    ''' CopyData walks them in.
    ''' </summary>
    Private Structure RecordData_Struct
        Public FanModes() As Byte

        Public VariableStirFan() As Byte
        '--------------------------------------------------------------------------------------------
        Public Sub New(ByVal TotalFans As Integer, ByVal TotalVarSpeedFans As Integer)
            ' ReDim takes an upper bound, so the TotalFans of 14 passed by the callers yields 15
            ' elements and the TotalVarSpeedFans of 3 yields 4.
            ReDim FanModes(TotalFans)
            ReDim VariableStirFan(TotalVarSpeedFans)
        End Sub
        '--------------------------------------------------------------------------------------------
    End Structure

#End Region

#Region "Variables"

    ''' <summary>
    ''' Four icons loaded at construction; their position is the index that a FanModes byte selects
    ''' in PutImages.
    ''' </summary>
    Private FanModeIcons() As System.Drawing.Icon = {New Icon(SkinFolder & "\CommonIcons\Vent1.ico"), _
                                                     New Icon(SkinFolder & "\CommonIcons\Vent2.ico"), _
                                                     New Icon(SkinFolder & "\CommonIcons\Vent3.ico"), _
                                                     New Icon(SkinFolder & "\CommonIcons\Vent4.ico")}
    Private FanModeImages As New ImageList
    ''' <summary>
    ''' One RecordData_Struct per level, index 0 to 5, refilled by each CopyData call and read by
    ''' row index in PrepareGridForDisplay.
    ''' </summary>
    Private m_objListAllLevelsData As New List(Of RecordData_Struct)

    ''' <summary>
    ''' Holder for the current level, typed Object so it boxes the structure; the constructor uses
    ''' it only to measure the record size and then clears it.
    ''' </summary>
    Private m_structLevelCompleteInfo As Object

    Private Const TOTAL_VAR_STIR As Byte = 4
    Private Const TOTAL_STIR_FANS As Byte = 15
    Private Const TOTAL_ROWS As Integer = 6

    ''' <summary>
    ''' Relays of the fans that exist, in relay order; j in PrepareGridForDisplay indexes this list,
    ''' while m_ListboolExistFans has one entry for each of the 15 slots.
    ''' </summary>
    Protected m_listEnumStirFans As New List(Of Relays)
    Protected m_listEnumVarSpeed As New List(Of Analog_Outputs)
    ''' <summary>
    ''' One flag per VARSTIRSPEED1 to VARSTIRSPEED4 slot, True where that output exists; its index
    ''' matches the index into VariableStirFan.
    ''' </summary>
    Protected m_ListboolExistVarSpeedFan As New List(Of Boolean)
    Protected m_ListboolExistFans As New List(Of Boolean)

    Protected m_intSpeedVarStartColumn As Integer

    Private Enum StirFanWorkingMode
        None
        Cycle
        CycleOn
        CycleOff
    End Enum

#End Region

#Region "Subs and Functions"

    Public Sub New()
        m_intTableCommandID = TableCommand.Stir_Fan

        _ShowColumnsHeader = True

        ' Copies the four icons in order, so the image index equals the fan mode value.
        For I As Int16 = 0 To 3
            FanModeImages.Images.Add(FanModeIcons(I))
        Next

        'measure the record size: 
        m_structLevelCompleteInfo = New RecordData_Struct(TOTAL_STIR_FANS - 1, TOTAL_VAR_STIR - 1)
        ' The record size is taken from a full struct of 15 mode bytes and 4 speed bytes, after
        ' which the value is dropped.
        m_intRecordSize = Utilities.sizeof(m_structLevelCompleteInfo)
        m_structLevelCompleteInfo = Nothing
    End Sub
    '----------------------------------------------------------------------------------
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' The base initialization runs first, and the two lookups after it read
        ' m_arrayAnalogOutputs and _RelaysLayout. They must finish before the grid is prepared,
        ' because the column counts and headers come from the lists they fill.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        GetExistVarSpeedFans()
        GetActualDevices()
    End Sub
    '----------------------------------------------------------------------------------
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i, j As Integer
        ' conv_ptr starts at 1 and is never reset between levels, so the buffer position carries
        ' on from one level's last speed byte to the next level's first mode byte.
        Dim conv_ptr As Integer = 1

        Try
            ' The list is rebuilt from new records in either direction, so after a call it holds
            ' exactly TOTAL_ROWS (six) records.
            m_objListAllLevelsData.Clear()

            For i = 0 To TOTAL_ROWS - 1
                m_structLevelCompleteInfo = New RecordData_Struct(TOTAL_STIR_FANS - 1, TOTAL_VAR_STIR - 1)

                For j = 0 To TOTAL_STIR_FANS - 1				'FanModes
                    Utilities.ElementConverterA(conv_buf, m_structLevelCompleteInfo.FanModes(j), data_direction, conv_ptr)
                Next

                For j = 0 To TOTAL_VAR_STIR - 1				'VariableStirFan 
                    Utilities.ElementConverterA(conv_buf, m_structLevelCompleteInfo.VariableStirFan(j), data_direction, conv_ptr)
                Next

                m_objListAllLevelsData.Add(m_structLevelCompleteInfo)     'add this level settings into the all level list
            Next

        Catch ex As Exception
            Throw
        End Try
    End Sub
    '----------------------------------------------------------------------------------
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim col_num As Integer = 1
        Dim i_fan As Integer
        ' Once the first full build has set m_boolRePaint, only headers, icons and values are
        ' refreshed, because the columns already exist.
        If m_boolRePaint Then

            For i_level As Integer = 0 To m_intTableTotalRows - 1
                Dim j As Integer = 0
                col_num = 1
                m_structLevelCompleteInfo = m_objListAllLevelsData(i_level)

                ' Walks all 15 slots but gives a column only to present fans. j counts present
                ' fans, so the header relay matches the column, while the cell value comes from
                ' the slot index i_fan. Example: if only fans 1 and 3 exist, slot 2 is skipped and
                ' fan 3 lands in column 2.
                For i_fan = 0 To m_ListboolExistFans.Count - 1
                    If m_ListboolExistFans(i_fan) = True Then
                        dg_display.TheDataGrid.Columns(col_num).HeaderText = GetDeviceNumber(GetRelayLanguageString(m_listEnumStirFans(j)))
                        dg_display.ColumnAlignment(col_num) = DataGridViewContentAlignment.MiddleCenter

                        dg_display.TheDataGrid.Rows(i_level).Cells(col_num) = PutImages(CType(m_structLevelCompleteInfo, RecordData_Struct).FanModes(i_fan))
                        j += 1
                        col_num += 1
                    End If
                Next

                j = 0
                Try
                    For i_fan = 0 To m_ListboolExistVarSpeedFan.Count - 1
                        If m_ListboolExistVarSpeedFan(i_fan) = True Then
                            ' The number after the label is the output's offset from VARSTIRSPEED1
                            ' plus 1, so VARSTIRSPEED1 shows 1.
                            dg_display.TheDataGrid.Columns(col_num).HeaderText = Language.Item("StirFanLevelSpeedFan") & " - " & CInt(m_listEnumVarSpeed(j)) - CInt(Analog_Outputs.VARSTIRSPEED1) + 1
                            dg_display.ColumnFormat(col_num) = "{0:0}"
                            dg_display.ColumnAlignment(col_num) = DataGridViewContentAlignment.MiddleCenter
                            dg_display.TheDataGrid.Rows(i_level).Cells(col_num).Value = m_structLevelCompleteInfo.VariableStirFan(i_fan)
                            j += 1
                            col_num += 1
                        End If
                    Next
                Catch ex As Exception
                End Try
            Next
            dg_display.TheDataGrid.Refresh()
            Return True
        End If
        ' On the first build the grid is made read-only and hidden while its columns are added.
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Visible = False

        ' Passes one less than the number of present fans plus present speed outputs, because the
        ' callee's loop bound is inclusive. With 3 fans and 2 speeds it passes 4, and 5 columns
        ' are added.
        AddImageAndCalculatedDataCellsToGrid(dg_display, m_listEnumStirFans.Count + m_listEnumVarSpeed.Count - 1)
        'add special and calculated cells to grid
        'if you add special cells, you have to overwrite function AddImageAndCalculatedDataCellsToGrid

        'Add settings to grid columns
        'do these commands for each column that is calculated in this function


        dg_display.TheDataGrid.Refresh()

        ' Column 0 holds the level labels written by ConvertDataFromStructureToDataTable and stays
        ' frozen when scrolling.
        dg_display.TheDataGrid.Columns(0).Frozen = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

        'add settings to grid rows
        'for each row in table do:

        For i_level As Integer = 0 To m_intTableTotalRows - 1
            Dim j As Integer = 0
            col_num = 1
            m_structLevelCompleteInfo = m_objListAllLevelsData(i_level)


            For i_fan = 0 To m_ListboolExistFans.Count - 1
                If m_ListboolExistFans(i_fan) = True Then
                    dg_display.TheDataGrid.Columns(col_num).HeaderText = GetDeviceNumber(GetRelayLanguageString(m_listEnumStirFans(j)))
                    dg_display.ColumnAlignment(col_num) = DataGridViewContentAlignment.MiddleCenter
                    dg_display.TheDataGrid.Rows(i_level).Cells(col_num) = PutImages(CType(m_structLevelCompleteInfo, RecordData_Struct).FanModes(i_fan))
                    j += 1
                    col_num += 1
                End If

            Next

            j = 0
            Try
                For i_fan = 0 To m_ListboolExistVarSpeedFan.Count - 1
                    If m_ListboolExistVarSpeedFan(i_fan) = True Then
                        dg_display.TheDataGrid.Columns(col_num).HeaderText = Language.Item("StirFanLevelSpeedFan") & " - " & CInt(m_listEnumVarSpeed(j)) - CInt(Analog_Outputs.VARSTIRSPEED1) + 1
                        dg_display.ColumnFormat(col_num) = "{0:0}"
                        dg_display.ColumnAlignment(col_num) = DataGridViewContentAlignment.MiddleCenter
                        dg_display.TheDataGrid.Rows(i_level).Cells(col_num).Value = m_structLevelCompleteInfo.VariableStirFan(i_fan)
                        j += 1
                        col_num += 1
                    End If
                Next
            Catch ex As Exception
            End Try
        Next
        ' Later calls take the shorter refresh path above.
        m_boolRePaint = True
        Return True
    End Function

    Private Sub PaintTable()

    End Sub
    '-------------------------------------------------------------------------
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i_level As Integer

        ' Six labels, one per row: a translated heading for row 0 and the letters A to E for rows
        ' 1 to 5.
        Dim myString As New List(Of String)(New String() _
                       {Language.Item("PP_Level"), "-A-", "-B-", "-C-", "-D-", "-E-"})
        Try
            For i_level = 0 To m_intTableTotalRows - 1
                dg_table.AddData(myString(i_level), i_level, 0)
            Next

        Catch ex As Exception
        End Try
    End Sub
    '-------------------------------------------------------------------------
    Public Overrides Sub SetRowsAndColsNum()
        ' Only the label column is counted here; AddImageAndCalculatedDataCellsToGrid adds one for
        ' each column it creates.
        m_intTableTotalRows = TOTAL_ROWS
        m_intTableTotalColumns = 1
    End Sub
    '-------------------------------------------------------------------------
    Private Sub GetExistVarSpeedFans()
        ' For each of the four speed outputs a flag is added, and the output itself is added only
        ' when it appears in m_arrayAnalogOutputs. SearchedValue is the shared key that
        ' FindItemInArray compares against, so it is set before each search.
        For a_o As Analog_Outputs = Analog_Outputs.VARSTIRSPEED1 To Analog_Outputs.VARSTIRSPEED4
            SearchedValue = a_o
            If Array.Exists(m_arrayAnalogOutputs, AddressOf FindItemInArray) Then
                m_listEnumVarSpeed.Add(a_o)
                m_ListboolExistVarSpeedFan.Add(True)
            Else
                m_ListboolExistVarSpeedFan.Add(False)
            End If
        Next
    End Sub
    '----------------------------------------------------------------------
    Private Sub GetActualDevices()
        ' Same pattern for the 15 stir-fan relays, checked by RelayExist against _RelaysLayout.
        For relay As Relays = Relays.STIRFAN1 To Relays.STIRFAN15
            If RelayExist(relay) Then
                m_listEnumStirFans.Add(relay)
                m_ListboolExistFans.Add(True)
            Else
                m_ListboolExistFans.Add(False)
            End If

        Next
    End Sub
    '-----------------------------------------------------------------------------
    Private Function RelayExist(ByVal relay As Relays) As Boolean
        SearchedValue = relay
        If Array.FindIndex(_RelaysLayout, AddressOf FindItemInArray) >= 0 Then Return True
        Return False
    End Function
    '-----------------------------------------------------------------------------
    Protected Sub AddImageAndCalculatedDataCellsToGrid(ByRef dg_display As datagridDisplay, _
                                                       ByVal NumberOfColumnToAdd As Integer)
        Try
            Dim i As Integer
            ' The bound is inclusive, so NumberOfColumnToAdd + 1 columns are added, and each one
            ' also raises m_intTableTotalColumns.
            For i = 0 To NumberOfColumnToAdd
                ' The name and header come from the index; PrepareGridForDisplay overwrites the
                ' headers afterwards.
                dg_display.TheDataGrid.Columns.Add(i + 4, i)				'leave this line in
                m_intTableTotalColumns += 1									'leave this line in
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "VentilationLevels::CreateNewGrid")
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------
    Protected Function GetDeviceNumber(ByVal DeviceName As String) As String
        Dim i As Integer = DeviceName.LastIndexOf(" ")
        Dim device_number As String
        If i > -1 Then
            device_number = DeviceName.Substring(i + 1)
        Else
            device_number = DeviceName.Substring(DeviceName.Length - 2)
            If IsNumeric(device_number) = False Then device_number = DeviceName.Substring(DeviceName.Length - 1)
        End If
        If IsNumeric(device_number) = False Then device_number = ""

        Return device_number
    End Function
    '----------------------------------------------------------------------------------------------
    Protected Function PutImages(ByVal FanMode As Byte) As DataGridViewImageCell
        Dim TheList As New ImageList
        Dim dataGridViewImageCell As New DataGridViewImageCell
        dataGridViewImageCell.Value = FanModeImages.Images(FanMode)
        Return dataGridViewImageCell
    End Function
    '----------------------------------------------------------------------------------------------
#End Region

End Class


''' <summary>
''' Installation setup table that reuses the 403 Setup while providing its own combo choices and
''' stored fields.
''' </summary>
Public Class Setup
    Inherits Controller_403_Tables.Setup

    Public Sub New()
    End Sub
    '----------------------------------------------------------------------------------
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Column 0 holds the row labels, so it cannot be edited.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' The unit, yes/no and history cells in column 1 become combo cells, and their choices are
        ' filled below.
        dg_display.CellPresentation(Setups.Temp_Unit_pos, 1) = (New _
                DataGridViewComboBoxCell)
        dg_display.CellPresentation(Setups.Pressure_Unit_pos, 1) = (New _
                DataGridViewComboBoxCell)
        dg_display.CellPresentation(Setups.Capacity_unit_pos, 1) = (New _
                DataGridViewComboBoxCell)
        dg_display.CellPresentation(Setups.Length_Unit_pos, 1) = (New _
                DataGridViewComboBoxCell)

        dg_display.CellPresentation(Setups.Weight_Unit_pos, 1) = (New _
                DataGridViewComboBoxCell)
        dg_display.CellPresentation(Setups.c_minimumVentPosition, 1) = (New _
                DataGridViewComboBoxCell)
        dg_display.CellPresentation(Setups.c_Natural_pos, 1) = (New _
                DataGridViewComboBoxCell)
        dg_display.CellPresentation(Setups.c_Tunnel_pos, 1) = (New _
                DataGridViewComboBoxCell)
        dg_display.CellPresentation(Setups.History_Setup_pos, 1) = (New _
                DataGridViewComboBoxCell)

        ' Ventilation mode is shown but greyed out and locked, and UpdateStruct never writes it
        ' back.
        dg_display.TheDataGrid.Rows(Setups.vent_mode_pos).Cells(1).ReadOnly = True
        dg_display.TheDataGrid.Rows(Setups.vent_mode_pos).Cells(1).Style.BackColor = _
                Color.LightGray

        ' Choices are the language keys with suffixes 0 and 1. ConvertDataFromStructureToDataTable
        ' builds the same key from the stored byte, so a stored 1 shows the second choice.
        For i As Integer = 0 To 1
            dg_display.ComboCellList(Setups.Temp_Unit_pos, 1) = Language.Item("PP_Temp_Unit" & i)
            dg_display.ComboCellList(Setups.Capacity_unit_pos, 1) = Language.Item("PP_Capacity_Unit" & i)
            dg_display.ComboCellList(Setups.Length_Unit_pos, 1) = Language.Item("PP_Length_Unit" & i)
            dg_display.ComboCellList(Setups.Weight_Unit_pos, 1) = Language.Item("PP_Weight_Unit" & i)

            dg_display.ComboCellList(Setups.c_minimumVentPosition, 1) = Language.Item("PP_Yes_No" & i)
            dg_display.ComboCellList(Setups.c_Natural_pos, 1) = Language.Item("PP_Yes_No" & i)
            dg_display.ComboCellList(Setups.c_Tunnel_pos, 1) = Language.Item("PP_Yes_No" & i)

        Next

        ' One choice per PressureUnits value from InWCol to MmHG.
        For i As PressureUnits = PressureUnits.InWCol To PressureUnits.MmHG
            dg_display.ComboCellList(Setups.Pressure_Unit_pos, 1) = Language.Item("PP_Pressure_Unit" & i)
        Next

        ' Thirteen history choices, with suffixes 0 to 12.
        For i As Integer = 0 To 12          'PP_Install_Setup_His_Res
            dg_display.ComboCellList(Setups.History_Setup_pos, 1) = _
             Language.Item("PP_Install_Setup_His_Res" & i)
        Next

        Return True
    End Function

    '----------------------------------------------------------------------------------
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim row_num As Integer

        For row_num = 0 To m_intTableTotalRows - 1
            ' Row labels use the keys PP_Instl_Setup1 onward, one per row.
            dg_table.AddData(Language.Item("PP_Instl_Setup" & (row_num + 1)), row_num, 0)
        Next

        dg_table.AddData(Language.Item("PP_Vent_Mode" & install_setup.Vent_Mode), Setups.vent_mode_pos, 1)
        dg_table.AddData(Language.Item("PP_Temp_Unit" & install_setup.Temp_Unit), Setups.temp_Unit_pos, 1)
        dg_table.AddData(Language.Item("PP_Pressure_Unit" & install_setup.Pressure_Unit), _
                                          Setups.Pressure_Unit_pos, 1)
        dg_table.AddData(Language.Item("PP_Capacity_Unit" & install_setup.Capacity_unit), _
                         Setups.Capacity_unit_pos, 1)

        dg_table.AddData(Language.Item("PP_Length_Unit" & install_setup.Length_Unit), _
                         Setups.Length_Unit_pos, 1)

        dg_table.AddData(Language.Item("PP_Weight_Unit" & install_setup.Weight_Unit), _
                         Setups.Weight_Unit_pos, 1)

        ' Growing zone is stored as a plain value rather than a combo key, and ValueValidation
        ' limits it to the range 1 to 4.
        dg_table.AddData(install_setup.Growing_Zone, Setups.Growing_Zone_pos, 1)

        dg_table.AddData(Language.Item("PP_Yes_No" & install_setup.MinimumVent), Setups.c_minimumVentPosition, 1)
        dg_table.AddData(Language.Item("PP_Yes_No" & install_setup.C_Natural), Setups.c_Natural_pos, 1)
        dg_table.AddData(Language.Item("PP_Yes_No" & install_setup.C_Tunnel), Setups.c_Tunnel_pos, 1)

        dg_table.AddData(Language.Item("PP_Install_Setup_His_Res" & install_setup.History_Setup), Setups.History_Setup_pos, 1)

        ' Called after every cell is filled; ValueValidation restores rejected input from
        ' help_array.
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    '----------------------------------------------------------------------------------------------
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Each cell is converted to a byte and stored.
        install_setup.Temp_Unit = CByte(dg_display.Item(Setups.temp_Unit_pos, 1))
        install_setup.Pressure_Unit = CByte(dg_display.Item(Setups.Pressure_Unit_pos, 1))
        install_setup.Capacity_unit = CByte(dg_display.Item(Setups.Capacity_unit_pos, 1))
        install_setup.Length_Unit = CByte(dg_display.Item(Setups.Length_Unit_pos, 1))
        install_setup.Weight_Unit = CByte(dg_display.Item(Setups.Weight_Unit_pos, 1))

        install_setup.Growing_Zone = CByte(dg_display.Item(Setups.Growing_Zone_pos, 1))
        install_setup.MinimumVent = CByte(dg_display.Item(Setups.c_minimumVentPosition, 1))

        install_setup.C_Natural = CByte(dg_display.Item(Setups.c_Natural_pos, 1))
        install_setup.C_Tunnel = CByte(dg_display.Item(Setups.c_Tunnel_pos, 1))

        ' An empty history cell is stored as 0 instead of being converted.
        If dg_display.Item(Setups.History_Setup_pos, 1) Is DBNull.Value Then
            install_setup.History_Setup = CByte(0)
        Else
            install_setup.History_Setup = CByte(dg_display.Item(Setups.History_Setup_pos, 1))
        End If
    End Sub

    '----------------------------------------------------------------------------------------------
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim new_val As Object = dg_table(row_num, col_num, -1)

        ' Only the growing-zone row is checked; any other row exits with no change.
        Select Case row_num
            Case Setups.Growing_Zone_pos
                ' Input that fails CheckMinus or is not numeric is replaced by the earlier value
                ' from help_array.
                If CheckMinus(new_val) = False Or IsNumeric(new_val) = False Then
                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                    Exit Sub
                Else
                    min_val = 1
                    max_val = 4
                End If

            Case Else
                Exit Sub
        End Select

        ' A value out of range shows the allowed range and restores the old value. An accepted
        ' value is saved to help_array, so it becomes the value restored next time. Example: 5 is
        ' rejected and the earlier 3 is kept.
        If CheckMinMaxValue(new_val, min_val, max_val) = False Then
            ShowMinMaxMsg(Language.Item("PP_Message5"), min_val, max_val)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = new_val
        End If
    End Sub

End Class
