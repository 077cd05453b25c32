' Defines four grid tables built on cPlatinumTable: two light-status tables, an analog-output
' table and a temperature-sensor table. Each class pairs a fixed-layout structure with a table
' command ID. CopyData moves that structure to or from conv_buf one field at a time, in
' declaration order, starting at offset 1. ConvertDataFromStructureToDataTable then writes the
' values into the grid, with labels from Language. The array lengths, the CopyData loops and the
' row count set in SetRowsAndColsNum must agree, because the record size comes from sizeof on the
' structure. The two light tables also rebuild a three-row lower grid of on/off flags and pass it
' to the base class's lower-grid callback.
Option Explicit On
Imports DalnoMex
Imports ZalviNo
Imports SolnoLio
Imports Ralsator.MesssagesInProject.CommandsAndTables
Imports Ralsator
''' <summary>
''' Light table with byte-wide flags; its structure is sized in InitializeTable, so the record size
''' is set only after that call.
''' </summary>
Public Class HK_Light
    Inherits cPlatinumTable


    ''' <summary>
    ''' Holds the latest record; CopyData fills or serializes it and the grid conversion reads it.
    ''' </summary>
    Protected m_structHK As HK_Light_Struct
    ''' <summary>
    ''' Layout is three single-byte flags followed by three per-light byte arrays; CopyData walks
    ''' the fields in exactly this order.
    ''' </summary>
    Protected Structure HK_Light_Struct
        Public SignalLight As Byte
        Public LightSpike As Byte
        Public NaturalLight As Byte

        Public LightRelay() As Byte
        Public LightTarget() As Byte
        Public LightCurrent() As Byte
        ''' <summary>
        ''' ReDim takes an upper bound, so each array gets TotalLights + 1 entries, which matches
        ''' the 0 To MaxLights3 loops in CopyData.
        ''' </summary>
        Public Sub New(ByVal TotalLights As Integer)
            ReDim LightRelay(TotalLights)
            ReDim LightTarget(TotalLights)
            ReDim LightCurrent(TotalLights)
        End Sub
    End Structure
    ''' <summary>
    ''' Upper-cased localized off/on words, cached in InitializeTable and used for every flag cell
    ''' in the lower grid.
    ''' </summary>
    Protected strOff, strOn As String
    ''' <summary>
    ''' One localized label per light relay, filled in InitializeTable; its count sets how many grid
    ''' rows the conversion writes.
    ''' </summary>
    Protected m_strListLightMultiLang As New List(Of String)
    ''' <summary>
    ''' The DataTable is created here so the DownGridProperties getter and the row-count test in the
    ''' conversion can read it before any data arrives.
    ''' </summary>
    Sub New()
        m_intTableCommandID = 120
        m_boolShowDownGrid = True
        m_objDtForDownGrid = New DataTable
    End Sub

    ''' <summary>
    ''' Settings object for the lower grid, written by both the property getter and UpdateDownGrid.
    ''' </summary>
    Dim m_objDownGridProperties As GridProperties
    ''' <summary>
    ''' Each read refreshes the row and column counts from the current DataTable, so callers see the
    ''' shape left by the latest UpdateDownGrid. It also forces read-only mode and turns off headers
    ''' and caption.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties As DalnoMex.GridProperties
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

    ''' <summary>
    ''' The base initialization runs first. Then the structure is sized from MaxLights3, and its
    ''' measured size becomes m_intRecordSize.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_structHK = New HK_Light_Struct(Lights403.MaxLights3)
        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size

        strOff = Language.Item("PP_OFF").ToString.ToUpper
        strOn = Language.Item("PP_ONN").ToString.ToUpper

        ' Adds one label for each relay enum value from LIGHT1 through LIGHT4, in order; grid row
        ' n takes label n.
        For currentRelay As Relays = Relays.LIGHT1 To Relays.LIGHT4
            m_strListLightMultiLang.Add(GetRelayLanguageString(currentRelay))
        Next
    End Sub

    ''' <summary>
    ''' The offset s starts at 1 and every call uses it, so the call order is the record layout: the
    ''' three flags, then all relays, then all targets, then all currents. Reordering a field or a
    ''' loop shifts every later value.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim s As Integer

        s = 1
        ElementConverterA(conv_buf, m_structHK.SignalLight, data_direction, s)

        ElementConverterA(conv_buf, m_structHK.LightSpike, data_direction, s)

        ElementConverterA(conv_buf, m_structHK.NaturalLight, data_direction, s)
        Dim i As Integer
        For i = 0 To Lights403.MaxLights3
            ElementConverterA(conv_buf, m_structHK.LightRelay(i), data_direction, s)
        Next
        For i = 0 To Lights403.MaxLights3
            ElementConverterA(conv_buf, m_structHK.LightTarget(i), data_direction, s)
        Next
        For i = 0 To Lights403.MaxLights3
            ElementConverterA(conv_buf, m_structHK.LightCurrent(i), data_direction, s)
        Next
    End Sub

    ''' <summary>
    ''' Column 0 keeps a blank header because it holds the light labels; only the three value
    ''' columns are centered.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("PP_Relay"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language.Item("HK_LightTarget"))
        dg_display.TheDataGrid.Columns(3).HeaderText = CStr(Language.Item("HK_LightCurrent"))
        Return True
    End Function

    ''' <summary>
    ''' The fixed 4 rows must match the number of labels in m_strListLightMultiLang, because the
    ''' conversion loops over that list.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        m_intTableTotalRows = 4
    End Sub

    ''' <summary>
    ''' A byte of 255 in any column means no value and shows "---". A relay byte picks its text
    ''' through the key "PP_On_Off" plus the number, so relay 1 reads "PP_On_Off1". A target of 40
    ''' shows as "40%".
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        For lightNumber As Integer = 0 To m_strListLightMultiLang.Count - 1
            dg_table(lightNumber, 0) = m_strListLightMultiLang(lightNumber)
            dg_table(lightNumber, 1) = IIf(m_structHK.LightRelay(lightNumber) = 255, "---", Language.Item("PP_On_Off" & CStr(m_structHK.LightRelay(lightNumber))))
            dg_table(lightNumber, 2) = IIf(m_structHK.LightTarget(lightNumber) = 255, "---", CStr(m_structHK.LightTarget(lightNumber)) & "%")
            dg_table(lightNumber, 3) = IIf(m_structHK.LightCurrent(lightNumber) = 255, "---", CStr(m_structHK.LightCurrent(lightNumber)) & "%")
        Next
        ' On the first call the lower DataTable is still empty, so it is built without invoking
        ' the callback. Later calls rebuild it and also push it to the lower grid.
        UpdateDownGrid(m_objDtForDownGrid.Rows.Count > 0)
    End Sub
    '---------------------------------------------------------------------------------------
    ' procedure : UpdateDownGrid
    ' purpose    : Update the Lower Grid Control with the system parameters values
    '---------------------------------------------------------------------------------------
    '
    Private Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)

        ' Reset drops the old columns and rows, so the two columns added next are the only ones.
        ' The cell definitions are replaced at the same time.
        m_objDtForDownGrid.Reset()
        m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Columns.Add()

        Dim dr As System.Data.DataRow

        ' Creates three rows, one per flag, in the order signal, spike, natural; the assignments
        ' below address them as rows 0 to 2.
        For i As Int16 = 0 To 2

            dr = m_objDtForDownGrid.NewRow()

            m_objDtForDownGrid.Rows.Add(dr)

        Next

        m_objDtForDownGrid.Rows(0).Item(0) = Language.Item("HK_LightSignal")
        ' Any non-zero flag shows the on word; zero shows off.
        m_objDtForDownGrid.Rows(0).Item(1) = IIf(m_structHK.SignalLight <> 0, strOn, strOff)
        m_objDtForDownGrid.Rows(1).Item(0) = Language.Item("HK_LightSpike")
        m_objDtForDownGrid.Rows(1).Item(1) = IIf(m_structHK.LightSpike <> 0, strOn, strOff)
        m_objDtForDownGrid.Rows(2).Item(0) = Language.Item("HK_LightNatural")
        m_objDtForDownGrid.Rows(2).Item(1) = IIf(m_structHK.NaturalLight <> 0, strOn, strOff)

        ' An exception from the callback is logged with the controller ID and not rethrown, so the
        ' conversion that called this still completes.
        Try
            m_objDownGridProperties.ShowColumnsHeaders = False
            m_objDownGridProperties.Data = m_objDtForDownGrid

            If UpdateGrid Then m_objUpdateLowerGridMethod.Invoke(m_objDownGridProperties)

        Catch exc As Exception
            WriteErrorToFile("System Parameters - Water And Feed", "UpdateDownGrid", CByte(m_intControllerID), 0, exc.ToString, 0, False, "", False)
        End Try
    End Sub
End Class
''' <summary>
''' Same as HK_Light except that the three flags are Short. That changes the measured structure size
''' and the width CopyData moves for the first three fields. The other members are copies, so a
''' change to one class usually has to be mirrored in the other.
''' </summary>
Public Class HK_Light_XA
    Inherits cPlatinumTable


    Protected m_structHK As HK_Light_Struct
    Protected Structure HK_Light_Struct
        ''' <summary>
        ''' The flags are still shown only as zero versus non-zero.
        ''' </summary>
        Public SignalLight As Short
        Public LightSpike As Short
        Public NaturalLight As Short
        Public LightRelay() As Byte
        Public LightTarget() As Byte
        Public LightCurrent() As Byte
        Public Sub New(ByVal TotalLights As Integer)
            ReDim LightRelay(TotalLights)
            ReDim LightTarget(TotalLights)
            ReDim LightCurrent(TotalLights)
        End Sub
    End Structure
    Protected strOff, strOn As String
    Protected m_strListLightMultiLang As New List(Of String)
    Sub New()
        m_intTableCommandID = 120
        m_boolShowDownGrid = True
        m_objDtForDownGrid = New DataTable
    End Sub

    Dim m_objDownGridProperties As GridProperties
    Public Overrides ReadOnly Property DownGridProperties As DalnoMex.GridProperties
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

        m_structHK = New HK_Light_Struct(Lights403.MaxLights3)
        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size

        strOff = Language.Item("PP_OFF").ToString.ToUpper
        strOn = Language.Item("PP_ONN").ToString.ToUpper

        For currentRelay As Relays = Relays.LIGHT1 To Relays.LIGHT4
            m_strListLightMultiLang.Add(GetRelayLanguageString(currentRelay))
        Next
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim s As Integer

        s = 1
        ' These Short fields go through ElementConverterA in the same order as the Byte fields in
        ' HK_Light.
        ElementConverterA(conv_buf, m_structHK.SignalLight, data_direction, s)

        ElementConverterA(conv_buf, m_structHK.LightSpike, data_direction, s)

        ElementConverterA(conv_buf, m_structHK.NaturalLight, data_direction, s)
        Dim i As Integer
        For i = 0 To Lights403.MaxLights3
            ElementConverterA(conv_buf, m_structHK.LightRelay(i), data_direction, s)
        Next
        For i = 0 To Lights403.MaxLights3
            ElementConverterA(conv_buf, m_structHK.LightTarget(i), data_direction, s)
        Next
        For i = 0 To Lights403.MaxLights3
            ElementConverterA(conv_buf, m_structHK.LightCurrent(i), data_direction, s)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("PP_Relay"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language.Item("HK_LightTarget"))
        dg_display.TheDataGrid.Columns(3).HeaderText = CStr(Language.Item("HK_LightCurrent"))
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        m_intTableTotalRows = 4
    End Sub

    ''' <summary>
    ''' Same rules as HK_Light: 255 shows "---", relay text comes from "PP_On_Off" plus the number,
    ''' and values get a "%" suffix.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        For lightNumber As Integer = 0 To m_strListLightMultiLang.Count - 1
            dg_table(lightNumber, 0) = m_strListLightMultiLang(lightNumber)
            dg_table(lightNumber, 1) = IIf(m_structHK.LightRelay(lightNumber) = 255, "---", Language.Item("PP_On_Off" & CStr(m_structHK.LightRelay(lightNumber))))
            dg_table(lightNumber, 2) = IIf(m_structHK.LightTarget(lightNumber) = 255, "---", CStr(m_structHK.LightTarget(lightNumber)) & "%")
            dg_table(lightNumber, 3) = IIf(m_structHK.LightCurrent(lightNumber) = 255, "---", CStr(m_structHK.LightCurrent(lightNumber)) & "%")
        Next
        ' The callback is invoked only if the lower table already had rows before this rebuild.
        UpdateDownGrid(m_objDtForDownGrid.Rows.Count > 0)
    End Sub
    '---------------------------------------------------------------------------------------
    ' procedure : UpdateDownGrid
    ' purpose    : Update the Lower Grid Control with the system parameters values
    '---------------------------------------------------------------------------------------
    '
    Private Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)

        ' Reset drops the previous columns and rows before the two columns are added back.
        m_objDtForDownGrid.Reset()
        m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Columns.Add()

        Dim dr As System.Data.DataRow

        For i As Int16 = 0 To 2

            dr = m_objDtForDownGrid.NewRow()

            m_objDtForDownGrid.Rows.Add(dr)

        Next

        m_objDtForDownGrid.Rows(0).Item(0) = Language.Item("HK_LightSignal")
        m_objDtForDownGrid.Rows(0).Item(1) = IIf(m_structHK.SignalLight <> 0, strOn, strOff)
        m_objDtForDownGrid.Rows(1).Item(0) = Language.Item("HK_LightSpike")
        m_objDtForDownGrid.Rows(1).Item(1) = IIf(m_structHK.LightSpike <> 0, strOn, strOff)
        m_objDtForDownGrid.Rows(2).Item(0) = Language.Item("HK_LightNatural")
        m_objDtForDownGrid.Rows(2).Item(1) = IIf(m_structHK.NaturalLight <> 0, strOn, strOff)


        Try
            m_objDownGridProperties.ShowColumnsHeaders = False
            m_objDownGridProperties.Data = m_objDtForDownGrid

            ' The callback runs only when the caller asked for a push; otherwise the DataTable is
            ' only rebuilt.
            If UpdateGrid Then m_objUpdateLowerGridMethod.Invoke(m_objDownGridProperties)

        Catch exc As Exception
            WriteErrorToFile("System Parameters - Water And Feed", "UpdateDownGrid", CByte(m_intControllerID), 0, exc.ToString, 0, False, "", False)
        End Try
    End Sub
End Class
''' <summary>
''' Analog-output table with command ID 125. Each of 8 outputs has a function-code byte and a value
''' byte, and sizes are fixed in the constructor.
''' </summary>
Public Class HK_AnalogOutoput
    Inherits cPlatinumTable


    Private m_structHK As HK_AnalogOutoput_Struct

    ''' <summary>
    ''' Output count; it drives the array sizes, the CopyData loops and the grid row count.
    ''' </summary>
    Private TOTAL_ANALOG_OUTPUTS As Integer

    Private Structure HK_AnalogOutoput_Struct
        Public OutputFunction() As Byte
        Public Output() As Byte
        Public Sub New(ByVal NofAnalogOutput As Integer)
            ' ReDim takes an upper bound; passing 7 gives the 8 elements CopyData and the grid use.
            ReDim OutputFunction(NofAnalogOutput)
            ReDim Output(NofAnalogOutput)
        End Sub
    End Structure

    ''' <summary>
    ''' Maps a function code to its localized name; the keys are Analog_Outputs values, so a stored
    ''' function byte is used directly as a key.
    ''' </summary>
    Protected m_listStrAnalogOutput As New SortedList(Of Integer, String)

    Sub New()
        m_intTableCommandID = 125
        TOTAL_ANALOG_OUTPUTS = 8
        ' The size is fixed here rather than in InitializeTable, so m_intRecordSize is set as soon
        ' as the object exists.
        m_structHK = New HK_AnalogOutoput_Struct(TOTAL_ANALOG_OUTPUTS - 1)
        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' SortedList.Add throws on a duplicate key, so clearing first lets InitializeTable run
        ' more than once.
        m_listStrAnalogOutput.Clear()
        For anaO As Analog_Outputs = 0 To Analog_Outputs.RETURN_VENT_2
            ' The key is built from the enum member name, so member RETURN_VENT_2 looks up
            ' "PP_AnalogOutputRETURN_VENT_2". The range runs from 0 through RETURN_VENT_2
            ' inclusive.
            m_listStrAnalogOutput.Add(anaO, Language.Item("PP_AnalogOutput" & anaO.ToString))
        Next
    End Sub

    ''' <summary>
    ''' Layout is all 8 function codes, then all 8 output values, starting at offset 1.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim s As Integer

        s = 1
        For i As Integer = 0 To TOTAL_ANALOG_OUTPUTS - 1
            ElementConverterA(conv_buf, m_structHK.OutputFunction(i), data_direction, s)
        Next
        For i As Integer = 0 To TOTAL_ANALOG_OUTPUTS - 1
            ElementConverterA(conv_buf, m_structHK.Output(i), data_direction, s)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language.Item("HK_ScalesAndFeedNo"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language.Item("PP_Function"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr((Language.Item("PP_Analog Output") & " (%)"))

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        ' The conversion loop reads m_intTableTotalRows, so it depends on this value matching the
        ' output count.
        m_intTableTotalRows = TOTAL_ANALOG_OUTPUTS
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Column 0 shows the 1-based output number, so index 0 shows 1.
            dg_table(i, 0) = i + 1
            ' Each function byte must be a key added in InitializeTable; otherwise SortedList.Item
            ' throws KeyNotFoundException.
            dg_table(i, 1) = m_listStrAnalogOutput.Item(CInt(Val(m_structHK.OutputFunction(i))))
            ' Function code 0 means unassigned and shows "- - -". Any other code shows the raw
            ' value byte, so 65 shows 65.
            dg_table(i, 2) = IIf(m_structHK.OutputFunction(i) = 0, "- - -", m_structHK.Output(i))
        Next

    End Sub

End Class

''' <summary>
''' Temperature table with command ID 127. It reads 18 Short readings and shows them in two columns
''' over 10 rows.
''' </summary>
Public Class HK_TemperatureSensors
    Inherits cPlatinumTable
    Private m_structHK As HK_TemperatureSensors_Struct
    ''' <summary>
    ''' 18 sensors; the grid splits them into 1 to 9 on the left and 10 to 18 on the right.
    ''' </summary>
    Private Const TOTAL_TEMPRATURE_SENSORS As Byte = 18


    Private Structure HK_TemperatureSensors_Struct
        Public TemperatureSensors() As Short
        Public Sub New(ByVal NofTempSesors As Integer)
            ReDim TemperatureSensors(NofTempSesors)
        End Sub
    End Structure
    Sub New()
        m_intTableCommandID = 127
        m_structHK = New HK_TemperatureSensors_Struct(TOTAL_TEMPRATURE_SENSORS - 1)
        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size

    End Sub


    ''' <summary>
    ''' Copies the 18 Short readings in index order, starting at offset 1.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim s As Integer

        s = 1
        For i As Integer = 0 To TOTAL_TEMPRATURE_SENSORS - 1
            ElementConverterA(conv_buf, m_structHK.TemperatureSensors(i), data_direction, s)
        Next

    End Sub

    ''' <summary>
    ''' No header text is set here; only column 1 is centered.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        Return True
    End Function

    ''' <summary>
    ''' 10 rows means one caption row plus nine rows of sensor pairs.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 10
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        ' Writes the captions "PP_HotKey8_0" through "PP_HotKey8_9" into column 0. Only row 0
        ' keeps its caption, because the next loop overwrites rows 1 to 9.
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language.Item("PP_HotKey8_" & i)
        Next
        ' Row i shows sensor i from index i - 1 and sensor i + 9 from index i + 8. Row 1 gives
        ' sensors 1 (index 0) and 10 (index 9); row 9 gives sensors 9 (index 8) and 18 (index 17),
        ' which covers all 18. Row 0 column 1 is not written.
        For i = 1 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language.Item("PP_Sensor") & " " & i & ": " & Me.TempToView_Int(m_structHK.TemperatureSensors(i - 1))
            dg_table(i, 1) = Language.Item("PP_Sensor") & " " & i + 9 & ": " & Me.TempToView_Int(m_structHK.TemperatureSensors(i + 8))
        Next
    End Sub

End Class
