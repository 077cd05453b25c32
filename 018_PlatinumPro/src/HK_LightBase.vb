' Shows one controller record of light hot key data in two grids: a main grid with one row per
' light giving relay state, target and current percentage, and a smaller down grid of on/off flags
' and the light table feed state. InitializeTable must run first. It picks the record layout from
' Table_Version, builds the matching structure, sets the channel count and prepares the translated
' labels. CopyData then moves the record between conv_buf and that structure.
' ConvertDataFromStructureToDataTable renders the structure into the main grid and rebuilds the
' down grid. Versions 0 to 2, version 3 and every other version each have their own structure and
' their own copy, convert and down grid routines, chosen in each dispatcher by the same version
' Select.
Imports DalnoMex
Imports SolnoLio

Public Class HK_LightBase
    Inherits cPlatinumProTable
    ''' <summary>
    ''' Layout for Table_Version 0 to 2. InitializeTable builds only the structure matching the
    ''' version, so the other two keep arrays that are Nothing.
    ''' </summary>
    Protected m_structHK As HK_Light_Struct
    ''' <summary>
    ''' Layout for Table_Version 3, the first layout with the LightTable byte.
    ''' </summary>
    Protected m_structHKVer3 As HK_Light_StructVer3
    ''' <summary>
    ''' Layout for every other version. Its target and current arrays are sized by the LightDimmer
    ''' group count or by TOTAL_LIGHT_COMM, depending on m_intMemoryVersion.
    ''' </summary>
    Protected m_structHKVer5 As HK_Light_StructVer5

    ''' <summary>
    ''' Uppercased translated texts set in InitializeTable and used as the values in the down grid's
    ''' second column.
    ''' </summary>
    Protected strOff As String
    Protected strOn As String
    Protected strFeed As String
    Protected strNoFeed As String
    ''' <summary>
    ''' Main grid row labels, "LIGHT 1" upward, one per light. Its count sets how many rows the
    ''' convert routines fill.
    ''' </summary>
    Protected m_strListLightMultiLang As New List(Of String)
    Private m_objDownGridProperties As GridProperties
    ''' <summary>
    ''' Channel count, 10 or 4, set in InitializeTable from m_intMemoryVersion. It sizes and indexes
    ''' the version 5 target and current arrays.
    ''' </summary>
    Private TOTAL_LIGHT_COMM As Byte

    ''' <summary>
    ''' Command 120, the light hot key of the 4.03 tables whose hot key numbers (80, 82, 86, 156)
    ''' this family shares; this record is theirs with the light table flag added.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 120
        ' The down grid table starts empty, and the first UpdateDownGrid call depends on that to
        ' skip pushing to the lower grid.
        m_objDtForDownGrid = New DataTable
    End Sub

    ''' <summary>
    ''' Each read refreshes the row and column counts from the down grid table, then forces it
    ''' read-only with no headers or caption. Callers therefore get settings that match the table
    ''' last built by UpdateDownGrid.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties As GridProperties
        Get
            m_objDownGridProperties.TotalColumns = m_objDtForDownGrid.Columns.Count
            m_objDownGridProperties.TotalRows = m_objDtForDownGrid.Rows.Count
            m_objDownGridProperties.Data = m_objDtForDownGrid
            m_objDownGridProperties.IsReadOnly = True
            m_objDownGridProperties.ShowColumnsHeaders = False
            m_objDownGridProperties.ShowCaption = False
            Return m_objDownGridProperties
        End Get
    End Property


    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The light dimmers' communication channels, as LightDimmerComm counts them.
        TOTAL_LIGHT_COMM = If(m_intMemoryVersion > 21, 10, 4)
        ' Builds only the structure for this version and records its size. CopyData and the
        ' convert routines use the same version ranges, so they reach the structure built here.
        Select Case Me.Table_Version
            Case 0 To 2
                m_structHK = New HK_Light_Struct(m_objDevicesGroupsManager.MaxDevicesInGroup("Light", DalnoMex.TypeOfIO.DeviceOutput))
                struct_size = Utilities.sizeof(m_structHK)

            Case 3 'added Light Table feed
                m_structHKVer3 = New HK_Light_StructVer3(m_objDevicesGroupsManager.MaxDevicesInGroup("Light", DalnoMex.TypeOfIO.DeviceOutput))
                struct_size = Utilities.sizeof(m_structHKVer3)
            Case Else
                ''added teo new channels to current chsnnels
                If m_intMemoryVersion >= 1 AndAlso m_intMemoryVersion <= 16 Then
                    m_structHKVer5 = New HK_Light_StructVer5(m_objDevicesGroupsManager.MaxDevicesInGroup("LightDimmer", DalnoMex.TypeOfIO.DeviceOutput))
                Else
                    m_structHKVer5 = New HK_Light_StructVer5(TOTAL_LIGHT_COMM)
                End If
                struct_size = Utilities.sizeof(m_structHKVer5)
        End Select

        ' These two platinum types get no down grid. ConvertDataFromStructureToDataTable5 checks
        ' the same types before refreshing it.
        If m_enumPlatinumType = ePlatinumDefinitions.ePlatinumTypeGD_Confirm Or m_enumPlatinumType = ePlatinumDefinitions.ePlatinumTypeAqMultiTopSoil Then
            m_boolShowDownGrid = False
        Else
            m_boolShowDownGrid = True
        End If

        ' The record size given to the base class is the size of whichever structure was just
        ' built.
        m_intRecordSize = struct_size


        strOff = Language.Item("PP_OFF").ToString.ToUpper
        strOn = Language.Item("PP_ONN").ToString.ToUpper
        strFeed = Language.Item("PP_FEED").ToString.ToUpper
        ' The no-feed text is two translated entries joined by a space, both uppercased.
        strNoFeed = Language.Item("PP_Yes_No0").ToString.ToUpper & " " & Language.Item("PP_FEED").ToString.ToUpper

        Dim numOfLights As Int16
        ' Labels follow the same group split as SetRowsAndColsNum: the Light group up to version 3
        ' and the LightDimmer group after it. This gives the main grid one labelled row per light.
        Select Case Me.Table_Version
            Case 0 To 3
                numOfLights = m_objDevicesGroupsManager.MaxDevicesInGroup("Light", DalnoMex.TypeOfIO.DeviceOutput)
                For i As Int16 = 1 To numOfLights
                    m_strListLightMultiLang.Add("LIGHT " & i)
                Next

            Case Else
                numOfLights = m_objDevicesGroupsManager.MaxDevicesInGroup("LightDimmer", DalnoMex.TypeOfIO.DeviceOutput)
                For i As Int16 = 1 To numOfLights
                    m_strListLightMultiLang.Add("LIGHT " & i)
                Next
        End Select


    End Sub


    ''' <summary>
    ''' Routes by the same Table_Version ranges as InitializeTable. Calling it before
    ''' InitializeTable reaches structure arrays that are still Nothing.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Me.Table_Version
            Case 0 To 2
                CopyData1(data_direction)
            Case 3
                CopyData3(data_direction)
            Case Else
                CopyData5(data_direction)

        End Select

    End Sub
    Public Sub CopyData1(ByVal data_direction As DalnoMex.DataDirection)

        ' conv_Val is 1 and is passed unchanged to each ElementConverterA call.
        Dim conv_Val As Integer = 1

        ' Fields go through in a fixed sequence: the three flag bytes, then every relay, every
        ' target and every current. Each array is walked from index 1 because index 0 is unused.
        Utilities.ElementConverterA(conv_buf, m_structHK.SignalLight, data_direction, conv_Val)
        Utilities.ElementConverterA(conv_buf, m_structHK.LightSpike, data_direction, conv_Val)
        Utilities.ElementConverterA(conv_buf, m_structHK.NaturalLight, data_direction, conv_Val)
        For i As Integer = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("Light", DalnoMex.TypeOfIO.DeviceOutput)
            Utilities.ElementConverterA(conv_buf, m_structHK.LightRelay(i), data_direction, conv_Val)
        Next
        For i As Integer = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("Light", DalnoMex.TypeOfIO.DeviceOutput)
            Utilities.ElementConverterA(conv_buf, m_structHK.LightTarget(i), data_direction, conv_Val)
        Next
        For i As Integer = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("Light", DalnoMex.TypeOfIO.DeviceOutput)
            Utilities.ElementConverterA(conv_buf, m_structHK.LightCurrent(i), data_direction, conv_Val)
        Next

    End Sub


    Public Sub CopyData3(ByVal data_direction As DalnoMex.DataDirection)

        Dim conv_Val As Integer = 1

        ' Same sequence as CopyData1, with the LightTable byte placed after the three flags.
        Utilities.ElementConverterA(conv_buf, m_structHKVer3.SignalLight, data_direction, conv_Val)
        Utilities.ElementConverterA(conv_buf, m_structHKVer3.LightSpike, data_direction, conv_Val)
        Utilities.ElementConverterA(conv_buf, m_structHKVer3.NaturalLight, data_direction, conv_Val)
        ' CopyData routes only version 3 here, so this branch runs whenever the routine is reached
        ' through it.
        If Me.Table_Version >= 3 Then
            Utilities.ElementConverterA(conv_buf, m_structHKVer3.LightTable, data_direction, conv_Val)
        End If
        For i As Integer = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("Light", DalnoMex.TypeOfIO.DeviceOutput)
            Utilities.ElementConverterA(conv_buf, m_structHKVer3.LightRelay(i), data_direction, conv_Val)
        Next
        For i As Integer = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("Light", DalnoMex.TypeOfIO.DeviceOutput)
            Utilities.ElementConverterA(conv_buf, m_structHKVer3.LightTarget(i), data_direction, conv_Val)
        Next
        For i As Integer = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("Light", DalnoMex.TypeOfIO.DeviceOutput)
            Utilities.ElementConverterA(conv_buf, m_structHKVer3.LightCurrent(i), data_direction, conv_Val)
        Next

    End Sub


    Public Sub CopyData5(ByVal data_direction As DalnoMex.DataDirection)

        Dim conv_Val As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_structHKVer5.SignalLight, data_direction, conv_Val)
        Utilities.ElementConverterA(conv_buf, m_structHKVer5.LightSpike, data_direction, conv_Val)
        Utilities.ElementConverterA(conv_buf, m_structHKVer5.NaturalLight, data_direction, conv_Val)
        Utilities.ElementConverterA(conv_buf, m_structHKVer5.LightTable, data_direction, conv_Val)
        ' Relays are counted by the Light group. The target and current loops below take their
        ' bound from the same memory version split that InitializeTable used to size the version 5
        ' arrays.
        For i As Integer = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("Light", DalnoMex.TypeOfIO.DeviceOutput)
            Utilities.ElementConverterA(conv_buf, m_structHKVer5.LightRelay(i), data_direction, conv_Val)
        Next

        If m_intMemoryVersion >= 1 AndAlso m_intMemoryVersion <= 16 Then

            For i As Integer = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("LightDimmer", DalnoMex.TypeOfIO.DeviceOutput)
                Utilities.ElementConverterA(conv_buf, m_structHKVer5.LightTarget(i), data_direction, conv_Val)
            Next
            For i As Integer = 1 To m_objDevicesGroupsManager.MaxDevicesInGroup("LightDimmer", DalnoMex.TypeOfIO.DeviceOutput)
                Utilities.ElementConverterA(conv_buf, m_structHKVer5.LightCurrent(i), data_direction, conv_Val)
            Next

        Else
            For i As Integer = 1 To TOTAL_LIGHT_COMM
                Utilities.ElementConverterA(conv_buf, m_structHKVer5.LightTarget(i), data_direction, conv_Val)
            Next
            For i As Integer = 1 To TOTAL_LIGHT_COMM
                Utilities.ElementConverterA(conv_buf, m_structHKVer5.LightCurrent(i), data_direction, conv_Val)
            Next

        End If

    End Sub
    ''' <summary>
    ''' Column 0 holds the light labels under a blank header. Columns 1 to 3 are centred and titled
    ''' relay, target and current, matching the four columns set in SetRowsAndColsNum.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean


        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PP_Relay")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("HK_LightTarget")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("HK_LightCurrent")

        Return True

    End Function

    ''' <summary>
    ''' Four columns: label, relay, target and current. Rows use the same group per version as the
    ''' label list built in InitializeTable, so the row count equals the number of labels the
    ''' convert routines write.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()


        m_intTableTotalColumns = 4
        Select Case Me.Table_Version
            Case 0 To 3
                m_intTableTotalRows = m_objDevicesGroupsManager.MaxDevicesInGroup("Light", DalnoMex.TypeOfIO.DeviceOutput)

            Case Else
                m_intTableTotalRows = m_objDevicesGroupsManager.MaxDevicesInGroup("LightDimmer", DalnoMex.TypeOfIO.DeviceOutput)
        End Select


    End Sub

    ''' <summary>
    ''' Dispatches by the same Table_Version ranges as CopyData, so each routine reads the structure
    ''' that was filled.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        Select Case Me.Table_Version
            Case 0 To 2
                ConvertDataFromStructureToDataTable1(dg_table)
            Case 3
                ConvertDataFromStructureToDataTable3(dg_table)
            Case Else
                ConvertDataFromStructureToDataTable5(dg_table)
        End Select

    End Sub

    Public Sub ConvertDataFromStructureToDataTable1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        ' Each row reads array index row plus one, because the structure arrays start at 1. A byte
        ' of 255 (Byte.MaxValue) shows as "---". Otherwise a relay byte picks a translated text by
        ' key, so 1 looks up "PP_On_Off1", and targets and currents show as a percent such as
        ' "40%".
        For i = 0 To m_strListLightMultiLang.Count - 1
            dg_table.Item(i, 0) = m_strListLightMultiLang.Item(i)
            dg_table.Item(i, 1) = IIf(m_structHK.LightRelay(i + 1) = Byte.MaxValue, "---", Language.Item("PP_On_Off" & m_structHK.LightRelay(i + 1)))
            dg_table.Item(i, 2) = IIf(m_structHK.LightTarget(i + 1) = Byte.MaxValue, "---", m_structHK.LightTarget(i + 1) & "%")
            dg_table.Item(i, 3) = IIf(m_structHK.LightCurrent(i + 1) = Byte.MaxValue, "---", m_structHK.LightCurrent(i + 1) & "%")
        Next

        ' On the first conversion the down grid table is still empty, so it is built without
        ' calling m_objUpdateLowerGridMethod. Later conversions find rows from the previous build
        ' and push the grid.
        UpdateDownGrid(m_objDtForDownGrid.Rows.Count > 0)

    End Sub

    Public Sub ConvertDataFromStructureToDataTable3(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        ' Same rendering as ConvertDataFromStructureToDataTable1, reading the version 3 structure.
        For i = 0 To m_strListLightMultiLang.Count - 1
            dg_table.Item(i, 0) = m_strListLightMultiLang.Item(i)
            dg_table.Item(i, 1) = IIf(m_structHKVer3.LightRelay(i + 1) = Byte.MaxValue, "---", Language.Item("PP_On_Off" & m_structHKVer3.LightRelay(i + 1)))
            dg_table.Item(i, 2) = IIf(m_structHKVer3.LightTarget(i + 1) = Byte.MaxValue, "---", m_structHKVer3.LightTarget(i + 1) & "%")
            dg_table.Item(i, 3) = IIf(m_structHKVer3.LightCurrent(i + 1) = Byte.MaxValue, "---", m_structHKVer3.LightCurrent(i + 1) & "%")
        Next

        UpdateDownGrid(m_objDtForDownGrid.Rows.Count > 0)

    End Sub


    Public Sub ConvertDataFromStructureToDataTable5(ByRef dg_table As DalnoMex.datagridTable)

        ' num is the Light group count, the number of rows that have a relay value.
        Dim num As Int16 = m_objDevicesGroupsManager.MaxDevicesInGroup("Light", DalnoMex.TypeOfIO.DeviceOutput)
        For i As Integer = 0 To m_strListLightMultiLang.Count - 1
            dg_table.Item(i, 0) = m_strListLightMultiLang.Item(i)
            ' Rows past the relay count get an empty relay cell, so with num 4, rows 4 onward show
            ' a blank relay.
            If i >= num Then
                dg_table.Item(i, 1) = "" ''only for display
            Else
                dg_table.Item(i, 1) = IIf(m_structHKVer5.LightRelay(i + 1) = Byte.MaxValue, "---", Language.Item("PP_On_Off" & m_structHKVer5.LightRelay(i + 1)))
            End If

            ' Targets and currents are read from the upper end of the channel arrays at index
            ' TOTAL_LIGHT_COMM - num + 1 + i. With 10 channels and 4 lights, row 0 reads element 7
            ' and row 3 reads element 10.
            dg_table.Item(i, 2) = IIf(m_structHKVer5.LightTarget(TOTAL_LIGHT_COMM - num + 1 + i) = Byte.MaxValue, "---", m_structHKVer5.LightTarget(TOTAL_LIGHT_COMM - num + 1 + i) & "%")
            dg_table.Item(i, 3) = IIf(m_structHKVer5.LightCurrent(TOTAL_LIGHT_COMM - num + 1 + i) = Byte.MaxValue, "---", m_structHKVer5.LightCurrent(TOTAL_LIGHT_COMM - num + 1 + i) & "%")
        Next

        ' Skips the refresh for the two platinum types that InitializeTable set to hide the down
        ' grid.
        If m_enumPlatinumType <> ePlatinumDefinitions.ePlatinumTypeGD_Confirm And m_enumPlatinumType <> ePlatinumDefinitions.ePlatinumTypeAqMultiTopSoil Then
            UpdateDownGrid(m_objDtForDownGrid.Rows.Count > 0)
        End If
    End Sub
    ''' <summary>
    ''' Dispatches by version. The value passed on is recomputed from the down grid table's current
    ''' row count, not taken from UpdateGrid.
    ''' </summary>
    Private Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)
        Select Case Me.Table_Version
            Case 0 To 2
                UpdateDownGrid1(m_objDtForDownGrid.Rows.Count > 0)

            Case 3

                UpdateDownGrid3(m_objDtForDownGrid.Rows.Count > 0)
            Case Else
                UpdateDownGrid5(m_objDtForDownGrid.Rows.Count > 0)

        End Select
    End Sub

    Private Sub UpdateDownGrid1(Optional ByVal UpdateGrid As Boolean = True)
        ' Reset drops all columns and rows, so the table is rebuilt from scratch each time with
        ' two unnamed columns: label and value.
        m_objDtForDownGrid.Reset()

        m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)

        Dim objDataRow As DataRow

        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Columns.Add()

        ' Rows 0 to 2 hold signal, spike and natural light.
        For iRow As Int16 = 0 To 2
            objDataRow = m_objDtForDownGrid.NewRow
            m_objDtForDownGrid.Rows.Add(objDataRow)
        Next

        If Table_Version >= 3 Then
            objDataRow = m_objDtForDownGrid.NewRow
            m_objDtForDownGrid.Rows.Add(objDataRow)
        End If

        m_objDtForDownGrid.Rows(0).Item(0) = Language("HK_LightSignal")
        ' Any nonzero flag byte shows the ON text; zero shows OFF.
        m_objDtForDownGrid.Rows(0).Item(1) = IIf(m_structHK.SignalLight <> 0, strOn, strOff)

        m_objDtForDownGrid.Rows(1).Item(0) = Language("HK_LightSpike")
        m_objDtForDownGrid.Rows(1).Item(1) = IIf(m_structHK.LightSpike <> 0, strOn, strOff)
        m_objDtForDownGrid.Rows(2).Item(0) = Language("HK_LightNatural")
        m_objDtForDownGrid.Rows(2).Item(1) = IIf(m_structHK.NaturalLight <> 0, strOn, strOff)

        Try
            m_objDownGridProperties.ShowColumnsHeaders = False

            m_objDownGridProperties.Data = m_objDtForDownGrid

            ' The prepared grid goes through m_objUpdateLowerGridMethod only when UpdateGrid is
            ' true. Any exception in this block is written to the error file instead of raised.
            If UpdateGrid Then
                m_objUpdateLowerGridMethod.Invoke(m_objDownGridProperties)
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("System Parameters - Water And Feed", "UpdateDownGrid", m_intControllerID, 0, ex.ToString)
        End Try

    End Sub
    Private Sub UpdateDownGrid3(Optional ByVal UpdateGrid As Boolean = True)
        ' Same rebuild as UpdateDownGrid1, with a fourth row filled for the light table.
        m_objDtForDownGrid.Reset()

        m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)

        Dim objDataRow As DataRow

        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Columns.Add()

        For iRow As Int16 = 0 To 2
            objDataRow = m_objDtForDownGrid.NewRow
            m_objDtForDownGrid.Rows.Add(objDataRow)
        Next

        If Table_Version >= 3 Then
            objDataRow = m_objDtForDownGrid.NewRow
            m_objDtForDownGrid.Rows.Add(objDataRow)
        End If

        m_objDtForDownGrid.Rows(0).Item(0) = Language("HK_LightSignal")
        m_objDtForDownGrid.Rows(0).Item(1) = IIf(m_structHKVer3.SignalLight <> 0, strOn, strOff)

        m_objDtForDownGrid.Rows(1).Item(0) = Language("HK_LightSpike")
        m_objDtForDownGrid.Rows(1).Item(1) = IIf(m_structHKVer3.LightSpike <> 0, strOn, strOff)
        m_objDtForDownGrid.Rows(2).Item(0) = Language("HK_LightNatural")
        m_objDtForDownGrid.Rows(2).Item(1) = IIf(m_structHKVer3.NaturalLight <> 0, strOn, strOff)

        m_objDtForDownGrid.Rows(3).Item(0) = Language("HK_LightTable")
        ' A nonzero LightTable byte shows the feed text; zero shows the composed no-feed text.
        m_objDtForDownGrid.Rows(3).Item(1) = IIf(m_structHKVer3.LightTable <> 0, strFeed, strNoFeed)

        Try
            m_objDownGridProperties.ShowColumnsHeaders = False

            m_objDownGridProperties.Data = m_objDtForDownGrid

            If UpdateGrid Then
                m_objUpdateLowerGridMethod.Invoke(m_objDownGridProperties)
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("System Parameters - Water And Feed", "UpdateDownGrid", m_intControllerID, 0, ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Builds four rows unconditionally, since every version routed here has the LightTable byte.
    ''' </summary>
    Private Sub UpdateDownGrid5(Optional ByVal UpdateGrid As Boolean = True)
        m_objDtForDownGrid.Reset()

        m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)

        Dim objDataRow As DataRow

        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Columns.Add()

        For iRow As Int16 = 0 To 2
            objDataRow = m_objDtForDownGrid.NewRow
            m_objDtForDownGrid.Rows.Add(objDataRow)
        Next

        objDataRow = m_objDtForDownGrid.NewRow
        m_objDtForDownGrid.Rows.Add(objDataRow)

        m_objDtForDownGrid.Rows(0).Item(0) = Language("HK_LightSignal")
        m_objDtForDownGrid.Rows(0).Item(1) = IIf(m_structHKVer5.SignalLight <> 0, strOn, strOff)

        m_objDtForDownGrid.Rows(1).Item(0) = Language("HK_LightSpike")
        m_objDtForDownGrid.Rows(1).Item(1) = IIf(m_structHKVer5.LightSpike <> 0, strOn, strOff)
        m_objDtForDownGrid.Rows(2).Item(0) = Language("HK_LightNatural")
        m_objDtForDownGrid.Rows(2).Item(1) = IIf(m_structHKVer5.NaturalLight <> 0, strOn, strOff)

        m_objDtForDownGrid.Rows(3).Item(0) = Language("HK_LightTable")
        m_objDtForDownGrid.Rows(3).Item(1) = IIf(m_structHKVer5.LightTable <> 0, strFeed, strNoFeed)

        Try
            m_objDownGridProperties.ShowColumnsHeaders = False

            m_objDownGridProperties.Data = m_objDtForDownGrid

            If UpdateGrid Then
                m_objUpdateLowerGridMethod.Invoke(m_objDownGridProperties)
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("System Parameters - Water And Feed", "UpdateDownGrid", m_intControllerID, 0, ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Three flag bytes and three per-light arrays. The constructor sizes each array to TotalLights
    ''' + 1 elements, and every loop in this class leaves index 0 unused, so 8 lights use indexes 1
    ''' to 8.
    ''' </summary>
    Protected Structure HK_Light_Struct
        Public SignalLight As Byte
        Public LightSpike As Byte
        Public NaturalLight As Byte
        Public LightRelay() As Byte
        Public LightTarget() As Byte
        Public LightCurrent() As Byte

        Public Sub New(ByVal TotalLights As Integer)
            ReDim LightRelay(TotalLights)
            ReDim LightTarget(TotalLights)
            ReDim LightCurrent(TotalLights)
        End Sub
    End Structure
    ''' <summary>
    ''' Adds the LightTable byte after the three flags. Arrays are sized the same way as in
    ''' HK_Light_Struct.
    ''' </summary>
    Protected Structure HK_Light_StructVer3
        Public SignalLight As Byte
        Public LightSpike As Byte
        Public NaturalLight As Byte
        Public LightTable As Byte
        Public LightRelay() As Byte
        Public LightTarget() As Byte
        Public LightCurrent() As Byte

        Public Sub New(ByVal TotalLights As Integer)
            ReDim LightRelay(TotalLights)
            ReDim LightTarget(TotalLights)
            ReDim LightCurrent(TotalLights)
        End Sub
    End Structure
    ''' <summary>
    ''' Same fields as the version 3 layout. It differs in the count it is built with: the
    ''' LightDimmer group or TOTAL_LIGHT_COMM.
    ''' </summary>
    Protected Structure HK_Light_StructVer5
        Public SignalLight As Byte
        Public LightSpike As Byte
        Public NaturalLight As Byte
        Public LightTable As Byte
        Public LightRelay() As Byte
        Public LightTarget() As Byte
        Public LightCurrent() As Byte

        Public Sub New(ByVal TotalLights As Integer)
            ReDim LightRelay(TotalLights)
            ReDim LightTarget(TotalLights)
            ReDim LightCurrent(TotalLights)
        End Sub
    End Structure

End Class
