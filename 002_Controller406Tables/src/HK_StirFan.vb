' Shows six levels of stir fan settings in a grid, where each level record holds 15 fan mode bytes
' and 4 variable speed bytes. InitializeTable must run first, since it finds which stir fan relays
' and variable speed analog outputs are installed and gives each one a grid column: stir fans from
' column 1, and variable speed fans straight after them. CopyData then reads the raw bytes into
' one record per level. PrepareGridForDisplay reads those records and shows each installed fan's
' mode as an icon and each speed as a number, while column 0 carries the level labels.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex
Imports System.Drawing
Imports Ralsator
Imports ZalviNo

Partial Public Class HK_StirFan
    Inherits cPlatinumTable

    ''' <summary>
    ''' The four icons go into FanModeImages in this order, so a fan mode byte of 0 to 3 picks its
    ''' image by position, one for each StirFanWorkingMode value.
    ''' </summary>
    Private FanModeIcons() As Icon = New Icon() {
        New Icon(SkinFolder & "\CommonIcons\Vent1.ico"),
        New Icon(SkinFolder & "\CommonIcons\Vent2.ico"),
        New Icon(SkinFolder & "\CommonIcons\Vent3.ico"),
        New Icon(SkinFolder & "\CommonIcons\Vent4.ico")}
    Private FanModeImages As New ImageList
    ''' <summary>
    ''' ReDim takes upper bounds, so New(14, 3) gives 15 fan mode bytes and 4 speed bytes, matching
    ''' TOTAL_STIR_FANS and TOTAL_VAR_STIR.
    ''' </summary>
    Private Structure RecordData_Struct
        Public FanModes() As Byte
        Public VariableStirFan() As Byte

        Public Sub New(TotalFans As Integer, TotalVarSpeedFans As Integer)
            ReDim FanModes(TotalFans), VariableStirFan(TotalVarSpeedFans)
        End Sub
    End Structure
    ''' <summary>
    ''' Holds one record per level, in the order CopyData reads them; PrepareGridForDisplay uses the
    ''' row index as the list index, so the list must hold at least m_intTableTotalRows entries.
    ''' </summary>
    Private m_objListAllLevelsData As New List(Of RecordData_Struct)
    ''' <summary>
    ''' Working record held as Object; CopyData and PrepareGridForDisplay both reuse it for the
    ''' level in hand.
    ''' </summary>
    Private m_structLevelCompleteInfo As Object
    Private Const TOTAL_VAR_STIR As Byte = 4
    Private Const TOTAL_STIR_FANS As Byte = 15
    Private Const TOTAL_ROWS As Integer = 6
    ''' <summary>
    ''' Column creation and headers happen only on the first PrepareGridForDisplay call; later calls
    ''' just refresh cell values.
    ''' </summary>
    Private m_boolFirstLoad As Boolean = True

    Private Enum StirFanWorkingMode As Integer
        None = 0
        Cycle = 1
        CycleOn = 2
        CycleOff = 3
    End Enum
    Protected m_listEnumExistStirFans As New List(Of Object)
    Protected m_listEnumExistVarSpeed As New List(Of Analog_Outputs)
    Protected m_ListIntExistVarSpeedFanColumnsIdx As New List(Of Byte)
    Protected m_ListIntExistFanColumnsIdx As New List(Of Byte)
    Protected m_intSpeedVarStartColumn As Integer
    ''' <summary>
    ''' Holds the place of each installed stir fan in the full relay list, used to pick its byte
    ''' from FanModes; its entries line up by index with m_listEnumExistStirFans and
    ''' m_ListIntExistFanColumnsIdx.
    ''' </summary>
    Protected m_listIntExistStirFanIndexInLevelArray As New List(Of Byte)
    Protected m_listIntExistVarFanIndexInLevelArray As New List(Of Byte)
    Protected m_intStirFanList As New List(Of Object)
    Protected m_intVarFanList As New List(Of Object)
    Protected m_intNofInstalledStirFan As Integer
    Protected m_intNofInstalledVarFan As Integer

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = TableCommand.Stir_Fan
        _ShowColumnsHeader = True
        For i As Short = 0 To 3
            FanModeImages.Images.Add(FanModeIcons(i))
        Next
        ' The record size is measured from a full-size sample record, and the sample is then
        ' dropped.
        m_structLevelCompleteInfo = New RecordData_Struct(14, 3)
        m_intRecordSize = DalnoMex.Utilities.sizeof(m_structLevelCompleteInfo)
        m_structLevelCompleteInfo = Nothing
        For en As Analog_Outputs = Analog_Outputs.VARIABLE_STIR_FAN_1 To Analog_Outputs.VARIABLE_STIR_FAN_4
            m_intVarFanList.Add(en)
        Next

        m_boolRefreshTable = True
    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        GetActualDevices()
        GetExistVarSpeedFans()
    End Sub
    Protected Overridable Sub GetActualDevices()
        'Finding the actual stir fan
        Dim IndexInLevelArray As Integer
        ' Columns start at 1 because column 0 holds the level labels.
        Dim counter As Byte = 1
        For en As Relays = Relays.STIRFAN1 To Relays.VARIABLE_STIR_FAN_4
            m_intStirFanList.Add(en)
        Next

        ' If, for example, only STIRFAN1 and STIRFAN3 are in the layout, they get columns 1 and 2,
        ' while their level array indexes are what RelayIndex gives for their places in
        ' m_intStirFanList.
        For en As Relays = Relays.STIRFAN1 To Relays.VARIABLE_STIR_FAN_4
            If DalnoMex.Utilities.RelayExist(Me._RelaysLayout, en) Then
                IndexInLevelArray = DalnoMex.Utilities.RelayIndex(m_intStirFanList.ToArray, en)

                m_listIntExistStirFanIndexInLevelArray.Add(IndexInLevelArray)
                m_listEnumExistStirFans.Add(en)
                m_ListIntExistFanColumnsIdx.Add(counter)
                counter += 1
            End If
        Next

        m_intNofInstalledStirFan = m_listIntExistStirFanIndexInLevelArray.Count
    End Sub
    Protected Overridable Sub GetExistVarSpeedFans()
        'Finding the installed variable speed stir fans; their columns follow the stir fans
        Dim counter As Byte = CByte(m_intNofInstalledStirFan + 1)
        m_intSpeedVarStartColumn = counter
        For Each en As Analog_Outputs In m_intVarFanList
            If DalnoMex.Utilities.RelayExist(Me.m_arrayAnalogOutputs, en) Then
                m_listIntExistVarFanIndexInLevelArray.Add(DalnoMex.Utilities.RelayIndex(m_intVarFanList.ToArray, en))
                m_listEnumExistVarSpeed.Add(en)
                m_ListIntExistVarSpeedFanColumnsIdx.Add(counter)
                counter += 1
            End If
        Next

        m_intNofInstalledVarFan = m_listIntExistVarFanIndexInLevelArray.Count
    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim i As Integer, j As Integer
        ' start_index is shared by every call, so each level's 15 mode bytes and 4 speed bytes
        ' follow straight after the previous level's, for 6 levels in all.
        Dim start_index As Integer = 1
        Try
            ' Clearing first keeps the list at six records when data is copied again.
            m_objListAllLevelsData.Clear()
            For i = 0 To TOTAL_ROWS - 1
                m_structLevelCompleteInfo = New RecordData_Struct(14, 3)
                For j = 0 To TOTAL_STIR_FANS - 1
                    ElementConverterA(conv_buf, m_structLevelCompleteInfo.FanModes(j), data_direction, start_index)
                Next
                For j = 0 To TOTAL_VAR_STIR - 1
                    ElementConverterA(conv_buf, m_structLevelCompleteInfo.VariableStirFan(j), data_direction, start_index)
                Next
                m_objListAllLevelsData.Add(m_structLevelCompleteInfo)
            Next

        Catch ex As Exception
            ' The error is logged with the controller and table IDs and then rethrown, so the
            ' caller still sees the failure.
            Utilities.WriteErrorToFile("HK_StirFan", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString())
            Throw
        End Try
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim col_idx = 0, row_idx As Integer
        If m_boolFirstLoad Then
            ' The count is passed minus one because AddImageAndCalculatedDataCellsToGrid loops
            ' inclusively; e.g. 3 stir fans and 2 speed fans give 0 to 4, which adds five columns
            ' after column 0.
            AddImageAndCalculatedDataCellsToGrid(dg_display, m_intNofInstalledStirFan + m_intNofInstalledVarFan - 1)
            dg_display.TheDataGrid.Columns.Item(0).Frozen = True
            dg_display.TheDataGrid.Columns.Item(0).HeaderText = ""

            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

        End If
        For row_idx = 0 To m_intTableTotalRows - 1
            m_structLevelCompleteInfo = m_objListAllLevelsData(row_idx)
            For i As Integer = 0 To m_intNofInstalledStirFan - 1
                col_idx = m_ListIntExistFanColumnsIdx(i)
                If (row_idx = 0) And m_boolFirstLoad Then
                    dg_display.TheDataGrid.Columns.Item(col_idx).HeaderText = GetDeviceNumber(GetRelayLanguageString(m_listEnumExistStirFans(i)))
                    dg_display.ColumnAlignment(col_idx) = DataGridViewContentAlignment.MiddleCenter

                End If

                ' The cell is replaced by an image cell from PutImages; the mode byte indexes
                ' FanModeImages, so it must be 0 to 3.
                dg_display.TheDataGrid.Rows.Item(row_idx).Cells.Item(col_idx) = PutImages(m_structLevelCompleteInfo.FanModes(m_listIntExistStirFanIndexInLevelArray(i)))

            Next
            For k As Integer = 0 To m_intNofInstalledVarFan - 1
                col_idx = m_ListIntExistVarSpeedFanColumnsIdx(k)
                If (row_idx = 0) And m_boolFirstLoad Then
                    ' The label is V followed by the output's enum value minus 8, so a value of 9
                    ' shows as V1.
                    dg_display.TheDataGrid.Columns.Item(col_idx).HeaderText = "V" & (CInt(m_listEnumExistVarSpeed(k)) - 9 + 1)
                    dg_display.ColumnFormat(col_idx) = "{0:0}"
                    dg_display.ColumnAlignment(col_idx) = DataGridViewContentAlignment.MiddleCenter
                End If
                ' The speed shows as the raw byte, formatted with no decimals.
                dg_display.TheDataGrid.Rows.Item(row_idx).Cells.Item(col_idx).Value = m_structLevelCompleteInfo.VariableStirFan(m_listIntExistVarFanIndexInLevelArray(k))


            Next
        Next
        m_boolRePaint = True
        m_boolFirstLoad = False
        Return True
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim row_idx As Integer
        ' Row 0 gets the translated level heading and rows 1 to 5 get -A- to -E-; any error here
        ' is swallowed, leaving those labels unset.
        Dim Levels As New List(Of String)(New String() {Language.Item("PP_Level"), "-A-", "-B-", "-C-", "-D-", "-E-"})

        Try
            For row_idx = 0 To m_intTableTotalRows - 1
                dg_table.AddData(Levels(row_idx), row_idx, 0)
            Next
        Catch ex As Exception

        End Try

    End Sub
    Public Overrides Sub SetRowsAndColsNum()
        ' Only the label column exists at first; PrepareGridForDisplay adds one column per
        ' installed fan and raises m_intTableTotalColumns.
        m_intTableTotalRows = TOTAL_ROWS
        m_intTableTotalColumns = 1
    End Sub

    Protected Function RelayExist(relay As Relays) As Boolean
        ' The value goes into the shared SearchedValue field, which the FindItemInArray predicate
        ' reads during FindIndex.
        SearchedValue = relay
        If (Array.FindIndex(_RelaysLayout, AddressOf FindItemInArray)) >= 0 Then
            Return True
        End If
        Return False
    End Function

    Protected Sub AddImageAndCalculatedDataCellsToGrid(ByRef dg_display As DalnoMex.datagridDisplay, NumberOfColumnToAdd As Integer)
        Dim ColIndex As Integer
        Try
            For ColIndex = 0 To NumberOfColumnToAdd

                ' Each new column is named ColIndex + 4 and gets ColIndex as its header text; the
                ' header is replaced later for columns that hold a device.
                dg_display.TheDataGrid.Columns.Add(ColIndex + 4, ColIndex)
                m_intTableTotalColumns += 1
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "VentilationLevels::CreateNewGrid")
        End Try
    End Sub

    Protected Function GetDeviceNumber(DeviceName As String) As String
        Dim StartIdx As Integer
        Dim Result As String

        ' Takes the text after the last space. With no space, it tries the last two characters and
        ' then the last one: "Fan 12" gives "12", and "Fan3" gives "3" because "n3" is not
        ' numeric. A non-numeric result becomes empty.
        StartIdx = DeviceName.LastIndexOf(" ")
        If StartIdx > -1 Then
            Result = DeviceName.Substring(StartIdx + 1)
        Else
            Result = DeviceName.Substring(DeviceName.Length - 2)
            If Not IsNumeric(Result) Then
                Result = DeviceName.Substring(DeviceName.Length - 1)
            End If
        End If
        If Not IsNumeric(Result) Then
            Result = ""
        End If
        Return Result
    End Function

    Protected Function PutImages(FanMode As Byte) As DataGridViewImageCell
        Dim imageListDataGrid As New ImageList
        Dim imageLoader As New DataGridViewImageCell

        ' The mode byte is used as the image's position in FanModeImages.
        imageLoader.Value = FanModeImages.Images(FanMode)
        Return imageLoader
    End Function

End Class
