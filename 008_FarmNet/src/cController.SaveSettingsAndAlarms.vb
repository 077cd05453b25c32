' Keeps a per-name registry of related tables used when tables are initialized, pushes edited
' table and set data to a house, and tracks controller alarms for display and server upload. Alarm
' handling splits on CtrlMemoryVersion: 15 and above uses m_objControllerActiveAlarms and
' m_listAlarmsNew, and older versions use m_objControllerAlarms and the ID-keyed m_listAlarms. For
' older versions, CheckAlarm stores each received set, raises DetectAlarm when the count changes,
' and calls PrepareAlarmsForUpload, which turns vanished alarms into Off records flagged for
' upload. UploadAlarms then writes every m_listAlarms entry into a row of m_dtAlarmsForUpload,
' using m_objAlarmSensor as the shared current item for AddAlarmToUploadTable.
Imports PlatinumPro
Imports DalnoMex
Imports SolnoLio

Partial Public MustInherit Class cController
#Region "Specific functions "

#Region "Editing function"
    ''' <summary>
    ''' The collection is created on the first call, and each call adds the table under its
    ''' name, so every registered table can be found by name.
    ''' </summary>
    Protected Overridable Sub AddRelatedTableForSavedTable(ByVal tableName As String, ByVal ParamArray RelatedTable() As Object)
        Dim TempTableRelatedObjectListForSaveSetting As New TableRelatedObjectListForSaveSetting
        With TempTableRelatedObjectListForSaveSetting
            .TableName = tableName
            ._TableRelatedObjectList = New List(Of Object)()
            ' The ParamArray items are copied into a fresh list, so the caller's array and the
            ' stored list are separate.
            ._TableRelatedObjectList.AddRange(RelatedTable)
            If _TableRelatedObjectListForSaveSetting Is Nothing Then
                _TableRelatedObjectListForSaveSetting = New MyCol(config_set.global_set.languageIndex)
            End If
            _TableRelatedObjectListForSaveSetting.Add(TempTableRelatedObjectListForSaveSetting, tableName)
        End With
    End Sub
#End Region
    Protected Overridable Function InitTablesForSaveSettings(ByVal table_name As String) As List(Of Object)
        Dim Result As List(Of Object)
        ' Only the second dot-separated segment is used as the key, so "a.Fans" looks up "Fans"
        ' and "a.b.c" looks up "b".
        If table_name.Contains(".") Then table_name = table_name.Split("."c)(1)
        ' AddRelatedTableForSavedTable must have run at least once, because the collection is only
        ' created there. If the lookup yields Nothing, or initializing the related tables throws,
        ' the caller gets Nothing instead of a list.
        If _TableRelatedObjectListForSaveSetting(table_name) IsNot Nothing Then
            Try
                With CType(_TableRelatedObjectListForSaveSetting(table_name), TableRelatedObjectListForSaveSetting)
                    ' The related tables are initialized before the list is returned, so
                    ' InitializeTable receives objects that are already set up.
                    Call InitiateRelatedTable(._TableRelatedObjectList)
                    Result = ._TableRelatedObjectList
                End With
            Catch ex As Exception
                Result = Nothing
            End Try
        Else
            Result = Nothing
        End If
        Return Result
    End Function
    Protected Overridable Sub InitiateTableForSaveSetting(ByRef table As Object)
        ' The table's ToString result is the registry key, so it must give the registered name,
        ' with or without a dotted prefix. InitializeTable is late-bound on Object and is resolved
        ' at run time.
        Dim _objRelatedTables As List(Of Object) = InitTablesForSaveSettings(table.ToString)
        table.InitializeTable(m_objTablesConfigurator, _objRelatedTables)
    End Sub
#End Region
    ''' <summary>
    ''' Default hook that always answers False; a derived controller can override it for tables that
    ''' have relays.
    ''' </summary>
    Protected Overridable Function TableWithRelays(ByVal table As cTable) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Default hook that always answers False, in the same way as TableWithRelays.
    ''' </summary>
    Protected Overridable Function TableWithSetup(ByVal table As cTable) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Appends exactly one row to errors per call, holding the house name in column 0 and a
    ''' localized OK or Failed text in column 1. Exceptions are logged and swallowed, so a failure
    ''' before Rows.Add leaves no row for this house.
    ''' </summary>
    Public Sub SendTo_Transmit(ByVal house_to_send_to As Byte, ByRef errors As DataTable, ByVal house_to_send_to_name As String)
        Try

            m_dtObjTableData.GetDataTable = g_frmMainForm.dt_tables
            Dim Res As Boolean
            TableObj.UpdateStruct(m_dtObjTableData, m_oblDataGridDisplay)
            ' The structure is refreshed from the grid and copied to local data before
            ' TransmitData, so the transmitted values match what the grid shows.
            TableObj.CopyData(DataDirection.ToLocalData)
            Res = TableObj.TransmitData(house_to_send_to)
            errors.Rows.Add()
            ' Rows.Count - 1 addresses the row just added, so errors must already have at least
            ' two columns.
            errors.Rows(errors.Rows.Count - 1)(0) = house_to_send_to_name
            If Res Then
                errors.Rows(errors.Rows.Count - 1)(1) = Language("COMMON_SendToTransmitOK")
            Else
                errors.Rows(errors.Rows.Count - 1)(1) = Language("COMMON_SendToTransmitFailed")
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("cController", "SendTo_Transmit", , , ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Works like SendTo_Transmit but for the set form's table. It has no Try, so any exception
    ''' reaches the caller and may leave no row in errors.
    ''' </summary>
    Public Sub SendTo_TransmitSet(ByVal house_to_send_to As Byte, ByRef errors As DataTable, ByVal house_to_send_to_name As String)
        dogTableSet.GetDataTable = set_form.dt
        Dim Res As Boolean
        SetTableObj.UpdateStruct(dogTableSet, m_objDgDisplayForSetForm)
        SetTableObj.CopyData(DataDirection.ToLocalData)
        Res = SetTableObj.TransmitData(house_to_send_to)
        errors.Rows.Add()
        errors.Rows(errors.Rows.Count - 1)(0) = house_to_send_to_name
        If Res Then
            errors.Rows(errors.Rows.Count - 1)(1) = Language("COMMON_SendToTransmitOK")
        Else
            errors.Rows(errors.Rows.Count - 1)(1) = Language("COMMON_SendToTransmitFailed")
        End If
    End Sub
#Region "Some Led Option"
#End Region
#Region "Alarm Handling"
    ''' <summary>
    ''' Returns the old-format alarm object whatever the memory version is, and it stays Nothing
    ''' until CheckAlarm has run once.
    ''' </summary>
    Public ReadOnly Property ControllerAlarms() As Object
        Get
            Return m_objControllerAlarms
        End Get
    End Property

    Public ReadOnly Property ControlVersion() As Byte
        Get
            Return CtrlMemoryVersion
        End Get
    End Property
    Public ReadOnly Property GeneralAlarmStatus() As Alarm_Status
        Get
            ' From version 15 the active-alarm object is created here on first use, so this
            ' property is safe to read before any alarms arrive. Below version 15,
            ' m_objControllerAlarms must already be set by CheckAlarm.
            If CtrlMemoryVersion >= 15 Then
                If m_objControllerActiveAlarms Is Nothing Then
                    m_objControllerActiveAlarms = New ActiveAlarm
                End If
                Return m_objControllerActiveAlarms.Global_Alarm_Status
            Else
                Return m_objControllerAlarms.Global_Alarm_Status
            End If
        End Get
    End Property
    Public ReadOnly Property NumberOfAlarms() As Integer
        Get
            If CtrlMemoryVersion >= 15 Then
                ' This branch does not create the object; GeneralAlarmStatus or CheckAlarmNew must
                ' have created m_objControllerActiveAlarms first.
                Return m_objControllerActiveAlarms.ListStructActiveAlarm.Count
            Else
                Return m_objControllerAlarms.AlarmCount
            End If
        End Get
    End Property
    Public WriteOnly Property AlarmsLanguageString() As MyCol
        Set(ByVal value As MyCol)
            If CtrlMemoryVersion >= 15 Then
                m_objControllerActiveAlarms.LangCollection = value
            Else
                m_objControllerAlarms.LangCollection = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' AlarmIndex is 1-based on both paths; for version 15 and above, index 1 reads item 0 of
    ''' m_listAlarmsNew, which PrepareAlarmsForUploadNew fills in the same order as the active
    ''' alarms.
    ''' </summary>
    Public ReadOnly Property AlarmDescription(ByVal AlarmIndex As Integer) As String
        Get
            If CtrlMemoryVersion >= 15 Then
                Return m_listAlarmsNew.Item(AlarmIndex - 1)
            Else
                Return m_objControllerAlarms.AlarmString(AlarmIndex)
            End If
        End Get
    End Property
    Public ReadOnly Property AlarmStatus(ByVal AlarmIndex As Integer) As String
        Get
            If CtrlMemoryVersion >= 15 Then
                ' The state enum goes through CInt and then to the String return type, so a state
                ' value of 2 is returned as "2".
                Return CInt(m_objControllerActiveAlarms.ListStructActiveAlarm(AlarmIndex - 1).State)
            Else
                Return m_objControllerAlarms.AlarmStatus(AlarmIndex)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Reads into a temporary NetAlarm and copies into the caller's Alarms only after a successful
    ''' read. On a failed read or an exception, Alarms is left unchanged and False is returned, and
    ''' an exception is also logged.
    ''' </summary>
    Public Function ReadAlarmFromController(ByRef Alarms As cNetAlarm) As Boolean
        Dim TmpAlarms As New NetAlarm
        Try
            TmpAlarms.InitializeTable(m_objTablesConfigurator, Nothing)
            If TmpAlarms.ReadAlarm(m_intControllerNumber) Then
                TmpAlarms.CopyData()
                Alarms.Copy(TmpAlarms.NetAlarm)
                ReadAlarmFromController = True
            Else
                ReadAlarmFromController = False
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("cController", "ReadAlarmFromController", Me.m_intControllerNumber, , ex.ToString)
            ReadAlarmFromController = False
        End Try
    End Function
    ''' <summary>
    ''' Unlike ReadAlarmFromController, this fills the caller's object in place. An exception or a
    ''' failed ReadAlarm drops through to the final Return False without logging.
    ''' </summary>
    Public Function ReadActiveAlarmFromController(ByRef Alarms As ActiveAlarm) As Boolean
        Try
            Alarms.InitializeTable(m_objTablesConfigurator, Nothing)
            ' TableSize comes from the size request. When it is zero nothing is read, and Alarms
            ' keeps only its initialized state (no alarms). A failed request or read returns False.
            If Not GetCommandSizeAlarm(Alarms) Then Return False
            If Alarms.TableSize > 0 Then
                If Alarms.ReadAlarm(m_intControllerNumber) Then
                    Alarms.CopyData()
                    Return True
                End If
            Else
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    Public Sub CheckAlarm(ByVal ReceivedAlarms As cNetAlarm)
        Try
            Utilities.WriteLoggerFile("cController", "CheckAlarm", m_intControllerNumber, , "Start Check Alarms", , config_set.DebugSet.LogAlarmProcess)
            ' The pressure-card flag is only ever set to Yes here, never reset.
            If ReceivedAlarms.AlarmExist(PRESSURE_SENSOR_FAILED_CODE) Then
                m_enumPressureCardFailed = DalnoMex.YES_NO.Yes
            End If
            ' IDs are assigned before PrepareAlarmsForUpload, which reads
            ' ReceivedAlarms.AlarmsIDs.
            ReceivedAlarms.SetAlarmID()
            PrepareAlarmsForUpload(ReceivedAlarms)

            ' Three cases: the first set is stored and DetectAlarm is raised if it holds any
            ' alarms, an equal count is copied silently, and a different count raises DetectAlarm
            ' and is logged. Only the count is compared, so a stored 3 replaced by 3 different
            ' alarms raises nothing, while receiving 2 raises the event with 2.
            If m_objControllerAlarms Is Nothing Then
                m_objControllerAlarms = New cNetAlarm
                Utilities.WriteLoggerFile("cController", "CheckAlarm", m_intControllerNumber, , "First Time Alarm Received", , config_set.DebugSet.LogAlarmProcess)
                m_objControllerAlarms.Copy(ReceivedAlarms)
                If ReceivedAlarms.AlarmCount > 0 Then
                    EventManagerObj.Raise_Event(clsEventsManager.Events.DetectAlarm, ReceivedAlarms.AlarmCount)
                End If

                Exit Sub
            ElseIf m_objControllerAlarms.AlarmCount = ReceivedAlarms.AlarmCount Then
                m_objControllerAlarms.Copy(ReceivedAlarms)
                Exit Sub
            Else
                EventManagerObj.Raise_Event(clsEventsManager.Events.DetectAlarm, ReceivedAlarms.AlarmCount)
                Utilities.WriteLoggerFile("cController", "CheckAlarm", m_intControllerNumber, , "Received Number of Alarm(" & ReceivedAlarms.AlarmCount.ToString & ") Is Different from Exist Number Of Alarms(" & m_objControllerAlarms.AlarmCount.ToString & ")", , config_set.DebugSet.LogAlarmProcess)
                m_objControllerAlarms.Copy(ReceivedAlarms)
            End If
            Exit Sub
        Catch ex As Exception
            Utilities.WriteErrorToFile("cController", "CheckAlarm", m_intControllerNumber, , ex.ToString)
        Finally
            ' The alarms window lists m_lstLastSentAlarms, which DisplayAlarm makes from these alarms.
            SetAlarmShow()
            DisplayAlarm()
        End Try
    End Sub


    ''' <summary>
    ''' The version 15 counterpart of CheckAlarm. With an equal count the stored object is not
    ''' updated. With a different count the received object itself becomes the stored one, not a
    ''' copy. It does not refresh the alarm display.
    ''' </summary>
    Public Sub CheckAlarmNew(ByVal ReceivedAlarms As ActiveAlarm)
        Try
            Utilities.WriteLoggerFile("cController", "CheckAlarmNew", m_intControllerNumber, , "Start Check Alarms", , config_set.DebugSet.LogAlarmProcess)
            PrepareAlarmsForUploadNew(ReceivedAlarms)
            If m_objControllerActiveAlarms Is Nothing Then
                m_objControllerActiveAlarms = New ActiveAlarm
                Utilities.WriteLoggerFile("cController", "CheckAlarm", m_intControllerNumber, , "First Time Alarm Received", , config_set.DebugSet.LogAlarmProcess)
                m_objControllerActiveAlarms.Copy(ReceivedAlarms)
                If ReceivedAlarms.ListStructActiveAlarm.Count > 0 Then
                    EventManagerObj.Raise_Event(clsEventsManager.Events.DetectAlarm, ReceivedAlarms.ListStructActiveAlarm.Count)
                End If
                Exit Sub
            End If
            If m_objControllerActiveAlarms.ListStructActiveAlarm.Count = ReceivedAlarms.ListStructActiveAlarm.Count Then
                Exit Sub
            Else
                EventManagerObj.Raise_Event(clsEventsManager.Events.DetectAlarm, ReceivedAlarms.ListStructActiveAlarm.Count)
                Utilities.WriteLoggerFile("CheckAlarmNew", "CheckAlarm", m_intControllerNumber, , _
                                          "Received Number of Alarm(" & ReceivedAlarms.ListStructActiveAlarm.Count.ToString & ") Is Different from Exist Number Of Alarms(" & m_objControllerActiveAlarms.ListStructActiveAlarm.Count.ToString & ")", , config_set.DebugSet.LogAlarmProcess)
                m_objControllerActiveAlarms = ReceivedAlarms
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("cController", "CheckAlarm", m_intControllerNumber, , ex.ToString)
        End Try
    End Sub
    Private Function ReceivedAlarmExit(ByVal AlarmCode As Integer)
        ' m_objControllerAlarms must not be Nothing, so this only works after CheckAlarm has
        ' stored a set.
        If m_objControllerAlarms.Alarm.Contains(AlarmCode) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub PrepareAlarmsForUpload(ByVal ReceivedAlarms As cNetAlarm)
        ' An alarm already uploaded as Off leaves the list, so it is sent Off once and is listed
        ' again when the controller reports it again.
        For Each strID As String In m_listAlarms.Keys.Where(Function(k) m_listAlarms(k).Status = DalnoMex.Alarm_Status.Off AndAlso Not m_listAlarms(k).UploadToServer).ToList()
            m_listAlarms.Remove(strID)
        Next
        ReceivedAlarms.LangCollection = Language_Alarm
        ' The controller date is initialized before it is passed to every AlarmSensorData built
        ' below.
        If m_objControllerDate.IsEmpty Then m_objControllerDate.Init()
        Try
            ' For an empty list the received alarms are added directly and the method exits, so
            ' the Off-marking and merge passes are skipped. For example, the first call with 2
            ' alarms adds both and stops.
            If m_listAlarms.Count = 0 And ReceivedAlarms.AlarmCount > 0 Then
                Dim ObjLength As Integer = ReceivedAlarms.AlarmsIDs.Count
                For i As Integer = 1 To ObjLength
                    ' Alarm, AlarmsIDs and AlarmCode are read at i - 1, while AlarmStatus and
                    ' AlarmString are passed i itself.
                    m_objAlarmSensor = New AlarmSensorData(ReceivedAlarms.Alarm(i - 1), ReceivedAlarms.AlarmsIDs(i - 1), _
                        ReceivedAlarms.AlarmCode(i - 1), ReceivedAlarms.AlarmStatus(i), _
                        ReceivedAlarms.AlarmString(i), m_intGrowthDay, m_intFlockNumber, m_objSensorsDBManager.ServerCulruteObj.m_strServerDatePattern, m_objControllerDate)
                    m_listAlarms.Add(m_objAlarmSensor.ID, m_objAlarmSensor)
                Next
                Exit Sub
            End If
            ' Each listed alarm missing from the received set is replaced by an Off record with
            ' UploadToServer True. For example, with A and B listed and only A received, B becomes
            ' Off. The replacement removes and re-adds the same key, so the count bounding the
            ' loop does not change.
            For i As Integer = 0 To m_listAlarms.Count - 1
                m_objAlarmSensor = m_listAlarms(m_listAlarms.Keys(i))
                If Not ReceivedAlarms.AlarmExist(m_listAlarms.Keys(i)) Then
                    m_objAlarmSensor = New AlarmSensorData(m_objAlarmSensor.AlarmCode, m_objAlarmSensor.ID, _
                        m_objAlarmSensor.Code, DalnoMex.Alarm_Status.Off, m_objAlarmSensor.Alarm, m_intGrowthDay, m_intFlockNumber, m_objSensorsDBManager.ServerCulruteObj.m_strServerDatePattern, m_objControllerDate)
                    m_objAlarmSensor.UploadToServer = True
                    If m_listAlarms.Keys.Contains(m_objAlarmSensor.ID) Then
                        m_listAlarms.Remove(m_objAlarmSensor.ID)
                    End If

                    m_listAlarms.Add(m_objAlarmSensor.ID, m_objAlarmSensor)
                End If
            Next
        Catch ex As Exception
            ' Errors from the purge and Off-marking steps are logged, and execution still
            ' continues to the merge loop below.
            Utilities.WriteErrorToFile("cController", "PrepareAlarmsForUpload", m_intControllerNumber, , "While parsing received alarms data:" & vbNewLine & ex.ToString)
        End Try

        Dim ObjLength2 As Integer = ReceivedAlarms.AlarmsIDs.Count
        ' Merge pass: received alarms whose ID is not listed yet are added, and an existing entry
        ' keeps its current record and status. An error here is logged and rethrown, so CheckAlarm
        ' logs it again and its Finally still refreshes the display.
        For i As Integer = 1 To ObjLength2
            Try
                m_objAlarmSensor = New AlarmSensorData(ReceivedAlarms.Alarm(i - 1), ReceivedAlarms.AlarmsIDs(i - 1), _
                        ReceivedAlarms.AlarmCode(i - 1), ReceivedAlarms.AlarmStatus(i), _
                        ReceivedAlarms.AlarmString(i), m_intGrowthDay, m_intFlockNumber, m_objSensorsDBManager.ServerCulruteObj.m_strServerDatePattern, m_objControllerDate)
                If Not m_listAlarms.Keys.Contains(m_objAlarmSensor.ID) Then
                    m_listAlarms.Add(m_objAlarmSensor.ID, m_objAlarmSensor)
                Else
                    m_objAlarmSensor = Nothing
                End If
            Catch ex As Exception
                Utilities.WriteErrorToFile("cController", "PrepareAlarmsForUpload", m_intControllerNumber, , "While adding new alarm:" & vbNewLine & ex.ToString)
                Throw
            End Try
        Next
    End Sub
    Private Sub PrepareAlarmsForUploadNew(ByVal ControllerActiveAlarms As ActiveAlarm)
        ' The list is rebuilt on every call, so an empty active set leaves it empty and positions
        ' always follow ListStructActiveAlarm.
        m_listAlarmsNew.Clear()
        ControllerActiveAlarms.LangCollection = Language_Alarm
        If m_objControllerDate.IsEmpty Then m_objControllerDate.Init()
        Try
            If Not ControllerActiveAlarms.ListStructActiveAlarm.Count = 0 Then
                For i As Integer = 0 To ControllerActiveAlarms.ListStructActiveAlarm.Count - 1
                    m_listAlarmsNew.Add(GetAlaramMessageNew(ControllerActiveAlarms.ListStructActiveAlarm(i).Code, _
                              config_set.global_set.languageIndex))
                Next
                Exit Sub
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("Ccontrol_PaltinumPro", "PrepareAlarmsForUpload", m_intControllerNumber, , "While parsing received alarms data:" & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Alarm.csv is reloaded on every call. The low byte picks the key, and Str adds a leading
    ''' space that Trim removes. Any higher part, AlarmCode / 256, replaces the first "#". For
    ''' example, 515 looks up "Alarm_List_3", and "Fan # failed" becomes "Fan 2 failed". For code 3
    ''' the "#" is simply dropped. Code 0 skips the lookup entirely.
    ''' </summary>
    Public Function GetAlaramMessageNew(ByVal AlarmCode As Integer, ByVal SelectedLanguage As Lang) As String
        Dim tmpMessageCollection As MyCol = Utilities.Load_International_Msg(SelectedLanguage, LanguageFolder + "Alarm.csv")
        Dim AlarmMsg As String
        Dim AlarmCodeTmp As String
        Dim pos1 As Integer
        If AlarmCode = 0 Then
            AlarmCodeTmp = "....."
        Else
            AlarmCodeTmp = tmpMessageCollection("Alarm_List_" & Trim(Str(AlarmCode And 255)))
        End If

        pos1 = InStr(AlarmCodeTmp, "#")
        If pos1 > 0 Then
            AlarmMsg = Left(AlarmCodeTmp, pos1 - 1)
            ' Fix(...) is used as a condition, so any nonzero high part counts as True and zero
            ' adds nothing.
            If Fix(AlarmCode / 256) Then AlarmMsg = AlarmMsg & Fix(AlarmCode / 256)
            AlarmMsg = AlarmMsg & Right(AlarmCodeTmp, Len(AlarmCodeTmp) - pos1)
            AlarmCodeTmp = AlarmMsg
        End If
        Return AlarmCodeTmp
    End Function

    Private Sub UploadAlarms()
        ' A clone of the template carries its schema but no rows. It is rebuilt if missing or if
        ' it has no columns, then cleared before filling.
        If m_dtAlarmsForUpload Is Nothing Then
            m_dtAlarmsForUpload = g_objSensorsDBManager.GetTableTamplate(SensorsDBManager.clsSensorDBManager.ServerTablesTamplates.ALARMS_TABLE).Clone
        ElseIf m_dtAlarmsForUpload.Columns.Count = 0 Then
            m_dtAlarmsForUpload = g_objSensorsDBManager.GetTableTamplate(SensorsDBManager.clsSensorDBManager.ServerTablesTamplates.ALARMS_TABLE).Clone
        End If
        m_dtAlarmsForUpload.Clear()
        ' Every entry in m_listAlarms becomes a row, whatever its UploadToServer flag.
        For i As Integer = 0 To m_listAlarms.Count - 1
            m_objAlarmSensor = m_listAlarms(m_listAlarms.Keys(i))
            ' AddAlarmToUploadTable reads the shared m_objAlarmSensor, so it must be set to the
            ' current entry first.
            AddAlarmToUploadTable()
        Next
        Utilities.DisposeObject(m_objAlarmSensor)

        m_objSensorsDBManager.UploadData(m_dtAlarmsForUpload, m_intControllerNumber, 0, m_enumControllerType _
        , m_intFlockNumber, m_objTablesConfigurator.LengthUnit, m_objTablesConfigurator.WeightUnit _
        , m_objTablesConfigurator.TemperatureUnit, m_objTablesConfigurator.PressureUnit, _
        m_objTablesConfigurator.CapacityUnit, m_objTablesConfigurator.SpeedUnit)
        ' The rows are cleared after the upload call, so the next call starts from an empty table.
        m_dtAlarmsForUpload.Clear()
    End Sub
    Private Sub AddAlarmToUploadTable()
        ' Services at version 10105 or later receive the layout built by AddAlarmToNewUploadTable.
        If m_objSensorsDBManager.WCFVersion >= 10105 Then
            AddAlarmToNewUploadTable()
            Exit Sub
        End If
        ' The record time joins the alarm's date with the controller time shown on the main
        ' screen, separated by a space.
        Dim ControlerTime As Object = String.Format("{0} {1}", m_objAlarmSensor.AlarmDate, m_objMainScreenParametersManager.GetItemValueByKey(MainScreenParametersKeys.ControllerTime, Me.m_intControllerNumber))
        Dim AlarmRow As DataRow
        AlarmRow = m_dtAlarmsForUpload.NewRow
        AlarmRow("GrowthDay") = m_intGrowthDay
        AlarmRow("RDateTime") = ControlerTime
        AlarmRow("FlockID") = m_intFlockNumber
        ' RValue carries the alarm text and its status joined by "^".
        AlarmRow("RValue") = String.Concat(m_objAlarmSensor.Alarm, "^", m_objAlarmSensor.Status.ToString)
        AlarmRow("HouseID") = m_intControllerNumber
        Try
            ' If converting or storing the controller type throws, the fixed value 23 is stored
            ' instead.
            AlarmRow("ControllerID") = Val(m_enumControllerType)
        Catch ex As Exception
            AlarmRow("ControllerID") = 23
        End Try
        m_dtAlarmsForUpload.Rows.Add(AlarmRow)
        ' Clearing the flag lets the next PrepareAlarmsForUpload drop entries that were uploaded
        ' as Off. The entry is removed and re-added under the same ID.
        m_objAlarmSensor.UploadToServer = False
        m_listAlarms.Remove(m_objAlarmSensor.ID)
        m_listAlarms.Add(m_objAlarmSensor.ID, m_objAlarmSensor)
    End Sub

    Private Sub AddAlarmToNewUploadTable()
        Dim ControledTime As Object = String.Format("{0} {1}", m_objAlarmSensor.AlarmDate, m_objMainScreenParametersManager.GetItemValueByKey(MainScreenParametersKeys.ControllerTime, Me.m_intControllerNumber))
        Dim AlarmRow As DataRow
        AlarmRow = m_dtAlarmsForUpload.NewRow
        ' Optional columns are written only when the template has them, so one routine serves
        ' templates with different schemas.
        If m_dtAlarmsForUpload.Columns.Contains("TagID") Then
            AlarmRow("TagID") = g_objSensorsDBManager.CreateSensorTagID(m_enumControllerType, "Alarms", "Alarm", m_intControllerNumber)
        End If
        AlarmRow("GrowthDay") = Me.m_intGrowthDay
        AlarmRow("RValue") = String.Concat(m_objAlarmSensor.Alarm, "^", m_objAlarmSensor.Status.ToString)
        ' A Byte column holds at most 255, so a type value above 1100 cannot fit and AC2000_ETH is
        ' stored instead.
        If m_dtAlarmsForUpload.Columns("ControllerID").DataType.Name = "Byte" And Me.m_enumControllerType > 1100 Then
            AlarmRow("ControllerID") = Val(ControllerType.AC2000_ETH)
        Else
            AlarmRow("ControllerID") = Val(Me.m_enumControllerType)
        End If
        AlarmRow("HouseID") = Me.m_intControllerNumber
        AlarmRow("FlockID") = Me.m_intFlockNumber
        ' The joined date and time text must parse under the server culture; a FormatException
        ' propagates out through UploadAlarms.
        AlarmRow("RDateTime") = Date.Parse(ControledTime, g_objSensorsDBManager.ServerCulrute)
        If m_dtAlarmsForUpload.Columns.Contains("ControllerDT") Then
            AlarmRow("ControllerDT") = Date.Parse(ControledTime, g_objSensorsDBManager.ServerCulrute)
        End If
        If m_dtAlarmsForUpload.Columns.Contains("AlarmCode") Then
            AlarmRow("AlarmCode") = m_objAlarmSensor.AlarmCode
        End If
        If m_dtAlarmsForUpload.Columns.Contains("AlarmStatus") Then
            AlarmRow("AlarmStatus") = m_objAlarmSensor.Status.ToString
        End If
        If m_dtAlarmsForUpload.Columns.Contains("RecordID") Then
            ' The signature inputs include the alarm code but not the status, so On and Off rows
            ' for the same alarm, flock and day use the same values.
            AlarmRow("RecordID") = g_objSensorsDBManager.CreateSignature("^", config_set.SensorsUpload_Set.AccountID, _
                            Me.m_intControllerNumber, Val(Me.m_enumControllerType), Me.m_intFlockNumber, Me.m_intGrowthDay, m_objAlarmSensor.AlarmCode)
        End If
        If m_dtAlarmsForUpload.Columns.Contains("IsNew") Then
            AlarmRow("IsNew") = "True"
        End If
        AlarmRow("FarmID") = g_objSensorsDBManager.AccountID
        m_dtAlarmsForUpload.Rows.Add(AlarmRow)
        ' As in the older layout, the flag is reset and the entry is re-added under its ID, so
        ' uploaded Off records are purged on the next preparation.
        m_objAlarmSensor.UploadToServer = False
        m_listAlarms.Remove(m_objAlarmSensor.ID)
        m_listAlarms.Add(m_objAlarmSensor.ID, m_objAlarmSensor)
    End Sub
#End Region
End Class
