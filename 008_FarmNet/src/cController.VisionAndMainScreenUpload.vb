' Copies one controller's main-screen parameter values into the vision array and the main-screen
' grid, and turns the relevant ones into a one-row sensor table for upload.
' LoadMainScreenParametersToGrid drives the flow: it resets the shared column and sample lists and
' the Add...Column flags, builds a column and sample for each relevant key through
' AddNewColumnToMainScreenSensorDatatable or AddLightSensorsColumns, then calls
' PrepareMainScreenSensorsReadForUpload, which reads that shared state. The sensors DB manager
' stored by SetReferenceOFSensorsDBManager supplies the date pattern, the active flag and the
' timing values, so it has to be set before the builders or the upload step run.
Imports DalnoMex

Partial Public MustInherit Class cController

#Region "Vision"
    ''' <summary>
    ''' Any non-numeric value, including Nothing or an empty string, is replaced by
    ''' ValueForNotExist, so the vision slot only ever gets a numeric value or the caller's fallback
    ''' text.
    ''' </summary>
    Protected Sub UpdateVisionParameterValue(VisionItemIndex As DalnoMex.VISION_ITEMS, ParameterKey As DalnoMex.MainScreenParametersKeys, ValueForNotExist As String)
        Dim objValue As Object
        objValue = m_objMainScreenParametersManager.GetItemValueByKey(ParameterKey, m_intControllerNumber)
        If Not IsNumeric(objValue) Then
            g_objVision(VisionItemIndex) = ValueForNotExist
        Else
            g_objVision(VisionItemIndex) = objValue
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Returns False on every path, both when the grid has no rows and after a full pass, so
    ''' callers cannot use the result to tell whether anything was loaded.
    ''' </summary>
    Protected Function LoadMainScreenParametersToGrid() As Boolean
        Dim intIndex As Integer
        Dim objValue As Object

        m_objMainScreenDGTable.Initialize(g_frmMainForm.dt_main_screen)
        If g_frmMainForm.dt_main_screen.Rows.Count = 0 Then
            Return False
        End If
        ' The loop treats the position of each key in this list as the grid row index, so the
        ' displayed keys and the grid rows must be in the same order and the grid must have at
        ' least as many rows.
        Dim m_MainScreenParametersKeys As List(Of DalnoMex.MainScreenParametersKeys) = m_objMainScreenParametersManager.DisplayedItemsKeys
        Try

            ' The lists and flags are rebuilt from scratch on each pass, which gives
            ' PrepareMainScreenSensorsReadForUpload new DataColumn objects every time; a
            ' DataColumn can belong to only one DataTable.
            m_listObjMainScreenSensorSampleData.Clear()
            m_listObjMainScreenSensorColumns.Clear()
            m_boolAddTimeColumn = True
            m_boolAddDateColumn = True
            m_boolAddGrowthDayColumn = True

            For intIndex = 0 To m_MainScreenParametersKeys.Count - 1
                If m_objMainScreenParametersManager.ItemRelevant(m_MainScreenParametersKeys(intIndex)) = True Then
                    AddNewColumnToMainScreenSensorDatatable(m_MainScreenParametersKeys(intIndex))
                End If
                objValue = m_objMainScreenParametersManager.GetItemValueByKey(m_MainScreenParametersKeys(intIndex), m_intControllerNumber)
                ' A cell is only rewritten when the text differs from the new value, which avoids
                ' needless grid updates when nothing changed.
                If String.Compare(objValue, m_objMainScreenDGTable(intIndex, m_intColumnIndexInMainScreenGrid).ToString) <> 0 Then
                    ' The cell is first set to an empty string and then to the value, so two
                    ' writes happen for every changed cell.
                    m_objMainScreenDGTable.AddData("", intIndex, m_intColumnIndexInMainScreenGrid)
                    m_objMainScreenDGTable.AddData(objValue, intIndex, m_intColumnIndexInMainScreenGrid)
                End If

            Next
            ' Runs once, after all keys have been processed, so it sees the complete column and
            ' sample lists for this pass.
            PrepareMainScreenSensorsReadForUpload()
        Catch ex As Exception
            Utilities.WriteErrorToFile(Me.[GetType].Name, "LoadMainScreenParametersToGrid", m_intControllerNumber, 0, ex.ToString())
        End Try
        ' Cleared even when the loop threw, because this line sits after the Try block.
        _CustomizeMainScreen = False

        Return False
    End Function
    ''' <summary>
    ''' Only stores the reference; every later call that formats dates or checks upload timing
    ''' dereferences it.
    ''' </summary>
    Public Sub SetReferenceOFSensorsDBManager(ByRef objSensorsDBManager As Object)
        m_objSensorsDBManager = objSensorsDBManager
    End Sub

    Private Sub AddNewColumnToMainScreenSensorDatatable(MainScreenSensorKey As DalnoMex.MainScreenParametersKeys)
        ' Date1 gets no column of its own, because the upload table always has a fixed Date
        ' column.
        If MainScreenSensorKey = DalnoMex.MainScreenParametersKeys.Date1 Then Return

        ' Keys from Stage4 to Stage7 are handled by their numeric position in the enum, so this
        ' range depends on those enum members staying contiguous.
        If (MainScreenSensorKey >= DalnoMex.MainScreenParametersKeys.Light_Farm1_Temperature_Stage4 And MainScreenSensorKey <= DalnoMex.MainScreenParametersKeys.Light_Farm1_Temperature_Stage7) Then
            AddLightSensorsColumns(MainScreenSensorKey)
        Else

            Dim objSampleData As New structMainScreenSensorSampleData
            ' Keys not supported by this controller type and version are dropped before any column
            ' is added, so columns and samples stay paired one to one.
            If Not m_objMainScreenParametersManager.RelevantItems(Me.m_enumControllerType, Me.m_intControllerVerMajor, m_intControllerVerMinor, m_intControllerVerRevision).Contains(MainScreenSensorKey.ToString) Then
                Return
            End If
            m_listObjMainScreenSensorColumns.Add(New DataColumn(MainScreenSensorKey.ToString))
            Debug.WriteLine(MainScreenSensorKey.ToString)
            ' When SampleTime or Growth_Day comes in as a sensor column, the flag is cleared so
            ' the upload table does not add a fixed column with the same name.
            If MainScreenSensorKey = DalnoMex.MainScreenParametersKeys.SampleTime Then
                m_boolAddTimeColumn = False
            End If
            If MainScreenSensorKey = DalnoMex.MainScreenParametersKeys.Growth_Day Then
                m_boolAddGrowthDayColumn = False
            End If
            objSampleData.Name = MainScreenSensorKey.ToString()
            objSampleData.value = m_objMainScreenParametersManager.GetItemValueByKey(MainScreenSensorKey, m_intControllerNumber)
            objSampleData.SampleTime = m_objMainScreenParametersManager.GetItemValueByKey(DalnoMex.MainScreenParametersKeys.SampleTime, m_intControllerNumber)
            ' The fallback time is not zero-padded, so 9:05 becomes "9:5".
            If objSampleData.SampleTime = "" Then
                objSampleData.SampleTime = String.Format("{0}:{1}", Now.Hour, Now.Minute)
            End If
            ' The controller stores a two-digit year, so 2000 is added; a year of 24 with month 3
            ' and day 7 becomes 7 March 2024, formatted with the server's date pattern.
            objSampleData.sampleDate = String.Format("{0:" & m_objSensorsDBManager.ServerCulruteObj.m_strServerDatePattern & "}", New Date(m_objControllerDate.Year + 2000, m_objControllerDate.Month, m_objControllerDate.Day))
            m_listObjMainScreenSensorSampleData.Add(objSampleData)
        End If
    End Sub

    Private Sub AddLightSensorsColumns(LightSensorKey As DalnoMex.MainScreenParametersKeys)
        Dim objSampleData As structMainScreenSensorSampleData
        ' Date and time are worked out before the relevance check, so they are computed even when
        ' the key is then dropped.
        Dim strDateTime As String = String.Format("{0:" & m_objSensorsDBManager.ServerCulruteObj.m_strServerDatePattern & "}", New Date(m_objControllerDate.Year + 2000, m_objControllerDate.Month, m_objControllerDate.Day))
        Dim strTimeStr As String = m_objMainScreenParametersManager.GetItemValueByKey(DalnoMex.MainScreenParametersKeys.SampleTime, m_intControllerNumber)
        If strTimeStr = "" Then

            strTimeStr = String.Format("{0}:{1}", Now.Hour, Now.Minute)
        End If
        If Not m_objMainScreenParametersManager.RelevantItems(Me.m_enumControllerType, Me.m_intControllerVerMajor, m_intControllerVerMinor, m_intControllerVerRevision).Contains(LightSensorKey.ToString) Then
            Return
        End If
        m_listObjMainScreenSensorColumns.Add(New DataColumn(LightSensorKey.ToString))
        ' Each light key yields two columns, for example Light_Farm1_Temperature_Stage4 and
        ' LightDimmer_Farm1_Temperature_Stage4, holding the light status and the dimmer value.
        m_listObjMainScreenSensorColumns.Add(New DataColumn(LightSensorKey.ToString.Replace("Light_", "LightDimmer_")))

        objSampleData = New structMainScreenSensorSampleData
        objSampleData.Name = LightSensorKey.ToString()
        objSampleData.value = Me.LightStatus(LightSensorKey)
        objSampleData.SampleTime = strTimeStr
        objSampleData.sampleDate = strDateTime
        ' A placeholder of three dashes, even with spaces between them such as "- - -", becomes
        ' -1; other non-numeric text is kept as it is.
        If Not IsNumeric(objSampleData.value) Then
            If objSampleData.value.ToString.Replace(" ", "") = "---" Then
                objSampleData.value = -1
            End If
        End If
        m_listObjMainScreenSensorSampleData.Add(objSampleData)
        Utilities.DisposeObject(objSampleData)
        objSampleData = New structMainScreenSensorSampleData
        objSampleData.Name = LightSensorKey.ToString().Replace("Light_", "LightDimmer_")
        objSampleData.value = Me.DimmerValue(LightSensorKey)
        objSampleData.SampleTime = strTimeStr
        objSampleData.sampleDate = strDateTime
        If Not IsNumeric(objSampleData.value) Then
            If objSampleData.value.ToString.Replace(" ", "") = "---" Then
                objSampleData.value = -1
            End If
        End If
        m_listObjMainScreenSensorSampleData.Add(objSampleData)
    End Sub

    ''' <summary>
    ''' Has a side effect: when enough seconds have passed it moves the last-upload stamp to now, so
    ''' a True result also starts the next waiting period.
    ''' </summary>
    Private Function CheckTimeFromLastMainScreenUpload() As Boolean
        If m_objSensorsDBManager.ISRegister = False Then
            Utilities.WriteErrorToFile("cController", "CheckTimeFromLastMainScreenUpload", 0, 0, "Not m_objSensorsDBManager.ISRegister")
            Return False
        End If


        Dim intTimeDiffAfterRegister As Long
        intTimeDiffAfterRegister = DateDiff(DateInterval.Second, m_objDateLastMainScreenUploadTime, Now)
        If intTimeDiffAfterRegister >= m_objSensorsDBManager.WaitTimeBetweenMainScreenUpload Then
            m_objDateLastMainScreenUploadTime = Now
            Utilities.WriteLoggerFile("cController", "CheckTimeFromLastMainScreenUpload", 0, 0, "TimeDiff = " & intTimeDiffAfterRegister & "  m_objSensorsDBManager.WaitTimeBetweenMainScreenUpload  =  " & m_objSensorsDBManager.WaitTimeBetweenMainScreenUpload & "   m_objDateLastMainScreenUploadTime=  " & m_objDateLastMainScreenUploadTime.ToString, 0, modGlobals.config_set.SensorsUpload_Set.LogRealTimeUploadProcess)
            Return True
        End If
        Return False
    End Function
    Protected Sub PrepareMainScreenSensorsReadForUpload()
        ' The check uses less-or-equal, so with an interval of 60, an elapsed time of exactly 60
        ' seconds still skips the upload and 61 lets it proceed.
        If DateDiff(DateInterval.Second, m_objLastMainScreenUploadTime, Now) <= modGlobals.config_set.SensorsUpload_Set.MainScreenUploadIntervalInSeconds Then

            Return
        End If

        If m_objSensorsDBManager.IsActive = False Then
            Return
        End If
        ' With no sensor columns there are also no samples, so this return also keeps the reads of
        ' the first sample below from running on an empty list.
        If m_listObjMainScreenSensorColumns.Count = 0 Then
            Return
        End If
        UploadMainScreenMetaData()
        Dim MainScreenSensorsData As New DataTable("Main Screen")

        MainScreenSensorsData.Columns.Add("Date")

        MainScreenSensorsData.Columns.Add("ControllerDT")
        If m_boolAddTimeColumn Then
            MainScreenSensorsData.Columns.Add(DalnoMex.MainScreenParametersKeys.SampleTime.ToString)
        End If
        If m_boolAddGrowthDayColumn Then
            MainScreenSensorsData.Columns.Add(DalnoMex.MainScreenParametersKeys.Growth_Day.ToString)
        End If
        MainScreenSensorsData.Columns.Add("Flock")
        Try
            ' A name clash here, such as a sensor column matching a fixed column, makes AddRange
            ' throw; the error is logged and the row is still built.
            MainScreenSensorsData.Columns.AddRange(m_listObjMainScreenSensorColumns.ToArray)
        Catch ex As Exception
            Utilities.WriteErrorToFile(Me.[GetType].Name, "PrepareMainScreenSensorsReadForUpload", Me.m_intControllerNumber, 0, "In MainScreenSensorsData.Columns.AddRange" & vbNewLine & ex.ToString())
        End Try

        MainScreenSensorsData.Columns.Add("CFM")
        MainScreenSensorsData.Columns.Add("CFMPercentage")
        MainScreenSensorsData.Columns.Add("CycleStatus")
        MainScreenSensorsData.Columns.Add("CycleTime")
        Dim rowObj As DataRow = MainScreenSensorsData.NewRow
        Try
            ' Date and ControllerDT come from the first sample, which is valid because every
            ' sample of a pass shares the same date and time.
            rowObj("Date") = m_listObjMainScreenSensorSampleData(0).sampleDate
        Catch ex As Exception
            Utilities.WriteErrorToFile(Me.[GetType].Name, "PrepareMainScreenSensorsReadForUpload", Me.m_intControllerNumber, 0, "Set The Date from the input:" & m_listObjMainScreenSensorSampleData(0).sampleDate.ToString & vbNewLine & ex.ToString)
        End Try
        Try
            ' Joins the first sample's date and time with a space to form the controller
            ' timestamp.
            rowObj("ControllerDT") = String.Format("{0:" & m_objSensorsDBManager.ServerCulruteObj.m_strServerDatePattern & "} {1}", m_listObjMainScreenSensorSampleData(0).sampleDate, m_listObjMainScreenSensorSampleData(0).SampleTime)
        Catch ex As Exception
            Utilities.WriteErrorToFile(Me.[GetType].Name, "PrepareMainScreenSensorsReadForUpload", Me.m_intControllerNumber, 0, "Set The ControllerDT from the input:" & m_listObjMainScreenSensorSampleData(0).sampleDate.ToString & vbNewLine & ex.ToString)
        End Try
        If m_boolAddTimeColumn Then
            rowObj(DalnoMex.MainScreenParametersKeys.SampleTime.ToString) = m_listObjMainScreenSensorSampleData(0).SampleTime
        End If
        If m_boolAddGrowthDayColumn Then
            rowObj(DalnoMex.MainScreenParametersKeys.Growth_Day.ToString) = m_intGrowthDay
        End If
        rowObj("Flock") = m_intFlockNumber
        rowObj("CFM") = CFM
        rowObj("CFMPercentage") = CFMPercentage
        rowObj("CycleStatus") = CycleStatus
        rowObj("CycleTime") = CycleTime
        For intIndex As Integer = 0 To m_listObjMainScreenSensorSampleData.Count - 1
            rowObj(m_listObjMainScreenSensorSampleData(intIndex).Name) = m_listObjMainScreenSensorSampleData(intIndex).value

            If m_listObjMainScreenSensorSampleData(intIndex).Name = DalnoMex.MainScreenParametersKeys.SampleTime.ToString Then
                ' An empty SampleTime sensor value falls back to the first sample's time, which
                ' itself falls back to the current time.
                If m_listObjMainScreenSensorSampleData(intIndex).value = "" Then
                    rowObj(m_listObjMainScreenSensorSampleData(intIndex).Name) = m_listObjMainScreenSensorSampleData(0).SampleTime

                End If

            End If


        Next

        Try
            MainScreenSensorsData.Rows.Add(rowObj)

        Catch ex As Exception
            Utilities.WriteErrorToFile(Me.[GetType].Name, "PrepareMainScreenSensorsReadForUpload", Me.m_intControllerNumber, 0, "In MainScreenSensorsData.Rows.Add(NewRow)" & vbNewLine & ex.ToString())
        End Try
        Try
            ' A copy is passed, so the table can be disposed below whatever the upload does with
            ' it.
            UploadTableSensorsRead(0, MainScreenSensorsData.Copy())
            ' The stamp only moves after a successful upload, so a failed upload is retried on the
            ' next call without waiting out the interval.
            m_objLastMainScreenUploadTime = Now
        Catch ex As Exception
            Utilities.WriteErrorToFile(Me.[GetType].Name, "PrepareMainScreenSensorsReadForUpload", Me.m_intControllerNumber, 0, "In  UploadTableSensorsRead(MainScreenSensorsData)" & vbNewLine & ex.ToString())
        End Try
        Utilities.DisposeObject(MainScreenSensorsData)
        Try
            ' Alarms are sent on every pass that gets past the early returns, even when the sensor
            ' upload failed.
            UploadAlarms()
        Catch ex As Exception
            Utilities.WriteErrorToFile(Me.[GetType].Name, "PrepareMainScreenSensorsReadForUpload", Me.m_intControllerNumber, 0, "In  UploadAlarms()" & vbNewLine & ex.ToString())
        End Try
    End Sub


End Class
