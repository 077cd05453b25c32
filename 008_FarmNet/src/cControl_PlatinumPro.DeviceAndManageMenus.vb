' Decides which extra tables accompany a requested Platinum controller table, and whether that
' table may open at all. The two SetSystemParametersRelaytedTable methods append table objects to
' the shared _TableRelatedObjectList, chosen by m_intControllerMemoryVersion and
' m_enumControllerType. Both reach VentAndCurtainLevelsTable to choose a curtain table version.
' DeviceMenu and ManageMenu take the requested key by reference and switch on it. Each branch then
' adds related tables, swaps TableObj for another table from m_objTablesFactory, or sets TableObj
' to Nothing and shows a localized message. ManageMenu reads TableObj's type name, so TableObj
' must already be set when it runs.
Imports PlatinumPro
Imports DalnoMex
Imports SolnoLio

Partial Public Class cControl_PlatinumPro
    Inherits BasePlatinumController

#Region "Declaration"
#End Region




    ''' <summary>
    ''' Appends to _TableRelatedObjectList without clearing it, so any earlier entries stay ahead of
    ''' these. The fixed array gives every version 19 tables. For example, version 9 on a
    ''' Platinum9606 then adds Sys_VentAndCurtainLevels, Sys_NewFeedInventory, Sys_NaturalProgram
    ''' and Sys_FloorHeater, for 23 in all.
    ''' </summary>
    Private Sub SetSystemParametersRelaytedTableForPRE()

        _TableRelatedObjectList.AddRange(New Object() {New ActiveSilo, New FeedQuantityUpdate, New Sys_TemperatureCurve, New Sys_RadiantHeaters, New Sys_VentilationLevels, New Sys_StirFan, New Sys_StaticPressure, New Sys_CoolPad, New Sys_Foggers, New Sys_Humidity, New Sys_SoftMinMaxLevel, New Sys_ByWeightMinMaxLevel, New Sys_Light, New Sys_EmergencySet, New Sys_Alarm_Setting, New Sys_MinimumVentAndRampingTimer, New Sys_CO2, New Sys_WaterAndFeed, New Sys_VariabletHeaters})

        ' A negative version matches no range and falls to Case Else, so it gets the newer tables.
        Select Case m_intControllerMemoryVersion

            Case 0 To 5
                _TableRelatedObjectList.Add(New Sys_VentAndCurtainLevels)

            Case 6
                _TableRelatedObjectList.Add(New Sys_VentAndCurtainLevels)
                _TableRelatedObjectList.Add(New Sys_NaturalProgram)
                _TableRelatedObjectList.Add(New Sys_NewFeedInventory)

            Case 7
                _TableRelatedObjectList.Add(New Sys_VentAndCurtainLevels)
                _TableRelatedObjectList.Add(New Sys_NewFeedInventory)

            Case 8 To 10
                _TableRelatedObjectList.Add(New Sys_VentAndCurtainLevels)
                _TableRelatedObjectList.Add(New Sys_NewFeedInventory)

                _TableRelatedObjectList.Add(New Sys_NaturalProgram)
                If m_enumControllerType = ControllerType.Platinum9606 Or m_enumControllerType = ControllerType.Platinum9608 Then
                    _TableRelatedObjectList.Add(New Sys_FloorHeater)
                End If

            ' Reached for version 11 and up (and below 0). Version 17 fails the range test below,
            ' so it skips the old levels table and gets Sys_VentAndCurtainLevelsNew after the
            ' Select instead.
            Case Else

                If (m_intControllerMemoryVersion >= 11) And (m_intControllerMemoryVersion < 17) Then
                    _TableRelatedObjectList.Add(New Sys_VentAndCurtainLevels)
                End If
                _TableRelatedObjectList.Add(New Sys_NewFeedInventory)
                _TableRelatedObjectList.Add(New Sys_NaturalProgram)
                ' Sys_FloorHeater and Sys_WaterOnDemand exclude each other. Only the 9606 and 9608
                ' models get floor heaters; every other model gets water on demand.
                If m_enumControllerType = ControllerType.Platinum9606 Or m_enumControllerType = ControllerType.Platinum9608 Then
                    _TableRelatedObjectList.Add(New Sys_FloorHeater)
                Else
                    _TableRelatedObjectList.Add(New Sys_WaterOnDemand)
                End If
                ' Every version that reaches Case Else gets cycle heaters and curtain calibration,
                ' whatever the model.
                _TableRelatedObjectList.Add(New Sys_CycleHeaters)
                _TableRelatedObjectList.Add(New Sys_CurtainCalibration)

        End Select

        ' Version 17 is the only version that gets the New vent-and-curtain table; 11 to 16 get
        ' the old one, 18 to 23 TableVer5 and 24 up TableVer7.
        If m_intControllerMemoryVersion = 17 Then
            _TableRelatedObjectList.Add(New Sys_VentAndCurtainLevelsNew)
            ' Only the 9602 and 9610 models get the breeder water and feed table at version 17.
            If (m_enumControllerType = ControllerType.Platinum9602 Or m_enumControllerType = ControllerType.Platinum9610) Then _TableRelatedObjectList.Add(New Sys_WaterAndFeed_Breeder)
        End If

        ' From 18 on, the list holds no old or New vent-and-curtain table, only the one
        ' VentAndCurtainLevelsTable picks. For example, a 9610 at version 22 gets Ver5,
        ' Sys_Ammonia_Pre and Sys_WaterAndFeed_Breeder. At 23 it gets Ver5 with
        ' Sys_WaterAndFeed_BreederNew, and at 24 Ver7 with BreederNew.
        If m_intControllerMemoryVersion >= 18 Then

            _TableRelatedObjectList.Add(VentAndCurtainLevelsTable())
            _TableRelatedObjectList.Add(New Sys_Ammonia_Pre())

            If m_enumControllerType = ControllerType.Platinum9602 Or m_enumControllerType = ControllerType.Platinum9610 Then
                If m_intControllerMemoryVersion >= 23 Then
                    _TableRelatedObjectList.Add(New Sys_WaterAndFeed_BreederNew)
                Else
                    _TableRelatedObjectList.Add(New Sys_WaterAndFeed_Breeder)
                End If
            End If

        End If


    End Sub
    ''' <summary>
    ''' The vent and curtain set point both lists give SystemParameters from memory version 18: it
    ''' shows the Ver5 curtains up to version 23 and the Ver7 ones after.
    ''' </summary>
    Private Function VentAndCurtainLevelsTable() As cTable
        ' The test is only on the version, so any value below 24 yields Ver5: 23 gives Ver5 and 24
        ' gives Ver7.
        If m_intControllerMemoryVersion >= 24 Then Return New Sys_VentAndCurtainLevelsTableVer7
        Return New Sys_VentAndCurtainLevelsTableVer5
    End Function

    ''' <summary>
    ''' Appends to the same shared list as the PRE method, but with a base set of STD tables such as
    ''' Sys_STDFoggers, Sys_STDVar_Speed and Sys_Humidity_STD in place of the PRE ones.
    ''' </summary>
    Private Sub SetSystemParametersRelaytedTableForSTD()

        _TableRelatedObjectList.AddRange(New Object() {New ActiveSilo, New FeedQuantityUpdate, New Sys_NewFeedInventory, New Sys_TemperatureCurve, New Sys_StaticPressure, New Sys_VentilationLevels, New Sys_StirFan, New Sys_RadiantHeaters, New Sys_CoolPad, New Sys_Light, New Sys_WaterAndFeed, New Sys_NewFeedInventory, New Sys_EmergencySet, New Sys_Alarm_Setting, New Sys_STDFoggers, New Sys_STDVar_Speed, New Sys_Humidity_STD})

        ' A negative version matches no range and falls to Case Else, like versions 18 and up.
        Select Case m_intControllerMemoryVersion
            Case 0 To 10
                _TableRelatedObjectList.Add(New Sys_VentAndCurtainLevels)

            Case 11 To 15

                ' From 11 on, the STD list gets cycle heaters, curtain calibration and water on
                ' demand in every branch.
                _TableRelatedObjectList.Add(New Sys_CycleHeaters)
                _TableRelatedObjectList.Add(New Sys_CurtainCalibration)
                _TableRelatedObjectList.Add(New Sys_WaterOnDemand)
                _TableRelatedObjectList.Add(New Sys_VentAndCurtainLevels)

            ' From 16 the STD list gets Sys_VentAndCurtainLevelsNew instead of the old levels
            ' table. From 18 the Case Else adds TableVer5 (TableVer7 from 24) on top of the New table.
            Case 16 To 17
                _TableRelatedObjectList.Add(New Sys_CycleHeaters)
                _TableRelatedObjectList.Add(New Sys_CurtainCalibration)
                _TableRelatedObjectList.Add(New Sys_WaterOnDemand)
                _TableRelatedObjectList.Add(New Sys_STD_Curtain)
                _TableRelatedObjectList.Add(New Sys_VentAndCurtainLevelsNew)
                ' The breeder table depends on the model: only 9602, 9610, 9606_STD and 9608_DAN
                ' get it.
                If (m_enumControllerType = ControllerType.Platinum9602 Or m_enumControllerType = ControllerType.Platinum9610 Or m_enumControllerType = ControllerType.Platinum9606_STD Or m_enumControllerType = ControllerType.Platinum9608_DAN) Then _TableRelatedObjectList.Add(New Sys_WaterAndFeed_Breeder)

            Case Else
                _TableRelatedObjectList.Add(New Sys_CycleHeaters)
                _TableRelatedObjectList.Add(New Sys_CurtainCalibration)
                _TableRelatedObjectList.Add(New Sys_WaterOnDemand)
                _TableRelatedObjectList.Add(New Sys_STD_Curtain)
                _TableRelatedObjectList.Add(New Sys_VentAndCurtainLevelsNew)

                _TableRelatedObjectList.Add(VentAndCurtainLevelsTable())

                ' This model set is the same as the one in the 16 to 17 branch.
                ' From version 23 the newer breeder table is used.
                If m_enumControllerType = ControllerType.Platinum9602 Or m_enumControllerType = ControllerType.Platinum9610 Or m_enumControllerType = ControllerType.Platinum9606_STD Or m_enumControllerType = ControllerType.Platinum9608_DAN Then
                    If m_intControllerMemoryVersion >= 23 Then
                        _TableRelatedObjectList.Add(New Sys_WaterAndFeed_BreederNew)
                    Else
                        _TableRelatedObjectList.Add(New Sys_WaterAndFeed_Breeder)
                    End If
                End If
                ' Only this branch adds the STD CO2 and ammonia tables, so versions 0 to 17 have
                ' neither.
                _TableRelatedObjectList.Add(New Sys_CO2_STD())
                _TableRelatedObjectList.Add(New Sys_Ammonia_STD())
        End Select


    End Sub

    ''' <summary>
    ''' Each branch empties RequestedTableKey. The one exception is "Feed Scale Program", which
    ''' clears it only after its model check passes. A blocked table is shown by TableObj set to
    ''' Nothing, with a localized message box. A key with no matching case is only cleared.
    ''' </summary>
    Protected Sub DeviceMenu(ByRef RequestedTableKey As String)


        Select Case RequestedTableKey

            Case "Levels Of Ventilation"

                RequestedTableKey = ""
                ' Blocked only when both the Jalbera and Vent_Speed groups report Exists. The
                ' Jalbera and speed fan tables load only when Vent_Speed reports OK.
                If (CheckRelayGroupExisiting(RelayGruop.Jalbera) = RelayGroupExistingStatus.Exists) AndAlso (CheckRelayGroupExisiting(RelayGruop.Vent_Speed) = RelayGroupExistingStatus.Exists) Then
                    TableObj = Nothing
                    MessageBox.Show(CStr(m_objLanguageControl("PP_Massage_Levels1") & vbCr & m_objLanguageControl("PP_Massage_Levels2") & vbCr & m_objLanguageControl("PP_Massage_Levels3")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    ' Only the OK status for Vent_Speed adds the Jalbera and speed fan tables. Any
                    ' other status that isn't blocked above adds neither and still lets the table
                    ' open.
                    If CheckRelayGroupExisiting(RelayGruop.Vent_Speed) = RelayGroupExistingStatus.OK Then
                        _TableRelatedObjectList.Add(New JalberaDrive)
                        _TableRelatedObjectList.Add(New SpeedFanLevels)
                    End If

                End If

            Case "Light" '(***changed on version 3)

                RequestedTableKey = ""
                If CheckRelayGroupExisiting(RelayGruop.Light_Feed) = RelayGroupExistingStatus.Exists Then
                    TableObj = Nothing
                    MessageBox.Show(CStr(m_objLanguageControl("PP_Massage_Light")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    ' The question defaults to No (Button2). Answering No replaces TableObj with
                    ' the "LightForNoFeedDays" table from the factory, made for the same selected
                    ' menu. Answering Yes keeps the requested Light table.
                    If m_objProgramConfigData.FeedCycleInCycle Then
                        If MessageBox.Show(CStr(m_objLanguageControl("PP_Massage_FeedDay")), My.Application.Info.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                            TableObj = m_objTablesFactory.CreateTable(m_strSelectedMenu, "LightForNoFeedDays")
                            Exit Sub
                        End If
                    End If
                End If

            Case "Variable Speed Fans Setting" 'fan speed

                RequestedTableKey = ""
                ' Only the Table_56 vent mode is checked; other modes never block this table. With
                ' the HF output card, both Vent_Speed and Var_Speed_High must report Exists to
                ' block. Without it, Var_Speed_High alone blocks.
                If VentMode = VentMode.Table_56 Then
                    If m_objConfigurator.CardExist(CARD_KIND.PLATINUM_PRO_VELVONO_OUT_HF) Then


                        If (CheckRelayGroupExisiting(RelayGruop.Vent_Speed) = RelayGroupExistingStatus.Exists) AndAlso (CheckRelayGroupExisiting(RelayGruop.Var_Speed_High) = RelayGroupExistingStatus.Exists) Then
                            TableObj = Nothing
                            MessageBox.Show(CStr(m_objLanguageControl("COMMON_Massage_Speed_Fan")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Else
                        If CheckRelayGroupExisiting(RelayGruop.Var_Speed_High) = RelayGroupExistingStatus.Exists Then
                            TableObj = Nothing
                            MessageBox.Show(CStr(m_objLanguageControl("COMMON_Massage_Speed_Fan")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                End If

            Case "Variable Speed Fan Levels" 'for the vent mode FM
                RequestedTableKey = ""
                ' The version here comes from m_objProgramConfigData.MemoryVersion, not
                ' m_intControllerMemoryVersion. These branches have no Exit Sub, but nothing runs
                ' after End Select, so blocking works the same way.
                If m_objProgramConfigData.MemoryVersion >= 11 Then
                    If m_objConfigurator.CardExist(CARD_KIND.PLATINUM_PRO_VELVONO_OUT_HF) Then


                        If (CheckRelayGroupExisiting(RelayGruop.Vent_Speed) = RelayGroupExistingStatus.Exists) AndAlso (CheckRelayGroupExisiting(RelayGruop.Var_Speed_High) = RelayGroupExistingStatus.Exists) Then
                            TableObj = Nothing
                            MessageBox.Show(CStr(m_objLanguageControl("COMMON_Massage_Speed_Fan")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If
                    Else
                        If CheckRelayGroupExisiting(RelayGruop.Var_Speed_High) = RelayGroupExistingStatus.Exists Then
                            TableObj = Nothing
                            MessageBox.Show(CStr(m_objLanguageControl("COMMON_Massage_Speed_Fan")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If
                    End If
                Else ' For other version check if we have inverter card
                    ' Below version 11 only the Var_Speed_Low group is checked, whatever card is
                    ' fitted.
                    If CheckRelayGroupExisiting(RelayGruop.Var_Speed_Low) = RelayGroupExistingStatus.Exists Then
                        TableObj = Nothing
                        MessageBox.Show(CStr(m_objLanguageControl("COMMON_Massage_Speed_Fan")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                End If

            Case "Water And Feed"

                RequestedTableKey = ""

                ' With FeedByQuantity 0, an existing Feed_Scale group blocks the table. The "~"
                ' marks in the message text become line breaks.
                If m_objProgramConfigData.FeedByQuantity = 0 Then

                    If CheckRelayGroupExisiting(RelayGruop.Feed_Scale) = RelayGroupExistingStatus.Exists Then

                        MessageBox.Show(m_objLanguageControl("PP_Massage_WaterAndFeed").ToString.Replace("~", vbCrLf), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TableObj = Nothing

                    End If
                End If

                ' Value 1 swaps in the "Water And Feed Quantity" table. Any value other than 0 or
                ' 1 leaves TableObj as requested.
                If m_objProgramConfigData.FeedByQuantity = 1 Then

                    TableObj = Nothing
                    TableObj = m_objTablesFactory.CreateTable(m_strSelectedMenu, "Water And Feed Quantity")
                    Exit Sub
                End If

            Case "Vent And Curtain Levels"
                RequestedTableKey = ""
                ' The flag and the message key come from elsewhere in the class. The message is
                ' looked up through Language, not m_objLanguageControl.
                If (m_boolVentAndCurtainTableCanOpen = False) Then
                    TableObj = Nothing
                    MessageBox.Show(CStr(Language(m_strVentAndCurtainsMsg)), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

            Case "Stir Fan Program"
                RequestedTableKey = ""
                ' The test here is the reverse of the other device checks. The Vent group must
                ' report OK for the table to open, with Sys_VentilationLevels added. Any other
                ' status blocks it.
                If CheckRelayGroupExisiting(RelayGruop.Vent) = RelayGroupExistingStatus.OK Then
                    _TableRelatedObjectList.Add(New Sys_VentilationLevels)
                Else
                    TableObj = Nothing
                    MessageBox.Show(CStr(m_objLanguageControl("PP_Massage_StirLevels1") & vbCr & m_objLanguageControl("PP_Massage_StirLevels2") & vbCr & m_objLanguageControl("PP_Massage_StirLevels3")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Case "Stir Fan Levels"
                RequestedTableKey = ""
                ' Same rule as "Stir Fan Program": the table opens only when the Vent group
                ' reports OK.
                If CheckRelayGroupExisiting(RelayGruop.Vent) = RelayGroupExistingStatus.OK Then
                    _TableRelatedObjectList.Add(New Sys_VentilationLevels)
                Else
                    TableObj = Nothing
                    MessageBox.Show(CStr(m_objLanguageControl("PP_Massage_StirLevels1") & vbCr & m_objLanguageControl("PP_Massage_StirLevels2") & vbCr & m_objLanguageControl("PP_Massage_StirLevels3")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Case "Emergency Setting"
                RequestedTableKey = ""
                ' Any emergency card count above zero opens the table with Sys_EmergencySet. At
                ' zero, the listed four models get the "not supported" message and every other
                ' model gets "not exist".
                If m_objConfigurator.TotalEmergencyCard > 0 Then
                    _TableRelatedObjectList.Add(New Sys_EmergencySet)
                Else

                    TableObj = Nothing
                    Select Case m_enumControllerType
                        Case ControllerType.Platinum960, ControllerType.Platinum9606_DAN, ControllerType.Platinum9607, ControllerType.Platinum9608
                            MessageBox.Show(CStr(m_objLanguageControl("Emergency_Card_Not_Support")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Case Else
                            MessageBox.Show(CStr(m_objLanguageControl("Emergency_Card_Not_Exist")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Select


                    Exit Sub
                End If
            Case "Water On Demand"

                RequestedTableKey = ""
                ' Below version 11 no check is made, so the table always opens.
                If m_objProgramConfigData.MemoryVersion >= 11 Then

                    If CheckRelayGroupExisiting(RelayGruop.Water_On_Demand_Vdimmer) = RelayGroupExistingStatus.Exists Then



                        TableObj = Nothing
                        MessageBox.Show(CStr(m_objLanguageControl("COMMON_Massage_WaterOnDemand")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If


            Case "Nest"

                RequestedTableKey = ""
                ' An existing Nest group blocks the table, with the COMMON_Massage_Cage message.
                If CheckRelayGroupExisiting(RelayGruop.Nest) = RelayGroupExistingStatus.Exists Then

                    TableObj = Nothing
                    MessageBox.Show(CStr(m_objLanguageControl("COMMON_Massage_Cage")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If


            Case "Feed Scale Program"
                'make some modification for control that not have feed scale Added on v.3
                Select Case m_enumControllerType
                    ' Only the 9602 and 9608_DAN models without AdvanceFeed are blocked. Every
                    ' other model falls through to clearing the key.
                    Case ControllerType.Platinum9602, ControllerType.Platinum9608_DAN
                        If m_objProgramConfigData.AdvanceFeed = False Then
                            TableObj = Nothing
                            MessageBox.Show(CStr(m_objLanguageControl("PP_FeedScaleTableSupport")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                End Select

                RequestedTableKey = ""

            Case Else
                RequestedTableKey = ""

        End Select

    End Sub

    ''' <summary>
    ''' Uses the same by-reference key pattern as DeviceMenu. Every branch empties the key, and most
    ''' only add related tables.
    ''' </summary>
    Protected Sub ManageMenu(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey

            Case "Feed Inventory"
                RequestedTableKey = ""
                _TableRelatedObjectList.Add(New WeekOfFlock)
                ' TableObj must not be Nothing here, or the type lookup throws. A table class
                ' whose name contains "New" gets Sys_NewFeedInventory; any other gets ActiveSilo.
                ' WeekOfFlock goes in first either way.
                If TableObj.GetType.Name.Contains("New") Then

                    _TableRelatedObjectList.Add(New Sys_NewFeedInventory)
                Else

                    _TableRelatedObjectList.Add(New ActiveSilo)
                End If





            Case "Relay Current Setting"

                RequestedTableKey = ""
                ' A card count of zero blocks the table. "#" in the message is replaced by the
                ' table's localized name.
                If m_objConfigurator.TotalCurrentSenseRelaysCard = 0 Then

                    TableObj = Nothing
                    MessageBox.Show(m_objLanguageControl("PP_CardNoIstalled").ToString.Replace("#", m_strRequestedTableMultiLanguageName), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If


            Case "Time And Date"

                RequestedTableKey = ""
                _TableRelatedObjectList.Add(New WeekOfFlock)


            Case "Alarm Setting"

                RequestedTableKey = ""
                ' Sys_Alarm_Setting is added only for memory version 3 or lower. Later versions
                ' open the table with nothing related.
                If m_intControllerMemoryVersion <= 3 Then
                    _TableRelatedObjectList.Add(New Sys_Alarm_Setting)
                End If

            Case "Growth Day And Flock"
                RequestedTableKey = ""
                _TableRelatedObjectList.Add(New FlockNum)
                _TableRelatedObjectList.Add(New NewFlock)


            Case "Bird Inventory"
                RequestedTableKey = ""
                _TableRelatedObjectList.Add(New cEmptyTable)
                ' Index 0 is the cEmptyTable just added only when the list was empty on entry.
                ' Otherwise the command is set on an earlier entry.
                _TableRelatedObjectList(0).TableCmd = 117

            Case Else
                RequestedTableKey = ""
        End Select
    End Sub

End Class
