' Adapts the 406 controller to a pig controller. Each menu override maps a table key to a
' PlatinumPigs or shared table object in TableObj and queues related tables in
' _TableRelatedObjectList. When an override handles a key it clears that key and then always calls
' the base handler, so the base receives an empty key; keys it does not match pass through
' unchanged. BuildMenu loads a pig-specific CSV menu and, on success, refreshes the collectable
' tables, from which Scale History is later removed. The set point overrides send the water/feed
' and alarm tables to their own set point objects.
Imports Ralsator
Imports DalnoMex
Imports SolnoLio
Imports PlatinumPigs

Public Class cControl_PlatinumPigs
    Inherits cControl_406

    ''' <summary>
    ''' MyBase.New runs first, so the set point and hot key lists it fills already exist when the
    ''' light tables and the scales hot key are removed from them.
    ''' </summary>
    Public Sub New(ByVal control As FarmNet.cController)
        MyBase.New(control)

        'remove set point key

        Me.m_listStrTablesWithSetPoint.Remove("Light")
        ' Removing these names makes EnableDisableTablesSetpointBtn return False for them. For
        ' example, "LightForFeedDays" then fails the Contains check there.
        Me.m_listStrTablesWithSetPoint.Remove("LightForFeedDays")
        Me.m_listStrTablesWithSetPoint.Remove("LightForNoFeedDays")
        Me.DeleteHotKey()
    End Sub

    Protected Overrides Sub ControlMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Control Mode"
                ' The 403 Setup table is queued as related data for the pig control mode table.
                TableObj = New PlatinumPigs.ControlMode
                Me._TableRelatedObjectList.Add(New Controller_403_Tables.Setup)
                RequestedTableKey = ""
            Case "System Parameters"
                TableObj = New PlatinumPigs.SystemParameters

                ' Twenty related tables are queued, drawn from the Ralsator, 403, 405 and 406
                ' table sets, with 406 versions used for static pressure, vent/curtain levels and
                ' variable heaters.
                Me._TableRelatedObjectList.AddRange(New Object() {New Ralsator.ActiveSilo,
                                                        New Ralsator.FeedQuantityUpdate,
                                                        New Controller_403_Tables.Sys_Temp_Curve,
                                                        New Controller_403_Tables.Sys_RadiantHeaters,
                                                        New Controller_403_Tables.Sys_VentilationLevels,
                                                        New Controller_403_Tables.Sys_StirFan,
                                                        New Controller_406_Tables.Sys_StaticPressure,
                                                        New Controller_403_Tables.Sys_CoolPad,
                                                        New Controller_403_Tables.Sys_Foggers,
                                                         New Controller_403_Tables.Sys_Humidity,
                                                         New Controller_403_Tables.Sys_SoftMinMaxLevel,
                                                          New Controller_406_Tables.Sys_VentAndCurtainLevels,
                                                          New Controller_403_Tables.Sys_EmergencySet,
                                                          New Ralsator.Sys_Alarm_Setting,
                                                          New Controller_403_Tables.Sys_MinimumVentTimer,
                                                          New Controller_403_Tables.Sys_CO2,
                                                          New Controller_403_Tables.Sys_WaterAndFeed,
                                                          New Controller_405_Tables.Sys_STDFoggers,
                                                          New Controller_405_Tables.Sys_STDVar_Speed,
                                                          New Controller_406_Tables.Sys_VariabletHeaters})
                RequestedTableKey = ""
            Case Else

        End Select

        ' This call runs in every case; after a match above, it receives "" instead of the
        ' original key.
        MyBase.ControlMenuTables(RequestedTableKey)

    End Sub

    Protected Overrides Sub DeviceMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Light"

                ' The "Light" key opens the feed-days light table. Its set point button stays
                ' disabled by the checks in EnableDisableTablesSetpointBtn.
                TableObj = New Controller_406_Tables.LightForFeedDays
                RequestedTableKey = ""
            Case Else

        End Select

        MyBase.DeviceMenuTables(RequestedTableKey)

    End Sub

    Protected Overrides Sub ManageMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Animal Inventory"
                RequestedTableKey = ""
                TableObj = New PlatinumPigs.BirdInventory
                Me._TableRelatedObjectList.Add(New SolnoLio.cEmptyTable)
                ' Index 0 refers to the cEmptyTable only if the list was empty before the Add. The
                ' command makes that empty table request bird inventory data.
                Me._TableRelatedObjectList(0).TableCmd = Controller_403_Tables.modConsts.Commands.BirdInventoryData
            Case "Alarm Setting"
                TableObj = New PlatinumPigs.AlarmSetting
                Me._TableRelatedObjectList.Add(New Ralsator.Sys_Alarm_Setting)

                RequestedTableKey = ""
            Case "Growth Day And Group"
                TableObj = New PlatinumPigs.GrowthDay
                ' The group number and new group tables are queued together for the growth day
                ' table.
                Me._TableRelatedObjectList.Add(New Ralsator.FlockNum)
                Me._TableRelatedObjectList.Add(New Ralsator.NewFlock)
                RequestedTableKey = ""
            Case Else

        End Select


        MyBase.ManageMenuTables(RequestedTableKey)

    End Sub

    Protected Overrides Sub ScaleMenuTables(ByRef RequestedTableKey As String)

        Select Case RequestedTableKey
            Case "Scale Layout"
                ' Only the scale layout table is replaced here. Other scale keys go to the base
                ' unchanged.
                TableObj = New PlatinumPigs.ScaleLayout
                RequestedTableKey = ""

            Case Else

        End Select
        MyBase.ScaleMenuTables(RequestedTableKey)

    End Sub

    Protected Overrides Sub InstallMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Setup"
                TableObj = New PlatinumPigs.SetupPig
                RequestedTableKey = ""
            Case Else

        End Select
        MyBase.InstallMenuTables(RequestedTableKey)

    End Sub
    Public Overrides Function BuildMenu() As Boolean
        Dim Menu_Res As Boolean = False
        Try
            ' With a major version of 0 or less, no menu is built and Menu_Res stays False.
            If Me.m_intControllerVerMajor > 0 Then
                ' Major, minor and revision are passed as a three-element array with the vent mode
                ' name, so the CSV menu can be filtered by version and mode.
                Me.m_objControllerMenus = New clsControllerMenu(LanguageFolder & "PP_PIGS_MENU.CSV")
                Menu_Res = Me.m_objControllerMenus.BuildMenu(Me.m_enumControllerType, _
                                                                         New Integer() {Me.m_intControllerVerMajor, _
                                                                                        Me.m_intControllerVerMinor, _
                                                                                        Me.m_intControllerVerRevision}, _
                                                                         Me.m_enumVentMode.ToString)

            End If
        Catch ex As Exception
            ' Any failure while loading or building the menu yields False, which also skips
            ' SetAvailableTablesForCollect.
            Menu_Res = False
        End Try
        If Menu_Res Then SetAvailableTablesForCollect()
        Return Menu_Res
    End Function
    Protected Overrides Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object), ByVal clearRelayted As Boolean)
        MyBase.Collect_CreateTablesObjects(ListCollectTables, clearRelayted)
        ' SearchedValue is shared state read by the FindItemInArray predicate, so it must be set
        ' before FindIndex runs. Only the first matching entry is removed.
        Utilities.SearchedValue = "Scale History"
        Dim index As Integer = ListCollectTables.FindIndex(AddressOf Utilities.FindItemInArray)
        If index <> -1 Then ListCollectTables.RemoveAt(index)
    End Sub

    Private Sub DeleteHotKey()
        ' The list is searched by value, not key, and only the first "HK_ScalesTitle" entry is
        ' removed. Nothing happens if it is absent.
        Dim index As Integer = Me.m_listStrHotHeysCaptionKeys.IndexOfValue("HK_ScalesTitle")
        If index > -1 Then Me.m_listStrHotHeysCaptionKeys.RemoveAt(index)
    End Sub
    Protected Overrides Sub CreateRequestedHotKey(ByVal hot_key As Byte, ByRef HotKeyTable As SolnoLio.cTable)

        Try
            ' Related tables left over from a previous table are cleared before a hot key table is
            ' built.
            If hot_key > -1 Then Me.ClearTableRelatedObjectsList()
            Select Case hot_key
                Case eControllerHotKeys.HK_TempAndHumid
                    HotKeyTable = New PlatinumPigs.HK_TempAndHumidity
                    ' HotKeyTable already holds the pig table, and the base then receives
                    ' Byte.MaxValue rather than HK_TempAndHumid.
                    hot_key = Byte.MaxValue

            End Select

            MyBase.CreateRequestedHotKey(hot_key, HotKeyTable)
        Catch ex As Exception
            ' Errors are written to the error file with the controller number and are not
            ' rethrown, so HotKeyTable may be left unset.
            Utilities.WriteErrorToFile("PlatinumPigs", "CreateRequestedHotKey", Me.m_intControllerNumber, , ex.ToString)
        End Try

    End Sub

    Protected Overrides Function EnableDisableTablesSetpointBtn(Optional ByVal SetPointTableName As String = "") As Boolean
        ' With no argument, the name of the current TableObj's type is checked.
        If SetPointTableName = "" Then SetPointTableName = TableObj.GetType.Name
        ' Names missing from the list return False. "LightForFeedDays" also returns False, and any
        ' other listed name is decided by the base.
        If Me.m_listStrTablesWithSetPoint.Contains(SetPointTableName) Then
            If SetPointTableName = "LightForFeedDays" Then
                Return False
            Else
                Return MyBase.EnableDisableTablesSetpointBtn(SetPointTableName)
            End If
        Else
            Return False
        End If

    End Function

    Protected Overrides Sub DeviceMenuTablesSetPointReference()

        ' A WaterAndFeed table gets the pig water and feed table as its set point source, and the
        ' base reference logic still runs afterward.
        If Me.CheckTableObjName(TableObj, "WaterAndFeed", Nothing) Then
            SetTableObj = New PlatinumPigs.Sys_WaterAndFeedPig
        End If
        MyBase.DeviceMenuTablesSetPointReference()
    End Sub

    Protected Overrides Sub ManagementMenuTablesSetPointReference()
        ' Unlike the device version, a match here skips the base call entirely, so the alarm set
        ' point is always Sys_Alarm_Setting.
        If Me.CheckTableObjName(TableObj, "AlarmSetting", Nothing) Then
            SetTableObj = New Ralsator.Sys_Alarm_Setting
        Else
            MyBase.ManagementMenuTablesSetPointReference()
        End If

    End Sub


End Class
