' Converts a version-6 system parameter table between a raw conversion buffer, a fixed parameter
' structure and an editable two-column grid. CopyData unpacks conv_buf field by field into
' m_structSystemParameters. ConvertDataFromStructureToDataTable then writes one labelled row per
' value and records which rows are headers, combo boxes or one-decimal numbers, and
' PrepareGridForDisplay applies those records to the visible grid. UpdateStruct reads edited
' values back by the key string stored in column 2 of each row. TransmitData sends the base table
' and then the linked FeedCon's data. An extra CO2 byte and its two rows exist only when the table
' size is 162, so CopyData has to run before SetRowsAndColsNum and the grid build.
Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class SystemParameters
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' Holds every parameter value between buffer and grid. CopyDataVer6 fills or empties it in
    ''' wire order, UpdateDataGridVer6 reads it to build rows, and UpdateStructVer6 writes edited
    ''' values back into it.
    ''' </summary>
    Private m_structSystemParameters As SystemParameters_Struct
    ''' <summary>
    ''' Optional link found in InitializeTable. When present, TransmitData sends its data after this
    ''' table, and UpdateStructVer6 stores the two bin weights into it. When it is Nothing, both
    ''' steps are skipped.
    ''' </summary>
    Private m_objFeedCon As FeedCon
    Private m_objMainScreen As MainScreen
    ''' <summary>
    ''' Read only by feed_bin_define, which indexes it without a Nothing check. InitializeTable must
    ''' therefore have received a ScaleLayout object before that function runs.
    ''' </summary>
    Private m_objScaleLayout As ScaleLayout
    ''' <summary>
    ''' The CO2 byte lives outside the structure because only the 162-size layout carries it.
    ''' CopyDataVer6 and UpdateStructVer6 touch it only under that same size test.
    ''' </summary>
    Private m_intCO2TreatmentBelowHeat As Byte
    ''' <summary>
    ''' Starts False and is set only by CopyDataVer6 when the 162-size layout is seen.
    ''' SetRowsAndColsNum and UpdateDataGridVer6 both read it, so they agree on the two extra CO2
    ''' rows.
    ''' </summary>
    Private m_boolDisplayCO2 As Boolean = False
    Private m_intCO2Row As Integer = -1

    Protected header_rows As Byte()
    ''' <summary>
    ''' Row indices of section headings, appended by UpdateDataGridVer6 and turned into header rows
    ''' by DisplayDataGridVer6.
    ''' </summary>
    Protected header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' combo_def entries registered through define_grid_cell_combo while rows are built.
    ''' DisplayDataGridVer6 casts each entry back to combo_def to create and fill the drop-down
    ''' cells.
    ''' </summary>
    Protected combo_rows As New List(Of Object)
    ''' <summary>
    ''' Boxed Integer row indices whose column-1 value gets the "{0:0.0}" format in
    ''' DisplayDataGridVer6.
    ''' </summary>
    Protected Decimal_rows As New List(Of Object)

    ''' <summary>
    ''' Sets the table identity and hides the column header before any data or grid call. The
    ''' structure is initialized here so later code can fill or index it, including the twelve
    ''' curtain mode entries.
    ''' </summary>
    Sub New()

        m_intTableCommandID = 40
        m_structSystemParameters.Initialize()
        Me._ShowColumnsHeader = False
        m_strTableName = "Menu_1_9P"
    End Sub

    ''' <summary>
    ''' After the base setup, keeps references to the related objects this table works with.
    ''' Matching is on the exact runtime type name, so an object of a derived class with a different
    ''' name is not picked up. If two objects share a name, the later one wins, and a type that is
    ''' absent leaves its field Nothing.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i = 0 To Me._RelatedObjects.Count - 1
            Select Case Me._RelatedObjects(i).GetType().Name
                Case "MainScreen"
                    m_objMainScreen = CType(_RelatedObjects(i), MainScreen)
                Case "FeedCon"
                    m_objFeedCon = CType(_RelatedObjects(i), FeedCon)
                Case "ScaleLayout"
                    m_objScaleLayout = CType(_RelatedObjects(i), ScaleLayout)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Sends this table first and stops with False if that fails. Only then does the linked FeedCon
    ''' copy its values in the transmit direction and send them with the same Primery and offset. If
    ''' the FeedCon send fails, the result is False even though this table has already gone out.
    ''' </summary>
    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean

        If Not MyBase.TransmitData(Primery, offset) Then Return False
        If Not m_objFeedCon Is Nothing Then
            ' The FeedCon has to refresh its transmit buffer first. That buffer includes the bin
            ' weights stored into it by UpdateStructVer6, so without this step stale values would
            ' be sent.
            m_objFeedCon.CopyData(DalnoMex.DataDirection.dat_transmit)
            If Not m_objFeedCon.TransmitData(Primery, offset) Then Return False
        End If
        Return True

    End Function


    ''' <summary>
    ''' Only layout version 6 is known. For any other Table_Version, neither the buffer nor the
    ''' structure is touched.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If Me.Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If

    End Sub

    ''' <summary>
    ''' One routine serves both directions. The same ordered list of ElementConverter calls either
    ''' reads conv_buf into the fields or writes the fields into conv_buf, depending on
    ''' data_direction. The call order is the wire layout, so adding, removing or reordering a line
    ''' shifts every later field and breaks the exchange in both directions.
    ''' </summary>
    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)

        ' Fields start at position 1 of conv_buf. The same index variable goes to every call,
        ' which advances it past each element, so each field lands right after the previous one
        ' according to its own type size.
        Dim index As Integer = 1
        ElementConverter(conv_buf, m_structSystemParameters.temp_curve.Min_If_Heater, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.temp_curve.Temp_Comp_Precent, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.temp_curve.Offset, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.temp_curve.Reminder, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.temp_curve.Target_Hyst, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.temp_curve.Heater_Hyst, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.temp_curve.Fast_Cool_Respond, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.temp_curve.High_Heater_Diff, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.temp_curve.Non_Brood_Diff, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.rad.Ignition_Rad_Time, data_direction, index, IsBigEndian)
        ' Dummy members are converted like real ones so the fields after them keep their positions
        ' in the buffer.
        ElementConverter(conv_buf, m_structSystemParameters.rad.Dummy, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.rad.Rad_Diff, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.rad.High_Rad_Diff, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.vent_levels.Max_levels, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.vent_levels.First_Natural_Level, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.vent_levels.Last_Natural_Level, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.vent_levels.First_Tunnel_Level, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.vent_levels.Max_Fan_To_Tunnel, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.vent_levels.Dummy, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.vent_levels.Cycle_Time_Sec, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.vent_levels.Tunnel_Exit_Delay, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.vent_levels.Diff_To_Exit_Tunnel, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.vent_levels.T_Out_To_Exit_Tunnel, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.pressure.Wind_Gust, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.pressure.Tunnel_Press, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.pressure.Transition_Tunnel, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.pressure.Emergency_Open, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.pressure.Min_Level_Low_Press, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.pressure.Tunnel_Low_Press, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.pressure.Press_Produce_Time, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.pressure.P_Dummy, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.pressure.Press_Emergency_Delay, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.pressure.Pressure_Low_Temp, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.pressure.Pressure_High_Temp, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.cool_pad.Cool_Flush_Duration, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.cool_pad.Cool_Min_Level, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.cool_pad.Cool_Flush_Time, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.cool_pad.Cool_Temp_Hyst, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.cool_pad.Cool_Hum_Hyst, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.foggers.FoggMinLevel, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.foggers.FoggMaxLevel, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.foggers.Foog_Temp_Hyst, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.foggers.Foog_Hum_Hyst, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.humidity.Humidity_Hyst, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.humidity.Humidity_Below_heat, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.humidity.Out_T_Heater_Diff, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.humidity.Stop_Heater_Diff, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.min_max_level.Temp_Choice, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.min_max_level.MM_Dummy, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.min_max_level.High_Level_Delay, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.min_max_level.Low_Level_Delay, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.min_max_level.Soft_Diff, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.curtain_level.Curtain_Step, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.curtain_level.Dummy, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.curtain_level.TR_CurtStopFan, data_direction, index, IsBigEndian)
        Dim i As Integer
        ' Exactly twelve curtain mode entries are exchanged. This matches the twelve mode rows
        ' built in UpdateDataGridVer6 and read back in UpdateStructVer6.
        For i = 0 To 11
            ElementConverter(conv_buf, m_structSystemParameters.curtain_setup.mode(i), data_direction, index, IsBigEndian)
        Next
        ElementConverter(conv_buf, m_structSystemParameters.light.Sunrise, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.light.Sunset, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.feed.Active_Silo, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.feed.Dummy, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.emergency.Fans_Delay, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.emergency.Dummy, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.emergency.MV_Day_1_On, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.emergency.MV_Day_1_Off, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.emergency.MV_Day_50_On, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.emergency.MV_Day_50_Off, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.emergency.Backup_Low_Diff, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.emergency.Back_High_Diff, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.alarm.Advanced, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.alarm.Dummy, data_direction, index, IsBigEndian)
        ElementConverter(conv_buf, m_structSystemParameters.natural_min_vent.Curtain, data_direction, index, IsBigEndian)
        ' The 162-size layout carries one more byte after the last structure field. Checking the
        ' total size, rather than the version, decides whether that byte is read or written.
        If m_intTotalTableDataSize = 162 Then
            ' The flag is raised in either direction and is never lowered here. Once a 162-size
            ' table has been seen, later row counts and grid builds include the CO2 section.
            m_boolDisplayCO2 = True
            ElementConverter(conv_buf, m_intCO2TreatmentBelowHeat, data_direction, index, IsBigEndian)
        End If

    End Sub

    ''' <summary>
    ''' For version 6, the result comes from DisplayDataGridVer6. For any other version the function
    ''' reaches End Function without a Return, so Visual Basic returns the Boolean default, False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Me.Table_Version = 6 Then
            Return DisplayDataGridVer6(dg_display)
        End If


    End Function

    ''' <summary>
    ''' Applies the row records gathered by UpdateDataGridVer6 to the visible grid. It relies on
    ''' combo_rows, header_rows_list and Decimal_rows already being filled, so
    ''' ConvertDataFromStructureToDataTable must run first.
    ''' </summary>
    Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay)

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' Column 0 holds the translated labels, so only column 1 stays editable.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Dim combo_row As combo_def
        ' Every combo row first gets an empty combo cell in column 1. The second pass can then
        ' append list entries to a cell that already exists.
        For i = 0 To combo_rows.Count - 1
            combo_row = CType(combo_rows(i), combo_def)
            dg_display.CellPresentation(combo_row.grid_row, 1) = New DataGridViewComboBoxCell
        Next
        For i = 0 To combo_rows.Count - 1
            combo_row = CType(combo_rows(i), combo_def)
            Dim relay As Relays = Relays.NONE
            ' The bound is inclusive, so a combo_def with nof_combo_rows = 1 gets two entries, for
            ' j = 0 and j = 1.
            For j = 0 To combo_row.nof_combo_rows
                ' For a "RelayCode_" combo, entry 0 goes through the plain language branch below.
                ' From j = 1 onward, entries walk the Relays enumeration starting at TUN_FAN1.
                ' increase hands back the current relay and then advances it, so j = 1 shows
                ' TUN_FAN1 and j = 2 shows the next relay.
                If combo_row.name = "RelayCode_" And j > 0 Then
                    If relay = Relays.NONE Then
                        relay = Relays.TUN_FAN1
                    End If
                    dg_display.ComboCellList(combo_row.grid_row, 1) = GetRelayLanguageString(CType(increase(relay), Integer))
                Else
                    ' Curtain setup keys are numbered from 1 because stored mode values are
                    ' 1-based (UpdateStructVer6 adds 1). List entry j = 0 uses key
                    ' "PPE_Set_Curtain_Setup1", which is exactly the text UpdateDataGridVer6 shows
                    ' for a stored mode of 1.
                    If combo_row.name = "PPE_Set_Curtain_Setup" Then
                        dg_display.ComboCellList(combo_row.grid_row, 1) = Language(combo_row.name & CStr(j + 1))
                    Else
                        ' For the other combos, list position j uses key name & j. A stored value
                        ' v was shown in UpdateDataGridVer6 as name & v, so position v in the list
                        ' matches the stored value.
                        dg_display.ComboCellList(combo_row.grid_row, 1) = Language(combo_row.name & CStr(j))
                    End If
                End If
            Next
        Next

        ' Header rows get header styling from column 0. Their column-1 cells were left empty while
        ' the rows were built.
        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next
        ' Marked rows show one decimal in column 1, so 2.5 stays "2.5" and 3 becomes "3.0".
        For i = 0 To Decimal_rows.Count - 1
            dg_display.CellFormat(CInt(Decimal_rows(i)), 1) = "{0:0.0}"
        Next

        Return True

    End Function

    ''' <summary>
    ''' The row count must match what UpdateDataGridVer6 writes. It therefore depends on
    ''' m_boolDisplayCO2, which is set only by CopyDataVer6.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        ' Five columns exist: label, value, lookup key, row index and one more. Only the first two
        ' are shown to the user.
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
        ' The version-6 build writes 16 headers and 85 value rows, 101 in total. For example, the
        ' temperature curve adds 1 + 9, each curtain block adds 1 + 12, and the rest make up the
        ' remainder.
        m_intTableTotalRows = 101
        If m_boolDisplayCO2 Then
            ' The CO2 section adds its header row and one Yes/No row, for a total of 103.
            m_intTableTotalRows += 2
        End If

    End Sub

    ''' <summary>
    ''' The row build is version-gated. UpdateHelpArray still runs for every version, after the rows
    ''' exist.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If Me.Table_Version = 6 Then
            UpdateDataGridVer6(dg_table)
        End If

        UpdateHelpArray(dg_table)

    End Sub


    ''' <summary>
    ''' Builds every row in one pass. Column 0 gets the translated label, column 1 the display
    ''' value, column 2 the key string that UpdateStructVer6 later searches for, and column 3 the
    ''' row's own index. i is the current row, k the next slot in header_rows_list, and z the next
    ''' slot in Decimal_rows. Because the CO2 section is optional, row numbers after it shift by
    ''' two, which is why readers look rows up by key rather than by position.
    ''' </summary>
    Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)

        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim z As Integer = 0
        ' One prefix built once and reused for both twelve-row curtain blocks, for example
        ' "Curtain # 3".
        Dim curtain_str As String = Language("Curtain") & " # "
        Dim tmp_str = ""
        Dim x As Integer

        With dg_table
            ' k starts at 0 and moves up by one per header, so each Insert lands at the current
            ' end of the list and acts as an append.
            header_rows_list.Insert(increase(k), i)
            ' The first heading is written at row 0 and i then moves to row 1. Unlike the later
            ' headings, its column-1 cell is not cleared here.
            .TheCellString(increase(i), 0) = Language("Sys_Param_Temp_Curve_Header")
            .TheCellString(i, 0) = Language("Sys_TempCurve_Struct.Offset")
            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.temp_curve.Offset)
            .TheCellString(i, 2) = "Sys_TempCurve_Struct.Offset"
            ' The row is marked for one-decimal display before i advances, so the recorded index
            ' is the row just written.
            Decimal_rows.Insert(increase(z), i)
            ' Column 3 gets the current row index, and increase then moves i to the next row. Each
            ' plain value row ends this way.
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_TempCurve_Struct.Reminder")
            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.temp_curve.Reminder)
            .TheCellString(i, 2) = "Sys_TempCurve_Struct.Reminder"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_TempCurve_Struct.Target_Hyst")
            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.temp_curve.Target_Hyst)
            .TheCellString(i, 2) = "Sys_TempCurve_Struct.Target_Hyst"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_TempCurve_Struct.Heater_Hyst")
            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.temp_curve.Heater_Hyst)
            .TheCellString(i, 2) = "Sys_TempCurve_Struct.Heater_Hyst"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_TempCurve_Struct.High_Heater_Diff")

            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.temp_curve.High_Heater_Diff)
            .TheCellString(i, 2) = "Sys_TempCurve_Struct.High_Heater_Diff"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_TempCurve_Struct.Min_If_Heater")
            ' Yes/No values are shown as the language text for key "PPE_Combo_Yes_No" plus the
            ' stored byte. A stored 1 gives "PPE_Combo_Yes_No1", which is list entry j = 1 in
            ' DisplayDataGridVer6.
            .TheCellString(i, 1) = Language("PPE_Combo_Yes_No" & m_structSystemParameters.temp_curve.Min_If_Heater)
            .TheCellString(i, 2) = "Sys_TempCurve_Struct.Min_If_Heater"
            ' Combo rows write column 3 without advancing. The next call both registers row i in
            ' combo_rows and moves i on, so the row is recorded exactly once.
            .TheCellString(i, 3) = i
            define_grid_cell_combo(increase(i), 1, "PPE_Combo_Yes_No", combo_rows, Nothing, Nothing)

            .TheCellString(i, 0) = Language("Sys_TempCurve_Struct.Non_Brood_diff")
            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.temp_curve.Non_Brood_Diff)
            .TheCellString(i, 2) = "Sys_TempCurve_Struct.Non_Brood_diff"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)

            .TheCellString(i, 0) = Language("Sys_TempCurve_Struct.Temp_Comp_Precent")
            ' Shown as the raw stored byte and not added to Decimal_rows, so it appears as a whole
            ' number. UpdateStructVer6 reads it back with CByte.
            .TheCellString(i, 1) = m_structSystemParameters.temp_curve.Temp_Comp_Precent
            .TheCellString(i, 2) = "Sys_TempCurve_Struct.Temp_Comp_Precent"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_TempCurve_Struct.Fast_Cool_respond")
            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.temp_curve.Fast_Cool_Respond)
            .TheCellString(i, 2) = "Sys_TempCurve_Struct.Fast_Cool_respond"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)

            header_rows_list.Insert(increase(k), i)
            .TheCellString(i, 0) = Language("Sys_Param_Radiant_Header")
            ' From the second heading on, the heading text goes in column 0 and column 1 is
            ' cleared on the same row before i advances.
            .TheCellString(increase(i), 1) = ""
            .TheCellString(i, 0) = Language("Sys_RadiantHeaters_Struct.Rad_Diff")
            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.rad.Rad_Diff)
            .TheCellString(i, 2) = "Sys_RadiantHeaters_Struct.Rad_Diff"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff")
            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.rad.High_Rad_Diff)
            .TheCellString(i, 2) = "Sys_RadiantHeaters_Struct.High_Rad_Diff"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")

            .TheCellString(i, 1) = m_structSystemParameters.rad.Ignition_Rad_Time
            .TheCellString(i, 2) = "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"
            .TheCellString(i, 3) = increase(i)

            header_rows_list.Insert(increase(k), i)
            .TheCellString(i, 0) = Language("Sys_Param_MinMax_Level_Header")
            .TheCellString(increase(i), 1) = ""
            .TheCellString(i, 0) = Language("Sys_MinMaxLevel_Struct.High_Level_Delay")
            .TheCellString(i, 1) = m_structSystemParameters.min_max_level.High_Level_Delay
            .TheCellString(i, 2) = "Sys_MinMaxLevel_Struct.High_Level_Delay"
            .TheCellString(i, 3) = increase(i)

            .TheCellString(i, 0) = Language("Sys_MinMaxLevel_Struct.Low_Level_Delay")
            .TheCellString(i, 1) = m_structSystemParameters.min_max_level.Low_Level_Delay
            .TheCellString(i, 2) = "Sys_MinMaxLevel_Struct.Low_Level_Delay"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_MinMaxLevel_Struct.Soft_Diff")
            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.min_max_level.Soft_Diff)
            .TheCellString(i, 2) = "Sys_MinMaxLevel_Struct.Soft_Diff"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_MinMaxLevel_Struct.Temp_Choice")
            .TheCellString(i, 1) = Language("PPE_Min_Max_Combo" & m_structSystemParameters.min_max_level.Temp_Choice)
            .TheCellString(i, 2) = "Sys_MinMaxLevel_Struct.Temp_Choice"
            .TheCellString(i, 3) = i
            define_grid_cell_combo(increase(i), 1, "PPE_Min_Max_Combo", combo_rows, Nothing, Nothing)

            header_rows_list.Insert(increase(k), i)

            .TheCellString(i, 0) = Language("Sys_Param_Humidity_Header")
            .TheCellString(increase(i), 1) = ""
            .TheCellString(i, 0) = Language("Sys_Humidity_struct.Humidity_Hyst")
            .TheCellString(i, 1) = m_structSystemParameters.humidity.Humidity_Hyst
            .TheCellString(i, 2) = "Sys_Humidity_struct.Humidity_Hyst"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_Humidity_struct.Out_T_Heater_Diff")
            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.humidity.Out_T_Heater_Diff)
            .TheCellString(i, 2) = "Sys_Humidity_struct.Out_T_Heater_Diff"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_Humidity_struct.Stop_Heater_Diff")
            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.humidity.Stop_Heater_Diff)
            .TheCellString(i, 2) = "Sys_Humidity_struct.Stop_Heater_Diff"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)

            ' Present only after CopyDataVer6 has seen the 162-size layout. Its header and Yes/No
            ' row are the two extra rows counted in SetRowsAndColsNum.
            If m_boolDisplayCO2 Then
                header_rows_list.Insert(increase(k), i)
                .TheCellString(i, 0) = Language("Sys_Param_CO2_Header")
                .TheCellString(increase(i), 1) = ""
                .TheCellString(i, 0) = Language("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
                .TheCellString(i, 1) = Language("PPE_Combo_Yes_No" & m_intCO2TreatmentBelowHeat)
                .TheCellString(i, 2) = "Sys_CO2Level_Struct.CO2TreatmentBelowHeat"
                .TheCellString(i, 3) = i
                define_grid_cell_combo(increase(i), 1, "PPE_Combo_Yes_No", combo_rows, Nothing, Nothing)
            End If

            header_rows_list.Insert(increase(k), i)
            .TheCellString(i, 0) = Language("Sys_Param_Pressuer_Header")
            .TheCellString(increase(i), 1) = ""
            .TheCellString(i, 0) = Language("Sys_StaticPressure_Struct.Wind_Gust")
            .TheCellString(i, 1) = m_structSystemParameters.pressure.Wind_Gust
            .TheCellString(i, 2) = "Sys_StaticPressure_Struct.Wind_Gust"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_StaticPressure_Struct.Tunnel_Press")
            .TheCellString(i, 1) = Language("PPE_Combo_Yes_No" & m_structSystemParameters.pressure.Tunnel_Press)
            ' The lookup key ends in "Tunnel_press" with a lower-case p, while the label key uses
            ' "Tunnel_Press". UpdateStructVer6 looks the row up with the same lower-case spelling,
            ' so both must change together.
            .TheCellString(i, 2) = "Sys_StaticPressure_Struct.Tunnel_press"
            .TheCellString(i, 3) = i
            define_grid_cell_combo(increase(i), 1, "PPE_Combo_Yes_No", combo_rows, Nothing, Nothing)
            .TheCellString(i, 0) = Language("Sys_StaticPressure_Struct.Transition_Tunnel")
            .TheCellString(i, 1) = Language("PPE_Combo_Yes_No" & m_structSystemParameters.pressure.Transition_Tunnel)
            .TheCellString(i, 2) = "Sys_StaticPressure_Struct.Transition_Tunnel"
            .TheCellString(i, 3) = i
            define_grid_cell_combo(increase(i), 1, "PPE_Combo_Yes_No", combo_rows, Nothing, Nothing)
            .TheCellString(i, 0) = Language("Sys_StaticPressure_Struct.Pressure_Low_Temp")
            ' The stored temperature goes through TempToView with False. UpdateStructVer6 turns
            ' the edited value back with TempToTransmit, so both conversions have to stay paired.
            .TheCellString(i, 1) = TempToView(m_structSystemParameters.pressure.Pressure_Low_Temp, False)
            .TheCellString(i, 2) = "Sys_StaticPressure_Struct.Pressure_Low_Temp"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_StaticPressure_Struct.Pressure_High_Temp")
            .TheCellString(i, 1) = TempToView(m_structSystemParameters.pressure.Pressure_High_Temp, False)
            .TheCellString(i, 2) = "Sys_StaticPressure_Struct.Pressure_High_Temp"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_StaticPressure_Struct.Press_Emergency_Delay")

            .TheCellString(i, 1) = m_structSystemParameters.pressure.Press_Emergency_Delay
            .TheCellString(i, 2) = "Sys_StaticPressure_Struct.Press_Emergency_Delay"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_StaticPressure_Struct.Emergency_Open")
            .TheCellString(i, 1) = m_structSystemParameters.pressure.Emergency_Open
            .TheCellString(i, 2) = "Sys_StaticPressure_Struct.Emergency_Open"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_StaticPressure_Struct.Min_Level_Low_Press")
            .TheCellString(i, 1) = m_structSystemParameters.pressure.Min_Level_Low_Press
            .TheCellString(i, 2) = "Sys_StaticPressure_Struct.Min_Level_Low_Press"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_StaticPressure_Struct.Tunnel_Low_Press")
            .TheCellString(i, 1) = m_structSystemParameters.pressure.Tunnel_Low_Press
            .TheCellString(i, 2) = "Sys_StaticPressure_Struct.Tunnel_Low_Press"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_StaticPressure_Struct.Press_Produce_Time")
            .TheCellString(i, 1) = m_structSystemParameters.pressure.Press_Produce_Time
            .TheCellString(i, 2) = "Sys_StaticPressure_Struct.Press_Produce_Time"
            .TheCellString(i, 3) = increase(i)

            header_rows_list.Insert(increase(k), i)

            .TheCellString(i, 0) = Language("Sys_Param_CurtainMinVentHeader")
            .TheCellString(increase(i), 1) = ""
            tmp_str = " " & Language("natural_min_vent.Curtain")
            ' Splits natural_min_vent.Curtain into twelve Yes/No rows, one per bit 0 to 11. Keys
            ' are numbered from 1, for example "natural_min_vent.Curtain3" for bit 2.
            For j = 0 To 11
                .TheCellString(i, 0) = curtain_str & CStr(j + 1) & tmp_str
                ' Masking with 2^j and dividing by 2^j leaves 0 or 1. With Curtain = 5, j = 2
                ' gives (5 And 4) / 4 = 1 and shows "Yes_No1", while j = 1 gives (5 And 2) / 2 =
                ' 0.
                .TheCellString(i, 1) = Language("PPE_Combo_Yes_No" & CStr((m_structSystemParameters.natural_min_vent.Curtain And CLng(2 ^ j)) / 2 ^ j))
                .TheCellString(i, 2) = "natural_min_vent.Curtain" & CStr(j + 1)
                .TheCellString(i, 3) = i
                define_grid_cell_combo(increase(i), 1, "PPE_Combo_Yes_No", combo_rows, Nothing, Nothing)
            Next

            header_rows_list.Insert(increase(k), i)
            ' This heading is upper-cased after translation, unlike the others.
            .TheCellString(i, 0) = Language("Sys_Param_LevelsOfVentilation").ToString.ToUpper
            .TheCellString(increase(i), 1) = ""

            .TheCellString(i, 0) = Language("Sys_VentLevels_Struct.Max_levels")
            .TheCellString(i, 1) = m_structSystemParameters.vent_levels.Max_levels
            .TheCellString(i, 2) = "Sys_VentLevels_Struct.Max_levels"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_VentLevels_Struct.First_Natural_Level")
            .TheCellString(i, 1) = m_structSystemParameters.vent_levels.First_Natural_Level
            .TheCellString(i, 2) = "Sys_VentLevels_Struct.First_Natural_Level"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_VentLevels_Struct.Last_Natural_Level")
            .TheCellString(i, 1) = m_structSystemParameters.vent_levels.Last_Natural_Level
            .TheCellString(i, 2) = "Sys_VentLevels_Struct.Last_Natural_Level"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_VentLevels_Struct.First_Tunnel_Level")
            .TheCellString(i, 1) = m_structSystemParameters.vent_levels.First_Tunnel_Level
            .TheCellString(i, 2) = "Sys_VentLevels_Struct.First_Tunnel_Level"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
            .TheCellString(i, 1) = m_structSystemParameters.vent_levels.Max_Fan_To_Tunnel
            .TheCellString(i, 2) = "Sys_VentLevels_Struct.Max_Fan_To_Tunnel"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_VentLevels_Struct.Diff_To_Exit_Tunnel")

            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.vent_levels.Diff_To_Exit_Tunnel)
            .TheCellString(i, 2) = "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel")

            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.vent_levels.T_Out_To_Exit_Tunnel)
            .TheCellString(i, 2) = "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_VentLevels_Struct.Cycle_Time_Sec")
            .TheCellString(i, 1) = m_structSystemParameters.vent_levels.Cycle_Time_Sec
            .TheCellString(i, 2) = "Sys_VentLevels_Struct.Cycle_Time_Sec"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")
            .TheCellString(i, 1) = m_structSystemParameters.vent_levels.Tunnel_Exit_Delay
            .TheCellString(i, 2) = "Sys_VentLevels_Struct.Tunnel_Exit_Delay"
            .TheCellString(i, 3) = increase(i)

            header_rows_list.Insert(increase(k), i)
            .TheCellString(i, 0) = Language("Sys_Param_Curtains_Header")
            .TheCellString(increase(i), 1) = ""
            .TheCellString(i, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
            .TheCellString(i, 1) = m_structSystemParameters.curtain_level.Curtain_Step
            .TheCellString(i, 2) = "Sys_CurtainsSetup_Struct.Curtain_Step"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_CurtainsSetup_Struct.TR_CurtStopFan")
            .TheCellString(i, 1) = m_structSystemParameters.curtain_level.TR_CurtStopFan
            .TheCellString(i, 2) = "Sys_CurtainsSetup_Struct.TR_CurtStopFan"
            .TheCellString(i, 3) = increase(i)

            header_rows_list.Insert(increase(k), i)
            .TheCellString(i, 0) = Language("Sys_Param_Cool_Pad_Header")
            .TheCellString(increase(i), 1) = ""
            .TheCellString(i, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.cool_pad.Cool_Temp_Hyst)
            .TheCellString(i, 2) = "Sys_CoolPad_Struct.Cool_Temp_Hyst"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")

            ' Formatted straight to one decimal without DiffToView, and read back with a plain
            ' CSng in UpdateStructVer6. No conversion is applied in either direction.
            .TheCellString(i, 1) = String.Format("{0:0.0}", m_structSystemParameters.cool_pad.Cool_Hum_Hyst)
            .TheCellString(i, 2) = "Sys_CoolPad_Struct.Cool_Hum_Hyst"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
            ' Stored as a number and shown as time text. UpdateStructVer6 reverses it with
            ' FromTimeToNum on the edited string.
            .TheCellString(i, 1) = FromNumToTime(m_structSystemParameters.cool_pad.Cool_Flush_Time)
            .TheCellString(i, 2) = "Sys_CoolPad_Struct.Cool_Flush_Time"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")

            .TheCellString(i, 1) = m_structSystemParameters.cool_pad.Cool_Flush_Duration
            .TheCellString(i, 2) = "Sys_CoolPad_Struct.Cool_Flush_Duration"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_CoolPad_Struct.Cool_Min_Level")
            .TheCellString(i, 1) = m_structSystemParameters.cool_pad.Cool_Min_Level
            .TheCellString(i, 2) = "Sys_CoolPad_Struct.Cool_Min_Level"
            .TheCellString(i, 3) = increase(i)

            header_rows_list.Insert(increase(k), i)
            .TheCellString(i, 0) = Language("Sys_Param_Foggers_Header")
            .TheCellString(increase(i), 1) = ""
            .TheCellString(i, 0) = Language("Sys_Foggers_Struct.Foog_Temp_Hyst")

            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.foggers.Foog_Temp_Hyst)
            .TheCellString(i, 2) = "Sys_Foggers_Struct.Foog_Temp_Hyst"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_Foggers_Struct.Foog_Hum_Hyst")
            .TheCellString(i, 1) = m_structSystemParameters.foggers.Foog_Hum_Hyst
            .TheCellString(i, 2) = "Sys_Foggers_Struct.Foog_Hum_Hyst"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)

            .TheCellString(i, 0) = Language("Sys_Foggers_Struct.FoggMinLevel")
            .TheCellString(i, 1) = m_structSystemParameters.foggers.FoggMinLevel
            .TheCellString(i, 2) = "Sys_Foggers_Struct.FoggMinLevel"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_Foggers_Struct.FoggMaxLevel")
            .TheCellString(i, 1) = m_structSystemParameters.foggers.FoggMaxLevel
            .TheCellString(i, 2) = "Sys_Foggers_Struct.FoggMaxLevel"
            .TheCellString(i, 3) = increase(i)

            header_rows_list.Insert(increase(k), i)
            .TheCellString(i, 0) = Language("Sys_Param_Lights_Header")
            .TheCellString(increase(i), 1) = ""
            .TheCellString(i, 0) = Language("Sys_Light_Struct.Sunrise")
            .TheCellString(i, 1) = m_structSystemParameters.light.Sunrise
            .TheCellString(i, 2) = "Sys_Light_Struct.Sunrise"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_Light_Struct.Sunset")
            .TheCellString(i, 1) = m_structSystemParameters.light.Sunset
            .TheCellString(i, 2) = "Sys_Light_Struct.Sunset"
            .TheCellString(i, 3) = increase(i)

            header_rows_list.Insert(increase(k), i)
            .TheCellString(i, 0) = Language("Sys_Param_Feed_Header")
            .TheCellString(increase(i), 1) = ""
            .TheCellString(i, 0) = Language("Sys_FeedInv_Struct.Total_Feed_In_Bin1")

            ' Bin weights come from m_snlArrayFeedInventory, not from the structure. They are
            ' rounded to whole numbers for display, for example 1234.6 becomes "1235".
            .TheCellString(i, 1) = String.Format("{0:0}", RoundNumber(m_snlArrayFeedInventory(0), 0))
            .TheCellString(i, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin1"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_FeedInv_Struct.Total_Feed_In_Bin2")

            .TheCellString(i, 1) = String.Format("{0:0}", RoundNumber(m_snlArrayFeedInventory(1), 0))
            .TheCellString(i, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin2"
            .TheCellString(i, 3) = increase(i)

            .TheCellString(i, 0) = Language("Sys_FeedInv_Struct.Active_Silo")
            .TheCellString(i, 1) = Language("PPE_Set_Feed_Combo" & m_structSystemParameters.feed.Active_Silo)
            .TheCellString(i, 2) = "Sys_FeedInv_Struct.Active_Silo"
            .TheCellString(i, 3) = i
            ' The stored Active_Silo byte selects the shown text key "PPE_Set_Feed_Combo" plus
            ' that value. The same value comes back as the combo's column-1 value in
            ' UpdateStructVer6.
            define_grid_cell_combo(increase(i), 2, "PPE_Set_Feed_Combo", combo_rows, Nothing, Nothing)

            header_rows_list.Insert(increase(k), i)
            .TheCellString(i, 0) = Language("Sys_Param_Emergency_Header")
            .TheCellString(increase(i), 1) = ""
            .TheCellString(i, 0) = Language("Sys_EmergencySet_Struct.Back_High_Diff")

            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.emergency.Back_High_Diff)
            .TheCellString(i, 2) = "Sys_EmergencySet_Struct.Back_High_Diff"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_EmergencySet_Struct.Backup_Low_Diff")

            .TheCellString(i, 1) = DiffToView(m_structSystemParameters.emergency.Backup_Low_Diff)
            .TheCellString(i, 2) = "Sys_EmergencySet_Struct.Backup_Low_Diff"
            Decimal_rows.Insert(increase(z), i)
            .TheCellString(i, 3) = increase(i)

            .TheCellString(i, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_On")
            .TheCellString(i, 1) = m_structSystemParameters.emergency.MV_Day_1_On
            .TheCellString(i, 2) = "Sys_EmergencySet_Struct.MV_Day_1_On"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_Off")
            .TheCellString(i, 1) = m_structSystemParameters.emergency.MV_Day_1_Off
            .TheCellString(i, 2) = "Sys_EmergencySet_Struct.MV_Day_1_Off"
            .TheCellString(i, 3) = increase(i)
            ' Labels and lookup keys use "MV_Day_21" while the structure fields are MV_Day_50_On
            ' and MV_Day_50_Off. UpdateStructVer6 maps the "MV_Day_21" keys back into the
            ' MV_Day_50 fields, so key names and readers must be renamed together.
            .TheCellString(i, 0) = Language("Sys_EmergencySet_Struct.MV_Day_21_On")
            .TheCellString(i, 1) = m_structSystemParameters.emergency.MV_Day_50_On
            .TheCellString(i, 2) = "Sys_EmergencySet_Struct.MV_Day_21_On"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_EmergencySet_Struct.MV_Day_21_Off")
            .TheCellString(i, 1) = m_structSystemParameters.emergency.MV_Day_50_Off
            .TheCellString(i, 2) = "Sys_EmergencySet_Struct.MV_Day_21_Off"
            .TheCellString(i, 3) = increase(i)
            .TheCellString(i, 0) = Language("Sys_EmergencySet_Struct.Fans_Delay")
            .TheCellString(i, 1) = m_structSystemParameters.emergency.Fans_Delay
            .TheCellString(i, 2) = "Sys_EmergencySet_Struct.Fans_Delay"
            .TheCellString(i, 3) = increase(i)

            header_rows_list.Insert(increase(k), i)

            .TheCellString(i, 0) = Language("Sys_Param_Alarm_Header")
            .TheCellString(increase(i), 1) = ""

            .TheCellString(i, 0) = Language("Sys_Alarm_Setting_Struct.Advanced")
            .TheCellString(i, 1) = Language("PPE_Combo_Yes_No" & m_structSystemParameters.alarm.Advanced)
            .TheCellString(i, 2) = "Sys_Alarm_Setting_Struct.Advanced"
            .TheCellString(i, 3) = i
            define_grid_cell_combo(increase(i), 1, "PPE_Combo_Yes_No", combo_rows, Nothing, Nothing)

            header_rows_list.Insert(increase(k), i)
            ' This second curtain block reuses the same heading key as the earlier curtain-bit
            ' block, but its rows hold per-curtain modes instead of bits.
            .TheCellString(i, 0) = Language("Sys_Param_CurtainMinVentHeader")
            .TheCellString(increase(i), 1) = ""
            tmp_str = " " & Language("Sys_CurtainsSetup_Struct.mode")
            For j = 0 To 11
                .TheCellString(i, 0) = curtain_str & CStr(j + 1) & " (" & tmp_str & ")"
                ' Stored modes are 1-based. A mode of 1 shows key "PPE_Set_Curtain_Setup1", which
                ' is list entry 0 in DisplayDataGridVer6.
                .TheCellString(i, 1) = Language("PPE_Set_Curtain_Setup" & CStr(m_structSystemParameters.curtain_setup.mode(j)))
                .TheCellString(i, 2) = "Sys_CurtainsSetup_Struct.mode" & CStr(j + 1)
                .TheCellString(i, 3) = i
                define_grid_cell_combo(increase(i), 6, "PPE_Set_Curtain_Setup", combo_rows, Nothing, Nothing)
            Next
        End With


    End Sub

    ''' <summary>
    ''' Only version 6 writes grid edits back into the structure. For other versions the grid is
    ''' ignored.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Me.Table_Version = 6 Then
            UpdateStructVer6(dg_table, dg_display)
        End If

    End Sub

    ''' <summary>
    ''' Every value is located by its column-2 key, so the order of these reads does not matter and
    ''' does not need to follow the wire order. Numeric reads go through CByte or CShort. These
    ''' round fractional text, so "2.5" becomes 2, and they throw OverflowException when a value
    ''' falls outside the target range, for example 300 into a byte field.
    ''' </summary>
    Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim curtain_set As UInt16
        Dim curtain_mask As UInt16

        With dg_table
            ' DiffToTransmit reverses DiffToView from the grid build, turning the shown decimal
            ' back into the stored form.
            m_structSystemParameters.temp_curve.Offset = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Offset", 0, 0, Nothing)))
            m_structSystemParameters.temp_curve.Reminder = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Reminder", 0, 0, Nothing)))
            m_structSystemParameters.temp_curve.Target_Hyst = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Target_Hyst", 0, 0, Nothing)))
            m_structSystemParameters.temp_curve.Heater_Hyst = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Heater_Hyst", 0, 0, Nothing)))
            m_structSystemParameters.temp_curve.High_Heater_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.High_Heater_Diff", 0, 0, Nothing)))
            m_structSystemParameters.temp_curve.Non_Brood_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Non_Brood_diff", 0, 0, Nothing)))
            m_structSystemParameters.temp_curve.Fast_Cool_Respond = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Fast_Cool_respond", 0, 0, Nothing)))
            m_structSystemParameters.temp_curve.Temp_Comp_Precent = CByte(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Temp_Comp_Precent", 0, 0, Nothing))
            ' Combo rows are read from the display grid rather than the table.
            ' GetRowNumFromGridByName finds the row by key, and column 1 of the display supplies
            ' the number that is stored. That number lines up with the list position chosen in
            ' DisplayDataGridVer6.
            m_structSystemParameters.temp_curve.Min_If_Heater = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_TempCurve_Struct.Min_If_Heater", 0, Nothing)), 1))

            m_structSystemParameters.rad.Rad_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Rad_Diff", 0, 0, Nothing)))
            m_structSystemParameters.rad.High_Rad_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.High_Rad_Diff", 0, 0, Nothing)))
            m_structSystemParameters.rad.Ignition_Rad_Time = CByte(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Ignition_Rad_Time", 0, 0, Nothing))

            m_structSystemParameters.humidity.Humidity_Hyst = CByte(GetValueFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Hyst", 0, 0, Nothing))
            m_structSystemParameters.humidity.Out_T_Heater_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_Humidity_struct.Out_T_Heater_Diff", 0, 0, Nothing)))
            m_structSystemParameters.humidity.Stop_Heater_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_Humidity_struct.Stop_Heater_Diff", 0, 0, Nothing)))

            m_structSystemParameters.min_max_level.Temp_Choice = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_CO2Level_Struct.CO2TreatmentBelowHeat", 0, Nothing)), 1))
            m_structSystemParameters.min_max_level.Soft_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Soft_Diff", 0, 0, Nothing)))
            ' Temp_Choice takes its value from the Min/Max combo row located by its own key.
            m_structSystemParameters.min_max_level.Temp_Choice = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Temp_Choice", 0, Nothing)), 1))
            m_structSystemParameters.min_max_level.High_Level_Delay = CShort(GetValueFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.High_Level_Delay", 0, 0, Nothing))
            m_structSystemParameters.min_max_level.Low_Level_Delay = CShort(GetValueFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Low_Level_Delay", 0, 0, Nothing))

            m_structSystemParameters.pressure.Wind_Gust = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Wind_Gust", 0, 0, Nothing))
            ' The key spelling matches the lower-case "Tunnel_press" written into column 2 during
            ' the grid build.
            m_structSystemParameters.pressure.Tunnel_Press = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_press", 0, Nothing)), 1))
            m_structSystemParameters.pressure.Transition_Tunnel = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Transition_Tunnel", 0, Nothing)), 1))
            ' TempToTransmit undoes the TempToView used for display.
            m_structSystemParameters.pressure.Pressure_Low_Temp = TempToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Low_Temp", 0, 0, Nothing)))
            m_structSystemParameters.pressure.Pressure_High_Temp = TempToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_High_Temp", 0, 0, Nothing)))
            m_structSystemParameters.pressure.Press_Emergency_Delay = CShort(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Emergency_Delay", 0, 0, Nothing))
            m_structSystemParameters.pressure.Emergency_Open = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Emergency_Open", 0, 0, Nothing))
            m_structSystemParameters.pressure.Min_Level_Low_Press = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Min_Level_Low_Press", 0, 0, Nothing))
            m_structSystemParameters.pressure.Tunnel_Low_Press = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_Low_Press", 0, 0, Nothing))
            m_structSystemParameters.pressure.Press_Produce_Time = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Produce_Time", 0, 0, Nothing))
            ' Rebuilds the curtain bit mask from the twelve Yes/No combos, the inverse of the
            ' split in UpdateDataGridVer6. curtain_mask starts at 0 as a fresh local, and each combo
            ' position (0 or 1) is weighted by 2^i. With curtains 1 and 3 set, the result is 1 + 4
            ' = 5. Bits above bit 11 always come back as 0, and twelve bits top out at 4095,
            ' inside the UInt16 range.
            For i = 0 To 11
                curtain_set = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "natural_min_vent.Curtain" & CStr(i + 1), 0, Nothing)), 1))
                curtain_mask = CUShort(curtain_mask + curtain_set * (2 ^ i))
            Next
            ' The rebuilt twelve-bit value replaces the whole field that CopyDataVer6 exchanges as
            ' natural_min_vent.Curtain.
            m_structSystemParameters.natural_min_vent.Curtain = curtain_mask

            m_structSystemParameters.vent_levels.Max_levels = CByte(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_levels", 0, 0, Nothing))
            m_structSystemParameters.vent_levels.First_Natural_Level = CByte(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.First_Natural_Level", 0, 0, Nothing))
            m_structSystemParameters.vent_levels.Last_Natural_Level = CByte(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Last_Natural_Level", 0, 0, Nothing))
            m_structSystemParameters.vent_levels.First_Tunnel_Level = CByte(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.First_Tunnel_Level", 0, 0, Nothing))
            m_structSystemParameters.vent_levels.Max_Fan_To_Tunnel = CByte(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_Fan_To_Tunnel", 0, 0, Nothing))
            m_structSystemParameters.vent_levels.Diff_To_Exit_Tunnel = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel", 0, 0, Nothing)))
            m_structSystemParameters.vent_levels.T_Out_To_Exit_Tunnel = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel", 0, 0, Nothing)))
            m_structSystemParameters.vent_levels.Cycle_Time_Sec = CShort(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Cycle_Time_Sec", 0, 0, Nothing))
            m_structSystemParameters.vent_levels.Tunnel_Exit_Delay = CShort(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay", 0, 0, Nothing))

            m_structSystemParameters.curtain_level.Curtain_Step = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curtain_Step", 0, 0, Nothing))
            m_structSystemParameters.curtain_level.TR_CurtStopFan = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_CurtStopFan", 0, 0, Nothing))

            m_structSystemParameters.cool_pad.Cool_Temp_Hyst = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst", 0, 0, Nothing)))
            m_structSystemParameters.cool_pad.Cool_Hum_Hyst = CSng(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst", 0, 0, Nothing))
            ' The edited time text is converted back to the stored number. This is the reverse of
            ' FromNumToTime.
            m_structSystemParameters.cool_pad.Cool_Flush_Time = FromTimeToNum(CStr(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time", 0, 0, Nothing)))
            m_structSystemParameters.cool_pad.Cool_Flush_Duration = CByte(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration", 0, 0, Nothing))
            m_structSystemParameters.cool_pad.Cool_Min_Level = CByte(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Min_Level", 0, 0, Nothing))

            m_structSystemParameters.foggers.Foog_Temp_Hyst = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Temp_Hyst", 0, 0, Nothing)))
            m_structSystemParameters.foggers.Foog_Hum_Hyst = CSng(GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Hum_Hyst", 0, 0, Nothing))
            m_structSystemParameters.foggers.FoggMinLevel = CByte(GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMinLevel", 0, 0, Nothing))
            m_structSystemParameters.foggers.FoggMaxLevel = CByte(GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMaxLevel", 0, 0, Nothing))

            m_structSystemParameters.light.Sunrise = CByte(GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunrise", 0, 0, Nothing))
            m_structSystemParameters.light.Sunset = CByte(GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunset", 0, 0, Nothing))

            ' Bin weights are saved only when a FeedCon is linked. Without one, edits to the two
            ' bin rows are dropped and the inventory array keeps its old values.
            If Not m_objFeedCon Is Nothing Then
                m_objFeedCon(1) = WeightToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_FeedInv_Struct.Total_Feed_In_Bin1", 0, 0, Nothing)))
                ' The array copy is taken after WeightToTransmit, so it holds the same converted
                ' value that the FeedCon will send. UpdateVariables and the next grid build read
                ' from this array.
                m_snlArrayFeedInventory(0) = m_objFeedCon(1)
                m_objFeedCon(2) = WeightToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_FeedInv_Struct.Total_Feed_In_Bin2", 0, 0, Nothing)))
                m_snlArrayFeedInventory(1) = m_objFeedCon(2)
            End If
            ' Active_Silo is written whether or not a FeedCon is linked, because it lives in this
            ' table's own structure.
            m_structSystemParameters.feed.Active_Silo = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_FeedInv_Struct.Active_Silo", 0, Nothing)), 1))

            m_structSystemParameters.emergency.Back_High_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Back_High_Diff", 0, 0, Nothing)))
            m_structSystemParameters.emergency.Backup_Low_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Backup_Low_Diff", 0, 0, Nothing)))
            m_structSystemParameters.emergency.MV_Day_1_On = CShort(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_On", 0, 0, Nothing))
            m_structSystemParameters.emergency.MV_Day_1_Off = CShort(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_Off", 0, 0, Nothing))
            ' The "MV_Day_21" rows feed the MV_Day_50 fields, matching the key names written in
            ' UpdateDataGridVer6.
            m_structSystemParameters.emergency.MV_Day_50_On = CShort(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_21_On", 0, 0, Nothing))
            m_structSystemParameters.emergency.MV_Day_50_Off = CShort(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_21_Off", 0, 0, Nothing))
            m_structSystemParameters.emergency.Fans_Delay = CByte(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Fans_Delay", 0, 0, Nothing))

            m_structSystemParameters.alarm.Advanced = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_Alarm_Setting_Struct.Advanced", 0, Nothing)), 1))

            For i = 0 To 11
                m_structSystemParameters.curtain_setup.mode(i) = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.mode" & CStr(i + 1), 0, Nothing)), 1))
                ' The display value is 0-based and the stored mode is 1-based. Choosing list entry
                ' 0 stores mode 1, and entry 6 stores mode 7.
                m_structSystemParameters.curtain_setup.mode(i) += CByte(1)
            Next
            ' Uses the same size test as CopyDataVer6, so the CO2 row being looked up exists only
            ' when its byte is also exchanged.
            If m_intTotalTableDataSize = 162 Then
                m_intCO2TreatmentBelowHeat = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_CO2Level_Struct.CO2TreatmentBelowHeat", 0, Nothing)), 1))
            End If


        End With

    End Sub

    ''' <summary>
    ''' Validation of an edited cell runs only for version 6. For other versions, an edit passes
    ''' without any check here.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        If Me.Table_Version = 6 Then
            ValueValidationVer6(row_num, col_num, dg_table)
        End If

    End Sub

    ''' <summary>
    ''' Reports whether any of the first four ScaleLayout entries holds 3 or 4. For example, entries
    ''' 0, 3, 0, 0 give True. m_objScaleLayout must be set, because indexing Nothing throws
    ''' NullReferenceException.
    ''' </summary>
    Private Function feed_bin_define() As Boolean

        Dim bin_found As Boolean = False

        ' Exactly four entries, 0 to 3, are checked. All four are examined even after a match is
        ' found.
        For i = 0 To 3
            If m_objScaleLayout(i) = 3 Or m_objScaleLayout(i) = 4 Then
                bin_found = True
            End If
        Next

        Return bin_found

    End Function


    ''' <summary>
    ''' Appends the two bin weights to the caller's list, bin 1 first and then bin 2. The caller
    ''' relies on that order, and existing entries are left in place.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))

        VariablesList.Add(m_snlArrayFeedInventory(0))
        VariablesList.Add(m_snlArrayFeedInventory(1))

    End Sub

End Class
