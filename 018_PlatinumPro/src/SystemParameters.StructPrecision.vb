' Copies the values a user edited in a parameter grid back into the controller structures held in
' this class's fields, one structure group after another. Each value is looked up by its row name,
' either as the cell value in dg_table or as column 1 of the matching row in dg_display. Most
' difference values are then passed through a conversion such as DiffToTransmit before they are
' stored. Which fields are written depends on shared state: m_intMemoryVersion, each object's
' Table_Version, the controller type and the program setup modes. Curtains, curtain calibration
' and the SoftMin set point are handed to their own update subs, and SoftMin runs only after every
' other group has been written.
Imports DalnoMex

Partial Public Class SystemParameters

    Inherits cPlatinumProTable


#Region "Update Grid"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This Region holds sub that are responsible for putting the data back into
    ' The application structures.
    ' rule for this region there will be only one sub that will call the others and
    ' Invoke will always come from there.
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
#Region "Structure Precision"

    ''' <summary>
    ''' Put the values that changed in the form back into the structures
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <param name="dg_display"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub UpdateStructPrecision(ByRef dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' Must Have - The Sub name, if not sure do not change only check input parameter!!!
        Dim intLineNum As Integer = 0
        ' Any exception in this block is logged and then thrown again, so the caller can tell that the
        ' update failed. Fields assigned before the failing line keep their new values and all
        ' later ones keep their old values, so the structures can be left half updated. The
        ' SoftMin update below is then skipped as well.
        Try
            ' with parameters this line is mandotory
            With dg_table
                ' Start Write byte!!!!!
                ' ' Sys_TempCurve_Struct
                m_objSys_Temp_Curve.m_structSysTempCurve.Offset = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Offset"))
                ' Each row name here is the structure name and field joined by a dot.
                ' GetValueFromGridByName finds the row with that name in dg_table and returns its
                ' value, and DiffToTransmit converts it before it is stored.
                m_objSys_Temp_Curve.m_structSysTempCurve.Reminder = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Reminder"))
                m_objSys_Temp_Curve.m_structSysTempCurve.Target_Hyst = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Target_Hyst"))
                m_objSys_Temp_Curve.m_structSysTempCurve.Heater_Hyst = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Heater_Hyst"))
                ' Temp_Comp_Percent is stored exactly as read from the grid. Unlike the difference
                ' fields around it, it gets no DiffToTransmit conversion.
                m_objSys_Temp_Curve.m_structSysTempCurve.Temp_Comp_Percent = Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Temp_Comp_Percent")
                m_objSys_Temp_Curve.m_structSysTempCurve.Fast_Cool_respond = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Fast_Cool_respond"))
                ' For selection rows the value comes from dg_display, not dg_table. The row index
                ' is found by name in dg_table and then read at column 1 of dg_display. Both grids
                ' must therefore keep the same row order, or the wrong row's value is stored.
                m_objSys_Temp_Curve.m_structSysTempCurve.Min_Heater = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_TempCurve_Struct.Min_Heater"), 1)
                ' The comparison is for exactly version 6. All other memory versions, both lower
                ' and higher, write Non_Brood_diff. For version 6 the field keeps whatever value
                ' it already held.
                If m_intMemoryVersion <> 6 Then
                    m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Non_Brood_diff"))
                End If
                ' The cycle heater rows only exist from memory version 11 up. Their row names use
                ' the object name as the prefix instead of a struct name.
                If m_intMemoryVersion >= 11 Then
                    m_objSysCycleHeater.Low_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "m_objSysCycleHeater.Low_Diff"))
                    m_objSysCycleHeater.High_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "m_objSysCycleHeater.High_Diff"))
                    ' Min_On_Time is a plain count and is stored without a DiffToTransmit
                    ' conversion.
                    m_objSysCycleHeater.Min_On_Time = Utilities.GetValueFromGridByName(dg_table, "m_objSysCycleHeater.Min_On_Time")
                End If
                ' 'Sys_RadiantHeaters_Struct
                m_objSys_RadiantHeaters.m_structRadiantHeaters.Rad_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Rad_Diff"))
                ' Both radiant differences pass through DiffToTransmit. The ignition time on the
                ' next line is stored as read.
                m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.High_Rad_Diff"))
                m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
                ' 'Sys_VariabletHeaters_Struct
                Select Case m_objSys_VariabletHeaters.Table_Version
                    ' Variable heater table versions 1 and 2 always write both output differences
                    ' and VarHeatMode, whatever m_objProgramSetup.HeatMode is set to.
                    Case TableVersion.Ver_1, TableVersion.Ver_2
                        m_objSys_VariabletHeaters.LowOutputTemperatureDiff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Low_Output_Temp_Diff"))
                        m_objSys_VariabletHeaters.HighOutputTemperatureDiff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.High_Output_Temp_Diff"))
                        m_objSys_VariabletHeaters.VarHeatMode = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_VariableHeaters_Struct.VarHeatMode"), 1)
                        ' ResponseTime is only written for Ver_2. A Ver_1 table keeps its previous
                        ' ResponseTime.
                        If m_objSys_VariabletHeaters.Table_Version = TableVersion.Ver_2 Then
                            m_objSys_VariabletHeaters.ResponseTime = Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.ResponseTime")
                        End If
                    ' Any other table version lets HeatMode choose the fields. In
                    ' temperature-difference mode the low and high output differences are written,
                    ' and the above/below heat fields keep their old values.
                    Case Else
                        ' Depends on HeatMode
                        If m_objProgramSetup.HeatMode = VarHeatMode.Temperature_Diif Then
                            m_objSys_VariabletHeaters.LowOutputTemperatureDiff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Low_Output_Temp_Diff"))
                            m_objSys_VariabletHeaters.HighOutputTemperatureDiff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.High_Output_Temp_Diff"))
                        Else
                            ' In the other heat modes, PlatinumAqua and PlatRiv still use the low
                            ' and high output differences. Every other controller type writes
                            ' DiffAboveHeat, DiffBelowHeat and ResponseTime instead.
                            Select Case m_enumPlatinumType
                                Case ControllerType.PlatinumAqua, ControllerType.PlatRiv
                                    m_objSys_VariabletHeaters.LowOutputTemperatureDiff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Low_Output_Temp_Diff"))
                                    m_objSys_VariabletHeaters.HighOutputTemperatureDiff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.High_Output_Temp_Diff"))
                                Case Else
                                    m_objSys_VariabletHeaters.DiffAboveHeat = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Diff_Above_Heat"))
                                    m_objSys_VariabletHeaters.DiffBelowHeat = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Diff_Below_Heat"))
                                    m_objSys_VariabletHeaters.ResponseTime = Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.ResponseTime")
                            End Select
                        End If
                End Select
                ' ' Sys_Humidity_struct and Sys_Humidity_Treatment
                m_objSys_Humidity.HumidityHyst = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Hyst"))
                ' Humidity below heat is a selection. It is read from column 1 of dg_display and
                ' narrowed to a Byte.
                m_objSys_Humidity.HumidityBelowheat = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Below_heat"), 1))
                ' The treatment device is only read from table version 2 up. Lower versions keep
                ' their earlier strSelectedDevice, HumidityTreatment and Fan.
                If m_objSys_Humidity.Table_Version >= TableVersion.Ver_2 Then
                    m_objSys_Humidity.strSelectedDevice = CStr(Utilities.GetValueFromGridByName(dg_table, "Sys_Humidity_Treatment"))
                    ' The displayed text is matched against the current language's captions.
                    ' "None" and "Level" need an exact match. Any other text is tested for a fan
                    ' caption inside it. InStr returns a 1-based position or 0, and a nonzero
                    ' result counts as true.
                    Select Case m_objSys_Humidity.strSelectedDevice
                        Case Language.Item("PP_TreatmentBy0")
                            m_objSys_Humidity.HumidityTreatment = TreatmentBy.None
                        Case Language.Item("PP_Level")
                            m_objSys_Humidity.HumidityTreatment = TreatmentBy.Level
                        Case Else
                            ' The exhaust fan caption is tested before the tunnel fan caption, so
                            ' text that contains both ends up as Exh. Text that contains neither
                            ' leaves HumidityTreatment unchanged.
                            If InStr(m_objSys_Humidity.strSelectedDevice, Language.Item("Relay_layout_ExhFan")) Then
                                m_objSys_Humidity.HumidityTreatment = TreatmentBy.Exh
                            Else
                                If InStr(m_objSys_Humidity.strSelectedDevice, Language.Item("Relay_layout_TunnelFan")) Then
                                    m_objSys_Humidity.HumidityTreatment = TreatmentBy.Tunnel
                                End If
                            End If
                    End Select
                    ' Column 1 of the treatment row is used as a position in intComboList. For
                    ' example, a display value of 2 stores intComboList(2) as the Fan. This is
                    ' done for every treatment choice, including None and Level.
                    m_objSys_Humidity.Fan = m_objSys_Humidity.intComboList(CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Humidity_Treatment"), 1)))
                    ' Heater treatment of humidity needs table version 3 or above and one of the
                    ' listed controller types. Other types leave the three heater fields
                    ' untouched.
                    If m_objSys_Humidity.Table_Version >= TableVersion.Ver_3 Then
                        Select Case m_enumPlatinumType
                            'nobo new
                            Case ControllerType.PlatinumPro, ControllerType.PlatinumPlus, ControllerType.PlatinumAqua, ControllerType.PlatinumTouch, ControllerType.PlatinumNobo
                                ' Treatment_By_Heaters is a selection and is stored from
                                ' dg_display as a Byte.
                                m_objSys_Humidity.Humiditybyheater = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Humidity_New.Treatment_By_Heaters"), 1))
                                ' The outside temperature and the stop difference are stored as
                                ' Single values straight from the grid. The matching CO2 fields
                                ' further down go through DiffToTransmit instead.
                                m_objSys_Humidity.Humidityoutsidetempbyheater = CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_Humidity_New.Treatment_Out_Temp"))
                                m_objSys_Humidity.Humiditydiffforheat = CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_Humidity_New.Diff_to_Stop_Treat_By_Heaters"))
                        End Select
                    End If
                End If
                '' CO2Level
                m_objSys_CO2.CO2Belowheat = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CO2Level_Struct.CO2TreatmentBelowHeat"), 1))
                If m_objSys_CO2.Table_Version >= TableVersion.Ver_2 Then
                    m_objSys_CO2.strSelectedDevice = CStr(Utilities.GetValueFromGridByName(dg_table, "Sys_CO2_Treatment"))
                    ' The matching works the same way as for humidity: exact caption match for
                    ' None and Level, then a substring test for exhaust before tunnel. Text that
                    ' matches nothing leaves CO2Treatment as it was.
                    Select Case m_objSys_CO2.strSelectedDevice
                        Case Language.Item("PP_TreatmentBy0")
                            m_objSys_CO2.CO2Treatment = TreatmentBy.None
                        Case Language.Item("PP_Level")
                            m_objSys_CO2.CO2Treatment = TreatmentBy.Level
                        Case Else
                            If InStr(m_objSys_CO2.strSelectedDevice, Language.Item("Relay_layout_ExhFan")) Then
                                m_objSys_CO2.CO2Treatment = TreatmentBy.Exh
                            Else
                                If InStr(m_objSys_CO2.strSelectedDevice, Language.Item("Relay_layout_TunnelFan")) Then
                                    m_objSys_CO2.CO2Treatment = TreatmentBy.Tunnel
                                End If
                            End If
                    End Select
                    ' The display value of the treatment row picks the CO2 Fan from intComboList
                    ' by position.
                    m_objSys_CO2.Fan = m_objSys_CO2.intComboList(CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CO2_Treatment"), 1)))
                End If
                ' This check sits outside the version 2 block. The >= comparisons assume that
                ' Ver_3 sorts above Ver_2 in TableVersion.
                If m_objSys_CO2.Table_Version >= TableVersion.Ver_3 Then
                    Select Case m_enumPlatinumType
                        ' The listed controller types have an empty Case, so nothing is written
                        ' for them. Every other type writes the CO2 heater fields.
                        Case ControllerType.PlatinumFor, ControllerType.Pasha, ControllerType.PlatinumJunior, ControllerType.PlatinumAtlas
                        Case Else
                            m_objSys_CO2.CO2ByHeater = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CO2_New.CO2ByHeater"), 1))
                            ' Unlike the humidity heater fields, both CO2 heater values are
                            ' converted with DiffToTransmit.
                            m_objSys_CO2.OutTempByHeat = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CO2_New.OutTempByHeat"))
                            m_objSys_CO2.DiffForHeat = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CO2_New.DiffForHeat"))
                    End Select
                End If
                '' Sys_AmmoniaLevel_Struct and Sys_Ammonia_Treatment
                If m_intMemoryVersion >= 18 Then
                    m_objSys_Ammonia_Pre.AmmoniaBelowheat = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_AmmoniaLevel_Struct.AmmoniaTreatmentBelowHeat"), 1)
                    ' The selected device text is assigned as it comes from the grid, without the
                    ' CStr used for humidity and CO2.
                    m_objSys_Ammonia_Pre.strSelectedDevice = Utilities.GetValueFromGridByName(dg_table, "Sys_Ammonia_Treatment")
                    ' The caption matching is the same as for humidity and CO2. An unmatched text
                    ' keeps the previous AmmoniaTreatment.
                    Select Case m_objSys_Ammonia_Pre.strSelectedDevice
                        Case Language.Item("PP_TreatmentBy0")
                            m_objSys_Ammonia_Pre.AmmoniaTreatment = TreatmentBy.None
                        Case Language.Item("PP_Level")
                            m_objSys_Ammonia_Pre.AmmoniaTreatment = TreatmentBy.Level
                        Case Else
                            If InStr(m_objSys_Ammonia_Pre.strSelectedDevice, Language.Item("Relay_layout_ExhFan")) Then
                                m_objSys_Ammonia_Pre.AmmoniaTreatment = TreatmentBy.Exh
                            Else
                                If InStr(m_objSys_Ammonia_Pre.strSelectedDevice, Language.Item("Relay_layout_TunnelFan")) Then
                                    m_objSys_Ammonia_Pre.AmmoniaTreatment = TreatmentBy.Tunnel
                                End If
                            End If
                    End Select
                    ' The display value is converted to a Byte and used as a position in the
                    ' ammonia object's combo list to pick the Fan.
                    m_objSys_Ammonia_Pre.Fan = m_objSys_Ammonia_Pre.IntComboList(CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Ammonia_Treatment"), 1)))
                End If
                ' ' 'Sys_StaticPressure_Struct
                m_objSys_StaticPressure.m_structSysPressure.Wind_Gust = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Wind_Gust")
                ' The three rows read from dg_display are selections. The rest of this group comes
                ' from dg_table.
                m_objSys_StaticPressure.m_structSysPressure.Tunnel_press = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_press"), 1)
                m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.TransitionTunnel"), 1)
                m_objSys_StaticPressure.m_structSysPressure.SideVent = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SideVent"), 1)
                ' Only the low and high temperature rows in this group go through DiffToTransmit.
                ' Delays, levels and times are stored as read.
                m_objSys_StaticPressure.m_structSysPressure.Pressure_Low_Temp = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Low_Temp"))
                m_objSys_StaticPressure.m_structSysPressure.Pressure_Hi_Temp = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Hi_Temp"))
                m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.PressEmergencyDelay")
                m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.EmergecyOpen")
                m_objSys_StaticPressure.m_structSysPressure.Min_Level_Low_Press = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Min_Level_Low_Press")
                m_objSys_StaticPressure.m_structSysPressure.Tunnel_Low_Press = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_Low_Press")
                m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Produce_Time")
                m_objSys_StaticPressure.m_structSysPressure.AtticAdvanceOpen = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.AtticAdvanceOpen")
                ' 'Sys_VentilationLevelsByWeight_Struct
                If m_objProgramSetup.LevelControl = DalnoMex.LevelControl.ByWeight Then
                    ' Ventilation levels by weight are only written when LevelControl is ByWeight.
                    ' The table version then picks which of the two structures receives the
                    ' values.
                    Select Case m_objSys_VentilationLevelsByWeight.Table_Version
                        Case TableVersion.Ver_1, TableVersion.Ver_2
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.WarmTemperature = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.WarmTemperature"))
                            ' ColdTemperature uses TempToTransmit, while WarmTemperature uses
                            ' DiffToTransmit. The two conversions are not interchangeable.
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.ColdTemperature = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.ColdTemperature"))
                            ' Air change goes through AirWeightConvertor with
                            ' DataDirection.ToMemory, the direction for storing a value rather
                            ' than showing it.
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.AirChange = AirWeightConvertor(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.AirChange"), DataDirection.ToMemory)
                            ' CShort accepts -32768 to 32767. A larger value throws
                            ' OverflowException, which the Catch below logs and throws again.
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.CycleTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.CycleTime"))
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.OnTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.OnTime"))
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.OffTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.OffTime"))
                            ' Both Ver_1 and Ver_2 tables cast m_StructMinMaxLevel to
                            ' Sys_ByWeightMinMaxLevel_StructVer2. If the object held is not of
                            ' that type, CType throws InvalidCastException, which the Catch below
                            ' logs and throws again.
                            CType(m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel, Sys_ByWeightMinMaxLevel.Sys_ByWeightMinMaxLevel_StructVer2).HumCo2Percent = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.HumCo2Percent"))
                            CType(m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel, Sys_ByWeightMinMaxLevel.Sys_ByWeightMinMaxLevel_StructVer2).NumOfCurvePoints = Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.NumOfCurvePoints")
                        ' Table versions above 2 write into m_StructMinMaxLevelVer3, which also
                        ' carries a middle temperature.
                        Case Else
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.WarmTemperature = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.WarmTemperature"))
                            ' With the Cycle_4 curve point setting, MedTemperature is forced to 0
                            ' and its grid row is not read at all.
                            If m_objProgramSetup.CurvePoint = CurvePoint.Cycle_4 Then
                                m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.MedTemperature = 0
                            Else
                                m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.MedTemperature = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.MedTemperature"))
                            End If

                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.ColdTemperature = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.ColdTemperature"))
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.AirChange = AirWeightConvertor(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.AirChange"), DataDirection.ToMemory)
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.CycleTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.CycleTime"))
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.OnTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.OnTime"))
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.OffTime = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.OffTime"))
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.HumCo2Percent = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.HumCo2Percent"))
                            m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.NumOfCurvePoints = Utilities.GetValueFromGridByName(dg_table, "Sys_VentilationLevelsByWeight_Struct.NumOfCurvePoints")
                    End Select
                End If
                ' 'Sys_VentilationLevels_struct
                Select Case m_objSys_VentilationLevels.Table_Version
                    ' Ventilation levels have two known layouts. Ver_2 adds the wind chill and RH
                    ' effect fields, and any other version writes nothing to
                    ' m_objSys_VentilationLevels.
                    Case TableVersion.Ver_1
                        m_objSys_VentilationLevels.Maxlevels = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_levels")
                        m_objSys_VentilationLevels.FirstTunnelLevel = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.First_Tunnel_Level")
                        m_objSys_VentilationLevels.MaxFanToTunnel = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
                        m_objSys_VentilationLevels.DiffToExitTunnel = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"))
                        m_objSys_VentilationLevels.TOutToExitTunnel = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"))
                        m_objSys_VentilationLevels.HighLevelDelay = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.High_Level_Delay")
                        m_objSys_VentilationLevels.LowLevelDelay = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Low_Level_Delay")
                        m_objSys_VentilationLevels.CycleTimeSec = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Cycle_Time_Sec")
                        m_objSys_VentilationLevels.TunnelExitDelay = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay")
                    Case TableVersion.Ver_2
                        m_objSys_VentilationLevels.Maxlevels = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_levels")
                        m_objSys_VentilationLevels.CycleTimeSec = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Cycle_Time_Sec")
                        m_objSys_VentilationLevels.HighLevelDelay = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.High_Level_Delay")
                        m_objSys_VentilationLevels.LowLevelDelay = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Low_Level_Delay")
                        m_objSys_VentilationLevels.FirstTunnelLevel = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.First_Tunnel_Level")
                        m_objSys_VentilationLevels.MaxFanToTunnel = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
                        m_objSys_VentilationLevels.TunnelExitDelay = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay")
                        m_objSys_VentilationLevels.DiffToExitTunnel = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"))
                        m_objSys_VentilationLevels.TOutToExitTunnel = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"))
                        ' EnableWindChill is a selection and comes from column 1 of dg_display.
                        m_objSys_VentilationLevels.EnableWindChill = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_VentLevels_Struct.EnableWindChill"), 1)
                        m_objSys_VentilationLevels.WindChillLimit = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.WindChillLimit"))
                        m_objSys_VentilationLevels.RHEffect = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.RHEffect"))
                End Select
                ' 'Sys_Curtains_struct - Updated in other function
                UpdateCurtainsStruct(dg_table, dg_display)
                ' Sys_Curtains_Calib_struct - Updated in other function
                If m_intMemoryVersion >= 11 Then
                    UpdateCurtainCalibrationStruct(dg_table, dg_display)
                End If
                '' Sys_CoolPad_struct
                Select Case m_objSys_CoolPad.Table_Version
                    ' A Ver_1 cool pad table has a single minimum level. Later versions store a
                    ' separate minimum level for each of four pads.
                    Case TableVersion.Ver_1
                        m_objSys_CoolPad.CoolTempHyst = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst"))
                        m_objSys_CoolPad.CoolHumHyst = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst")
                        ' The flush time row holds a time value. Utilities.FromTimeToNum turns it
                        ' into the number that is stored.
                        m_objSys_CoolPad.CoolFlushTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time"))
                        m_objSys_CoolPad.CoolFlushDuration = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration")
                        m_objSys_CoolPad.CoolMinLevel = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Min_Level")
                        m_objSys_CoolPad.CoolPadDiff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_PadDiff"))
                    Case Else
                        ' Later versions read the same hysteresis, difference and flush rows as
                        ' Ver_1, plus CoolPad1 to CoolPad4.
                        m_objSys_CoolPad.CoolTempHyst = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst"))
                        m_objSys_CoolPad.CoolHumHyst = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst")
                        m_objSys_CoolPad.CoolPadDiff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_PadDiff"))
                        m_objSys_CoolPad.CoolMinLevelPad1 = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.CoolPad1")
                        m_objSys_CoolPad.CoolMinLevelPad2 = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.CoolPad2")
                        m_objSys_CoolPad.CoolMinLevelPad3 = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.CoolPad3")
                        m_objSys_CoolPad.CoolMinLevelPad4 = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.CoolPad4")
                        m_objSys_CoolPad.CoolFlushTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time"))
                        m_objSys_CoolPad.CoolFlushDuration = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration")
                End Select
                ' Sys_Foggers_struct
                Select Case m_objSys_Foggers.Table_Version
                    ' Foggers write into m_structFoggers for Ver_1 and into m_structFoggers_New
                    ' for Ver_2. Any other table version leaves both structures untouched.
                    Case TableVersion.Ver_1
                        m_objSys_Foggers.m_structFoggers.Foog_Temp_Hyst = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Temp_Hyst"))
                        m_objSys_Foggers.m_structFoggers.Foog_Hum_Hyst = Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Hum_Hyst")
                        m_objSys_Foggers.m_structFoggers.FoggMinLevel = Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMinLevel")
                        m_objSys_Foggers.m_structFoggers.FoggMaxLevel = Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMaxLevel")

                    Case TableVersion.Ver_2
                        m_objSys_Foggers.m_structFoggers_New.Foog_Temp_Hyst = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Temp_Hyst"))
                        m_objSys_Foggers.m_structFoggers_New.Foog_Hum_Hyst = Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Hum_Hyst")
                        m_objSys_Foggers.m_structFoggers_New.FoggMinLevel = Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMinLevel")
                        m_objSys_Foggers.m_structFoggers_New.FoggMaxLevel = Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMaxLevel")
                        ' EnableRotation and Fogg_Diff exist only in the Ver_2 structure.
                        m_objSys_Foggers.m_structFoggers_New.EnableRotation = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Foggers_Struct.EnableRotation"), 1)
                        m_objSys_Foggers.m_structFoggers_New.Fogg_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Fogg_Diff"))
                End Select
                ' As with Non_Brood_diff, memory version 6 skips the whole light structure, so it
                ' keeps its earlier values.
                If m_intMemoryVersion <> 6 Then
                    ' 'Sys_Light_Struct
                    m_objSys_Light.m_structSysLight.Sunrise = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunrise")
                    ' Sunrise, sunset, spike and signal timing values are stored unconverted. Only
                    ' Signal and Sensor are selections read from dg_display.
                    m_objSys_Light.m_structSysLight.Sunset = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunset")
                    m_objSys_Light.m_structSysLight.SpikeDay = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeDay")
                    m_objSys_Light.m_structSysLight.SpikeCycle = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeCycle")
                    m_objSys_Light.m_structSysLight.SpikeTime = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeTime")
                    m_objSys_Light.m_structSysLight.SpikeAdd = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeAdd")
                    m_objSys_Light.m_structSysLight.Signal = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Signal"), 1)
                    m_objSys_Light.m_structSysLight.SignalBefore = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalBefore")
                    m_objSys_Light.m_structSysLight.SignalDuring = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalDuring")
                    m_objSys_Light.m_structSysLight.Sensor = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Sensor"), 1)
                End If
                ' 'Sys_WaterAndFeed_struct
                m_objSys_WaterAndFeed.FeedCycle = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.FeedCycle"), 1)
                ' PlatinumAqua, PlatinumFor and PlatinumAtlas skip the feed quantity. FeedCycle
                ' above is written for every type.
                Select Case m_enumPlatinumType
                    Case ControllerType.PlatinumAqua, ControllerType.PlatinumFor, ControllerType.PlatinumAtlas
                    Case Else
                        m_objSys_WaterAndFeed.Quantity = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.Quantity"), 1)
                End Select


                ' The listed controller types have an empty Case and write no emergency settings.
                ' Every other type writes all seven fields.
                Select Case m_enumPlatinumType
                    Case ControllerType.PlatinumAqua, ControllerType.PlatinumTouch, ControllerType.PlatinumWind, ControllerType.PuppyRoom, ControllerType.PlatinumJunior, ControllerType.PlatinumNobo, ControllerType.PlatinumBreeder

                    Case Else
                        '' Sys_EmergencySet_Struct
                        m_objSys_EmergencySet.m_structEmergency.Back_High_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Back_High_Diff"))
                        m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Backup_Low_Diff"))
                        m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_On")
                        m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_Off")
                        m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_On")
                        m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_Off")
                        m_objSys_EmergencySet.m_structEmergency.Fans_Delay = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Fans_Delay")
                End Select

                ' This test uses the PlatinumType member, not the m_enumPlatinumType field tested
                ' elsewhere in this sub.
                If PlatinumType <> ControllerType.PlatinumAqua Then

                    ' The natural program is read for memory version 6 and for 8 and above. For
                    ' example, version 7 skips it and version 11 reads it.
                    If m_intMemoryVersion = 6 Or m_intMemoryVersion >= 8 Then
                        '' SetNatural
                        m_objSys_NaturalProgram.m_structNaturalSet.NaturalInTunnel = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "SetNatural.EnableNatural"), 1)
                        m_objSys_NaturalProgram.m_structNaturalSet.WindGustDelay = Utilities.GetValueFromGridByName(dg_table, "SetNatural.WindGustDelay")
                        ' Wind speeds pass through WindSpeedTransmit. The delay and minimum time
                        ' rows are stored unconverted.
                        m_objSys_NaturalProgram.m_structNaturalSet.DisableStirFan = WindSpeedTransmit(Utilities.GetValueFromGridByName(dg_table, "SetNatural.DisableStirFan"))
                        m_objSys_NaturalProgram.m_structNaturalSet.MinimumTime = Utilities.GetValueFromGridByName(dg_table, "SetNatural.MinimumTime")
                        m_objSys_NaturalProgram.m_structNaturalSet.TunnelAsNatural = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "SetNatural.TunnelAsNatural"), 1)
                        m_objSys_NaturalProgram.m_structNaturalSet.WindLowSpd = WindSpeedTransmit(Utilities.GetValueFromGridByName(dg_table, "SetNatural.LowWindSpeed"))
                        m_objSys_NaturalProgram.m_structNaturalSet.WindHighSpd = WindSpeedTransmit(Utilities.GetValueFromGridByName(dg_table, "SetNatural.HighWindSpeed"))
                        m_objSys_NaturalProgram.m_structNaturalSet.WindRainLowSpd = WindSpeedTransmit(Utilities.GetValueFromGridByName(dg_table, "SetNatural.LowWindSpeedwithRain"))
                        m_objSys_NaturalProgram.m_structNaturalSet.WindRainHighSpd = WindSpeedTransmit(Utilities.GetValueFromGridByName(dg_table, "SetNatural.HighWindSpeedwithRain"))
                    End If
                End If
                '' 'Sys_Alarm_Setting_Struct
                m_objSys_Alarm_Setting.AlarmMode = dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Alarm_Setting_Struct.Advanced"), 1)

                If PlatinumType <> ControllerType.PlatinumAqua Then
                    ' Water on demand needs a non-Aqua controller and memory version 11 or above.
                    If m_intMemoryVersion >= 11 Then
                        ' The flush pressure is converted with PressureToTransmit before it is
                        ' stored; one not edited keeps the controller's value.
                        If Utilities.GetValueFromGridByName(dg_table, "m_structSysWaterOnDemand.FlushPressure") <> PressureToView(m_objSysWaterOnDemand.Flush_Pressure) Then m_objSysWaterOnDemand.Flush_Pressure = PressureToTransmit(Utilities.GetValueFromGridByName(dg_table, "m_structSysWaterOnDemand.FlushPressure"))
                        ' The display value is used as a position in m_listWOD.Keys, so the key at
                        ' that position becomes Device_Id.
                        m_objSysWaterOnDemand.Device_Id = m_listWOD.Keys(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "m_structSysWaterOnDemand.DeviceId"), 1))
                    End If
                End If
            End With


            ' ' 'SoftMin
            If m_objProgramSetup.LevelControl = DalnoMex.LevelControl.SoftMin Then
                ' The SoftMin set point is updated only after the With block has finished, so
                ' every structure above is already written when it runs. It is called only when
                ' LevelControl is SoftMin.
                Call UpdateSoftMinSetPoint(dg_table, dg_display)
            End If

        Catch ex As Exception
            ' The log entry carries the controller ID, the table command ID and the full exception
            ' text. The first two optional arguments are left out.
            Utilities.WriteErrorToFile(, , m_intControllerID, m_intTableCommandID, ex.ToString)
            ' A bare Throw rethrows the same exception and keeps its original stack trace.
            Throw
        End Try
    End Sub 'UpdateStructPrecision
#End Region
#End Region      ' Update Grid

End Class
