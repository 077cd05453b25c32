Imports System.Threading
Imports DalnoMex

Partial Public MustInherit Class cController

#Region " Properties "

    'Set Variables
    'instance of the main grid and caption that was created by the library

#End Region

    'Set Variables

#Region " Methods "

    ''' <summary>
    ''' Configures the grid GUI layout and shows the next not empty table if there is any
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetGUILayout()

        If TableObj.ShowVentPanel Then
            g_frmMainForm.DesignVentPanel(TableObj.VentPanelProperties)
        End If

        'Config Grid

        'Assign the grid size, position and caption in frmMainForm.dogGrid according to the table properties.
        'all the tables are similar in structure and will be displayed the same way from grid side.
        m_objGridDesiner.ConfigureGrid(g_frmMainForm.dogGrid, _
                                       g_frmMainForm.CalculateMaxAvailableHeightForTheGrid(m_boolTablesAreReadOnly Or g_frmMainForm.dogGrid.ReadOnly, TableObj.ShowUpLabel, TableObj.ShowVentPanel) - 31 - 2, _
                                       g_frmMainForm.CalculateMaxAvailableWidthForTheGrid(), _
                                       TableObj.TableTotalRows, _
                                       m_oblDataGridDisplay.SpecialColumnsText, _
                                       CInt(IIf(TableObj.ColumnsToDisplay = 0, TableObj.TableTotalColumns, TableObj.ColumnsToDisplay)), _
                                       New System.Drawing.Font(config_set.font_set.Tables_FontName(config_set.comm_set.conn_type), config_set.font_set.Tables_FontSize(config_set.comm_set.conn_type), config_set.font_set.Tables_FontStyle(config_set.comm_set.conn_type)), _
                                       CStr(TableObj.TableCaption & " - " & Language("COMMON_House") & " " & m_strHouseName), _
                                       New System.Drawing.Font(config_set.font_set.TableCaption_FontName(config_set.comm_set.conn_type), config_set.font_set.TableCaption_FontSize(config_set.comm_set.conn_type), config_set.font_set.TableCaption_FontStyle(config_set.comm_set.conn_type)), _
                                       config_set.AppColorsSettings.ColCaptionBackColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.ColCaptionForeColor(config_set.comm_set.conn_type), _
                                       config_set.AppColorsSettings.ColCaptionBackColor(config_set.comm_set.conn_type), _
                                       config_set.AppColorsSettings.OddRowsBackColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.OddRowsForeColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.EvenRowsBackColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.EvenRowsForeColor(config_set.comm_set.conn_type), _
                                       TableObj.ShowColumnsHeader, TableObj.GetType().Name.Contains("Last100Weights"), _
                                       TableObj.ShowUpLabel, TableObj.ShowVentPanel, False, 0, g_frmMainForm.pnlVentsInfo.Width)

        g_frmMainForm.LocateTheGrid(TableObj.ShowUpLabel)
        m_oblDataGridDisplay.ConfigureTheGridCaption(30, CStr(TableObj.TableCaption & " - " & Language("COMMON_House") & " " & m_strHouseName), config_set.AppColorsSettings.TableCaptionBackColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.TableCaptionForeColor(config_set.comm_set.conn_type))

        'Align the panel that display the selected vents that will be display in the Send table
        If TableObj.ShowVentPanel Then
            g_frmMainForm.LocateVentPanel()
        End If

        'in some cases, there is a need to display an upper label that will show general information or some comment for the table.
        'the label position is set here according to a condition that occurs earlier in the table class.
        If TableObj.ShowUpLabel Then
            g_frmMainForm.LocateUpperInfoLabel(TableObj.UpperInfoLabelText)
        End If

        If TableObj.ShowDownGrid Then
            ' A down grid flagged for display is still skipped while it has no data.
            If TableObj.DownGridProperties.Data IsNot Nothing Then
                g_frmMainForm.ConfigureDownGrid(TableObj.DownGridProperties)
            End If
        End If

        'When the table is read only then mark the Send button invisible
        'This function will set the location and the visibility of the send button
        g_frmMainForm.LocateTheSendButton(m_boolTablesAreReadOnly Or g_frmMainForm.dogGrid.ReadOnly, TableObj.ShowUpLabel, TableObj.ShowVentPanel, TableObj.ShowDownGrid)

        ' Shown last, after size, position, caption, panels and Send button are all set.
        g_frmMainForm.ShowControllerTableInGrid()

    End Sub

    ''' <summary>
    ''' read main table + related tables
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub ReadRelatedTables()

        ' Marked in progress before the read, so a poller never sees the state of an earlier
        ' operation while this one runs.
        m_enumReadingTableProcessState = ReadWriteTablesStates.TABLE_READ_PROCESS_IN_PROGRESS

        If TableObj.ReadRelatedTables Then
            m_enumReadingTableProcessState = ReadWriteTablesStates.TABLE_READ_PROCESS_COMPLETED
        Else
            m_enumReadingTableProcessState = ReadWriteTablesStates.TABLE_READ_PROCESS_FAILED
        End If

    End Sub
    ''' <summary>
    ''' read main set table + related set tables
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub ReadSetRelatedTables()

        m_enumReadingTableProcessState = ReadWriteTablesStates.TABLE_READ_PROCESS_IN_PROGRESS

        If SetTableObj.ReadRelatedTables Then
            ' Success gets its own state, READ_SET_RELATED_TABLES_COMPLETED, so a poller can tell
            ' a set read from a main read. Failure shares TABLE_READ_PROCESS_FAILED with
            ' ReadRelatedTables.
            m_enumReadingTableProcessState = ReadWriteTablesStates.READ_SET_RELATED_TABLES_COMPLETED
        Else

            m_enumReadingTableProcessState = ReadWriteTablesStates.TABLE_READ_PROCESS_FAILED
        End If

    End Sub


    ''' <summary>
    ''' Returns the last state written by any of the read or transmit routines. Those routines run
    ''' on background threads and assign the field directly.
    ''' </summary>
    Public Function ReadingTableProcessState() As ReadWriteTablesStates
        SyncLock Me
            Return m_enumReadingTableProcessState
        End SyncLock
    End Function


    ''' <summary>
    ''' Checks if the current Read table for efficiency calculation is valid.
    ''' First version of tables for efficiency, contains only the daily weight. (1 column)
    ''' </summary>
    ''' <returns>true if table contains daily weight for efficiency calculations (2 columns)</returns>
    ''' <remarks></remarks>
    Protected Overridable Function is_valid_efficiency_table() As Boolean
        ' The base class never reports a valid efficiency table. Only an override can return True.
        Return False
    End Function

    ''' <summary>
    ''' The default 132 is the same code ReadSetDataFailed passes to Table_Status.
    ''' </summary>
    Public Overridable Sub ReadDataFailed(Optional ByVal commStatus As Integer = 132, Optional ByVal ReadSetDataFailed As Boolean = False)
        ' When only the set read failed, the main grid, its header and the Send button stay as
        ' they are. The Set button and the secondary panels are hidden in either case.
        If Not ReadSetDataFailed Then
            g_frmMainForm.dogGrid.Hide()
            g_frmMainForm.lblSettingGridHeader.Hide()
            g_frmMainForm.cmdSend.Visible = False
        End If

        g_frmMainForm.btnSet.Enabled = False
        g_frmMainForm.doggrid2.Visible = False

        g_frmMainForm.lblUpperInfo.Visible = False
        g_frmMainForm.Panel3.Visible = False
        g_frmMainForm.pnlVentsInfo.Visible = False


        ShowCommStatus("", 2, Color.Green)

        ' "#" in the language string becomes the quoted table name with a space on each side. For
        ' example, "Failed #" becomes "Failed  'Fans' ".
        mySite.UpdateStatusBar(Language("COMMON_FailedToReceiveTable").ToString.Replace("#", " '" & TableObj.TableLangaugeName & "' "), Color.Red, 1)
        mySite.UpdateStatusBar(CStr(Language("COMMON_SystemConnect")), Color.Green, 500)

        Table_Status(commStatus)
    End Sub


    ''' <summary>
    ''' The base returns Nothing. UpdateControllerReminderData and GetUpdateReminderData call
    ''' InitializeTable on the result, so a controller that uses them must override this.
    ''' </summary>
    Public Overridable Function GetTempReminderTable() As SolnoLio.cPlatinumTable

        Return Nothing

    End Function

    Public Overridable Sub ReadControllerExtraConfigurationData()

    End Sub

    ''' <summary>
    ''' Refresh the temperature reminder table
    ''' </summary>
    Public Overridable Function UpdateControllerReminderData(LastReminderDay As Short, ReminderReferenceTemperature As Short, m_intControllerPreviusTemperature As Short) As Boolean

        ' Declared As Object, so InitializeTable, Day, Temp and TransmitData are bound at run
        ' time. A member the returned table lacks fails only when that line runs.
        Dim tblTemperatureReminderTable As Object = GetTempReminderTable()

        tblTemperatureReminderTable.InitializeTable(m_objTablesConfigurator)

        tblTemperatureReminderTable.Day = LastReminderDay
        tblTemperatureReminderTable.Temp = ReminderReferenceTemperature

        'send table
        tblTemperatureReminderTable.CopyData(DalnoMex.DataDirection.TransferToRotem)
        ' Day and Temp reach the controller only because CopyData above moved them into the
        ' transfer form before this call.
        Return tblTemperatureReminderTable.TransmitData(m_intControllerNumber, 0)

    End Function
    ''' <summary>
    ''' Returns the Temperature reminder day and degree.
    ''' </summary>
    ''' <param name="LastReminderDay"></param>
    ''' <param name="ReminderReferenceTemperature"></param>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Protected Overridable Function GetUpdateReminderData(ByRef LastReminderDay As Short, ByRef ReminderReferenceTemperature As Short) As Boolean

        Dim tblTemperatureReminderTable As Object = GetTempReminderTable()

        tblTemperatureReminderTable.InitializeTable(m_objTablesConfigurator)

        ' On a failed read the ByRef arguments are not assigned, so the caller keeps its own
        ' values.
        If tblTemperatureReminderTable.ReadData(m_intControllerNumber, 0) Then

            ' CopyData must run before Day and Temp are read, or they hold values from before the
            ' read.
            tblTemperatureReminderTable.CopyData(DataDirection.TransferFromRotem)
            LastReminderDay = tblTemperatureReminderTable.Day
            ReminderReferenceTemperature = tblTemperatureReminderTable.Temp
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Read a set table from  the controller table and display it to the user.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Show_Set()


        'Some background process may run and we want to Stop all of them
        'We do not want that our communication threads conflict with each other so they are implemented to activate one after
        'stopping the others

        Dim ListSetTablesGridEventRequest As New List(Of DalnoMex.TableGridEventsHandlerDefinition)

        mySite.ThreadsStop()
        Table_Status(DataDirection.TransferFromRotem)
        'Set DT, which is used to present the table in the Datagrid object.
        DalnoMex.Utilities.DisposeObject(set_form)
        ' The old form and its display are disposed first, so each call starts with a new form
        ' whose grid the new display object is bound to.
        DalnoMex.Utilities.DisposeObject(m_objDgDisplayForSetForm)
        set_form = New frmSet
        m_objDgDisplayForSetForm = New DalnoMex.datagridDisplay(set_form.datagrid, set_form.lblGridCaption, set_form.dgFormat)

        set_form.MonthCalendar1.Visible = False
        set_form.datagrid2.Visible = False
        set_form.datagrid3.Visible = False
        set_form.Label2.Visible = False
        set_form.Label3.Visible = False
        set_form.combo1.Visible = False

        set_form.datagrid.Hide()
        set_form.datagrid.ResumeLayout()
        set_form.datagrid.Columns.Clear()
        set_form.datagrid.Controls.Clear()
        set_form.dt = Nothing
        set_form.dt = New DataTable
        dogTableSet = New DalnoMex.datagridTable
        ' dogTableSet wraps set_form.dt. ReadSetDataDone binds that same table to the grid, and
        ' TransmitSet reads edits back from it.
        dogTableSet.Initialize(set_form.dt)

        dogTableSet.GetDataTable.Rows.Clear()
        dogTableSet.GetDataTable.Columns.Clear()


        'Set up a flag this flag will cause the connection thread to read the Set table content from the controller
        _DisplayTableSetParameters = True

        'thread for setting params reading 
        g_objPortCommThread = New Thread(AddressOf ReadSetDataFromController)
        m_enumDataDirection = DalnoMex.DataDirection.TransferFromRotem

        g_objPortCommThread.IsBackground = True


        'Timer to measure reading process time out
        ApplicationTimersClassObj.ReadingControllerTableTimer.Start()

        ' The caption is set on the UI thread before the read starts. ReadSetDataDone later uses
        ' it for the grid caption.
        SetTableObj.TableCaption = m_strRequestedTableMultiLanguageName

        'call to an virtual method in order to add UI event method in the controller to the event list 
        SetTableObj.RegisterForGridEvents(ListSetTablesGridEventRequest)
        'Add the List of the possible events that operations a simultaneously with the main thread
        set_form.ListSetTablesGridEventRequest = ListSetTablesGridEventRequest

        ' Started last, after the event list is on the form. Show_Set returns at once, and
        ' completion is seen through the state and the timer.
        g_objPortCommThread.Start()

    End Sub


    Public Overridable Sub ReadSetDataFromController()
        Try
            ' The states are those the reading timer acts on (clsTimers.ManageSetTablesReadStates).
            ' If an exception escapes, this state stays at READING_SET_TABLE_STARTED. The
            ' failure is reported only through the READ_SET_FAILED event.
            m_enumReadingTableProcessState = ReadWriteTablesStates.READING_SET_TABLE_STARTED
            m_enumReadingTableProcessStage = ReadingTableProcessStage.TRANSMIT_SET_DATA_TO_CONTROLLER

            If SetTableObj.ReadData(m_intControllerNumber, 0) AndAlso SetTableObj.ReadRelatedTables() Then

                m_enumReadingTableProcessState = ReadWriteTablesStates.READING_SET_TABLE_DONE

            Else
                m_enumReadingTableProcessState = ReadWriteTablesStates.READING_SET_DATA_FAILED
            End If
        Catch ex As System.Exception
            EventManagerObj.Raise_Event(DalnoMex.clsEventsManager.Events.READ_SET_FAILED, ReadWriteTablesStates.READ_SET_PROCESS_FAILED)
        End Try
    End Sub
    ''' <summary>
    ''' Set table was collected from the controller successfully
    ''' </summary>
    ''' <remarks>
    '''Reads the set table data from the controller and display it to the user.
    ''' </remarks>
    Public Overridable Sub ReadSetDataDone()

        Try
            ' Cleared first, so the flag is False from here on even if a later step throws.
            _DisplayTableSetParameters = False 'go to set form and show the table object in the grid
            ' Received data is copied into the structure first. SetRowsAndColsNum and the
            ' conversion below both work from it.
            SetTableObj.CopyData(DalnoMex.DataDirection.TransferFromRotem)
            SetTableObj.SetRowsAndColsNum()

            SetTableObj.AddRowsAndColumnsToDatatable(dogTableSet)
            set_form.datagrid.AllowUserToAddRows = False

            set_form.datagrid.DataSource = set_form.dt
            set_form.datagrid.Refresh()

            'Add a method to the down grid
            If SetTableObj.ShowDownGrid Then
                ' The callback is wired before the conversion and layout steps below, so they can
                ' update the lower grid.
                SetTableObj.UpdateLowerGridMethod = New Action(Of GridProperties)(AddressOf set_form.UpdateDownGrid)
            End If

            ' The table is filled after it was bound as the grid's DataSource, so the values reach
            ' the grid through the binding.
            SetTableObj.ConvertDataFromStructureToDataTable(dogTableSet)

            set_form.dgFormat.Reset()
            set_form.dgFormat.Initialize(set_form.dt)

            m_objDgDisplayForSetForm.Initialize(config_set.font_set.TableCaption_FontName(config_set.comm_set.conn_type), config_set.font_set.TableCaption_FontSize(config_set.comm_set.conn_type), config_set.font_set.TableCaption_FontStyle(config_set.comm_set.conn_type))

            ' The form is shown before PrepareGridForDisplay and BuildFormLayout, which position
            ' the grid on it.
            set_form.Show()
            set_form.datagrid.Show()
            set_form.TableAreReadOnly = m_boolTablesAreReadOnly

            'prepare the grid to be displayed
            If SetTableObj.PrepareGridForDisplay(m_objDgDisplayForSetForm) Then
                'locate and resize the table after its layout is ready, its headers and its first ColumnsToDisplay columns (all
                'where it is 0) shown as the table asks (as on the main screen), wide enough for its caption
                set_form.datagrid.ColumnHeadersVisible = SetTableObj.ShowColumnsHeader
                For Each col As DataGridViewColumn In set_form.datagrid.Columns
                    col.Visible = SetTableObj.ColumnsToDisplay = 0 OrElse col.Index < SetTableObj.ColumnsToDisplay
                Next
                m_objDgDisplayForSetForm.ConfigureTheGridCaption(set_form.MainGridCaptionLabelHeight, SetTableObj.TableCaption, _
                                                            config_set.AppColorsSettings.TableCaptionBackColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.TableCaptionForeColor(config_set.comm_set.conn_type))
                set_form.BuildFormLayout(m_objDgDisplayForSetForm.SpecialColumnsText)

                'call to an virtual method in order to add UI objects to the form
                If SetTableObj.ShowDownGrid Then
                    set_form.ConfigureDownGrid(SetTableObj.DownGridProperties)
                End If

            End If
            ' This runs even when PrepareGridForDisplay returns False and the layout steps are
            ' skipped.
            Table_Status(130)

        Catch e2 As System.Exception
            ' The event is the same one the read thread raises, but DISPLAY_SET_PROCESS_FAILED
            ' tells a display failure apart from the READ_SET_PROCESS_FAILED a failed read
            ' reports.
            EventManagerObj.Raise_Event(DalnoMex.clsEventsManager.Events.READ_SET_FAILED, ReadWriteTablesStates.DISPLAY_SET_PROCESS_FAILED)
        End Try

    End Sub
    Public Overridable Sub ReadSetDataFailed()

        Table_Status(132)

    End Sub


    Public Overridable Sub TransmitAll()
        Try
            Dim boolSendTable As Boolean = False

            ' The grid's DataTable is handed in so that UpdateStruct reads the user's edits.
            m_dtObjTableData.GetDataTable = g_frmMainForm.dt_tables
            TableObj.UpdateStruct(m_dtObjTableData, m_oblDataGridDisplay, boolSendTable)
            ' Nothing is sent and no state or stage changes unless boolSendTable is still False
            ' after UpdateStruct.
            If boolSendTable = False Then
                m_enumReadingTableProcessStage = ReadingTableProcessStage.DISPLAY_TABLES_AFTER_COLLECTION

                Table_Status(DataDirection.TransferToRotem)

                'kill all the Threads that communicate with the Port
                mySite.ThreadsStop()

                'configure data direction
                TableObj.CopyData(DataDirection.TransferToRotem)

                g_objPortCommThread = New Thread(AddressOf TransmitDataToController)
                m_enumDataDirection = DataDirection.TransferToRotem
                g_objPortCommThread.IsBackground = True


                'Timeout in communication
                ApplicationTimersClassObj.ReadingControllerTableTimer.Start()

                g_objPortCommThread.Start()
            End If
        Catch ex As System.Exception
            ' The cursor and the communication info form are reset here, because no thread was
            ' started to finish the operation.
            Utilities.WriteErrorToFile("cController", "TransmitAll", ControlNumber, CInt(TableObj.TableCmd), _
                                       "Table: " & TableObj.ToString & vbTab & ex.ToString(), 0, False, "", False)
            g_frmMainForm.Cursor = System.Windows.Forms.Cursors.Default
            g_frmMainForm.CloseCommunicationInfoForm()
            m_enumReadingTableProcessState = ReadWriteTablesStates.TRANSMIT_PROCESS_FAILED
        End Try
    End Sub
    ''' <summary>
    ''' Every path ends in COMPLETED or FAILED, so the state never stays in progress after this
    ''' thread exits.
    ''' </summary>
    Public Overridable Sub TransmitDataToController()
        Try
            m_enumReadingTableProcessState = ReadWriteTablesStates.TRANSMIT_PROCESS_IN_PROGRESS
            Utilities.WriteLoggerFile("cController", "TransmitDataToController", 0, 0, "", 0, config_set.DebugSet.LogStandardTableRead, True, "", False, False)

            If TableObj.TransmitData(m_intControllerNumber, 0) Then
                m_enumReadingTableProcessState = ReadWriteTablesStates.TRANSMIT_PROCESS_COMPLETED
            Else
                m_enumReadingTableProcessState = ReadWriteTablesStates.TRANSMIT_PROCESS_FAILED
            End If
        Catch ex As System.Exception
            m_enumReadingTableProcessState = ReadWriteTablesStates.TRANSMIT_PROCESS_FAILED
        End Try
    End Sub
    Public Overridable Sub TransmitSet()

        mySite.ThreadsStop()
        ' Sending the set table is reported with the CANCEL_SET_FORM_* states. The state is set
        ' here, before the thread exists, so a poller sees it at once. TransmitSetDataToController
        ' sets it again.
        m_enumReadingTableProcessState = ReadWriteTablesStates.CANCEL_SET_FORM_STARTED
        Table_Status(DataDirection.TransferToRotem)
        ' Edits are read back from set_form.dt, the table bound to the set grid.
        dogTableSet.GetDataTable = set_form.dt

        ' UpdateStruct gets a literal False here, so no send decision comes back from it. Unlike
        ' TransmitAll, the set table is always transmitted.
        SetTableObj.UpdateStruct(dogTableSet, m_objDgDisplayForSetForm, False)
        SetTableObj.CopyData(DataDirection.TransferToRotem)
        m_enumDataDirection = DataDirection.TransferToRotem
        g_objPortCommThread = New Thread(AddressOf TransmitSetDataToController)
        m_enumReadingTableProcessStage = ReadingTableProcessStage.SET_FORM_STARTED
        g_objPortCommThread.IsBackground = True

        'Timeout in communication
        ApplicationTimersClassObj.ReadingControllerTableTimer.Start()
        g_objPortCommThread.Start()

    End Sub
    Public Overridable Sub TransmitSetDataToController()
        Try
            m_enumReadingTableProcessState = ReadWriteTablesStates.CANCEL_SET_FORM_STARTED

            If SetTableObj.TransmitData(m_intControllerNumber, 0) Then
                m_enumReadingTableProcessState = ReadWriteTablesStates.CANCEL_SET_FORM_COMPLETED
            Else
                m_enumReadingTableProcessState = ReadWriteTablesStates.CANCEL_SET_FORM_FAILED
            End If
        Catch ex As System.Exception
            m_enumReadingTableProcessState = ReadWriteTablesStates.CANCEL_SET_FORM_FAILED
        End Try
    End Sub
    Public Sub LoadControlLanguageFromCSV()

        ' The previous collection is disposed before reloading, so nothing should hold on to it
        ' after this call.
        Utilities.DisposeObject(m_objLanguageControl)
        ' A controller whose language file is missing keeps an empty collection: its texts read "".
        m_objLanguageControl = New LanguageCollection(config_set.global_set.languageIndex)
        ' The file name is appended with no separator, so LanguageFolder must end with one.
        m_strControlTypeLanguageFile = LanguageFolder

        'load language for specific controller
        Select Case m_enumControllerType

            ' For a controller type not listed below, m_strControlTypeLanguageFile stays just the
            ' folder path.
            Case ControllerType.AC2000, ControllerType.AC2000Breeder, ControllerType.FL2000, _
             ControllerType.N4, ControllerType.AC30, ControllerType.PH, ControllerType.Step, _
             ControllerType.AC3000, ControllerType.Polltry, ControllerType.Pro5
                m_strControlTypeLanguageFile += "LANGUAGE_AC.CSV"

            Case ControllerType.Classic_Platinum_23, ControllerType.TC2000HG2H, ControllerType.TC2000, _
             ControllerType.TC2000HG4, ControllerType.TC2000HGAH, _
             ControllerType.T500, ControllerType.TC2000InlineHG, _
             ControllerType.NovaS, _
             ControllerType.TC2000FL_MultiFan, _
             ControllerType.TC3000, ControllerType.T300, ControllerType.SFControl, ControllerType.PLATINUM_PIGS
                m_strControlTypeLanguageFile += "Language223.CSV"

            Case ControllerType.RFS6, ControllerType.Platinum3_082_AC2000CO2
                m_strControlTypeLanguageFile += "Language282.CSV"

            Case ControllerType.SmartFamily
                m_strControlTypeLanguageFile += "LANGUAGE_SMART_FAMILY.CSV"

            Case ControllerType.RSW2
                m_strControlTypeLanguageFile += "LANGUAGE_RSW2.CSV"

            Case ControllerType.RFS2
                m_strControlTypeLanguageFile += "LANGUAGE_RFS6.CSV"

            Case ControllerType.HighLayerPlatinum, ControllerType.PlatinumProFirst To ControllerType.PlatinumProLast
                m_strControlTypeLanguageFile += "LANGUAGE_PLATINUM_PRO.CSV"

        End Select

        Try

            ReadCSV()

        Catch ex As System.Exception

            Utilities.WriteErrorToFile("cController", "LoadControlLanguageFromCSV", m_intControllerNumber, 0, "Failed in ReadCSV() " & vbCrLf & ex.ToString, 0, False, "", False)

        End Try

        ' A separate Try, so a failed ReadCSV is only logged. Whatever m_objLanguageControl then
        ' holds is still handed on, and the hot keys and available tables are still set.
        Try

            ' The table configurator and the main screen get the same collection instance.
            m_objTablesConfigurator.LangCollection = m_objLanguageControl
            MainScreen.LangCollection = m_objLanguageControl

            SetHotKeysCaption()

            SetAvailableTablesForCollect()

        Catch ex As System.Exception

            ' "{C}" tells this entry apart from the ReadCSV failure logged above.
            Utilities.WriteErrorToFile("cController", "LoadControlLanguageFromCSV", m_intControllerNumber, 0, "{C}" & ex.ToString, 0, False, "", False)

        End Try

    End Sub

#End Region

End Class
