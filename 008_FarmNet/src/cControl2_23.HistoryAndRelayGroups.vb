' Chooses and opens the table objects a cControl2_23 controller shows for its history, test,
' service and install menu keys, and answers the relay-layout questions some of those choices
' depend on. Each menu method maps a text key to a new table object and sometimes adds companion
' objects to _TableRelatedObjectList. Some keys are refused with a message when the controller
' version, vent mode or relay layout does not allow them. CheckRelayGroupExisiting and
' VentAndCurtainsLevelBL both test relays against _RelaysLayout through
' DalnoMex.Utilities.RelayExist. The first gates the feeders and drinkers table; the second leaves
' a can-open flag and a language key for the vent and curtains table. GetRelayLanguageString turns
' a numeric relay code into display text from the relay language list.
Imports Ralsator
Imports DalnoMex
Imports SolnoLio

Partial Public Class cControl2_23
    Inherits BasePlatinumController

#Region "Declarations"


#End Region

#Region "Functions"
#Region "Functions--Abstract"

#Region "SetReferenceToHistoryCommand"
    ''' <summary>
    ''' Builds the history table for the key, then initializes it, passes it the current controller
    ''' table index and the logging flag, starts reading and shows it. A key that matches no case
    ''' leaves _TableObj as it was passed in, and that object still goes through every step after
    ''' the Select.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Temperature"
                _TableObj = New NewHistoryTemperature
            Case "Humidity"
                _TableObj = New NewHistoryHumidity
            Case "Water"
                _TableObj = New NewHistoryWater
                ' Water and feed history each carry a Time object as a companion in the
                ' related-object list.
                _TableRelatedObjectList.Add(New Time)
            Case "Feed"
                _TableObj = New NewHistoryFeed
                _TableRelatedObjectList.Add(New Time)
            Case "Mortality"
                _TableObj = New NewHistoryMortality
            Case "Heaters"
                _TableObj = New NewHistoryHeaters
            Case "Radiant Heaters"
                _TableObj = New NewHistoryRadiant
            Case "Alarms"
                _TableObj = New NewHistoryAlarm
            Case "Table Of Events"
                _TableObj = New NewHistoryEvent
            Case "History View"
                _TableObj = New NewHistoryView
                ' HistoryViewItemsDefinition is only a companion here, but it is the main table
                ' for the History Setup key, whose own companion is HistoryViewIndex.
                _TableRelatedObjectList.Add(New HistoryViewItemsDefinition)
            Case "History Setup"
                _TableObj = New HistoryViewItemsDefinition
                _TableRelatedObjectList.Add(New HistoryViewIndex)
            Case "Scale History"
                _TableObj = New NewScaleHistory
                ' Companions are added in a fixed order: Scale2Male1Data first, the female and
                ' male scale data only in Scale2FemaleMale mode, and CommonScaleData last.
                _TableRelatedObjectList.Add(New Scale2Male1Data)

                If m_objTablesConfigurator.ScaleMode = ScaleMode.Scale2FemaleMale Then
                    _TableRelatedObjectList.Add(New Female2ScaleData())
                    _TableRelatedObjectList.Add(New Male2ScaleData())
                End If
                _TableRelatedObjectList.Add(New CommonScaleData)
        End Select

        ' Initialization comes before the history settings below. StartReadProcess runs only after
        ' the index and the log flag are set, so the read uses them.
        InitializeRequestedTableObject(_TableObj, m_strRequestedTableMultiLanguageName)

        CType(_TableObj, SolnoLio.cHistoryTable).CurrentControllerTableIndex = m_intRequestedControlleHistoryTableCurrentIndex
        CType(_TableObj, SolnoLio.cHistoryTable).LogReadHistory = m_boolLogReadHistory
        CType(_TableObj, SolnoLio.cHistoryTable).StartReadProcess()
        PrepareToShowTable()
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Maps a test-menu key to a test table in TableObj. Refused keys show an information message
    ''' and leave TableObj untouched, and unmatched keys do nothing. The two relay keys call
    ''' LoadRelayTest instead of setting TableObj and differ only in its second argument.
    ''' </summary>
    Protected Overridable Sub TestMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Switches And Relays"
                Me.LoadRelayTest(False, False)
            Case "Relays Extension"
                ' The extension test opens only when _RelayExtensionExist is set. Otherwise the
                ' two language lines are shown on separate lines and the method returns.
                If Not _RelayExtensionExist Then

                    MessageBox.Show(CStr(m_objLanguageControl.Item("PP_Extension_Msg0") & vbCrLf & m_objLanguageControl.Item("PP_Extension_Msg1")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    Me.LoadRelayTest(False, True)
                End If
            Case "Analog Sensors"
                TableObj = New AnalogSensorsTest
            Case "Digital Sensors"
                TableObj = New DigitalSensorsTest
            Case "Static Pressure"
                TableObj = New PressureTest
            Case "Hardware Checklist"
                ' Controllers 301 and up read the hardware checklist from a single PCI_Info table.
                ' Older ones combine InputChannel with six card and status companions.
                If m_boolControllerVersion301AndUp Then
                    TableObj = New PCI_Info
                Else
                    TableObj = New InputChannel
                    _TableRelatedObjectList.Add(New AlarmStatus)
                    _TableRelatedObjectList.Add(New DigitalCard)
                    _TableRelatedObjectList.Add(New PressureTest)
                    _TableRelatedObjectList.Add(New AlarmCards)
                    _TableRelatedObjectList.Add(New RelayCards)
                    _TableRelatedObjectList.Add(New SwitchCards)
                End If

            Case "Emergency Status"

                ' Opens only when at least one emergency card slot location is configured.
                If m_objTablesConfigurator.EmergencyCardSlotLocation.Count > 0 Then

                    If m_boolControllerVersion301AndUp Then
                        TableObj = New EmergencyStatus()
                    Else

                        TableObj = New EmergencyStatus
                    End If
                Else
                    MessageBox.Show(CStr(m_objLanguageControl("Emergency_Card_Not_Exist")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "Version"
                ' On controllers 301 and up this key is refused with a fixed English message.
                ' Older ones show VersionsDisplay with version, run-time and switch card
                ' companions.
                If m_boolControllerVersion301AndUp Then
                    MessageBox.Show("This Table is currently not supported", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    TableObj = New VersionsDisplay
                    _TableRelatedObjectList.Add(New LpcVersion)
                    _TableRelatedObjectList.Add(New TestVersion)
                    _TableRelatedObjectList.Add(New DayRunTime)
                    _TableRelatedObjectList.Add(New MinuteRunTime)
                    _TableRelatedObjectList.Add(New SwitchCards)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Maps a service-menu key to a calibration or setup table in TableObj; keys that match nothing
    ''' leave it unchanged.
    ''' </summary>
    Protected Overridable Sub ServiceMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Temperature Calibration"
                If m_boolControllerVersion301AndUp Then
                    TableObj = New TempCalibrationVersion3
                Else
                    TableObj = New TempCalibrationVersion6
                End If

            Case "Humidity Calibration"
                TableObj = New HumidityFactor
                _TableRelatedObjectList.Add(New HumidityReading)
            Case "Feed Calibration"
                TableObj = New FeedCalibration
            Case "Water Calibration"
                TableObj = New WaterCalibration
            Case "Set Plug Interface"
                TableObj = New GoldPlug
            Case "Nipple Flushing"
                TableObj = New NippleFlush
            Case "Feeders And Drinkers"
                ' This table requires CheckRelayGroupExisiting to report the Fan group as
                ' existing. Otherwise the language message is shown with each $ turned into a line
                ' break.
                If Me.CheckRelayGroupExisiting(RelayGruop.Fan) = RelayGroupExistingStatus.Exist Then
                    TableObj = New FeederAndDrinkers
                Else
                    MessageBox.Show(m_objLanguageControl("Feeder_Drinker_Relay_Define_Msg").ToString.Replace("$", vbCrLf).Trim, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Maps an install-menu key to a setup table in TableObj. Refused keys show the Precision_Msg
    ''' text and return without changing it.
    ''' </summary>
    Protected Overridable Sub InstallMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Setup"
                TableObj = New Setup
                _TableRelatedObjectList.Add(New PressureCardFailedFlag())
            Case "Relay Layout"

                If m_boolControllerVersion301AndUp Then
                    TableObj = New RelayLayout_PCI
                Else

                    TableObj = New RelayLayout
                    _TableRelatedObjectList.Add(New SwitchCards)
                End If

            Case "Analog Sensors"
                TableObj = New AnalogSensors
            Case "Digital Sensors"
                TableObj = New DigitalSensors
            Case "Analog Output"
                TableObj = New AnalogOutput
            Case "Curtain Setup"
                TableObj = New CurtainSetup
            Case "Temp Definition"
                TableObj = New TempDefinition
            Case "Fans Air Capacity"
                ' Opens in relay vent mode or on a PP223 version; Or evaluates both sides.
                If m_enumVentMode = VentMode.Relay Or IsPP223Version Then
                    TableObj = New FanAirCapacity
                Else
                    MessageBox.Show(m_objLanguageControl("Precision_Msg") & " !", My.Application.Info.ProductName)
                    Exit Sub
                End If
            Case "House Dimensions"
                ' Opens in relay vent mode or on controllers below 301, and the table is handed
                ' the main form.
                If m_enumVentMode = VentMode.Relay Or Not m_boolControllerVersion301AndUp Then
                    TableObj = New HouseDimensions
                    CType(TableObj, HouseDimensions).SetForm = mfrmMain
                Else
                    MessageBox.Show(m_objLanguageControl("Precision_Msg") & " !", My.Application.Info.ProductName)
                    Exit Sub
                End If


            Case "Communication"
                TableObj = New Serial
        End Select
    End Sub

    ''' <summary>
    ''' Reports whether a relay group is present in _RelaysLayout. Fan needs both the high and low
    ''' relay of one fan. GENERIC needs any of GENERIC_1 to GENERIC_16. FAN_DIRECTIONAL counts the
    ''' relays in its range. For every group that does not return early, either listed analog output
    ''' adds one, and any count above zero means Exist.
    ''' </summary>
    Protected Overrides Function CheckRelayGroupExisiting(ByVal Relay_Group As RelayGruop) As RelayGroupExistingStatus

        Dim FoundCount As Integer = 0
        Dim I As Integer
        Dim J As Integer

        Select Case Relay_Group
            Case Is = RelayGruop.Fan

                Dim FanRelays(2, 1) As Ralsator.modConsts.Relays

                FanRelays(0, 0) = Ralsator.modConsts.Relays.FAN_1_HI
                FanRelays(0, 1) = Ralsator.modConsts.Relays.FAN_1_LO
                FanRelays(1, 0) = Ralsator.modConsts.Relays.FAN_2_HI
                FanRelays(1, 1) = Ralsator.modConsts.Relays.FAN_2_LO
                FanRelays(2, 0) = Ralsator.modConsts.Relays.FAN_3_HI
                FanRelays(2, 1) = Ralsator.modConsts.Relays.FAN_3_LO
                For I = 0 To 2
                    ' FoundCount is reset for each fan, so single relays from different fans never
                    ' add up to two. After the loop it still holds the third fan's count, which
                    ' carries into the shared check below.
                    FoundCount = 0
                    For J = 0 To 1
                        If DalnoMex.Utilities.RelayExist(_RelaysLayout, FanRelays(I, J)) Then
                            FoundCount += 1
                        End If
                    Next J

                    If FoundCount = 2 Then
                        Return RelayGroupExistingStatus.Exist
                    End If
                Next I


            Case Is = RelayGruop.FAN_DIRECTIONAL
                ' Covers every enum value from FAN_DIRECTIONAL_Start to FAN_DIRECTIONAL_End
                ' inclusive, then falls through to the shared check.
                For CurrentRelay As Ralsator.modConsts.Relays = Ralsator.modConsts.Relays.FAN_DIRECTIONAL_Start To Ralsator.modConsts.Relays.FAN_DIRECTIONAL_End
                    If DalnoMex.Utilities.RelayExist(_RelaysLayout, CurrentRelay) Then
                        FoundCount += 1
                    End If
                Next CurrentRelay

            Case Is = RelayGruop.GENERIC
                For CurrentRelay As Ralsator.modConsts.Relays = Ralsator.modConsts.Relays.GENERIC_1 To Ralsator.modConsts.Relays.GENERIC_16
                    If DalnoMex.Utilities.RelayExist(_RelaysLayout, CurrentRelay) Then
                        Return RelayGroupExistingStatus.Exist
                    End If
                Next CurrentRelay


        End Select

        ' Reached by every group that did not return early, including values with no case above.
        If Me.AnalogOutputExist(New Ralsator.modConsts.Analog_Outputs() {Ralsator.modConsts.Analog_Outputs.HEATER_PERCENTAGE_VENT}) Or Me.AnalogOutputExist(New Ralsator.modConsts.Analog_Outputs() {Ralsator.modConsts.Analog_Outputs.EZ_TUNNEL_STAGE_A_A_O}) _
            Then
            FoundCount += 1
        End If

        If FoundCount > 0 Then
            Return RelayGroupExistingStatus.Exist
        Else
            Return RelayGroupExistingStatus.NotExist
        End If
    End Function

#Region "GetRelayLanguageString"
    ''' <summary>
    ''' Looks up a relay's display text in m_objRelaysLanguage by a key built from its code. Codes
    ''' below 173 use RelayCode_ plus the Relays enum name. Codes 173 to 220 map to numbered
    ''' AS_RELAY keys, and 252 to 255 map to fixed keys.
    ''' </summary>
    Protected Overridable Function GetRelayLanguageString(RelayCode As Integer) As String

        Dim Switch_Relay_code As Ralsator.modConsts.Relays
        Dim RelayString As String
        If RelayCode < 173 Then
            Switch_Relay_code = CType(RelayCode, Ralsator.modConsts.Relays)
            RelayString = CStr(m_objRelaysLanguage.Item("RelayCode_" & Switch_Relay_code.ToString))
        ElseIf RelayCode <= 220 Then
            ' The offset numbers these from 1: code 173 gives RelayCode_AS_RELAY_1, and 220 gives
            ' RelayCode_AS_RELAY_48.
            RelayString = CStr(m_objRelaysLanguage.Item("RelayCode_AS_RELAY_" & CStr(RelayCode - 173 + 1)))
        ElseIf RelayCode > 220 Then
            Select Case RelayCode
                ' Codes 252 and 253 both resolve to the natural-ventilation key.
                Case Is = 252, 253 ' Natural
                    RelayString = "RelayCode_NATURAL"
                Case Is = 254 ' Tunnel
                    RelayString = "RelayCode_TUNNEL"
                Case Is = 255
                    RelayString = "RelayCode_SET_TEMPERATURE"
            End Select
            RelayString = CStr(m_objRelaysLanguage.Item(RelayString))
        End If
        Return RelayString
    End Function
#End Region


    ''' <summary>
    ''' Decides whether the vent and curtains table can open, and which language key
    ''' m_strVentAndCurtainsMsg holds, from the enabled ventilation modes and the relays present in
    ''' _RelaysLayout.
    ''' </summary>
    Protected Overrides Sub VentAndCurtainsLevelBL()

        ' Reset first so that a result from an earlier layout does not survive.
        m_boolVentAndCurtainTableCanOpen = False
        Dim VentAndCurtainRelayList As New List(Of Ralsator.modConsts.Relays)

        ' The list sizes matter below: minimum ventilation adds three relays, natural ventilation
        ' four and tunnel one.
        If m_objTablesConfigurator.MinimumVentilation = YES_NO.YES Then
            VentAndCurtainRelayList.AddRange({Ralsator.modConsts.Relays.INLET_OP, Ralsator.modConsts.Relays.INLET_OP_2, Ralsator.modConsts.Relays.MIN_VENT_ZONE_3})
        End If

        If m_objTablesConfigurator.NaturalVentilation = YES_NO.YES Then
            VentAndCurtainRelayList.AddRange({Ralsator.modConsts.Relays.CURT1_Op, Ralsator.modConsts.Relays.CURT1_Cl, Ralsator.modConsts.Relays.CURT2_Op, Ralsator.modConsts.Relays.CURT2_Cl})
        End If

        If m_objTablesConfigurator.TunnelVentilation = YES_NO.YES Then
            VentAndCurtainRelayList.AddRange({Ralsator.modConsts.Relays.TUNNEL_OP})
        End If

        ' Side vent also uses TUNNEL_OP. The Contains check keeps it from being listed twice, so
        ' tunnel and side vent together still add only one entry.
        If m_enumSideVentSelection = SIDE_VENT.YES And Not VentAndCurtainRelayList.Contains(Ralsator.modConsts.Relays.TUNNEL_OP) Then
            VentAndCurtainRelayList.AddRange({Ralsator.modConsts.Relays.TUNNEL_OP})
        End If

        ' With no modes enabled and side vent set to NO, the message reports that no vent mode is
        ' defined. Any other side-vent value returns and leaves the message as it was.
        If VentAndCurtainRelayList.Count = 0 Then
            If m_enumSideVentSelection = SIDE_VENT.NO Then
                m_strVentAndCurtainsMsg = "COMMON_NoVentModeDefine"
            Else
                Exit Sub
            End If
        Else

            ' The table can open as soon as one listed relay exists in the layout.
            For Each currentR As Ralsator.modConsts.Relays In VentAndCurtainRelayList
                If DalnoMex.Utilities.RelayExist(_RelaysLayout, currentR) Then
                    m_boolVentAndCurtainTableCanOpen = True
                    Exit For
                End If
            Next
            ' This default stays when the table can open, and also for list sizes not matched
            ' below, such as 5 or 8.
            m_strVentAndCurtainsMsg = "COMMON_NoCurtainDeviceDefine"
            If Not m_boolVentAndCurtainTableCanOpen Then
                ' The count identifies the enabled modes. 1 is tunnel or side vent alone, and 3 is
                ' minimum ventilation alone. 4 is either minimum ventilation plus a tunnel entry
                ' or natural ventilation alone, told apart by TUNNEL_OP. For example, minimum and
                ' tunnel give INLET_OP, INLET_OP_2, MIN_VENT_ZONE_3 and TUNNEL_OP, so the key is
                ' COMMON_NoTunnelInletDefine.
                Select Case CShort(VentAndCurtainRelayList.Count)
                    Case Is = 1
                        m_strVentAndCurtainsMsg = "COMMON_NoTunnelDefine"
                    Case Is = 3
                        m_strVentAndCurtainsMsg = "COMMON_NoInletDefine"
                    Case Is = 4
                        If VentAndCurtainRelayList.Contains(Ralsator.modConsts.Relays.TUNNEL_OP) Then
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
