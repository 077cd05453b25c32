' Decides, for controllers of the PlatinumPro family, which tables a menu choice may open and
' which history tables and history-view columns apply. Each menu handler takes the requested key
' by reference and checks installed cards, relay groups, memory version or controller type. On
' success it may queue extra table objects in _TableRelatedObjectList; on failure it clears
' TableObj and shows an information message, and every path leaves the key empty. BuildMenu picks
' a menu source, prunes entries and fills m_listStrHistoryTablesName before
' SetAvailableTablesForCollect runs. History-view columns are read once from an XML file, fall
' back to a built-in list on error, and then get per-sensor temperature columns.
Imports DalnoMex
Imports ControllerConfiguration
Imports SolnoLio

Partial Public Class cControl_PlatinumPro
    Inherits BasePlatinumController

    ''' <summary>
    ''' Maps a menu key such as "Analog Sensors" to the card kind it needs; the dictionary indexer
    ''' throws KeyNotFoundException for a key that has no entry.
    ''' </summary>
    Private m_listenumCardsTypeMenus As Generic.Dictionary(Of String, CARD_KIND)
    ''' <summary>
    ''' History table names appended by ListTableForCollect, one set per BuildMenu run.
    ''' </summary>
    Private m_listStrHistoryTablesName As Generic.List(Of String)

#Region "Menus Building"
    ''' <summary>
    ''' "Bird Curve" queues four related tables, one of them a weight table built for the current
    ''' memory version, while "Bird Scale Setting" queues only that weight table. The three scale
    ''' screens open only when their mapped card is present.
    ''' </summary>
    Protected Sub ScaleMenu(ByRef RequestedTableKey As String)

        Select Case RequestedTableKey
            Case "Bird Curve"
                RequestedTableKey = ""
                Dim objWeightTable As New PlatinumPro.ReferenceWeight(m_intControllerMemoryVersion)
                _TableRelatedObjectList.Add(objWeightTable)
                _TableRelatedObjectList.Add(New PlatinumPro.GlobalSetting)
                _TableRelatedObjectList.Add(New PlatinumPro.Time)
                _TableRelatedObjectList.Add(New PlatinumPro.Sys_BirdCurveNew)

            Case "Bird Scale Setting"
                RequestedTableKey = ""
                Dim objWeightTable As New PlatinumPro.ReferenceWeight(m_intControllerMemoryVersion)
                _TableRelatedObjectList.Add(objWeightTable)

            Case "Scale Layout", "Scale Test", "Scale Calibration"

                ' Any of the three keys must be present in m_listenumCardsTypeMenus, or this
                ' lookup throws before the message can be shown.
                If Not m_objConfigurator.CardExist(m_listenumCardsTypeMenus(RequestedTableKey)) Then
                    TableObj = Nothing
                    MessageBox.Show(m_objLanguageControl("PP_CardNoIstalled").ToString.Replace("#", Language("COMMON_Scales")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                RequestedTableKey = ""
            Case "Silo/Auger Layout"
                ' From memory version 22 the silo/auger screen no longer depends on a card: only
                ' the two advanced pig types are checked, against the AdvanceFeed setting, and
                ' every other type opens it unchanged.
                If m_intControllerMemoryVersion >= 22 Then

                    Select Case m_enumControllerType
                        Case ControllerType.PLATINUM_PIGS_PRO_ADVANCED, ControllerType.PLATINUM_PIGS_PRO_ADVANCED_SCALE
                            If Not m_objProgramConfigData.AdvanceFeed Then
                                TableObj = Nothing
                                MessageBox.Show(m_objLanguageControl("PP_AugerTableSupport"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                    End Select

                    RequestedTableKey = ""
                Else
                    ' Below version 22 the card check is used instead, looked up under the
                    ' "Silo/Auger Layout" key itself.
                    If Not m_objConfigurator.CardExist(m_listenumCardsTypeMenus(RequestedTableKey)) Then
                        TableObj = Nothing
                        MessageBox.Show(m_objLanguageControl("PP_CardNoIstalled").ToString.Replace("#", Language("COMMON_Scales")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    RequestedTableKey = ""
                End If

            Case Else
                RequestedTableKey = ""
        End Select
    End Sub

    ''' <summary>
    ''' Test menu entries: emergency status is blocked outright for four controller types, and
    ''' otherwise needs at least one emergency card.
    ''' </summary>
    Protected Sub TestMenu(ByRef RequestedTableKey As String)

        Select Case RequestedTableKey
            Case "Emergency Status"
                RequestedTableKey = ""
                Select Case m_enumControllerType
                    Case ControllerType.EDGE_MIX_BROILER, ControllerType.EDGE_FARM_EASY_AP, ControllerType.PIGS_PRO_FULL, ControllerType.EDGE_VENT_CHICKENS
                        TableObj = Nothing
                        MessageBox.Show(m_objLanguageControl("Emergency_Card_Not_Support"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Case Else
                        ' Unlike the other checks in this file, this branch creates the table
                        ' itself when the check succeeds.
                        If m_objConfigurator.TotalEmergencyCard > 0 Then
                            TableObj = New PlatinumPro.EmergencyStatus
                        Else
                            TableObj = Nothing
                            MessageBox.Show(m_objLanguageControl("Emergency_Card_Not_Exist"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                End Select
            Case "Switches And Relays"
                RequestedTableKey = ""
                ' Relay testing is delegated entirely to LoadRelayTest; this handler only clears
                ' the key.
                LoadRelayTest(False, False)
            Case Else
                RequestedTableKey = ""
        End Select
    End Sub

    ''' <summary>
    ''' Both service screens are blocked only when their relay group reports Signal_Not_Define_Yet;
    ''' any other status lets the table open.
    ''' </summary>
    Protected Sub ServiceMenu(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Feeders And Drinkers"
                RequestedTableKey = ""
                If CheckRelayGroupExisiting(RelayGruop.FeederDrinkers) = RelayGroupExistingStatus.Signal_Not_Define_Yet Then
                    TableObj = Nothing
                    ' A "$" in the language text marks a line break, and Trim removes whitespace
                    ' left at either end.
                    MessageBox.Show(m_objLanguageControl("Feeder_Drinker_Relay_Define_Msg").ToString().Replace("$", ControlChars.NewLine).Trim, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Case "Feed Line Calibration"
                RequestedTableKey = ""
                If CheckRelayGroupExisiting(RelayGruop.FeedLine) = RelayGroupExistingStatus.Signal_Not_Define_Yet Then
                    TableObj = Nothing
                    MessageBox.Show(m_objLanguageControl("Feeder_Line_Relay_Define_Msg").ToString.Replace("$", ControlChars.NewLine).Trim, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case Else
                RequestedTableKey = ""
        End Select
    End Sub

    ''' <summary>
    ''' Installation entries are checked against cards, the vent/curtain flag, relay groups or
    ''' memory version, depending on the key.
    ''' </summary>
    Protected Sub InstallMenu(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Analog Sensors", "Digital Sensors", "Analog Output", "Relay Layout"
                If Not m_objConfigurator.CardExist(m_listenumCardsTypeMenus(RequestedTableKey)) Then
                    TableObj = Nothing
                    ' The message names the table in the current language, not the raw key.
                    MessageBox.Show(m_objLanguageControl("PP_CardNoIstalled").ToString.Replace("#", m_strRequestedTableMultiLanguageName), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                RequestedTableKey = ""
            Case "Vent/Curtain Setup", "Curtain Setup"
                RequestedTableKey = ""
                If Not m_boolVentAndCurtainTableCanOpen Then
                    TableObj = Nothing
                    Dim strTempMessage As String = ""
                    ' From the SMART_8_Non_Standard_Fans memory version on, the message also
                    ' offers an analog output as a way to open the table.
                    If m_objTablesConfigurator.MemoryVersion >= Memory_Version.SMART_8_Non_Standard_Fans Then
                        strTempMessage = " Or Analog Output"
                    End If
                    MessageBox.Show(Language(m_strVentAndCurtainsMsg) & strTempMessage, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "Temp Definition"
                ' Temperature definition depends on the analog sensor card; when it is present,
                ' the analog sensors table is queued so both load together.
                If Not m_objConfigurator.CardExist(m_listenumCardsTypeMenus("Analog Sensors")) Then
                    TableObj = Nothing
                    MessageBox.Show(m_objLanguageControl("PP_CardNoIstalled").ToString.Replace("#", "Analog Sensors"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    _TableRelatedObjectList.Add(New PlatinumPro.AnalogSensors)
                End If
                RequestedTableKey = ""

            Case "Fans Air Capacity"
                RequestedTableKey = ""
                If CheckRelayGroupExisiting(RelayGruop.Fan) = RelayGroupExistingStatus.Signal_Not_Define_Yet Then
                    TableObj = Nothing
                    ' Four language lines joined with carriage returns; periods are stripped from
                    ' the third line only.
                    MessageBox.Show(m_objLanguageControl("PP_Massage_Levels1") & ControlChars.Cr & m_objLanguageControl("PP_Massage_Levels2") & ControlChars.Cr & m_objLanguageControl("PP_Massage_Levels3").ToString.Replace(".", "") & ControlChars.Cr & m_objLanguageControl("PP_Massage_Levels4"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "Communication"
                RequestedTableKey = ""
                ' The light dimmer communication table is added from memory version 8 on, except
                ' on ENVICHECK_PRO.
                If m_intControllerMemoryVersion >= 8 Then
                    If Not m_enumControllerType = ControllerType.ENVICHECK_PRO Then
                        _TableRelatedObjectList.Add(New PlatinumPro.LightDimmerComm)
                    End If
                End If

            Case Else
                RequestedTableKey = ""
        End Select


    End Sub
    ''' <summary>
    ''' Returns False when the major version is 0 or less, when menu building fails, or when any
    ''' exception is thrown; the available tables for collection are set only on success.
    ''' </summary>
    Public Overrides Function BuildMenu() As Boolean
        Dim _boolResult As Boolean = False
        Try
            If m_intControllerVerMajor > 0 Then
                ' Runs before the menu is built, so the history list is filled even if menu
                ' building then fails.
                ListTableForCollect(m_enumControllerType)
                If (m_enumControllerType = ControllerType.AIR_LOC_PRO Or m_enumControllerType = ControllerType.EDGE_VENT_CHICKENS) Then 'merge psp
                    ' These two types take their menu from a shared pig menu CSV and are filtered
                    ' by the version triple and the current vent mode.
                    m_objControllerMenus = New clsControllerMenu(LanguageFolder & "PP_PIGS_PRO_MENU.CSV")
                    _boolResult = m_objControllerMenus.BuildMenu(m_enumControllerType, {m_intControllerVerMajor, m_intControllerVerMinor, m_intControllerVerRevision}, m_objProgramConfigData.VentMode.ToString)
                Else
                    _boolResult = MyBase.BuildMenu

                    ' This check reads the major version from ControllerInfo, not from
                    ' m_intControllerVerMajor.
                    If ControllerInfo.ControllerVersionMajor > 5 Then
                        m_objControllerMenus.RemoveMenus(New String() {"DEVICE", "Emergency Setting"}, New String() {"TEST", "Emergency Status"})
                    End If

                    ' The drive menu entry is removed when no FENMEVIO_DRIVERS card is configured.
                    If Not m_objConfigurator.CardExist(CARD_KIND.FENMEVIO_DRIVERS) Then
                        m_objControllerMenus.RemoveMenus(New String() {"INSTALLATION", "Jalbera Drive"}, New Object() {})
                    End If

                End If
            End If
        Catch ex As Exception
            _boolResult = False
        End Try
        If _boolResult Then SetAvailableTablesForCollect()
        Return _boolResult
    End Function

    ''' <summary>
    ''' Selects the history table names by m_enumControllerType and memory version. AddRange
    ''' appends, so names from an earlier call stay in the list.
    ''' </summary>
    Public Sub ListTableForCollect(ByVal Controller_Type As ControllerType)
        Select Case m_enumControllerType
            Case ControllerType.AIR_LOC_PRO, ControllerType.EDGE_VENT_CHICKENS
                ' Ammonia history is added for these two types only from memory version 18; their
                ' lists never include "Scale History".
                If (m_intControllerMemoryVersion >= 18) Then
                    m_listStrHistoryTablesName.AddRange(New String() {"Temperature", "Humidity", "CO2", "Water", "Feed", "Mortality", "Heaters", "Radiant Heaters", "Alarms", "Table Of Events", "History View", "Power Consumption", "Ammonia"})
                Else
                    m_listStrHistoryTablesName.AddRange(New String() {"Temperature", "Humidity", "CO2", "Water", "Feed", "Mortality", "Heaters", "Radiant Heaters", "Alarms", "Table Of Events", "History View", "Power Consumption"})
                End If

            Case Else

                ' Case Else below covers version 18 and above, and also 0 or any negative version.
                Select Case m_intControllerMemoryVersion
                    Case 1 To 16

                        m_listStrHistoryTablesName.AddRange(New String() {"Temperature", "Humidity", "CO2", "Water", "Feed", "Mortality", "Heaters", "Radiant Heaters", "Scale History", "Alarms", "Table Of Events", "History View", "Power Consumption"})

                    Case 17
                        Select Case m_enumControllerType
                            ' At version 17, egg and advanced pig types add "Egg Room" and "Egg
                            ' Belt" to the base list.
                            Case ControllerType.EDGE_EGG_BROILER_BREEDER, ControllerType.BREEDER_140_BROILER_PRO, ControllerType.PLATINUM_PIGS_PRO_ADVANCED, ControllerType.PLATINUM_PIGS_PRO_ADVANCED_SCALE
                                m_listStrHistoryTablesName.AddRange(New String() {"Temperature", "Humidity", "CO2", "Water", "Feed", "Mortality", "Heaters", "Radiant Heaters", "Scale History", "Alarms", "Table Of Events", "History View", "Power Consumption", "Egg Room", "Egg Belt"})
                            Case Else
                                m_listStrHistoryTablesName.AddRange(New String() {"Temperature", "Humidity", "CO2", "Water", "Feed", "Mortality", "Heaters", "Radiant Heaters", "Scale History", "Alarms", "Table Of Events", "History View", "Power Consumption"})
                        End Select

                    Case Else


                        Select Case m_enumControllerType
                            ' From version 18, egg types get all four extra tables, the
                            ' pig/brooder group gets Egg Counter and Ammonia, and the rest get
                            ' Ammonia only.
                            Case ControllerType.EDGE_EGG_BROILER_BREEDER, ControllerType.BREEDER_140_BROILER_PRO, ControllerType.PLATINUM_PIGS_PRO_ADVANCED, ControllerType.PLATINUM_PIGS_PRO_ADVANCED_SCALE
                                m_listStrHistoryTablesName.AddRange(New String() {"Temperature", "Humidity", "CO2", "Water", "Feed", "Mortality", "Heaters", "Radiant Heaters", "Scale History", "Alarms", "Table Of Events", "History View", "Power Consumption", "Egg Room", "Egg Belt", "Egg Counter", "Ammonia"})
                            Case ControllerType.PIGS_PRO_ENVIROLOGGER, ControllerType.PIGS_PRO_FULL, ControllerType.BROODER, ControllerType.EDGE_FARM_EASY_BP
                                m_listStrHistoryTablesName.AddRange(New String() {"Temperature", "Humidity", "CO2", "Water", "Feed", "Mortality", "Heaters", "Radiant Heaters", "Scale History", "Alarms", "Table Of Events", "History View", "Power Consumption", "Egg Counter", "Ammonia"})
                            Case Else
                                m_listStrHistoryTablesName.AddRange(New String() {"Temperature", "Humidity", "CO2", "Water", "Feed", "Mortality", "Heaters", "Radiant Heaters", "Scale History", "Alarms", "Table Of Events", "History View", "Power Consumption", "Ammonia"})
                        End Select

                End Select

        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Names the group of table classes used for this controller, matching the PlatinumPro tables
    ''' created above.
    ''' </summary>
    Public Overrides Function TablesAssemblyName() As String
        Return "PlatinumPro"

    End Function

    ''' <summary>
    ''' Builds the history-view column list once and caches it; later calls return at once because
    ''' the list is no longer Nothing.
    ''' </summary>
    Private Sub LoadHistoryViewItemsListFromFile()

        If m_objTablesConfigurator.HistoryViewItems IsNot Nothing Then Exit Sub

        ' The list is created empty before loading, so the error handler below can detect that
        ' nothing was loaded.
        m_objTablesConfigurator.HistoryViewItems = New List(Of String)

        Dim _xelementFileDoc As XElement = Nothing
        Dim _doubElement As IEnumerable(Of String) = Nothing
        Dim _versionList As IEnumerable(Of Integer) = Nothing
        Dim _sortedVersionList As List(Of Integer) = Nothing
        Dim _listHistoryItems As List(Of String) = Nothing
        Dim _shortControllerMemoryVersion As Short = m_intControllerMemoryVersion
        Dim _intMemoryVersion As Short = 0

        Dim _strResult As String
        Dim _intTempAttribute As Integer
        Dim _intIndex As Integer


        Try

            _xelementFileDoc = XElement.Load(DBFolder & "PlatinumProHistoryItems.xml")

            ' Reads every MemoryVersion number from the file. If the file cannot be loaded, an
            ' empty version list is used and the later query fails, which falls through to the
            ' built-in defaults.
            _versionList = From item In _xelementFileDoc.Elements("MemoryVersion").ToList Select CInt(item.Attribute("number").Value)
            If _versionList IsNot Nothing Then
                _sortedVersionList = _versionList.ToList
                _sortedVersionList.Sort()
            End If

        Catch ex As Exception
            _sortedVersionList = New List(Of Integer)
        End Try

        ' Uses an exact version match, or else the largest listed version below the controller's.
        ' With {9, 12, 20} and version 15, the ascending loop ends on 12. With no smaller entry
        ' the result stays 0.
        If _sortedVersionList.Contains(ControllerInfo.ControllerMemoryVersion) Then
            _intMemoryVersion = ControllerInfo.ControllerMemoryVersion
        Else
            For index As Short = 0 To _sortedVersionList.Count - 1
                If _sortedVersionList(index) < ControllerInfo.ControllerMemoryVersion Then

                    _intMemoryVersion = _sortedVersionList(index)
                End If
            Next

        End If

        ' The search never starts below version 9.
        If _intMemoryVersion < 9 Then _intMemoryVersion = 9

        _intTempAttribute = -1

        _intIndex = 0

        Try
            ' Walks down one number at a time from the chosen version. The first version with a
            ' Controller_Type matching this controller and having child elements supplies the
            ' items, and the loop stops there.
            For index = _intMemoryVersion To 1 Step -1
                Dim _ibii As Integer = index
                ' XAttribute.ToString gives the text name="value", so the type test is a substring
                ' match on that whole text.
                _doubElement = (From o In _xelementFileDoc.Elements("MemoryVersion").Where(Function(item) CInt(item.Attribute("number").Value) = _ibii).Elements("Controller_Type").Where(Function(z) z.Attribute("name").ToString().Contains(ControllerInfo.strControllerType)).Elements().ToList
                                Select o.Value).OfType(Of String)()

                If _doubElement IsNot Nothing Then
                    If _doubElement.Count > 0 Then

                        ' Reads the comma-separated total_temperature_sensors list of the matching
                        ' type; for "A=18,B=36" with type "A" the result is 18. A missing
                        ' attribute, or text that is not a number after "=", throws into the
                        ' handler.
                        _strResult = _xelementFileDoc.Elements("MemoryVersion").Where(Function(item) CInt(item.Attribute("number").Value) = _ibii).Elements("Controller_Type").Where(Function(z) z.Attribute("name").ToString().Contains(ControllerInfo.strControllerType)).Attributes("total_temperature_sensors").ElementAtOrDefault(0).Value.Split(","c).ToList.FirstOrDefault(Function(att) att.ToString.Contains(ControllerInfo.strControllerType))

                        ' In Visual Basic a Nothing string compares equal to "", so when no list
                        ' entry matches the count stays -1.
                        If Not _strResult = "" Then
                            _intTempAttribute = CInt(_strResult.Substring(_strResult.IndexOf("=") + 1))
                        End If

                        Exit For
                    End If
                End If

            Next

            ' If no version down to 1 had items and nothing threw, the list ends up empty and no
            ' temperature columns are added below.
            m_objTablesConfigurator.HistoryViewItems = _doubElement.ToList
        Catch ex As Exception
            ' The built-in column list is used only when nothing was loaded before the error.
            If m_objTablesConfigurator.HistoryViewItems.Count = 0 Then
                m_objTablesConfigurator.HistoryViewItems = New List(Of String)(New String() {"GROWTH_DAY", "HISTORY_TIME", "TARGET_TEMP", "HOUSE_TEMP_MIN", "HOUSE_TEMP_AVG", "HOUSE_TEMP_MAX", "ATTIC_MIN",
                "ATTIC_AVG", "ATTIC_MAX", "OUTSIDE_MIN", "OUTSIDE_AVG", "OUTSIDE_MAX", "HUMIDITY_IN_1_MIN", "HUMIDITY_IN_1_AVG",
                "HUMIDITY_IN_1_MAX", "HUMIDITY_IN_2_MIN", "HUMIDITY_IN_2_AVG", "HUMIDITY_IN_2_MAX", "HUMIDITY_OUT_MIN",
                "HUMIDITY_OUT_AVG", "HUMIDITY_OUT_MAX", "CO2_MIN", "CO2_MAX", "CO2_AVG", "WATER_CON", "FEED_CON", "LEVEL"})
            End If

            ' Fallback sensor counts chosen by the type's names (all of them: a value with several
            ' names prints only one), used only when the file did not supply one.
            If _intTempAttribute = -1 Then
                Dim _strTypeNames As String = String.Join(",", [Enum].GetNames(GetType(ControllerType)).Where(Function(n) [Enum].Parse(GetType(ControllerType), n).Equals(Me.m_enumControllerType)))
                ' Contains matches substrings, and PLATINUM_PLUS_PRO is tested first, so it wins
                ' when the names also contain AC2000.
                If _strTypeNames.Contains("PLATINUM_PLUS_PRO") Then
                    _intTempAttribute = 36
                ElseIf _strTypeNames.Contains("AC2000") Then
                    _intTempAttribute = 6
                Else
                    _intTempAttribute = 18
                End If

            End If
        End Try

        If m_objTablesConfigurator.HistoryViewItems.Count > 0 Then
            ' Temperature columns go right after HOUSE_TEMP_MAX. If that name is missing, IndexOf
            ' gives -1, so the start is 0 and they go at the front.
            _intIndex = m_objTablesConfigurator.HistoryViewItems.IndexOf("HOUSE_TEMP_MAX") + 1
            If _intIndex <> -1 Then
                ' Adds three columns per sensor in MIN, AVG, MAX order, so 18 sensors add 54
                ' entries; a count of -1 or 0 adds none.
                For indexAttr = 1 To _intTempAttribute

                    m_objTablesConfigurator.HistoryViewItems.Insert(Utilities.increase(_intIndex), String.Format("TEMP_{0}_MIN", indexAttr))
                    m_objTablesConfigurator.HistoryViewItems.Insert(Utilities.increase(_intIndex), String.Format("TEMP_{0}_AVG", indexAttr))
                    m_objTablesConfigurator.HistoryViewItems.Insert(Utilities.increase(_intIndex), String.Format("TEMP_{0}_MAX", indexAttr))

                Next

            End If
        End If


    End Sub

End Class
