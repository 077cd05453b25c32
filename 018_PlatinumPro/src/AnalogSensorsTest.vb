' Reads the controller's analog input channels and shows them as a read-only test table, an
' optional one-cell lower grid and a live chart. CopyData fills either a plain list of readings
' (table version 1) or a dictionary of per-channel records with device and group names (version
' 2), and the grid, column-count and chart methods pick the same version. Data flows from conv_buf
' through CopyData into the lists, then through ConvertDataFromStructureToDataTable into the grid
' table, which LoadChart and RefreshChart turn into chart data. Clicking or selecting a row calls
' UpdateRelayStatus, which writes the card and channel into the shared down-grid DataTable and
' pushes it to the lower grid. InitializeTable must run before the first read, because it clears
' the lists and resets the snapshot that UpdateRelayStatus depends on.
Imports DalnoMex

Public Class AnalogSensorsTest
    Inherits cPlatinumProTable

#Region "Types"
    ''' <summary>
    ''' One channel's version 2 record: the channel number (made one-based after reading), the raw
    ''' AD reading, the converted value, the calibration factor and the display names taken from the
    ''' devices and groups manager.
    ''' </summary>
    Structure AnalogSensorsStruct
        Dim Absolute_Channel As Integer
        Dim AD As Short
        Dim Value As Single
        Dim CalibFactor As Single
        Dim DeviceName As String
        Dim GroupName As String
    End Structure

#End Region

#Region "Properties"
    Private AnalogSensors As AnalogSensorsStruct
    ''' <summary>
    ''' Version 1 readings, one Short per analog input channel, in read order; row i of the grid
    ''' shows element i.
    ''' </summary>
    Protected m_listStructanalog As List(Of Short) = New List(Of Short)

    ''' <summary>
    ''' Version 2 records keyed by the one-based channel number, so grid row i reads key i + 1.
    ''' </summary>
    Private m_listStructanalogVer2 As Dictionary(Of Short, AnalogSensorsStruct) = New Dictionary(Of Short, AnalogSensorsStruct)
    ''' <summary>
    ''' Snapshot of the version 2 records used to map a clicked row to its channel; Nothing until
    ''' the first version 2 read after InitializeTable.
    ''' </summary>
    Private m_listForGrid2 As Dictionary(Of Short, AnalogSensorsStruct)
    ''' <summary>
    ''' Working record for the channel being read, declared as Object, so its field reads and writes
    ''' are late-bound; CType unboxes it into a typed copy when it is stored.
    ''' </summary>
    Protected m_StructAnalogVer2 As Object
    Protected m_intChannelNumber As Short
    Protected m_intCardNumber As Short
    Protected m_intSlotNumber As Short
    ''' <summary>
    ''' Channel last shown in the lower grid; UpdateRelayStatus compares against it to skip repeated
    ''' updates for the same row.
    ''' </summary>
    Protected m_intCardChannelNumber As Integer

    Private m_intDownGridWidth As Short
    Private m_strDownGridString As String

    Protected m_objGetStringLengthInPixelFunc As Func(Of String, Short)
    Protected m_objActualGridWidthFunc As Func(Of Short)
#End Region

    Public Sub New()
        m_intTableCommandID = 122
        _ShowColumnsHeader = True
        m_boolRefreshTable = True
        m_boolReadTableSizeFromController = True
        m_boolShowDownGrid = True
        ' The down grid holds one column and one row so that UpdateRelayStatus can always write to
        ' Rows(0).Item(0).
        m_objDtForDownGrid = New DataTable
        m_objDtForDownGrid.Columns.Add()

        m_objDtForDownGrid.Rows.Add()
    End Sub

#Region "Methods"
    ''' <summary>
    ''' Describes a single centred cell over the shared m_objDtForDownGrid, so text written there by
    ''' UpdateRelayStatus shows up whenever these properties are read.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties As DalnoMex.GridProperties
        Get
            Dim grdProperties As New GridProperties

            grdProperties.TotalColumns = 1
            grdProperties.TotalRows = 1
            grdProperties.ColumnsAlignment = New List(Of DataGridViewContentAlignment)
            grdProperties.ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)
            grdProperties.Data = m_objDtForDownGrid
            Return grdProperties
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_listStructanalog.Clear()
        m_listStructanalogVer2.Clear()
        m_listForGrid2 = Nothing
        ' Memory versions 0 through 7 hide the lower card/channel grid; 8 and above show it.
        Select Case m_intMemoryVersion
            Case 0 To 7
                m_boolShowDownGrid = False
            Case Else
                m_boolShowDownGrid = True
        End Select

    End Sub

#Region "Data Copiers"

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        ' Table versions other than 1 and 2 copy nothing, leaving the lists as InitializeTable
        ' left them.
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case 2
                CopyDataVer2(data_direction)
        End Select
    End Sub

    ''' <summary>
    ''' Always reads from the controller whatever the direction, and refills the list on each
    ''' read.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim currentStruct As Short
        Dim i As Integer
        Dim len As Integer = 1

        ' If a conversion throws partway, the list keeps the channels read before the failure and
        ' the error is logged.
        m_listStructanalog.Clear()
        Try
            For i = 0 To (m_objConfigurator.TotalAnalogInChannels - 1)
                ElementConverterA(conv_buf, currentStruct, DalnoMex.DataDirection.FromController, len)
                m_listStructanalog.Add(currentStruct)
            Next
        Catch ex As Exception
            WriteErrorToFile("Pro-Test-AnalogSensorsTest", "CopyDataVer1", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try

    End Sub

    Private Sub CopyDataVer2(data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim len As Integer = 1
        Dim tempID As DalnoMex.DeviceID
        Dim source As String

        m_listStructanalogVer2.Clear()

        Try


            ' Each channel takes four reads in this fixed order; changing the order changes which
            ' buffer value lands in which field.
            For i = 0 To (m_objConfigurator.TotalAnalogInChannels - 1)
                m_StructAnalogVer2 = New AnalogSensorsStruct
                ElementConverterA(conv_buf, m_StructAnalogVer2.Absolute_Channel, DalnoMex.DataDirection.FromController, len)
                ElementConverterA(conv_buf, m_StructAnalogVer2.AD, DalnoMex.DataDirection.FromController, len)
                ElementConverterA(conv_buf, m_StructAnalogVer2.Value, DalnoMex.DataDirection.FromController, len)
                ElementConverterA(conv_buf, m_StructAnalogVer2.CalibFactor, DalnoMex.DataDirection.FromController, len)
                ' Makes the channel one-based before it is used for lookups and as the key; for
                ' example a raw 0 becomes channel 1, stored under key 1 and shown in grid row 0.
                m_StructAnalogVer2.Absolute_Channel += 1

                source = m_objDevicesGroupsManager.GetGroupsNamesByChannelNumber(DalnoMex.TypeOfIO.AnalogInput, DalnoMex.Lang.ENGLISH, DalnoMex.CARD_KIND.Win_FCU, m_StructAnalogVer2.Absolute_Channel)

                ' An empty group name means no device is assigned, so the record gets the
                ' localized "none" name and an empty GroupName, which makes UpdateDataGridVer2
                ' show the value as a plain integer.
                If source <> "" Then
                    ' Each lookup has its own Try so that one failure does not stop the others,
                    ' and the record is still added to the dictionary.
                    Try
                        tempID.Addr = m_objDevicesGroupsManager.GetDeviceIDByChannel(DalnoMex.TypeOfIO.AnalogInput, DalnoMex.CARD_KIND.Win_FCU, m_StructAnalogVer2.Absolute_Channel)
                    Catch ex As Exception

                    End Try
                    Try
                        ' Because + binds tighter than &, the device number is incremented before
                        ' concatenation; for example DeviceNumber 2 gives the group's display name
                        ' followed by " 3".
                        m_StructAnalogVer2.DeviceName = (m_objDevicesGroupsManager.GroupNameForDisplay(tempID.Addr) & " " & tempID.DeviceNumber + 1)
                    Catch ex As Exception

                    End Try
                    Try
                        m_StructAnalogVer2.GroupName = m_objDevicesGroupsManager.GroupKeyName(tempID.Addr)
                    Catch ex As Exception

                    End Try
                Else
                    m_StructAnalogVer2.DeviceName = Language("PP_NONE")
                End If
                ' If a channel number repeats, the first record read is kept and later ones are
                ' dropped.
                If Not m_listStructanalogVer2.ContainsKey(m_StructAnalogVer2.Absolute_Channel) Then
                    m_listStructanalogVer2.Add(m_StructAnalogVer2.Absolute_Channel, CType(m_StructAnalogVer2, AnalogSensorsStruct))
                End If
            Next
            ' Built only on the first read after InitializeTable, so the lower row keeps using the
            ' channels and names from that first read.
            If m_listForGrid2 Is Nothing Then
                m_listForGrid2 = New Dictionary(Of Short, AnalogSensorsStruct)
                For Each kvp As KeyValuePair(Of Short, AnalogSensorsStruct) In m_listStructanalogVer2
                    m_listForGrid2.Add(kvp.Key, kvp.Value)
                Next
            End If
        Catch ex As Exception
            WriteErrorToFile("Pro-Test-AnalogSensorsTest", "CopyDataVer2", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try
    End Sub

#End Region

#Region "Grids Methods"

    ''' <summary>
    ''' Returns True for every version; versions other than 1 and 2 leave the grid untouched.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case 2
                Return DisplayDataGridVer2(dg_display)
            Case Else
                Return True
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Analog_Input")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Anlog_Value")
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Private Function DisplayDataGridVer2(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Analog_Test.In")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Analog_Test.Sensor")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Analog_Test.AD")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Analog_Test.Value")
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Rows always match the configured analog input count; columns must agree with the
        ' alignments set in DisplayDataGridVer1/Ver2 and the cells written in
        ' UpdateDataGridVer1/Ver2 (2 and 4).
        m_intTableTotalRows = m_objConfigurator.TotalAnalogInChannels

        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = 2
            Case 2
                m_intTableTotalColumns = 4
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case 2
                UpdateDataGridVer2(dg_table)
        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Column 0 gets a one-based input number, for example row 0 shows 1, and column 1 gets
            ' the raw reading.
            dg_table.AddData((i + 1), i)
            dg_table.AddData(m_listStructanalog(i), i, 1)
        Next
    End Sub

    Private Sub UpdateDataGridVer2(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        For i = 0 To (m_intTableTotalRows - 1)
            dg_table.AddData(m_listStructanalogVer2(i + 1).Absolute_Channel, i, 0)
            dg_table.AddData(m_listStructanalogVer2(i + 1).DeviceName, i, 1)
            dg_table.AddData(m_listStructanalogVer2(i + 1).AD, i, 2)
            ' The value column is formatted by group: temperatures go through TempToViewNew,
            ' water-on-demand pressure through PressureToViewWithoutNone with one decimal place,
            ' and everything else is rounded to a whole number.
            If m_listStructanalogVer2(i + 1).GroupName = "Temperature" Then
                dg_table.AddData(TempToViewNew(m_listStructanalogVer2(i + 1).Value), i, 3)
            ElseIf m_listStructanalogVer2(i + 1).GroupName = "WaterOnDemandPressure" Then
                dg_table.AddData(String.Format("{0:0.0}", PressureToViewWithoutNone(m_listStructanalogVer2(i + 1).Value)), i, 3)
            Else
                dg_table.AddData(String.Format("{0:0}", m_listStructanalogVer2(i + 1).Value), i, 3)
            End If

        Next
    End Sub

    ''' <summary>
    ''' No-op: the grid is read-only, so there are no edits to write back.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
#End Region

#Region "Chart Methods"

    ''' <summary>
    ''' Turns the grid's rows into chart columns: each row's column 0 text becomes a column name and
    ''' its column 1 cell fills the single data row, so rows (1, 512) and (2, 300) become columns
    ''' "1" and "2" holding 512 and 300.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim dt As New DataTable

        Dim i As Integer
        For i = 0 To dg_table.GetDataTable.Rows.Count - 1
            dt.Columns.Add(dg_table(i, 0).ToString)
        Next


        Dim DR As DataRow = dt.NewRow
        dt.Rows.Add(DR)
        For i = 0 To dg_table.GetDataTable.Rows.Count - 1
            dt.Rows(0)(i) = dg_table(i, 1)
        Next

        m_objChart = New ZalviNo.Chart(form_title, file_path, TableCaption, 19)
        m_objChart.Language = LangCollection
        m_objChart.RealTimeData = True
        m_objChart.DataTable = dt
        m_objChart.AxisYInterval = 100
        m_objChart.ShowChart()
        ' The real-time thread is sized to one series per grid row.
        m_objChart.StartRealTimeThread(dt.Columns.Count)
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the same one-row transposed table as LoadChart and swaps it into the existing
    ''' chart, so LoadChart must have created m_objChart first.
    ''' </summary>
    Protected Overrides Sub RefreshChart(dg_table As DalnoMex.datagridTable)
        Dim dt As New DataTable

        Dim i As Integer
        For i = 0 To dg_table.GetDataTable.Rows.Count - 1
            dt.Columns.Add(dg_table(i, 0).ToString)
        Next

        Dim DR As DataRow = dt.NewRow
        dt.Rows.Add(DR)
        For i = 0 To dg_table.GetDataTable.Rows.Count - 1
            dt.Rows(0)(i) = dg_table(i, 1)
        Next
        m_objChart.DataTable = dt
    End Sub

#End Region

#Region "Grid Events handlers"

    ''' <summary>
    ''' Registers both a mouse click and a selection change so that either way of moving to a row
    ''' refreshes the lower grid through UpdateRelayStatus; each action list holds a single 0.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim TableGridEventObject As TableGridEventsHandlerDefinition

        TableGridEventObject = New TableGridEventsHandlerDefinition
        TableGridEventObject.GridEvent = DataGridViewEvents.OnMouseClick
        TableGridEventObject.EventHandler = AddressOf UpdateRelayStatus
        TableGridEventObject.PerformActionInUpperLevel = False
        TableGridEventObject.ActionToPerform = ActionToPerformInUpperLevel.UpdateLowerGrid
        TableGridEventObject.ActionColumns = New List(Of Integer)(New Integer(0) {})
        TableGridEventObject.ActionRows = New List(Of Integer)(New Integer(0) {})
        TableGridEventObject.ActionData = New List(Of Object)(New Object() {0})
        TableGridEventListObject.Add(TableGridEventObject)

        TableGridEventObject = New TableGridEventsHandlerDefinition
        TableGridEventObject.GridEvent = DataGridViewEvents.OnSelectionChanged
        TableGridEventObject.EventHandler = AddressOf UpdateRelayStatus
        TableGridEventObject.PerformActionInUpperLevel = False
        TableGridEventObject.ActionToPerform = ActionToPerformInUpperLevel.UpdateLowerGrid
        TableGridEventObject.ActionColumns = New List(Of Integer)(New Integer(0) {})
        TableGridEventObject.ActionRows = New List(Of Integer)(New Integer(0) {})
        TableGridEventObject.ActionData = New List(Of Object)(New Object() {0})
        TableGridEventListObject.Add(TableGridEventObject)

    End Sub

    Protected Overridable Sub UpdateRelayStatus(ByVal GridData As GridProperties)
        ' Only version 2 builds the channel list; a version 1 table has none to show.
        If m_listForGrid2 Is Nothing Then Exit Sub
        ' Grid row EditedCellRow maps to key EditedCellRow + 1, the same mapping
        ' UpdateDataGridVer2 uses; if the row's channel is already shown, nothing is redrawn.
        If (m_intCardChannelNumber = (m_listForGrid2(GridData.EditedCellRow + 1).Absolute_Channel)) Then
            Exit Sub
        Else
            m_intCardChannelNumber = (m_listForGrid2(GridData.EditedCellRow + 1).Absolute_Channel)
            m_intCardNumber = (m_objConfigurator.CardEnumNumberByChannel(DalnoMex.CARD_KIND.Win_FCU, (m_listForGrid2(GridData.EditedCellRow + 1).Absolute_Channel)))
            Dim downPropeties As New DalnoMex.GridProperties

            ' The card number from the configurator is shown plus one, while the channel is the
            ' already one-based channel number; for example card 0, channel 5 reads "Card: 1
            ' Channel: 5".
            m_strDownGridString = "Card: " & CStr(m_intCardNumber + 1) & "  Channel: " & CStr(m_intCardChannelNumber)
            m_objDtForDownGrid.Rows(0).Item(0) = m_strDownGridString
            downPropeties.Data = m_objDtForDownGrid

            m_objDtForDownGrid.Rows(0).Item(0) = m_strDownGridString
            ' The lower grid receives the shared DataTable itself, so it sees the text just
            ' written into row 0.
            m_objUpdateLowerGridMethod(downPropeties)
        End If
    End Sub
#End Region

#End Region

End Class
