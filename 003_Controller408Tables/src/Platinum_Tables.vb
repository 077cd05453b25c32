' Adapts the 403 controller's water-and-feed set point table and its by-weight min/max level table
' to this controller. For water and feed, CopyData moves a fixed byte layout between conv_buf and
' the set point structure. It then seeds the vent-mode row, the cycle days and the feed-day masks.
' ConvertDataFromStructureToDataTable fills one row, or four in live production, and
' PrepareGridForDisplay turns the fan and cycle cells into combo boxes. Edits pass through
' ValueValidation, which checks ranges against help_array or hands the cycle row to
' ValidateFeedDayCycleSelect, and UpdateStruct writes the grid and the lower water-time grid back
' into the structure.
Imports Ralsator
Imports DalnoMex

Public Class Sys_WaterAndFeed
    Inherits Controller_403_Tables.Sys_WaterAndFeed

    ''' <summary>
    ''' Row 0 label and value, indexed by vent mode: index 0 is the level and index 1 the fan. The
    ''' fan value holds the combo text after CopyData, and the combo position after ValueValidation
    ''' or UpdateStruct.
    ''' </summary>
    Private m_listVentModeParameterString(1) As String
    Private m_listVentModeParameterValue(1) As Object
    ' The vent mode that shows the fan in row 0: the two arrays above are indexed by the vent mode.
    Private Const FAN_VENT_MODE As VentMode = CType(1, VentMode)
    ''' <summary>
    ''' Fan combo texts. The Fan byte stores an item's position, not its relay code. Position 0 is
    ''' relay 0, positions 1 to 20 are relays 65 to 84 and positions 21 to 30 are relays 85 to 94,
    ''' so Fan = 21 shows relay 85's text.
    ''' </summary>
    Private m_listStrFanCombo As New List(Of String)
    ''' <summary>
    ''' Relay codes in the same order as m_listStrFanCombo.
    ''' </summary>
    Private m_listEnumFanCombo As New List(Of Integer)

    ''' <summary>
    ''' Set point structure for this controller: the base fields plus level, fan position, duration
    ''' and temperature difference, all moved by CopyData.
    ''' </summary>
    Protected Class WaterAndFeedSetPointStruct
        Inherits Sys_WaterAndFeed_Struct

        Public Level As Byte
        Public Fan As Byte
        Public Duration As Short
        Public TemperatureDiff As Single
    End Class
    Public Sub New()
        ' Replaces the base structure so that the extra fields used by CopyData and UpdateStruct
        ' exist.
        m_structWaterAndFeed = New WaterAndFeedSetPointStruct()
    End Sub


    ''' <summary>
    ''' Builds the two row 0 labels and the 31 fan combo entries after the base initialisation.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_listVentModeParameterString(0) = CStr(Language("Sys_WaterAndFeed_Struct.Level"))
        m_listVentModeParameterString(1) = CStr(Language("Sys_WaterAndFeed_Struct.Fan"))
        m_listStrFanCombo.Add(GetRelayLanguageString(0))
        m_listEnumFanCombo.Add(0)
        For fanMode As Integer = 65 To 84
            m_listStrFanCombo.Add(GetRelayLanguageString(fanMode))
            m_listEnumFanCombo.Add(fanMode)

        Next
        For fanMode As Integer = 85 To 94
            m_listStrFanCombo.Add(GetRelayLanguageString(fanMode))
            m_listEnumFanCombo.Add(fanMode)

        Next

    End Sub

    ''' <summary>
    ''' ElementConverter is given the running offset from byte 1 of conv_buf, so the call order
    ''' below is the byte layout. After the move, in either direction, the derived view state is
    ''' refreshed from the structure.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim offset As Integer = 1
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedCycle, data_direction, offset, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedDays, data_direction, offset, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedWeek, data_direction, offset, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.Level, data_direction, offset, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.Fan, data_direction, offset, IsBigEndian)
        ' Keeps one byte slot between Fan and Duration; its content is not stored in the
        ' structure.
        Dim tempByte As Byte


        Utilities.ElementConverter(conv_buf, tempByte, data_direction, offset, IsBigEndian)

        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.Duration, data_direction, offset, IsBigEndian)
        Dim index As Byte
        ' Both water arrays go element by element, with all From times before all To times.
        For index = 0 To CByte(m_structWaterAndFeed.WaterFrom.Length - 1)
            Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterFrom(index), data_direction, offset, IsBigEndian)
        Next index
        For index = 0 To CByte(m_structWaterAndFeed.WaterTo.Length - 1)
            Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterTo(index), data_direction, offset, IsBigEndian)
        Next index

        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.TemperatureDiff, data_direction, offset, IsBigEndian)

        ' The stored fan position is turned into the combo text shown in row 0.
        m_listVentModeParameterValue(0) = m_structWaterAndFeed.Level
        m_listVentModeParameterValue(1) = m_listStrFanCombo(CInt(m_structWaterAndFeed.Fan))

        ' FeedCycle is the zero-based cycle option index, so FeedCycle 2 gives cycle days 3. Mask
        ' index 0 holds FeedWeek and index 1 holds FeedDays, the same pairing that UpdateStruct
        ' writes back.
        m_enumCycleDays = CType(m_structWaterAndFeed.FeedCycle + 1, CycleDays)
        m_intSelectedFeedDays(0) = CByte(m_structWaterAndFeed.FeedWeek)
        m_intSelectedFeedDays(1) = CByte(m_structWaterAndFeed.FeedDays)
        SetSelectedCycleMode()

    End Sub


    ''' <summary>
    ''' Column 1 is the value column, and rows follow ConvertDataFromStructureToDataTable. In live
    ''' production the fan combo (fan vent mode only) is row 0, row 2 (temperature difference) shows
    ''' one decimal and the cycle combo is row 3. Otherwise the single row is the cycle combo.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If m_enumProductionType = PP_ProductionType.PP_Live_Production Then
            If m_enumVentMode = FAN_VENT_MODE Then
                dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
                For fan_index As Integer = 0 To m_listStrFanCombo.Count - 1
                    dg_display.ComboCellList(0, 1) = m_listStrFanCombo(fan_index)
                Next
            End If
            dg_display.CellFormat(2, 1) = "{0:0.0}"
            dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell
            For cycle_index As Integer = 0 To m_strListCycleOptions.Count - 1

                dg_display.ComboCellList(3, 1) = m_strListCycleOptions(cycle_index)
            Next
        Else
            dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
            For cycle_index As Integer = 0 To m_strListCycleOptions.Count - 1

                dg_display.ComboCellList(0, 1) = m_strListCycleOptions(cycle_index)
            Next


        End If
        Return True
    End Function


    ''' <summary>
    ''' One row holds the feed cycle. Live production adds level or fan, duration and temperature
    ''' difference, for four rows, each with a label column and a value column.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 1
        If m_enumProductionType = PP_ProductionType.PP_Live_Production Then
            m_intTableTotalRows += 3
        End If
        m_intTableTotalColumns = 2

    End Sub



    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If m_enumProductionType = PP_ProductionType.PP_Live_Production Then
            ' m_enumVentMode indexes the two-element arrays, so only vent modes 0 and 1 fit.
            dg_table(0, 0) = CStr(m_listVentModeParameterString(CInt(m_enumVentMode)))
            dg_table(0, 1) = m_listVentModeParameterValue(CInt(m_enumVentMode))
            dg_table(1, 0) = Language("Sys_WaterAndFeed_Struct.Duration")
            dg_table(1, 1) = m_structWaterAndFeed.Duration
            dg_table(2, 0) = Language("Sys_WaterAndFeed_Struct.TemperatureDiff")
            ' The temperature difference is stored in transmit form and shown through DiffToView;
            ' UpdateStruct reverses this with DiffToTransmit.
            dg_table(2, 1) = DiffToView(CSng(m_structWaterAndFeed.TemperatureDiff))
            dg_table(3, 0) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
            ' The cycle row shows the option text at index FeedCycle.
            dg_table(3, 1) = m_strListCycleOptions(CInt(m_structWaterAndFeed.FeedCycle))

        Else
            dg_table(0, 0) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
            dg_table(0, 1) = m_strListCycleOptions(CInt(m_structWaterAndFeed.FeedCycle))

        End If

        ' UpdateDownGrid's water grid takes help_array too; the rows above take it back after it, as
        ' ValueValidation puts a refused value back from it.
        UpdateDownGrid(False)
        MyBase.UpdateHelpArray(dg_table)
    End Sub


    ''' <summary>
    ''' Reads edited values from dg_display by row position. Test mode has only the cycle row; other
    ''' production types read the four live rows.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If m_enumProductionType = PP_ProductionType.PP_Test_Mode Then
            m_structWaterAndFeed.FeedCycle = CType(dg_display.Item(0, 1), Byte)
        Else
            m_structWaterAndFeed.Duration = CType(dg_display.Item(1, 1), Short)
            m_structWaterAndFeed.TemperatureDiff = DiffToTransmit(CSng(dg_display.Item(2, 1)))
            m_structWaterAndFeed.FeedCycle = CType(dg_display.Item(3, 1), Byte)
            m_structWaterAndFeed.FeedDays = m_intSelectedFeedDays(1)
            m_structWaterAndFeed.FeedWeek = m_intSelectedFeedDays(0)
            ' Level and fan come from m_listVentModeParameterValue, kept up to date by
            ' ValueValidation, rather than from the grid.
            m_structWaterAndFeed.Level = m_listVentModeParameterValue(0)
            If m_enumVentMode = FAN_VENT_MODE And m_enumProductionType = PP_ProductionType.PP_Live_Production Then
                ' If row 0 was not edited since CopyData, the value is still the fan text, so it
                ' is turned back into its combo position.
                If IsNumeric(m_listVentModeParameterValue(1)) = False Then
                    m_listVentModeParameterValue(1) = m_listStrFanCombo.IndexOf(CStr(m_listVentModeParameterValue(1)))
                End If
                m_structWaterAndFeed.Fan = m_listVentModeParameterValue(1)
            End If
        End If
        ' Outside daily mode, the feed-day masks and both water windows are read. The windows come
        ' from row 1 of the first lower grid, with columns 0 to 3 as From 0, To 0, From 1 and To
        ' 1, converted from time text.
        If m_enumCycleMode <> FeedCycleModes.DAILY Then
            m_structWaterAndFeed.FeedDays = m_intSelectedFeedDays(1)
            m_structWaterAndFeed.FeedWeek = m_intSelectedFeedDays(0)
            m_structWaterAndFeed.WaterFrom(0) = Utilities.FromTimeToNum(CStr(m_objDownGridProperties.MoreGridData(0).Data.Rows(1).Item(0)))
            m_structWaterAndFeed.WaterTo(0) = Utilities.FromTimeToNum(CStr(m_objDownGridProperties.MoreGridData(0).Data.Rows(1).Item(1)))
            m_structWaterAndFeed.WaterFrom(1) = Utilities.FromTimeToNum(CStr(m_objDownGridProperties.MoreGridData(0).Data.Rows(1).Item(2)))
            m_structWaterAndFeed.WaterTo(1) = Utilities.FromTimeToNum(CStr(m_objDownGridProperties.MoreGridData(0).Data.Rows(1).Item(3)))
        End If

    End Sub

    ''' <summary>
    ''' Checks one edited cell; on refusal it puts back the last accepted value from help_array.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)


        Dim DataGridValue As Object
        Dim MinimumValue As Object = 0
        Dim MaximumValue As Object = 0
        ' The Set window's lower grid (the feed days, two rows) comes here too; its Feed row is
        ' taken by ValidateDownGrid, and only the table's own grid holds the rows below.
        If dg_table.GetDataTable.Rows.Count <> m_intTableTotalRows Then Exit Sub
        If m_enumProductionType = PP_ProductionType.PP_Live_Production Then
            ' The cycle row (row 3 in live production, row 0 otherwise) is checked against the
            ' cycle options rather than a numeric range.
            If row_num = 3 Then
                ValidateFeedDayCycleSelect(row_num, col_num, dg_table)
                Exit Sub
            End If

        Else
            If row_num = 0 Then
                ValidateFeedDayCycleSelect(row_num, col_num, dg_table)
                Exit Sub
            End If

        End If
        DataGridValue = dg_table(row_num, col_num)
        ' In fan vent mode row 0 is the fan combo, so the chosen text is stored as its position.
        If row_num = 0 And m_enumVentMode = FAN_VENT_MODE Then
            m_listVentModeParameterValue(1) = m_listStrFanCombo.IndexOf(CStr(DataGridValue))

        Else
            If Utilities.CheckMinus(DataGridValue) = False Or IsNumeric(DataGridValue) = False Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            ' Every range starts at 0: level up to 30, duration up to 999, and temperature
            ' difference up to 10 in view units. For example, a level of 31 is refused and row 0
            ' reverts.
            Select Case row_num
                Case 0
                    MaximumValue = 30

                Case 1
                    MaximumValue = 999
                Case 2
                    MaximumValue = DiffToView(10)

            End Select

            If Not (Utilities.CheckMinMaxValue(DataGridValue, MinimumValue, MaximumValue)) Then
                Utilities.ShowMinMaxMsg(CStr(Language("PP_Message5")), MinimumValue, MaximumValue)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
            ' An accepted value becomes the new revert point, and a level is also kept for
            ' UpdateStruct.
            help_array(row_num, col_num) = DataGridValue
            If row_num = 0 Then
                m_listVentModeParameterValue(0) = DataGridValue
            End If

        End If

    End Sub
    ''' <summary>
    ''' Sets the cycle mode, cycle days and per-day selection from the chosen cycle option, then
    ''' rebuilds the lower grid and help_array.
    ''' </summary>
    Private Sub ValidateFeedDayCycleSelect(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)


        Dim validator As Object
        validator = dg_table(row_num, col_num)
        ' FindItemInArray matches against the shared Utilities.SearchedValue, so that value must
        ' be set right before FindIndex.
        Utilities.SearchedValue = validator
        validator = m_strListCycleOptions.FindIndex(AddressOf Utilities.FindItemInArray)
        ' Index 0, or -1 when the text is not found, means daily. Index 6 means week cycle, and
        ' any other index means day cycle.
        If validator > 0 Then
            m_enumCycleMode = FeedCycleModes.DAY_CYCLE
            If validator = 6 Then
                m_enumCycleMode = FeedCycleModes.WEEK_CYCLE
            End If
            ' The day list is rebuilt only when the cycle days change, so picking the same option
            ' again keeps m_intSelectedDays.
            If CType(validator + 1, Integer) <> m_enumCycleDays Then
                m_enumCycleDays = CType(validator + 1, CycleDays)
                m_structWaterAndFeed.FeedCycle = validator
                m_intSelectedDays.Clear()
                Dim selectedRemainder As Integer
                For cycle_day As Integer = 1 To CInt(m_enumCycleDays)
                    ' Day n takes bit ((n - 1) And 7) of the mask chosen by the cycle mode, so
                    ' days past 8 reuse bits 0 to 7. With mask 5 and three days, the list is 1, 0,
                    ' 1.
                    selectedRemainder = m_intSelectedFeedDays(CInt(m_enumCycleMode)) >> ((cycle_day - 1) And &H7) And &H1

                    m_intSelectedDays.Add(selectedRemainder)
                Next


            End If
        Else
            m_enumCycleMode = FeedCycleModes.DAILY

        End If


        ' Runs for every choice, daily included, so the lower grid and help_array follow the new
        ' mode.
        UpdateDownGrid(True)
        MyBase.UpdateHelpArray(dg_table)

    End Sub
End Class


''' <summary>
''' Keeps the base by-weight min/max level table and swaps only the parameter name key at position
''' 4.
''' </summary>
Public Class Sys_ByWeightMinMaxLevel
    Inherits Controller_403_Tables.Sys_ByWeightMinMaxLevel



    Public Sub New()
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Removing and then inserting replaces entry 4 in place, so the base list needs at least
        ' five names.
        m_listStrParamsNames.RemoveAt(4)
        m_listStrParamsNames.Insert(4, "MinMaxLevelByWeightSetPointCycleTimeNew")
    End Sub
End Class
