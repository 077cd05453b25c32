' Shows the temperature-curve settings as a two-column grid of label and value, checks each edit
' against per-row limits and writes accepted edits back into a shared Sys_TempCurve_Struct. When
' the relay layout holds a radiant relay, it also shows, checks and stores the radiant-heater
' fields. InitializeTable must run first to pick the struct, the Sys_RadiantHeaters table and the
' RelayLayout from the related objects. SetRowsAndColsNum then sets radiant_exist, which decides
' whether rows 9 to 12 take part in display, update and transmit. Diff values pass through
' DiffToView into the grid and DiffToTransmit back out, and TransmitData sends the radiant table
' before this one.
Imports DalnoMex.Utilities
Imports DalnoMex

Public Class Sys_Temp_Curve
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Supplied by InitializeTable rather than created here; Reminder and UpdateVariables both read
    ''' its Reminder field.
    ''' </summary>
    Friend m_objSys_TempCurve_Struct As Sys_TempCurve_Struct
    Private m_objSys_RadiantHeaters As Sys_RadiantHeaters
    Private m_objRelayLayout As RelayLayout
    ''' <summary>
    ''' Set only in SetRowsAndColsNum; until that runs it stays False, so the radiant rows are
    ''' neither shown, stored nor sent.
    ''' </summary>
    Private radiant_exist As Boolean

    Sub New()
        MyBase.New()
        m_intTableCommandID = &H66
        _ShowColumnsHeader = False
        m_strTableName = "PB_Menu_S_8_8"
    End Sub

    Public ReadOnly Property Reminder() As Single
        Get
            Return m_objSys_TempCurve_Struct.Reminder
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Objects are matched by runtime type name, so a subclass or renamed type is not picked up
        ' and its field stays Nothing. If two objects have the same type, the later one wins.
        For i As Int32 = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType().Name
                Case "Sys_TempCurve_Struct"
                    m_objSys_TempCurve_Struct = _RelatedObjects(i)
                Case "Sys_RadiantHeaters"
                    m_objSys_RadiantHeaters = _RelatedObjects(i)
                Case "RelayLayout"
                    m_objRelayLayout = _RelatedObjects(i)
            End Select
        Next
    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean

        ' The radiant struct is packed into its own buffer and sent first. If that send fails,
        ' False is returned and this table is not sent at all.
        If radiant_exist Then
            m_objSys_RadiantHeaters.CopyData(DataDirection.StructureToByteArray)
            If Not m_objSys_RadiantHeaters.TransmitData(Primery, offset) Then
                Return False
            End If
        End If

        Return MyBase.TransmitData(Primery, offset)
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        Dim len As Integer

        'Min_If_Heater
        len = 1
        ' len stays 1 for all nine fields. The calls run in this fixed order, which differs from
        ' the grid row order (Offset is grid row 0 but the third field here).
        ElementConverter(conv_buf, m_objSys_TempCurve_Struct.Min_If_Heater, data_direction, len, IsBigEndian)

        'Temp_Comp
        ElementConverter(conv_buf, m_objSys_TempCurve_Struct.Temp_Comp_Precent, data_direction, len, IsBigEndian)

        'Offset
        ElementConverter(conv_buf, m_objSys_TempCurve_Struct.Offset, data_direction, len, IsBigEndian)

        'Reminder
        ElementConverter(conv_buf, m_objSys_TempCurve_Struct.Reminder, data_direction, len, IsBigEndian)

        'Target_Hyst
        ElementConverter(conv_buf, m_objSys_TempCurve_Struct.Target_Hyst, data_direction, len, IsBigEndian)

        'Heater_Hyst
        ElementConverter(conv_buf, m_objSys_TempCurve_Struct.Heater_Hyst, data_direction, len, IsBigEndian)

        'Fast_Cool_Respond
        ElementConverter(conv_buf, m_objSys_TempCurve_Struct.Fast_Cool_Respond, data_direction, len, IsBigEndian)

        'High_Heater_Diff
        ElementConverter(conv_buf, m_objSys_TempCurve_Struct.High_Heater_Diff, data_direction, len, IsBigEndian)

        'Non_Brood_Diff
        ElementConverter(conv_buf, m_objSys_TempCurve_Struct.Non_Brood_Diff, data_direction, len, IsBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        ' Column 1 holds the values; column 0 holds the labels and is made read-only.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Row 5 becomes a combo cell given the Yes/No texts with keys ending in 0 and 1, matching
        ' the key UpdateDataGridVer1 builds from Min_If_Heater.
        dg_display.CellPresentation(5, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(5, 1) = Language("PPE_Combo_Yes_No0")
        dg_display.ComboCellList(5, 1) = Language("PPE_Combo_Yes_No1")

        ' One-decimal format for the diff rows. Rows 5 (combo), 7 (Temp_Comp_Precent) and 12
        ' (Ignition_Rad_Time) get no format.
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0.0}"
        dg_display.CellFormat(2, 1) = "{0:0.0}"
        dg_display.CellFormat(3, 1) = "{0:0.0}"
        dg_display.CellFormat(4, 1) = "{0:0.0}"
        dg_display.CellFormat(6, 1) = "{0:0.0}"
        dg_display.CellFormat(8, 1) = "{0:0.0}"

        If radiant_exist Then
            dg_display.CellFormat(10, 1) = "{0:0.0}"
            dg_display.CellFormat(11, 1) = "{0:0.0}"
            ' Row 9 is a header row between the curve rows and the radiant rows;
            ' UpdateDataGridVer1 leaves its value cell empty.
            dg_display.SetRowAsHeader(9, 0)
        End If

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 1 Then
            m_intTableTotalColumns = 2

            ' CheckRadiant indexes m_objRelayLayout, so InitializeTable must have supplied a
            ' RelayLayout first. 13 rows are the 9 base rows plus header row 9 plus radiant rows
            ' 10 to 12.
            radiant_exist = CheckRadiant() 'check if radiant exist
            If radiant_exist Then
                m_intTableTotalRows = 13
            Else
                m_intTableTotalRows = 9
            End If
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        Else

        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        For i As Int32 = 0 To m_intTableTotalRows - 1
            ' In VB, + binds before &, so row 0 gets the key PPE_Set_Point1 and the last row
            ' PPE_Set_Point9 or PPE_Set_Point13.
            dg_table(i, 0) = Language("PPE_Set_Point" & i + 1)
        Next

        dg_table(0, 1) = DiffToView(m_objSys_TempCurve_Struct.Offset)
        dg_table(1, 1) = DiffToView(m_objSys_TempCurve_Struct.Reminder)
        dg_table(2, 1) = DiffToView(m_objSys_TempCurve_Struct.Target_Hyst)
        dg_table(3, 1) = DiffToView(m_objSys_TempCurve_Struct.Heater_Hyst)
        dg_table(4, 1) = DiffToView(m_objSys_TempCurve_Struct.High_Heater_Diff)

        ' The stored value is appended to the key, so Min_If_Heater = 1 shows the text of
        ' PPE_Combo_Yes_No1.
        dg_table(5, 1) = Language("PPE_Combo_Yes_No" & m_objSys_TempCurve_Struct.Min_If_Heater)

        dg_table(6, 1) = DiffToView(m_objSys_TempCurve_Struct.Non_Brood_Diff)

        ' Temp_Comp_Precent and, below, Ignition_Rad_Time are shown as stored, without DiffToView.
        dg_table(7, 1) = m_objSys_TempCurve_Struct.Temp_Comp_Precent

        dg_table(8, 1) = DiffToView(m_objSys_TempCurve_Struct.Fast_Cool_Respond)

        If radiant_exist Then
            dg_table(9, 1) = ""
            dg_table(10, 1) = DiffToView(m_objSys_RadiantHeaters.rad.Rad_Diff)
            dg_table(11, 1) = DiffToView(m_objSys_RadiantHeaters.rad.High_Rad_Diff)
            dg_table(12, 1) = m_objSys_RadiantHeaters.rad.Ignition_Rad_Time
        End If

        ' Runs after every cell is filled; ValueValidationVer1 restores rejected edits from
        ' help_array.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        Else

        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        ' Rows are read back in the same order UpdateDataGridVer1 wrote them, with DiffToTransmit
        ' on each row that was shown through DiffToView.
        m_objSys_TempCurve_Struct.Offset = DiffToTransmit(dg_table(0, 1)) 'Diff->Transmit
        m_objSys_TempCurve_Struct.Reminder = DiffToTransmit(dg_table(1, 1)) 'Diff->Transmit
        m_objSys_TempCurve_Struct.Target_Hyst = DiffToTransmit(dg_table(2, 1)) 'Diff->Transmit
        m_objSys_TempCurve_Struct.Heater_Hyst = DiffToTransmit(dg_table(3, 1)) 'Diff->Transmit
        m_objSys_TempCurve_Struct.High_Heater_Diff = DiffToTransmit(dg_table(4, 1)) 'Diff->Transmit
        ' Row 5 is read from dg_display, not dg_table, since the table cell for row 5 holds the
        ' Yes/No text rather than the 0 or 1.
        m_objSys_TempCurve_Struct.Min_If_Heater = dg_display.Item(5, 1)
        m_objSys_TempCurve_Struct.Non_Brood_Diff = DiffToTransmit(dg_table(6, 1)) 'Diff->Transmit
        m_objSys_TempCurve_Struct.Temp_Comp_Precent = dg_table(7, 1)
        m_objSys_TempCurve_Struct.Fast_Cool_Respond = DiffToTransmit(dg_table(8, 1)) 'Diff->Transmit

        If radiant_exist Then
            ' These edits go into the radiant object's rad, which TransmitData packs and sends
            ' only while radiant_exist is True.
            m_objSys_RadiantHeaters.rad.Rad_Diff = DiffToTransmit(dg_table(10, 1)) 'Diff->Transmit
            m_objSys_RadiantHeaters.rad.High_Rad_Diff = DiffToTransmit(dg_table(11, 1)) 'Diff->Transmit
            m_objSys_RadiantHeaters.rad.Ignition_Rad_Time = dg_table(12, 1)
        End If

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Int32, ByVal col_num As Int32, ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        Else

        End If

    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Int32, ByVal col_num As Int32, ByRef dg_table As datagridTable)

        Dim min As Object = 0
        Dim max As Object = 0
        Dim new_value As Object = dg_table(row_num, col_num)

        ' Row 5 is the combo cell and skips every check below.
        If row_num = 5 Then
            Exit Sub
        End If

        ' An emptied cell is restored from help_array instead of being stored.
        If new_value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Both checks run because Or does not short-circuit; failing either restores the previous
        ' value.
        If CheckMinus(new_value) = False Or IsNumeric(new_value) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Limits for diff rows pass through DiffToView, the same conversion applied to their shown
        ' values, so both sides compare alike. Rows 7 and 12 compare raw numbers; for example, row
        ' 12 accepts 0 to 240.
        Select Case row_num
            Case 0
                min = DiffToView(-5.5)
                max = DiffToView(5.5)
            Case 1
                min = DiffToView(0)
                max = DiffToView(55)
            Case 2, 3
                min = DiffToView(0.2)
                max = DiffToView(10)
            Case 4
                min = DiffToView(0)
                max = DiffToView(10)
            Case 6
                min = DiffToView(-55)
                max = DiffToView(10)
            Case 7
                min = 0
                max = 30
            Case 8
                min = DiffToView(0.5)
                max = DiffToView(10)
            Case 10
                min = DiffToView(-10)
                max = DiffToView(10)
            Case 11
                min = DiffToView(0)
                max = DiffToView(10)
            Case 12
                min = 0
                max = 240
        End Select

        ' Out-of-range input shows a message with the limits and restores the old value.
        If CheckMinMaxValue(new_value, min, max) = False Then
            ShowMinMaxMsg(Language("PPE_Message3"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Only accepted values reach help_array, which becomes the next restore point for this
        ' cell.
        help_array(row_num, col_num) = new_value
    End Sub

    Private Function CheckRadiant() As Boolean
        ' Scans relay positions 1 to 40, and index 0 is never checked. The first position holding
        ' a value from 17 to 40 returns True.
        For i As Int32 = 1 To 40
            If m_objRelayLayout(i) >= 17 And m_objRelayLayout(i) <= 40 Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Hands back the same Reminder value as the Reminder property, through the ByRef argument.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef temp_reminder As Single)
        temp_reminder = m_objSys_TempCurve_Struct.Reminder

    End Sub
End Class
