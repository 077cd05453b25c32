' Holds program settings as value-type structures: communication timing and connection lists,
' print range, upload targets, skins, debug switches, main-screen parameter sets and lists of
' controller IDs. Most structures have an Initialize (or init/initialize) that sets defaults and a
' copy_exist_set that rebuilds the receiver from a stored instance. copy_exist_set copies each
' field only when has_valid_value accepts it, and most versions catch exceptions and log them with
' WriteErrorToFile. Structures that own a list or array must be initialized before Add, copy or
' lookup calls touch it. Communication_Config_set drives its three parts through the same two
' calls.
Imports System.Xml
Imports System.IO
Imports DalnoMex
Imports DalnoMex.Utilities

#Region " Structures "

''' <summary>
''' Keeps one SiteMainScreenParameters per transport device. The list index is the numeric value of
''' a TransportDevices member.
''' </summary>
Public Structure MainScreenSet
    Public ClearSet As Boolean
    Public SitesMainScreen As List(Of SiteMainScreenParameters)
    ''' <summary>
    ''' Creates six fresh entries, so connType values 0 through 5 index a valid slot. ClearSet ends
    ''' True.
    ''' </summary>
    Public Sub initialize()
        SitesMainScreen = New List(Of SiteMainScreenParameters)
        Dim exist_set As SiteMainScreenParameters

        For i = 0 To 5
            exist_set = New SiteMainScreenParameters
            exist_set.initialize()
            SitesMainScreen.Add(exist_set)
        Next
        ClearSet = True
    End Sub

    ''' <summary>
    ''' Builds a deep copy: each site's parameter list is rebuilt from new
    ''' MainScreenParameterDefinition objects, so no list is shared with the source.
    ''' </summary>
    Public Sub copy_exist_set(ByVal exist_set As MainScreenSet)
        Dim currentSiteMainScreen As SiteMainScreenParameters
        ' Runs before the checks, so even an early exit leaves six empty entries and ClearSet set
        ' to True.
        initialize()


        If IsNothing(exist_set) Then
            Exit Sub
        End If

        If exist_set.SitesMainScreen Is Nothing Then
            Exit Sub
        End If
        ' Reads six source entries by position. Each slot is replaced by RemoveAt/Insert because
        ' the list indexer returns a copy of the structure, so a copied value cannot be written
        ' back in place.
        For i = 0 To 5

            currentSiteMainScreen = New SiteMainScreenParameters
            currentSiteMainScreen.copy_exist_set(exist_set.SitesMainScreen(i))
            SitesMainScreen.RemoveAt(i)
            SitesMainScreen.Insert(i, currentSiteMainScreen)

        Next

        If has_valid_value(exist_set.ClearSet, Nothing, True) Then ClearSet = exist_set.ClearSet

    End Sub


    ''' <summary>
    ''' The indexer returns a copy of the site structure, but that copy holds the same
    ''' ParametersList reference. CopyParamsSet therefore refills the stored list.
    ''' </summary>
    Public Sub copy_set(ByVal connType As TransportDevices, SrcSet As List(Of MainScreenParameterDefinition))
        SitesMainScreen(connType).CopyParamsSet(SrcSet)
    End Sub

    ''' <summary>
    ''' Returns the live list rather than a copy, so a caller's changes to it alter the stored set.
    ''' </summary>
    Public Function MainScreenParameters(ByVal connType As TransportDevices) As List(Of MainScreenParameterDefinition)
        Return SitesMainScreen(connType).ParametersList
    End Function

    ''' <summary>
    ''' Empties the stored list through the shared reference, as in copy_set. The site entry itself
    ''' stays in place.
    ''' </summary>
    Public Sub Clear(ByVal connType As TransportDevices)
        SitesMainScreen(connType).ParametersList.Clear()
    End Sub
End Structure

''' <summary>
''' A list of parameter definitions for one site. ParametersList must exist, through initialize or
''' copy_exist_set, before CopyParamsSet is called.
''' </summary>
Public Structure SiteMainScreenParameters
    Public ParametersList As List(Of MainScreenParameterDefinition)

    Public Sub copy_exist_set(ByVal exist_set As SiteMainScreenParameters)
        Dim currentParameter As MainScreenParameterDefinition

        ' Gives this structure its own new list before anything is copied, so it never aliases the
        ' source's list. A source with no list leaves it empty.
        initialize()

        If IsNothing(exist_set) Then
            Exit Sub
        End If

        If IsNothing(exist_set.ParametersList) Then
            Exit Sub
        End If

        CopyParamsSet(exist_set.ParametersList)
    End Sub

    ''' <summary>
    ''' Clears the current list, then adds one new MainScreenParameterDefinition per source item,
    ''' each filled by Copy. A source of three items gives exactly three new objects in the same
    ''' order.
    ''' </summary>
    Public Sub CopyParamsSet(SrcSet As List(Of MainScreenParameterDefinition))
        Dim currentParameter As MainScreenParameterDefinition
        Dim i As Integer = 0

        ParametersList.Clear()

        For i = 0 To SrcSet.Count - 1
            currentParameter = New MainScreenParameterDefinition
            currentParameter.Copy(SrcSet.Item(i))
            ParametersList.Add(currentParameter)
        Next
    End Sub

    Public Sub initialize()
        ParametersList = New List(Of MainScreenParameterDefinition)
    End Sub
End Structure

''' <summary>
''' Keeps IDs as decimal strings in a string array. Initialize, or copy_exist_set, must run before
''' Add because Add reads the array's length.
''' </summary>
Public Structure lost_controller_ID_Number
    Public lost_controller_IDs() As String
    Public Sub Initialize()
        ' One empty slot; Add grows the array when no empty slot is left.
        ReDim lost_controller_IDs(0)
        lost_controller_IDs(0) = ""
    End Sub
    ''' <summary>
    ''' Fills the first empty slot, or grows the array by one and appends when no slot is empty.
    ''' A Nothing element counts as empty because VB compares Nothing equal to "".
    ''' </summary>
    Public Sub Add(id_number As Byte)
        ' SearchedValue is assigned just before Array.Exists runs FindItemInArray over every
        ' element. A True result means the ID is already listed, and nothing changes.
        SearchedValue = id_number.ToString
        If Array.Exists(Of String)(lost_controller_IDs, AddressOf DalnoMex.Utilities.FindItemInArray) Then Exit Sub

        For i As Short = 0 To lost_controller_IDs.Length - 1
            If lost_controller_IDs(i) = "" Then
                ' The Byte is stored as its decimal text. With {"3", ""}, Add(7) fills slot 1 and
                ' gives {"3", "7"}.
                lost_controller_IDs(i) = id_number
                Exit Sub
            End If
        Next

        ' Grows the array by one element. Continuing the example, Add(9) turns {"3", "7"} into
        ' {"3", "7", "9"}.
        ReDim Preserve lost_controller_IDs(lost_controller_IDs.Length)
        lost_controller_IDs(lost_controller_IDs.Length - 1) = id_number


    End Sub
    Public Sub Clear()
        Initialize()
    End Sub
    Public Sub copy_exist_set(ByVal exist_set As lost_controller_ID_Number)
        Try
            ReDim lost_controller_IDs(0)             ' fix xml file bug

            If exist_set.lost_controller_IDs Is Nothing Then Exit Sub


            ' The array grows one slot per source element, so it ends with the source's length. A
            ' slot whose source value has_valid_value rejects stays Nothing. An empty source array
            ' leaves one Nothing slot.
            For i = 0 To exist_set.lost_controller_IDs.Length - 1

                ReDim Preserve lost_controller_IDs(i)

                If has_valid_value(exist_set.lost_controller_IDs(i), Nothing, Nothing) Then lost_controller_IDs(i) = exist_set.lost_controller_IDs(i)
            Next

        Catch ex As Exception
            WriteErrorToFile("clsXML", "lost_controller_ID_Number - copy_exit_set", 0, 0, ex.ToString)
        End Try
    End Sub
End Structure

''' <summary>
''' Same storage as lost_controller_ID_Number, but Add reuses only slot 0 when it is empty and
''' otherwise appends.
''' </summary>
Public Structure exist_controller_ID_Number
    Public exist_controller_IDs() As String
    Public Sub Initialize()
        ReDim exist_controller_IDs(0)
        exist_controller_IDs(0) = ""
    End Sub
    Public Sub Add(id_number As Byte)
        SearchedValue = id_number.ToString
        ' The duplicate search runs only once slot 0 is filled. For an empty array, Add(5) just
        ' writes "5" into slot 0.
        If exist_controller_IDs(0) <> "" Then
            If Array.Exists(Of String)(exist_controller_IDs, AddressOf DalnoMex.Utilities.FindItemInArray) Then
                Exit Sub
            End If
        Else
            exist_controller_IDs(0) = id_number
            Exit Sub
        End If

        ' An empty slot after position 0 is never reused. {"5", ""} plus Add(8) becomes {"5", "",
        ' "8"}.
        ReDim Preserve exist_controller_IDs(exist_controller_IDs.Length)
        exist_controller_IDs(exist_controller_IDs.Length - 1) = id_number

    End Sub
    Public Sub Clear()
        Initialize()

    End Sub
    Public Sub copy_exist_set(ByVal exist_set As exist_controller_ID_Number)
        Try
            ReDim exist_controller_IDs(0)         ' fix xml file bug
            If exist_set.exist_controller_IDs Is Nothing Then Exit Sub


            ' Like the lost-ID copy, the result has the source's length, and rejected entries stay
            ' Nothing.
            For i = 0 To exist_set.exist_controller_IDs.Length - 1
                ReDim Preserve exist_controller_IDs(i)
                If has_valid_value(exist_set.exist_controller_IDs(i), Nothing, Nothing) Then exist_controller_IDs(i) = exist_set.exist_controller_IDs(i)
            Next
        Catch ex As Exception
            WriteErrorToFile("clsXML", "exist_controller_ID_Number - copy_exit_set", 0, 0, ex.ToString)
        End Try
    End Sub
End Structure

''' <summary>
''' Print range for a table. Each field is carried over on its own, so a rejected field keeps
''' whatever value the receiver already had.
''' </summary>
<Serializable()> Public Structure Table_Print_Setup
    Public PrintAll As Boolean
    Public PrintAllColumn As Boolean
    Public StartColumn As Integer
    Public EndColumn As Integer
    Public StartRow As Integer
    Public EndRow As Integer

    Public Sub copy_exist_set(ByVal exist_set As Table_Print_Setup)
        Try
            If has_valid_value(exist_set.PrintAll, Nothing, Nothing) Then PrintAll = exist_set.PrintAll
            If has_valid_value(exist_set.PrintAllColumn, Nothing, Nothing) Then PrintAllColumn = exist_set.PrintAllColumn
            If has_valid_value(exist_set.StartColumn, Nothing, Nothing) Then StartColumn = exist_set.StartColumn
            If has_valid_value(exist_set.EndColumn, Nothing, Nothing) Then EndColumn = exist_set.EndColumn
            If has_valid_value(exist_set.StartRow, Nothing, Nothing) Then StartRow = exist_set.StartRow
            If has_valid_value(exist_set.EndRow, Nothing, Nothing) Then EndRow = exist_set.EndRow

        Catch ex As Exception
            WriteErrorToFile("clsXML", "Table_Print_Setup - copy_exit_set", 0, 0, ex.ToString)
        End Try
    End Sub
End Structure

''' <summary>
''' Upload target settings held as plain strings, including Port. Nothing here parses or checks
''' their format.
''' </summary>
<Serializable()> Public Structure UploadToRemoteFTP_Setting
    Public URL As String
    Public Port As String
    Public Folder As String
    Public UserName As String
    Public PWD As String
    ''' <summary>
    ''' Copies each string only when has_valid_value accepts it. Otherwise the receiver keeps its
    ''' current value.
    ''' </summary>
    Public Sub copy_exist_set(ByVal exist_set As UploadToRemoteFTP_Setting)
        If IsNothing(exist_set) Then Exit Sub
        If has_valid_value(exist_set.URL, , "") Then URL = exist_set.URL
        If has_valid_value(exist_set.Port, , "") Then Port = exist_set.Port
        If has_valid_value(exist_set.Folder, , "") Then Folder = exist_set.Folder

        If has_valid_value(exist_set.UserName, , "") Then UserName = exist_set.UserName

        If has_valid_value(exist_set.PWD, , "") Then PWD = exist_set.PWD

    End Sub

End Structure

''' <summary>
''' Mail upload settings. Initialize must run first, because copy_exist_set appends to
''' AddressesSetting and AddressesSelectedForReceive walks it.
''' </summary>
<Serializable()> Public Structure UploadToEmail_Setting
    Public AddressesSetting As List(Of MailAddress_Setting)
    Public Sender As String
    Public Subject As String
    Public Sub Initialize()
        AddressesSetting = New List(Of MailAddress_Setting)
    End Sub
    Public Sub copy_exist_set(ByVal exist_set As UploadToEmail_Setting)
        If IsNothing(exist_set) Then Exit Sub
        Dim SingleAadress As MailAddress_Setting

        ' New copies are appended after any addresses already in the list. Existing entries are
        ' not cleared.
        If exist_set.AddressesSetting IsNot Nothing Then
            For i = 0 To exist_set.AddressesSetting.Count - 1
                SingleAadress = New MailAddress_Setting
                SingleAadress.copy_exist_set(exist_set.AddressesSetting(i))
                AddressesSetting.Add(SingleAadress)
            Next

        End If
        If has_valid_value(exist_set.Sender, , "") Then Sender = exist_set.Sender
        ' The default handed to has_valid_value differs from Sender's; this is the subject text
        ' used when the stored value is not accepted.
        If has_valid_value(exist_set.Subject, , "Excel Of Collect Result") Then Subject = exist_set.Subject

    End Sub
    ''' <summary>
    ''' Returns only the addresses flagged SelectedForSendTo, in list order. For {a: True, b: False,
    ''' c: True} the result is {a, c}.
    ''' </summary>
    Public Function AddressesSelectedForReceive() As List(Of String)
        Dim retList As New List(Of String)

        For i = 0 To AddressesSetting.Count - 1
            If AddressesSetting(i).SelectedForSendTo Then retList.Add(AddressesSetting(i).Address)
        Next

        Return retList

    End Function
End Structure

Public Structure MailAddress_Setting
    Public Address As String
    Public SelectedForSendTo As Boolean
    ''' <summary>
    ''' Each field is copied only when accepted. The receiver starts from a new structure, so a
    ''' rejected field stays at its default value.
    ''' </summary>
    Public Sub copy_exist_set(ByVal exist_set As MailAddress_Setting)
        If has_valid_value(exist_set.Address, , "") Then Address = exist_set.Address
        If has_valid_value(exist_set.SelectedForSendTo, , False) Then SelectedForSendTo = exist_set.SelectedForSendTo
    End Sub

End Structure

<Serializable()> Public Structure Skin_Definition
    Public SkinsID As String
    Public ProductLogo As String
    Public ProductIcon As String
    Public WebSite As String
    Public SupportMail As String
    Public FarmGuardImage As String
    Public Sub init()
    End Sub

End Structure

''' <summary>
''' A list of skins plus the index of the active one. Active_Skin is used as a position in Skins.
''' </summary>
<Serializable()> Public Structure Skin_Setting
    Public Skins() As Skin_Definition
    Public Active_Skin As Integer
    ''' <summary>
    ''' Creates exactly two skins and selects the first. The numeric IDs are stored in the string
    ''' field as "1" and "2".
    ''' </summary>
    Public Sub init()
        ReDim Skins(1)
        Skins(0).SkinsID = 1
        Skins(0).ProductLogo = "logo.jpg"
        Skins(0).ProductIcon = "ProductIcon.ico"
        Skins(0).WebSite = "http://www.vendor.example"
        Skins(0).SupportMail = "mailto:support@vendor.example"
        Skins(0).FarmGuardImage = "FarmGuard.jpg"

        Skins(1).SkinsID = 2
        Skins(1).ProductLogo = "logo.jpg"
        Skins(1).ProductIcon = "ProductIcon.ico"
        Skins(1).WebSite = "http://www.partner.example"
        Skins(1).SupportMail = ""
        Skins(1).FarmGuardImage = "FarmGuard.jpg"
        Active_Skin = 0
    End Sub

    ''' <summary>
    ''' Calls init first, so the first two skins always start from the built-in definitions.
    ''' </summary>
    Public Sub copy_exist_set(ByVal exist_set As Skin_Setting)
        Try
            init()
            If exist_set.Skins IsNot Nothing Then
                For i = 0 To exist_set.Skins.Length - 1
                    ' Resizing on each pass leaves Skins with the source's length. A one-skin
                    ' source drops the second default. A three-skin source adds a third entry that
                    ' has only SkinsID filled.
                    ReDim Preserve Skins(i)
                    ' SkinsID is the only field taken from the source. Logo, icon, website, mail
                    ' and image keep init's values.
                    If has_valid_value(exist_set.Skins(i).SkinsID, , Nothing) Then Skins(i).SkinsID = exist_set.Skins(i).SkinsID

                Next

                ' Active_Skin is read only when the source has a skins array. Otherwise init's 0
                ' remains.
                If has_valid_value(exist_set.Active_Skin, , 0) Then Active_Skin = exist_set.Active_Skin
            End If
        Catch ex As Exception
            WriteErrorToFile("clsXML", "Skin_Setting - copy_exit_set", 0, 0, ex.ToString)
        End Try


    End Sub

End Structure

#Region " Communication "
''' <summary>
''' Setting XML
'''     Communication
''' 
''' </summary>
<Serializable()> Public Structure Common_Communication
    Public WaitTimeToDisconnect As Integer

    ''' <summary>
    ''' Default disconnect wait is 60, in the same units the 30 floor below uses.
    ''' </summary>
    Public Sub Initialize()
        WaitTimeToDisconnect = 60
    End Sub


    Public Sub copy_exist_set(ByVal exist_set As Common_Communication)
        Try
            ' A stored 10 is raised to 30, while 45 is kept. A rejected value keeps the receiver's
            ' current value, which the same floor then checks.
            If has_valid_value(exist_set.WaitTimeToDisconnect, , 60) Then WaitTimeToDisconnect = exist_set.WaitTimeToDisconnect
            ' Wait time less then 30 sec may couse trouble at debug - write limitition in property window.
            If WaitTimeToDisconnect < 30 Then WaitTimeToDisconnect = 30
        Catch ex As Exception
            WriteErrorToFile("clsXML", "Common_Communication - copy_exit_set", 0, 0, ex.ToString)
        End Try
    End Sub

End Structure

''' <summary>
''' Setting XML
'''     Communication
''' 
''' </summary>
<Serializable()> Public Structure Modem_Communication
    ''' <summary>
    ''' Modem AT command wait time for response from modem
    ''' </summary>
    Public ModemCmdTestTimeOut As Integer
    ''' <summary>
    ''' Query method name stored as text. The default string is restored by Initialize and used as
    ''' has_valid_value's default on copy.
    ''' </summary>
    Public modem_query_method As String
    Public Sub Initialize()
        ModemCmdTestTimeOut = 500
        modem_query_method = "MQM_POTS_WITH_OPEN_FILE_AND_AT_CMD"
    End Sub


    ''' <summary>
    ''' The timeout and the method are each accepted on their own. A rejected one leaves the
    ''' receiver's existing value.
    ''' </summary>
    Public Sub copy_exist_set(ByVal exist_set As Modem_Communication)
        Try
            If has_valid_value(exist_set.ModemCmdTestTimeOut, , 500) Then ModemCmdTestTimeOut = exist_set.ModemCmdTestTimeOut
            If has_valid_value(exist_set.modem_query_method, "", "MQM_POTS_WITH_OPEN_FILE_AND_AT_CMD") Then modem_query_method = exist_set.modem_query_method
        Catch ex As Exception
            WriteErrorToFile("clsXML", "Modem_Communication - copy_exit_set", 0, 0, ex.ToString)
        End Try

    End Sub

End Structure

''' <summary>
''' Setting XML
'''     Communication
''' </summary>
<Serializable()> Public Structure Internet_Communication
    ''' <summary>
    ''' Ordered list of server URLs. LastUsedURL is kept separately and is not required to appear in
    ''' the list.
    ''' </summary>
    Public URL As List(Of String)
    Public LastUsedURL As String
    Public DirectInternetConnection As Boolean
    Public DirectInternetConnectionActive As Boolean
    Public Sub Initialize()
        URL = New List(Of String)(New String() {"http://www.portal.example/", "http://www.portal-us.example/", "http://www.portal-cn.example/"})
        ' When the product name contains "Farm", the first default URL is dropped, leaving two
        ' entries.
        If My.Application.Info.ProductName.Contains("Farm") And URL.Contains("http://www.portal.example/") Then
            URL.Remove("http://www.portal.example/")
        End If
        LastUsedURL = "http://www.portal.example/"
        DirectInternetConnection = False
        DirectInternetConnectionActive = False

    End Sub


    ''' <summary>
    ''' Starts from the defaults, then merges stored URLs lowercased and skips any already present.
    ''' Defaults come first and stored extras follow in their stored order.
    ''' </summary>
    Public Sub copy_exist_set(ByVal exist_set As Internet_Communication)
        Try
            Initialize()
            If exist_set.URL IsNot Nothing Then
                For Each u In exist_set.URL
                    If Not URL.Contains(u.ToLower) Then
                        URL.Add(u.ToLower)
                    End If
                Next
            End If
            ' The freshly initialized LastUsedURL is passed as has_valid_value's default argument.
            If has_valid_value(exist_set.LastUsedURL, , LastUsedURL) Then LastUsedURL = exist_set.LastUsedURL
            If has_valid_value(exist_set.DirectInternetConnection, , False) Then DirectInternetConnection = exist_set.DirectInternetConnection
            If has_valid_value(exist_set.DirectInternetConnectionActive, , False) Then DirectInternetConnectionActive = exist_set.DirectInternetConnectionActive
            ' A connection flag cannot stay set without the active flag. Stored True/False comes
            ' out as False/False.
            If Not DirectInternetConnectionActive Then DirectInternetConnection = False


            ' The removal is repeated because the merge above may have added the excluded URL back
            ' from the stored list.
            If My.Application.Info.ProductName.Contains("Farm") And URL.Contains("http://www.portal.example/") Then
                URL.Remove("http://www.portal.example/")
            End If

        Catch ex As Exception
            WriteErrorToFile("clsXML", "Internet_Communication - copy_exit_set", 0, 0, ex.ToString)
        End Try

    End Sub

End Structure

''' <summary>
''' Groups the three communication parts, so one call initializes or copies all of them.
''' </summary>
<Serializable()> Public Structure Communication_Config_set
    Public modem_comm_params As Modem_Communication
    Public internet_comm_params As Internet_Communication
    Public common_comm_params As Common_Communication

    ''' <summary>
    ''' clear_all resets every part, and the three specific values reset one part each. Any other
    ''' Preferences_Parts value changes nothing.
    ''' </summary>
    Public Sub Initialize(Optional init_part As Preferences_Parts = Preferences_Parts.clear_all)
        Select Case init_part
            Case Preferences_Parts.clear_all
                common_comm_params.Initialize()
                modem_comm_params.Initialize()
                internet_comm_params.Initialize()
            Case Preferences_Parts.common_communication_params
                common_comm_params.Initialize()
            Case Preferences_Parts.modem_communication_params
                modem_comm_params.Initialize()
            Case Preferences_Parts.internet_communication_params
                internet_comm_params.Initialize()
        End Select
    End Sub

    ''' <summary>
    ''' Copies the common, modem and internet parts in that order. Each part also catches and logs
    ''' its own errors, so a failure in one does not stop the next.
    ''' </summary>
    Public Sub copy_exist_set(ByVal exist_set As Communication_Config_set)
        Try
            common_comm_params.copy_exist_set(exist_set.common_comm_params)
            modem_comm_params.copy_exist_set(exist_set.modem_comm_params)
            internet_comm_params.copy_exist_set(exist_set.internet_comm_params)

        Catch ex As Exception
            WriteErrorToFile("clsXML", "Communication_Config_set - copy_exit_set", 0, 0, ex.ToString)
        End Try

    End Sub

End Structure

#End Region


#Region " Debug setup "
''' <summary>
''' Main-screen refresh time and column visibility. The refresh time has a floor of 500.
''' </summary>
<Serializable()> Public Structure MainScreen_Parameters
    Public main_screen_reafresh_time As Integer
    Public HideUnUsedCollumn As Boolean
    Public Sub Initialize()
        main_screen_reafresh_time = 500
        HideUnUsedCollumn = False
    End Sub
    Public Sub copy_exist_set(ByVal exist_set As MainScreen_Parameters)
        Try
            ' An accepted value below 500 is raised to 500, so 200 becomes 500 and 800 is kept. A
            ' rejected value leaves the current time unchanged.
            If has_valid_value(exist_set.main_screen_reafresh_time, , 500) Then
                If exist_set.main_screen_reafresh_time < 500 Then
                    main_screen_reafresh_time = 500
                Else
                    main_screen_reafresh_time = exist_set.main_screen_reafresh_time
                End If
            End If
            If has_valid_value(exist_set.HideUnUsedCollumn, , False) Then HideUnUsedCollumn = exist_set.HideUnUsedCollumn
        Catch ex As Exception
            WriteErrorToFile("clsXML", "MainScreen_Parameters - copy_exit_set", 0, 0, ex.ToString)
        End Try


    End Sub

End Structure
''' <summary>
''' Debug and logging switches. This structure has no copy_exist_set, so copying it needs separate
''' code.
''' </summary>
<Serializable()> Public Structure Debug_Setting
    Public show_hex As Boolean
    Public show_main_screen_data_transportion_in_logger As Boolean
    Public save_controller_buffer As Boolean
    Public keep_saving_main_screen As Boolean
    Public internet_debug_mode As Boolean
    Public internet_debug_IP As String
    Public internet_debug_Port As String
    Public delete_logger_file_at_app_startup As Boolean
    Public show_serial_comm_event_handler_in_logger As Boolean
    Public log_application_start_sequence As Boolean
    Public LogCommPortScan As Boolean
    Public log_modem_test As Boolean
    Public LogStandardTableRead As Boolean
    Public LogMainScreenThread As Boolean
    Public LogScanProcess As Boolean
    Public ShowProtocolErrors As Boolean
    Public log_fast_history_loading_and_validating As Boolean
    Public logHistoryReadProcess As Boolean
    Public StartScanWithImage As Boolean
    Public LogUploadProcess As Boolean
    Public LogAlarmProcess As Boolean
    Public EneableSiloEvents As Boolean
    Public CollectSiloEvents As Boolean
    Public CollectSiloEventsSupportingControllersVersion As List(Of String)
    Public SiloEventsCollectResolution As COLLECT_RESULOTION
    Public LeakDebug As Boolean
    Public HideMessageForm As Boolean
    Public PreventScanningAtStartup As Boolean
    Public SlowMainScreenThread As Boolean
    Public MainScreenHoldoutTimeInMiliSeconds As Integer
    Public WriteOffLineMode As Boolean
    ''' <summary>
    ''' Resets most switches to False, the collect resolution to one event per minute and the
    ''' holdout time to 0. show_hex, show_main_screen_data_transportion_in_logger,
    ''' save_controller_buffer, keep_saving_main_screen, internet_debug_mode, internet_debug_IP and
    ''' internet_debug_Port are not assigned and keep their current values.
    ''' </summary>
    Public Sub Initialize()
        delete_logger_file_at_app_startup = False
        show_serial_comm_event_handler_in_logger = False
        logHistoryReadProcess = False
        log_application_start_sequence = False
        LogCommPortScan = False
        log_modem_test = False
        LogMainScreenThread = False
        LogScanProcess = False
        ShowProtocolErrors = False
        log_fast_history_loading_and_validating = False
        StartScanWithImage = False
        LogStandardTableRead = False
        LogUploadProcess = False
        LogAlarmProcess = False
        EneableSiloEvents = False
        CollectSiloEvents = False
        SiloEventsCollectResolution = COLLECT_RESULOTION.ONE_EVENT_PER_MINUTE
        LeakDebug = False
        ' Each call builds a new two-entry list of controller version strings, replacing any list
        ' held before.
        CollectSiloEventsSupportingControllersVersion = New List(Of String)(New String() {"4.07r10", "4.07r12"})
        HideMessageForm = False
        PreventScanningAtStartup = False
        SlowMainScreenThread = False
        MainScreenHoldoutTimeInMiliSeconds = 0
        WriteOffLineMode = False
    End Sub
End Structure

#End Region

#End Region
