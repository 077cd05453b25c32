' Manages one Platinum Pro controller's relay test, device and zone language names,
' connected-device counts, relay-group presence checks, and the values taken from received tables.
' LoadRelayTest builds the layout manager on the UI thread, makes a fresh shared RelaysTest, opens
' the relays form and starts the relay-table timer. UpdateRelays later draws the shared relay data
' on that form and resets _RelayTestStatus. UpdateVariables picks a branch by the current table's
' name, copies its values into the configurators and, for SystemParameters and the curtain Setup
' table, reruns VentAndCurtainsLevelBL. That method sets m_boolVentAndCurtainTableCanOpen and,
' when the table cannot open, m_strVentAndCurtainsMsg.
Option Strict Off
Option Explicit On
Imports DalnoMex
Imports PlatinumPro
Imports ControllerConfiguration
Imports DevicesGroupsManager

Partial Public Class cControl_PlatinumPro
    Inherits BasePlatinumController

#Region "Variables"

    ''' <summary>
    ''' One inner list per device group, holding that group's name in each language. It is filled by
    ''' the SetLanguageForDevices overloads and handed to LoadDevicesGroupsDefinition together with
    ''' the groups definition.
    ''' </summary>
    Private m_listObjDevicesMultiLanguageNames As List(Of List(Of String))

    ''' <summary>
    ''' Rebuilt on every InitRelaysTestLayout call. It supplies the panel put on the relays form and
    ''' the saved form layout. RelayTestFormLayout and SaveRelayTestFormLayout need it to exist, so
    ''' a relay test must have been loaded first.
    ''' </summary>
    Private m_ObjRelayTestLayoutManager As clsRelayTestLayoutManager

#End Region

#Region "Methods"

    ''' <summary>
    ''' Replaces the layout manager with one built from the configurator's installed relay cards,
    ''' their slots, channel counts and first absolute channels, plus the main form's relay and
    ''' light image lists.
    ''' </summary>
    Private Sub InitRelaysTestLayout()

        ' The layout makes the relay test's controls, measuring their text and drawing their
        ' images with GDI+, which is not safe beside the UI thread's drawing: LoadIOMap runs on
        ' the site's search thread, which hands the layout to the UI thread.
        If g_frmMainForm.InvokeRequired Then
            ' Invoke blocks until the UI thread has finished the rebuild, so when LoadRelayTest
            ' continues, the new manager and its panel already exist.
            g_frmMainForm.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf InitRelaysTestLayout))
            Return
        End If
        ' The previous manager is disposed before being replaced, so each reload does not leave
        ' its controls and images behind.
        Utilities.DisposeObject(m_ObjRelayTestLayoutManager)
        m_ObjRelayTestLayoutManager = New clsRelayTestLayoutManager(DalnoMex.modConsts.SettingFolder, m_objConfigurator.InstalledRelaysCard, m_objConfigurator.InstalledRelaysCardSlots,
                                                                        m_objConfigurator.TotalChannelsPerRelayCard, m_objConfigurator.FirstAbsChannelsPerRelayCard,
                                                                        g_frmMainForm.ImgListRelay, g_frmMainForm.ImgListLight, m_intControllerNumber, m_objConfigurator,
                                                                        m_intControllerMemoryVersion)

    End Sub

    ''' <summary>
    ''' Builds the device group names from the language collection entries whose key contains
    ''' "DeviceGroup_", and the zone names from those containing "TemperatureZone_". Any exception
    ''' is swallowed, leaving whatever the earlier steps had set.
    ''' </summary>
    Protected Overrides Sub SetLanguageForDevices()

        'Set Selected Language All Devices MultiString Name from Memory Language Structure  ----
        m_listObjDevicesMultiLanguageNames.Clear()
        Try
            ' ToList assigns a new list rather than refilling the cleared one. OfType drops values
            ' whose KeyLanguagesStr is not a List(Of String). The groups keep the collection's
            ' order.
            m_listObjDevicesMultiLanguageNames = CType(m_objLanguageControl, Global.DalnoMex.MyCol).TheCollection.Where(Function(x) x.key.ToString.Contains("DeviceGroup_")).Select(Function(x) x.value.KeyLanguagesStr).OfType(Of List(Of String)).ToList
            m_objDevicesGroupsManager.SelectedLanguageForDisplay = config_set.global_set.languageIndex

            'Set Selected Language All Zones MultiString Name from Memory Language Structure  ----
            m_objDevicesGroupsManager.SetZoneMultiLanguageNames(CType(m_objLanguageControl, Global.DalnoMex.MyCol).TheCollection.Where(Function(x) x.key.ToString.Contains("TemperatureZone_")).Select(Function(x) x.value.KeyLanguagesStr).OfType(Of List(Of String)).ToList)

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' A non-empty DevicesList replaces the stored names; an empty one falls back on the
    ''' parameterless overload. Either way, the names are then attached to the groups definition and
    ''' the zone names come from ZonesList.
    ''' </summary>
    Protected Overrides Sub SetLanguageForDevices(DevicesList As List(Of List(Of String)), ZonesList As List(Of List(Of String)))

        'Set Selected Language All Devices MultiString Name from Memory Language Structure  ----
        ' This family's language file has no device section (ReadCSV hands an empty list): its
        ' group names are the file's DeviceGroup_ rows, which the parameterless overload takes from
        ' the language collection.
        If DevicesList.Count > 0 Then
            m_listObjDevicesMultiLanguageNames.Clear()
            ' The field keeps its identity; it only receives the caller's inner lists.
            m_listObjDevicesMultiLanguageNames.AddRange(DevicesList)
        Else
            SetLanguageForDevices()
        End If

        ' The definition is loaded only once one exists. Until then the names are just stored in
        ' the field.
        If m_objDevicesGroupsDefinition IsNot Nothing Then
            m_objDevicesGroupsManager.LoadDevicesGroupsDefinition(m_objDevicesGroupsDefinition, m_listObjDevicesMultiLanguageNames)
        End If

        Try
            m_objDevicesGroupsManager.SelectedLanguageForDisplay = config_set.global_set.languageIndex

            'Set Selected Language All Zones MultiString Name from Memory Language Structure  ----
            m_objDevicesGroupsManager.SetZoneMultiLanguageNames(ZonesList)
        Catch ex As Exception
            WriteErrorToFile("PlatinumPro", "SetLanguageForDevices", m_intControllerNumber, 0, ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Redraws the relays form from the shared RelaysTest data. Whether or not the redraw throws,
    ''' the status returns to No_Relay_Test, so the test does not stay in a waiting state.
    ''' </summary>
    Public Overrides Sub UpdateRelays(Optional WithCurrentSense As Boolean = False)

        Try
            m_frmRelaysTestLayout.RefreshDisplay(m_intControllerNumber, g_objRelaysTest.RelaysData)

        Catch ex As Exception
            WriteErrorToFile("PlatinumPro", "UpdateRelays", m_intControllerNumber, 0, ex.ToString)
        End Try

        _RelayTestStatus = RelayTestStaus.No_Relay_Test


    End Sub

    Public Overrides Sub LoadRelayTest(load_tab As Boolean, show_relay_extension As Boolean)

        ' This must come first, because the form built below takes its panel from the layout
        ' manager created here.
        InitRelaysTestLayout()

        ' The shared relay test object is made for this house on every load, as the other families
        ' do: one left by another house (of this family or another) reads that house's table.
        g_objRelaysTest = New RelaysTest
        ' InitiateRelatedTable fills _TableRelatedObjectList, which InitializeTable reads on the
        ' next line.
        Me.InitiateRelatedTable()
        g_objRelaysTest.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)

        ' Any relay test form already open is closed before a new one is made, so only this
        ' house's form remains.
        CloseRelayTestForm()

        m_frmRelaysTestLayout = New frmRelaysLayout
        m_frmRelaysTestLayout.AddPanel(m_intControllerNumber, m_ObjRelayTestLayoutManager.RelaysContainerPanel)

        g_frmMainForm.ShowCommunicationInfoForm(DalnoMex.DataDirection.For_Get_Tables)

        ' Marks the test as waiting for the relay table; UpdateRelays later sets the status back
        ' to No_Relay_Test.
        _RelayTestStatus = RelayTestStaus.Wiat_To_Do_Get_Table

        'Start Get Relay Table Timers
        ApplicationTimersClassObj.relaysTableTimer.Start()


    End Sub

    Public Overrides Sub SaveRelayTestFormLayout(ByVal RelayTestLayoutConfig As RelayTestFormLayout)
        m_ObjRelayTestLayoutManager.Save(RelayTestLayoutConfig)
    End Sub

    Public Overrides Property RelayTestFormLayout As RelayTestFormLayout
        Get
            Return m_ObjRelayTestLayoutManager.FormLayout
        End Get
        Set(ByVal value As RelayTestFormLayout)
            SaveRelayTestFormLayout(value)
        End Set
    End Property

    ''' <summary>
    ''' Names containing "Dimmer" or "Light" must have the form "group;second part". They are split
    ''' on ';' and checked as one output device, giving 0 or 1 whatever _TypeOfIO is; for example
    ''' "LightDimmer;2" becomes IsDeviceConnected("LightDimmer", "2", Outputs). Any other name
    ''' counts the connected devices in the whole group.
    ''' </summary>
    Protected Overrides Function GetTotalInstalledDevicesForGroup(DeviceGroupName As String, Optional _TypeOfIO As TypeOfIO = TypeOfIO.Outputs) As Integer

        'Get Specipic Device Group Connected Number
        If DeviceGroupName.Contains("Dimmer") Then
            If m_objDevicesGroupsManager.IsDeviceConnected(DeviceGroupName.Split(";")(0), DeviceGroupName.Split(";")(1), TypeOfIO.Outputs) Then
                Return 1
            Else
                Return 0
            End If

        ElseIf DeviceGroupName.Contains("Light") Then
            If m_objDevicesGroupsManager.IsDeviceConnected(DeviceGroupName.Split(";")(0), DeviceGroupName.Split(";")(1), TypeOfIO.Outputs) Then
                Return 1
            Else
                Return 0
            End If

        Else

            ' The presence check comes first, so a group with no connected device returns 0
            ' without counting.
            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(DeviceGroupName, _TypeOfIO) Then
                Return m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup(DeviceGroupName, _TypeOfIO)
            Else
                Return 0
            End If

        End If

    End Function

    ''' <summary>
    ''' Unlike the connected count, which defaults to outputs, the maximum defaults to AllIO.
    ''' </summary>
    Protected Overrides Function GetMaxDevicesForGroup(DeviceGroupName As String, Optional _TypeOfIO As TypeOfIO = TypeOfIO.AllIO) As Integer

        Return m_objDevicesGroupsManager.MaxDevicesInGroup(DeviceGroupName, _TypeOfIO)
    End Function

    ''' <summary>
    ''' Each case tests output groups in turn and returns if_the_Relay_Exist at the first one with a
    ''' connected device. For example, Feeder exists if only DrinkLineUp is connected. Cases without
    ''' their own final Return, and groups not listed, fall to the closing if_the_Relay_Not_Exist.
    ''' </summary>
    Protected Overrides Function CheckRelayGroupExisiting(Relay_Group As RelayGruop) As RelayGroupExistingStatus


        Select Case Relay_Group

            Case RelayGruop.Feeder
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("FeederWindowClose", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("FeederWindowOpen", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("FeedLineDown", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("FeedLineUp", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("DrinkLineDown", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("DrinkLineUp", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                Return RelayGroupExistingStatus.if_the_Relay_Not_Exist

            Case RelayGruop.Stage
                'אם אף רילה מגדיר את הגריל אז תציג אחרת לא 
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("FeedLineDown", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("FeedLineUp", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist

                Return RelayGroupExistingStatus.if_the_Relay_Not_Exist

            Case RelayGruop.Pulse
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Light", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("LightDimmer", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist

                Return RelayGroupExistingStatus.if_the_Relay_Not_Exist

            Case RelayGruop.VentFans
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("TunnelFan", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("ExhaustFan", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                Return RelayGroupExistingStatus.if_the_Relay_Not_Exist

            Case RelayGruop.CoolingFans
                ' CoolingFans counts tunnel or exhaust fans only on RELAY_KIND_INVERTER cards;
                ' VentFansInverter below uses CARD_KIND_INVERTER.
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("TunnelFan", TypeOfIO.Outputs, CARD_KIND.RELAY_KIND_INVERTER) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("ExhaustFan", TypeOfIO.Outputs, CARD_KIND.RELAY_KIND_INVERTER) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                Return RelayGroupExistingStatus.if_the_Relay_Not_Exist

            Case RelayGruop.VentFansInverter
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("TunnelFan", TypeOfIO.Outputs, CARD_KIND.CARD_KIND_INVERTER) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("ExhaustFan", TypeOfIO.Outputs, CARD_KIND.CARD_KIND_INVERTER) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                Return RelayGroupExistingStatus.if_the_Relay_Not_Exist

            Case RelayGruop.StirFans
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("StirFan", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                Return RelayGroupExistingStatus.if_the_Relay_Not_Exist

            Case RelayGruop.VariableSpeedFan
                ' The group exists if StirFans exists. Otherwise it needs a connected
                ' VariableStirFan. The recursive call goes one level deep, since StirFans does not
                ' recurse.
                If CheckRelayGroupExisiting(RelayGruop.StirFans) = RelayGroupExistingStatus.if_the_Relay_Not_Exist Then
                    If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("VariableStirFan", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                Else
                    Return RelayGroupExistingStatus.if_the_Relay_Exist
                End If

                Return RelayGroupExistingStatus.if_the_Relay_Not_Exist

            Case RelayGruop.VariableFan
                ' The group exists if VentFans exists, or else if a VariableSpeedFan output is
                ' connected.
                If CheckRelayGroupExisiting(RelayGruop.VentFans) = RelayGroupExistingStatus.if_the_Relay_Not_Exist Then
                    If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("VariableSpeedFan", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                Else
                    Return RelayGroupExistingStatus.if_the_Relay_Exist
                End If

                Return RelayGroupExistingStatus.if_the_Relay_Not_Exist

            Case RelayGruop.NetWork1
                ' Any one of the Water, Feed or Auger output groups is enough.
                For Each strName In {"Water", "Feed", "Auger"}
                    If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(strName, TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist
                Next
                Return RelayGroupExistingStatus.if_the_Relay_Not_Exist

            Case RelayGruop.FeedingSystemFanSpeed
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("VariableSpeedFan", TypeOfIO.Outputs) Then Return RelayGroupExistingStatus.if_the_Relay_Exist


            Case RelayGruop.WaterOnDemand
                ' With Or, both checks run even when the first is true. WaterOnDemand is checked
                ' on RELAY_KIND_COOLING cards and WOD on RELAY_KIND_INVERTER cards.
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("WaterOnDemand", TypeOfIO.Outputs, CARD_KIND.RELAY_KIND_COOLING) Or
               m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("WOD", TypeOfIO.Outputs, CARD_KIND.RELAY_KIND_INVERTER) Then Return RelayGroupExistingStatus.if_the_Relay_Exist

            Case RelayGruop.Nest
                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("NestOpen", TypeOfIO.Outputs, CARD_KIND.RELAY_KIND_COOLING) Then Return RelayGroupExistingStatus.if_the_Relay_Exist

        End Select

        Return RelayGroupExistingStatus.if_the_Relay_Not_Exist

    End Function


    ''' <summary>
    ''' Only the first matching table is handled; each branch exits. The set table's feed inventory
    ''' is checked before the current TableObj, and any exception, such as an empty list when
    ''' reading item 0, is logged.
    ''' </summary>
    Public Overrides Sub UpdateVariables()


        Try

            ' The list is created once and reused across calls, with each branch clearing it as
            ' needed.
            If m_objUpdateVariablesList Is Nothing Then m_objUpdateVariablesList = New List(Of Object)

            If SetTableObj IsNot Nothing Then

                If CheckTableObjName(SetTableObj, "Sys_FeedInventory") Then

                    m_objUpdateVariablesList.Clear()
                    SetTableObj.UpdateVariables(m_objUpdateVariablesList)
                    For intIndex As Integer = 0 To m_objUpdateVariablesList.Count - 1

                        ' Values are copied by position: if the table adds three values, they go
                        ' to FeedInventory(0) through FeedInventory(2).
                        m_objTablesConfigurator.FeedInventory(intIndex) = m_objUpdateVariablesList(intIndex)
                    Next

                    Exit Sub

                End If

            End If

            If CheckTableObjName(TableObj, "SystemParameters") Then

                m_objUpdateVariablesList.Clear()

                ' SystemParameters values are read straight from the typed table, not through the
                ' list. The inlet mode is converted to ZoneInletOperationMode, and the new side
                ' vent choice feeds the vent and curtains check that follows.
                m_objProgramConfigData.ZoneInletOpMode = CType(CType(TableObj, PlatinumPro.SystemParameters).ZoneInletOpMode, ZoneInletOperationMode)
                m_objProgramConfigData.SideVentSelection = CType(TableObj, PlatinumPro.SystemParameters).SideVent

                Me.VentAndCurtainsLevelBL()

                Exit Sub

            End If


            If CheckTableObjName(TableObj, "GlobalSetting") Then

                m_objUpdateVariablesList.Clear()
                TableObj.UpdateVariables(m_objUpdateVariablesList)

                ' Item 0, the scale mode GlobalSetting adds, feeds the global configuration,
                ' ScaleMode and the tables' preferences, by which Bird Scale Setting lays out.
                m_objConfigurator.UpdateConfiguration(ConfigurationType.Global_configuration, m_objUpdateVariablesList(0))

                m_objProgramConfigData.ScaleMode = CType(m_objUpdateVariablesList(0), Byte)
                m_objTablesConfigurator.ScaleMode = m_objProgramConfigData.ScaleMode

                Exit Sub
            End If

            If CheckTableObjName(TableObj, "FanAirCapacity") Then

                m_objUpdateVariablesList.Clear()
                TableObj.UpdateVariables(m_objUpdateVariablesList)

                ' Item 0 of the fan air capacity table goes to the global configuration.
                m_objConfigurator.UpdateConfiguration(ConfigurationType.Global_configuration, m_objUpdateVariablesList(0))

                Exit Sub
            End If

            If CheckTableObjName(TableObj, "Setup", New List(Of String)({"Curtain"})) Then

                TableObj.UpdateVariables(m_objUpdateVariablesList)

                ' The curtain setup can change which curtain outputs exist, so the vent and
                ' curtains check and then the main screen data are refreshed.
                Me.VentAndCurtainsLevelBL()


                Me.InitMainScreenTableData()


                Exit Sub

            End If

        Catch ex As Exception
            WriteErrorToFile("PlatinumPro", "UpdateVariables", m_intControllerNumber, 0, ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Collects the vent and curtain tab names that the configuration enables, then opens the table
    ''' if any of them has a connected output. The message is written only on paths where the table
    ''' stays closed, so an opening call leaves the previous message unchanged.
    ''' </summary>
    Protected Overrides Sub VentAndCurtainsLevelBL()

        ' Reset first, so each call decides afresh.
        m_boolVentAndCurtainTableCanOpen = False

        Dim VentCurtainsTabNamesList As New List(Of String)
        Dim HumidityMinimum = False


        'Minimum Ventilation
        If m_objProgramConfigData.MinimumVentilation = YES_NO.Yes Then

            VentCurtainsTabNamesList.AddRange({"InletOpen", "AtticOpen"})

        End If

        'TunnelVentilation
        If m_objProgramConfigData.TunnelVentilation = YES_NO.Yes Then

            VentCurtainsTabNamesList.AddRange({"TunnelOpen"})

        End If

        'Natural Vent

        Dim TableName = m_objTablesConfigurator.MemoryVersion

        ' For memory versions 0 to 7, natural ventilation comes from the configured value: the two
        ' server types accept 1 or 2, and other types accept only 1. For other versions, the
        ' CurtainOpen name is added only when a CurtainOpen output is connected.
        If TableName >= 0 AndAlso TableName <= 7 Then

            If m_enumControllerType = ControllerType.PlatinumServer Or m_enumControllerType = ControllerType.PlatinumPigServer Then

                If m_objProgramConfigData.NaturalVentilation = 1 Or m_objProgramConfigData.NaturalVentilation = 2 Then

                    VentCurtainsTabNamesList.AddRange({"CurtainOpen"})

                End If

            Else

                If m_objProgramConfigData.NaturalVentilation = 1 Then
                    VentCurtainsTabNamesList.AddRange({"CurtainOpen"})
                End If

            End If

        Else

            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("CurtainOpen", TypeOfIO.Outputs) Then

                VentCurtainsTabNamesList.AddRange({"CurtainOpen"})

            End If

        End If

        ' The two Opti types also offer the zone inlet tab.
        If m_enumControllerType = ControllerType.OptiOrganic Or m_enumControllerType = ControllerType.OptiCool Then

            VentCurtainsTabNamesList.Add("ZoneInletOpen")

        End If

        If m_objProgramConfigData.SideVentSelection = SIDE_VENT.SIDE_VENT_VARIABLE_SPEED_FANS Then

            If Not VentCurtainsTabNamesList.Contains("TunnelCurtainOpen") Then
                ' HumidityMinimum records that this tunnel curtain entry was added, for the
                ' message choice below.
                HumidityMinimum = True
                VentCurtainsTabNamesList.Add("TunnelCurtainOpen")
            End If

        End If

        ' With no candidate names, a message is set only for the two side vent modes that use
        ' variable speed fans.
        If VentCurtainsTabNamesList.Count = 0 Then

            If m_objProgramConfigData.SideVentSelection = SIDE_VENT.BOTH_CURTAINS_AND_VARIABLE_SPEED_FANS Or
               m_objProgramConfigData.SideVentSelection = SIDE_VENT.SIDE_VENT_VARIABLE_SPEED_FANS Then
                m_strVentAndCurtainsMsg = "COMMON_NoVentModeDefine"
            End If

        Else


            ' The first name with a connected output opens the table and ends the method.
            For Each strName In VentCurtainsTabNamesList

                If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected(strName, TypeOfIO.Outputs) Then

                    m_boolVentAndCurtainTableCanOpen = True
                    Exit Sub

                End If

            Next

            If m_boolVentAndCurtainTableCanOpen = False Then
                ' A tunnel curtain entry opens the table even when none of the names has a
                ' connected output.
                If VentCurtainsTabNamesList.Contains("TunnelCurtainOpen") Then

                    Me.m_boolVentAndCurtainTableCanOpen = True
                    Exit Sub

                End If
            End If

            ' This is the default message when no device is found; the count below may replace it.
            m_strVentAndCurtainsMsg = "COMMON_NoCurtainDeviceDefineLayers"

            If m_boolVentAndCurtainTableCanOpen = False Then

                ' The count picks the message. For example, InletOpen, AtticOpen and TunnelOpen (3
                ' names) give COMMON_NoInletDefine, and adding CurtainOpen (4 names) gives
                ' COMMON_NoCurtainsDefine. Other counts keep the default.
                Select Case VentCurtainsTabNamesList.Count

                    Case 3

                        m_strVentAndCurtainsMsg = "COMMON_NoInletDefine"

                    Case 4

                        If HumidityMinimum = True Then
                            m_strVentAndCurtainsMsg = "COMMON_NoTunnelInletDefine"
                        Else
                            m_strVentAndCurtainsMsg = "COMMON_NoCurtainsDefine"

                        End If

                End Select

            End If

        End If

    End Sub


#End Region

End Class
