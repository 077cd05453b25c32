' Loads a controller's configuration tables into the shared m_objTablesConfigurator and into this
' controller's own fields. Each loader follows the same steps: create a table object, call
' InitializeTable with the configurator, call ReadData for m_intControllerNumber, stop if that
' returns False, call CopyData(1), then copy the decoded fields out. Most loaders overwrite
' m_boolLoadConfigProcessSucceded, so a caller must check it after each call rather than once at
' the end. ReceiveOnce_Lite reads one combined table that fills the same fields as several
' separate loaders, then runs further readers. InitiateTablePreferences passes the gathered state
' on to the configurator.
Imports DalnoMex
Imports Velvono2_81
Imports Velvono2_16
Imports FarmNet.modConsts
Imports System.Xml.Serialization
Imports FarmNet.Support
Imports FarmNet.cControl2_8x


Partial Public Class cControl2_23
    Inherits BasePlatinumController

    ''' <summary>
    ''' This is the only loader in this file that retries ReadData, once. If both attempts fail, the
    ''' configurator keeps its previous units and vent settings.
    ''' </summary>
    Protected Sub LoadControllerSetupTable()
        Dim structSetup As Ralsator.Setup = Nothing

        'Read setup (49)

        Utilities.WriteLoggerFile("2.23 Controller", "receive_Once", 0, 0, " Get Setup Table (command 49) ", 0, False, True)
        structSetup = New Ralsator.Setup

        structSetup.InitializeTable(m_objTablesConfigurator)
        m_boolLoadConfigProcessSucceded = structSetup.ReadData(m_intControllerNumber)
        If Not m_boolLoadConfigProcessSucceded Then m_boolLoadConfigProcessSucceded = structSetup.ReadData(m_intControllerNumber)
        If Not m_boolLoadConfigProcessSucceded Then Exit Sub

        structSetup.CopyData(1)
        m_objTablesConfigurator.TemperatureUnit = structSetup.TempUnitSetup
        m_objTablesConfigurator.WeightUnit = structSetup.WeightUnitSetup
        m_objTablesConfigurator.PressureUnit = structSetup.PressUnitSetup
        ' Vent mode is stored twice, in the configurator and in m_enumVentMode. Both must stay in
        ' step, which is why ReceiveOnce_Lite sets both as well.
        m_objTablesConfigurator.VentMode = structSetup.VentMode
        m_objTablesConfigurator.LengthUnit = structSetup.LengthUnitSetup
        m_objTablesConfigurator.CapacityUnit = structSetup.CapacityUnitSetup
        m_enumVentMode = structSetup.VentMode

        m_objTablesConfigurator.GrowingZone = structSetup.GrowingZones
        m_objTablesConfigurator.NaturalVentilation = structSetup.NaturalVent
        m_objTablesConfigurator.TunnelVentilation = structSetup.Tunnel


    End Sub

    Protected Sub LoadControllerRelaysLayout()
        Dim intRelayIndex As Integer

        'Read Relay layout (50)
        Dim structRelayLayout As Ralsator.RelayLayout = Nothing

        Utilities.WriteLoggerFile("2.23 Controller", "receive_Once", 0, 0, " Get Relay layout Table (command 50) ", 0, False, True)
        structRelayLayout = New Ralsator.RelayLayout

        structRelayLayout.InitializeTable(m_objTablesConfigurator)

        ' No retry here: a single failed read leaves m_boolLoadConfigProcessSucceded False and
        ' leaves _RelaysLayout as it was.
        m_boolLoadConfigProcessSucceded = structRelayLayout.ReadData(m_intControllerNumber)
        If Not m_boolLoadConfigProcessSucceded Then Exit Sub

        structRelayLayout.CopyData(1)
        ' Relays are numbered 1 to 80, so this loop never writes element 0 of _RelaysLayout.
        For intRelayIndex = 1 To 80 'platinumMAXRelay
            _RelaysLayout(intRelayIndex) = structRelayLayout.Relay(intRelayIndex)
        Next
    End Sub

    Protected Sub LoadControllerAnalogout()
        Dim intAnalogoutIndex As Integer
        'Read Analog Output (Table 64)
        Dim structAnalogOutput As Ralsator.AnalogOutput = Nothing

        Utilities.WriteLoggerFile("2.23 Controller", "receive_Once", 0, 0, " Get Analog Output Table (command 64) ", 0, False, True)
        structAnalogOutput = New Ralsator.AnalogOutput

        structAnalogOutput.InitializeTable(m_objTablesConfigurator)


        m_boolLoadConfigProcessSucceded = structAnalogOutput.ReadData(m_intControllerNumber)
        If Not m_boolLoadConfigProcessSucceded Then Exit Sub

        structAnalogOutput.CopyData(1)


        ' The list is cleared first so that repeated reads leave exactly eight outputs, numbered 0
        ' to 7. Unlike relays, these indexes start at zero.
        m_arrayObjAnalogOutput.Clear()
        For intAnalogoutIndex = 0 To 7
            m_arrayObjAnalogOutput.Add(structAnalogOutput.AnalogOut(intAnalogoutIndex))
        Next

        ' ToArray gives the configurator its own array. Later changes to m_arrayObjAnalogOutput
        ' only reach it when it is assigned again, as InitiateTablePreferences does.
        m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray

    End Sub

    Protected Sub GetControllerControlMode()
        Dim structControlMode As Ralsator.ControlMode = Nothing

        'Read Control Mode (43)

        Utilities.WriteLoggerFile("2.23 Controller", "receive_Once", 0, 0, " Get Control Mode Table (command 43) ", 0, False, True)


        structControlMode = New Ralsator.ControlMode
        structControlMode.InitializeTable(m_objTablesConfigurator)
        m_boolLoadConfigProcessSucceded = structControlMode.ReadData(m_intControllerNumber)
        ' Return has the same effect as the Exit Sub used by the other loaders, because this is a
        ' Sub.
        If Not m_boolLoadConfigProcessSucceded Then Return


        structControlMode.CopyData(1)
        ' Only the empty-house mode is kept from the control mode table.
        m_enumEmptyHouse = structControlMode.EmptyHouseMode
    End Sub

    Protected Sub GetControllerZeroPressure()
        Dim structZeroPressure As Ralsator.ZeroPressure = Nothing

        Utilities.WriteLoggerFile("2.23 Controller", "receive_Once", 0, 0, " Get pressure Calib Table (command 14) ", 0, False, True)

        'Read Zero Pressure (14)
        structZeroPressure = New Ralsator.ZeroPressure
        structZeroPressure.InitializeTable(m_objTablesConfigurator)
        m_boolLoadConfigProcessSucceded = structZeroPressure.ReadData(m_intControllerNumber)
        If Not m_boolLoadConfigProcessSucceded Then Exit Sub


        structZeroPressure.CopyData(1)
        ' ReceiveOnce_Lite also fills ZeroPressure, from the combined table.
        m_objTablesConfigurator.ZeroPressure = structZeroPressure.Zero_Pressure
    End Sub

    Protected Sub LoadControllerRelayExtention()
        Dim intRealyExtensionIndex As Integer
        Dim structRelaysCard As Ralsator.RelayCards = Nothing
        'Read Relay extension (74) 
        Utilities.WriteLoggerFile("2.23 Controller", "receive_Once", 0, 0, " Get Relay extension Table (command 74) ", 0, False, True)
        structRelaysCard = New Ralsator.RelayCards
        structRelaysCard.InitializeTable(m_objTablesConfigurator)

        m_boolLoadConfigProcessSucceded = structRelaysCard.ReadData(m_intControllerNumber)

        If Not m_boolLoadConfigProcessSucceded Then Exit Sub

        structRelaysCard.CopyData(1)

        ' Any present card from 9 to 16 sets the flag and ends the scan. This loop never sets the
        ' flag back to False, so a True from an earlier read remains when no card is found.
        For intRealyExtensionIndex = 9 To 16
            If structRelaysCard.RelayCard(intRealyExtensionIndex) Then
                _RelayExtensionExist = True
                Exit For
            End If
        Next

        ' A new list before filling (the configurator has none until then), so repeated reads do
        ' not duplicate slots.
        m_objTablesConfigurator.EmergencyCardSlotLocation = New List(Of Integer)

        ' Card indexes are one lower than the stored slot numbers. Card 6 gives slot 7 and card 7
        ' gives slot 8. With both cards present the list is {7, 8}; with neither it is empty, not
        ' Nothing.
        If structRelaysCard.RelayCard(6) Then m_objTablesConfigurator.EmergencyCardSlotLocation.Add(7)
        If structRelaysCard.RelayCard(7) Then m_objTablesConfigurator.EmergencyCardSlotLocation.Add(8)


    End Sub

    Protected Sub GetControllerPressureCardData()
        'Read pressure card (73) 
        Dim structPressureCardFailedFlag As Ralsator.PressureCardFailedFlag = Nothing

        Utilities.WriteLoggerFile("2.23 Controller", "receive_Once", 0, 0, " Get Pressure Card Table (command 73) ", 0, False, True)
        structPressureCardFailedFlag = New Ralsator.PressureCardFailedFlag
        structPressureCardFailedFlag.InitializeTable(m_objTablesConfigurator)

        m_boolLoadConfigProcessSucceded = structPressureCardFailedFlag.ReadData(m_intControllerNumber)

        If Not m_boolLoadConfigProcessSucceded Then Exit Sub

        structPressureCardFailedFlag.CopyData(1)

        ' GetStaticPressureFailedFlagFromController reads this same table without logging and
        ' without touching m_boolLoadConfigProcessSucceded.
        m_objTablesConfigurator.PressureCardFailed = structPressureCardFailedFlag.PressureCardFailed

    End Sub

    Protected Sub GetControllerTemperatureCurve()

        Dim structSysTempCureve As Ralsator.Sys_Temp_Curve = Nothing


        'Read Temperature Curve (101)

        Utilities.WriteLoggerFile("2.23 Controller", "receive_Once", 0, 0, " Get Temperature Curve Table (command 101) ", 0, False, True)
        structSysTempCureve = New Ralsator.Sys_Temp_Curve
        structSysTempCureve.InitializeTable(m_objTablesConfigurator)
        m_boolLoadConfigProcessSucceded = structSysTempCureve.ReadData(m_intControllerNumber)

        If Not m_boolLoadConfigProcessSucceded Then Exit Sub
        structSysTempCureve.CopyData(1)
        ' This value comes from the temperature curve table, not from the reminder table read by
        ' the next method.
        m_floatTemperatueReminderChange = structSysTempCureve.Reminder

    End Sub

    Protected Sub GetControllerTemperatureReminder()
        Dim structTempReminder As SolnoLio.TempReminder = Nothing

        'Read temperature reminder (65)
        Utilities.WriteLoggerFile("2.23 Controller", "receive_Once", 0, 0, " Get Temp Reminder Table (command 65) ", 0, False, True)
        structTempReminder = New SolnoLio.TempReminder

        structTempReminder.InitializeTable(m_objTablesConfigurator)
        m_boolLoadConfigProcessSucceded = structTempReminder.ReadData(m_intControllerNumber)

        If Not m_boolLoadConfigProcessSucceded Then Exit Sub
        structTempReminder.CopyData(1)
        ' Of the loaders in this file, only this one uses a SolnoLio table type.
        m_intControllerReferenceSetTemperature = structTempReminder.Temp

    End Sub
    ''' <summary>
    ''' Overridable, so a derived controller can take the side vent selection from elsewhere. Only
    ''' the SideVent field of the static pressure table is used here.
    ''' </summary>
    Protected Overridable Sub GetSideVentSelection()
        Dim structSysStaticPressure As Ralsator.Sys_StaticPressure = Nothing

        'Read side vent selection
        Utilities.WriteLoggerFile("2.23 Controller", "receive_Once", 0, 0, " Get minimum vent use mode (command 65) ", 0, False, True)
        structSysStaticPressure = New Ralsator.Sys_StaticPressure

        structSysStaticPressure.InitializeTable(m_objTablesConfigurator)
        m_boolLoadConfigProcessSucceded = structSysStaticPressure.ReadData(m_intControllerNumber)

        If Not m_boolLoadConfigProcessSucceded Then Exit Sub
        structSysStaticPressure.CopyData(1)
        m_enumSideVentSelection = structSysStaticPressure.SideVent


    End Sub


    ''' <summary>
    ''' If ReadData returns False, Exit Sub leaves before InitMainScreenTableData. If any exception
    ''' occurs inside the Try, it is logged, the flag is set to False, and InitMainScreenTableData
    ''' still runs.
    ''' </summary>
    Protected Overridable Sub ReceiveOnce_Lite()
        Dim intRelayIndexByte As Integer
        Dim intAnalogoutIndex As Integer


        Try
            Dim structReciveOnse As Ralsator.ReciveOnse = Nothing
            Utilities.WriteLoggerFile("2.23 Controller", "receive_Once", 0, 0, " Get Receive Once Table (command 144) ", 0, False, True)

            structReciveOnse = New Ralsator.ReciveOnse
            structReciveOnse.InitializeTable(m_objTablesConfigurator)

            m_boolLoadConfigProcessSucceded = structReciveOnse.ReadData(m_intControllerNumber)
            If Not m_boolLoadConfigProcessSucceded Then Exit Sub

            structReciveOnse.CopyData(1)
            m_objTablesConfigurator.TemperatureUnit = structReciveOnse.TempUnitSetup
            m_objTablesConfigurator.WeightUnit = structReciveOnse.WeightUnitSetup
            m_objTablesConfigurator.LengthUnit = structReciveOnse.LengthUnitSetup

            m_objTablesConfigurator.VentMode = structReciveOnse.VentMode
            m_objTablesConfigurator.PressureUnit = structReciveOnse.PressUnitSetup
            m_objTablesConfigurator.CapacityUnit = structReciveOnse.CapacityUnitSetup
            m_enumVentMode = structReciveOnse.VentMode

            m_objTablesConfigurator.GrowingZone = structReciveOnse.GrowingZones
            m_objTablesConfigurator.NaturalVentilation = structReciveOnse.NaturalVent
            m_objTablesConfigurator.TunnelVentilation = structReciveOnse.Tunnel

            ' For controller version 3.01 and up, card presence and emergency slots are decoded by
            ' a PCI_Info built from the table's PCI field. Older versions read them directly from
            ' the table.
            If m_boolControllerVersion301AndUp Then
                Try
                    ' In this file, _PCI is assigned only here, so InitiateTablePreferences can
                    ' pass RelaysCardInfo only after this branch has run.
                    _PCI = New Ralsator.PCI_Info(structReciveOnse.PCI)
                    _PCI.InitializeTable(m_objTablesConfigurator)
                    _RelayExtensionExist = _PCI.CardExist(Ralsator.modConsts.CARDS_NAMES.RelayExtetention)

                    m_objTablesConfigurator.NofAnalogInputCards = _PCI.NumberOfAnalogInputCards
                    m_objTablesConfigurator.EmergencyCardSlotLocation = _PCI.EmergencyCardSlotLocation
                Catch ex As Exception
                    ' The wrapped exception is caught by the outer Catch. The relay layout and
                    ' analog outputs below are then not refreshed for this read.
                    Throw New Exception("While getting PCI_Info:" & ex.ToString)
                End Try
            Else
                _RelayExtensionExist = structReciveOnse.RelayExtentionExist
                m_objTablesConfigurator.EmergencyCardSlotLocation = structReciveOnse.EmergencyCardSlotLocation
            End If

            ' Relay values reach _RelaysLayout unchanged on 3.01 and up, but pass through
            ' convert_relays_number on older versions.
            For intRelayIndexByte = 1 To 80
                If m_boolControllerVersion301AndUp Then
                    _RelaysLayout(intRelayIndexByte) = structReciveOnse.Relay(intRelayIndexByte)
                Else
                    _RelaysLayout(intRelayIndexByte) = convert_relays_number(structReciveOnse.Relay(intRelayIndexByte))
                End If


            Next

            ' This matches LoadControllerAnalogout: the list is cleared and then filled with
            ' exactly eight outputs.
            m_arrayObjAnalogOutput.Clear()
            For intAnalogoutIndex = 0 To 7
                m_arrayObjAnalogOutput.Add(structReciveOnse.AnalogOut(intAnalogoutIndex))
            Next

            m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray
            ' These four values match what GetControllerControlMode, GetControllerZeroPressure,
            ' GetControllerTemperatureCurve and GetControllerTemperatureReminder each read
            ' separately.
            m_enumEmptyHouse = structReciveOnse.EmptyHouseMode

            m_objTablesConfigurator.ZeroPressure = structReciveOnse.Zero_Pressure
            m_floatTemperatueReminderChange = structReciveOnse.Reminder

            m_intControllerReferenceSetTemperature = structReciveOnse.Temp
            ' Each call below performs its own read. An exception from any of them skips the rest
            ' and sets the flag to False. A plain False result from ReadVentMode or
            ' GetStaticPressureFailedFlagFromController leaves the flag unchanged.
            CheckLevelControl()
            CheckFlockNumber()
            CheckScaleMode()

            ' ReadVentMode overwrites the NaturalVentilation and TunnelVentilation values set
            ' above with those from its own table.
            ReadVentMode()

            ReadScaleLayout()

            GetStaticPressureFailedFlagFromController()
        Catch ex As Exception

            Utilities.WriteErrorToFile("2.23 Controller", "ReceiveOnce_Lite", m_intControllerNumber, 0, ex.ToString)
            m_boolLoadConfigProcessSucceded = False

        End Try


        Me.InitMainScreenTableData()

    End Sub


    ''' <summary>
    ''' The return value is always the configurator's ScaleMode. It is the newly read value after a
    ''' successful read; otherwise it is the previous value.
    ''' </summary>
    Public Overrides Function ReadScaleModeFromController() As ScaleMode

        Dim structGlobalSetting As Ralsator.GlobalSetting = Nothing

        Try
            structGlobalSetting = New Ralsator.GlobalSetting

        Catch ex As Exception

            ' The "A" and "B" prefixes show in the error log which step failed: creating the table
            ' or reading it.
            Utilities.WriteErrorToFile("2.23 Controller", "ReadScaleModeFromController", m_intControllerNumber, 0, "A" & ex.ToString)
            Return m_objTablesConfigurator.ScaleMode

        End Try

        Try

            structGlobalSetting.InitializeTable(m_objTablesConfigurator)

            Dim boolRes As Boolean = True

            boolRes = structGlobalSetting.ReadData(m_intControllerNumber)
            ' A False from ReadData is not logged. The method then returns the previous ScaleMode
            ' silently.
            If boolRes Then
                structGlobalSetting.CopyData(1)
                m_objTablesConfigurator.ScaleMode = structGlobalSetting.ScaleMode
            End If
        Catch ex As Exception

            Utilities.WriteErrorToFile("2.23 Controller", "ReadScaleModeFromController", m_intControllerNumber, 0, "B" & ex.ToString)

        End Try

        Return m_objTablesConfigurator.ScaleMode
    End Function

    ''' <summary>
    ''' ReadVentMode has no Try, and its result does not affect m_boolLoadConfigProcessSucceded. Its
    ''' exceptions go to the caller; within ReceiveOnce_Lite they reach that method's Catch.
    ''' </summary>
    Public Sub ReadVentMode()
        Dim Table As New Ralsator.VentsModeForReceiveOnce

        Table.InitializeTable(m_objTablesConfigurator)

        Dim boolRes As Boolean = True

        boolRes = Table.ReadData(m_intControllerNumber)
        If boolRes Then
            Table.CopyData(1)
            ' MinimumVentilation is set only here in this file.
            m_objTablesConfigurator.MinimumVentilation = Table.MinimumVentilation
            m_objTablesConfigurator.NaturalVentilation = Table.NaturalVentilation
            m_objTablesConfigurator.TunnelVentilation = Table.Tunnel


        End If
    End Sub

    ''' <summary>
    ''' This reads the same table as GetControllerPressureCardData, but neither logs nor affects
    ''' m_boolLoadConfigProcessSucceded. A failed read leaves PressureCardFailed unchanged.
    ''' </summary>
    Protected Sub GetStaticPressureFailedFlagFromController()

        Dim PressureCardFailedFlag As New Ralsator.PressureCardFailedFlag

        PressureCardFailedFlag.InitializeTable(m_objTablesConfigurator)

        Dim boolRes As Boolean = True

        boolRes = PressureCardFailedFlag.ReadData(m_intControllerNumber)
        If boolRes Then
            PressureCardFailedFlag.CopyData(1)
            m_objTablesConfigurator.PressureCardFailed = PressureCardFailedFlag.PressureCardFailed

        End If


    End Sub
    Public Overrides Sub InitiateTablePreferences()
        Try
            ' The base settings are applied first, so the assignments below take precedence over
            ' them.
            MyBase.InitiateTablePreferences()
            ' The CType throws if the configurator is not a SolnoLio.TablesPreferencesInitiator.
            ' The Catch then logs the error, and every setting after this line is skipped.
            CType(m_objTablesConfigurator, SolnoLio.TablesPreferencesInitiator).SetRelayLanguageGetStringFunction = AddressOf GetRelayLanguageString
            m_objTablesConfigurator.AlarmLangCollection = Nothing
            ' This takes a snapshot of the analog outputs as currently loaded. If no table has
            ' been read yet, the array is empty.
            m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray
            m_objTablesConfigurator.PlatinumVersion301AndUp = m_boolControllerVersion301AndUp
            m_objTablesConfigurator.SetForm = g_frmMainForm
            m_objTablesConfigurator.TableCaption = Nothing
            m_objTablesConfigurator.NumberOfSilos = 2
            ' When _PCI is Nothing, RelaysCardInfo is not assigned and keeps whatever value it had
            ' before.
            If m_boolControllerVersion301AndUp And _PCI IsNot Nothing Then
                m_objTablesConfigurator.RelaysCardInfo = _PCI.GetRelayCardsInfoList
            End If

        Catch ex As Exception

            Utilities.WriteErrorToFile("Controller", "InitiateTablePreferences", m_intControllerNumber, 0, ex.ToString)
        End Try

    End Sub
End Class
