' Shows fan air capacities as a two-column grid of name and capacity. There is one row per fan
' relay in 41 to 72 found in the relay layout and, for table version 2, one per variable speed
' output 1 to 4 found among the analog outputs. SetRowsAndColsNum must run first: it builds the
' ordered lists that the grid fill and the write-back index by row, and it sets do_not_open when
' nothing qualifies. Capacities live in fixed arrays indexed by relay number minus 41 and output
' number minus 1, and CopyData moves these through the conversion buffer. In non-English units the
' grid shows stored values divided by 1.699, and edits are multiplied back.
Imports DalnoMex.Utilities
Imports DalnoMex
Imports System.Windows.Forms

Public Class FanAirCapacity
    Inherits SolnoLio.cPlatinumTable


    ''' <summary>
    ''' 32 slots, one per relay 41 to 72 at index relay − 41; CopyData converts all of them, whether
    ''' or not the relay is in the layout.
    ''' </summary>
    Private m_sngFanCapacity(31) As Single
    ''' <summary>
    ''' Relay numbers shown, in grid row order, appended by SetRowsAndColsNum.
    ''' </summary>
    Private m_enumFanRelays As New List(Of Relays)
    ''' <summary>
    ''' Variable speed outputs shown after the fan rows; filled only for version 2.
    ''' </summary>
    Private m_enumVarSpeed As New List(Of VARIABLE_SPEED)
    ''' <summary>
    ''' Four slots for outputs 1 to 4 at index output − 1; only version 2 transfers them.
    ''' </summary>
    Public m_sngVarSpeedCapacity(3) As Single
    ''' <summary>
    ''' Set when SetRowsAndColsNum finds no rows; the display then shows a message instead of the
    ''' grid.
    ''' </summary>
    Private do_not_open As Boolean = False


    Public Sub New()
        MyBase.New()

        m_intTableCommandID = 68

        _ShowColumnsHeader = True

        enable_send_to = True

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        ElseIf Table_Version = 2 Then
            ' Version 2 converts the same 32 fan values first and then the four variable speed
            ' values, so its start lines up with version 1.
            CopyDataVer2(data_direction)
        End If

    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim i As Integer
        Dim conv_offset As Integer = 1


        For i = 0 To m_sngFanCapacity.Length - 1
            ElementConverter(conv_buf, m_sngFanCapacity(i), data_direction, conv_offset, IsBigEndian)
        Next
    End Sub
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Dim i As Integer
        Dim conv_offset As Integer = 1

        For i = 0 To m_sngFanCapacity.Length - 1
            ElementConverter(conv_buf, m_sngFanCapacity(i), data_direction, conv_offset, IsBigEndian)
        Next

        For i = 0 To m_sngVarSpeedCapacity.Length - 1
            ElementConverter(conv_buf, m_sngVarSpeedCapacity(i), data_direction, conv_offset, IsBigEndian)
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Both versions share one grid layout; a version below 1 returns False.
        If Table_Version >= 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        Dim localDoNotOpen = do_not_open
        If localDoNotOpen = True Then
            MessageBox.Show(Language.Item("PPE_Massage_Levels1") + vbCrLf + Language.Item("PPE_Massage_Levels2") + vbCrLf + Language.Item("PPE_Massage_Levels3"), m_strTableCaption)
            ' Returning False keeps the empty table from being shown.
            Return False
        End If
        dg_display.CaptionText = m_strTableCaption
        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PPE_Fan_Air_Capacity").ToString

        If capacity_unit = CapcityUnits.English Then
            dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PPE_Fan_Air_Combo0").ToString
        Else
            dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PPE_Fan_Air_Combo1").ToString
        End If

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Capacities show as whole numbers, so a stored 1000 in the other unit (1000 / 1.699)
        ' appears as 589.
        dg_display.ColumnFormat(1) = "{0:0}"
        Return True

    End Function
    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version >= 1 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 0
            Dim i As Integer
            For i = 41 To 56
                ' Array.Exists passes only the element to FindItemInArray, so the number searched
                ' for is placed in SearchedValue before each call. Relays are appended in
                ' ascending order, and this fixes the row order.
                SearchedValue = i
                If Array.Exists(Of Object)(_RelaysLayout, AddressOf FindItemInArray) Then
                    m_intTableTotalRows += 1
                    m_enumFanRelays.Add(CType(i, Relays))
                End If
            Next
            ' Together with the loop above, this covers relays 41 to 72, the same span as
            ' m_sngFanCapacity.
            For i = 57 To 72
                SearchedValue = i
                If Array.Exists(Of Object)(_RelaysLayout, AddressOf FindItemInArray) Then
                    m_intTableTotalRows += 1
                    m_enumFanRelays.Add(CType(i, Relays))
                End If
            Next
            If Table_Version = 2 Then
                For i = 1 To 4
                    SearchedValue = i
                    If Array.Exists(Of Object)(m_arrayAnalogOutputs, AddressOf FindItemInArray) Then
                        m_intTableTotalRows += 1
                        m_enumVarSpeed.Add(CType(i, VARIABLE_SPEED))
                    End If
                Next
            End If
            ' The count stays 0 only when no relay and no output qualified; DisplayDataGridVer1
            ' then refuses to open.
            If m_intTableTotalRows = 0 Then
                do_not_open = True
            End If
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        ElseIf Table_Version = 2 Then
            UpdateDataGridVer2(dg_table)
        End If

    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim row As Integer
        For row = 0 To m_intTableTotalRows - 1

            dg_table(row, 0) = GetRelayLanguageString(m_enumFanRelays(row))
            If capacity_unit = CapcityUnits.English Then
                ' Relay number minus 41 picks the slot; for example, relay 57 reads
                ' m_sngFanCapacity(16).
                dg_table(row, 1) = m_sngFanCapacity(CInt((m_enumFanRelays(row) - 40) - 1))
            Else
                ' The other unit shows the stored value divided by 1.699, so a stored 1699 shows
                ' as 1000; UpdateStructVer1 multiplies back.
                dg_table(row, 1) = m_sngFanCapacity(CInt((m_enumFanRelays(row) - 40) - 1)) / (1.699)
            End If
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        Dim row As Integer
        Dim i As Integer
        ' i starts at 0 and keeps counting across both loops, so the output rows follow straight
        ' after the fan rows.
        For row = 0 To m_enumFanRelays.Count - 1

            dg_table(i, 0) = GetRelayLanguageString(m_enumFanRelays(row))
            If capacity_unit = CapcityUnits.English Then
                dg_table(i, 1) = m_sngFanCapacity(CInt((m_enumFanRelays(row) - 40) - 1))
            Else
                dg_table(i, 1) = m_sngFanCapacity(CInt((m_enumFanRelays(row) - 40) - 1)) / (1.699)
            End If
            i += 1
        Next
        For row = 0 To m_enumVarSpeed.Count - 1

            ' The label key is the prefix plus the output number; for example, output 3 reads
            ' PPE_Install_Analog_Out_Combo3.
            dg_table(i, 0) = Language("PPE_Install_Analog_Out_Combo" & CInt(m_enumVarSpeed(row)))
            If capacity_unit = CapcityUnits.English Then
                dg_table(i, 1) = m_sngVarSpeedCapacity(CInt((m_enumVarSpeed(row) - 1)))
            Else
                dg_table(i, 1) = m_sngVarSpeedCapacity(CInt((m_enumVarSpeed(row) - 1))) / (1.699)
            End If
            i += 1
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        ElseIf Table_Version = 2 Then
            UpdateStructVer2(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim i As Integer
        ' In version 1 the row count equals the number of fan relays, so row i maps to
        ' m_enumFanRelays(i).
        For i = 0 To m_intTableTotalRows - 1
            If capacity_unit = CapcityUnits.English Then
                m_sngFanCapacity(CInt((m_enumFanRelays(i) - 40) - 1)) = dg_table(i, 1)
            Else
                m_sngFanCapacity(CInt((m_enumFanRelays(i) - 40) - 1)) = CSng(dg_table(i, 1)) * (1.699)
            End If
        Next
    End Sub
    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim row As Integer
        Dim i As Integer
        ' row walks the grid while the loops walk the lists, and it carries on into the second
        ' loop in the same order UpdateDataGridVer2 used. For example, with three fan relays and
        ' outputs 2 and 4, grid rows 3 and 4 go to m_sngVarSpeedCapacity(1) and (3).
        For i = 0 To m_enumFanRelays.Count - 1
            If capacity_unit = CapcityUnits.English Then
                m_sngFanCapacity(CInt((m_enumFanRelays(row) - 40) - 1)) = dg_table(row, 1)
            Else
                m_sngFanCapacity(CInt((m_enumFanRelays(row) - 40) - 1)) = CSng(dg_table(row, 1)) * (1.699)
            End If
            row += 1
        Next
        For i = 0 To m_enumVarSpeed.Count - 1
            If capacity_unit = CapcityUnits.English Then
                m_sngVarSpeedCapacity(CInt(m_enumVarSpeed(i) - 1)) = dg_table(row, 1)
            Else
                m_sngVarSpeedCapacity(CInt(m_enumVarSpeed(i) - 1)) = CSng(dg_table(row, 1)) * (1.699)
            End If
            row += 1
        Next

    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        If Table_Version >= 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        Else

        End If
    End Sub
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim intMin As Object = 0
        Dim intMax As Object = 0


        ' Validate Number
        Dim strTempCheckNum As Object = dg_table(row_num, col_num)
        If strTempCheckNum.ToString = "" Then
            GoTo WrongValue
        End If
        ' Empty, non-numeric or minus-failing input reverts to the last accepted help_array value
        ' without a message.
        If Not CheckMinus(strTempCheckNum) Or Not IsNumeric(strTempCheckNum) Then
WrongValue:
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' The range applies to the value as typed, so in non-English units it bounds the
        ' displayed, divided value.
        intMax = 999999
        intMin = 0

        ' Validate change
        If Not CheckMinMaxValue(strTempCheckNum, intMin, intMax) Then
            ShowMinMaxMsg(Language.Item("PPE_Message3"), intMin, intMax)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Becomes the fallback for later reverts of this cell.
        help_array(row_num, col_num) = strTempCheckNum
        Exit Sub

    End Sub
    ''' <summary>
    ''' Takes a relay number 41 to 72 and returns its stored capacity without the 1.699 division.
    ''' CInt rounds it to the nearest integer, with ties going to even.
    ''' </summary>
    Default Public ReadOnly Property AirCap(ByVal relay_number As Integer) As Integer
        Get
            Return CInt(m_sngFanCapacity(relay_number - 41))
        End Get
    End Property

End Class
