' Edits a controller table that pairs relays with On and Off temperatures and a timer choice,
' shown relative to the set temperature kept in the related STD object. CopyData moves fixed-size
' records between conv_buf and timer_set. SetRowsAndColsNum then turns enabled records, plus
' tunnel, natural-ventilation and set-temperature rows, into P_Set rows with absolute
' temperatures, sorted by On temperature. UpdateDataGridVer1 fills the grid and records each row's
' relay code in Stage; ValueValidation checks edits against help_array. UpdateStructVer1 writes
' edits back as offsets from the set temperature into timer_set and STD, and TransmitData sends
' this table and then STD.
Imports DalnoMex
Imports System.Windows.Forms
Imports System.Drawing
Imports SolnoLio


Public Class TempTimerSettings
    Inherits cPlatinumTable

    ''' <summary>
    ''' Controller records indexed by relay number in controller numbering: 136 records, or 139 once
    ''' InitializeTable finds a 3.01-or-later controller.
    ''' </summary>
    Dim timer_set(135) As TempTimerSettings_Struct
    ''' <summary>
    ''' Display rows built by SetRowsAndColsNumVer1, holding absolute temperatures rather than the
    ''' stored offsets; only the first m_intTableTotalRows entries are meaningful.
    ''' </summary>
    Dim P_Set(138) As TempTimerSettings_Struct
    Dim Sett As TempTimerSettings_Struct
    ''' <summary>
    ''' Relay code of each grid row, captured by UpdateDataGridVer1 and read by UpdateStructVer1 to
    ''' find which record a row belongs to, so the grid must be filled before UpdateStruct runs.
    ''' </summary>
    Dim Stage(139) As Relays
    Dim set_temp As Single


    Dim _STD As STD
    ' Late bound: the 2.23 Setup or the 4.03 one (Controller_403_Tables.Setup), both with Tunnel
    ' and NaturalVent.
    Dim _Setup As Object

    ''' <summary>
    ''' Stays 1 in this class, so the special row codes are 255 for the set temperature, 254 for
    ''' tunnel and 253 for natural ventilation.
    ''' </summary>
    Dim _ConstShiftForVer300AndDown As Integer = 1
    ''' <summary>
    ''' Set to 0 for 3.01 and later; it shortens the record scan and turns on relay ID conversion
    ''' while it is 32.
    ''' </summary>
    Dim _RelaysIDShiftVer300AndDown As Integer = 32

    Public Sub New()
        m_intTableCommandID = 27
        _ShowColumnsHeader = True
        enable_send_to = True
        ' One record's byte size, the step CopyDataVer1 uses to walk the buffer.
        m_intRecordSize = Len(timer_set(0))
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As TempTimerSettings_Struct
        Get
            Return P_Set(index)
        End Get
    End Property

    Public ReadOnly Property RowsNumber As Integer
        Get
            ' Fixed capacity, not the number of rows actually built, which is m_intTableTotalRows.
            Return 138
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Related objects are matched by runtime type name; if two share a name, the later one
        ' wins.
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "Setup"
                    _Setup = _RelatedObjects(i)
                Case "STD"
                    _STD = CType(_RelatedObjects(i), STD)
            End Select
        Next

        ' ReDim without Preserve discards timer_set's contents, so this must run before CopyData
        ' fills it.
        If m_boolPlatinumVersion301AndUp Then
            ReDim timer_set(138)
            _RelaysIDShiftVer300AndDown = 0
        End If

    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        ' The base result is replaced by STD's result when STD is present, so a failed base send
        ' can still return True.
        Dim rv As Boolean = MyBase.TransmitData(Primery, offset)

        If Not _STD Is Nothing Then
            ' Tunnel, natural ventilation and set temperature are edited here but live in STD, so
            ' STD's buffer is filled from its structure and sent after this table.
            _STD.CopyData(DataDirection.FromStructureToBuffer)
            rv = _STD.TransmitData(Primery, 0)
        End If
        Return rv
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Table versions below 1 copy nothing.
        If Table_Version >= 1 Then
            CopyDataVer1(data_direction)
            Exit Sub
        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim index As Integer = 0
        Dim offset As Integer = 1
        Dim counter As Integer
        Dim in_struct_byte_size As Integer = Len(timer_set(0))
        Dim tot_struct_byte_size As Integer = m_intTotalTableDataSize

        ' Each pass converts one record; with a 4-byte record and 16 bytes in total, counter takes
        ' 1, 5, 9 and 13, so index reaches 4.
        For counter = 1 To tot_struct_byte_size Step in_struct_byte_size

            ' The fields are converted in the order Stage, Timer, P_On, Off, and this order must
            ' match the record layout in conv_buf in both directions.
            Utilities.ElementConverterA(conv_buf, timer_set(index).Stage, data_direction, offset)

            Utilities.ElementConverterA(conv_buf, timer_set(index).Timer, data_direction, offset)
            Utilities.ElementConverterA(conv_buf, timer_set(index).P_On, data_direction, offset)
            Utilities.ElementConverterA(conv_buf, timer_set(index).Off, data_direction, offset)

            index += 1

        Next 'move on to copy the nexr struct in the array.

    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Below table version 1 the function falls through and returns the default False.
        If Table_Version >= 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim row_num As Integer
        Dim col_num As Integer

        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("PP_Device"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("PP_ONN"))
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language("PP_OFF"))
        dg_display.TheDataGrid.Columns(3).HeaderText = CStr(Language("PP_Timer"))

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter

        'Define 1. column as read only.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnFormat(1) = "{0:0.0}"
        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.ColumnSpecialPresentation(1, "XXXX") = Column_Special_Presentation.NotEditable
        dg_display.ColumnSpecialPresentation(2, "XXXX") = Column_Special_Presentation.NotEditable

        Dim stg As Byte

        ' Locks cells by row kind: the set-temperature row allows no edits, tunnel,
        ' natural-ventilation and the listed relay ranges lose only the timer, and every other
        ' relay gets a timer drop-down.
        For row_num = 0 To m_intTableTotalRows - 1
            stg = CByte(P_Set(row_num).Stage)
            Select Case stg
                ' Set-temperature row, code 255; its column 1 is also read-only.
                Case 254 + _ConstShiftForVer300AndDown
                    'Set range as read only, as the set temperature not for change.
                    dg_display.TheDataGrid.Rows(row_num).Cells(1).ReadOnly() = True
                    dg_display.TheDataGrid.Rows(row_num).Cells(2).ReadOnly() = True
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).ReadOnly() = True
                    dg_display.TheDataGrid.Rows(row_num).Cells(2).Style.BackColor = Color.LightGray
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).Style.BackColor = Color.LightGray

                ' Tunnel row, code 254.
                Case 253 + _ConstShiftForVer300AndDown
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).ReadOnly() = True
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).Style.BackColor = Color.LightGray

                ' Natural-ventilation row, code 253.
                Case 252 + _ConstShiftForVer300AndDown
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).ReadOnly() = True
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).Style.BackColor = Color.LightGray

                Case 1 To 8
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).ReadOnly() = True
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).Style.BackColor = Color.LightGray

                Case 9 To 16
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).ReadOnly() = True
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).Style.BackColor = Color.LightGray

                Case 17 To 39
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).ReadOnly() = True
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).Style.BackColor = Color.LightGray

                Case 41 To 63
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).ReadOnly() = True
                    dg_display.TheDataGrid.Rows(row_num).Cells(3).Style.BackColor = Color.LightGray

                ' Six timer choices are offered, from PP_Timers0 to PP_Timers5, matching the keys
                ' UpdateDataGridVer1 builds from a Timer value.
                Case Else
                    dg_display.CellPresentation(row_num, 3) = New DataGridViewComboBoxCell
                    dg_display.ComboCellList(row_num, 3) = Language("PP_Timers0")
                    dg_display.ComboCellList(row_num, 3) = Language("PP_Timers1")
                    dg_display.ComboCellList(row_num, 3) = Language("PP_Timers2")
                    dg_display.ComboCellList(row_num, 3) = Language("PP_Timers3")
                    dg_display.ComboCellList(row_num, 3) = Language("PP_Timers4")
                    dg_display.ComboCellList(row_num, 3) = Language("PP_Timers5")
            End Select
        Next

        ' Any cell showing the PP_Timers0 text is blanked, so timer choice 0 is displayed as an
        ' empty cell.
        For row_num = 0 To m_intTableTotalRows - 1
            For col_num = 0 To m_intTableTotalColumns - 1
                If dg_display.Item(row_num, col_num).ToString = Language("PP_Timers0") Then
                    dg_display.Item(row_num, col_num) = ""
                End If
            Next
        Next

        Return True

    End Function


    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version >= 1 Then
            SetRowsAndColsNumVer1()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Builds P_Set from timer_set and STD and sorts it. It needs InitializeTable to have set _STD
    ''' and _Setup and CopyData to have filled timer_set; j counts rows plus one as they are added.
    ''' </summary>
    Private Sub SetRowsAndColsNumVer1()

        Dim i As Integer
        Dim j As Integer = 1
        Dim FAn_temp() As Relays
        Dim jump As Boolean

        m_intTableTotalColumns = 4
        'Count the number of FAns that working on stage

        For i = 0 To 136 - _RelaysIDShiftVer300AndDown - 1

            ' Only records whose Stage byte is exactly 1 become rows.
            If CByte(timer_set(i).Stage) = 1 Then

                ReDim Preserve FAn_temp(0 To j - 1)
                ' The record index is the relay number; it is converted into the numbering used by
                ' the grid and by the relay names.
                P_Set(j - 1).Stage = ConvertRelayID(CType(i, Relays))
                FAn_temp(j - 1) = CType(P_Set(j - 1).Stage, Relays)
                ' Stored values are offsets from the set temperature; a set temperature of 20 with
                ' P_On 2 and Off 3 gives a row with On 22 and Off 23.
                P_Set(j - 1).P_On = _STD.m_structSTD.Set_Temperature + timer_set(i).P_On
                P_Set(j - 1).Off = _STD.m_structSTD.Set_Temperature + timer_set(i).Off
                P_Set(j - 1).Timer = timer_set(i).Timer
                j += 1

            End If

        Next i


        ' _Setup is late bound, so Tunnel and NaturalVent are resolved at run time on whichever
        ' Setup type was passed in.
        If _Setup.Tunnel = 1 Then
            P_Set(j - 1).Stage = CByte(253 + _ConstShiftForVer300AndDown)
            P_Set(j - 1).P_On = _STD.m_structSTD.Set_Temperature + _STD.m_structSTD.Tunnel_On
            P_Set(j - 1).Off = _STD.m_structSTD.Set_Temperature + _STD.m_structSTD.Tunnel_Off
            j += 1
        End If


        If _Setup.NaturalVent = 1 Then
            P_Set(j - 1).Stage = CByte(252 + _ConstShiftForVer300AndDown)
            P_Set(j - 1).P_On = _STD.m_structSTD.Set_Temperature + _STD.m_structSTD.Natural_On
            P_Set(j - 1).Off = _STD.m_structSTD.Set_Temperature + _STD.m_structSTD.Natural_Off
            j += 1
        End If


        ' Always added last; the extra 0.01 puts it above any relay row whose On equals the set
        ' temperature once the list is sorted highest first.
        P_Set(j - 1).Stage = CByte(254 + _ConstShiftForVer300AndDown)
        P_Set(j - 1).P_On = _STD.m_structSTD.Set_Temperature + 0.01


        If j + 1 < 106 Then
            P_Set(j).Stage = 0
            P_Set(j).P_On = 0
        End If

        jump = True

        Do While jump

            'Sort by P_On

            jump = False

            ' Bubble sort by On temperature, highest first. Rows whose On is 0 are moved toward
            ' the end. The compared pairs reach index j - 1.
            For i = 1 To j - 1

                'Reverse array to  start with the set temp.
                If P_Set(i - 1).P_On < P_Set(i).P_On Or P_Set(i - 1).P_On = 0 Then
                    ' A zero On in the later slot never moves up, so empty rows stay behind real
                    ' ones. For On values 20.01, 22 and 21, the first pass gives 22, 21 and 20.01,
                    ' and the second pass makes no swap and ends the loop.
                    If P_Set(i).P_On = 0 Then
                    Else
                        Sett = P_Set(i - 1)
                        P_Set(i - 1) = P_Set(i)
                        P_Set(i) = Sett

                        jump = True

                    End If
                End If

            Next i

        Loop


        ' Row count equals the enabled relays, plus tunnel and natural ventilation when enabled,
        ' plus the set-temperature row.
        m_intTableTotalRows = j

    End Sub

    Private Function ConvertRelayID(ByVal sensor As Relays, Optional ByRef sensor_num As String = "") As Relays
        ' Conversion applies only before 3.01: IDs 9 to 32 move up by 8 and IDs 33 to 168 by 32,
        ' so 10 becomes 18 and 40 becomes 72.
        If Not _RelaysIDShiftVer300AndDown = 0 Then
            If (CShort(sensor) >= 9) And (CShort(sensor) <= 32) Then
                sensor = CType(sensor + 8, Relays)
            ElseIf (CShort(sensor) >= 33) And (CShort(sensor) <= 168) Then
                sensor = CType(sensor + _RelaysIDShiftVer300AndDown, Relays)
            End If
        End If
        Return sensor
    End Function

    ''' <summary>
    ''' Undoes ConvertRelayID, so 18 returns to 10 and 72 to 40. IDs 33 to 40 fall in the first
    ''' range, which is tested first.
    ''' </summary>
    Private Function ReverseConvertRelayID(ByVal sensor As Relays, Optional ByRef sensor_num As String = "") As Relays
        If Not _RelaysIDShiftVer300AndDown = 0 Then
            If (CShort(sensor) >= 9) And (CShort(sensor) <= 40) Then
                sensor = CType(sensor - 8, Relays)
            ElseIf (CShort(sensor) >= 33) And (CShort(sensor) <= 168) Then
                sensor = CType(sensor - _RelaysIDShiftVer300AndDown, Relays)
            End If
        End If
        Return sensor
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version >= 1 Then
            UpdateDataGridVer1(dg_table)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Fills the grid from P_Set and remembers each row's code in Stage. It also stores the
    ''' displayed set temperature in m_intSetTemperature, which ValueValidationVer1 uses as the
    ''' upper limit for relay On values.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            Stage(i) = CType(P_Set(i).Stage, Relays)

            dg_table.AddData(GetRelayLanguageString(CType(Stage(i), Short)), i, 0)

            dg_table.AddData(TempToView(P_Set(i).P_On, False), i, 1)

            ' The " L" marker is removed from relay names in column 0.
            If dg_table(i, 0).ToString.Contains(" L") Then
                dg_table(i, 0) = dg_table(i, 0).ToString.Replace(" L", "")
            End If

            Select Case P_Set(i).Stage
                Case 254 + _ConstShiftForVer300AndDown
                    ' Column 1 is overwritten with the true set temperature, dropping the 0.01
                    ' added for sorting.
                    dg_table.AddData(TempToView(_STD.m_structSTD.Set_Temperature, False), i, 1)
                    m_intSetTemperature = CSng(dg_table(i, 1))
                    dg_table.AddData("", i, 2)
                    dg_table.AddData("", i, 3)
                Case 252 + _ConstShiftForVer300AndDown
                    ' Tunnel and natural-ventilation rows get the uppercased Setting text appended
                    ' to their name.
                    dg_table(i, 0) += " " & Language("Setting").ToString().ToUpper()
                    dg_table.AddData(TempToView(P_Set(i).Off, False), i, 2)
                    dg_table.AddData("", i, 3)
                Case 253 + _ConstShiftForVer300AndDown
                    dg_table(i, 0) += " " & Language("Setting").ToString().ToUpper()
                    dg_table.AddData(TempToView(P_Set(i).Off, False), i, 2)
                    dg_table.AddData("", i, 3)
                Case 1 To 8
                    dg_table.AddData(TempToView(P_Set(i).Off, False), i, 2)

                    dg_table.AddData("", i, 3)

                Case 9 To 16
                    dg_table.AddData(TempToView(P_Set(i).Off, False), i, 2)

                    dg_table.AddData("", i, 3)

                Case 17 To 39
                    dg_table.AddData(TempToView(P_Set(i).Off, False), i, 2)

                    dg_table.AddData("", i, 3)

                Case 41 To 63
                    dg_table.AddData(TempToView(P_Set(i).Off, False), i, 2)

                    dg_table.AddData("", i, 3)

                Case Else
                    dg_table.AddData(TempToView(P_Set(i).Off, False), i, 2)

                    ' The timer text is looked up by key, so Timer 3 shows the PP_Timers3 text.
                    If (P_Set(i).Timer <> 0) Then
                        dg_table.AddData(Language("PP_Timers" & CStr(P_Set(i).Timer)), i, 3)
                    Else
                        dg_table.AddData(Language("PP_Timers0"), i, 3)
                    End If


            End Select

        Next

        ' Snapshots the grid into help_array so that rejected edits can be restored.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version >= 1 Then
            UpdateStructVer1(dg_table, dg_display)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Writes the grid back into the records. Every temperature is stored as an offset from the set
    ''' temperature read from the grid, so changing the set temperature from 20 to 21 while a
    ''' relay's On stays at 22 stores an offset of 1.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        Dim stage_num As Integer
        Dim stage_temp As Relays
        Dim i As Integer
        Dim set_temp As Single

        ' The set-temperature row must be found first, because every other row's offset depends on
        ' it, whatever its sorted position.
        For i = 0 To m_intTableTotalRows - 1
            If CShort(Stage(i)) = 254 + _ConstShiftForVer300AndDown Then
                set_temp = CSng(dg_table.Item(i, 1))
                Exit For
            End If
        Next i

        stage_num = 1

        For i = 0 To m_intTableTotalRows - 1

            Dim stage_num_out As Integer
            stage_temp = Stage(i)
            ' Reverse conversion turns the grid relay code back into the timer_set index the row
            ' came from.
            stage_num_out = CShort(ReverseConvertRelayID(stage_temp))

            Select Case Stage(i)
                Case 252 + _ConstShiftForVer300AndDown
                    ' Tunnel and natural-ventilation values live in STD, and TransmitData sends
                    ' them after this table.
                    _STD.m_structSTD.Natural_On = DiffToTransmit(CSng(dg_table.Item(i, 1)) - set_temp)
                    _STD.m_structSTD.Natural_Off = DiffToTransmit(CSng(dg_table.Item(i, 2)) - set_temp)
                Case 253 + _ConstShiftForVer300AndDown
                    _STD.m_structSTD.Tunnel_On = DiffToTransmit(CSng(dg_table.Item(i, 1)) - set_temp)
                    _STD.m_structSTD.Tunnel_Off = DiffToTransmit(CSng(dg_table.Item(i, 2)) - set_temp)
                Case 254 + _ConstShiftForVer300AndDown
                    _STD.m_structSTD.Set_Temperature = TempToTransmit(CSng(dg_table.Item(i, 1)))

                Case 1 To 8, 9 To 16, 17 To 39, 41 To 63
                    ' Codes in these ranges are never 0, so the stored flag is 1.
                    If (CShort(Stage(i)) <> 0) Then
                        timer_set(stage_num_out).Stage = 1
                    Else
                        timer_set(stage_num_out).Stage = 0
                    End If

                    timer_set(stage_num_out).P_On = DiffToTransmit(CSng(dg_table.Item(i, 1)) - set_temp)
                    timer_set(stage_num_out).Off = DiffToTransmit(CSng(dg_table.Item(i, 2)) - set_temp)
                    ' These relay ranges have no timer column, so their timer is stored as 0.
                    timer_set(stage_num_out).Timer = 0

                Case Else
                    If (CShort(Stage(i)) <> 0) Then
                        timer_set(stage_num_out).Stage = 1
                    Else
                        timer_set(stage_num_out).Stage = 0
                    End If
                    timer_set(stage_num_out).P_On = DiffToTransmit(CSng(dg_table.Item(i, 1)) - set_temp)
                    timer_set(stage_num_out).Off = DiffToTransmit(CSng(dg_table.Item(i, 2)) - set_temp)
                    ' For other relays the timer comes from the drop-down cell of the display
                    ' grid.
                    timer_set(stage_num_out).Timer = CByte(dg_display.Item(i, 3))

            End Select

        Next i

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        If Table_Version >= 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Checks one edited cell against limits that depend on the row kind and column. Rejected
    ''' values are restored from help_array, and accepted ones are copied into it, so help_array
    ''' always holds the last accepted grid.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim lowermost As Object = 0
        Dim uppermost As Object = 0
        Dim value_test As Object
        Dim diff As Single

        value_test = dg_table(row_num, col_num)
        'if value_test is empty, then return the previous value
        If value_test.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        'No change for Timer colum
        If col_num = 3 Then
            Exit Sub
        End If

        'if value_test is not a number or is negative then return the previous value
        If Not Utilities.CheckMinus(value_test) Or Not IsNumeric(value_test) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Default range is 0 to 50 in display units, with a fixed lower bound of 32.9 when
        ' temp_unit is 1.
        If temp_unit = 1 Then
            lowermost = 32.9
        Else
            lowermost = TempToView(0, False)
        End If

        uppermost = TempToView(50, False)


        ' Minimum gap enforced between a row's On and Off values, converted to display units.
        diff = DiffToView(0.3F)

        Select Case P_Set(row_num).Stage
            ' For these relay ranges On must lie between 0.5 and the set temperature, and Off must
            ' be at least On plus the gap.
            Case 1 To 8, 9 To 16, 17 To 39, 41 To 63
                Select Case col_num
                    Case 2
                        uppermost = TempToView(50, False)
                        lowermost = CSng(dg_table(row_num, col_num - 1)) + diff
                    Case 1
                        uppermost = String.Format("{0:0.0}", m_intSetTemperature)
                        lowermost = TempToView(0.5F, False)
                End Select
            ' For all other rows, including tunnel and natural ventilation, Off must be at least
            ' the gap below On.
            Case Else
                Select Case col_num
                    Case 2
                        uppermost = CSng(dg_table(row_num, col_num - 1)) - diff
                        lowermost = TempToView(0.5F, False)
                    Case 1
                        uppermost = TempToView(50, False)
                        lowermost = TempToView(0.5F, False)
                End Select
        End Select


        If Utilities.CheckMinMaxValue(value_test, lowermost, uppermost) Then

            Select Case P_Set(row_num).Stage
                Case 1 To 8, 9 To 16, 17 To 39, 41 To 63
                    Select Case col_num
                        Case 1
                            ' An On value above the set temperature is refused with a message even
                            ' though it passed the range check.
                            If Val(dg_table(row_num, col_num)) > m_intSetTemperature Then
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                MessageBox.Show(CStr(Language("PB_Message1")))
                                Exit Sub
                            ElseIf Val(dg_table(row_num, col_num)) >= (Val(dg_table(row_num, 2)) - diff) Then
                                dg_table(row_num, 2) = (Val(dg_table(row_num, col_num)) + diff)
                                help_array(row_num, 2) = Val(dg_table(row_num, 2))
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                                Exit Sub
                            End If
                        Case 2
                            If Val(dg_table(row_num, col_num)) < (Val(dg_table(row_num, 1)) + diff) Then
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            End If
                    End Select
                Case Else
                    Select Case col_num
                        Case 1
                            ' Here Off is moved down instead: with On entered as 25 and Off at
                            ' 24.9, Off becomes 24.7 when the gap is 0.3.
                            If Val(dg_table(row_num, col_num)) <= (Val(dg_table(row_num, 2)) + diff) Then
                                dg_table(row_num, 2) = (Val(dg_table(row_num, col_num)) - diff)
                                help_array(row_num, 2) = Val(dg_table(row_num, 2))
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                                Exit Sub
                            End If
                        Case 2
                            If Val(dg_table(row_num, col_num)) > (Val(dg_table(row_num, 1)) - diff) Then
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            End If
                    End Select
            End Select

            ' Only values that pass every check reach this line and become the new restore point.
            help_array(row_num, col_num) = dg_table(row_num, col_num)

        Else
            ' Out-of-range values show the allowed limits and are then reverted.
            Utilities.ShowMinMaxMsg(CStr(Language("PB_Message5")), lowermost, uppermost)
            dg_table(row_num, col_num) = help_array(row_num, col_num)

        End If
    End Sub

End Class
