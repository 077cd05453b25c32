' Loads a PlatinumPro controller's program configuration and uses it to decide which set-point
' tables and numbered hot-key captions this controller exposes. LoadControllrtInstallData reads
' the configuration through ReadProgramConfigFromController when the configurator reports a
' changed signature, mirrors selected flags into config_set.global_set, and rebuilds the table
' factory. On a restart it restores the saved configuration instead. It then edits
' m_listStrTablesWithSetPoint and m_listStrHotHeysCaptionKeys by memory version and controller
' type. ReadControllerExtraConfigurationData runs afterwards and writes fan capacity into the
' loaded configuration, so it needs m_objProgramConfigData to be set first.
Imports DalnoMex
Imports PlatinumPro

Imports Ralsator
Imports SolnoLio
Imports DevicesGroupsManager

Partial Public Class cControl_PlatinumPro
    Inherits BasePlatinumController

    ''' <summary>
    ''' Raised to True when the controller reports a non-zero SwitchChangeFlag that differs from the
    ''' stored one; nothing in this file sets it back to False.
    ''' </summary>
    Public m_boolIsSwitchChanged As Boolean
    ''' <summary>
    ''' Raised to True only during the first load session, when the controller's non-zero
    ''' TempReminderFlag differs from the value stored for this controller number; not cleared in
    ''' this file.
    ''' </summary>
    Public m_boolIsTempReminder As Boolean

    ''' <summary>
    ''' Returns True once the table and hot-key lists have been built and False if that step throws.
    ''' A failure while copying freshly read configuration data is logged and rethrown as a new
    ''' exception, because that Try lies outside the one that returns False.
    ''' </summary>
    Private Function LoadControllrtInstallData() As Boolean
            ' Filled by ReadProgramConfigFromController; its ConfigData becomes
            ' m_objProgramConfigData only when the read succeeded.
            Dim objControllerConfiguration As ProgramConfig
            ' The configuration is read from the controller only when its signature has changed.
            ' Otherwise the data and table factory from the previous load stay in use, or, on the
            ' first load of this object (a restart), the program configuration saved under that
            ' signature is taken below.
            If m_objConfigurator.SignatureHasChanged(SignatureType.PlatinumPro) = True Then
                objControllerConfiguration = New ProgramConfig
                ' The outcome is taken from the m_boolLoadConfigProcessSucceded field, not the
                ' return value. On a failed read the signature is not saved, so the next call sees
                ' it as changed again and retries.
                Call ReadProgramConfigFromController(objControllerConfiguration)
                If m_boolLoadConfigProcessSucceded = True Then
                    Try
                        ' The signature is saved before the data is copied, so if the copy throws,
                        ' the next call will not re-read the configuration.
                        m_objConfigurator.SaveSignature(SignatureType.PlatinumPro)
                        m_objProgramConfigData = objControllerConfiguration.ConfigData
                        ' The global flags and the table factory are refreshed only for memory
                        ' version 15 or later. Older controllers keep the previous factory even
                        ' after a new read.
                        If m_intControllerMemoryVersion >= Memory_Version.MEMORY_VERSION_15 Then
                            ' Each flag below follows the same rule. If the controller reports
                            ' zero, the global value is set to zero and saved every time. If it
                            ' reports non-zero, the global value is written and saved only when it
                            ' differs. Example: stored 2, controller 3 gives stored 3, a save, and
                            ' m_boolIsSwitchChanged = True. Controller 0 gives stored 0 with no
                            ' change flag raised.
                            If m_objProgramConfigData.SwitchChangeFlag = 0 Then
                                config_set.global_set.SwitchChangeFlag = 0
                                config_set.Save()
                            Else
                                If config_set.global_set.SwitchChangeFlag = m_objProgramConfigData.SwitchChangeFlag Then
                                Else
                                    config_set.global_set.SwitchChangeFlag = m_objProgramConfigData.SwitchChangeFlag
                                    config_set.Save()
                                    m_boolIsSwitchChanged = True
                                End If
                            End If
                            ' The temperature reminder is stored per controller number and only
                            ' synced while the first load session is not yet done, so later
                            ' re-reads leave the stored value and m_boolIsTempReminder alone.
                            If DoneFirstLoadSession = False Then
                                If m_objProgramConfigData.TempReminderFlag = 0 Then
                                    config_set.global_set.TempReminderFlag(m_intControllerNumber) = 0
                                    config_set.Save()
                                Else
                                    If config_set.global_set.TempReminderFlag(m_intControllerNumber) = m_objProgramConfigData.TempReminderFlag Then
                                    Else
                                        config_set.global_set.TempReminderFlag(m_intControllerNumber) = m_objProgramConfigData.TempReminderFlag
                                        config_set.Save()
                                        m_boolIsTempReminder = True
                                    End If
                                End If
                            End If
                            If m_objProgramConfigData.FirstTunnelLevel = 0 Then
                                config_set.global_set.FirstTunnelLevel = 0
                                config_set.Save()
                            Else
                                If config_set.global_set.FirstTunnelLevel = m_objProgramConfigData.FirstTunnelLevel Then
                                Else
                                    config_set.global_set.FirstTunnelLevel = m_objProgramConfigData.FirstTunnelLevel
                                    config_set.Save()
                                End If
                            End If

                            ' Multiplying by -1 does not alter the zero test, so this branch runs
                            ' exactly when FeedScaleFlag is zero.
                            If (m_objProgramConfigData.FeedScaleFlag * -1) = 0 Then
                                config_set.global_set.FeedScaleFlag = 0
                                config_set.Save()
                            Else
                                If config_set.global_set.FeedScaleFlag = m_objProgramConfigData.FeedScaleFlag Then
                                Else
                                    config_set.global_set.FeedScaleFlag = m_objProgramConfigData.FeedScaleFlag
                                    config_set.Save()
                                End If
                            End If

                            If m_objProgramConfigData.FeedArea = 0 Then
                                config_set.global_set.FeedAreaFlag = 0
                                config_set.Save()
                            Else
                                If config_set.global_set.FeedAreaFlag = m_objProgramConfigData.FeedArea Then
                                Else
                                    config_set.global_set.FeedAreaFlag = m_objProgramConfigData.FeedArea
                                    config_set.Save()
                                End If
                            End If

                            If m_objProgramConfigData.EnableChill = 0 Then
                                config_set.global_set.EnableChillFlag = 0
                                config_set.Save()
                            Else
                                If config_set.global_set.EnableChillFlag = m_objProgramConfigData.EnableChill Then
                                Else
                                    config_set.global_set.EnableChillFlag = m_objProgramConfigData.EnableChill
                                    config_set.Save()
                                End If
                            End If

                            ' AdvanceFeed is mirrored only from memory version 22 on. Older
                            ' versions leave AdvanceFeedFlag as it was.
                            If (m_intControllerMemoryVersion >= Memory_Version.MEMORY_VERSION_22) Then
                                If (m_objProgramConfigData.AdvanceFeed * -1) = 0 Then
                                    config_set.global_set.AdvanceFeedFlag = 0
                                    config_set.Save()
                                Else
                                    If config_set.global_set.AdvanceFeedFlag = m_objProgramConfigData.AdvanceFeed Then
                                    Else
                                        config_set.global_set.AdvanceFeedFlag = m_objProgramConfigData.AdvanceFeed
                                        config_set.Save()
                                    End If
                                End If
                            End If

                            If m_objTablesFactory IsNot Nothing Then
                                m_objTablesFactory = Nothing
                            End If
                            ' The factory is built from the controller type, the memory version in
                            ' ControllerInfo and the newly read configuration, so its tables match
                            ' what the controller just reported.
                            m_objTablesFactory = New PlatinumPro.PlatinumProTableFactory(m_enumControllerType, ControllerInfo.ControllerMemoryVersion, m_objProgramConfigData)
                        End If
                        ' Stores the configuration in the configurator for every memory version.
                        ' This stored copy is what the restart branch below reads back.
                        m_objConfigurator.UpdateConfiguration(ConfigurationType.ProgramConfig, m_objProgramConfigData)
                    Catch ex As Exception
                        WriteErrorToFile("PlatinumPro", "LoadControllrtInstallData", m_intControllerNumber, Nothing, ex.ToString)
                        Throw New Exception("While Copy Config Data to controller class!")
                    End Try
                End If
            ElseIf m_objProgramConfigData Is Nothing Then
                ' Reached only when the signature is unchanged and nothing is loaded yet, as after
                ' a restart. The saved configuration and a matching factory are restored without
                ' contacting the controller.
                m_objProgramConfigData = m_objConfigurator.GetConfiguration(ConfigurationType.ProgramConfig)
                m_objTablesFactory = New PlatinumPro.PlatinumProTableFactory(m_enumControllerType, ControllerInfo.ControllerMemoryVersion, m_objProgramConfigData)
            End If

            ' Each call appends one zero to FeedInventory per slot in the largest "Silo" group, as
            ' reported by MaxDevicesInGroup for index 0.
            For i As Byte = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("Silo", 0)
                m_objTablesConfigurator.FeedInventory.add(0)
            Next

            ' Key 7 is removed first so that a change of level control away from Air also drops
            ' the air-status caption on a later load.
            m_listStrHotHeysCaptionKeys.Remove(7)
            If m_objProgramConfigData.LevelControl = LevelControl.Air Then
                If m_listStrHotHeysCaptionKeys.ContainsKey(7) = False Then
                    m_listStrHotHeysCaptionKeys.Add(7, "HK_AirStatus")
                End If
            End If

            Try
                ' From memory version 15 on, the reminder change comes from TempReminderFlag.
                ' Older versions use the Reminder field instead.
                If m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_15 Then
                    m_floatTemperatueReminderChange = m_objProgramConfigData.TempReminderFlag
                Else
                    m_floatTemperatueReminderChange = m_objProgramConfigData.Reminder
                End If

                m_intControllerReferenceSetTemperature = m_objProgramConfigData.ThermostatTemperature

                ' Hot-key captions are keyed by slot number. Slot 8 is added for every type here,
                ' and PlatinumPIG_3 drops it again further down.
                If m_listStrHotHeysCaptionKeys.ContainsKey(8) = False Then
                    m_listStrHotHeysCaptionKeys.Add(8, "PP_FeedBin")
                End If

                If m_enumControllerType = ControllerType.PlatinumPIG_7 Or m_enumControllerType = ControllerType.PlatinumPIG_15 Then
                    If m_listStrHotHeysCaptionKeys.ContainsKey(10) = False Then
                        m_listStrHotHeysCaptionKeys.Add(10, "HK_ZoneInletPosition")
                    End If
                End If

                ' PlatinumPIG_6 and PlatinumPIG_17 lose slot 3 and all three light tables and
                ' always get NaturalProgram.
                If m_enumControllerType = ControllerType.PlatinumPIG_6 Or m_enumControllerType = ControllerType.PlatinumPIG_17 Then
                    m_listStrHotHeysCaptionKeys.Remove(3)
                    If m_listStrTablesWithSetPoint.Contains("Light") Then
                        m_listStrTablesWithSetPoint.Remove("Light")
                    End If
                    If m_listStrTablesWithSetPoint.Contains("LightForFeedDaysNew") Then
                        m_listStrTablesWithSetPoint.Remove("LightForFeedDaysNew")
                    End If
                    If m_listStrTablesWithSetPoint.Contains("LightForNoFeedDaysNew") Then
                        m_listStrTablesWithSetPoint.Remove("LightForNoFeedDaysNew")
                    End If
                    m_listStrTablesWithSetPoint.Add("NaturalProgram")
                Else
                    ' For other types, memory versions 8 to 16 always add NaturalProgram. Outside
                    ' that range, PlatinumPIG_11, 13 and 19 have it removed and every other type
                    ' gets it.
                    Select Case True
                        Case m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_8 AndAlso m_objTablesConfigurator.MemoryVersion <= Memory_Version.MEMORY_VERSION_16

                            m_listStrTablesWithSetPoint.Add("NaturalProgram")

                        Case Else
                            Select Case m_enumControllerType
                                Case ControllerType.PlatinumPIG_11, ControllerType.PlatinumPIG_13, ControllerType.PlatinumPIG_19
                                    If m_listStrTablesWithSetPoint.Contains("NaturalProgram") Then
                                        m_listStrTablesWithSetPoint.Remove("NaturalProgram")
                                    End If

                                Case Else
                                    m_listStrTablesWithSetPoint.Add("NaturalProgram")

                            End Select
                    End Select

                End If

                ' Runs after slot 8 was added above, so PlatinumPIG_3 ends up without the feed-bin
                ' caption.
                If m_enumControllerType = ControllerType.PlatinumPIG_3 Then
                    m_listStrHotHeysCaptionKeys.Remove(8)
                End If

                ' Picks the alarm-setting table by memory version, plus the five shared "New"
                ' tables. Versions 4 to 15 use AlarmSettingNew, 16 uses Ver3, 17 uses Ver4, 18–19
                ' Ver5, 20–21 Ver6, 22 Ver7, and any version past 22 Ver8. From 18 on a matching
                ' "Layers" table is added too. Example: version 19 adds AlarmSettingTableVer5 and
                ' AlarmSettingTableVer5Layers.
                If m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_4 Then
                    Select Case True
                        Case m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_0 AndAlso m_objTablesConfigurator.MemoryVersion <= Memory_Version.MEMORY_VERSION_3
                            m_listStrTablesWithSetPoint.Remove("AlarmSetting")
                            m_listStrTablesWithSetPoint.Remove("FeedInventory")
                            m_listStrTablesWithSetPoint.Remove("WaterAndFeed")
                            m_listStrTablesWithSetPoint.Remove("LightForFeedDays")
                            m_listStrTablesWithSetPoint.Remove("LightForNoFeedDays")
                            m_listStrTablesWithSetPoint.Remove("WaterAndFeedQuantity")
                        Case m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_4 AndAlso m_objTablesConfigurator.MemoryVersion <= Memory_Version.MEMORY_VERSION_15
                            m_listStrTablesWithSetPoint.Add("AlarmSettingNew")
                            m_listStrTablesWithSetPoint.Add("FeedInventoryNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedNew")
                            m_listStrTablesWithSetPoint.Add("LightForFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("LightForNoFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedQuantityNew")
                        Case m_objTablesConfigurator.MemoryVersion = Memory_Version.MEMORY_VERSION_16
                            m_listStrTablesWithSetPoint.Add("AlarmSettingTableVer3")
                            m_listStrTablesWithSetPoint.Add("FeedInventoryNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedNew")
                            m_listStrTablesWithSetPoint.Add("LightForFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("LightForNoFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedQuantityNew")

                        Case m_objTablesConfigurator.MemoryVersion = Memory_Version.MEMORY_VERSION_17
                            m_listStrTablesWithSetPoint.Add("AlarmSettingTableVer4")
                            m_listStrTablesWithSetPoint.Add("FeedInventoryNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedNew")
                            m_listStrTablesWithSetPoint.Add("LightForFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("LightForNoFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedQuantityNew")

                        Case m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_18 AndAlso m_objTablesConfigurator.MemoryVersion <= Memory_Version.MEMORY_VERSION_19
                            m_listStrTablesWithSetPoint.Add("AlarmSettingTableVer5")
                            m_listStrTablesWithSetPoint.Add("AlarmSettingTableVer5Layers")
                            m_listStrTablesWithSetPoint.Add("FeedInventoryNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedNew")
                            m_listStrTablesWithSetPoint.Add("LightForFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("LightForNoFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedQuantityNew")

                        Case m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_20 AndAlso m_objTablesConfigurator.MemoryVersion <= Memory_Version.MEMORY_VERSION_21
                            m_listStrTablesWithSetPoint.Add("AlarmSettingTableVer6")
                            m_listStrTablesWithSetPoint.Add("AlarmSettingTableVer6Layers")
                            m_listStrTablesWithSetPoint.Add("FeedInventoryNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedNew")
                            m_listStrTablesWithSetPoint.Add("LightForFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("LightForNoFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedQuantityNew")

                        Case m_objTablesConfigurator.MemoryVersion = Memory_Version.MEMORY_VERSION_22
                            m_listStrTablesWithSetPoint.Add("AlarmSettingTableVer7")
                            m_listStrTablesWithSetPoint.Add("AlarmSettingTableVer7Layers")
                            m_listStrTablesWithSetPoint.Add("FeedInventoryNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedNew")
                            m_listStrTablesWithSetPoint.Add("LightForFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("LightForNoFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedQuantityNew")

                        Case Else
                            m_listStrTablesWithSetPoint.Add("AlarmSettingTableVer8")
                            m_listStrTablesWithSetPoint.Add("AlarmSettingTableVer8Layers")
                            m_listStrTablesWithSetPoint.Add("FeedInventoryNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedNew")
                            m_listStrTablesWithSetPoint.Add("LightForFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("LightForNoFeedDaysNew")
                            m_listStrTablesWithSetPoint.Add("WaterAndFeedQuantityNew")

                    End Select

                    ' Types other than PlatinumPIG_8, 11, 3 and 10 get the natural program and
                    ' caption slot 12 by version. Versions 0 to 6 get nothing. Version 7 adds them
                    ' only for PlatinumPIG_6 and 17. Later versions add them for all types except
                    ' 11, 13 and 19.
                    If Not m_enumControllerType = ControllerType.PlatinumPIG_8 And
                           Not m_enumControllerType = ControllerType.PlatinumPIG_11 And
                           Not m_enumControllerType = ControllerType.PlatinumPIG_3 And
                           Not m_enumControllerType = ControllerType.PlatinumPIG_10 Then

                        Select Case True
                            Case m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_0 AndAlso m_objTablesConfigurator.MemoryVersion <= Memory_Version.MEMORY_VERSION_6
                            Case m_objTablesConfigurator.MemoryVersion = Memory_Version.MEMORY_VERSION_7
                                If m_enumControllerType = ControllerType.PlatinumPIG_6 Or m_enumControllerType = ControllerType.PlatinumPIG_17 Then
                                    If m_listStrTablesWithSetPoint.Contains("NaturalProgram") = False Then
                                        m_listStrTablesWithSetPoint.Add("NaturalProgram")
                                    End If

                                    ' The ContainsKey test makes repeated loads leave a single
                                    ' slot-12 entry rather than failing on a second Add.
                                    If m_listStrHotHeysCaptionKeys.ContainsKey(12) = False Then
                                        m_listStrHotHeysCaptionKeys.Add(12, "PP_Natural")
                                    End If
                                End If
                            Case Else
                                Select Case m_enumControllerType
                                    Case ControllerType.PlatinumPIG_11, ControllerType.PlatinumPIG_13, ControllerType.PlatinumPIG_19
                                    Case Else
                                        If m_listStrTablesWithSetPoint.Contains("NaturalProgram") = False Then
                                            m_listStrTablesWithSetPoint.Add("NaturalProgram")
                                        End If
                                        If m_listStrHotHeysCaptionKeys.ContainsKey(12) = False Then
                                            m_listStrHotHeysCaptionKeys.Add(12, "PP_Natural")
                                        End If
                                End Select
                        End Select
                    Else
                        ' The four excluded types take the timer tables instead, and from memory
                        ' version 11 also the humidity treatment table under its name as spelled
                        ' here.
                        m_listStrTablesWithSetPoint.Add("MinimumVentTimer")
                        m_listStrTablesWithSetPoint.Add("TempTimerSetting")

                        If m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_11 Then
                            If m_listStrTablesWithSetPoint.Contains("HumidityTreatment_Standatd") = False Then
                                m_listStrTablesWithSetPoint.Add("HumidityTreatment_Standatd")
                            End If
                        End If
                    End If

                    ' WaterOnDemand is added from memory version 11 for every type inside this
                    ' block. The check that follows must come after it so that PlatinumPIG_3 loses
                    ' it again.
                    If m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_11 Then
                        If m_listStrTablesWithSetPoint.Contains("WaterOnDemand") = False Then
                            m_listStrTablesWithSetPoint.Add("WaterOnDemand")
                        End If
                    End If
                End If
                If m_enumControllerType = ControllerType.PlatinumPIG_3 Then
                    If m_listStrTablesWithSetPoint.Contains("WaterOnDemand") Then
                        m_listStrTablesWithSetPoint.Remove("WaterOnDemand")
                    End If
                End If
                ' From memory version 17, types add egg-room, egg-counter or feed-scale entries.
                ' PlatinumPIG_13 and 16 get the egg room in slot 13, and from version 22 also feed
                ' scale in slot 11 with FeedScaleProgram.
                If m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_17 Then
                    Select Case m_enumControllerType
                        Case ControllerType.PlatinumPIG_13, ControllerType.PlatinumPIG_16
                            If m_listStrTablesWithSetPoint.Contains("WaterAndFeedBre") = False Then
                                m_listStrTablesWithSetPoint.Add("WaterAndFeedBre")
                            End If
                            If m_listStrHotHeysCaptionKeys.ContainsKey(13) = False Then
                                m_listStrHotHeysCaptionKeys.Add(13, "HK_EggRoomStatus")
                            End If
                            If m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_22 Then
                                If m_listStrHotHeysCaptionKeys.ContainsKey(11) = False Then
                                    m_listStrHotHeysCaptionKeys.Add(11, "HK_FeedScale")
                                End If
                                If m_listStrTablesWithSetPoint.Contains("FeedScaleProgram") = False Then
                                    m_listStrTablesWithSetPoint.Add("FeedScaleProgram")
                                End If
                            End If

                        Case ControllerType.PlatinumPIG_15
                            If m_listStrHotHeysCaptionKeys.ContainsKey(14) = False Then
                                m_listStrHotHeysCaptionKeys.Add(14, "HK_EggCounter")
                            End If

                        ' These four types always get feed scale in slot 11. Memory version 23 and
                        ' above uses the FeedScaleProgram_Mem23 table, and older versions use
                        ' FeedScaleProgram.
                        Case ControllerType.PlatinumPIG_1, ControllerType.PlatinumPIG_4, ControllerType.PlatinumPIG_8, ControllerType.PlatinumPIG_11
                            If m_listStrHotHeysCaptionKeys.ContainsKey(11) = False Then
                                m_listStrHotHeysCaptionKeys.Add(11, "HK_FeedScale")
                            End If
                            If m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_23 Then
                                If m_listStrTablesWithSetPoint.Contains("FeedScaleProgram_Mem23") = False Then
                                    m_listStrTablesWithSetPoint.Add("FeedScaleProgram_Mem23")
                                End If
                            Else
                                If m_listStrTablesWithSetPoint.Contains("FeedScaleProgram") = False Then
                                    m_listStrTablesWithSetPoint.Add("FeedScaleProgram")
                                End If
                            End If

                        Case ControllerType.PlatinumPIG_2, ControllerType.PlatinumPIG_9
                            If m_listStrHotHeysCaptionKeys.ContainsKey(13) = False Then
                                m_listStrHotHeysCaptionKeys.Add(13, "HK_EggRoomStatus")
                            End If

                    End Select
                End If
                ' AmmoniaTreatment is added for every type from memory version 18 on.
                If m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_18 Then
                    If m_listStrTablesWithSetPoint.Contains("AmmoniaTreatment") = False Then
                        m_listStrTablesWithSetPoint.Add("AmmoniaTreatment")
                    End If
                End If

                ' From memory version 20, the listed types get the water-meter caption in slot 15.
                ' PlatinumPIG_12, 14 and 18 match empty cases and get nothing.
                If m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_20 Then
                    Select Case m_enumControllerType
                        Case ControllerType.PlatinumPIG_4, ControllerType.PlatinumPIG_11, ControllerType.PlatinumPIG_13, ControllerType.PlatinumPIG_15, ControllerType.PlatinumPIG_16, ControllerType.PlatinumPIG_17, ControllerType.PlatinumPIG_19, ControllerType.PlatinumPIG_20
                            If m_listStrHotHeysCaptionKeys.ContainsKey(15) = False Then
                                m_listStrHotHeysCaptionKeys.Add(15, "HK_WaterMeter")
                            End If
                        Case ControllerType.PlatinumPIG_12
                        Case ControllerType.PlatinumPIG_14
                        Case ControllerType.PlatinumPIG_18
                    End Select
                End If
                ' From memory version 22, BirdCurve is added for all types, and PlatinumPIG_13 and
                ' 16 also get the egg counter in slot 14, which PlatinumPIG_15 already receives
                ' from version 17.
                If m_objTablesConfigurator.MemoryVersion >= Memory_Version.MEMORY_VERSION_22 Then
                    If m_listStrTablesWithSetPoint.Contains("BirdCurve") = False Then
                        m_listStrTablesWithSetPoint.Add("BirdCurve")
                    End If
                    Select Case m_enumControllerType
                        Case ControllerType.PlatinumPIG_13, ControllerType.PlatinumPIG_16
                            If m_listStrHotHeysCaptionKeys.ContainsKey(14) = False Then
                                m_listStrHotHeysCaptionKeys.Add(14, "HK_EggCounter")
                            End If
                    End Select

                End If

                Return True
            Catch ex As Exception
                ' The lists may be left partly updated, since each step writes to them in place
                ' before the failure.
                WriteErrorToFile("PlatinumPro", "LoadControllrtInstallData", m_intControllerNumber, Nothing, ex.ToString)
                Return False
            End Try


        End Function

        ''' <summary>
        ''' Prepares the table against m_objTablesConfigurator, reads it for this controller number
        ''' with a second argument of 0, and copies it into the class fields only on success. The
        ''' result is both returned and stored in m_boolLoadConfigProcessSucceded, which the caller
        ''' reads. An exception is logged and reported as False rather than rethrown.
        ''' </summary>
        Private Function ReadProgramConfigFromController(ByRef ProgramConfigTable As ProgramConfig) As Boolean
            Try
                Call ProgramConfigTable.InitializeTable(m_objTablesConfigurator)
                m_boolLoadConfigProcessSucceded = ProgramConfigTable.ReadData(m_intControllerNumber, 0)
                If m_boolLoadConfigProcessSucceded = True Then
                    Call ProgramConfigTable.CopyData(DataDirection.TableToClass)
                End If
                Return m_boolLoadConfigProcessSucceded
            Catch ex As Exception
                WriteErrorToFile("PlatinumPro", "ReadProgramConfigFromController", m_intControllerNumber, Nothing, ex.ToString)
                m_boolLoadConfigProcessSucceded = False
                Return m_boolLoadConfigProcessSucceded
            End Try

        End Function

        ''' <summary>
        ''' Fan capacity is read first and written into m_objProgramConfigData, so the program
        ''' configuration must already be loaded. The controller date is read last.
        ''' </summary>
        Public Overrides Sub ReadControllerExtraConfigurationData()

            Call ReadFanCapacity()
            Call GetSideVentSelection()
            Call LoadHistoryViewItemsListFromFile()
            ReadControllerDate()

        End Sub
        ''' <summary>
        ''' Copies year, month and day from the WeekOfFlock table into m_objControllerDate. If the
        ''' read fails, the date keeps its earlier value. If the values read give an empty date,
        ''' Init is called on it.
        ''' </summary>
        Private Sub ReadControllerDate()
            Dim objWeekOfFlock As New PlatinumPro.WeekOfFlock
            objWeekOfFlock.InitializeTable(m_objTablesConfigurator)
            If objWeekOfFlock.ReadData(m_intControllerNumber, 0) = True Then
                objWeekOfFlock.CopyData(DataDirection.TableToClass)
                Me.m_objControllerDate.Year = objWeekOfFlock.yy
                Me.m_objControllerDate.Month = objWeekOfFlock.MM
                Me.m_objControllerDate.Day = objWeekOfFlock.dd
                If Me.m_objControllerDate.IsEmpty = True Then
                    Me.m_objControllerDate.Init()
                End If
            End If

        End Sub

        ''' <summary>
        ''' The read is attempted only when GetCommandSize accepts the table. On success the
        ''' capacity data replaces FansCapacity in the loaded program configuration. In any other
        ''' case FansCapacity keeps its previous value.
        ''' </summary>
        Protected Overridable Sub ReadFanCapacity()
            Dim objFanAirCapacity As New PlatinumPro.FanAirCapacity

            objFanAirCapacity.InitializeTable(m_objTablesConfigurator)
            Dim boolSuccess As Boolean = True

            If GetCommandSize(objFanAirCapacity) = True Then
                boolSuccess = objFanAirCapacity.ReadData(m_intControllerNumber, 0)
                If boolSuccess = True Then
                    objFanAirCapacity.CopyData(DataDirection.TableToClass)
                    m_objProgramConfigData.FansCapacity = objFanAirCapacity.CapacityData
                End If
            End If

        End Sub

    End Class
