' Holds the data-collection settings and the saved application configuration. CollectPreferences
' carries the output separator, the output-format flags, the target folder and the upload method,
' and can be filled from another instance or from an XML element. FarmCollectDefinition keeps one
' HouseCollectSet per house number, each listing the table names chosen for collection, and guards
' its main add and read paths with a private lock object. Config groups many settings structures:
' initialize fills them with defaults, copy_exist_set then overlays values from a loaded Config,
' and Save serializes the whole structure to Config.xml. AutoCollectSetting works out from the
' collect time and interval whether a collection falls due within the next minute.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.IO
Imports DalnoMex
Imports DalnoMex.Utilities
Imports DalnoMex.modConsts

Public Structure CollectPreferences
    Public SelectedUploadMethod As String
    Public Seperator As String    'The String separator between the Values
    Public CollectToAscii As Boolean
    Public CollectToExcel As Boolean
    Public CollectDir As String
    Public Sub initialize()
        Seperator = ","    'The String separator between the Values
        CollectToAscii = True
        CollectToExcel = True
        CollectDir = My.Application.Info.DirectoryPath
        SelectedUploadMethod = "NONE"
    End Sub

    ''' <summary>
    ''' Defaults are applied first, so each field that exist_set does not supply through
    ''' has_valid_value keeps its value from initialize.
    ''' </summary>
    Public Sub copy_exist_set(exist_set As CollectPreferences)
        initialize()
        If IsNothing(exist_set) Then Exit Sub
        With exist_set
            If has_valid_value(.Seperator, Nothing, ",") Then Seperator = exist_set.Seperator
            If has_valid_value(.CollectToAscii, Nothing, True) Then CollectToAscii = exist_set.CollectToAscii
            If has_valid_value(.CollectToExcel, Nothing, True) Then CollectToExcel = exist_set.CollectToExcel
            If has_valid_value(.CollectDir, Nothing, My.Application.Info.DirectoryPath) Then CollectDir = exist_set.CollectDir
            If has_valid_value(.SelectedUploadMethod, Nothing, "NONE") Then SelectedUploadMethod = exist_set.SelectedUploadMethod
        End With
    End Sub

    ''' <summary>
    ''' Each of the five child elements must be present: Element returns Nothing for a missing name,
    ''' and reading its Value then throws out of this method. CBool turns text such as "True" or
    ''' "False" into the flags.
    ''' </summary>
    Public Sub copy_exist_set(exist_set As XElement)
        initialize()
        If IsNothing(exist_set) Then
            Exit Sub
        End If

        With exist_set
            If has_valid_value(.Element("Seperator").Value, Nothing, ",") Then Seperator = exist_set.Element("Seperator").Value
            If has_valid_value(.Element("CollectToAscii").Value, Nothing, True) Then CollectToAscii = CBool(exist_set.Element("CollectToAscii").Value)
            If has_valid_value(.Element("CollectToExcel").Value, Nothing, True) Then CollectToExcel = CBool(exist_set.Element("CollectToExcel").Value)
            If has_valid_value(.Element("CollectDir").Value, Nothing, My.Application.Info.DirectoryPath) Then CollectDir = exist_set.Element("CollectDir").Value
            If has_valid_value(.Element("SelectedUploadMethod").Value, Nothing, "NONE") Then SelectedUploadMethod = exist_set.Element("SelectedUploadMethod").Value
        End With
    End Sub

    ''' <summary>
    ''' Unlike copy_exist_set, this copies all five fields as they are, with no reset to defaults
    ''' and no checks.
    ''' </summary>
    Public Sub Copy(SrcSet As CollectPreferences)
        Seperator = SrcSet.Seperator    'The String separator between the Values
        CollectToAscii = SrcSet.CollectToAscii
        CollectToExcel = SrcSet.CollectToExcel
        CollectDir = SrcSet.CollectDir
        SelectedUploadMethod = SrcSet.SelectedUploadMethod
    End Sub
End Structure
Public Class FarmCollectDefinition
    Public FarmName As String
    Public CollectPreferences As CollectPreferences
    Public HousesToCollect As List(Of HouseCollectSet)

    ''' <summary>
    ''' Lock object for GetSelectedTablesForCollect, AddHouse and IsTableSelectedForCollectInHouse;
    ''' the other members read and change HousesToCollect without taking it. initialize replaces it
    ''' with a new object.
    ''' </summary>
    Private m_objSynch As Object
    Public Sub New()
        initialize()
    End Sub
    Public Sub New(ByVal FarmName As String)
        initialize()
        Me.FarmName = FarmName
    End Sub

    Public Sub initialize()
        FarmName = String.Empty
        m_objSynch = New Object
        CollectPreferences = New CollectPreferences
        ' CollectPreferences is a structure held in a field, so this call changes the stored value
        ' in place rather than a copy of it.
        CollectPreferences.initialize()
        HousesToCollect = New List(Of HouseCollectSet)
    End Sub


    ''' <summary>
    ''' FarmName is not copied and stays empty after initialize. The HouseCollectSet objects are
    ''' added by reference, so both definitions share the same house entries and their table lists.
    ''' </summary>
    Public Sub copy_exist_set(exist_set As FarmCollectDefinition)
        initialize()
        If IsNothing(exist_set) Then Exit Sub

        CollectPreferences.copy_exist_set(exist_set.CollectPreferences)

        If exist_set.HousesToCollect IsNot Nothing Then
            For Each httc In exist_set.HousesToCollect
                HousesToCollect.Add(httc)
            Next
        End If

    End Sub
    Public Sub Clear()
        DisposeObject(CollectPreferences)
        DisposeObject(HousesToCollect)
        initialize()
    End Sub
    ''' <summary>
    ''' A list holding only one entry whose HouseNumber is 0 counts as no selection. For example,
    ''' [house 0] gives 0, while [house 3] gives 1. A result of 0 also calls initialize, which
    ''' resets FarmName, the preferences and the lock object as well as the list.
    ''' </summary>
    Public Function TotalHousesSelectedForCollect() As Integer
        Dim NumberOfHousesSelectedForCollect As Integer

        NumberOfHousesSelectedForCollect = HousesToCollect.Count
        If NumberOfHousesSelectedForCollect = 1 Then
            If HousesToCollect.Item(0).HouseNumber = 0 Then NumberOfHousesSelectedForCollect = 0
        End If
        If NumberOfHousesSelectedForCollect = 0 Then
            initialize()
        End If

        Return NumberOfHousesSelectedForCollect
    End Function
    ''' <summary>
    ''' Numbers come back in list order, and a house 0 entry is included here even though
    ''' TotalHousesSelectedForCollect treats it as no selection.
    ''' </summary>
    Public Function GetHousesIDsSelectedForCollect() As List(Of Integer)
        Dim HouseNumbers As New List(Of Integer)

        If HousesToCollect.Count = 0 Then
            Return HouseNumbers
        End If

        HouseNumbers = (From x In HousesToCollect Select x.HouseNumber).ToList

        Return HouseNumbers
    End Function
    Public Function GetSelectedTablesForCollect(ByVal HouseNumber As Integer) As List(Of String)
        Dim TablesSelectForCollect As New List(Of String)

        ' This count check can reset the whole definition as a side effect (see
        ' TotalHousesSelectedForCollect).
        If TotalHousesSelectedForCollect() = 0 Then Return TablesSelectForCollect
        SyncLock m_objSynch
            If HouseExist(HouseNumber) Then
                Dim x = GetHouseSet(HouseNumber)
                ' The names are copied into a new list, so the caller can change the result
                ' without touching the stored selection.
                TablesSelectForCollect.AddRange(x.SelectedTables)
            End If
        End SyncLock
        Return TablesSelectForCollect
    End Function
    ''' <summary>
    ''' A house that is already listed is removed and replaced, so adding through here keeps house
    ''' numbers unique. The new entry goes to the end of the list, and a Nothing list leaves it with
    ''' no tables.
    ''' </summary>
    Public Sub AddHouse(ByVal HouseNumber As Integer, ByVal SelectedTableList As List(Of String))
        Dim x As HouseCollectSet
        SyncLock m_objSynch
            If HouseExist(HouseNumber) Then
                x = GetHouseSet(HouseNumber)
                HousesToCollect.Remove(x)
                DisposeObject(x)
            End If
            x = New HouseCollectSet
            x.HouseNumber = HouseNumber
            If SelectedTableList IsNot Nothing Then
                x.SelectedTables.AddRange(SelectedTableList)
            End If
            HousesToCollect.Add(x)
        End SyncLock
    End Sub
    Public Sub RemoveHouse(ByVal HouseNumber As Integer)
        Dim x As HouseCollectSet
        If HouseExist(HouseNumber) Then
            x = GetHouseSet(HouseNumber)
            HousesToCollect.Remove(x)
            DisposeObject(x)
        End If
    End Sub

    Public Function IsTableSelectedForCollectInHouse(ByVal HouseNumber As Integer, ByVal TableName As String) As Boolean
        Dim houseSet As HouseCollectSet
        SyncLock m_objSynch
            If HouseExist(HouseNumber) Then
                houseSet = GetHouseSet(HouseNumber)
                Return houseSet.SelectedTables.Contains(TableName)
            End If
            Return False
        End SyncLock
    End Function

    ''' <summary>
    ''' Counts the houses whose SelectedTables is not empty; one such house is enough to return
    ''' True.
    ''' </summary>
    Public Function IsAnyTableSelectedForCollectInFarm() As Boolean
        If HousesToCollect.Count = 0 Then Return False
        Dim housesWithSelectedTables As Integer = (From x In HousesToCollect Where x.IsAnyTableSelectedForCollectInFarm).LongCount
        If housesWithSelectedTables > 0 Then Return True
        Return False
    End Function

    Private Function HouseExist(ByVal HouseNumber As Integer) As Boolean
        If HousesToCollect.Count = 0 Then Return False
        Dim x As HouseCollectSet = (From Ho As HouseCollectSet In HousesToCollect Where Ho.HouseNumber = HouseNumber).FirstOrDefault
        Return x IsNot Nothing
    End Function
    ''' <summary>
    ''' Removing and re-adding leaves the house listed with an empty table list and moves it to the
    ''' end of HousesToCollect. A house that is not listed is not added.
    ''' </summary>
    Public Sub ClearHouseSelectedTables(ByVal HouseNumber As Integer)
        If HouseExist(HouseNumber) Then
            RemoveHouse(HouseNumber)
            AddHouse(HouseNumber, Nothing)
        End If
    End Sub
    Public Sub ClearAllHousesSelected()
        DisposeObject(HousesToCollect)
        HousesToCollect = New List(Of HouseCollectSet)
    End Sub
    ''' <summary>
    ''' Returns Nothing when no entry has this number, because HouseCollectSet is a class.
    ''' </summary>
    Public Function GetHouseSet(ByVal HouseNumber As Integer) As HouseCollectSet
        Return (From Ho As HouseCollectSet In HousesToCollect Where Ho.HouseNumber = HouseNumber).FirstOrDefault
    End Function
    ''' <summary>
    ''' Missing numbers are gathered first and removed in a second loop, because removing items from
    ''' a List while a For Each is enumerating it throws. Example: listed houses 1, 2, 5 with site
    ''' houses 1, 2 removes house 5.
    ''' </summary>
    Public Sub UpdateHousesList(ByVal SiteFoundHouses As List(Of Integer))
        Dim HouseMissingFromCollection As New List(Of Integer)
        For Each hset In HousesToCollect
            If Not SiteFoundHouses.Contains(hset.HouseNumber) Then HouseMissingFromCollection.Add(hset.HouseNumber)
        Next
        If HouseMissingFromCollection.Count > 0 Then
            For Each hnum In HouseMissingFromCollection
                RemoveHouse(hnum)
            Next
        End If
    End Sub
End Class

Public Class HouseCollectSet
    Public HouseNumber As Integer
    Public SelectedTables As List(Of String)

    Public Sub New()
        initialize()
    End Sub
    Private Sub initialize()
        HouseNumber = 0
        SelectedTables = New List(Of String)

    End Sub

    ''' <summary>
    ''' A Nothing argument returns before initialize, so this instance keeps its current values,
    ''' unlike the other copy_exist_set methods in this file.
    ''' </summary>
    Public Sub copy_exist_set(exist_set As HouseCollectSet)
        If IsNothing(exist_set) Then Exit Sub
        initialize()
        Try
            With exist_set
                If has_valid_value(.HouseNumber, Nothing, 0) Then HouseNumber = exist_set.HouseNumber

                If exist_set.SelectedTables IsNot Nothing Then SelectedTables.AddRange(exist_set.SelectedTables)

            End With
        Catch ex As Exception

        End Try
    End Sub

    Public Function IsAnyTableSelectedForCollectInFarm() As Boolean
        Return If(SelectedTables.Count > 0, True, False)
    End Function
End Class
''' <summary>
''' Being a structure, an assigned Config copies its fields, while array and class-typed members
''' such as cols_width, HistoryViewItems_Set and CollectSetting stay shared between the copies. The
''' public fields are what XmlSerializer writes in Save.
''' </summary>
<Serializable()> Public Structure Config
    Public AppColorsSettings As colors
    Public comm_set As comm_settings
    Public main_screen_set As main_screen_settings
    Public global_set As GlobalSettings
    Public font_set As Fonts
    Public Preferences_set As Preferences
    Public TablesPrintSetup_set As Table_Print_Setup
    Public AutoCollect_set As AutoCollectSetting
    Public cols_width() As columns_width
    Public MainScreenParameters As MainScreenSet
    Public CollectSetting As CollectSetting
    Public HistoryViewItems_Set() As HistoryViewItemsSet
    Public FTP_Setting As UploadToRemoteFTP_Setting
    Public EMail_Setting As UploadToEmail_Setting
    Public SiteHousesImageForLocalConnection_Set As SiteImage_Setting
    Public SensorsUpload_Set As SensorsUploadSetting
    Public DebugSet As Debug_Setting
    Public SydaNix_Set As SydaNix_Setting
    Public Sub initialize()
        AppColorsSettings.Initialize()
        SiteHousesImageForLocalConnection_Set.Initialize()
        main_screen_set.Initialize()
        font_set.Initialize(False)
        global_set.Initialize()
        comm_set.Initialize()
        ' ReDim with upper bound 5 gives six column-width entries, indices 0 to 5.
        ReDim cols_width(5)
        For d = 0 To cols_width.Length - 1
            cols_width(d).Initialize()
        Next
        Preferences_set.Initialize()
        AutoCollect_set.initialize()
        ' Assigned after global_set.Initialize, so this list replaces whatever that call set. The
        ' loop runs 0 To MAXIMUM_CONTROLLER_NUM inclusive, giving MAXIMUM_CONTROLLER_NUM + 1 zero
        ' flags.
        global_set.TempReminderFlag = New List(Of Integer)
        For i As Integer = 0 To MAXIMUM_CONTROLLER_NUM
            global_set.TempReminderFlag.Add(0)
        Next

        CollectSetting = New CollectSetting
        ReDim HistoryViewItems_Set(5)
        For i As Integer = 0 To 5
            HistoryViewItems_Set(i).initialize()
        Next

        MainScreenParameters.initialize()
        EMail_Setting.Initialize()
        DebugSet.Initialize()
        SensorsUpload_Set.Initialize()
        SydaNix_Set.init()
    End Sub
    ''' <summary>
    ''' This method indexes this instance's HistoryViewItems_Set and cols_width arrays, so
    ''' initialize must run first. The source may hold at most six column widths. Any exception
    ''' stops the remaining copies and is logged by the Catch.
    ''' </summary>
    Public Sub copy_exist_set(exist_set As Config)
        Try

            Dim i As Integer = 0
            If exist_set.CollectSetting IsNot Nothing Then
                CollectSetting.Copy(exist_set.CollectSetting)
            End If

            If exist_set.HistoryViewItems_Set IsNot Nothing Then
                For i = 0 To 5
                    ' Indices 0 to 5 are read from both arrays, so the source array must also have
                    ' six entries.
                    HistoryViewItems_Set(i).copy_exist_set(exist_set.HistoryViewItems_Set(i).SitesHistoryViewItemsDefinitionSettings)
                Next
            End If

            If exist_set.cols_width IsNot Nothing Then
                For i = 0 To exist_set.cols_width.Length - 1
                    cols_width(i).copy_exist_set(exist_set.cols_width(i))
                Next
            End If
            comm_set.copy_exist_set(exist_set.comm_set)
            MainScreenParameters.copy_exist_set(exist_set.MainScreenParameters)
            font_set.copy_exist_set(exist_set.font_set)
            global_set.copy_exist_set(exist_set.global_set)
            main_screen_set.copy_exist_set(exist_set.main_screen_set)
            Preferences_set.copy_exist_set(exist_set.Preferences_set)
            AutoCollect_set.copy_exist_set(exist_set.AutoCollect_set)
            AppColorsSettings.copy_exist_set(exist_set.AppColorsSettings)
            TablesPrintSetup_set.copy_exist_set(exist_set.TablesPrintSetup_set)
            FTP_Setting.copy_exist_set(exist_set.FTP_Setting)
            EMail_Setting.copy_exist_set(exist_set.EMail_Setting)
            SiteHousesImageForLocalConnection_Set.copy_exist_set(exist_set.SiteHousesImageForLocalConnection_Set)
            DebugSet.copy_exist_set(exist_set.DebugSet)
            SensorsUpload_Set.copy_exist_set(exist_set.SensorsUpload_Set)
            SydaNix_Set.copy_exist_set(exist_set.SydaNix_Set)

        Catch ex As Exception
            WriteErrorToFile("clsXML", "Config - copy_exit_set", 0, 0, ex.ToString, 0, False)
        End Try

    End Sub
    ''' <summary>
    ''' ConnectionType is used directly as an index into the six-entry array, so it must be between
    ''' 0 and 5.
    ''' </summary>
    Public Function GetSiteHistoryViewItemsSet(ByVal ConnectionType As Integer, ByVal FarmName As String) As SitesHistoryViewItemsSets
        Return HistoryViewItems_Set(ConnectionType).GetFarmHistoryViewItemsSet(FarmName)
    End Function
    Default Public Property ControllerName(ByVal ControllerID As Integer) As String
        Get
            If (ControllerID < 1) Then Return ""
            Return Me.ControllerName(ControllerID - 1)
        End Get
        Set(value As String)
            If (ControllerID < 1) Then Exit Property
            If value = "" Then Exit Property
            ControllerName(ControllerID - 1) = value
        End Set
    End Property

    Public Sub Save()
        Try
            Dim mXmlSerializer As XmlSerializer
            Dim mStreamWriter As StreamWriter
            mXmlSerializer = New XmlSerializer(Me.GetType)
            ' The StreamWriter is opened on Config.xml in the settings folder and overwrites any
            ' existing file there.
            mStreamWriter = New StreamWriter(Dalnomex.modConsts.SettingFolder & "Config.xml")
            Try
                mXmlSerializer.Serialize(mStreamWriter, Me)
            Finally
                ' Close runs even when Serialize throws, so the file handle is released before the
                ' outer Catch logs the error.
                mStreamWriter.Close()
            End Try
            mXmlSerializer = Nothing
            DisposeObject(mStreamWriter)
        Catch ex As Exception
            WriteErrorToFile("clsXml", "SerializeObjectToXMLFile", 0, 0, "In Saving " & Dalnomex.modConsts.SettingFolder & " Config.xml in " & ex.ToString, 0, False)
        End Try
    End Sub

End Structure
<Serializable()> Public Structure AutoCollectSetting
    ''' <summary>
    ''' Expected as "HH:MM". TimeToCollect splits it on the colon and needs both parts.
    ''' </summary>
    Public CollectTime As String    '= "00:00"
    Public TimeIntervals As COLLECT_RESULOTION
    Public AutoCollectActive As Boolean    '= False
    ''' <summary>
    ''' Set to 60 by initialize.
    ''' </summary>
    Public CollectWatchdogTimeInMinutes As Integer

    Public Sub initialize()
        ' By default collection runs once a day at "00:00", and the watchdog is 60 minutes.
        CollectTime = "00:00"
        TimeIntervals = COLLECT_RESULOTION.OnceADay
        AutoCollectActive = False
        CollectWatchdogTimeInMinutes = 60
    End Sub
    ''' <summary>
    ''' Returns True only when the next collection is 1 to 59 seconds away, and then
    ''' TimeToCollectInSeconds holds that number; otherwise the ByRef value is set to -1. Example:
    ''' CollectTime "02:30" once a day, now 02:29:20 gives 40 and True; at 02:30:10 the difference
    ''' is -10, so -1 and False.
    ''' </summary>
    Public Function TimeToCollect(ByRef TimeToCollectInSeconds As Integer) As Boolean
        Dim CompletedNextTime As Date
        Dim CollectStartTime As Date
        Dim HoursToAdd As Integer = CInt(ConvertCollectTimeResulotion(TimeIntervals, COLLECT_RESULOTION_TIME_FORMAT.AS_HOURS_NUMBER, REFERENCE_TIME.JAN1_2000))
        Dim HoursFromConfig As Integer = CInt(Val(CollectTime.Split(":")(0)))
        Dim MinutesFromConfig As Integer = CInt(Val(CollectTime.Split(":")(1)))

        ' Once a day the target is today at CollectTime. Once that time has passed the
        ' difference is negative, so nothing is due until the next day.
        If TimeIntervals = COLLECT_RESULOTION.OnceADay Then
            CompletedNextTime = New DateTime(Now.Year, Now.Month, Now.Day, HoursFromConfig, MinutesFromConfig, 0)
        Else
            CollectStartTime = CDate(ConvertCollectTimeResulotion(TimeIntervals, COLLECT_RESULOTION_TIME_FORMAT.AS_DATE, REFERENCE_TIME.JAN1_2000, , True))
            ' Steps the start forward one interval at a time until fewer than an interval's hours
            ' separate it from now, leaving the most recent interval boundary. Example with a
            ' 6-hour interval: a start 14 hours back moves to 8 and then to 2 hours back.
            Do While DateDiff(DateInterval.Hour, CollectStartTime, Now) >= ConvertCollectTimeResulotion(TimeIntervals, COLLECT_RESULOTION_TIME_FORMAT.AS_HOURS_NUMBER, REFERENCE_TIME.JAN1_2000)
                CollectStartTime = DateAdd(DateInterval.Hour, HoursToAdd, CollectStartTime)
            Loop

            ' The next due time is one interval after that boundary, so in the example it is about
            ' 4 hours from now.
            CompletedNextTime = DateAdd(DateInterval.Hour, HoursToAdd, CollectStartTime)
        End If

        TimeToCollectInSeconds = CInt(DateDiff(DateInterval.Second, Now, CompletedNextTime))
        If (TimeToCollectInSeconds < 60 And TimeToCollectInSeconds > 0) Then
            Return True
        Else
            TimeToCollectInSeconds = -1
            Return False
        End If


    End Function
End Structure
