' Defines controller table classes that decide grid rows and columns from the relay layout and the
' enabled ventilation modes, and move values between grid cells, internal structures and the
' shared conversion buffer. The column-building methods append to parallel lists of headers, masks
' and relay types in the same order the columns appear, and the UpdateStruct methods walk those
' lists by index to fold checked cells into bit sums. StirFanProgram and VariableSpeedFansSetting
' keep their own record arrays, which CopyData moves through conv_buf field by field starting at
' offset 1. Grid filling and reading back then work on those arrays. Each presence test sets
' Utilities.SearchedValue just before calling Array.Exists with Utilities.FindItemInArray.
Imports Controller_403_Tables
Imports DalnoMex
Imports SolnoLio
Imports Controller_403_Tables.LightForFeedDays
Imports Controller_105_Tables

''' <summary>
''' Adds one column for each of LIGHT1 to LIGHT4 found in the relay layout.
''' </summary>
Public Class LightForFeedDays
    Inherits Controller_403_Tables.LightForFeedDays
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Runs after the base initialization, so whatever the base left in the light list and the
        ' column total is discarded here.
        m_ExistLightRelay.Clear()


        m_intTableTotalColumns = 0

    End Sub
    Protected Overrides Sub SetLightDevicesPreferences()
        ' Each present light appends to four parallel lists at once, so index k of every list
        ' describes the same column.
        For i = modConsts.Relays.LIGHT1 To modConsts.Relays.LIGHT4
            Utilities.SearchedValue = i


            If Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray) Then

                m_intTableTotalColumns += 1
                ' Bit by position in the group: LIGHT1 gives 2^0 = 1, LIGHT2 gives 2, LIGHT3 gives
                ' 4 and LIGHT4 gives 8.
                m_ExistLightRelay.Add(CByte(2 ^ (i - modConsts.Relays.LIGHT1)))
                m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(CInt(i)))
                m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - modConsts.Relays.LIGHT1))
                m_intListColumnRelayType.Add(COLUMN_TYPE.LIGHT)
            End If
        Next
    End Sub

End Class
''' <summary>
''' Reuses the light column logic unchanged and differs only in the command ID.
''' </summary>
Public Class LightForNoFeedDays
    Inherits LightForFeedDays
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 38 '38
    End Sub

End Class
Public Class WaterAndFeed
    Inherits Controller_403_Tables.WaterAndFeed

    Public Sub New()
        MyBase.New()
    End Sub
    'Set the total number of rows and colums for the T102
    Overrides Sub SetRowsAndColsNum()

        Dim i As modConsts.Relays

        ' Fixed at 50 rows; UpdateStruct reads the first two columns as day and time, and relay
        ' columns are counted on top of them.
        m_intTableTotalRows = 50

        m_intTableTotalColumns = 2  'feed and water of no feed days

        'check if any water relay is present
        For i = modConsts.Relays.WATER1 To modConsts.Relays.WATER4

            Utilities.SearchedValue = i

            ' Water relays are added first, then feed, then auger, and UpdateStruct depends on
            ' this same column order.
            If Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray) Then
                m_intTableTotalColumns += 1

                m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(CInt(i)))
                m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - modConsts.Relays.WATER1))
                m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.WATER)
            End If
        Next
        'check if any feed relay is present
        For i = modConsts.Relays.FEED1 To modConsts.Relays.FEED4

            Utilities.SearchedValue = i

            If Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray) Then
                m_intTableTotalColumns += 1

                m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(CInt(i)))
                m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - modConsts.Relays.FEED1))
                m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.FEED)
            End If
        Next
        'check if any auger relay is present
        For i = modConsts.Relays.AUGER1 To modConsts.Relays.AUGER4

            Utilities.SearchedValue = i

            If Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray) Then
                m_intTableTotalColumns += 1

                m_strListRelaysColumnsHeaders.Add(GetRelayLanguageString(CInt(i)))
                m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(i - modConsts.Relays.AUGER1))
                m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.AUGER)
            End If
        Next
    End Sub
    'Update the data structure from the datagrids data.
    Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                      ByRef dg_display As datagridDisplay, _
                      Optional ByRef AbortTransmit As Boolean = False)

        Try
            Dim row_num, col_num, col_data, i, device_value As Integer

            For row_num = 0 To m_intTableTotalRows - 1

                ' Grid row 0 is stored in element 1, so the structure array is used from index 1
                ' upward.
                Me.m_structWaterFeed(row_num + 1).Day = CShort(dg_table(row_num, 0))
                Me.m_structWaterFeed(row_num + 1).Time = Utilities.FromTimeToNum(CStr(dg_table(row_num, 1)))


                ' i indexes the parallel lists, so grid column col_num maps to list entry col_num
                ' - 2.
                i = 0
                Me.m_structWaterFeed(row_num + 1).Water = 0
                Me.m_structWaterFeed(row_num + 1).Feed = 0
                Me.m_structWaterFeed(row_num + 1).Auger = 0

                For col_num = 2 To m_intTableTotalColumns - 1

                    device_value = Me.m_intListRelayColumnsValuesMask(i)

                    ' Only the exact text "False" clears a column. Any other cell value adds the
                    ' column's mask.
                    If dg_table(row_num, col_num) = "False" Then device_value = 0

                    ' Each field ends as the sum of the masks of its checked columns. For example,
                    ' checked water columns with masks 1 and 4 give Water = 5.
                    Select Case m_intListColumnRelayType(i)
                        Case COLUMN_RELAY_TYPE.WATER
                            Me.m_structWaterFeed(row_num + 1).Water += device_value
                        Case COLUMN_RELAY_TYPE.FEED
                            Me.m_structWaterFeed(row_num + 1).Feed += device_value
                        Case COLUMN_RELAY_TYPE.AUGER
                            Me.m_structWaterFeed(row_num + 1).Auger += device_value
                    End Select

                    i += 1

                Next
            Next
        Catch ex As Exception
            ' The exception is rethrown unchanged to the caller.
            Throw
        End Try
    End Sub
End Class
Public Class VentAndCurtainLevels
    Inherits Controller_403_Tables.VentAndCurtainLevels

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Both inlet relays share one label. EXTRACTION_OP and any relay not listed give an empty
    ''' header.
    ''' </summary>
    Protected Overrides Function GetGridColumnHeaderString(ByVal device As Integer) As String
        Static MinimumVentilation As Integer = 1
        Dim retString As String = ""
        Select Case device
            Case modConsts.Relays.CURT1_Op
                retString = Me.Language("PP_Curtain") & " 1 " & " (%)"
            Case modConsts.Relays.CURT2_Op
                retString = Me.Language("PP_Curtain") & " 2 " & " (%)"
            Case modConsts.Relays.CURT3_Op
                retString = Me.Language("PP_Curtain") & " 3 " & " (%)"
            Case modConsts.Relays.CURT4_OP
                retString = Me.Language("PP_Curtain") & " 4 " & " (%)"
            Case modConsts.Relays.TUNNEL_OP
                retString = Me.Language("RelayCode_TUNNEL") & " (%)"
            Case modConsts.Relays.ATTIC_OP
                retString = Me.Language("Temp_Def_ATTIC") & " (%)"
            Case modConsts.Relays.INLET_OP, modConsts.Relays.INLET_OP_2
                retString = Me.Language("PP_Curtain_setup_S5") & " (%)"
            Case modConsts.Relays.EXTRACTION_OP

        End Select
        Return retString
    End Function
    Overrides Sub SetRowsAndColsNum()

        ' 30 rows, and the count starts with one fixed column before any relay columns are added.
        m_intTableTotalRows = 30

        m_intTableTotalColumns = 1

        Dim vent_relays As New List(Of Relays)
        Dim inlet_count As Byte = 0
        Dim add_inlet As Boolean = False

        'Added result of static ventilation setup page
        If m_enumMinimumVentilation = YES_NO.YES Then vent_relays.AddRange({Relays.INLET_OP, Relays.INLET_OP_2, Relays.ATTIC_OP})

        ' The candidate list depends on which ventilation modes are enabled and is then filtered
        ' by the relay layout below.
        If m_enumNaturalVentilation = YES_NO.YES Then vent_relays.AddRange({modConsts.Relays.CURT1_Op, modConsts.Relays.CURT2_Op, modConsts.Relays.CURT3_Op, modConsts.Relays.CURT4_OP})

        If Me.m_enumTunnelVentilation = YES_NO.YES Then vent_relays.AddRange({Relays.TUNNEL_OP})

        ' Side vent adds TUNNEL_OP only if tunnel ventilation has not already added it, so it is
        ' never counted twice.
        If m_objSysStaticPressure.SideVent = SIDE_VENT.YES And vent_relays.Contains(modConsts.Relays.TUNNEL_OP) = False Then vent_relays.AddRange({Relays.TUNNEL_OP})

        For Each thisRelay As modConsts.Relays In vent_relays
            add_inlet = False
            If Utilities.RelayExist(Me._RelaysLayout, thisRelay) Then

                ' The two inlet relays share a single column: only the first one found in the
                ' layout adds it. For example, both inlets plus CURT1 present give 1 + 1 + 1 = 3
                ' columns.
                If thisRelay = Relays.INLET_OP Or thisRelay = Relays.INLET_OP_2 Then
                    inlet_count += 1
                    If inlet_count = 1 Then add_inlet = True
                Else
                    add_inlet = True
                End If
                If add_inlet Then m_intTableTotalColumns += 1

            End If
        Next

    End Sub
End Class

''' <summary>
''' Holds one byte of fan bits per row. Program is Nothing until Initialize runs, after which it has
''' 15 entries, indices 0 to 14.
''' </summary>
Public Structure StirFan_struct

    Public Program() As Byte
    Public Sub Initialize()
        ReDim Program(14)
    End Sub


End Structure

''' <summary>
''' Every version-dependent method here acts only when Table_Version is 2 and otherwise does
''' nothing.
''' </summary>
Public Class StirFanProgram
    Inherits cTable

    Protected m_structStirFan As StirFan_struct

    Public Sub New()
        m_intTableCommandID = 61

        _ShowColumnsHeader = True
        ' Allocates the 15-entry Program array before CopyData or the grid methods index into it.
        m_structStirFan.Initialize()

        enable_send_to = True

    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Me.Table_Version = 2 Then
            CopyDataVer2(data_direction)
        End If

    End Sub
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Dim ptr_offset, ind As Integer
        ' The 15 program bytes go through the buffer in index order, all sharing this offset
        ' variable, which starts at 1.
        ptr_offset = 1

        For ind = 0 To 14
            Utilities.ElementConverterA(Me.conv_buf, Me.m_structStirFan.Program(ind), data_direction, ptr_offset)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Me.Table_Version = 2 Then
            Return DisplayDataGridVer2(dg_display)
        End If
        Return True

    End Function

    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean
        Dim r_index As Integer

        ' Six headers for the six version-2 columns: the fan number, then one per bit A to E.
        Dim stir_fan_col_headers As New List(Of String)(New String() {Me.Language("PP_StirFanNumber"), "-A-", "-B-", "-C-", "-D-", "-E-"})

        For r_index = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(r_index).HeaderText = stir_fan_col_headers(r_index)
            ' Columns 1 to 5 are checkboxes. Column 0 holds the row number and is made read-only
            ' below.
            If r_index > 0 Then dg_display.ColumnPresentation(r_index) = New DataGridViewCheckBoxCell
            dg_display.ColumnAlignment(r_index) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        If Me.Table_Version = 2 Then
            m_intTableTotalColumns = 6
            m_intTableTotalRows = 15
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Me.Table_Version = 2 Then
            UpdateDataGridVer2(dg_table)
        End If

    End Sub
    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        Dim r_index As Integer

        For r_index = 0 To m_intTableTotalRows - 1
            dg_table.AddData((r_index + 1), r_index, 0)
            ' Each of the five low bits goes to its own column, stored as the masked value. For
            ' example, Program = 5 gives 1, 0, 4, 0, 0 in columns 1 to 5.
            dg_table.AddData(m_structStirFan.Program(r_index) And 1, r_index, 1)
            dg_table.AddData(m_structStirFan.Program(r_index) And 2, r_index, 2)
            dg_table.AddData(m_structStirFan.Program(r_index) And 4, r_index, 3)
            dg_table.AddData(m_structStirFan.Program(r_index) And 8, r_index, 4)
            dg_table.AddData(m_structStirFan.Program(r_index) And 16, r_index, 5)
        Next

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Me.Table_Version = 2 Then
            UpdateStructVer2(dg_table)
        End If

    End Sub
    ''' <summary>
    ''' The structure is first reloaded from the controller, then every Program entry is overwritten
    ''' from the grid.
    ''' </summary>
    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable)
        Dim r_index, co_index As Integer
        Dim calendar_arr(4) As String

        'Read the data from the controller
        ReadData(CByte(m_intControllerID), 0)

        'Convert the data into the structures
        CopyData(DataDirection.STRUCT_TO_DATAGRID)

        For r_index = 0 To m_intTableTotalRows - 1
            Dim val_to_send As Byte = 0
            Dim i = 1

            For co_index = 1 To 5
                ' A cell counts as set unless it reads "False" or "0", so masked values such as 4
                ' written by UpdateDataGridVer2 also count.
                If dg_table(r_index, co_index) <> "False" And dg_table(r_index, co_index) <> "0" Then
                    val_to_send = val_to_send Or i
                End If
                ' i steps through 1, 2, 4, 8, 16. For example, ticks in A and C give 1 Or 4 = 5.
                i = i * 2
            Next
            m_structStirFan.Program(r_index) = val_to_send

        Next

    End Sub
    ''' <summary>
    ''' No per-cell checks are made for this table.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
End Class

Public Class EmergencySetting_PCI
    Inherits Controller_403_Tables.EmergencySetting_PCI

    Public Sub New()
        MyBase.New()
    End Sub

    'Returns true if the relay is a climate relay.
    Protected Overrides Function IsClimateRelay(ByVal relay As Integer) As Boolean
        If (relay > 0) And (relay <= 121) Then
            Return True
        Else
            Return False
        End If
    End Function
    'Returns true if the relay is a Heat relay.
    Protected Overrides Function IsHeateRelay(ByVal relay As Integer) As Boolean
        If (relay >= 1) And (relay <= 64) Then
            Return True
        Else
            Return False
        End If
    End Function
    'Returns true if the relay is a Fan relay.
    Protected Overrides Function IsFanRelay(ByVal relay As Integer) As Boolean
        If (relay >= 65) And (relay <= 109) Then
            Return True
        Else
            Return False
        End If
    End Function
    'Returns true if the relay is a Cool relay.
    Protected Overrides Function IsCoolRelay(ByVal relay As Integer) As Boolean
        If (relay >= 110) And (relay <= 121) Then
            Return True
        Else
            Return False
        End If
    End Function
    'Returns true if the relay is an other relay.
    Protected Overrides Function IsOtherRelay(ByVal relay As Integer) As Boolean
        ' Numbers outside 1 to 258 are in no category, so every test returns False for them.
        If (relay >= 122) And (relay <= 258) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
''' <summary>
''' Settings for four variable speed fans, one grid row per fan.
''' </summary>
Public Class VariableSpeedFansSetting
    Inherits cPlatinumTable
    Dim VAR_SPEED_FAN As Short = 4
    Structure VariableSpeedFansSetting_Struct
        Dim Diff, Band As Single
        Dim Min_Speed, Max_Speed As Byte
    End Structure

    Dim m_objVarSpeedFan(VAR_SPEED_FAN - 1) As VariableSpeedFansSetting_Struct

    Public Sub New()

        m_intTableCommandID = 160
        Me._ShowColumnsHeader = True

        enable_send_to = True

        ' Record size is taken from Len of a single fan entry.
        m_intRecordSize = Len(m_objVarSpeedFan(0))
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim ptr_offset As Integer = 1

        For i = 0 To VAR_SPEED_FAN - 1

            ' Per fan, the fields go through the buffer in the order Diff, Band, Min_Speed,
            ' Max_Speed. Reordering these calls changes the byte layout.
            Utilities.ElementConverterA(Me.conv_buf, m_objVarSpeedFan(i).Diff, data_direction, ptr_offset)
            Utilities.ElementConverterA(Me.conv_buf, m_objVarSpeedFan(i).Band, data_direction, ptr_offset)
            Utilities.ElementConverterA(Me.conv_buf, m_objVarSpeedFan(i).Min_Speed, data_direction, ptr_offset)
            Utilities.ElementConverterA(Me.conv_buf, m_objVarSpeedFan(i).Max_Speed, data_direction, ptr_offset)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.TheDataGrid.Columns(0).HeaderText = Me.Language("V_Speed_Fan_Col0")
        dg_display.TheDataGrid.Columns(1).HeaderText = Me.Language("V_Speed_Fan_Col1")
        dg_display.TheDataGrid.Columns(2).HeaderText = Me.Language("V_Speed_Fan_Col2")
        dg_display.TheDataGrid.Columns(3).HeaderText = Me.Language("V_Speed_Fan_Col3")
        dg_display.TheDataGrid.Columns(4).HeaderText = Me.Language("V_Speed_Fan_Col4")

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.ColumnFormat(1) = "{0:0.0}"
        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.ColumnFormat(3) = "{0:0}"
        dg_display.ColumnFormat(4) = "{0:0}"
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 4
        m_intTableTotalColumns = 5
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        For r_ind = 0 To m_intTableTotalRows - 1
            dg_table.AddData(r_ind + 1, r_ind, 0)
            ' Diff and Band are shown through DiffToView, while speeds are shown as stored.
            dg_table.AddData(Me.DiffToView(m_objVarSpeedFan(r_ind).Diff), r_ind, 1)
            dg_table.AddData(Me.DiffToView(m_objVarSpeedFan(r_ind).Band), r_ind, 2)
            dg_table.AddData(m_objVarSpeedFan(r_ind).Min_Speed, r_ind, 3)
            dg_table.AddData(m_objVarSpeedFan(r_ind).Max_Speed, r_ind, 4)
        Next
        ' Records the values just shown, which ValueValidation uses to restore a cell after
        ' rejected input.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        For r_ind = 0 To m_intTableTotalRows - 1
            ' Converts back with DiffToTransmit. Speeds go through CShort then CByte, so a value
            ' outside 0 to 255 raises an overflow error.
            m_objVarSpeedFan(r_ind).Diff = Me.DiffToTransmit(CSng(dg_table(r_ind, 1)))
            m_objVarSpeedFan(r_ind).Band = Me.DiffToTransmit(CSng(dg_table(r_ind, 2)))
            m_objVarSpeedFan(r_ind).Min_Speed = CByte(CShort(dg_table(r_ind, 3)))
            m_objVarSpeedFan(r_ind).Max_Speed = CByte(CShort(dg_table(r_ind, 4)))
        Next

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim _min As Object = 0
        Dim _max As Object = 0
        Dim _val As Object

        _val = dg_table(row_num, col_num)

        ' Empty input, input failing CheckMinus or non-numeric input restores the last accepted
        ' value from help_array.
        If _val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Not DalnoMex.Utilities.CheckMinus(_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Not DalnoMex.Utilities.CheckMinus(_val) Or Not IsNumeric(_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Allowed ranges: Diff from DiffToView(-20) to DiffToView(20), Band from DiffToView(0) to
        ' DiffToView(20), speeds from 0 to 100.
        Select Case col_num
            Case 1
                _min = DiffToView(-20)
                _max = DiffToView(20)
            Case 2
                _min = Me.DiffToView(0)
                _max = Me.DiffToView(20)
            Case 3
                _min = 0
                _max = 100
                If Not Utilities.CheckMinMaxValue(_val, _min, _max) Then
                    Utilities.ShowMinMaxMsg(Me.Language("PB_Message5"), _min, _max)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    ' A minimum above the current maximum also raises the maximum to match. For
                    ' example, setting min 70 when max is 60 makes max 70.
                    If _val > Val(dg_table(row_num, col_num + 1)) Then
                        dg_table(row_num, col_num + 1) = _val
                        help_array(row_num, col_num + 1) = _val
                    End If
                    help_array(row_num, col_num) = _val
                End If
                Exit Sub

            Case 4
                ' The maximum speed may not go below the current minimum in the column to its
                ' left.
                _min = dg_table(row_num, col_num - 1)
                _max = 100
        End Select
        ' Out-of-range input shows the limits and restores the previous value. Accepted input
        ' becomes the new fallback in help_array.
        If Not Utilities.CheckMinMaxValue(_val, _min, _max) Then
            Utilities.ShowMinMaxMsg(Me.Language("PB_Message5"), _min, _max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = _val
        End If
    End Sub
End Class
