' Keeps stir-fan ventilation-level data. For each of 30 levels it holds one byte per
' variable-speed stir-fan output in the VARIABLE_STIR_FAN_1 to VARIABLE_STIR_FAN_2 range, plus one
' combined working-mode value from which each stir-fan relay's mode is decoded. InitializeTable
' must run first, because it finds which variable-speed outputs exist and where the image columns
' start. CopyData then builds m_objListAllLevelsData from conv_buf, or writes it back. The grid
' shows editable speed columns, filled by ConvertDataFromStructureToDataTable and read back by
' UpdateStruct, followed by one image column per stir-fan relay; ChangeImages steps that column
' through the four working modes when a cell is edited.
Imports System.Drawing
Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class StirFanLevels
    Inherits LevelsOfVentilation

    ''' <summary>
    ''' Stir-fan relays present in the layout, in ascending relay order; a relay's position here is
    ''' its device index in DeviceFanModes, in DeviceID and among the image columns.
    ''' </summary>
    Protected m_listEnumStirFans As New Generic.List(Of Relays)
    ''' <summary>
    ''' Holds only the variable-speed outputs that exist; each one gets a grid column, starting at
    ''' column 1.
    ''' </summary>
    Protected m_listEnumVarSpeed As New Generic.List(Of Analog_Outputs)
    ''' <summary>
    ''' Holds one flag per output in the searched range, present or not, so its positions line up
    ''' with the VariableSpeedFan byte slots that CopyData reads and writes.
    ''' </summary>
    Protected m_ListboolExistVarSpeedFan As New Generic.List(Of Boolean)
    ''' <summary>
    ''' Level column plus one column per existing variable-speed output; for example, it is 3 when
    ''' two outputs exist.
    ''' </summary>
    Protected m_intImagesStartColumn As Integer
    ''' <summary>
    ''' Offset in conv_buf where the first level's data begins; the same index is passed on through
    ''' all 30 levels and is never reset between them.
    ''' </summary>
    Protected m_intCopyDataStartIndex As Integer = 7



    ''' <summary>
    ''' ReDim takes an upper bound, so callers pass Count - 1 to get arrays of Count elements; a
    ''' count of zero gives empty arrays.
    ''' </summary>
    Protected Structure LevelData_Struct
        Dim VariableSpeedFan() As Byte
        Dim DeviceFanModes() As StirFanWorkingMode
        Dim LevelStirFanTotalMode As Integer
        Dim DeviceID() As Integer
        Public Sub New(ByVal TotalVarSpeedFans As Integer, ByVal TotalDevices As Integer)
            ReDim VariableSpeedFan(TotalVarSpeedFans)
            ReDim DeviceFanModes(TotalDevices)
            ReDim DeviceID(TotalDevices)
        End Sub
    End Structure

    ''' <summary>
    ''' Values run from 0 to 3. ChangeImages advances through them in order and wraps after
    ''' CycleOff, and SetVentPanelProperties adds its legend strings in this same order, so legend
    ''' index i labels mode i.
    ''' </summary>
    Protected Enum StirFanWorkingMode
        None
        Cycle
        CycleOn
        CycleOff
    End Enum

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 30
        MyBase._ShowColumnsHeader = True
        Me.enable_send_to = True
        MyBase.m_boolShowVentPanel = True
        m_boolShowUpLabel = True
    End Sub
    ''' <summary>
    ''' Runs the base setup, then fills the vent-panel legend and the variable-speed lists;
    ''' m_intImagesStartColumn depends on GetExistVarSpeedFans having filled m_listEnumVarSpeed just
    ''' before it.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Me.m_structVentPanelProperties.ShowCapacityHelper = False
        SetVentPanelProperties()
        GetExistVarSpeedFans(Analog_Outputs.VARIABLE_STIR_FAN_1, Analog_Outputs.VARIABLE_STIR_FAN_2)
        m_intImagesStartColumn = m_listEnumVarSpeed.Count + 1
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim intIndex As Integer = m_intCopyDataStartIndex
        Try
            m_intFirstTunnelLevel = m_objSysVentilationLevels.FirstTunnelLevel
            ' Each pass handles one level. In any direction other than BuildStruct, the list must
            ' already hold all 30 entries.
            For intLevels = 1 To 30
                Dim intDevicesCount As Integer = 0
                If data_direction = DalnoMex.DataDirection.BuildStruct Then
                    m_structLevelCompleteInfo = New LevelData_Struct(m_ListboolExistVarSpeedFan.Count - 1, m_listEnumStirFans.Count - 1)
                Else
                    m_structLevelCompleteInfo = m_objListAllLevelsData(intLevels - 1)
                End If

                ' Loops over every slot in the range, including absent outputs, so the buffer
                ' layout per level is the same whichever outputs exist, followed by the combined
                ' mode value.
                For MySpeedFan = 0 To m_ListboolExistVarSpeedFan.Count - 1
                    Utilities.ElementConverterA(conv_buf, m_structLevelCompleteInfo.VariableSpeedFan(MySpeedFan), data_direction, intIndex)
                Next


                Utilities.ElementConverterA(conv_buf, m_structLevelCompleteInfo.LevelStirFanTotalMode, data_direction, intIndex)

                ' Only when building: the per-device modes are decoded from the combined mode just
                ' read, then the record is appended, so list index equals level minus one.
                If data_direction = DalnoMex.DataDirection.BuildStruct Then
                    SetLevelDevicesData(m_structLevelCompleteInfo)
                    m_objListAllLevelsData.Add(m_structLevelCompleteInfo)

                End If
            Next

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try
            dg_display.TheDataGrid.Visible = False
            AddImageAndCalculatedDataCellsToGrid(dg_display, m_listEnumStirFans.Count - 1)
            dg_display.TheDataGrid.Refresh()
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Level")
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

            ' The header number is the output's offset from VARIABLE_STIR_FAN_1 plus one, so a
            ' missing first output does not renumber the next one.
            For iLoop1 As Integer = 1 To m_listEnumVarSpeed.Count
                dg_display.TheDataGrid.Columns(iLoop1).HeaderText = Language("StirFanLevelSpeedFan") & " - " & CInt(m_listEnumVarSpeed(iLoop1 - 1)) - CInt(Analog_Outputs.VARIABLE_STIR_FAN_1) + 1
                dg_display.ColumnFormat(iLoop1) = "{0:0}"
                dg_display.ColumnAlignment(iLoop1) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(iLoop1).Frozen = True
            Next

            Dim intIndex As Integer = m_intImagesStartColumn

            For iLoop As Integer = 0 To m_listEnumStirFans.Count - 1
                dg_display.TheDataGrid.Columns(intIndex).HeaderText = GetDeviceNumber(GetRelayLanguageString(m_listEnumStirFans.Item(iLoop)))
                dg_display.ColumnAlignment(intIndex) = DataGridViewContentAlignment.MiddleCenter
                ' Fills this device's column for every level row with the image for that level's
                ' stored mode.
                For iLoop2 As Integer = 0 To m_intTableTotalRows - 1
                    m_structLevelCompleteInfo = m_objListAllLevelsData(iLoop2)
                    dg_display.TheDataGrid.Rows(iLoop2).Cells(intIndex) = PutImages(CType(m_structLevelCompleteInfo, LevelData_Struct).DeviceFanModes(iLoop))
                    ' Zero means there are no tunnel levels. Otherwise, rows whose level is at or
                    ' above the first tunnel level get a highlighted header; for example, first
                    ' tunnel level 25 colours rows 24 to 29.
                    If m_intFirstTunnelLevel > 0 Then
                        m_structVentPanelProperties.ShowTunnelHelper = True
                        If iLoop2 + 1 >= m_intFirstTunnelLevel Then
                            dg_display.TheDataGrid.Rows(iLoop2).HeaderCell.Style.BackColor = Color.LightSalmon
                        End If
                    End If
                Next
                intIndex += 1
            Next

            dg_display.TheDataGrid.Visible = True
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Public Overrides Sub SetRowsAndColsNum()
        Try
            m_intTableTotalRows = 30
            ' Only the level column and the variable-speed columns are counted; the image columns
            ' are addressed from m_intImagesStartColumn after
            ' AddImageAndCalculatedDataCellsToGrid.
            m_intTableTotalColumns = m_listEnumVarSpeed.Count + 1
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Protected Overrides Sub GetActualDevices()
        For enumRelays = Relays.STIRFAN1 To CType(109, Relays)
            If Utilities.RelayExist(_RelaysLayout, enumRelays) Then
                m_listEnumStirFans.Add(enumRelays)
            End If
        Next
    End Sub

    Protected Overrides Sub SetLevelDevicesData(ByRef LevelCompleteInfo As Object, Optional ByVal GetFanMode As Boolean = True)
        Dim enumTempDeviceFanMode As StirFanWorkingMode
        Dim intIndex As Integer
        For iLoop As Integer = 0 To m_listEnumStirFans.Count - 1
            If GetFanMode Then
                ' Each relay's mode is decoded from the level's combined mode using the relay
                ' value minus 95; mode and relay ID are stored at the relay's position in
                ' m_listEnumStirFans.
                enumTempDeviceFanMode = GetDeviceFanMode(LevelCompleteInfo.LevelStirFanTotalMode, CShort(m_listEnumStirFans(iLoop) - 95))
                LevelCompleteInfo.DeviceFanModes(intIndex) = enumTempDeviceFanMode
                LevelCompleteInfo.DeviceID(intIndex) = m_listEnumStirFans(iLoop)
                intIndex += 1
            End If
        Next
    End Sub

    Protected Overrides Sub ChangeImages(ByVal GridData As DalnoMex.GridProperties)
        Dim intChangedRow As Integer = GridData.EditedCellRow
        Dim intChangedColumn As Integer = GridData.EditedCellColumn

        Dim intDeviceINdex As Integer
        Dim enumTempFanMode As StirFanWorkingMode

        ' The device index is the edited column's distance from the first image column.
        intDeviceINdex = intChangedColumn - m_intImagesStartColumn
        ' The action lists are cleared before the early exits, so an edit outside the image
        ' columns reports no cells to redraw.
        m_objTableGridEventListObject(0).ActionColumns.Clear()
        m_objTableGridEventListObject(0).ActionRows.Clear()
        m_objTableGridEventListObject(0).ActionData.Clear()

        If intChangedRow < 0 Or intChangedColumn < 0 Then Exit Sub
        If intChangedColumn < m_intImagesStartColumn Then Exit Sub

        m_structLevelCompleteInfo = m_objListAllLevelsData(GridData.EditedCellRow)
        m_objListAllLevelsData.RemoveAt(intChangedRow)
        enumTempFanMode = CInt(m_structLevelCompleteInfo.DeviceFanModes(intDeviceINdex))
        ' Steps to the next mode; for example, CycleOn (2) becomes CycleOff (3), and CycleOff (3)
        ' becomes 4, which wraps to None.
        enumTempFanMode += 1
        If enumTempFanMode > 3 Then
            enumTempFanMode = StirFanWorkingMode.None
        End If

        m_structLevelCompleteInfo.DeviceFanModes(intDeviceINdex) = enumTempFanMode

        ' UpdateDeviceFanMode receives the new mode, the relay's offset from STIRFAN1 and the
        ' level's combined mode value.
        Dim relay As Integer = m_structLevelCompleteInfo.DeviceID(intDeviceINdex) - Relays.STIRFAN1
        UpdateDeviceFanMode(enumTempFanMode, relay, m_structLevelCompleteInfo.LevelStirFanTotalMode)
        SetLevelDevicesData(CType(m_structLevelCompleteInfo, LevelData_Struct))
        ' Reinserted at the same position, so the list index keeps matching the grid row.
        m_objListAllLevelsData.Insert(intChangedRow, m_structLevelCompleteInfo)
        ' Reports the edited cell and its new image for the grid to redraw.
        m_objTableGridEventListObject(0).ActionColumns.Add(intChangedColumn)
        m_objTableGridEventListObject(0).ActionRows.Add(intChangedRow)
        m_objTableGridEventListObject(0).ActionData.Add(PutImages(enumTempFanMode))

    End Sub
    Protected Overrides Sub SetVentPanelProperties()
        ' Cleared first so that repeated calls do not duplicate entries.
        Me.m_structVentPanelProperties.CycleHelperStrings.Clear()
        Me.m_structVentPanelProperties.TunnelHelperString = Language("PP_TunnelLevel")
        Me.m_structVentPanelProperties.CycleHelperStrings.Add(Language("PP_FanWorkingMode_None"))
        Me.m_structVentPanelProperties.CycleHelperStrings.Add(Language("PP_FanWorkingMode_Continues"))
        Me.m_structVentPanelProperties.CycleHelperStrings.Add(Language("PP_CycleOn"))
        Me.m_structVentPanelProperties.CycleHelperStrings.Add(Language("PP_CycleOff"))
    End Sub
    Protected Sub GetExistVarSpeedFans(ByVal FromAnalog As Analog_Outputs, ByVal ToAnalog As Analog_Outputs)
        Dim boolExists As Boolean
        ' Every enum value in the inclusive range is tested, not only the two ends.
        For i As Analog_Outputs = FromAnalog To ToAnalog
            ' The predicate receives only the array element, so the value being sought is passed
            ' through SearchedValue, which is set before each Array.Exists call.
            SearchedValue = i
            boolExists = Array.Exists(Of Object)(m_arrayAnalogOutputs, AddressOf Utilities.FindItemInArray)
            If boolExists = True Then
                m_listEnumVarSpeed.Add(i)
            End If
            ' A flag is added for every value in the range, while m_listEnumVarSpeed gets only the
            ' present ones.
            m_ListboolExistVarSpeedFan.Add(boolExists)
        Next

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ' Column 0 gets the level number, and absent outputs get no column; any exception is
        ' swallowed here.
        Try
            For iRowLoop As Integer = 0 To m_intTableTotalRows - 1
                Dim intColLoop, intLoop As Integer
                m_structLevelCompleteInfo = m_objListAllLevelsData(iRowLoop)
                dg_table.AddData(iRowLoop + 1, iRowLoop, 0)
                intColLoop = 1
                ' Present outputs fill consecutive columns from 1; for example, if only the second
                ' slot exists, VariableSpeedFan(1) goes to column 1.
                For intLoop = 0 To m_ListboolExistVarSpeedFan.Count - 1
                    If m_ListboolExistVarSpeedFan(intLoop) = True Then
                        dg_table.AddData(m_structLevelCompleteInfo.VariableSpeedFan(intLoop), iRowLoop, intColLoop)
                        intColLoop += 1
                    End If
                Next
            Next
            MyBase.UpdateHelpArray(dg_table)
        Catch
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            Dim intRow, intCol As Integer
            For intRowLoop As Integer = 0 To m_intTableTotalRows - 1
                Try


                    ' Mirrors ConvertDataFromStructureToDataTable: consecutive columns from 1 go
                    ' back into present slots only, absent slots keep their stored bytes, and the
                    ' entry is replaced at the same index.
                    m_structLevelCompleteInfo = m_objListAllLevelsData(intRowLoop)
                    m_objListAllLevelsData.RemoveAt(intRowLoop)
                    intCol = 1
                    For intLoop = 0 To m_ListboolExistVarSpeedFan.Count - 1
                        If m_ListboolExistVarSpeedFan(intLoop) = True Then
                            m_structLevelCompleteInfo.VariableSpeedFan(intLoop) = dg_table(intRowLoop, intCol)

                            intCol += 1
                        End If
                    Next
                    m_objListAllLevelsData.Insert(intRowLoop, m_structLevelCompleteInfo)
                Catch ex As Exception
                    ' Rethrown to the outer handler, which shows the message and skips the
                    ' remaining rows.
                    Throw
                End Try

            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "VentilationLevels::UpdateStructVer1")
        End Try
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim intMinValue As Object = 0
        Dim intMaxValue As Object = 0
        Dim objOriginalValue As Object = dg_table(row_num, col_num)

        ' Only columns 1 up to the number of variable-speed outputs are checked; image columns
        ' pass unchanged.
        If col_num > m_listEnumVarSpeed.Count Then Exit Sub

        Try

            ' Blank input restores the last accepted value from help_array.
            If dg_table(row_num, col_num).ToString() = "" Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

            ' Input that fails CheckMinus or is not numeric is likewise replaced by the help_array
            ' value.
            If (CheckMinus(objOriginalValue) = False) Or (IsNumeric(objOriginalValue) = False) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

            objOriginalValue = Convert.ToSingle(objOriginalValue)

            intMinValue = 0
            intMaxValue = 100

            ' An in-range value is rounded to a whole number (for example, 42.6 is stored as "43")
            ' and becomes the new restore value; otherwise the limits are shown and the previous
            ' value returns.
            If CheckMinMaxValue(objOriginalValue, intMinValue, intMaxValue) = True Then
                dg_table(row_num, col_num) = String.Format("{0:0}", objOriginalValue)
                help_array(row_num, col_num) = dg_table(row_num, col_num)

            Else
                ShowMinMaxMsg(Language("PB_Message5"), intMinValue, intMaxValue)
                dg_table(row_num, col_num) = String.Format("{0:0}", help_array(row_num, col_num))
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "VentilationLevels::ValueValidationVer1")
        End Try

    End Sub

End Class
