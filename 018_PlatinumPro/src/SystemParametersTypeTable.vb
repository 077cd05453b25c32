' Builds the system-parameters table for a controller and prepares its grid for display.
' ConvertDataFromStructureToDataTable picks one of four row builders from the memory version,
' controller type and vent mode, then calls UpdateHelpArray. Each builder calls its section
' writers in a fixed order, sharing the Row, Col, Offset2 and TreeLevel counters, which all start
' at 0, and stores Row as m_intTableTotalRows. PrepareGridForDisplay works on the display grid
' using the row lists combo_rows, header_rows_list and Decimal_rows: it turns listed rows into
' combo cells and fills their items, marks header rows, sets number formats and locks a run of
' rows. SetRowsAndColsNum sets the lock start row and the column counts.
Imports System.Windows.Forms
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits cPlatinumProTable

#Region " Prepare Grid For Display "

    ''' <summary>
    ''' Works on a two-column view, which matches m_intNumberOFColumnsToDisplay = 2: column 0 holds
    ''' the parameter label and column 1 the value. Always returns True, because failures while
    ''' filling a combo list are caught per row and not reported.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim comboDef As combo_def
        Dim comboRowsTemp As New List(Of combo_def)

        dg_display.ColumnAlignment(0) = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        ' Labels can never be edited, so only column 1 stays editable, apart from the rows locked
        ' at the end.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' The first pass puts an empty combo cell in column 1 of every combo row not yet marked as
        ' added. The second pass then appends list items to that cell through ComboCellList.
        For i As Integer = 0 To combo_rows.Count - 1
            comboDef = combo_rows(i)
            If Not comboDef.ComboAlreadyAddedToGrid Then
                dg_display.CellPresentation(comboDef.grid_row, 1) = New DataGridViewComboBoxCell
            End If
        Next

        For i As Integer = 0 To combo_rows.Count - 1
            comboDef = combo_rows(i)
            ' Any exception inside is swallowed. Items already added stay, the rest of this row's
            ' list is skipped, and the loop goes on with the next combo row.
            Try
                If Not comboDef.ComboAlreadyAddedToGrid Then
                    ' The upper bound is inclusive. With nof_combo_rows = 3, j runs from 0 through
                    ' 3 and four items are added, so a source list needs nof_combo_rows + 1
                    ' entries, or the Catch ends that row early.
                    For j As Integer = 0 To comboDef.nof_combo_rows

                        ' The name picks the source list for the items. Names must match exactly,
                        ' and the first matching branch wins.
                        If comboDef.name = "Tunnel" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListTunnel(j)
                        ElseIf comboDef.name = "VentLevel" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strVentLevel(j)
                        ElseIf comboDef.name = "PressureTunnel" Then
                            ' The j-th key of m_listTunnelFan selects the entry, so the items
                            ' follow that collection's key order. The Attic_Stop_Fan_New and
                            ' m_listWOD branches work the same way.
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_listTunnelFan(m_listTunnelFan.Keys(j))
                        ElseIf comboDef.name = "Attic_Stop_Fan" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListAttic_Stop_Fan(j)
                        ElseIf comboDef.name = "Attic_Stop_Fan_New" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_listFans(m_listFans.Keys(j))
                        ElseIf comboDef.name = "FeedCycle" Then
                            ' Only FeedCycle caps j, at NofFeedCycleOptions. With 4 options and
                            ' nof_combo_rows = 5, items 0 to 3 are added, and j = 4 and 5 add
                            ' nothing.
                            If j < (m_objSys_WaterAndFeed.NofFeedCycleOptions) Then
                                dg_display.ComboCellList(comboDef.grid_row, 1) = m_objSys_WaterAndFeed(j)
                            End If
                        ElseIf comboDef.name = "Sys_Light_Struct.Signal" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListLight(j)
                        ElseIf comboDef.name = "PP_ActiveFeedBin" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListActiveFeeder(j)
                        ElseIf comboDef.name = "PP_Min_Vent_Press" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListVentPress(j)
                        ElseIf comboDef.name = "PP_VarHeatMode" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListVarHeatMode(j)
                        ElseIf comboDef.name = "PP_FloorHeatMode" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListFloorHeat(j)
                        ElseIf comboDef.name = "Quantity" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListQuantity(j)
                        ElseIf comboDef.name = "QuantityVer25" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListQuantityVer25(j)
                        ElseIf comboDef.name = "PowerUpCalib" Then
                            ' PowerUpCalib reads the same list as Quantity, so both combos offer
                            ' identical items.
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListQuantity(j)
                        ElseIf comboDef.name = "PP_Out_In" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_listStrInOutAtticText(j)
                        ElseIf comboDef.name = "ZoneInletOperationMode" Then
                            ' Only this branch creates the combo cell again inside the item loop.
                            ' It does so while the row reads as not added, and marks the row
                            ' through combo_rows(i). The other names rely on the cell made in the
                            ' first pass.
                            If Not combo_rows(i).ComboAlreadyAddedToGrid Then
                                dg_display.CellPresentation(comboDef.grid_row, 1) = New DataGridViewComboBoxCell
                                combo_rows(i).comboAddedToGrid()
                            End If

                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListZoneInletOperationMode(j)
                        ElseIf comboDef.name = "Humidity_StrComboList" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_objSys_Humidity.StrComboList(j)
                        ElseIf comboDef.name = "CO2_StrComboList" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_objSys_CO2.StrComboList(j)
                        ElseIf comboDef.name = "Ammonia_StrComboList" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_objSys_Ammonia_Pre.StrComboList(j)
                        ElseIf comboDef.name = "EnableNatural" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strList_SysNaturalProgram(j)
                        ElseIf comboDef.name = "EnableRotation" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strList_SysEnableRotation(j)
                        ElseIf comboDef.name = "TunnelAsNatural" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strList_SysTunnelAsNatural(j)
                        ElseIf comboDef.name = "PP_Stop_Run" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strList_SysStop_Run(j)
                        ElseIf comboDef.name = "HumTreatmentSTD" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strList_SysHumTreatmentSTD(j)
                        ElseIf comboDef.name = "TempChoice" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListTempChoice(j)
                        ElseIf comboDef.name = "STDStir" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListSTDStir(j)
                        ElseIf comboDef.name = "Sys_Light_Struct.Signal" Then
                            If Not combo_rows(i).ComboAlreadyAddedToGrid Then
                                dg_display.CellPresentation(comboDef.grid_row, 1) = New DataGridViewComboBoxCell
                                combo_rows(i).comboAddedToGrid()
                            End If

                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_strListLight(j)
                        ElseIf comboDef.name = "m_listWOD" Then
                            dg_display.ComboCellList(comboDef.grid_row, 1) = m_listWOD(m_listWOD.Keys(j))
                        Else
                            ' Any other name takes its items from localized text. The key is the
                            ' name with the index appended, so a name "Mode" gives the keys
                            ' "Mode0", "Mode1" and so on up to nof_combo_rows.
                            dg_display.ComboCellList(comboDef.grid_row, 1) = Language(comboDef.name & j)
                        End If

                    Next
                End If
            Catch ex As Exception

            End Try
        Next

        ' Each row index in header_rows_list is shown as a header, keyed on column 0.
        For i As Integer = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next

        ' The format is chosen by comparing the row's label in column 0 with localized strings, so
        ' the match depends on the current Language text. For the value 12.345, the first case
        ' shows 12.35 and the default case shows 12.3.
        For i As Integer = 0 To Decimal_rows.Count - 1
            If dg_display.Item(Decimal_rows(i), 0) = Language("MinMaxLevelByWeightSetPointAirChange") Then
                dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.00}"
            ElseIf dg_display.Item(Decimal_rows(i), 0) = Language("m_structSysWaterOnDemand.FlushPressure") Then
                ' Flush pressure uses the display format indexed by the current _PressureUnit.
                dg_display.CellFormat(Decimal_rows(i), 1) = m_arrayStrPressureDisplayFormat(_PressureUnit)
            Else
                dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
            End If
        Next

        ' Both bounds are inclusive, so m_intNumberOfSilos + 1 rows are locked. With
        ' StartRowToLockCell still 0 from SetRowsAndColsNum and 3 silos, rows 0 to 3 become
        ' read-only. With 0 silos, row 0 is still locked.
        For i As Integer = StartRowToLockCell To StartRowToLockCell + m_intNumberOfSilos
            dg_display.TheDataGrid.Rows(i).ReadOnly = True
        Next

        Return True
    End Function

    ''' <summary>
    ''' Resets the lock start row to 0 and fixes the table at five columns, of which only the first
    ''' two are displayed.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        StartRowToLockCell = 0
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Memory versions 0 to 7 choose only by vent mode. Pig controllers on those versions
        ' therefore use the precision or standard builder, not UpdateDataGridPigs.
        Select Case m_intMemoryVersion
            Case 0 To 7
                If VentMode = DalnoMex.VentMode.PrecisionMode Then
                    UpdateDataGridPrecision(dg_table)
                Else
                    UpdateDataGridVerStandard(dg_table)
                End If

            Case Else
                ' From version 8 on, pig types go to UpdateDataGridPigs whatever the vent mode.
                ' Breeder and layer HD types in precision mode get the breeder builder, and every
                ' other type is decided by vent mode.
                Select Case m_enumPlatinumType
                    Case ControllerType.Platinum_Pigs, ControllerType.Platinum_Pigs_HD_Double
                        UpdateDataGridPigs(dg_table)
                    Case Else
                        If VentMode = DalnoMex.VentMode.PrecisionMode Then
                            If m_enumPlatinumType = ControllerType.Platinum_Breeders_HD Or m_enumPlatinumType = ControllerType.Platinum_Layers_HD Then
                                UpdateDataGridPrecisionBreeder(dg_table)
                            Else
                                UpdateDataGridPrecision(dg_table)
                            End If
                        Else
                            UpdateDataGridVerStandard(dg_table)
                        End If
                End Select
        End Select

        ' Runs on every branch, after the chosen builder has set m_intTableTotalRows.
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Precision-mode layout, written as a fixed sequence of section writers. Row, Col, Offset2 and
    ''' TreeLevel start at 0 and are passed to each writer in turn.
    ''' </summary>
    Protected Overridable Sub UpdateDataGridPrecision(ByRef dg_table As datagridTable)
        Dim Offset1 As Integer = 0
        Dim Row As Integer = 0
        Dim Col As Integer = 0
        Dim Offset2 As Integer = 0
        Dim TreeLevel As Integer = 0

        UpdateTemperatueCurveSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)

        UpdateVariableHeaterSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        UpdateHumidityAndCO2SetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        ' Ammonia settings are written only from memory version 18.
        If Not m_intMemoryVersion < 18 Then
            UpdateAmmoniaSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        End If
        UpdatePressureSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)

        ' Only the two weight-based level-control modes add a section. Any other LevelControl
        ' value adds neither.
        If m_objProgramSetup.LevelControl = DalnoMex.LevelControl.BY_WEIGHT_BIN Then
            UpdateVentLevelsByWeghtSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        ElseIf m_objProgramSetup.LevelControl = DalnoMex.LevelControl.MIN_MAX_WEIGHT Then
            UpdateMinMaxLevelSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        End If

        UpdateVentLevelsSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)

        ' Case 17 is matched before 17 To 23, so that range covers only 18 to 23. Versions not
        ' listed, including 0 and 24 and above, use UpdateCurtainSetInGridVer7. Version 5, for
        ' example, uses UpdateCurtainSetInGrid.
        Select Case m_intMemoryVersion
            Case 1 To 16
                UpdateCurtainSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
            Case 17
                UpdateCurtainNEWSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)

            Case 17 To 23
                UpdateCurtainSetInGridVer5(dg_table, Row, Col, Offset2, TreeLevel)

            Case Else
                UpdateCurtainSetInGridVer7(dg_table, Row, Col, Offset2, TreeLevel)
        End Select

        UpdateCoolPadAndFoggersSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)

        ' Version 6 is the only version without the light section.
        If m_intMemoryVersion <> 6 Then
            UpdateLightSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        End If

        UpdateWaterAndFeedSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)

        ' The listed types match the empty Case and so get no emergency section.
        Select Case m_enumPlatinumType
            Case ControllerType.Platinum_Lite, ControllerType.Platinum_Ver_25, ControllerType.Platinum_Breeders, ControllerType.Platinum_Breeders_HD_R5, ControllerType.Platinum_Layers, ControllerType.Platinum_Breeders_HD, ControllerType.Platinum_Ver_25_R5
            Case Else
                UpdateEmergencySetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        End Select
        ' Natural-program rows need version 6, or version 8 and above. Versions 1 to 5 and 7 skip
        ' them, and Platinum_Lite never gets them.
        If m_intMemoryVersion = 6 Or m_intMemoryVersion >= 8 Then
            If Not Me.PlatinumType = ControllerType.Platinum_Lite Then
                UpdateNaturalProgram(dg_table, Row, Col, Offset2, TreeLevel)
            End If
        End If

        If m_intMemoryVersion >= 11 Then
            If Not Me.PlatinumType = ControllerType.Platinum_Lite Then
                UpdateWaterOnDemand(dg_table, Row, Col, Offset2, TreeLevel)
            End If
        End If

        UpdateAlarmSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        ' Row's value after the alarm section, the last writer, becomes m_intTableTotalRows.
        m_intTableTotalRows = Row
    End Sub

    ''' <summary>
    ''' Reached only from memory version 8 on, through ConvertDataFromStructureToDataTable. Compared
    ''' with the precision builder, it adds floor heaters and uses pig-specific temperature,
    ''' pressure, curtain and water-and-feed writers. It has no level-control, light or
    ''' water-on-demand sections.
    ''' </summary>
    Protected Overridable Sub UpdateDataGridPigs(ByRef dg_table As datagridTable)
        Dim Offset1 As Integer = 0
        Dim Row As Integer = 0
        Dim Col As Integer = 0
        Dim Offset2 As Integer = 0
        Dim TreeLevel As Integer = 0

        UpdateTemperatueCurveSetInGridForPigs(dg_table, Row, Col, Offset2, TreeLevel)

        UpdateVariableHeaterSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        UpdateFloorHeaterSetInGridForPigs(dg_table, Row, Col, Offset2, TreeLevel)

        UpdateHumidityAndCO2SetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        If Not m_intMemoryVersion < 18 Then
            UpdateAmmoniaSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        End If
        UpdatePressureSetInGridForPigs(dg_table, Row, Col, Offset2, TreeLevel)

        UpdateVentLevelsSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)

        ' This builder is only called from version 8, so in practice the 1 To 16 case covers 8 to
        ' 16. Version 17 uses the NEW writer, and 18 and above use Ver5.
        Select Case m_intMemoryVersion
            Case 1 To 16
                UpdateCurtainSetInGridForPigs(dg_table, Row, Col, Offset2, TreeLevel)

            Case 17
                UpdateCurtainNEWSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)

            Case Else
                UpdateCurtainSetInGridVer5(dg_table, Row, Col, Offset2, TreeLevel)
        End Select

        UpdateCoolPadAndFoggersSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        UpdateWaterAndFeedSetInGridForPigs(dg_table, Row, Col, Offset2, TreeLevel)

        ' Emergency rows are left out for these two types only.
        Select Case m_enumPlatinumType
            Case ControllerType.Platinum_Pigs_HD_Double, ControllerType.Platinum_Lite_5
            Case Else
                UpdateEmergencySetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        End Select

        ' Unlike the precision builder, there is no memory-version check here; only Platinum_Lite
        ' is excluded.
        If Not Me.PlatinumType = ControllerType.Platinum_Lite Then
            UpdateNaturalProgram(dg_table, Row, Col, Offset2, TreeLevel)
        End If
        UpdateAlarmSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        m_intTableTotalRows = Row
    End Sub

    ''' <summary>
    ''' Standard layout. It is used for versions 0 to 7 outside precision mode, and for later
    ''' versions of non-pig types outside precision mode.
    ''' </summary>
    Protected Overridable Sub UpdateDataGridVerStandard(ByRef dg_table As datagridTable)
        Dim Offset1 As Integer = 0
        Dim Row As Integer = 0
        Dim Col As Integer = 0
        Dim Offset2 As Integer = 0
        Dim TreeLevel As Integer = 0

        UpdateTemperatueCurveSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)

        ' Humidity rows start at version 11, and CO2 and ammonia rows at version 18.
        If Not m_intMemoryVersion < 11 Then
            UpdateHumSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)
        End If

        If Not m_intMemoryVersion < 18 Then
            UpdateCo2SetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)
            UpdateAmmoniaSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)
        End If

        UpdatePressureSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)

        UpdateTempTimerSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)

        ' Versions 1 to 23 use the older stir-fan writer, while 0 and 24 and above use the new
        ' one.
        Select Case m_intMemoryVersion
            Case 1 To 23
                UpdateStirFanSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)
            Case Else
                UpdateStirFanSetInGridForSTDNew(dg_table, Row, Col, Offset2, TreeLevel)
        End Select

        UpdateRadiantHeaterSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)

        UpdateCoolPadSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)

        If Not m_intMemoryVersion < 11 Then
            UpdateCurtainCalibrationSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        End If

        ' Version 17 here uses UpdateCurtainSetInGrid, the same writer the precision builder uses
        ' for 1 to 16. Versions 0 and 24 and above use the newest STD writer.
        Select Case m_intMemoryVersion
            Case 1 To 16
                UpdateCurtainAtticSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)
            Case 17
                UpdateCurtainSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
            Case 18 To 23
                UpdateCurtainSetInGridNewSTD(dg_table, Row, Col, Offset2, TreeLevel)
            Case Else
                UpdateCurtainSetInGridNewSTDNew(dg_table, Row, Col, Offset2, TreeLevel)
        End Select

        UpdateLightSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)

        ' Only breeder R5 types on version 17 or later get the breeder water-and-feed writer plus
        ' feed inventory, with the version 23 layout from 23 on. All other types, and every type
        ' before version 17, use the STD writer.
        If Not m_intMemoryVersion < 17 Then
            Select Case m_enumPlatinumType
                Case ControllerType.Platinum_Breeders_R5, ControllerType.Platinum_Breeders_HD_R5
                    If Not m_intMemoryVersion < 23 Then
                        UpdateWaterAndFeedBreederMemVer23SetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
                    Else
                        UpdateWaterAndFeedBreederSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
                    End If
                    UpdateFeedInventorySetInGrid(dg_table, Row, Col, Offset2, TreeLevel)

                Case Else
                    UpdateWaterAndFeedSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)
            End Select
        Else
            UpdateWaterAndFeedSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)
        End If

        ' This is the same exclusion list as in the precision builder. Platinum_Breeders_R5 is not
        ' on it, so it does get emergency rows.
        Select Case m_enumPlatinumType
            Case ControllerType.Platinum_Lite, ControllerType.Platinum_Ver_25, ControllerType.Platinum_Breeders, ControllerType.Platinum_Breeders_HD_R5, ControllerType.Platinum_Layers, ControllerType.Platinum_Breeders_HD, ControllerType.Platinum_Ver_25_R5
            Case Else
                UpdateEmergencySetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)
        End Select

        UpdateFoggersSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)

        UpdateVSpeedSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)

        If m_intMemoryVersion >= 11 Then
            If Not Me.PlatinumType = ControllerType.Platinum_Lite Then
                UpdateWaterOnDemand(dg_table, Row, Col, Offset2, TreeLevel)
            End If
        End If

        UpdateAlarmSetInGridForSTD(dg_table, Row, Col, Offset2, TreeLevel)
        m_intTableTotalRows = Row
    End Sub

    ''' <summary>
    ''' Reached only for Platinum_Breeders_HD and Platinum_Layers_HD in precision mode, from memory
    ''' version 8. Besides the precision sections, it adds breeder water-and-feed and feed inventory
    ''' and has no emergency section. Light, natural program and water on demand are written with no
    ''' version or type checks.
    ''' </summary>
    Protected Overridable Sub UpdateDataGridPrecisionBreeder(ByRef dg_table As datagridTable)
        Dim Offset1 As Integer = 0
        Dim Row As Integer = 0
        Dim Col As Integer = 0
        Dim Offset2 As Integer = 0
        Dim TreeLevel As Integer = 0

        UpdateTemperatueCurveSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)

        UpdateVariableHeaterSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        UpdateHumidityAndCO2SetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        If Not m_intMemoryVersion < 18 Then
            UpdateAmmoniaSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        End If
        UpdatePressureSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        If m_objProgramSetup.LevelControl = DalnoMex.LevelControl.BY_WEIGHT_BIN Then
            UpdateVentLevelsByWeghtSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        ElseIf m_objProgramSetup.LevelControl = DalnoMex.LevelControl.MIN_MAX_WEIGHT Then
            UpdateMinMaxLevelSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        End If
        UpdateVentLevelsSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)

        ' There is no 1 To 16 case here, so versions 8 to 16 fall to Case Else and use
        ' UpdateCurtainSetInGridVer7, as do 24 and above.
        Select Case m_intMemoryVersion
            Case 17
                UpdateCurtainNEWSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
            Case 18 To 23
                UpdateCurtainSetInGridVer5(dg_table, Row, Col, Offset2, TreeLevel)
            Case Else
                UpdateCurtainSetInGridVer7(dg_table, Row, Col, Offset2, TreeLevel)
        End Select

        UpdateCoolPadAndFoggersSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        UpdateLightSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        ' Version 23 and later use the MemVer23 water-and-feed layout; earlier versions use the
        ' plain breeder writer.
        If Not m_intMemoryVersion < 23 Then
            UpdateWaterAndFeedBreederMemVer23SetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        Else
            UpdateWaterAndFeedBreederSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        End If
        UpdateFeedInventorySetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        UpdateNaturalProgram(dg_table, Row, Col, Offset2, TreeLevel)
        UpdateWaterOnDemand(dg_table, Row, Col, Offset2, TreeLevel)
        UpdateAlarmSetInGrid(dg_table, Row, Col, Offset2, TreeLevel)
        m_intTableTotalRows = Row
    End Sub

#End Region

End Class
