' Keeps one controller's curtain, attic and zone inlet setup as two in-memory records, moves them
' to and from the byte buffer conv_buf, and shows them as an editable grid. InitializeTable must
' run first, because it sizes the vent arrays, builds the option lists and creates the curtain
' record. CopyData packs or unpacks both records in a fixed field order.
' ConvertDataFromStructureToDataTable picks the precision or the standard layout from the vent
' mode and writes rows whose hidden name column is later used by UpdateStruct to read the edits
' back. PrepareGridForDisplay then turns the rows collected in header_rows_list, combo_rows and
' Decimal_rows into headers, drop-downs and one-decimal cells.
Imports DalnoMex
Imports System.Windows.Forms


Public Class Sys_VentAndCurtainLevelsTableVer7
    Inherits cPlatinumProTable
    '************ Define Sys_CurtainsSetup record structure***********************************

    Public Structure Sys_CurtainsSetup
        ''' <summary>
        ''' Field order here matches the order CopyDataVer7 reads and writes, so a field added or
        ''' moved must be changed in both places.
        ''' </summary>
        Dim Attic_Min_Temp As Single
        Dim Attic_Max_Temp As Single
        Dim Attic_Stop_Fan_New As Integer
        Dim Inlet2_Day() As Short
        Dim Curt_Stop_Fan As Short
        Dim Attic_From_Time As Short
        Dim Attic_To_Time As Short
        Dim Step_Size As Byte
        Dim Stage_Delay As Byte
        Dim Curt_Relay_Lock As Byte
        Dim Attic_To_Level As Byte
        Dim Inlet2_Level() As Byte
        Dim Temp_Choice As Byte
        ''' <summary>
        ''' ReDim takes an upper bound, so Vent is the last index: New(2) gives three elements,
        ''' indexes 0 to 2.
        ''' </summary>
        Public Sub New(ByVal Vent As Short)
            ReDim Inlet2_Day(Vent)
            ReDim Inlet2_Level(Vent)
        End Sub
    End Structure

    ''' <summary>
    ''' Copied into the buffer ahead of the curtain fields on every CopyData, whatever the
    ''' controller type, even though only some types show or edit it.
    ''' </summary>
    Public Structure StructZoneInletSet
        'procedure params for zone inlet
        Dim Hysteresis As Single
        Dim IsByPosition As Byte
        Dim Compensation As Byte
        Dim CompensationDelay As Byte
        Dim MaxCompnsationOpening As Byte

        Dim NumStepsToCalib As Byte
        Dim AbsMinPosition As Byte
        Dim MotorDelay As UInt32
    End Structure

    ''' <summary>
    ''' Counted into the record size next to the curtain record, so its layout affects
    ''' m_intTotalTableDataSize.
    ''' </summary>
    Public m_structZoneInletSet As StructZoneInletSet

    'Language
    Protected m_strListZoneInletOperationMode As New List(Of String)
    ''' <summary>
    ''' Two entries whose positions are the stored value: combo index 0 or 1 is written back as
    ''' Power_Up_Calib.
    ''' </summary>
    Protected m_strListPowerUp As New List(Of String)
    ''' <summary>
    ''' Position in this list is the stored Temp_Choice value, used both to show the text and to
    ''' read the selected index back.
    ''' </summary>
    Protected m_strListTempChoice As New List(Of String)

    ''' <summary>
    ''' Typed as Object and holding a Sys_CurtainsSetup, so every field access on it is late-bound
    ''' and is only checked when it runs; it stays Nothing until InitializeTable.
    ''' </summary>
    Protected m_structSysCurtain As Object

    'new grid fields
    Protected header_rows() As Byte
    ''' <summary>
    ''' These three lists are cleared and refilled on each ConvertDataFromStructureToDataTable and
    ''' read by PrepareGridForDisplay, so the grid must be converted before it is prepared.
    ''' </summary>
    Protected header_rows_list As New List(Of Integer)
    Protected combo_rows As New List(Of Object)
    Protected Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Maps device ID to display text; the first entry is the none ID, then tunnel fans, then
    ''' exhaust fans, and a combo's selected index is turned back into an ID by position in the key
    ''' sequence.
    ''' </summary>
    Private m_listFans As New Dictionary(Of Integer, String)
    Protected m_strCurtainsTunnelStepDisplayString As String

    ''' <summary>
    ''' Set to 3 or 1 by controller type in InitializeTable; it sizes the Inlet2 arrays and the
    ''' number of day and level values copied.
    ''' </summary>
    Private m_intTotalVent As Byte

    ''' <summary>
    ''' Only sets fixed table settings; the records and lists are built later in InitializeTable.
    ''' </summary>
    Public Sub New()
        Me.m_intTableCommandID = 110
        Me._ShowColumnsHeader = False
        Me.enable_send_to = True
        Me.m_strTableName = ""
    End Sub

    ''' <summary>
    ''' This and the other curtain properties pass through to the late-bound record, so they fail if
    ''' used before InitializeTable has created it.
    ''' </summary>
    Public Property StepSize As Byte
        Get
            Return m_structSysCurtain.Step_Size
        End Get
        Set(ByVal Value As Byte)
            m_structSysCurtain.Step_Size = Value
        End Set
    End Property

    Public Property StageDelay As Byte
        Get
            Return m_structSysCurtain.Stage_Delay
        End Get
        Set(ByVal Value As Byte)
            m_structSysCurtain.Stage_Delay = Value
        End Set
    End Property

    Public Property CurtRelayLock As Byte
        Get
            Return m_structSysCurtain.Curt_Relay_Lock
        End Get
        Set(ByVal Value As Byte)
            m_structSysCurtain.Curt_Relay_Lock = Value
        End Set
    End Property

    Public Property AtticToLevel As Byte
        Get
            Return m_structSysCurtain.Attic_To_Level
        End Get
        Set(ByVal Value As Byte)
            m_structSysCurtain.Attic_To_Level = Value
        End Set
    End Property

    Public Property CurtStopFan As Short
        Get
            Return m_structSysCurtain.Curt_Stop_Fan
        End Get
        Set(ByVal Value As Short)
            m_structSysCurtain.Curt_Stop_Fan = Value
        End Set
    End Property

    Public Property AtticFromTime As Short
        Get
            Return m_structSysCurtain.Attic_From_Time
        End Get
        Set(ByVal Value As Short)
            m_structSysCurtain.Attic_From_Time = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so the table can be indexed directly; Index must be within 0 to
    ''' m_intTotalVent - 1.
    ''' </summary>
    Default Public Property Inlet2Level(ByVal Index) As Byte
        Get
            Return m_structSysCurtain.Inlet2_Level(Index)
        End Get
        Set(ByVal Value As Byte)
            m_structSysCurtain.Inlet2_Level(Index) = Value
        End Set
    End Property

    Public Property Inlet2Day(ByVal Index) As Short
        Get
            Return m_structSysCurtain.Inlet2_Day(Index)
        End Get
        Set(ByVal Value As Short)
            m_structSysCurtain.Inlet2_Day(Index) = Value
        End Set
    End Property

    Public Property AtticToTime As Short
        Get
            Return m_structSysCurtain.Attic_To_Time
        End Get
        Set(ByVal Value As Short)
            m_structSysCurtain.Attic_To_Time = Value
        End Set
    End Property

    Public Property AtticMinTemp As Single
        Get
            Return m_structSysCurtain.Attic_Min_Temp
        End Get
        Set(ByVal Value As Single)
            m_structSysCurtain.Attic_Min_Temp = Value
        End Set
    End Property

    Public Property AtticMaxTemp As Single
        Get
            Return m_structSysCurtain.Attic_Max_Temp
        End Get
        Set(ByVal Value As Single)
            m_structSysCurtain.Attic_Max_Temp = Value
        End Set
    End Property

    Public Property AtticStopFanNew As Int32
        Get
            Return m_structSysCurtain.Attic_Stop_Fan_New
        End Get
        Set(ByVal Value As Int32)
            m_structSysCurtain.Attic_Stop_Fan_New = Value
        End Set
    End Property

    Public Property TempChoice As Byte
        Get
            Return m_structSysCurtain.Temp_Choice
        End Get
        Set(ByVal Value As Byte)
            m_structSysCurtain.Temp_Choice = Value
        End Set
    End Property

    Public Property AbsMinPosition As Byte
        Get
            Return m_structZoneInletSet.AbsMinPosition
        End Get
        Set(ByVal value As Byte)
            m_structZoneInletSet.AbsMinPosition = value
        End Set
    End Property


    ''' <summary>
    ''' The base class runs first because the code below uses m_enumPlatinumType, Language and
    ''' m_objDevicesGroupsManager, which this class never sets itself.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_strListZoneInletOperationMode.Clear()
        m_strListPowerUp.Clear()
        m_strListTempChoice.Clear()

        'initialize language arrays

        Select Case m_enumPlatinumType
            ' These controller types get three curtain stages; the same set is used by the grid
            ' and update code for memory versions above 23, so indexes 1 and 2 only exist when
            ' they are read.
            Case ControllerType._1500Jr, ControllerType._1500Sr, ControllerType._2000PC,
                    ControllerType._2000Sr, ControllerType._2000Jr, ControllerType._1000SR, ControllerType._2000SrPT,
                    ControllerType._2000SrCT1
                m_intTotalVent = 3
            Case Else
                m_intTotalVent = 1
        End Select

        m_strListZoneInletOperationMode.AddRange(New String() _
        {Language("ZoneInletOperationMode_ByPressure"), Language("ZoneInletOperationMode_ByPosition")})

        m_strListPowerUp.AddRange(New String() _
        {Language("PP_Yes_No0"), Language("PP_Yes_No1")})

        m_strListTempChoice.AddRange(New String() _
        {Language("PP_AVG"), Language("PP_ATTIC")})

        ' Rebuilt from scratch on each call so repeated initialization does not add duplicate
        ' keys; Dictionary.Add would throw if two groups returned the same device ID.
        m_listFans.Clear()
        m_listFans.Add(m_objDevicesGroupsManager.NONE_DEVICE_ID, Language("PP_NONE"))
        ' The IDs are copied into a list so they can be read by position in the loop below.
        Dim FansList = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", TypeOfIO.Output, True))
        For i = 0 To FansList.Count - 1
            m_listFans.Add(FansList(i), m_objDevicesGroupsManager.GroupNameForDisplay("TunnelFan", CARD_KIND.Relay) & " " &
                            m_objDevicesGroupsManager.DeviceNumber(FansList(i)))
        Next

        Dim ExhFansList = New List(Of Integer)(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", TypeOfIO.Output, True))
        For i = 0 To ExhFansList.Count - 1
            m_listFans.Add(ExhFansList(i), m_objDevicesGroupsManager.GroupNameForDisplay("ExhaustFan", CARD_KIND.Relay) & " " &
                            m_objDevicesGroupsManager.DeviceNumber(ExhFansList(i)))
        Next

        ' Passing m_intTotalVent - 1 as the upper bound gives exactly m_intTotalVent elements, for
        ' example 3 - 1 = 2 gives indexes 0 to 2.
        m_structSysCurtain = New Sys_CurtainsSetup(m_intTotalVent - 1)
        ' The record size is the size of both records together, because CopyDataVer7 packs the
        ' zone inlet fields and the curtain fields into one buffer.
        m_intRecordSize = Utilities.sizeof(m_structSysCurtain)
        m_intRecordSize += Utilities.sizeof(m_structZoneInletSet)
        m_intTotalTableDataSize = m_intRecordSize
        m_strCurtainsTunnelStepDisplayString = "Sys_CurtainsSetup_Struct.Curtain_Step"

    End Sub

    ''' <summary>
    ''' Five columns are kept (label, value, name key, row number and one more) but only the first
    ''' two are shown.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub

    ''' <summary>
    ''' The direction must be stored before CopyDataVer7 runs, because CopyZoneInletData reads
    ''' m_enumDataDirection rather than the argument.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        m_enumDataDirection = data_direction

        CopyDataVer7(data_direction)

    End Sub

    ''' <summary>
    ''' Fields are converted in a fixed order: all zone inlet fields, then the curtain fields in
    ''' their declaration order, with each array looping over m_intTotalVent entries.
    ''' </summary>
    Protected Sub CopyDataVer7(ByVal data_direction As DataDirection)
        ' The shared index starts at 1 and is passed to every conversion call in turn, so the
        ' order of these calls fixes where each field sits in conv_buf.
        Dim index As Integer = 1
        'copy ZoneInlet data
        CopyZoneInletData(index)

        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Min_Temp, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Max_Temp, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Stop_Fan_New, data_direction, index)

        ' With three vents this converts Inlet2_Day(0) to Inlet2_Day(2) in a row before
        ' Curt_Stop_Fan; with one vent only Inlet2_Day(0).
        For i As Byte = 0 To m_intTotalVent - 1
            Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Day(i), data_direction, index)
        Next

        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Curt_Stop_Fan, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_From_Time, data_direction, index)

        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Time, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Step_Size, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Stage_Delay, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Curt_Relay_Lock, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Level, data_direction, index)

        For i As Byte = 0 To m_intTotalVent - 1
            Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Level(i), data_direction, index)
        Next

        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Temp_Choice, data_direction, index)

    End Sub

    ''' <summary>
    ''' Uses the stored m_enumDataDirection, so it follows the direction set by CopyData, and
    ''' advances the same ByRef index the caller continues with.
    ''' </summary>
    Private Sub CopyZoneInletData(ByRef index As Integer)
        'procedure params for zone inlet
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.Hysteresis, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.IsByPosition, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.Compensation, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.CompensationDelay, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.MaxCompnsationOpening, m_enumDataDirection, index)

        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.NumStepsToCalib, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.AbsMinPosition, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structZoneInletSet.MotorDelay, m_enumDataDirection, index)

    End Sub

#Region "data display on screen"

    ''' <summary>
    ''' Consumes the row lists filled during conversion: combo cells are created first and their
    ''' item lists filled next, then header rows and one-decimal formats are applied to the value
    ''' column.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Every combo cell is created in column 1 before any item list is filled, so the list
        ' assignments below always find a combo cell.
        For i = 0 To combo_rows.Count - 1
            Dim t_combo_def = CType(combo_rows(i), combo_def)
            dg_display.CellPresentation(t_combo_def.grid_row, 1) = New DataGridViewComboBoxCell
        Next

        For i = 0 To combo_rows.Count - 1
            Dim t_combo_def = CType(combo_rows(i), combo_def)
            ' The upper bound is inclusive, so nof_combo_rows must be the last list index rather
            ' than the count; a two-entry list uses 1.
            For j As Integer = 0 To t_combo_def.nof_combo_rows

                If t_combo_def.name = "ZoneInletOperationMode" Then
                    dg_display.ComboCellList(t_combo_def.grid_row, 1) = m_strListZoneInletOperationMode(j)
                ElseIf t_combo_def.name = "Power_Up_Calib" Then
                    dg_display.ComboCellList(t_combo_def.grid_row, 1) = m_strListPowerUp(j)
                ElseIf t_combo_def.name = "TempChoice" Then
                    dg_display.ComboCellList(t_combo_def.grid_row, 1) = m_strListTempChoice(j)
                ElseIf t_combo_def.name = "Attic_Stop_Fan" Then
                    ' Items follow the dictionary's key sequence, so item j is the fan whose key
                    ' is at position j, the same position UpdateStructStandard uses to turn a
                    ' selection back into an ID.
                    dg_display.ComboCellList(t_combo_def.grid_row, 1) = m_listFans(m_listFans.Keys(j))
                End If
            Next
        Next

        ' Header rows only get their label column styled as a header; their value cells were
        ' written empty during conversion.
        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next

        For i = 0 To Decimal_rows.Count - 1
            ' Temperatures and hysteresis are shown with one decimal, for example 23.456 is
            ' displayed as 23.5.
            dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
        Next

        Return True
    End Function

    ''' <summary>
    ''' The row lists are cleared before each build so rows from an earlier layout or mode are not
    ''' reused.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        header_rows_list.Clear()
        combo_rows.Clear()
        Decimal_rows.Clear()

        ' The mode chosen here must match the one UpdateStruct uses, because the two layouts write
        ' different name keys and rows.
        If Me.m_enumVentMode = VentMode.Precision Then
            ConvertDataPrecision(dg_table)
        Else
            ConvertDataStandard(dg_table)
        End If

    End Sub

#Region " Precision Mode "

    ''' <summary>
    ''' Writes the curtain and attic rows and, for some controller types, the zone inlet rows, all
    ''' threading the same row and list counters so each section continues where the last stopped.
    ''' </summary>
    Protected Overridable Sub ConvertDataPrecision(ByRef dg_table As datagridTable)
        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim Decimal_row_index As Integer = 0

        UpdateCurtainSetInGrid(dg_table, row_num, combo_row_index, _
            header_row_index, Decimal_row_index)

        ' Zone inlet rows are added only for these types; UpdateTunnelCurtainsStruct reads zone
        ' inlet values back for the same set, so the two lists must stay in step.
        Select Case m_enumPlatinumType
            Case ControllerType._1000Jr, ControllerType._2000Sr, ControllerType._2000SrCT,
                ControllerType._2000SrPT
                UpdateZoneInletSetInGrid(dg_table, row_num, combo_row_index, _
                    header_row_index, Decimal_row_index)
            Case Else
                'DO nothing
        End Select

        ' After the last section row_num equals the number of rows written, which becomes the
        ' table's row count.
        m_intTableTotalRows = row_num

        'for help
        Me.UpdateHelpArray(dg_table)

    End Sub

#End Region

#Region " Standard Mode"

    ''' <summary>
    ''' Standard mode shows a single section built by UpdateCurtainSetInGridStandard, then sets the
    ''' row count and help entries the same way as precision mode.
    ''' </summary>
    Protected Overridable Sub ConvertDataStandard(ByRef dg_table As datagridTable)
        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim Decimal_row_index As Integer = 0

        UpdateCurtainSetInGridStandard(dg_table, row_num, combo_row_index, _
            header_row_index, Decimal_row_index)

        m_intTableTotalRows = row_num

        'for help
        Me.UpdateHelpArray(dg_table)

    End Sub


    ''' <summary>
    ''' Each row puts the label in column 0, the value in column 1, the name key in column 2 and its
    ''' own row number in column 3, and row_num is advanced on the last cell of each row.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGridStandard(ByRef dg_table As datagridTable, _
        ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, _
        ByRef Decimal_row_index As Integer)

        ' Row order here is fixed because UpdateStructStandard reads the attic stop fan selection
        ' from display row 8: header 0, two curtain rows, attic header 3, then min, max, from and
        ' to at 4 to 7, and the stop fan at 8.
        With dg_table
            .AddRow()
            header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Curtains_Header")
            .Item(Utilities.increase(row_num), 1, True) = ""
            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib")
            .Item(row_num, 1) = m_structSysCurtain.Inlet2_Calib
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
            ' The stored value is appended to the key, so 0 looks up PP_Yes_No0 and 1 looks up
            ' PP_Yes_No1, the same strings and order as m_strListPowerUp.
            .Item(row_num, 1) = Language("PP_Yes_No" & m_structSysCurtain.Power_Up_Calib)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
            .Item(row_num, 3, True) = row_num
            Utilities.define_grid_cell_combo(Utilities.increase(row_num), 1, "Power_Up_Calib", combo_rows, Nothing, Nothing)


            .AddRow()
            header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Attic_Header")
            .Item(Utilities.increase(row_num), 1, True) = ""

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp_STD")
            .Item(row_num, 1) = Me.TempToView(m_structSysCurtain.Attic_Min_Temp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp_STD"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMaxTemp_STD")
            .Item(row_num, 1) = Me.TempToView(m_structSysCurtain.Attic_Max_Temp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMaxTemp_STD"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time_STD")
            .Item(row_num, 1) = Utilities.FromNumToTime(m_structSysCurtain.Attic_From_Time)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time_STD"
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time_STD")
            .Item(row_num, 1) = Utilities.FromNumToTime(m_structSysCurtain.Attic_To_Time)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time_STD"
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")
            ' When the stored ID is not among the listed fans, the none entry is shown.
            .Item(row_num, 1) = If(m_listFans.ContainsKey(m_structSysCurtain.Attic_Stop_Fan_New), m_listFans(m_structSysCurtain.Attic_Stop_Fan_New), m_listFans(m_objDevicesGroupsManager.NONE_DEVICE_ID))
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD"
            .Item(row_num, 3, True) = row_num
            ' The fan combo's last index is one less than the fan count, since the none entry is
            ' included in m_listFans.
            Utilities.define_grid_cell_combo(Utilities.increase(row_num), m_listFans.Count - 1, "Attic_Stop_Fan", combo_rows, Nothing, Nothing)


            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Temp_Choice")
            ' Temp_Choice is used directly as a list index, so only 0 and 1 can be shown.
            .Item(row_num, 1) = m_strListTempChoice(m_structSysCurtain.Temp_Choice)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Temp_Choice"
            .Item(row_num, 3, True) = row_num
            Utilities.define_grid_cell_combo(Utilities.increase(row_num), 1, "TempChoice", combo_rows, Nothing, Nothing)

        End With


    End Sub

    ''' <summary>
    ''' Builds a relay index from the stored fan ID: when the ID is above 0 the device number is
    ''' taken and the ID itself is then added, so ID 5 with device number 2 gives 7, and ID 0 gives
    ''' 0.
    ''' </summary>
    Protected Overridable Function GetAtticStopFanDeviceString() As String
        Dim Relay_index As UInt32 = 0

        If m_structSysCurtain.Attic_Stop_Fan_New > 0 Then
            Relay_index = CType(m_objDevicesGroupsManager.DeviceNumber(m_structSysCurtain.Attic_Stop_Fan_New), Integer)
        End If

        ' Runs for every ID, so the ID is added whether or not the device number was looked up.
        Relay_index += m_structSysCurtain.Attic_Stop_Fan_New
        Return Me.GetRelayLanguageString(CInt(Relay_index))
    End Function

    ''' <summary>
    ''' Builds the precision-mode curtain and attic rows, picking labels and keys by memory version
    ''' and the number of curtain stages by controller type.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGrid(ByRef dg_table As datagridTable, _
        ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, _
        ByRef Decimal_row_index As Integer)

        With dg_table

            .AddRow()
            header_rows_list.Insert(Utilities.increase(header_row_index), row_num)

            'HEADER VENT AND CULART
            Select Case Me.m_intMemoryVersion
                ' Memory versions 0 to 21 use the older header text and later versions the new
                ' one.
                Case 0 To 21
                    .Item(row_num, 0) = Language("Sys_Param_Curtains_Header")
                Case Else
                    .Item(row_num, 0) = Language("Sys_Param_Curtains_Header_New")
            End Select
            .Item(Utilities.increase(row_num), 1, True) = ""

            'END OF HEADER VENT AND CULART

            Select Case Me.m_intMemoryVersion
                ' Up to memory version 23 only the first stage is shown under the older name keys,
                ' which UpdateTunnelCurtainsStruct reads under the same version range.
                Case 0 To 23
                    .AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
                    .Item(row_num, 1) = m_structSysCurtain.Inlet2_Day(0)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
                    .Item(row_num, 3, True) = Utilities.increase(row_num)

                    .AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
                    .Item(row_num, 1) = m_structSysCurtain.Inlet2_Level(0)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
                    .Item(row_num, 3, True) = Utilities.increase(row_num)


                Case Else
                    Select Case m_enumPlatinumType
                        ' For these types three day and level pairs are shown from indexes 0, 1
                        ' and 2, which exist because InitializeTable gave them three vents.
                        Case ControllerType._1500Jr, ControllerType._1500Sr, ControllerType._2000PC,
                        ControllerType._2000Jr, ControllerType._2000Sr, ControllerType._1000SR, ControllerType._2000SrPT,
                        ControllerType._2000SrCT1

                            .AddRow()
                            .Item(row_num, 0) = Language("SysParVer7_Curts_SecDay")
                            .Item(row_num, 1) = m_structSysCurtain.Inlet2_Day(0)
                            .Item(row_num, 2) = "SysParVer7_Curts_SecDay"
                            .Item(row_num, 3, True) = Utilities.increase(row_num)

                            .AddRow()
                            .Item(row_num, 0) = Language("SysParVer7_Curts_SecLevel")
                            .Item(row_num, 1) = m_structSysCurtain.Inlet2_Level(0)
                            .Item(row_num, 2) = "SysParVer7_Curts_SecLevel"
                            .Item(row_num, 3, True) = Utilities.increase(row_num)

                            .AddRow()
                            .Item(row_num, 0) = Language("SysParVer7_Curts_ThirdDay")
                            .Item(row_num, 1) = m_structSysCurtain.Inlet2_Day(1)
                            .Item(row_num, 2) = "SysParVer7_Curts_ThirdDay"
                            .Item(row_num, 3, True) = Utilities.increase(row_num)

                            .AddRow()
                            .Item(row_num, 0) = Language("SysParVer7_Curts_ThirdLevel")
                            .Item(row_num, 1) = m_structSysCurtain.Inlet2_Level(1)
                            .Item(row_num, 2) = "SysParVer7_Curts_ThirdLevel"
                            .Item(row_num, 3, True) = Utilities.increase(row_num)


                            .AddRow()
                            .Item(row_num, 0) = Language("SysParVer7_Curts_ForthDay")
                            .Item(row_num, 1) = m_structSysCurtain.Inlet2_Day(2)
                            .Item(row_num, 2) = "SysParVer7_Curts_ForthDay"
                            .Item(row_num, 3, True) = Utilities.increase(row_num)

                            .AddRow()
                            .Item(row_num, 0) = Language("SysParVer7_Curts_ForthLevel")
                            .Item(row_num, 1) = m_structSysCurtain.Inlet2_Level(2)
                            .Item(row_num, 2) = "SysParVer7_Curts_ForthLevel"
                            .Item(row_num, 3, True) = Utilities.increase(row_num)
                        ' Other types have one vent, so only index 0 is shown.
                        Case Else
                            .AddRow()
                            .Item(row_num, 0) = Language("SysParVer7_Curts_SecDay")
                            .Item(row_num, 1) = m_structSysCurtain.Inlet2_Day(0)
                            .Item(row_num, 2) = "SysParVer7_Curts_SecDay"
                            .Item(row_num, 3, True) = Utilities.increase(row_num)

                            .AddRow()
                            .Item(row_num, 0) = Language("SysParVer7_Curts_SecLevel")
                            .Item(row_num, 1) = m_structSysCurtain.Inlet2_Level(0)
                            .Item(row_num, 2) = "SysParVer7_Curts_SecLevel"
                            .Item(row_num, 3, True) = Utilities.increase(row_num)
                    End Select

            End Select


            .AddRow()
            header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
            ' The attic header is shown in upper case in precision mode, while the standard layout
            ' shows it as given.
            .Item(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
            .Item(Utilities.increase(row_num), 1, True) = ""

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
            .Item(row_num, 1) = Me.TempToView(m_structSysCurtain.Attic_Min_Temp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
            .Item(row_num, 1) = m_structSysCurtain.Attic_To_Level
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            .Item(row_num, 1) = Utilities.FromNumToTime(m_structSysCurtain.Attic_From_Time)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            .Item(row_num, 1) = Utilities.FromNumToTime(m_structSysCurtain.Attic_To_Time)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            .Item(row_num, 1) = Me.TempToView(m_structSysCurtain.Attic_Max_Temp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
            .Item(row_num, 3, True) = Utilities.increase(row_num)

        End With
    End Sub


    ''' <summary>
    ''' Adds the zone inlet section; the operation mode is a combo, hysteresis goes through
    ''' DiffToView and is one-decimal, and the other values are shown as stored.
    ''' </summary>
    Protected Overridable Sub UpdateZoneInletSetInGrid(ByRef dg_table As datagridTable, _
        ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, _
        ByRef Decimal_row_index As Integer)
        ' The stored byte is cast to the mode enum and used as a list index, so only 0 and 1 match
        ' an entry in m_strListZoneInletOperationMode.
        Dim operation_mode As ZoneInletOperationMode = CType(m_structZoneInletSet.IsByPosition, ZoneInletOperationMode)
        With dg_table
            .AddRow()
            header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("ZoneInlet").ToString.ToUpper
            .Item(Utilities.increase(row_num), 1, True) = ""

            .AddRow()
            .Item(row_num, 0) = Language("m_structZoneInletSet.IsByPosition")
            ' List position 0 is the by-pressure text and 1 the by-position text, matching the
            ' order they were added in InitializeTable.
            .Item(row_num, 1) = m_strListZoneInletOperationMode(operation_mode)
            .Item(row_num, 2) = "m_structZoneInletSet.IsByPosition"
            .Item(row_num, 3, True) = row_num
            Utilities.define_grid_cell_combo(Utilities.increase(row_num), 1, "ZoneInletOperationMode", combo_rows, Nothing, Nothing)

            .AddRow()
            .Item(row_num, 0) = Language("m_structZoneInletSet.Compensation")
            .Item(row_num, 1) = m_structZoneInletSet.Compensation
            .Item(row_num, 2) = "m_structZoneInletSet.Compensation"
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("m_structZoneInletSet.CompensationDelay")
            .Item(row_num, 1) = m_structZoneInletSet.CompensationDelay
            .Item(row_num, 2) = "m_structZoneInletSet.CompensationDelay"
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("m_structZoneInletSet.maxCompnsationOpening")
            .Item(row_num, 1) = m_structZoneInletSet.MaxCompnsationOpening
            .Item(row_num, 2) = "m_structZoneInletSet.maxCompnsationOpening"
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("m_structZoneInletSet.Hysteresis")
            .Item(row_num, 1) = Me.DiffToView(m_structZoneInletSet.Hysteresis)
            .Item(row_num, 2) = "m_structZoneInletSet.Hysteresis"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("SysPar_ZoneInlet_AbsMinPosition")
            .Item(row_num, 1) = m_structZoneInletSet.AbsMinPosition
            .Item(row_num, 2) = "m_structZoneInletSet.AbsMinPosition"
            .Item(row_num, 3, True) = Utilities.increase(row_num)

            .AddRow()
            .Item(row_num, 0) = Language("SysPar_ZoneInlet_MotorDelay")
            .Item(row_num, 1) = m_structZoneInletSet.MotorDelay
            .Item(row_num, 2) = "m_structZoneInletSet.MotorDelay"
            .Item(row_num, 3, True) = Utilities.increase(row_num)


        End With

    End Sub

#End Region


#End Region


#Region " Handle Update Data from User "

    ''' <summary>
    ''' Reads edited values back into the records using the same vent mode test as the grid build,
    ''' so the name keys looked up exist in the current grid.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
    ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Fields not shown in the chosen layout are left as they were in the records.
        If Me.m_enumVentMode = VentMode.Precision Then
            UpdateTunnelCurtainsStruct(dg_table, dg_display)
        Else
            UpdateStructStandard(dg_table, dg_display)
        End If

    End Sub

#Region "Tunnel Mode"

    ''' <summary>
    ''' Each value is found by the name key written in column 2 during the precision build, and the
    ''' memory version and controller type branches mirror UpdateCurtainSetInGrid so every key
    ''' looked up was written.
    ''' </summary>
    Protected Overridable Sub UpdateTunnelCurtainsStruct(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' Up to version 23 only the first stage is read back under the older keys; later versions
        ' read one or three stages by controller type.
        Select Case Me.m_intMemoryVersion
            Case 0 To 23
                m_structSysCurtain.Inlet2_Day(0) = CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day", 0, 0, Nothing), Short)
                m_structSysCurtain.Inlet2_Level(0) = CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level", 0, 0, Nothing), Byte)
            Case Else
                Select Case m_enumPlatinumType
                    Case ControllerType._1500Jr, ControllerType._1500Sr, ControllerType._2000PC,
                    ControllerType._2000Jr, ControllerType._2000Sr, ControllerType._1000SR, ControllerType._2000SrPT,
                    ControllerType._2000SrCT1

                        m_structSysCurtain.Inlet2_Day(0) = CType(Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_SecDay", 0, 0, Nothing), Short)
                        m_structSysCurtain.Inlet2_Level(0) = CType(Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_SecLevel", 0, 0, Nothing), Byte)
                        m_structSysCurtain.Inlet2_Day(1) = CType(Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_ThirdDay", 0, 0, Nothing), Short)
                        m_structSysCurtain.Inlet2_Level(1) = CType(Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_ThirdLevel", 0, 0, Nothing), Byte)
                        m_structSysCurtain.Inlet2_Day(2) = CType(Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_ForthDay", 0, 0, Nothing), Short)
                        m_structSysCurtain.Inlet2_Level(2) = CType(Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_ForthLevel", 0, 0, Nothing), Byte)
                    Case Else
                        m_structSysCurtain.Inlet2_Day(0) = CType(Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_SecDay", 0, 0, Nothing), Short)
                        m_structSysCurtain.Inlet2_Level(0) = CType(Utilities.GetValueFromGridByName(dg_table, "SysParVer7_Curts_SecLevel", 0, 0, Nothing), Byte)
                End Select

        End Select

        ' Temperatures go through TempToTransmit, the reverse of the TempToView used when the grid
        ' was built, and times go from text back to numbers with FromTimeToNum.
        m_structSysCurtain.Attic_Min_Temp = Me.TempToTransmit(CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp", 0, 0, Nothing), Single))
        m_structSysCurtain.Attic_To_Level = CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level", 0, 0, Nothing), Short)

        m_structSysCurtain.Attic_From_Time = Utilities.FromTimeToNum( _
            CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time", 0, 0, Nothing), String))

        m_structSysCurtain.Attic_To_Time = Utilities.FromTimeToNum( _
            CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time", 0, 0, Nothing), String))
        m_structSysCurtain.Attic_Max_Temp = Me.TempToTransmit(CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic", 0, 0, Nothing), Single))


        ' Zone inlet values are read back only for the types that got zone inlet rows in
        ' ConvertDataPrecision; for other types the stored values are kept.
        Select Case m_enumPlatinumType
            Case ControllerType._1000Jr, ControllerType._2000Sr, ControllerType._2000SrCT,
             ControllerType._2000SrPT


                m_structZoneInletSet.Compensation = CType(Utilities.GetValueFromGridByName(dg_table, "m_structZoneInletSet.Compensation", 0, 0, Nothing), Byte)
                m_structZoneInletSet.CompensationDelay = CType(Utilities.GetValueFromGridByName(dg_table, "m_structZoneInletSet.CompensationDelay", 0, 0, Nothing), Byte)
                m_structZoneInletSet.Hysteresis = Me.DiffToTransmit(CType(Utilities.GetValueFromGridByName(dg_table, "m_structZoneInletSet.Hysteresis", 0, 0, Nothing), Single))
                m_structZoneInletSet.MaxCompnsationOpening = CType(Utilities.GetValueFromGridByName(dg_table, "m_structZoneInletSet.maxCompnsationOpening", 0, 0, Nothing), Byte)
                ' The combo's displayed value is taken from dg_display at the row found by its
                ' name key and stored as the mode index.
                m_structZoneInletSet.IsByPosition = CType(dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "m_structZoneInletSet.IsByPosition", 0, Nothing), Integer), 1), Byte)
                m_structZoneInletSet.AbsMinPosition = CType(Utilities.GetValueFromGridByName(dg_table, "m_structZoneInletSet.AbsMinPosition", 0, 0, Nothing), Byte)
                m_structZoneInletSet.MotorDelay = CType(Utilities.GetValueFromGridByName(dg_table, "m_structZoneInletSet.MotorDelay", 0, 0, Nothing), UInt32)

            Case Else
                'DONT DO NOTHING

        End Select

    End Sub

#End Region

#Region "Standard mode"

    ''' <summary>
    ''' Reads back the standard layout, using the _STD name keys for attic temperatures and times,
    ''' and the selected indexes for the two combos.
    ''' </summary>
    Private Sub UpdateStructStandard(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        m_structSysCurtain.Inlet2_Calib = CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib", 0, 0, Nothing), Byte)
        m_structSysCurtain.Attic_Min_Temp = Me.TempToTransmit(CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp_STD", 0, 0, Nothing), Single))
        m_structSysCurtain.Attic_Max_Temp = Me.TempToTransmit(CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMaxTemp_STD", 0, 0, Nothing), Single))
        m_structSysCurtain.Attic_From_Time = Utilities.FromTimeToNum(CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time_STD", 0, 0, Nothing), String))
        m_structSysCurtain.Attic_To_Time = Utilities.FromTimeToNum(CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time_STD", 0, 0, Nothing), String))
        ' Display row 8 is the attic stop fan combo in the standard layout; the selected index is
        ' turned into a device ID by its position in m_listFans, so index 0 stores the none ID.
        m_structSysCurtain.Attic_Stop_Fan_New = m_listFans.Keys(CType(dg_display.Item(8, 1), Integer))
        ' The Temp_Choice row is found by its name key, and the selected index becomes the stored
        ' value.
        m_structSysCurtain.Temp_Choice = CType(dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Temp_Choice", 0, Nothing), Integer), 1), Byte)
    End Sub

    ''' <summary>
    ''' Fills a combo with relay names: entry 0 first, then one entry for each index from 1 to the
    ''' sum of the exhaust and tunnel fan group maximums.
    ''' </summary>
    Protected Overridable Sub SetAtticStopFanDeviceCombo(ByVal AtticStopFanRow As Integer, ByRef dg_display As datagridDisplay)
        Dim Relay_index As UInt32 = 0

        dg_display.ComboCellList(AtticStopFanRow, 1) = Me.GetRelayLanguageString(CInt(Relay_index))

        ' With, for example, 4 exhaust and 6 tunnel fans this adds indexes 1 to 10, giving 11
        ' items with the first one.
        Dim TotalRelaysOnUnit As UInt32 = CType(m_objDevicesGroupsManager.MaxDevicesInGroup("ExhaustFan", TypeOfIO.Output) + m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelFan", TypeOfIO.Output), UInt32)
        For Relay_index = 1 To TotalRelaysOnUnit
            dg_display.ComboCellList(AtticStopFanRow, 1) = Me.GetRelayLanguageString(CInt(Relay_index))
        Next
    End Sub

#End Region
#End Region


End Class
