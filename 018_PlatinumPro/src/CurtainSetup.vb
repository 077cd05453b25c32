''' <summary>
''' Moves curtain table rows between conv_buf, a list of row objects and an editable grid. Each row
''' pairs a master device from the inlet, tunnel, curtain, attic or zone-inlet groups with a
''' Potentiometer analog input and holds open and close times; version 2 adds a wind direction and
''' version 3 a stop-fan flag. Each public entry point dispatches on Table_Version. InitializeTable
''' picks the row class and empties the list, CopyData fills it from conv_buf or writes it out,
''' ConvertDataFromStructureToDataTable shows it, and UpdateStruct copies grid edits into it. The
''' validation methods revert bad edits to help_array and keep the selected and free device-number
''' lists in step.
''' </summary>
Public Class CurtainSetup
    Inherits PlatinumPro.ConnectDeviceToDeviceTableBaseClass

    ''' <summary>
    ''' Row objects in grid order, one per table row. Only CopyData in the WindowToStruct direction
    ''' adds to it and only InitializeTable clears it; every other routine indexes it by row number,
    ''' so it must hold at least m_intTableTotalRows entries before they run.
    ''' </summary>
    Private m_listStructCurtainSetup As New List(Of structCurtainSetup)
    ''' <summary>
    ''' Current row object, typed Object so it can hold any of the three row classes, which makes
    ''' member access on it late bound. The per-version routines reuse it as their loop variable, so
    ''' after any of them it refers to the last row handled.
    ''' </summary>
    Protected m_structCurtainSetup As Object
    ''' <summary>
    ''' Version 1 row: shared device data, handled by the ReadChaneData, WriteChaneData,
    ''' AddChaneDataToTable and UpdateStructWithChaneData helpers, then the open and close times.
    ''' </summary>
    Public Class structCurtainSetup
        Public mStructCurtainData As structChaneDevicesSetup
        Public mOpenTime As Short
        Public mCloseTime As Short
    End Class

    ''' <summary>
    ''' Version 2 row adds the wind direction, which is converted after the close time.
    ''' </summary>
    Public Class structCurtainSetup_Ver2
        Inherits structCurtainSetup
        Public mWindDir As Short
    End Class


    ''' <summary>
    ''' Version 3 row adds a one-byte stop-fan flag, converted after the wind direction.
    ''' </summary>
    Public Class structCurtainSetup_Ver3
        Inherits structCurtainSetup_Ver2
        Public StopFan As Byte

    End Class

    ''' <summary>
    ''' Grid column indexes for the row fields; ValueValidation reads columns 0 to 2 as the master
    ''' group name, the slave selection and the slave device number. On Platinum2021_Ver3_11 the
    ''' stop-fan value goes in WIN_DIR_COLUMN instead of STOPFAN.
    ''' </summary>
    Const TIME_OPEN_COLUMN As Byte = 3
    Const TIME_CLOSE_COLUMN As Byte = 4
    Const WIN_DIR_COLUMN As Byte = 5
    Const STOPFAN As Byte = 6

    ''' <summary>
    ''' Sets the base-class settings for this table: command ID &amp;H36, Potentiometer analog
    ''' inputs as the slave devices, and the five master device groups whose rows the table lists.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = &H36
        enable_send_to = True
        m_enumSlaveDeviceCardKind = DalnoMex.CARD_KIND.Analog_Input
        m_strSlaveDeviceGroupName = "Potentiometer"
        m_listStrMasterDevicesGroups.AddRange(New String() {"InletOpen", "TunnelOpen", "CurtainOpen", "AtticOpen", "ZoneInletOpen"})
        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_strSlaveDeviceGroupDisplayName = m_objDevicesGroupsManager.GroupNameForDisplay("Potentiometer", DalnoMex.CARD_KIND.Analog_Input)
        MASTER_DEVICE_COLUMN_HEADER_TEXT = Language("PP_Curtain")
        SLAVE_DEVICE_SELECT_COLUMN_HEADER_TEXT = m_strSlaveDeviceGroupDisplayName
        DEVICE_NUMBER_COLUMN_HEADER_TEXT = "#"

        ' Picks the row class for the table version; a version outside 1 to 3 leaves
        ' m_structCurtainSetup as it was.
        Select Case Table_Version
            Case 1
                m_structCurtainSetup = New structCurtainSetup
            Case 2
                m_structCurtainSetup = New structCurtainSetup_Ver2
            Case 3
                m_structCurtainSetup = New structCurtainSetup_Ver3

        End Select
        ' The record size is sizeof of the chosen row instance minus one, so it grows with the
        ' fields added in versions 2 and 3.
        m_intRecordSize = DalnoMex.Utilities.sizeof(m_structCurtainSetup) - 1
        ' CopyData never clears the list, so this clear is what makes rows read in the
        ' WindowToStruct direction start at index 0.
        m_listStructCurtainSetup.Clear()
    End Sub


    ''' <summary>
    ''' Reads rows from conv_buf into new row objects (WindowToStruct) or writes the listed row
    ''' objects into conv_buf (any other direction), in the field layout of the table version.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case 2
                CopyDataVer2(data_direction)
            Case 3
                CopyDataVer3(data_direction)
        End Select
    End Sub


    Protected Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        ' The buffer position starts at 1 and is not reset per row, so each row is handled from
        ' wherever the helpers left the position after the previous row.
        Dim bytIndex As Integer = 1
        For lngRowIndex As Integer = 0 To m_intTableTotalRows - 1
            ' Reading makes a fresh row object for each row; writing takes the row already in the
            ' list at the same index.
            If data_direction = DalnoMex.DataDirection.WindowToStruct Then
                m_structCurtainSetup = New structCurtainSetup
            Else
                m_structCurtainSetup = m_listStructCurtainSetup(lngRowIndex)
            End If

            If data_direction = DalnoMex.DataDirection.WindowToStruct Then
                ReadChaneData(m_structCurtainSetup.mStructCurtainData, bytIndex)
            Else
                WriteChaneData(m_structCurtainSetup.mStructCurtainData, bytIndex)
            End If

            ' ElementConverterA is given the direction, so the same call sequence serves both
            ' reading and writing and the two layouts stay identical.
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCurtainSetup.mOpenTime, data_direction, bytIndex)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCurtainSetup.mCloseTime, data_direction, bytIndex)

            ' Only rows read from the buffer are added; writing leaves the list unchanged.
            If data_direction = DalnoMex.DataDirection.WindowToStruct Then m_listStructCurtainSetup.Add(m_structCurtainSetup)

        Next
    End Sub

    Protected Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        Dim bytIndex As Integer = 1
        For lngRowIndex As Integer = 0 To m_intTableTotalRows - 1
            If data_direction = DalnoMex.DataDirection.WindowToStruct Then
                m_structCurtainSetup = New structCurtainSetup_Ver2
            Else
                m_structCurtainSetup = m_listStructCurtainSetup(lngRowIndex)
            End If

            If data_direction = DalnoMex.DataDirection.WindowToStruct Then
                ReadChaneData(m_structCurtainSetup.mStructCurtainData, bytIndex)
            Else
                WriteChaneData(m_structCurtainSetup.mStructCurtainData, bytIndex)
            End If

            DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCurtainSetup.mOpenTime, data_direction, bytIndex)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCurtainSetup.mCloseTime, data_direction, bytIndex)
            ' DirectCast reaches mWindDir and throws InvalidCastException if the list holds a
            ' version 1 row.
            DalnoMex.Utilities.ElementConverterA(conv_buf, DirectCast(m_structCurtainSetup, structCurtainSetup_Ver2).mWindDir, data_direction, bytIndex)

            If data_direction = DalnoMex.DataDirection.WindowToStruct Then m_listStructCurtainSetup.Add(m_structCurtainSetup)

        Next
    End Sub

    ''' <summary>
    ''' The wind direction is converted here on every controller type, including
    ''' Platinum2021_Ver3_11 where the grid does not show it.
    ''' </summary>
    Protected Sub CopyDataVer3(ByVal data_direction As DalnoMex.DataDirection)
        Dim bytIndex As Integer = 1
        For lngRowIndex As Integer = 0 To m_intTableTotalRows - 1
            If data_direction = DalnoMex.DataDirection.WindowToStruct Then
                m_structCurtainSetup = New structCurtainSetup_Ver3
            Else
                m_structCurtainSetup = m_listStructCurtainSetup(lngRowIndex)
            End If

            If data_direction = DalnoMex.DataDirection.WindowToStruct Then
                ReadChaneData(m_structCurtainSetup.mStructCurtainData, bytIndex)
            Else
                WriteChaneData(m_structCurtainSetup.mStructCurtainData, bytIndex)
            End If

            DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCurtainSetup.mOpenTime, data_direction, bytIndex)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_structCurtainSetup.mCloseTime, data_direction, bytIndex)
            DalnoMex.Utilities.ElementConverterA(conv_buf, DirectCast(m_structCurtainSetup, structCurtainSetup_Ver2).mWindDir, data_direction, bytIndex)
            DalnoMex.Utilities.ElementConverterA(conv_buf, DirectCast(m_structCurtainSetup, structCurtainSetup_Ver3).StopFan, data_direction, bytIndex)
            If data_direction = DalnoMex.DataDirection.WindowToStruct Then m_listStructCurtainSetup.Add(m_structCurtainSetup)

        Next
    End Sub

    ''' <summary>
    ''' Base preparation runs first. Version 2 titles column 5 as wind direction except on
    ''' Platinum2021_Ver3_11; version 3 titles columns 5 and 6 as wind direction and stop fan, or
    ''' only column 5 as stop fan on Platinum2021_Ver3_11.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        MyBase.PrepareGridForDisplay(dg_display)
        dg_display.TheDataGrid.Columns.Item(3).HeaderText = Language("PP_Open_sec")
        dg_display.TheDataGrid.Columns.Item(4).HeaderText = Language("PP_Close_sec")
        If Table_Version = 2 And Not (PlatinumType = DalnoMex.ControllerType.Platinum2021_Ver3_11) Then dg_display.TheDataGrid.Columns.Item(5).HeaderText = Language("WindDir")
        If Table_Version = 3 And Not (PlatinumType = DalnoMex.ControllerType.Platinum2021_Ver3_11) Then
            dg_display.TheDataGrid.Columns.Item(5).HeaderText = Language("WindDir")
            dg_display.TheDataGrid.Columns.Item(6).HeaderText = Language("StopFan")
        ElseIf Table_Version = 3 Then
            dg_display.TheDataGrid.Columns.Item(5).HeaderText = Language("StopFan")
        End If

        Return True
    End Function


    ''' <summary>
    ''' Starts at 5 for columns 0 to 4, adds one for the wind direction in version 2 and two in
    ''' version 3. On Platinum2021_Ver3_11 version 2 stays at 5 and version 3 becomes 5 + 1 = 6,
    ''' columns 0 to 5, with the stop fan in 5.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        If Table_Version = 2 And Not (PlatinumType = DalnoMex.ControllerType.Platinum2021_Ver3_11) Then m_intTableTotalColumns += 1
        If Table_Version = 3 And Not (PlatinumType = DalnoMex.ControllerType.Platinum2021_Ver3_11) Then m_intTableTotalColumns += 2
        If Table_Version = 3 And PlatinumType = DalnoMex.ControllerType.Platinum2021_Ver3_11 Then m_intTableTotalColumns += 1
    End Sub

    ''' <summary>
    ''' Any version other than 1 to 3 writes nothing to the grid.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            ConvertDataFromStructureToDataTableVer1(dg_table)
        ElseIf Table_Version = 2 Then
            ConvertDataFromStructureToDataTableVer2(dg_table)
        ElseIf Table_Version = 3 Then
            ConvertDataFromStructureToDataTableVer3(dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Fills each grid row from the list row at the same index, shared device columns first and
    ''' then the times; UpdateHelpArray is called once, after every row is filled.
    ''' </summary>
    Public Sub ConvertDataFromStructureToDataTableVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim lngRowIndex As Integer
        For lngRowIndex = 0 To m_intTableTotalRows - 1
            m_structCurtainSetup = m_listStructCurtainSetup(lngRowIndex)
            AddChaneDataToTable(m_structCurtainSetup.mStructCurtainData, dg_table, lngRowIndex)

            dg_table.AddData(m_structCurtainSetup.mOpenTime, lngRowIndex, TIME_OPEN_COLUMN)
            dg_table.AddData(m_structCurtainSetup.mCloseTime, lngRowIndex, TIME_CLOSE_COLUMN)
        Next
        UpdateHelpArray(dg_table)
    End Sub

    Public Sub ConvertDataFromStructureToDataTableVer2(ByRef dg_table As DalnoMex.datagridTable)
        Dim lngRowIndex As Integer
        For lngRowIndex = 0 To m_intTableTotalRows - 1
            m_structCurtainSetup = m_listStructCurtainSetup(lngRowIndex)
            AddChaneDataToTable(m_structCurtainSetup.mStructCurtainData, dg_table, lngRowIndex)

            dg_table.AddData(m_structCurtainSetup.mOpenTime, lngRowIndex, TIME_OPEN_COLUMN)
            dg_table.AddData(m_structCurtainSetup.mCloseTime, lngRowIndex, TIME_CLOSE_COLUMN)

            ' On Platinum2021_Ver3_11 the wind direction stays in the row object but gets no grid
            ' column.
            If Not (PlatinumType = DalnoMex.ControllerType.Platinum2021_Ver3_11) Then

                dg_table.AddData(DirectCast(m_structCurtainSetup, structCurtainSetup_Ver2).mWindDir, lngRowIndex, WIN_DIR_COLUMN)
            End If
        Next
        UpdateHelpArray(dg_table)
    End Sub

    Public Sub ConvertDataFromStructureToDataTableVer3(ByRef dg_table As DalnoMex.datagridTable)
        Dim lngRowIndex As Integer
        For lngRowIndex = 0 To m_intTableTotalRows - 1
            m_structCurtainSetup = m_listStructCurtainSetup(lngRowIndex)
            AddChaneDataToTable(m_structCurtainSetup.mStructCurtainData, dg_table, lngRowIndex)

            dg_table.AddData(m_structCurtainSetup.mOpenTime, lngRowIndex, TIME_OPEN_COLUMN)
            dg_table.AddData(m_structCurtainSetup.mCloseTime, lngRowIndex, TIME_CLOSE_COLUMN)

            If Not (PlatinumType = DalnoMex.ControllerType.Platinum2021_Ver3_11) Then

                dg_table.AddData(DirectCast(m_structCurtainSetup, structCurtainSetup_Ver2).mWindDir, lngRowIndex, WIN_DIR_COLUMN)

                ' The stop-fan byte is shown as the language text for "PP_Yes_No" joined to its
                ' value, so a StopFan of 1 looks up the key PP_Yes_No1.
                dg_table.AddData(Language("PP_Yes_No" & DirectCast(m_structCurtainSetup, structCurtainSetup_Ver3).StopFan), lngRowIndex, STOPFAN)


            Else
                ' With no wind direction column, the stop fan takes column 5.
                dg_table.AddData(Language("PP_Yes_No" & DirectCast(m_structCurtainSetup, structCurtainSetup_Ver3).StopFan), lngRowIndex, WIN_DIR_COLUMN)
            End If
        Next
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Copies grid edits into the listed row objects for the table version; AbortTransmit is not
    ''' passed on.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        ElseIf Table_Version = 2 Then
            UpdateStructVer2(dg_table, dg_display)
        ElseIf Table_Version = 3 Then
            UpdateStructVer3(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' Each row is taken out of the list, updated from the grid and inserted back at the same
    ''' index, so list order and length stay the same. Grid values go into Short fields by implicit
    ''' conversion, so a cell that does not fit a Short throws.
    ''' </summary>
    Public Sub UpdateStructVer1(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim lngRowIndex As Integer
        For lngRowIndex = 0 To m_intTableTotalRows - 1
            m_structCurtainSetup = m_listStructCurtainSetup(lngRowIndex)
            m_listStructCurtainSetup.RemoveAt(lngRowIndex)
            UpdateStructWithChaneData(m_structCurtainSetup.mStructCurtainData, dg_table, dg_display, lngRowIndex)
            m_structCurtainSetup.mOpenTime = dg_table.Item(lngRowIndex, TIME_OPEN_COLUMN)
            m_structCurtainSetup.mCloseTime = dg_table.Item(lngRowIndex, TIME_CLOSE_COLUMN)
            m_listStructCurtainSetup.Insert(lngRowIndex, m_structCurtainSetup)
        Next
    End Sub

    Public Sub UpdateStructVer2(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim lngRowIndex As Integer
        For lngRowIndex = 0 To m_intTableTotalRows - 1
            m_structCurtainSetup = m_listStructCurtainSetup(lngRowIndex)
            m_listStructCurtainSetup.RemoveAt(lngRowIndex)
            UpdateStructWithChaneData(m_structCurtainSetup.mStructCurtainData, dg_table, dg_display, lngRowIndex)
            m_structCurtainSetup.mOpenTime = dg_table.Item(lngRowIndex, TIME_OPEN_COLUMN)
            m_structCurtainSetup.mCloseTime = dg_table.Item(lngRowIndex, TIME_CLOSE_COLUMN)
            ' With no grid column for it, the wind direction keeps the value read from the
            ' controller.
            If Not (PlatinumType = DalnoMex.ControllerType.Platinum2021_Ver3_11) Then DirectCast(m_structCurtainSetup, structCurtainSetup_Ver2).mWindDir = dg_table.Item(lngRowIndex, WIN_DIR_COLUMN)
            m_listStructCurtainSetup.Insert(lngRowIndex, m_structCurtainSetup)
        Next
    End Sub

    Public Sub UpdateStructVer3(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim lngRowIndex As Integer
        For lngRowIndex = 0 To m_intTableTotalRows - 1
            m_structCurtainSetup = m_listStructCurtainSetup(lngRowIndex)
            m_listStructCurtainSetup.RemoveAt(lngRowIndex)
            UpdateStructWithChaneData(m_structCurtainSetup.mStructCurtainData, dg_table, dg_display, lngRowIndex)
            m_structCurtainSetup.mOpenTime = dg_table.Item(lngRowIndex, TIME_OPEN_COLUMN)
            m_structCurtainSetup.mCloseTime = dg_table.Item(lngRowIndex, TIME_CLOSE_COLUMN)
            If Not (PlatinumType = DalnoMex.ControllerType.Platinum2021_Ver3_11) Then
                DirectCast(m_structCurtainSetup, structCurtainSetup_Ver2).mWindDir = dg_table.Item(lngRowIndex, WIN_DIR_COLUMN)
                ' Unlike the other fields, the stop-fan value is read from dg_display, not
                ' dg_table, and goes into a Byte field.
                DirectCast(m_structCurtainSetup, structCurtainSetup_Ver3).StopFan = dg_display.Item(lngRowIndex, STOPFAN)
            Else
                DirectCast(m_structCurtainSetup, structCurtainSetup_Ver3).StopFan = dg_display.Item(lngRowIndex, WIN_DIR_COLUMN)
            End If
            m_listStructCurtainSetup.Insert(lngRowIndex, m_structCurtainSetup)
        Next
    End Sub


    ''' <summary>
    ''' lngOldValue holds the value just entered in the cell, and help_array holds the last value
    ''' accepted there; each rejected edit writes the help_array value back. Column 1 goes to
    ''' ValidateSlaveComboSelection, column 2 is the slave device number, and other columns are
    ''' range checked.
    ''' </summary>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim lngMinValueToCheck As Object = 0
        Dim lngMaxValueToCheck As Object = 0
        Dim lngOldValue As Object = dg_table.Item(row_num, col_num)
        Dim lngMasterDeviceNumber As Object = dg_table.Item(row_num, 2)
        Dim strMasterDeviceGroupName As String = dg_table.Item(row_num, 0)
        If col_num = 1 Then   ' The Slave Device select comboBox is in the second column (index 1)
            ValidateSlaveComboSelection(row_num, col_num, dg_table)
        Else

            ' The stop fan column is 6 in version 3 off Platinum2021_Ver3_11, and 5 on it. Edits
            ' there are reverted for groups whose name contains "Vent" or "Attic", and the method
            ' returns before the range checks.
            If Table_Version = 3 And Not (PlatinumType = DalnoMex.ControllerType.Platinum2021_Ver3_11) Then
                If col_num = 6 Then
                    If strMasterDeviceGroupName.Contains("Vent") Or strMasterDeviceGroupName.Contains("Attic") Then dg_table.Item(row_num, 6) = help_array(row_num, 6)
                    Exit Sub
                End If

            ElseIf Table_Version = 3 Then
                If col_num = 5 Then
                    If strMasterDeviceGroupName.Contains("Vent") Or strMasterDeviceGroupName.Contains("Attic") Then dg_table.Item(row_num, 5) = help_array(row_num, 5)
                    Exit Sub
                End If

            End If

            If lngOldValue.ToString = "" Then   ' Empty cells
                dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Else
                ' Text that is not numeric, or that DalnoMex.Utilities.CheckMinus rejects, is
                ' reverted without a message.
                If DalnoMex.Utilities.CheckMinus(lngOldValue) = False Or IsNumeric(lngOldValue) = False Then
                    dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                Else
                    Select Case col_num
                        ' A device number must not already be selected in any row, must be in
                        ' m_listExistSlaveDevicesNumber, and must lie from 0 to the group's input
                        ' maximum. Each failure shows a message, reverts and returns.
                        Case 2
                            lngMinValueToCheck = 0
                            lngMaxValueToCheck = m_objDevicesGroupsManager.MaxDevicesInGroup(m_strSlaveDeviceGroupName, DalnoMex.TypeOfIO.Input)
                            If m_listintSelecteSelaveDeviceNumbers.Contains(lngOldValue) Then
                                MsgBox(m_strSlaveDeviceGroupName & " device is already assign")
                                dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            End If
                            If Not m_listExistSlaveDevicesNumber.Contains(lngOldValue) Then
                                MsgBox("Device is not Defined in Analog Input Table")
                                dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            End If
                            If DalnoMex.Utilities.CheckMinMaxValue(lngOldValue, lngMinValueToCheck, lngMaxValueToCheck) = False Then
                                DalnoMex.Utilities.ShowMinMaxMsg(Language("PP_Message5"), lngMinValueToCheck, lngMaxValueToCheck)
                                dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            End If
                            ' The new number moves from the free list to the selected list. The
                            ' old number moves back from the selected list to the free list unless
                            ' it was 0 or the same number.
                            m_listintSelecteSelaveDeviceNumbers.Add(lngOldValue)
                            m_listAvailbleSlaveDevicesNumber.Remove(lngOldValue)
                            If help_array(row_num, col_num) <> 0 And help_array(row_num, col_num) <> lngOldValue Then
                                m_listintSelecteSelaveDeviceNumbers.Remove(help_array(row_num, col_num))
                                m_listAvailbleSlaveDevicesNumber.Add(help_array(row_num, col_num))
                            End If
                        ' Wind direction takes 0 to 359. In version 3 on Platinum2021_Ver3_11,
                        ' column 5 is the stop fan and has already returned above. Every other
                        ' column, including the open and close times, takes 0 to 999.
                        Case 5
                            lngMinValueToCheck = 0
                            lngMaxValueToCheck = 359
                        Case Else
                            lngMinValueToCheck = 0
                            lngMaxValueToCheck = 999
                    End Select
                    ' For column 2 this repeats the range check already passed; only here does an
                    ' accepted value go into help_array.
                    If DalnoMex.Utilities.CheckMinMaxValue(lngOldValue, lngMinValueToCheck, lngMaxValueToCheck) = False Then
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PP_Message5"), lngMinValueToCheck, lngMaxValueToCheck)
                        dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
                    Else
                        help_array(row_num, col_num) = lngOldValue
                    End If
                End If
            End If

        End If


    End Sub


    ''' <summary>
    ''' Handles a change in the column 1 slave combo. Selecting a slave on a row with no number
    ''' gives it the first free number, or shows an error and reverts when none is free. Clearing a
    ''' slave that had a number frees that number and resets the row to 0 and NONE_STRING.
    ''' </summary>
    Private Sub ValidateSlaveComboSelection(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim strMasterDeviceText As Object = dg_table.Item(row_num, col_num)
        Dim lngMasterDeviceNumber As Object = dg_table.Item(row_num, 2)
        If SlaveSelected(strMasterDeviceText) Then
            ' A row that already has a number keeps it, so selecting again does not take a second
            ' number.
            If lngMasterDeviceNumber <> 0 Then Exit Sub
            If m_listAvailbleSlaveDevicesNumber.Count = 0 Then
                MessageBox.Show(Language("NO_FREE_NUMBER_AVAILABLE").ToString.Replace("#", m_strSlaveDeviceGroupDisplayName), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Else
                ' The free list is not empty here, so ElementAtOrDefault(0) is its first number
                ' and never the default. Example: a free list of {3, 5} gives the row 3 and leaves
                ' {5}.
                dg_table.Item(row_num, 2) = m_listAvailbleSlaveDevicesNumber.ElementAtOrDefault(0)
                help_array(row_num, 2) = m_listAvailbleSlaveDevicesNumber.ElementAtOrDefault(0)
                help_array(row_num, 1) = m_strSlaveDeviceGroupDisplayName
                m_listintSelecteSelaveDeviceNumbers.Add(m_listAvailbleSlaveDevicesNumber.ElementAtOrDefault(0))
                ' Removes by the value just written to column 2 (col_num + 1, with col_num 1),
                ' which is the number taken from the free list.
                m_listAvailbleSlaveDevicesNumber.Remove(dg_table.Item(row_num, col_num + 1))
            End If
        Else
            ' help_array still holds the previous selection, so a number is freed only when the
            ' row had a slave before and its number is not 0.
            If SlaveSelected(help_array(row_num, col_num)) And lngMasterDeviceNumber <> 0 Then
                m_listintSelecteSelaveDeviceNumbers.Remove(lngMasterDeviceNumber)
                m_listAvailbleSlaveDevicesNumber.Add(lngMasterDeviceNumber)
                dg_table.Item(row_num, 2) = 0
                help_array(row_num, 2) = 0
                help_array(row_num, col_num) = NONE_STRING
            End If
        End If
    End Sub


End Class
