' Two grid tables that move stir fan settings between the controller buffer and the editing grid.
' In StirFanLevels, InitializeTable counts the fans by table version, and CopyDataForReceive
' parses each fan's device word and 30 level bytes into a StirDeviceDataStruct keyed by a 1-based
' column number. SetRowsAndColsNum, PrepareGridForDisplay and ConvertDataFromStructureToDataTable
' then lay out the grid with the level column first, speed-percent columns next and icon columns
' last. ValueValidation writes accepted edits back into the structures, and CopyDataForTransmit
' serializes them in the same order. StirFanProgram keeps one byte per fan and shows its five low
' bits as checkbox columns A to E.
Imports DalnoMex

Partial Public Class StirFanLevels
    Inherits cPlatinumProTable
    '---------------------------------------------------------------------------------------
    ' Constants
    '---------------------------------------------------------------------------------------
    Private Const LEVEL_COLUMN_INDEX As Byte = 0
    Private Const LEVEL_COLUMN As Byte = 1
    '---------------------------------------------------------------------------------------
    ' Data structures
    '---------------------------------------------------------------------------------------
    Protected Enum StirFanWorkingMode
        None = 0
        Cycle = 1
        CycleOn = 2
        CycleOff = 3
    End Enum

    ''' <summary>
    ''' Decides which of the two per-level lists a StirDeviceDataStruct fills: SpeedPrecent devices
    ''' store numeric values, all others store working modes.
    ''' </summary>
    Private Enum StirDataType As Byte
        None
        FanMode
        SpeedPrecent
    End Enum

    ''' <summary>
    ''' Holds one fan's 30 per-level values; only the list matching the data type given to the
    ''' constructor ever receives entries.
    ''' </summary>
    Private Class StirDeviceDataStruct
        Private mDevice As UInteger
        Private mFanModePerLevel As List(Of StirFanWorkingMode)
        Private mFanValuePerLevel As List(Of Byte)
        Private mIsVariableDevice As Boolean
        Private mDeviceName As String
        Private mStirFanDataType As StirDataType

        Public Sub New(Device As UInteger, Name As String, StirDataType As StirDataType, IoType As DeviceIOType)
            mDeviceName = Name
            mDevice = Device
            mFanModePerLevel = New List(Of StirFanWorkingMode)
            mFanValuePerLevel = New List(Of Byte)

            mIsVariableDevice = False
            If IoType = DeviceIOType.AnalogOut Then
                mIsVariableDevice = True
            End If
            mStirFanDataType = StirDataType
        End Sub

        ''' <summary>
        ''' The getter reads the value list when it has entries and otherwise the mode list, so a
        ''' ForLevel at or beyond the filled count throws. The setter appends while a list has fewer
        ''' than 30 entries, ignoring ForLevel, and only then replaces at ForLevel. Example: the 30
        ''' assignments to Data(2) in CopyDataForReceive fill entries 0 to 29 in arrival order, and
        ''' a later Data(5) = 40 replaces entry 5.
        ''' </summary>
        Public Property Data(Optional ForLevel As Byte = 0) As Byte
            Get
                If mFanValuePerLevel.Count > 0 Then
                    Return mFanValuePerLevel(ForLevel)
                Else
                    ' The working mode is returned as its numeric enum value, which PutImages uses
                    ' as an image index.
                    Return mFanModePerLevel(ForLevel)
                End If
            End Get
            Set(value As Byte)
                If mStirFanDataType = StirDataType.SpeedPrecent Then
                    If mFanValuePerLevel.Count < 30 Then
                        mFanValuePerLevel.Add(value)
                    Else
                        mFanValuePerLevel(ForLevel) = value
                    End If
                Else
                    If mFanModePerLevel.Count < 30 Then
                        mFanModePerLevel.Add(value)
                    Else
                        mFanModePerLevel(ForLevel) = value
                    End If
                End If
            End Set
        End Property


        Public Property Device() As UInteger
            Get
                Return mDevice
            End Get
            Set(value As UInteger)
                mDevice = value
            End Set
        End Property

        Public ReadOnly Property DeviceName() As String
            Get
                Return mDeviceName
            End Get
        End Property


        Public ReadOnly Property IsSpeedPercentDataDevice() As Boolean
            Get
                If mStirFanDataType = StirDataType.SpeedPrecent Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

    End Class

    '---------------------------------------------------------------------------------------
    ' Variables
    '---------------------------------------------------------------------------------------
    Private m_intFirstImagesColumnNumber As Integer
    ''' <summary>
    ''' Scratch reference reused by every loop below; it holds whichever device was handled last.
    ''' </summary>
    Private m_structStirDeviceData As StirDeviceDataStruct
    Private m_structStirDeviceDataAnalog As StirDeviceDataStruct
    ''' <summary>
    ''' Keys start at 1 and follow device order, so a key equals the grid column that shows that
    ''' device.
    ''' </summary>
    Private m_listStructStirDeviceData As New SortedList(Of Integer, StirDeviceDataStruct)
    Private m_intTotalStirFan As Byte
    ''' <summary>
    ''' Number of leading devices parsed as speed-percent data; version 1 counts VariableStirFan
    ''' outputs, version 2 counts StirFan devices on DigitalOut cards.
    ''' </summary>
    Private m_intTotalStirFanAnalog As Byte
    Private FanModeImages As New ImageList
    Private m_objTableGridEventListObject As List(Of TableGridEventsHandlerDefinition)

    ''' <summary>
    ''' Field initializers run before the constructor body, so the four icons exist when the
    ''' constructor copies them; a missing icon file makes New Icon throw and construction fails.
    ''' </summary>
    Private FanModeIcons() As Icon = New Icon() {New Icon(SkinFolder & "\CommonIcons\Vent1.ico"), New Icon(SkinFolder & "\CommonIcons\Vent2.ico"),
     New Icon(SkinFolder & "\CommonIcons\Vent3.ico"), New Icon(SkinFolder & "\CommonIcons\Vent4.ico")}
    ''' <summary>
    ''' Next key for m_listStructStirDeviceData; reset to 1 at the start of every receive.
    ''' </summary>
    Private m_intColumnCounter As Int16 = 1

    Public Sub New()

        ' The ID of this table
        m_intTableCommandID = 30
        _ShowColumnsHeader = True
        m_boolReadTableSizeFromController = True
        enable_send_to = True
        m_boolShowUpLabel = False
        m_intFirstImagesColumnNumber = 0

        ' Loaded in order so that image index 0 to 3 matches StirFanWorkingMode None to CycleOff.
        For counter As Int16 = 0 To 3
            FanModeImages.Images.Add(FanModeIcons(counter))
        Next
    End Sub


    ''' <summary>
    ''' Adds a single CellPainting handler bound to ChangeImages, with a Frost action for row 1 of
    ''' column LEVEL_COLUMN and action data 1, and keeps a reference to the shared handler list.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim dg_event As New TableGridEventsHandlerDefinition
        dg_event.GridEvent = DataGridViewEvents.CellPainting
        dg_event.EventHandler = AddressOf ChangeImages
        dg_event.PerformActionInUpperLevel = True
        dg_event.ActionToPerform = ActionToPerformInUpperLevel.Frost
        dg_event.ActionColumns = New List(Of Integer)({LEVEL_COLUMN})
        dg_event.ActionRows = New List(Of Integer)({1})
        dg_event.ActionData = New List(Of Object)({1})

        m_objTableGridEventListObject = TableGridEventListObject
        TableGridEventListObject.Add(dg_event)
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_intRecordSize = 34

        ' Example, version 1 with 2 StirFan and 3 VariableStirFan outputs: 5 fans in total, 3 of
        ' them speed-percent, and the first icon column is 4. Both branches add 1, so
        ' m_intFirstImagesColumnNumber stays 0 only when the version is neither 1 nor 2.
        Select Case Table_Version
            Case 1
                m_intTotalStirFan = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("StirFan", TypeOfIO.Output) + m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("VariableStirFan", TypeOfIO.Output)
                m_intTotalStirFanAnalog = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("VariableStirFan", TypeOfIO.Output)
                m_intFirstImagesColumnNumber = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("VariableStirFan", TypeOfIO.Output) + 1
            Case 2
                m_intTotalStirFan = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("StirFan", TypeOfIO.Output)
                m_intTotalStirFanAnalog = m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("StirFan", CARD_KIND.DigitalOut)
                m_intFirstImagesColumnNumber = m_objDevicesGroupsManager.NumberOfDevicesConnectedInCardByGroup("StirFan", CARD_KIND.DigitalOut) + 1
        End Select

        ' The vent panel and its helper strings are only set up when at least one stir fan is
        ' present.
        If m_intTotalStirFan > 0 Then
            m_boolShowVentPanel = True
            m_structVentPanelProperties = New VentPanelProperties
            SetVentPanelProperties()
        End If
        m_strUpperInfoLabelText = Language("PP_VentLevels_Msg")
    End Sub


    ''' <summary>
    ''' Convert data from the command response to object variables.
    ''' This version is for the first release to the US
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        Dim num_of_bytes As Integer
        Dim TotalStirrFans As Byte
        Dim bv_convert_value As UInteger
        Dim bytDataValue As Byte
        Dim DataType As StirDataType
        Dim ConvertIndex As Integer = 1

        TotalStirrFans = m_intTotalStirFan
        ' DataType starts as speed-percent and switches to FanMode for good once the loop passes
        ' m_intTotalStirFanAnalog. With 3 analog fans out of 5, records 1 to 3 become percent
        ' devices and records 4 to 5 become mode devices.
        DataType = StirDataType.SpeedPrecent
        If m_enumTableVersion >= 2 Then
            ' From version 2 on, the record count is the StirFan count plus the DigitalOut-card
            ' count.
            TotalStirrFans = m_intTotalStirFan + m_intTotalStirFanAnalog
        End If
        m_intColumnCounter = 1
        ' Clearing is required because SortedList.Add throws on a duplicate key, and keys restart
        ' at 1 on every receive.
        m_listStructStirDeviceData.Clear()
        Try
            For num_of_bytes = 1 To TotalStirrFans
                ' The same ConvertIndex runs through every conversion, so fields are read in
                ' sequence: a device word, then its 30 level bytes.
                Utilities.ElementConverterA(conv_buf, bv_convert_value, DataDirection.ByteArrayToVariable, ConvertIndex)
                If num_of_bytes > m_intTotalStirFanAnalog Then
                    DataType = StirDataType.FanMode
                End If
                ' The device word gives the column header text (group display name plus device
                ' number) and the IO type.
                m_structStirDeviceData = New StirDeviceDataStruct(bv_convert_value, m_objDevicesGroupsManager.GroupNameForDisplay(bv_convert_value) + m_objDevicesGroupsManager.DeviceNumber(bv_convert_value).ToString, DataType, m_objDevicesGroupsManager.GroupIOType(bv_convert_value))
                For ob_counter As Int16 = 1 To 30
                    Utilities.ElementConverterA(conv_buf, bytDataValue, DataDirection.ByteArrayToVariable, ConvertIndex)
                    m_structStirDeviceData.Data(2) = bytDataValue
                Next ob_counter
                m_listStructStirDeviceData.Add(m_intColumnCounter, m_structStirDeviceData)
                m_intColumnCounter += 1
            Next num_of_bytes
            If m_intFirstImagesColumnNumber = 0 Then
                m_intFirstImagesColumnNumber = 0
                m_boolShowVentPanel = False
                m_boolShowUpLabel = False
            Else
                If m_structVentPanelProperties Is Nothing Then
                    m_structVentPanelProperties = New VentPanelProperties
                    m_structVentPanelProperties.ShowCapacityHelper = False
                End If
                ' One visibility flag for each of the four cycle helper strings added in
                ' SetVentPanelProperties.
                m_structVentPanelProperties.ShowCycleHelpers.AddRange({True, True, True, True})
                m_boolShowVentPanel = True
                m_boolShowUpLabel = True
            End If
        Catch ex As Exception
            ' The bare Throw rethrows with the original stack trace, so a parse failure reaches
            ' the caller.
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Writes the fans in key order, with the same layout that CopyDataForReceive reads.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim num_of_fans As Integer
        Dim ConvertIndex As Integer = 1
        Dim bv_convert_value As Integer
        Try
            For num_of_fans = 1 To m_listStructStirDeviceData.Count
                ' The SortedList indexer takes a key, and keys run from 1 to Count, so this walks
                ' the devices in column order.
                m_structStirDeviceData = m_listStructStirDeviceData(num_of_fans)
                ' Fills the word slot that CopyDataForReceive reads as the device number, so the
                ' 30 level bytes stay aligned.
                Utilities.ElementConverterB(bv_convert_value, ConvertIndex) ' for spare word 
                For ob_counter As Int16 = 0 To 29
                    ' Levels 0 to 29 are read through the Data getter, so each fan sends whichever
                    ' list it filled.
                    Utilities.ElementConverterA(conv_buf, m_structStirDeviceData.Data(ob_counter), DataDirection.VariableToByteArray, ConvertIndex)
                Next ob_counter
            Next num_of_fans
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim rows_count As Byte
        Dim max_rows As Integer = m_listStructStirDeviceData.Count
        Try
            ' The grid stays hidden while it is rebuilt; if anything throws, it remains hidden and
            ' the function returns False.
            dg_display.TheDataGrid.Visible = False
            ' This must run before the column loop, which indexes columns that exist only after
            ' the icon columns are added.
            AddImageCellsToGrid(dg_display)
            dg_display.TheDataGrid.Refresh()

            dg_display.TheDataGrid.Columns(LEVEL_COLUMN_INDEX).ReadOnly = True
            dg_display.TheDataGrid.Columns(LEVEL_COLUMN_INDEX).Frozen = True
            dg_display.TheDataGrid.Columns(LEVEL_COLUMN_INDEX).HeaderText = Language("PP_Level")
            dg_display.ColumnAlignment(LEVEL_COLUMN_INDEX) = DataGridViewContentAlignment.MiddleCenter
            ' Despite its name, rows_count walks the devices; each device's key is also its grid
            ' column index.
            For rows_count = 1 To max_rows

                m_structStirDeviceData = m_listStructStirDeviceData(rows_count)
                dg_display.TheDataGrid.Columns(rows_count).HeaderText = m_structStirDeviceData.DeviceName
                dg_display.ColumnAlignment(rows_count) = DataGridViewContentAlignment.MiddleCenter
                If m_structStirDeviceData.IsSpeedPercentDataDevice Then
                    dg_display.ColumnFormat(rows_count) = "{0:0}"
                    ' Percent columns are frozen along with the level column, so they stay in view
                    ' when scrolling across the icon columns.
                    dg_display.TheDataGrid.Columns(rows_count).Frozen = True
                Else

                    If m_objDevicesGroupsManager.GetDeviceCardType(m_structStirDeviceData.Device) = CARD_KIND.DigitalOut Then
                        ' A "~" header prefix marks mode fans whose device sits on a DigitalOut
                        ' card.
                        dg_display.TheDataGrid.Columns(rows_count).HeaderText = "~" + m_structStirDeviceData.DeviceName
                    End If
                    ' Icon cells are filled here because ConvertDataFromStructureToDataTable only
                    ' fills the percent columns.
                    For ob_counter As Integer = 0 To m_intTableTotalRows - 1
                        dg_display.TheDataGrid.Rows(ob_counter).Cells(rows_count) = PutImages(m_structStirDeviceData.Data(ob_counter))
                    Next

                End If
            Next

            ' Example: with FirstTunnelLevel = 5, rows 4 to 29 (levels 5 to 30) get salmon row
            ' headers and the tunnel helper is shown.
            If m_objProgramSetup.FirstTunnelLevel > 0 Then
                If m_structVentPanelProperties Is Nothing Then
                    m_structVentPanelProperties = New VentPanelProperties
                    m_structVentPanelProperties.ShowCapacityHelper = False
                End If


                m_structVentPanelProperties.ShowTunnelHelper = True
                m_boolShowVentPanel = True
                For ob_counter As Integer = 0 To m_intTableTotalRows - 1
                    If (ob_counter + 1) >= m_objProgramSetup.FirstTunnelLevel Then
                        dg_display.TheDataGrid.Rows(ob_counter).HeaderCell.Style.BackColor = System.Drawing.Color.LightSalmon
                    End If
                Next
            End If

            dg_display.TheDataGrid.Visible = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Counts the level column plus the percent columns; AddImageCellsToGrid later adds one column
    ''' per StirFan device. Example: with 3 percent fans and 2 StirFan devices, the count goes from
    ''' 4 to 6.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 30
        m_intTableTotalColumns = m_intFirstImagesColumnNumber
    End Sub

    ''' <summary>
    ''' Mode bytes 0 to 3 select an icon; a higher byte is outside the ImageList and throws, which
    ''' PrepareGridForDisplay turns into False.
    ''' </summary>
    Protected Function PutImages(ByVal FanMode As Byte) As DataGridViewImageCell
        Dim StirFanImages As New ImageList
        Dim FanModeCell As New DataGridViewImageCell

        FanModeCell.Value = FanModeImages.Images(FanMode)
        Return FanModeCell

    End Function

    ''' <summary>
    ''' The four cycle strings follow the StirFanWorkingMode order: none, continuous, cycle on,
    ''' cycle off.
    ''' </summary>
    Protected Overrides Sub SetVentPanelProperties()
        m_structVentPanelProperties.CycleHelperStrings.Clear()

        m_structVentPanelProperties.TunnelHelperString = Language("PP_TunnelLevel")
        m_structVentPanelProperties.CycleHelperStrings.Add(Language("PP_FanWorkingMode_None"))
        m_structVentPanelProperties.CycleHelperStrings.Add(Language("PP_FanWorkingMode_Continues"))
        m_structVentPanelProperties.CycleHelperStrings.Add(Language("PP_CycleOn"))
        m_structVentPanelProperties.CycleHelperStrings.Add(Language("PP_CycleOff"))
    End Sub

    ''' <summary>
    ''' Column 0 gets level numbers 1 to 30, and columns 1 to m_intFirstImagesColumnNumber - 1 get
    ''' the percent values. UpdateHelpArray then takes the snapshot that ValueValidation restores
    ''' from. Exceptions are swallowed, so the table may be left partly filled.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim rows_count As Integer
        Dim columns_count As Integer
        Dim column_value As Integer

        Try
            column_value = 1
            For rows_count = 0 To 29
                dg_table.AddData(column_value, rows_count, LEVEL_COLUMN_INDEX)
                column_value = column_value + 1
            Next
            ' In both versions these columns are exactly the first m_intTotalStirFanAnalog
            ' devices, which CopyDataForReceive created as speed-percent devices.
            For columns_count = 1 To m_intFirstImagesColumnNumber - 1
                m_structStirDeviceData = m_listStructStirDeviceData(columns_count)
                For rows_count = 0 To 29
                    dg_table.AddData(m_structStirDeviceData.Data(rows_count), rows_count, columns_count)
                Next
            Next
            UpdateHelpArray(dg_table)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Validates numeric values in grid
    ''' </summary>
    ''' <param name="row_num">Row number value to validate</param>
    ''' <param name="col_num">Column number value to validate</param>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object
        Dim max_value As Object
        Dim cell_value As Object

        If col_num = LEVEL_COLUMN_INDEX Then Exit Sub
        min_value = 0
        max_value = 0
        cell_value = dg_table(row_num, col_num)
        ' Mode columns are not validated here; only speed-percent columns accept typed values.
        If Not m_listStructStirDeviceData(col_num).IsSpeedPercentDataDevice Then Exit Sub
        Try
            If CheckPercentageValue(cell_value) = False Then
                ' A rejected value is replaced with the last accepted value from help_array.
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else

                ' The accepted value is stored rounded to a whole number, and help_array is
                ' updated so the next rejection rolls back to this value.
                dg_table(row_num, col_num) = String.Format("{0:0}", cell_value)
                help_array(row_num, col_num) = dg_table(row_num, col_num)
                m_structStirDeviceData = m_listStructStirDeviceData(col_num)
                ' Removing and re-adding under the same key keeps the entry reachable by its
                ' column number.
                m_listStructStirDeviceData.Remove(col_num)
                ' row_num is the level index 0 to 29; the list already holds 30 entries, so the
                ' setter replaces that level in place.
                m_structStirDeviceData.Data(row_num) = cell_value
                m_listStructStirDeviceData.Add(col_num, m_structStirDeviceData)

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "VentilationLevels::ValueValidationVer1")
        End Try
    End Sub
    ''' <summary>
    ''' Create the Columns(DataGridViewImageColumn objects) needed to hold the images
    ''' </summary>
    Private Sub AddImageCellsToGrid(ByRef dg_display As datagridDisplay)
        Dim columns_count As Integer
        Try
            For columns_count = 0 To m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("StirFan", TypeOfIO.Output) - 1
                dg_display.TheDataGrid.Columns.Add("strifan" & CStr(columns_count), CStr(columns_count))
                m_intTableTotalColumns += 1
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "VentilationLevels::CreateNewGrid")
        End Try
    End Sub

End Class


''' <summary>
''' Stores one byte per stir fan, where bits 0 to 4 mean programs A to E, exchanged with the
''' controller under command 61.
''' </summary>
Public Class StirFanProgram
    Inherits cPlatinumProTable

    Protected m_listIntStirFanProgram As New List(Of Byte)
    Protected m_intTotalStirFans As Byte

    Public Sub New()
        m_intTableCommandID = 61
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_intTotalStirFans = m_objDevicesGroupsManager.MaxDevicesInGroup("STIR_FAN", TypeOfIO.Output)

    End Sub


    ''' <summary>
    ''' Reads one byte per device, up to MaxDevicesInGroup("StirFan"), in device order after
    ''' clearing the previous list.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        Dim ob_counter1 As Integer
        Dim ConvertIndex As Integer = 1
        Dim bytDataValue As Byte

        m_listIntStirFanProgram.Clear()
        For ob_counter1 = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("StirFan", TypeOfIO.Output) - 1
            Utilities.ElementConverterA(conv_buf, bytDataValue, DataDirection.ByteArrayToVariable, ConvertIndex)
            m_listIntStirFanProgram.Add(bytDataValue)
        Next ob_counter1

    End Sub

    ''' <summary>
    ''' Writes the list back in the order CopyDataForReceive read it, so it needs at least as many
    ''' entries as the device count.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()
        Dim ob_counter1 As Integer
        Dim ConvertIndex As Integer = 1

        Dim bytDataValue As Byte

        For ob_counter1 = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("StirFan", TypeOfIO.Output) - 1
            bytDataValue = m_listIntStirFanProgram(ob_counter1)
            Utilities.ElementConverterA(conv_buf, bytDataValue, DataDirection.VariableToByteArray, ConvertIndex)
        Next ob_counter1

    End Sub

    ''' <summary>
    ''' Column 0 shows a read-only fan number, and columns 1 to 5 are checkboxes headed A to E.
    ''' HeadersCol has six entries, matching the six columns set in SetRowsAndColsNum.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim rows_count As Integer
        Dim HeadersCol As New List(Of String)({Language("PP_StirFanNumber"), "-A-", "-B-", "-C-", "-D-", "-E-"})

        For rows_count = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(rows_count).HeaderText = HeadersCol(rows_count)
            If rows_count > 0 Then
                dg_display.ColumnPresentation(rows_count) = New DataGridViewCheckBoxCell
            End If
            dg_display.ColumnAlignment(rows_count) = DataGridViewContentAlignment.MiddleCenter
        Next rows_count

        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Return True
    End Function

    ''' <summary>
    ''' ConvertDataFromStructureToDataTable and UpdateStruct index entries 0 to 14, so the receive
    ''' must have produced at least 15 bytes.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 6
        m_intTableTotalRows = 15
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim rows_count As Integer
        Dim max_rows As Integer

        max_rows = m_intTableTotalRows - 1
        For rows_count = 0 To max_rows
            dg_table.AddData(rows_count + 1, rows_count, 0)
            ' Each mask leaves either 0 or the bit's own value, not 0 or 1. Example: byte 5 puts 1
            ' in A, 0 in B, 4 in C and 0 in D and E.
            dg_table.AddData(m_listIntStirFanProgram(rows_count) And 1, rows_count, 1)
            dg_table.AddData(m_listIntStirFanProgram(rows_count) And 2, rows_count, 2)
            dg_table.AddData(m_listIntStirFanProgram(rows_count) And 4, rows_count, 3)
            dg_table.AddData(m_listIntStirFanProgram(rows_count) And 8, rows_count, 4)
            dg_table.AddData(m_listIntStirFanProgram(rows_count) And 16, rows_count, 5)

        Next

    End Sub

    ''' <summary>
    ''' Reloads the current bytes from the controller, then rebuilds each displayed row's byte from
    ''' its five checkbox columns. Example: A and C checked gives 1 Or 4 = 5.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim rows_count As Integer
        Dim columns_count As Integer
        Dim Program As String()
        Dim FanProgramValue As Byte
        Dim FanProgramColumnBitValue As Integer
        Dim FanColumn As Integer

        ReDim Program(4)
        ' The reload runs before the rows are overwritten, so entries beyond row 15 keep the
        ' controller's current values.
        Call ReadData(m_intControllerID, 0)
        CopyData(DataDirection.ByteArrayToVariable)

        For rows_count = 0 To m_intTableTotalRows - 1
            FanProgramValue = 0
            FanProgramColumnBitValue = 1
            FanColumn = 1
            Do Until FanColumn > 5
                ' Any cell text other than "False" or "0" counts as checked, including the nonzero
                ' mask values written by ConvertDataFromStructureToDataTable.
                If dg_table(rows_count, FanColumn) <> "False" And dg_table(rows_count, FanColumn) <> "0" Then
                    FanProgramValue = FanProgramValue Or FanProgramColumnBitValue
                End If
                FanProgramColumnBitValue = FanProgramColumnBitValue * 2
                FanColumn = FanColumn + 1
            Loop
            m_listIntStirFanProgram(rows_count) = FanProgramValue
        Next rows_count

    End Sub
End Class
