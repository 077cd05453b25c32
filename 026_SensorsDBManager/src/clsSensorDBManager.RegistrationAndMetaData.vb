Imports System.Linq
Imports DalnoMex
Imports System.Data.SqlClient
Imports System.Data
Imports System.Collections.Generic
Imports System.Threading
Imports System.Timers
Imports SolnoLio
Imports WCFServiceAdapter
Imports WCFServiceAdapter.ServerDALClient
Imports System.Globalization

Partial Public Class clsSensorDBManager
    Inherits cUnits

    Public Structure ServerCulruteInfo

        Public Sub New(ByVal ServerCultureName As String, ByVal ServerDatePattern As String, ByVal ServerDateSeperator As String)
            Me.m_strServerDateSeperator = ServerDateSeperator
            Me.m_strServerDatePattern = ServerDatePattern
            Me.m_strServerCultureName = ServerCultureName
        End Sub

        Public m_strServerDateSeperator As String
        Public m_strServerDatePattern As String
        Public m_strServerCultureName As String
    End Structure

    Partial Private Class WEBConfig

        Public AccountID As Integer
        Public Active As Boolean
        Public UploadTime As String
        Public UploadTables As List(Of String)
        Public UploadHouses As List(Of Integer)
        Public UploadIntervals As COLLECT_RESULOTION
        Public NumberOfRecordsToUpload As Integer
        Public NumberOfTagsUploadRetrys As Integer
        Public WaitTimeBetweenMainScreenUpload As Integer

        Public RealTimeHousesToUpdate As List(Of Object)

        Public SaveLocalyToExcel As Boolean
        Public DownloadSettingIntervalsInMinutes As Integer

        Private m_objTimeToCollect As DateTime = New DateTime(2010, 1, 1, 0, 0, 0)
        Private m_objNextTimeToUpload As DateTime
        Private m_boolNextTimeUploadIsSet As Boolean = False
        Private m_intUploadHourTime As Short
        Private m_intUploadMinuteTime As Short
        Private m_intTimeIntervalAsHour As Integer
        Private m_objTempTime As DateTime
        Private m_objSync As Object

        Public Sub New()
            AccountID = 0
            Active = False
            UploadTime = ""
            UploadTables = New List(Of String)
            UploadHouses = New List(Of Integer)
            UploadIntervals = 12
            NumberOfRecordsToUpload = 2000
            WaitTimeBetweenMainScreenUpload = 300
            NumberOfTagsUploadRetrys = 3
            RealTimeHousesToUpdate = New List(Of Object)
            m_objSync = New Object
            Me.SaveLocalyToExcel = False
            DownloadSettingIntervalsInMinutes = 5
        End Sub

        ''' <summary>
        ''' Validate the list
        ''' </summary>
        ''' <param name="checkedList"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function ValidateList(ByRef checkedList As List(Of String)) As Boolean
            ' An empty list and a list holding one empty entry both mean nothing is selected. The
            ' list is cleared so both cases look the same afterwards.
            If checkedList.Count = 0 OrElse (checkedList.Count = 1 AndAlso checkedList(0) = "") Then
                checkedList.Clear()
                Return False
            Else
                For i = 0 To checkedList.Count - 1
                    ' Only entries that are numeric after trimming are replaced by their trimmed
                    ' form. For example, " 3 " becomes "3", while " Tags " is kept as it is.
                    If IsNumeric(Trim(checkedList(i))) Then checkedList(i) = Trim(checkedList(i))
                Next
                Return True
            End If
        End Function
    End Class

    ''' <summary>
    ''' This function regisrte the service to WCF and connect to 'Account' in WCF
    ''' </summary>
    ''' <param name="ServerIP"> The Server IP address </param>
    ''' <param name="AccountName"> The account name </param>
    ''' <param name="AccountPWD"> The account password </param>
    ''' <returns>0 = Failed register, postive number = success</returns>
    ''' <remarks></remarks>
    Public Function RegisterForServices(ByVal ServerIP As String, ByVal AccountName As String, ByVal AccountPWD As String) As Integer

        Try

            ' 1. First, Check that the server IP is not null
            If ServerIP = "" Then
                ' VB compares Nothing as equal to "", so both an empty and a Nothing address
                ' return 0 without touching the existing connection.
                Return 0
            End If

            m_enumWCFResponse = WCFResponseOption.WCFResponseOK

            ' If the server ip address is not the same as the current ip address, Create new WCF Service 
            If Not m_boolWCFConnected OrElse ServerIP <> m_strServerIP Then
                ' We can only update the account name once we are connected to the server...
                m_strAccountName = AccountName
                m_strAcc1 = AccountPWD

                ' A different server invalidates the old endpoint and account ID, so a failed
                ' reconnect cannot return the previous server's ID.
                If m_strServerIP <> ServerIP Then
                    m_strServerIP = ServerIP
                    m_strWCFEndPointAddress = String.Empty
                    m_objStructConfig.AccountID = 0
                End If

                WriteLoggerFile("DataUploader", "RegisterForServices", 0, 0, "Attempting to Create reference to WCF", 0, True, True, "DataUploader", True, False)

                ' Second, Create WCF Service connction
                CreateWCFObjectReference(False)

                ' Only WCFResponseOK goes on to the account step; any other response is handled as
                ' an unknown error below.
                If m_enumWCFResponse = WCFResponseOption.WCFEndpointNotFound Or m_enumWCFResponse = WCFResponseOption.WCFIPAddressNotFound Then

                    ' Exit on error
                    WriteErrorToFile("SensorsDBManager", "RegisterForServices", 0, 0, "Service Registration FAILED! Reason: " & m_strWCFErrorResponse, 0, False, "DataUploader", True)
                    m_boolWCFConnected = False
                    Return 0

                ElseIf m_enumWCFResponse = WCFResponseOption.WCFResponseOK Then
                    ' Third, Create Account in WCF
                    ConnectToAccout(AccountName, AccountPWD)

                    If m_boolAccountConnected Then

                        WriteLoggerFile("DataUploader", "RegisterForServices", 0, 0, " Service Registration succeeded ", 0, True, True, "DataUploader", True, False)

                        ' AddMainScreenSensorMetaData formats and parses dates with the server
                        ' culture fields, so the date pattern is refreshed after every successful
                        ' account connection.
                        DownloadServerDatePattern()

                        ' Return success
                        Return m_objStructConfig.AccountID

                    Else
                        ' Return failure
                        WriteErrorToFile("SensorsDBManager", "RegisterForServices", 0, 0, "Service Registration FAILED! Reason: " & m_strWCFErrorResponse, 0, False, "DataUploader", True)
                        Return 0

                    End If

                Else

                    ' Unknown error
                    m_boolWCFConnected = False
                    Return 0

                End If
            Else
                ' The WCF is already connected...

                ' Check if the Account is connected...
                If Not m_boolAccountConnected Then
                    ' We must change the account to AccoutName...
                    ' This call can be from the connect task
                    ConnectToAccout(AccountName, AccountPWD)

                    If m_boolAccountConnected Then

                        WriteLoggerFile("DataUploader", "RegisterForServices", 0, 0, "Succeeded Register Service To Account : " & AccountName, 0, True, True, "DataUploader", True, False)

                        DownloadServerDatePattern()

                        ' Return success
                        Return m_objStructConfig.AccountID
                    Else
                        ' Return failure
                        WriteErrorToFile("SensorsDBManager", "RegisterForServices", 0, 0, "Register Service To Account " & AccountName & " FAILED! Reason: " & m_strWCFErrorResponse, 0, False, "DataUploader", True)
                        Return 0

                    End If

                Else

                    If AccountName <> m_strAccountName Or AccountPWD <> m_strAcc1 Then

                        ' We are change to new farm
                        ConnectToAccout(AccountName, AccountPWD)

                        If m_boolAccountConnected Then

                            WriteLoggerFile("DataUploader", "RegisterForServices", 0, 0, "Succeeded to Change Account from " & m_strAccountName & " To: " & AccountName, 0, True, True, "DataUploader", True, False)

                            DownloadServerDatePattern()

                            ' Return success
                            Return m_objStructConfig.AccountID
                        Else
                            ' Return failure
                            WriteErrorToFile("SensorsDBManager", "RegisterForServices", 0, 0, " Failed to change Account from " & m_strAccountName & " to " & AccountName & ". Reason: " & m_strWCFErrorResponse, 0, False, "DataUploader", True)
                            Return 0

                        End If
                    Else

                        ' We are already connected to that farm
                        ConnectToAccout(AccountName, AccountPWD)

                        If m_boolAccountConnected Then

                            WriteLoggerFile("DataUploader", "RegisterForServices", 0, 0, "Succeeded Register Service To Account : " & AccountName, 0, True, True, "DataUploader", True, False)

                            DownloadServerDatePattern()

                            ' Return success
                            Return m_objStructConfig.AccountID
                        Else
                            ' Return failure
                            WriteErrorToFile("SensorsDBManager", "RegisterForServices", 0, 0, "Register Service To Account " & AccountName & " FAILED! Reason: " & m_strWCFErrorResponse, 0, False, "DataUploader", True)
                            Return 0

                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteErrorToFile("SensorsDBManager", "RegisterForServices", 0, 0, "Service Registration FAILED, account id set to ZERO." & vbNewLine & ex.ToString, 0, False, "DataUploader", True)
            ' Clearing the flag forces the next call to build a new WCF reference.
            m_boolWCFConnected = False
            m_objStructConfig.AccountID = 0

            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Check if a specific table is set for collecting
    ''' </summary>
    ''' <param name="House"></param>
    ''' <param name="TableName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsTableSelectForUpload(ByVal House As Integer, ByVal TableName As String) As Boolean
        Try
            ' Not being connected, or any failure during the check, means the table is treated as
            ' not selected for upload.
            If m_boolAccountConnected Then
                Return m_objStructConfig.IsTableSelectForUpload(House, TableName)
            Else
                Return False
            End If

        Catch ex As Exception
            WriteErrorToFile("clsSensorDBManager", "IsTableSelectForUpload", 0, 0, "(Table Name: " & TableName & ")" & ex.ToString, 0, False, "DataUploader", True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Check if it is a time to collect.... 
    ''' </summary>
    ''' <param name="TimeToCollectInSeconds">If returned value is True, the parameter 
    ''' will return at this variable the next interval to use to check for 
    ''' the time to update.</param>
    ''' <returns>True is returned if it's time to upload, or false if it is not time
    ''' to upload...</returns>
    ''' <remarks></remarks>
    Public Function TimeToCollect(ByRef TimeToCollectInSeconds As Integer, Optional ByVal LogProcess As Boolean = False) As Boolean
        ' When no account is connected, False is returned and TimeToCollectInSeconds is left
        ' unchanged.
        If m_boolAccountConnected Then
            Return m_objStructConfig.TimeToCollect(TimeToCollectInSeconds, False, LogProcess)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Upload Site Configuration to server
    ''' </summary>
    ''' <param name="Sitecontrollers">List of SiteControllers that where enumerated
    ''' from the local database file by the calling function·</param>
    ''' <remarks>This function will iterate throw the collection of site controllers
    '''  and pass the information to the server, accordingly to the current account 
    ''' that is active in the WCF application.·</remarks>
    Public Sub UploadSiteConfigurationToServer(ByVal Sitecontrollers As IEnumerable(Of Object))
        Dim strHouseTypes As String = ""
        Dim strHouseVersion As String = ""
        Dim strHousesNumber As String = ""
        Dim strRealTimeTags As String = ""
        Dim objDataSeting As DataSet = New DataSet
        Dim objDataTable As DataTable = New DataTable("ClientHousesConfiguration")
        Dim objRow As DataRow
        Dim objRTTagList As List(Of Object) = New List(Of Object)

        ' Each objSiteController is Object, so ControllerInfo is resolved at run time. A missing
        ' member throws out of this method uncaught.
        For Each objSiteController In Sitecontrollers

            ' The three lists stay aligned by position. Two controllers with IDs 1 and 2 give
            ' "1,2" for the numbers and, for example, "1.2.3,1.2.4" for the versions.
            If strHousesNumber <> "" Then
                strHousesNumber = strHousesNumber & ","
                strHouseTypes = strHouseTypes & ","
                strHouseVersion = strHouseVersion & ","
            End If


            strHousesNumber = strHousesNumber & objSiteController.ControllerInfo.ControllerID
            strHouseTypes = strHouseTypes & objSiteController.ControllerInfo.ControllerType
            strHouseVersion = strHouseVersion & objSiteController.ControllerInfo.ControllerVersionMajor & "." & objSiteController.ControllerInfo.ControllerVersionMinor & "." & objSiteController.ControllerInfo.ControllerVersionRevision

            ' Houses are added to the upload list before the connection check, so they are
            ' recorded even when not connected. Contains keeps the list free of duplicates.
            If Not Me.m_objStructConfig.UploadHouses.Contains(objSiteController.ControllerInfo.ControllerID) Then
                Me.m_objStructConfig.UploadHouses.Add(objSiteController.ControllerInfo.ControllerID)
            End If

        Next

        If Not m_boolAccountConnected OrElse m_objStructConfig.AccountID = 0 Then Exit Sub

        objDataTable.Columns.Add("AccountID")
        objDataTable.Columns.Add("HousesNumbers")
        objDataTable.Columns.Add("HousesType")
        objDataTable.Columns.Add("HousesVersion")
        objDataTable.Columns.Add("RealTimeTags")
        objDataTable.Columns.Add("RotemNetVersion")
        objDataTable.Columns.Add("UploaderVersion")

        objRow = objDataTable.NewRow
        Try
            objRow("AccountID") = m_objStructConfig.AccountID
            objRow("HousesNumbers") = strHousesNumber
            objRow("HousesType") = strHouseTypes
            objRow("HousesVersion") = strHouseVersion
            objRow("RealTimeTags") = strRealTimeTags
            objRow("RotemNetVersion") = m_strAppVersion
            objRow("UploaderVersion") = m_intWCFServerVersion

            objDataTable.Rows.Add(objRow)
            objDataSeting.Tables.Add(objDataTable)
        Catch ex As Exception
            WriteErrorToFile("SensorsDBManager", "UploadSiteConfigurationToServer", 0, 0, "Failed creating the data table for upload." & vbNewLine & ex.ToString, 0, False, "DataUploader", True)
        End Try

        Try
            Me.m_objWCF.SetClientHousesConfiguration(objDataSeting, m_objStructConfig.AccountID)
            ' The timer starts only after the configuration upload returns without an exception.
            m_objTimer.Start()
        Catch ex As Exception
            WriteErrorToFile("SensorsDBManager", "UploadSiteConfigurationToServer", 0, 0, "Failed to upload site configuration." & vbNewLine & ex.ToString, 0, False, "DataUploader", True)
        End Try

        ' Templates are downloaded whether or not the upload succeeded, and GetTableTamplate
        ' depends on them.
        Me.DownloadTablesTemplatesFromServer()
    End Sub

    ''' <summary>
    '''This function retturns string singature for Server DB
    ''' </summary>
    ''' <param name="ControllerType">Controller Type to match the tag with the sectretary type</param>
    ''' <param name="SensorTableName">Sensor Table Name</param>
    ''' <param name="SensorName">Sensor Name</param>
    ''' <param name="HouseNumber">House that Controller at</param>
    ''' <returns>The string of tag name</returns>
    ''' <remarks></remarks>
    Public Function CreateSensorTagID(ByVal ControllerType As ControllerType, ByVal SensorTableName As String, ByVal SensorName As String, ByVal HouseNumber As Short) As String
        Dim strSig As String
        ' Spaces in the table and sensor names are removed, and the parts are joined with "#" in
        ' the order type, table, sensor, house.
        strSig = CreateSignature("#", ControllerType, SensorTableName, SensorName, HouseNumber)
        Return strSig
    End Function

    ''' <summary>
    ''' The function return DataTable
    ''' </summary>
    ''' <param name="TableTemplate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTableTamplate(ByVal TableTemplate As clsSensorDBManager.ServerTablesTamplates) As DataTable
        ' The templates must already be downloaded; a missing dataset or table name makes Clone
        ' throw NullReferenceException. Clone copies the schema without rows, so callers fill
        ' their copy without touching the cached template.
        Select Case TableTemplate
            Case clsSensorDBManager.ServerTablesTamplates.Tags
                Return m_dsServerTablesTemplates.Tables("Tags").Clone()
            Case clsSensorDBManager.ServerTablesTamplates.RealTimeAlarms
                Return m_dsServerTablesTemplates.Tables("RealTimeAlarms").Clone()
            Case clsSensorDBManager.ServerTablesTamplates.RealTimeTags
                Return m_dsServerTablesTemplates.Tables("RealTimeTags").Clone()
            Case clsSensorDBManager.ServerTablesTamplates.Alarms
                Return m_dsServerTablesTemplates.Tables("Alarms").Clone()
            Case clsSensorDBManager.ServerTablesTamplates.TagsMetaData
                Return m_dsServerTablesTemplates.Tables("TagsMetaData").Clone()
            ' Values not listed above fall back to the Tags layout.
            Case Else
                Return m_dsServerTablesTemplates.Tables("Tags").Clone()
        End Select
    End Function

    ''' <summary>
    ''' This function creates string that sign the tag or create/ reach string that uniqe
    ''' </summary>
    ''' <param name="Delimiter">String that contain delimeters of unique string</param>
    ''' <param name="SignatureComponents">List of string that should come after the Format</param>
    ''' <returns>String fo the singuture in the dimeters</returns>
    ''' <remarks></remarks>
    Public Function CreateSignature(ByVal Delimiter As String, ByVal ParamArray SignatureComponents() As Object) As String
        Dim SignatureFormat As String = ""
        Dim Format As String = ""
        'We catch all values on list parameter
        Dim strParamsForfirmat(SignatureComponents.Length) As String

        For iCounter As Integer = 0 To SignatureComponents.Length - 1
            'This statement for if user give only one value in the SignatureComponents
            If Format <> "" Then
                ' The delimiter's index equals the component count. It is inserted only between
                ' components, never before the first or after the last. For components (17, "Main
                ' Screen", "Temp 1") with "#", the format becomes "{0}{3}{1}{3}{2}" and the result
                ' is "17#MainScreen#Temp1".
                Format = Format & "{" & SignatureComponents.Length & "}"
            End If
            Format = Format & "{" & iCounter & "}"
            'Initlize on Array of the string the value that user enterd after that convet it to string.
            strParamsForfirmat(iCounter) = SignatureComponents(iCounter).ToString.Replace(" ", "")
        Next

        strParamsForfirmat(strParamsForfirmat.Length - 1) = Delimiter
        'This statement giving dimeter beetween the values on list 'SignatureComponents'
        SignatureFormat = String.Format(Format, strParamsForfirmat)
        Return SignatureFormat
    End Function

    ''' <summary>
    ''' This module is an exposed API used by Application to add new sensor to the list of sensors that should be added
    ''' to the meta data table.
    ''' </summary>
    ''' <param name="HouseNumber">The House Number the sensor are located</param>
    ''' <param name="ControllerType">A particular time of controller (THCs, IDM, )</param>
    ''' <param name="ControllerDT">The controller date as in controller log screen</param>
    ''' <param name="SensorName">The sensor that control the controller and the house</param>
    ''' <param name="FlockID">Targets the controller flock</param>
    ''' <param name="SensorTotalDevices">How many sensor there are</param>
    ''' <param name="DeviceType">Temp, Hum etc</param>
    ''' <param name="DeviceUnit">The unit of the controller</param>
    ''' <remarks></remarks>
    Public Sub AddMainScreenSensorMetaData(ByVal HouseNumber As Short, ByVal ControllerType As ControllerType, ByVal ControllerDT As ControllerDate, _
                                           ByVal ControllerTime As String, ByVal SensorName As String, ByVal FlockID As String, ByVal SensorTotalDevices As Short, _
                                           ByVal DeviceType As MDT_DeviceType, ByVal DeviceUnit As MDT_UnitTypes, Optional ByVal RoomNumber As Integer = 0)

        Dim rowDataRow As DataRow
        rowDataRow = m_dtMainScreenMetaData.NewRow()

        Try
            Dim strDateForUpload As String

            'Here we are building special date to save it to server
            Try
                ' The controller year is two-digit, so 24 becomes 2024. The date is formatted with
                ' the server pattern and later parsed back with the server culture, so the stored
                ' value follows the server's day and month order.
                strDateForUpload = String.Format("{0:" & m_objServerCulruteInfo.m_strServerDatePattern & "} {1}", New Date(ControllerDT.Year + 2000, ControllerDT.Month, ControllerDT.Day), ControllerTime)

            Catch ex As Exception
                WriteErrorToFile("DataUploader", "UploadMainScreenMetaData", CByte(HouseNumber), 0, "Error parsing date:" & vbNewLine & ex.ToString, 0, False, "", False)
                ' An impossible controller date, such as month 0 or February 31, falls back to the
                ' local current date and time instead of dropping the sensor.
                strDateForUpload = String.Format("{0:" & m_objServerCulruteInfo.m_strServerDatePattern & "} {1}", New Date(Now.Year, Now.Month, Now.Day), Now.ToShortTimeString)
            End Try

            ' The type is passed as an integer, so the first part is numeric, e.g.
            ' "17#MainScreen#Temp1". The tag holds only type and sensor, and the house is kept
            ' separately in HouseID.
            rowDataRow("TagID") = CreateSignature("#", CInt(ControllerType), "Main Screen", SensorName)

            rowDataRow("FarmID") = Me.AccountID
            ' A Byte column holds only 0 to 255, so a type above 1100 is written as 23 there. A
            ' wider column receives the type unchanged.
            If m_dtMainScreenMetaData.Columns("ControllerID").DataType.Name = "Byte" And ControllerType > 1100 Then
                rowDataRow("ControllerID") = 23
            Else
                rowDataRow("ControllerID") = ControllerType
            End If
            ' A table layout without RoomNumber is accepted; the value is written only when the
            ' column exists.
            If m_dtMainScreenMetaData.Columns.Contains("RoomNumber") Then rowDataRow("RoomNumber") = RoomNumber
            rowDataRow("HouseID") = HouseNumber
            ' If the server culture cannot parse the formatted text back, the outer handler logs
            ' error {B} and the row is not added.
            rowDataRow("ControllerDT") = Date.Parse(strDateForUpload, m_objServerCulture)
            rowDataRow("FlockID") = FlockID
            rowDataRow("TotalDevices") = SensorTotalDevices
            rowDataRow("DeviceType") = DeviceType
            rowDataRow("UnitType") = DeviceUnit
            Try
                ' A rejected row, such as one breaking a table constraint, is logged as error {A}
                ' and dropped without stopping the caller.
                m_dtMainScreenMetaData.Rows.Add(rowDataRow)
            Catch ex As Exception
                WriteErrorToFile("DataUploader", "UploadMainScreenMetaData", CByte(HouseNumber), 0, "Error Adding new row {A}:" & vbNewLine & ex.ToString, 0, False, "", False)
            End Try
        Catch ex As Exception
            WriteErrorToFile("DataUploader", "UploadMainScreenMetaData", CByte(HouseNumber), 0, "Error Adding new row {B}:" & vbNewLine & ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Clear removes the rows but keeps the columns, so AddMainScreenSensorMetaData can keep adding
    ''' rows afterwards.
    ''' </summary>
    Public Sub ClearMetaDataTable()
        'Clear all row in the meta data table to fill them in the next time 
        Me.m_dtMainScreenMetaData.Clear()
    End Sub
    ''' <summary>
    ''' This module uploads the sensors & controllers information to server so we could show it in the web site
    ''' </summary>
    ''' <param name="HouseNumber">The House number thatU have collect sensore for </param>
    ''' <param name="RoomNumber">This value passes by the databse then the congragtion will make a note that indicated if want to use it or not in the future</param>
    ''' <param name="ControllerType">The type of the sensore and if there is {trhs(17) or IDM(3072)}</param>
    ''' <param name="FlockNumber">This data will be given from the applicaition of ui to this module </param>
    ''' <returns> True value if Function on uploading sghoul pass or succedd</returns>
    ''' <remarks></remarks>
    Public Function UploadMainScreenMetaData(ByVal HouseNumber As Integer, ByVal RoomNumber As Integer, ByVal ControllerType As Short, ByVal FlockNumber As Integer) As Boolean
        Try
            Dim _objDataTable As DataTable
            ' The whole metadata table is sent whatever house is passed, so rows added for other
            ' houses go too unless ClearMetaDataTable was called first. The table is not cleared
            ' after the upload.
            _objDataTable = m_objWCF.UploadMainScreenMetaData(m_dtMainScreenMetaData, Me.m_objStructConfig.AccountID, ControllerType, FlockNumber, HouseNumber)
            'Check the Error Comment in table view as Error 
            If _objDataTable.TableName = "ErrorData" Then
                WriteErrorToFile("DataUploader", "UploadMainScreenMetaData", CByte(HouseNumber), 0, "Error On Updating meta data:" & _objDataTable.Rows(0).Item(0).ToString, 0, False, "DataUploader", True)
                Return False
            End If
            Return True

        Catch ex As Exception
            WriteErrorToFile("DataUploader", "UploadMainScreenMetaData", CByte(HouseNumber), 0, ex.ToString, 0, False, "DataUploader", True)
            Return False
        End Try
    End Function
End Class
