' Binds a system-parameters table to the related controller tables it receives, builds the option
' lists its settings are shown with, and later sends those related tables to the controller.
' InitializeTable lets the base class take the related objects, then stores each one in a typed
' field chosen by its runtime type name. It then fills display lists from language strings and
' from the device groups manager's tunnel fan, exhaust fan, light and water-on-demand groups.
' TransmitData walks the same _RelatedObjects list, copying each table's structure into its array
' and sending it with the caller's Primery and offset. InitializeTable therefore has to run before
' TransmitData.
Imports PlatinumPro.cPlatinumProTable
Imports ControllerConfiguration.EnumControllerConfiguration
Imports ControllerConfiguration.clsSystemConfiguration
Imports DalnoMex
Imports DalnoMex.Utilities

Partial Public Class SystemParameters
    Inherits cPlatinumProTable


#Region "Members"


#End Region

    ''' <summary>
    ''' The base call comes first because the loop below reads _RelatedObjects straight after it.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i As Integer = 0 To _RelatedObjects.Count - 1
            ' Matching uses the simple runtime type name, so a derived type with another name is
            ' not matched and names not listed are skipped. A second object of the same type
            ' replaces the first one in its field.
            Select Case _RelatedObjects(i).GetType.Name
                Case "Sys_TemperatureCurve"
                    m_objSys_Temp_Curve = DirectCast(_RelatedObjects(i), Sys_TemperatureCurve)
                Case "Sys_RadiantHeaters"
                    m_objSys_RadiantHeaters = DirectCast(_RelatedObjects(i), Sys_RadiantHeaters)
                    ' Hands the heaters table to the temperature curve stored earlier in this
                    ' loop, so the Sys_TemperatureCurve object has to come before
                    ' Sys_RadiantHeaters in the related list.
                    m_objSys_Temp_Curve.RadiantHeatersSetPointTable = m_objSys_RadiantHeaters
                Case "Sys_VariabletHeaters"
                    m_objSys_VariabletHeaters = DirectCast(_RelatedObjects(i), Sys_VariabletHeaters)
                Case "Sys_VentilationLevels"
                    m_objSys_VentilationLevels = DirectCast(_RelatedObjects(i), Sys_VentilationLevels)
                Case "Sys_ByWeightMinMaxLevel"
                    m_objSys_VentilationLevelsByWeight = DirectCast(_RelatedObjects(i), Sys_ByWeightMinMaxLevel)
                Case "Sys_StirFan"
                    m_objSys_StirFan = DirectCast(_RelatedObjects(i), Sys_StirFan)
                Case "Sys_StaticPressure"
                    m_objSys_StaticPressure = DirectCast(_RelatedObjects(i), Sys_StaticPressure)
                Case "Sys_CoolPad"
                    m_objSys_CoolPad = DirectCast(_RelatedObjects(i), Sys_CoolPad)
                Case "Sys_Foggers"
                    m_objSys_Foggers = DirectCast(_RelatedObjects(i), Sys_Foggers)
                Case "Sys_Humidity"
                    m_objSys_Humidity = _RelatedObjects(i)
                Case "Sys_Humidity_STD"
                    m_objSysHumidity_STD = DirectCast(_RelatedObjects(i), Sys_Humidity_STD)
                Case "Sys_SoftMinMaxLevel"
                    m_objSys_SoftMinMaxLevel = DirectCast(_RelatedObjects(i), Sys_SoftMinMaxLevel)
                Case "Sys_VentAndCurtainLevels"
                    m_objSys_VentAndCurtainLevels = DirectCast(_RelatedObjects(i), Sys_VentAndCurtainLevels)
                Case "Sys_VentAndCurtainLevelsNew"
                    m_objSys_VentAndCurtainLevelsNew = DirectCast(_RelatedObjects(i), Sys_VentAndCurtainLevelsNew)
                Case "Sys_VentAndCurtainLevelsTableVer5"
                    m_objSys_VentAndCurtainLevelsTableVer5 = DirectCast(_RelatedObjects(i), Sys_VentAndCurtainLevelsTableVer5)
                Case "Sys_VentAndCurtainLevelsTableVer7"
                    m_objSys_VentAndCurtainLevelsTableVer7 = DirectCast(_RelatedObjects(i), Sys_VentAndCurtainLevelsTableVer7)
                Case "Sys_Light"
                    m_objSys_Light = DirectCast(_RelatedObjects(i), Sys_Light)
                Case "FeedQuantityUpdate"
                    m_objFeedQuantityUpdate = DirectCast(_RelatedObjects(i), FeedQuantityUpdate)
                Case "ActiveSilo"
                    m_objActiveSilo = DirectCast(_RelatedObjects(i), ActiveSilo)
                Case "Sys_EmergencySet"
                    m_objSys_EmergencySet = DirectCast(_RelatedObjects(i), Sys_EmergencySet)
                Case "Sys_Alarm_Setting"
                    m_objSys_Alarm_Setting = DirectCast(_RelatedObjects(i), Sys_Alarm_Setting)
                Case "Sys_CO2"
                    m_objSys_CO2 = _RelatedObjects(i)
                Case "Sys_CO2_STD"
                    m_objSys_CO2_STD = DirectCast(_RelatedObjects(i), Sys_CO2_STD)
                Case "Sys_WaterAndFeed"
                    m_objSys_WaterAndFeed = DirectCast(_RelatedObjects(i), Sys_WaterAndFeed)
                Case "Sys_WaterAndFeed_Breeder"
                    m_objSys_WaterAndFeed_Bre = DirectCast(_RelatedObjects(i), Sys_WaterAndFeed_Breeder)
                Case "Sys_WaterAndFeed_BreederNew"
                    m_objSys_WaterAndFeed_Bre_New = DirectCast(_RelatedObjects(i), Sys_WaterAndFeed_BreederNew)
                Case "Sys_NaturalProgram"
                    m_objSys_NaturalProgram = DirectCast(_RelatedObjects(i), Sys_NaturalProgram)
                Case "Sys_NewFeedInventory"
                    ' The Sys_NewFeedInventory table is held in m_objFeedQuantity, which is a
                    ' different field from m_objFeedQuantityUpdate.
                    m_objFeedQuantity = DirectCast(_RelatedObjects(i), Sys_NewFeedInventory)
                Case "Sys_FloorHeater"
                    m_objSysFloorHeater = DirectCast(_RelatedObjects(i), Sys_FloorHeater)
                Case "Sys_CycleHeaters"
                    m_objSysCycleHeater = DirectCast(_RelatedObjects(i), Sys_CycleHeaters)
                Case "Sys_CurtainCalibration"
                    m_objSysCurtainCalibration = DirectCast(_RelatedObjects(i), Sys_CurtainCalibration)
                Case "Sys_WaterOnDemand"
                    m_objSysWaterOnDemand = DirectCast(_RelatedObjects(i), Sys_WaterOnDemand)
                Case "Sys_STDFoggers"
                    m_objSys_STDFoggers = DirectCast(_RelatedObjects(i), Sys_STDFoggers)
                Case "Sys_STDVar_Speed"
                    m_objSys_STDVar_Speed = DirectCast(_RelatedObjects(i), Sys_STDVar_Speed)
                Case "Sys_STD_Curtain"
                    m_objSysSTD_Curtain = DirectCast(_RelatedObjects(i), Sys_STD_Curtain)
                Case "Sys_Ammonia_Pre"
                    m_objSys_Ammonia_Pre = DirectCast(_RelatedObjects(i), Sys_Ammonia_Pre)
                Case "Sys_Ammonia_STD"
                    m_objSys_Ammonia_STD = DirectCast(_RelatedObjects(i), Sys_Ammonia_STD)
            End Select

        Next
        ' Starts the active feeder choices as Both, bin 1 and bin 2; the four-silo case further
        ' down extends this list.
        m_strListActiveFeeder.AddRange(New String() {Language.Item("PP_Both"), Language.Item("PP_ActiveFeedBin") & "1", _
                                                           Language.Item("PP_ActiveFeedBin") & "2"})
        ' Index 0 of both lists is "NONE". For example, three tunnel fans give "NONE", "<group
        ' name> 1", "<group name> 2" and "<group name> 3".
        m_strListTunnel.Add("NONE")
        m_strListAttic_Stop_Fan.Add("NONE")
        ' The count comes from MaxDevicesInGroup, so the labels below number positions 1 to N, not
        ' actual device numbers.
        Dim intNumberOfTunnelFans As Integer = m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelFan", TypeOfIO.Output)
        For i As Integer = 1 To intNumberOfTunnelFans
            m_strListTunnel.Add(m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", TypeOfIO.Output) & " " & i)
            m_strListAttic_Stop_Fan.Add(m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", TypeOfIO.Output) & " " & i)
        Next
        'Light device names (up to 8) for vent and Curtain Levels by temperature.
        'Options: level0 = "NONE', Level8 = "100%"
        m_strListLight.Add("NONE")
        ' Same pattern as the tunnel list: five lights give six entries, "NONE" plus "<group name>
        ' 1" to "<group name> 5".
        Dim intNumberOfLights As Integer = m_objDevicesGroupsManager.MaxDevicesInGroup("Light", TypeOfIO.Output)
        For i As Integer = 1 To intNumberOfLights
            m_strListLight.Add(m_objDevicesGroupsManager.GroupNameForDisplay("Light", TypeOfIO.Output) & " " & i)
        Next


        ' These lists are appended to without being cleared first, unlike m_strListQuantityVer25
        ' and m_strListTempChoice below, so their entries add up if InitializeTable runs twice on
        ' one instance.
        m_strListQuantity.Add("NO")
        m_strListQuantity.Add("YES")
        ' Cleared before filling, so this list always ends with exactly the three SetWaterFeed
        ' entries, in key order 0, 1, 2.
        m_strListQuantityVer25.Clear()
        m_strListQuantityVer25.Add(Language.Item("LangKey_SetWaterFeed0"))
        m_strListQuantityVer25.Add(Language.Item("LangKey_SetWaterFeed1"))
        m_strListQuantityVer25.Add(Language.Item("LangKey_SetWaterFeed2"))
        m_strVentLevel.Add("NO")
        m_strVentLevel.Add("YES")

        m_strListTempChoice.Clear()
        m_strListTempChoice.AddRange(New String() {Language.Item("PP_AVG"), Language.Item("PP_ATTIC")})
        m_strListSTDStir.Clear()
        m_strListSTDStir.Add(Language.Item("HK_FeedScaleOffOn0"))
        m_strListSTDStir.Add(Language.Item("HK_FeedScaleOffOn1"))

        m_strList_SysHumTreatmentSTD.Add("NO")
        m_strList_SysHumTreatmentSTD.Add("YES")

        ' Uses the FeedQuantityUpdate table stored by the loop above, so that table has to be
        ' among the related objects.
        m_objFeedQuantityUpdate.SetNumberOfSilos = m_intNumberOfSilos

        ' Only a count of exactly 4 changes the feeder list. For example, with 2 or 3 silos it
        ' stays Both, bin 1, bin 2; with 4 it becomes ALL, bin 1, bin 2, bin 3, bin 4.
        If m_intNumberOfSilos = 4 Then
            m_strListActiveFeeder.AddRange(New String() {Language.Item("PP_ActiveFeedBin") & "3", _
                                                               Language.Item("PP_ActiveFeedBin") & "4"})
            ' Replaces the first entry in place, so the list keeps five entries and "ALL" takes
            ' the place of "Both" at index 0.
            m_strListActiveFeeder(0) = Language.Item("PP_ALL")
        End If

        m_strListZoneInletOperationMode.AddRange(New String() {Language.Item("ZoneInletOperationMode_ByPressure"), Language.Item("ZoneInletOperationMode_ByPosition")})
        ' Order sets the positions: OUT is 0, INSIDE is 1 and ATTIC is 2.
        m_listStrInOutAtticText.Add("OUT")
        m_listStrInOutAtticText.Add("INSIDE")
        m_listStrInOutAtticText.Add("ATTIC")


        ' Uses the newer language keys "PP_VarHeatMode0" & "PP_VarHeatMode1":
        ' "OFF" = 0 and "ON" = 1
        m_strListVarHeatMode.Add(Language.Item("PP_VarHeatMode0"))
        m_strListVarHeatMode.Add(Language.Item("PP_VarHeatMode1"))
        ' Floor heat uses the same two language keys as the variable heater mode, so both lists
        ' show identical OFF/ON text.
        m_strListFloorHeat.Add(Language.Item("PP_VarHeatMode0"))
        m_strListFloorHeat.Add(Language.Item("PP_VarHeatMode1"))
        ' Minimum vent percentage based on anomaly
        m_strListVentPress.Add(Language.Item("PP_Min_Vent_Press_Combo0"))
        m_strListVentPress.Add(Language.Item("PP_Min_Vent_Press_Combo1"))

        ' Each yes/no style list here puts key 0 at index 0 and key 1 at index 1.
        m_strList_SysNaturalProgram.Add(Language.Item("PP_Yes_No0"))
        m_strList_SysNaturalProgram.Add(Language.Item("PP_Yes_No1"))

        m_strList_SysEnableRotation.Add(Language.Item("PP_Yes_No0"))
        m_strList_SysEnableRotation.Add(Language.Item("PP_Yes_No1"))

        m_strList_SysTunnelAsNatural.AddRange(New String() {Language.Item("PP_Yes_No0"), Language.Item("PP_Yes_No1")})
        m_strList_SysStop_Run.AddRange(New String() {Language.Item("PP_Stop_Run0"), Language.Item("PP_Stop_Run1")})
        ' Show Device Names available for Fans (exhaust and tunnel)
        ' Do not add fans to list if more than one fan has same number. In update v - 2.7 move this part to initialize
        m_listFans.Clear()
        m_listTunnelFan.Clear()
        ' Each fan list is keyed by device ID with its display text, and the NONE_DEVICE_ID entry
        ' goes in before any fan.
        m_listFans.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, Language.Item("PP_NONE"))
        m_listTunnelFan.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, Language.Item("PP_NONE"))
        ' The returned IDs are copied into a new list before the loop indexes them.
        Dim fanIDsList As List(Of Integer) = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", TypeOfIO.Output, True))
        For i As Integer = 0 To fanIDsList.Count - 1
            ' The label uses the device's own number, not the loop position. For example, a tunnel
            ' fan with ID 12 and number 2 is stored under key 12 as "<group name> 2".
            m_listFans.Add(fanIDsList(i), m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", TypeOfIO.Output) & " " & m_objDevicesGroupsManager.DeviceNumber(fanIDsList(i)))
            m_listTunnelFan.Add(fanIDsList(i), m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", TypeOfIO.Output) & " " & m_objDevicesGroupsManager.DeviceNumber(fanIDsList(i)))
        Next
        ' Exhaust fans are added after the tunnel fans, so m_listFans and m_listTunnelFan end up
        ' with the same entries in the same order.
        Dim exhaustFanIDsList As List(Of Integer) = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", TypeOfIO.Output, True))
        For i As Integer = 0 To exhaustFanIDsList.Count - 1
            m_listFans.Add(exhaustFanIDsList(i), m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", TypeOfIO.Output) & " " & m_objDevicesGroupsManager.DeviceNumber(exhaustFanIDsList(i)))
            m_listTunnelFan.Add(exhaustFanIDsList(i), m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", TypeOfIO.Output) & " " & m_objDevicesGroupsManager.DeviceNumber(exhaustFanIDsList(i)))
        Next
        ' The water-on-demand list is rebuilt only when the memory version is 11 or higher;
        ' otherwise it keeps whatever it held before.
        If m_intMemoryVersion >= 11 Then
            m_listWOD.Clear()
            Dim WODIDsList As List(Of Integer) = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("WaterOnDemand", TypeOfIO.Output, True))
            m_listWOD.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, Language.Item("PP_NONE"))
            ' Devices are listed only when at least one group member is connected on a valves
            ' card; otherwise the list holds just the NONE entry.
            If m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("WaterOnDemand", TypeOfIO.Output, CARD_KIND.VALVES_CARD) Then
                For i As Integer = 0 To WODIDsList.Count - 1
                    ' This label uses the GroupNameForDisplay overload that takes CARD_KIND, not
                    ' TypeOfIO as the fan labels do.
                    m_listWOD.Add(WODIDsList(i), m_objDevicesGroupsManager.GroupNameForDisplay("WaterOnDemand", CARD_KIND.VALVES_CARD) & " " & m_objDevicesGroupsManager.DeviceNumber(WODIDsList(i)))
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends every related table with the same Primery and offset in list order, continuing past
    ''' tables that fail.
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        ' Cleared at the start of every pass; nothing later in this method sets it again.
        m_boolUpdateSilo = False
        ' Starts True, and only the Catch branch below sets it to False.
        Dim boolResult As Boolean = True
        'Table 18: exception "Value out of range".
        'We need evaluate FeedQuantityUpdate has last since table18(FeedQuantityUpdate)= 60 value.  
        'Exception throws when SDSPaletteUC transmiting TA _11719 and the reason: The set point changed in the silo code (which is in the silo interface). Only when we change a set point of a silo, we update FeedQuantityUpdate.
        'and then updating FeedQuantity with SetNumberOfSilos = 4 in the sys_Param.cvs = 62 value to Silo class and again to FeedQuantityUpdate.
        For Each objTable As SolnoLio.cTable In _RelatedObjects
            ' Each table gets its own Try so one failing table does not stop the others;
            ' exceptions are logged to the error file and make the function return False.
            Try
                ' Runs before the transmit so each table sends its current values (packed as
                ' Sys_TemperatureCurve packs its heaters; ToMemory, the direction AirWeightConvertor
                ' takes into a structure, read the controller's bytes back over the edits).
                objTable.CopyData(DalnoMex.DataDirection.StructToArr)
                ' FeedQuantityUpdate still gets CopyData above but is never transmitted here; the
                ' test compares type names as strings.
                If objTable.GetType.Name <> "FeedQuantityUpdate" Then
                    If objTable.TransmitData(Primery, offset) = False Then
                        WriteErrorToFile("SystemParameters", "TransmitData", Primery, 0, "Failed To Transmit table: " & objTable.GetType.Name, 0, False, "", False)
                    End If
                End If
            Catch ex As Exception
                ' The log line carries the table's type name and the exception message, so a
                ' maintainer can tell which table threw.
                WriteErrorToFile("SystemParameters", "TransmitData", Primery, 0, "Exception in table: " & objTable.GetType.Name & " - " & ex.Message, 0, False, "", False)
                boolResult = False
            End Try
        Next
        ' Returns True when a table's TransmitData returned False, so such failures cannot be
        ' detected from the result; an exception in any table returns False.
        Return boolResult
    End Function

End Class
