' Edits emergency settings for the relays of one or two cards as a five-column grid of relay
' number, relay function, difference, day and an operation choice. InitializeTable must run first:
' it finds the Sys_EmergencySet related object and builds the relay attribute list from the card
' slot locations and the relay layout. The display, conversion, update and validation methods then
' walk that list in row order. CopyData moves raw records between conv_buf and emerg_set,
' ConvertDataFromStructureToDataTable fills grid rows from emerg_set, UpdateStruct writes edited
' rows back, and ValueValidation checks each edited cell against help_array. Each relay's function
' code picks a group, and the group decides which cells are editable or greyed out and whether the
' difference is shown negated.
Imports System.Drawing
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio
Imports Ralsator

Public Class EmergencySetting_PCI
    Inherits cPlatinumTable

    ''' <summary>
    ''' Ten settings records, one per relay position. A single card in slot 8 uses entries 5 to 9,
    ''' and any other layout starts at entry 0.
    ''' </summary>
    Private emerg_set(ARRAY_SIZE - 1) As EmergencySetting_Struct
    ''' <summary>
    ''' Set by InitializeTable from the related objects. It supplies LowDiff and HighDiff for the
    ''' info label and receives the temperature unit after each grid fill. It stays Nothing if no
    ''' related object has that type name, which makes PrepareGridForDisplay return False.
    ''' </summary>
    Private m_objSysEmergencySet As Sys_EmergencySet

    ''' <summary>
    ''' Per-row description derived from the relay layout: relay number, function code and display
    ''' name, group, and whether the code counts as a climate relay.
    ''' </summary>
    Protected Structure EmergencyRelayAttribute
        Public RelayNumber As Byte
        Public RelayFunctionName As String
        Public RelayFunction As Integer
        Public RelayGroup As RelayGroup
        Public IsClimateRelay As Boolean
    End Structure

    ''' <summary>
    ''' Filled by SetRelaysAttribute in relay-number order. Item n describes grid row n and reads
    ''' emerg_set entry n, or n + 5 for a lone card in slot 8.
    ''' </summary>
    Protected m_listIntEmergencyRelaysAttribute As New List(Of EmergencyRelayAttribute)
    ''' <summary>
    ''' Scratch copy of the current row's attributes, reassigned by each method before use, so its
    ''' value carries no meaning between calls.
    ''' </summary>
    Protected m_structRelayAttribute As EmergencyRelayAttribute

    ''' <summary>
    ''' HEAT and COOL edit only the difference, FAN edits difference, day and operation, OTHER edits
    ''' only the operation, and NONE edits nothing.
    ''' </summary>
    Protected Enum RelayGroup
        NONE
        FAN
        HEAT
        COOL
        OTHER
    End Enum

    Private Const ARRAY_SIZE As Int16 = 10
    Public Sub New()
        ' Command ID of this table, also written to the error log by UpdateDataGridVer1.
        m_intTableCommandID = &H3C
        Me._ShowColumnsHeader = True
        Me.enable_send_to = True
        Me.m_boolShowUpLabel = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, _
        Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Related objects are matched by runtime type name, and if several match, the last one
        ' wins.
        Dim rel_objs_num As Integer = Me._RelatedObjects.Count
        Dim rel_index As Integer
        For rel_index = 0 To rel_objs_num - 1
            Dim type_name As String = Me._RelatedObjects(rel_index).GetType().Name
            Select Case type_name
                Case "Sys_EmergencySet"
                    m_objSysEmergencySet = Me._RelatedObjects(rel_index)
            End Select
        Next
        ' Must run after the scan, and before any display, conversion, update or validation call,
        ' since those index the relay list built here.
        SetRelaysAttribute()
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only table version 1 has a layout; for any other version the buffer and emerg_set are
        ' left untouched.
        If (MyBase.Table_Version = 1) Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim i As Integer = 0
        Dim counter As Integer
        ' conv_buf is addressed from 1 here. Each step covers one record of Len(emerg_set(0)),
        ' with Day at the record start, Operation at offset 2 and Diff at offset 4. Record k
        ' starts at 1 + k times that length and maps to emerg_set(k), so the data size decides how
        ' many records are moved.
        For counter = 1 To m_intTotalTableDataSize Step Len(emerg_set(0))
            Utilities.ElementConverter(conv_buf, emerg_set(i).Day, data_direction, counter)
            Utilities.ElementConverter(conv_buf, emerg_set(i).Operation, data_direction, counter + 2)
            Utilities.ElementConverter(conv_buf, emerg_set(i).Diff, data_direction, counter + 4)
            i += 1
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_R_Layout0") 'Relay
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_R_Layout1") 'Relay Function
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_P_Venets_Levels2") 'Diff
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Install_Setup_His_Res12") 'Day
        dg_display.TheDataGrid.Columns(4).HeaderText = Language("PP_Backup_Caption2")


        Dim col_index As Integer
        ' Center every column, then give column 2 a one-decimal format and lock the relay number
        ' and function name columns.
        For col_index = 0 To Me.m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True

        Dim relay_num As Integer
        Dim original_row As Integer = 0
        Try
            ' Rows are matched to the relay list by position, so the grid must already hold at
            ' least as many rows. A missing row throws, and the method returns False with the
            ' earlier rows already styled.
            For relay_num = 0 To m_listIntEmergencyRelaysAttribute.Count - 1
                m_structRelayAttribute = m_listIntEmergencyRelaysAttribute.Item(relay_num)
                Select Case m_structRelayAttribute.RelayGroup
                    Case RelayGroup.NONE
                        dg_display.TheDataGrid.Rows(original_row).Cells(2).ReadOnly = True
                        dg_display.TheDataGrid.Rows(original_row).Cells(3).ReadOnly = True
                        dg_display.TheDataGrid.Rows(original_row).Cells(4).ReadOnly = True
                        dg_display.TheDataGrid.Rows(original_row).Cells(2).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(original_row).Cells(3).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(original_row).Cells(4).Style.BackColor = Color.LightGray
                    Case RelayGroup.HEAT
                        dg_display.TheDataGrid.Rows(original_row).Cells(4).ReadOnly = True
                        dg_display.TheDataGrid.Rows(original_row).Cells(3).ReadOnly = True
                        dg_display.TheDataGrid.Rows(original_row).Cells(3).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(original_row).Cells(4).Style.BackColor = Color.LightGray
                    Case RelayGroup.FAN
                        ' Fans get a two-entry dropdown from m_listStrMinVentTemp in the operation
                        ' column, while their difference and day cells stay editable.
                        dg_display.CellPresentation(original_row, 4) = New DataGridViewComboBoxCell
                        dg_display.ComboCellList(original_row, 4) = m_listStrMinVentTemp(0)
                        dg_display.ComboCellList(original_row, 4) = m_listStrMinVentTemp(1)
                    Case RelayGroup.COOL
                        dg_display.TheDataGrid.Rows(original_row).Cells(4).ReadOnly = True
                        dg_display.TheDataGrid.Rows(original_row).Cells(3).ReadOnly = True
                        dg_display.TheDataGrid.Rows(original_row).Cells(3).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(original_row).Cells(4).Style.BackColor = Color.LightGray
                    Case RelayGroup.OTHER
                        ' OTHER relays only choose from a two-entry On/Off dropdown, and their
                        ' difference and day cells are locked.
                        dg_display.CellPresentation(original_row, 4) = New DataGridViewComboBoxCell
                        dg_display.ComboCellList(original_row, 4) = m_listStrOnOff(0)
                        dg_display.ComboCellList(original_row, 4) = m_listStrOnOff(1)
                        dg_display.TheDataGrid.Rows(original_row).Cells(2).ReadOnly = True
                        dg_display.TheDataGrid.Rows(original_row).Cells(3).ReadOnly = True
                        dg_display.TheDataGrid.Rows(original_row).Cells(2).Style.BackColor = Color.LightGray
                        dg_display.TheDataGrid.Rows(original_row).Cells(3).Style.BackColor = Color.LightGray
                End Select
                original_row += 1
            Next
            ' The upper label shows LowDiff and HighDiff from the Sys_EmergencySet object, each
            ' with one decimal.
            m_strUpperInfoLabelText = Language("PP_Message_Backup") & " - " & Language("PP_Message_Backup1")
            m_strUpperInfoLabelText &= ("  " & String.Format("{0:0.0}", m_objSysEmergencySet.LowDiff) & "  " & Language("PP_Message_Backup2"))
            m_strUpperInfoLabelText &= ("  " & String.Format("{0:0.0}", m_objSysEmergencySet.HighDiff))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Five rows per emergency card: one slot gives 5 rows and two slots give 10, matching the
        ' relay list SetRelaysAttribute builds for those cases.
        m_intTableTotalRows = 5 * m_intArrayEmergencyCardSlotLocation.Count
        m_intTableTotalColumns = 5

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If (MyBase.Table_Version = 1) Then
            UpdateDataGridVer1(dg_table)

        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim relay_num As Integer
        Dim str_day As String
        Dim fan_val As Double
        Dim index_offset As Integer = 0
        ' A lone card in slot 8 uses the upper half of emerg_set, so its rows read entries 5 to 9
        ' instead of 0 to 4.
        If (m_intArrayEmergencyCardSlotLocation.Count = 1 And m_intArrayEmergencyCardSlotLocation(0) = 8) Then
            index_offset = 5
        End If
        Dim str_oper As String = ""
        ' Each row consumes one emerg_set entry in order. index_offset advances outside the Try,
        ' so a failed row does not shift later rows onto the wrong entry.
        For relay_num = 0 To m_listIntEmergencyRelaysAttribute.Count - 1 Step 1
            Try
                str_day = ""
                m_structRelayAttribute = m_listIntEmergencyRelaysAttribute.Item(relay_num)
                dg_table.AddData(m_structRelayAttribute.RelayNumber, relay_num, 0)
                dg_table.AddData(m_structRelayAttribute.RelayFunctionName, relay_num, 1)
                If (m_structRelayAttribute.IsClimateRelay) Then
                    ' Climate relays show the difference in view units. HEAT values are negated
                    ' after conversion, so a converted 2.0 appears as -2.0.
                    fan_val = Me.DiffToView(emerg_set(index_offset).Diff)
                    If (m_structRelayAttribute.RelayGroup = RelayGroup.HEAT) Then
                        fan_val *= -1
                    End If
                    dg_table.AddData(fan_val, relay_num, 2)
                    ' Only FAN rows show the day, so HEAT and COOL rows leave column 3 blank.
                    If (m_structRelayAttribute.RelayGroup = RelayGroup.FAN) Then
                        str_day = emerg_set(index_offset).Day.ToString()
                    End If
                    If (m_structRelayAttribute.RelayGroup = RelayGroup.HEAT) Then
                        str_day = ""
                    End If
                    dg_table.AddData(str_day, relay_num, 3)
                Else
                    dg_table.AddData("", relay_num, 2)
                    dg_table.AddData("", relay_num, 3)
                End If

                If (m_structRelayAttribute.RelayGroup = RelayGroup.FAN) Then
                    ' Operation indexes a two-entry list, so it must be 0 or 1. Any other value
                    ' throws, and the catch then leaves the rest of this row unfilled.
                    str_oper = m_listStrMinVentTemp(emerg_set(index_offset).Operation)
                ElseIf (m_structRelayAttribute.RelayGroup = RelayGroup.OTHER) Then
                    str_oper = m_listStrOnOff(emerg_set(index_offset).Operation)
                End If
                ' COOL rows also end up blank in column 4, because str_oper is cleared after every
                ' row.
                If (m_structRelayAttribute.RelayGroup = RelayGroup.NONE Or _
                    m_structRelayAttribute.RelayGroup = RelayGroup.HEAT) Then
                    str_oper = ""
                End If
                dg_table.AddData(str_oper, relay_num, 4)
            Catch ex As Exception
                ' Failures are logged and the loop goes on to the next relay, leaving that row
                ' partly filled.
                Utilities.WriteErrorToFile("EmergencySetting_PCI", "UpdateDataGridVer1", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
            End Try
            str_oper = ""
            index_offset += 1
        Next
        ' Snapshot the filled values into help_array, which ValueValidation restores from when an
        ' entry is rejected.
        MyBase.UpdateHelpArray(dg_table)
        Dim test_unit As cUnits
        ' Passes the current temperature unit to the Sys_EmergencySet object through its cUnits
        ' type.
        test_unit = Me.m_objSysEmergencySet
        test_unit.TemperatureUnit = temp_unit
    End Sub
    Private Sub SetRelaysAttribute()
        ' Relays are numbered five per slot, and slot s starts at relay 5s - 4, so slot 8 starts
        ' at 36. One slot gives that card's five relays (36 to 40). More slots give ten
        ' consecutive relays from the first slot's start, whatever the other slot numbers are.
        Dim first_relay As Integer = m_intArrayEmergencyCardSlotLocation(0) * 5 - 4
        Dim last_relay As Integer = first_relay + 9
        If (m_intArrayEmergencyCardSlotLocation.Count = 1) Then
            first_relay = m_intArrayEmergencyCardSlotLocation(0) * 5 - 4
            last_relay = first_relay + 4
        End If
        Dim i As Integer
        Dim structRelayAttributes As EmergencyRelayAttribute

        For i = first_relay To last_relay Step 1
            ' Reset so that no field carries over from the previous relay.
            structRelayAttributes = Nothing
            structRelayAttributes.RelayNumber = i
            ' _RelaysLayout is indexed by relay number, and the function code it yields drives the
            ' name, the climate flag and the group.
            structRelayAttributes.RelayFunction = _RelaysLayout(i)
            structRelayAttributes.RelayFunctionName = Me.GetRelayLanguageString(structRelayAttributes.RelayFunction)
            structRelayAttributes.IsClimateRelay = IsClimateRelay(structRelayAttributes.RelayFunction)
            structRelayAttributes.RelayGroup = Me.GetRelayGroup(structRelayAttributes.RelayFunction)
            m_listIntEmergencyRelaysAttribute.Add(structRelayAttributes)
        Next

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, _
                                        Optional ByRef AbortTransmit As Boolean = False)
        If (MyBase.Table_Version = 1) Then
            UpdateStructVer1(dg_table, dg_display)

        End If
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim i As Integer
        Dim fan_val As Double
        Dim index_offset As Integer = 0
        If (m_intArrayEmergencyCardSlotLocation.Count = 1 And m_intArrayEmergencyCardSlotLocation(0) = 8) Then
            index_offset = 5
        End If
        ' Walks m_intTableTotalRows rows and reads attributes by the same position that was used
        ' when the grid was filled.
        Dim num_rows As Integer = m_intTableTotalRows
        For i = 0 To num_rows - 1
            m_structRelayAttribute = m_listIntEmergencyRelaysAttribute.Item(i)
            If (m_structRelayAttribute.IsClimateRelay) Then
                fan_val = Me.DiffToTransmit(dg_table(i, 2))
                ' The HEAT negation mirrors the one in UpdateDataGridVer1, so the sign stored
                ' matches the sign originally read.
                If (m_structRelayAttribute.RelayGroup = RelayGroup.HEAT) Then
                    fan_val *= -1
                End If
                emerg_set(index_offset).Diff = fan_val

                If (m_structRelayAttribute.RelayGroup = RelayGroup.FAN) Then
                    emerg_set(index_offset).Day = dg_table(i, 3)
                End If
            End If

            ' Operation is written only for non-climate rows and FAN rows, and only when column 4
            ' of the display is numeric. HEAT, COOL and non-numeric rows keep their previous
            ' Operation.
            If (Not m_structRelayAttribute.IsClimateRelay Or m_structRelayAttribute.RelayGroup = RelayGroup.FAN) Then
                If (IsNumeric(dg_display(i, 4))) Then
                    emerg_set(index_offset).Operation = dg_display(i, 4)
                End If
            End If
            index_offset += 1
        Next
    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If (MyBase.Table_Version = 1) Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_temp, max_temp, entered_value As Object
        min_temp = 0
        max_temp = 0
        entered_value = dg_table(row_num, col_num)
        ' An empty entry is not an error: the last accepted value is put back from help_array.
        If (entered_value.ToString = "") Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        m_structRelayAttribute = m_listIntEmergencyRelaysAttribute.Item(row_num)
        ' HEAT rows accept, in any column, only numbers from DiffToView(-25) up to 0, matching
        ' their negated display.
        If (m_structRelayAttribute.RelayGroup = RelayGroup.HEAT) Then
            If (Not Utilities.CheckMinus(entered_value) Or Not IsNumeric(entered_value)) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            Else
                max_temp = 0
                min_temp = Me.DiffToView(-25)
            End If
        Else
            Select Case col_num
                ' For other rows, the difference runs from DiffToView(0) to DiffToView(25) and the
                ' day from 0 to 999.
                Case 2
                    If (Not Utilities.CheckMinus(entered_value) Or Not IsNumeric(entered_value)) Then
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Exit Sub
                    Else
                        max_temp = Me.DiffToView(25)
                        min_temp = Me.DiffToView(0)
                    End If
                Case 3
                    If (Not Utilities.CheckMinus(entered_value) Or Not IsNumeric(entered_value)) Then
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Exit Sub
                    Else
                        min_temp = 0
                        max_temp = 999
                    End If
                Case 4 'non editable cells
                    Exit Sub

            End Select
        End If

        ' Out-of-range values show the limits and revert, and accepted ones become the new restore
        ' point in help_array. For example, day 1000 reverts and day 30 is kept.
        If (Not Utilities.CheckMinMaxValue(entered_value, min_temp, max_temp)) Then
            Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_temp, max_temp)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = entered_value
        End If
    End Sub


    ''' <summary>
    ''' Climate codes 1 to 121 are exactly the union of the heat, fan and cool ranges.
    ''' </summary>
    Protected Overridable Function IsClimateRelay(ByVal relay As Integer) As Boolean
        If (relay > 0 And relay <= 121) Then
            Return True
        End If
        Return False
    End Function

    Protected Overridable Function IsHeateRelay(ByVal relay As Integer) As Boolean
        If (relay >= 1 And relay <= 64) Then
            Return True
        End If
        Return False
    End Function

    Protected Overridable Function IsFanRelay(ByVal relay As Integer) As Boolean
        If (relay >= 65 And relay <= 109) Then
            Return True
        End If
        Return False
    End Function

    Protected Overridable Function IsCoolRelay(ByVal relay As Integer) As Boolean
        If (relay >= 110 And relay <= 121) Then
            Return True
        End If
        Return False
    End Function

    Protected Overridable Function IsOtherRelay(ByVal relay As Integer) As Boolean
        If (relay >= 122 And relay <= 254) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Ranges are tested in heat, fan, cool, other order, so if an override makes them overlap, the
    ''' earlier group wins. For example, 70 gives FAN, 200 gives OTHER, and 0 or anything above 254
    ''' gives NONE.
    ''' </summary>
    Private Function GetRelayGroup(ByVal relay As Integer) As RelayGroup
        If (Me.IsHeateRelay(relay)) Then
            Return RelayGroup.HEAT
        ElseIf (Me.IsFanRelay(relay)) Then
            Return RelayGroup.FAN
        ElseIf (Me.IsCoolRelay(relay)) Then
            Return RelayGroup.COOL
        ElseIf (Me.IsOtherRelay(relay)) Then
            Return RelayGroup.OTHER
        Else
            Return RelayGroup.NONE
        End If
    End Function

End Class
