' Holds four controller tables and a system-parameter structure, each table moving its values
' between a raw buffer (conv_buf), an in-memory struct or array, and a data grid. Every table
' follows the same pattern. SetRowsAndColsNum fixes the grid size, and PrepareGridForDisplay sets
' headers and formats. CopyData walks the fields in a fixed order through
' Utilities.ElementConverterA. ConvertDataFromStructureToDataTable fills the grid and then calls
' UpdateHelpArray. ValueValidation checks one edited cell and puts back the last accepted value
' from help_array when the entry is rejected. UpdateStruct writes the grid back into the struct.
Imports System.Drawing
Imports System.Windows.Forms
Imports DalnoMex
Imports Ralsator.modConsts

''' <summary>
''' Nipple Flush, At the end of the feeding time a valve will open and fresh nipple water will flush for several minutes of time
''' </summary>
Partial Public Class NippleFlush
    Inherits SolnoLio.cTable

    ''CLASS MANIFEST -------------------------------------------------------------------------------------------
    Private nipple_flush As NippleFlush_Struct

    ''' <summary>
    ''' Status labels in the order Stop, Auto, Manual, so a label's position equals the Status
    ''' number stored for a row. The list is filled only in InitializeTable, so the grid methods
    ''' that index it depend on that call having run first.
    ''' </summary>
    Private m_listStrCombo As New List(Of String)
    ''End Of CLASS MANIFEST -------------------------------------------------------------------------------------

    Public Sub New()
        Me.m_intTableCommandID = 139

        ' :PARAMETERS UPDATE:
        Me._ShowColumnsHeader = True

        ' The struct is initialized in the constructor, before any copy or grid method reads its
        ' From_T, On_T or Status arrays.
        Me.nipple_flush.Initialize()

        Me._ShowColumnsHeader = True

        Me.enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The order here maps status 0, 1 and 2 to their labels. Each call to InitializeTable
        ' appends three more entries, but the first three positions stay the same.
        m_listStrCombo.AddRange({Language("PP_Stop"), Language("PP_Auto"), Language("PP_Manual")})

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only VER7 is handled. For any other version, no bytes are read or written.
        Select Case Table_Version
            Case TableVersion.VER7
                Me.CopyDataVer7(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer7(ByVal data_direction As DataDirection)
        ' One running index is shared by all three loops, so the buffer is laid out field by
        ' field: 20 start times, then 20 on-times, then 20 statuses. Reordering the loops changes
        ' that layout.
        Dim ind As Integer = 1
        For i1 As Integer = 0 To 19
            Utilities.ElementConverterA(Me.conv_buf, nipple_flush.From_T(i1), data_direction, ind)
        Next
        For i1 As Integer = 0 To 19
            Utilities.ElementConverterA(Me.conv_buf, nipple_flush.On_T(i1), data_direction, ind)
        Next
        For i1 As Integer = 0 To 19
            Utilities.ElementConverterA(Me.conv_buf, nipple_flush.Status(i1), data_direction, ind)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' For a version other than VER7, no Return is reached and VB returns the default False.
        Select Case Table_Version
            Case TableVersion.VER7
                Return Me.DisplayDataGridVer7(dg_display)
        End Select
    End Function

    Private Function DisplayDataGridVer7(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Byte
        ' This relies on SetRowsAndColsNum having set the column count (3 for VER7). Otherwise the
        ' loop covers no columns.
        For i = 0 To Me.m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter

        Next

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_StartTime")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_OnTimeMinute")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Status")

        ' The status column is turned into a combo so that only the three labels from
        ' m_listStrCombo can be chosen. This is why validation skips column 2.
        dg_display.ColumnPresentation(2) = New DataGridViewComboBoxCell

        ' For each of the 20 rows, the three labels are passed to the status column's combo list
        ' in Stop, Auto, Manual order.
        For inner_cou As Byte = 0 To Me.m_intTableTotalRows - 1
            dg_display.ComboCellList(inner_cou, 2) = Me.m_listStrCombo(0)
            dg_display.ComboCellList(inner_cou, 2) = Me.m_listStrCombo(1)
            dg_display.ComboCellList(inner_cou, 2) = Me.m_listStrCombo(2)
        Next

        dg_display.ColumnFormat(0) = "{0:00:00}" 'Format the cell content to be in TIME format (HH:MM)
        dg_display.ColumnFormat(1) = "{0:0}" 'Format the cell content to be in 0 digits after the point (0)

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case TableVersion.VER7
                ' 20 rows match the 20-entry From_T, On_T and Status arrays, and 3 columns hold
                ' start time, minutes on and status.
                Me.m_intTableTotalColumns = 3
                Me.m_intTableTotalRows = 20
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case TableVersion.VER7
                Me.UpdateDataGridVer7(dg_table)
        End Select
    End Sub

    Private Sub UpdateDataGridVer7(ByRef dg_table As datagridTable)
        Dim i1 As Integer ' Counter for the loops

        ' Each row has its own Try, so a failure on one row does not stop the rows after it from
        ' being filled.
        For i1 = 0 To Me.m_intTableTotalRows - 1
            Try
                ' From_T is stored as a number and shown as time text. UpdateStructVer7 converts
                ' it back with FromTimeToNum.
                dg_table(i1, 0, -1) = Utilities.FromNumToTime(nipple_flush.From_T(i1))
                dg_table(i1, 1, -1) = nipple_flush.On_T(i1)
                ' Status is used as a position in m_listStrCombo. A value above 2 throws here, the
                ' exception is swallowed, and that row's status cell is left as it was.
                dg_table(i1, 2, -1) = m_listStrCombo(nipple_flush.Status(i1))

            Catch ex As Exception
            End Try
        Next i1

        ' Snapshots the grid into help_array. ValueValidationVer7 restores rejected entries from
        ' this snapshot.
        Me.UpdateHelpArray(dg_table)
        Exit Sub
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case TableVersion.VER7
                Me.UpdateStructVer7(dg_table, dg_display)
        End Select
    End Sub

    Private Sub UpdateStructVer7(dg_table As datagridTable, dg_display As datagridDisplay)
        Dim i1 As Integer ' Counter for the loops

        For i1 = 0 To Me.m_intTableTotalRows - 1
            ' Reverses FromNumToTime, so the time text is turned back into the stored number.
            nipple_flush.From_T(i1) = Utilities.FromTimeToNum(dg_table(i1, 0, -1))
            nipple_flush.On_T(i1) = dg_table(i1, 1, -1)
            ' The status is read from dg_display, not from dg_table, so the stored number is
            ' whatever the display's indexer yields for the combo cell.
            nipple_flush.Status(i1) = dg_display(i1, 2)

        Next i1
        Exit Sub
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case TableVersion.VER7
                Me.ValueValidationVer7(row_num, col_num, dg_table)
        End Select
    End Sub

    ''' <summary>
    ''' Column 0 is the start time (HH:MM), column 1 the minutes on (a byte, 0 to 255) and column 2
    ''' the status combo. A rejected entry gives back the last accepted value.
    ''' </summary>
    Private Sub ValueValidationVer7(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim value As Object = dg_table(row_num, col_num, -1)
        ' The status combo cannot hold free text, so column 2 is not checked.
        If col_num = 2 Then Exit Sub
        ' A cleared cell is not accepted. It gets the last accepted value back from help_array.
        If value.ToString = "" Then
            dg_table(row_num, col_num, -1) = Me.help_array(row_num, col_num)
            Exit Sub
        End If
        If col_num = 0 Then
            ' An accepted time becomes the new last-good value. A time rejected by IsTimeOfDay is
            ' replaced with the previous one, without a message.
            If IsTimeOfDay(value) Then
                Me.help_array(row_num, col_num) = value
            Else
                dg_table(row_num, col_num, -1) = Me.help_array(row_num, col_num)
            End If
            Exit Sub
        End If
        ' An entry failing CheckMinus or not numeric is restored silently, with no range message.
        If Utilities.CheckMinus(value) = False Or IsNumeric(value) = False Then
            dg_table(row_num, col_num, -1) = Me.help_array(row_num, col_num)
        ElseIf Utilities.CheckMinMaxValue(value, 0, 255) = False Then
            Utilities.ShowMinMaxMsg(Language("PB_Message5"), 0, 255)
            dg_table(row_num, col_num, -1) = Me.help_array(row_num, col_num)
        Else
            Me.help_array(row_num, col_num) = value
        End If
    End Sub

End Class

''' <summary>
''' Keeps up to eight text entries in a fixed 8 by 18 byte array: 17 character bytes plus a final
''' zero byte per row. Table versions 1, 2 and 3 show 8, 4 and 2 rows, but the whole array is always
''' copied.
''' </summary>
Public Class GoldPlug
    Inherits SolnoLio.cTable

    ''CLASS MANIFEST -------------------------------------------------------------------------------------------
    Private gold_plug(7, 17) As Byte
    ''End Of CLASS MANIFEST -------------------------------------------------------------------------------------

    Public Sub New()

        Me.m_intTableCommandID = 70

        ' :PARAMETERS UPDATE:
        Me._ShowColumnsHeader = True
        Me.m_strTableName = ""

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Every version from 1 upward copies all 144 bytes row by row (row 0 bytes 0 to 17, then
        ' row 1, and so on), whatever number of rows is shown.
        If Me.Table_Version >= 1 Then
            Me.CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim ind As Integer = 1
        For i1 As Integer = 0 To 7
            For i2 As Integer = 0 To 17
                Utilities.ElementConverterA(Me.conv_buf, Me.gold_plug(i1, i2), data_direction, ind)
            Next
        Next
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' There is no version switch here, so all versions get the same two headers and alignment.
        Return Me.DisplayDataGridVer1(dg_display)
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Num")
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Interface")
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        ' The column count is always 2. A version other than 1, 2 or 3 leaves the row count
        ' unchanged.
        Me.m_intTableTotalColumns = 2

        If Me.Table_Version = TableVersion.VER1 Then
            Me.m_intTableTotalRows = 8
        ElseIf Me.Table_Version = 2 Then
            Me.m_intTableTotalRows = 4
        ElseIf Me.Table_Version = 3 Then
            Me.m_intTableTotalRows = 2
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        ElseIf Me.Table_Version = 2 Then
            UpdateDataGridVer2(dg_table)
        ElseIf Me.Table_Version = 3 Then
            UpdateDataGridVer3(dg_table)
        End If
    End Sub

    'This subroutine updates the DataGridView on the right side of the screen - TABLE Version 1
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim c1 As Integer ' Counter for the gold plugs
        Dim c2 As Integer ' Counter for the characters in the gold plug
        Dim g_p(7) As String

        ' Column 0 shows a one-based row number, for example 1 to 8 in version 1.
        For c1 = 0 To Me.m_intTableTotalRows - 1
            dg_table(c1, 0, -1) = c1 + 1
        Next

        For c1 = 0 To 7
            g_p(c1) = ""
            ' Only bytes 0 to 16 are read, since byte 17 is the zero terminator written by
            ' UpdateStruct. Zero bytes are skipped rather than turned into characters.
            For c2 = 0 To 16
                'To avoid crashing on unknown character we need to check if this character
                If (gold_plug(c1, c2) > 0) Then
                    g_p(c1) &= (Chr(gold_plug(c1, c2)))
                End If
            Next c2
        Next

        For c1 = 0 To Me.m_intTableTotalRows - 1
            ' Trim removes the space padding added on write. For example, "AB" is stored as A, B,
            ' fifteen bytes of 32 and a 0, and comes back as "AB".
            dg_table(c1, 1, -1) = Trim(g_p(c1))
        Next

        Me.UpdateHelpArray(dg_table)

    End Sub 'UpdateDataGridVer1

    'This subroutine updates the DataGridView on the right side of the screen - TABLE Version 2
    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        Dim c1 As Integer ' Counter for the gold plugs
        Dim c2 As Integer ' Counter for the characters in the gold plug
        Dim g_p(3) As String

        For c1 = 0 To Me.m_intTableTotalRows - 1
            dg_table(c1, 0, -1) = c1 + 1
        Next

        For c1 = 0 To 3
            g_p(c1) = ""
            For c2 = 0 To 16
                'To avoid crashing on unknown character we need to check if this character
                If (gold_plug(c1, c2) > 0) Then
                    g_p(c1) &= (Chr(gold_plug(c1, c2)))
                End If
            Next c2
        Next

        For c1 = 0 To Me.m_intTableTotalRows - 1
            dg_table(c1, 1, -1) = Trim(g_p(c1))
        Next

        Me.UpdateHelpArray(dg_table)

    End Sub 'UpdateDataGridVer2

    'This subroutine updates the DataGridView on the right side of the screen - TABLE Version 3
    Private Sub UpdateDataGridVer3(ByRef dg_table As datagridTable)
        Dim c1 As Integer ' Counter for the gold plugs
        Dim c2 As Integer ' Counter for the characters in the gold plug
        ' The array has four slots, but only the first two are filled, matching the two rows of
        ' version 3.
        Dim g_p(3) As String

        For c1 = 0 To Me.m_intTableTotalRows - 1
            dg_table(c1, 0, -1) = c1 + 1
        Next

        For c1 = 0 To 1
            g_p(c1) = ""
            For c2 = 0 To 16
                'To avoid crashing on unknown character we need to check if this character
                If (gold_plug(c1, c2) > 0) Then
                    g_p(c1) &= (Chr(gold_plug(c1, c2)))
                End If
            Next c2
        Next

        For c1 = 0 To Me.m_intTableTotalRows - 1
            dg_table(c1, 1, -1) = Trim(g_p(c1))
        Next

        Me.UpdateHelpArray(dg_table)

    End Sub 'UpdateDataGridVer3

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Me.Table_Version = 1 Then
            Me.UpdateStructVer1(dg_table, dg_display)
        ElseIf Me.Table_Version = 2 Then
            Me.UpdateStructVer2(dg_table, dg_display)
        ElseIf Me.Table_Version = 3 Then
            UpdateStructVer3(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer1(dg_table As datagridTable, dg_display As datagridDisplay)
        Dim c1 As Integer ' Counter for the gold plugs
        Dim c2 As Integer ' Counter for the characters in the gold plug

        For c1 = 0 To 7
            For c2 = 0 To 17
                ' Position 17 of every written row is forced to 0, the terminator the grid-reading
                ' methods never read.
                If (c2 = 17) Then
                    Me.gold_plug(c1, c2) = 0
                Else
                    ' Mid past the end of the text returns "", so a short entry is padded with 32
                    ' (space) up to 17 characters. Characters after the 17th are never read.
                    If (Mid(dg_table(c1, 1, -1), c2 + 1, 1) = "") Then
                        Me.gold_plug(c1, c2) = 32
                    Else
                        ' Asc stores the character's code. For example, "AB" gives 65 and 66 in
                        ' positions 0 and 1.
                        Me.gold_plug(c1, c2) = Asc(Mid(dg_table(c1, 1, -1), c2 + 1, 1))
                    End If
                End If
            Next c2
        Next c1

    End Sub

    Private Sub UpdateStructVer2(dg_table As datagridTable, dg_display As datagridDisplay)
        Dim c1 As Integer ' Counter for the gold plugs
        Dim c2 As Integer ' Counter for the characters in the gold plug

        ' Only rows 0 to 3 are rewritten. Rows 4 to 7 keep their previous bytes and are still
        ' copied out by CopyDataVer1.
        For c1 = 0 To 3
            For c2 = 0 To 17
                If (c2 = 17) Then
                    Me.gold_plug(c1, c2) = 0
                Else
                    If (Mid(dg_table(c1, 1, -1), c2 + 1, 1) = "") Then
                        Me.gold_plug(c1, c2) = 32
                    Else
                        Me.gold_plug(c1, c2) = Asc(Mid(dg_table(c1, 1, -1), c2 + 1, 1))
                    End If
                End If
            Next c2
        Next c1
    End Sub

    Private Sub UpdateStructVer3(dg_table As datagridTable, dg_display As datagridDisplay)
        Dim c1 As Integer ' Counter for the gold plugs
        Dim c2 As Integer ' Counter for the characters in the gold plug

        ' Only rows 0 and 1 are rewritten. Rows 2 to 7 keep their previous bytes and are still
        ' part of the copied buffer.
        For c1 = 0 To 1
            For c2 = 0 To 17
                If (c2 = 17) Then
                    Me.gold_plug(c1, c2) = 0
                Else
                    If (Mid(dg_table(c1, 1, -1), c2 + 1, 1) = "") Then
                        Me.gold_plug(c1, c2) = 32
                    Else
                        Me.gold_plug(c1, c2) = Asc(Mid(dg_table(c1, 1, -1), c2 + 1, 1))
                    End If
                End If
            Next c2
        Next c1
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        If Me.Table_Version >= 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    Private Sub ValueValidationVer1(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

End Class

''' <summary>
''' Feeder and drinkers
''' </summary>
Public Class FeederAndDrinkers
    Inherits SolnoLio.cPlatinumTable
    ''CLASS MANIFEST -------------------------------------------------------------------------------------------
    Const ARRAY_SIZE As Integer = 10 'Can be read from SV file
    ''' <summary>
    ''' Ten records, one per grid row. ARRAY_SIZE is also the multiplier UpdateStructVer7 uses to
    ''' turn grid lengths back into stored tenths.
    ''' </summary>
    Private feeder_drinkers(ARRAY_SIZE - 1) As FeederAndDrinkers_Struct

    ''' <summary>
    ''' Set by SetRowsAndColsNum when both feeder window relays exist. When set, column 1 is the
    ''' feeder position column.
    ''' </summary>
    Private feeder_position As Boolean
    ''' <summary>
    ''' Set when both feed line relays exist. This adds a feed line length column after the optional
    ''' feeder position column.
    ''' </summary>
    Private feeder_line As Boolean
    ''' <summary>
    ''' Set when both drink line relays exist. This adds the last optional column, the drinker line
    ''' length.
    ''' </summary>
    Private drinker_line As Boolean
    ''' <summary>
    ''' True when none of the three relay pairs exists. In that case DisplayDataGridVer7 shows a
    ''' message instead of opening the grid.
    ''' </summary>
    Private do_not_open As Boolean


    ''End Of CLASS MANIFEST -------------------------------------------------------------------------------------

    Public Sub New()
        Me.m_intTableCommandID = 137

        Me._ShowColumnsHeader = True

        Me.feeder_position = False
        Me.feeder_line = False
        Me.drinker_line = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Table_Version
            Case TableVersion.VER7
                Me.CopyDataVer7(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer7(ByVal data_direction As DataDirection)
        ' Each record is copied as a unit in the order day, feeder, dummy, drinker, feed_line.
        ' dummy is copied but never shown, so it goes back out as it was read.
        Dim ind As Integer = 1
        For i As Integer = 0 To ARRAY_SIZE - 1
            Utilities.ElementConverterA(Me.conv_buf, Me.feeder_drinkers(i).day, data_direction, ind)
            Utilities.ElementConverterA(Me.conv_buf, Me.feeder_drinkers(i).feeder, data_direction, ind)
            Utilities.ElementConverterA(Me.conv_buf, Me.feeder_drinkers(i).dummy, data_direction, ind)
            Utilities.ElementConverterA(Me.conv_buf, Me.feeder_drinkers(i).drinker, data_direction, ind)
            Utilities.ElementConverterA(Me.conv_buf, Me.feeder_drinkers(i).feed_line, data_direction, ind)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case TableVersion.VER7
                Return Me.DisplayDataGridVer7(dg_display)
        End Select
    End Function


    Private Function DisplayDataGridVer7(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        ' No relay pair was found by SetRowsAndColsNum. The user is told why, and False is
        ' returned so no grid is prepared.
        If Me.do_not_open = True Then
            MessageBox.Show(Language("Feeder_Drinker_Relay_Define_Msg"), Language(Me.m_strTableName), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If


        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")

        ' i tracks the next free column. The fixed order (feeder position, feed line, drinker
        ' line) is the same one UpdateDataGridVer7, UpdateStructVer7 and ValueValidationVer7
        ' assume.
        i = 1
        If Me.feeder_position = True Then
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Feeder_And_Drinkers0")
            i += 1
        End If

        If Me.feeder_line = True Then
            ' LengthUnit 0 selects headers 3 and 4 for the line columns. Any other unit selects
            ' headers 1 and 2.
            If Me.LengthUnit = 0 Then
                dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Feeder_And_Drinkers3")
            Else
                dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Feeder_And_Drinkers1")
            End If
            i += 1
        End If

        If Me.drinker_line = True Then
            If Me.LengthUnit = 0 Then
                dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Feeder_And_Drinkers4")
            Else
                dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Feeder_And_Drinkers2")
            End If
            i += 1
        End If

        ' The format is chosen by matching header text. Day and feeder position show whole
        ' numbers, and the line lengths show one decimal, matching their storage in tenths.
        For i = 0 To Me.m_intTableTotalColumns - 1

            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter

            ' Set the table to display 1 digit after the decimal point
            If dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Day") _
                    Or dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Feeder_And_Drinkers0") Then
                dg_display.ColumnFormat(i) = "{0:0}"
            Else
                dg_display.ColumnFormat(i) = "{0:0.0}"
            End If

        Next

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        Select Case Table_Version
            Case TableVersion.VER7
                Me.m_intTableTotalRows = ARRAY_SIZE
                ' Counting starts at zero, and each complete relay pair found below adds one
                ' column.
                Me.m_intTableTotalColumns = 0

                ' FindItemInArray is the predicate for Array.Exists and matches against
                ' Utilities.SearchedValue. That value must be assigned before each search, as done
                ' for every relay here.
                Utilities.SearchedValue = Relays.FEEDER_WIN_OP
                Dim found1 = (Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray))

                Utilities.SearchedValue = Relays.FEEDER_WIN_CL
                ' Both relays of a pair must be present. Having only one of the two does not add
                ' the column.
                found1 = found1 And (Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray))

                If found1 Then
                    Me.m_intTableTotalColumns += 1
                    Me.feeder_position = True
                End If


                Utilities.SearchedValue = Relays.FEED_LINE_UP
                found1 = (Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray))

                Utilities.SearchedValue = Relays.FEED_LINE_DN
                found1 = found1 And (Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray))

                If found1 Then
                    Me.m_intTableTotalColumns += 1
                    Me.feeder_line = True
                End If

                Utilities.SearchedValue = Relays.DRINK_LINE_UP
                found1 = (Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray))

                Utilities.SearchedValue = Relays.DRINK_LINE_DN
                found1 = found1 And (Array.Exists(Of Object)(Me._RelaysLayout, AddressOf Utilities.FindItemInArray))

                If found1 Then
                    Me.m_intTableTotalColumns += 1
                    Me.drinker_line = True
                End If

                ' The Day column is added once any optional column exists. For example, only the
                ' feed line pair gives 1 + 1 = 2 columns. No pair gives a single column, and
                ' do_not_open is set.
                If Me.m_intTableTotalColumns > 0 Then
                    Me.m_intTableTotalColumns += 1
                    Me.do_not_open = False
                Else
                    Me.m_intTableTotalColumns = 1
                    Me.do_not_open = True
                End If

        End Select

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case TableVersion.VER7
                Me.UpdateDataGridVer7(dg_table)
        End Select
    End Sub

    Private Sub UpdateDataGridVer7(ByRef dg_table As datagridTable)
        Dim i As Integer ' Counter for the feeder and drinkers
        Dim ind As Integer

        For i = 0 To ARRAY_SIZE - 1

            ' The column index restarts at 1 on each row, so the optional columns land where
            ' DisplayDataGridVer7 put their headers.
            ind = 1
            dg_table(i, 0, -1) = feeder_drinkers(i).day
            If Me.feeder_position = True Then
                dg_table(i, ind, -1) = feeder_drinkers(i).feeder
                ind += 1
            End If

            If Me.feeder_line = True Then
                ' Lengths are stored in tenths. For example, a stored 125 shows as 12.5.
                dg_table(i, ind, -1) = feeder_drinkers(i).feed_line / 10
                ind += 1
            End If

            If Me.drinker_line = True Then
                ' The drinker length is stored in tenths as well. It is always the last column
                ' when present, so the index is not advanced.
                dg_table(i, ind, -1) = feeder_drinkers(i).drinker / 10
            End If
        Next

        Me.UpdateHelpArray(dg_table)
        Exit Sub
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case TableVersion.VER7
                Me.UpdateStructVer7(dg_table, dg_display)
        End Select
    End Sub

    Private Sub UpdateStructVer7(dg_table As datagridTable, dg_display As datagridDisplay)
        Dim i, ind As Integer ' Counters for the rows and columns

        For i = 0 To Me.m_intTableTotalRows - 1
            Me.feeder_drinkers(i).day = dg_table(i, 0, -1)
            ind = 1
            If Me.feeder_position = True Then
                Me.feeder_drinkers(i).feeder = dg_table(i, ind, -1)
                ind += 1
            End If

            If Me.feeder_line = True Then
                ' Multiplying by ARRAY_SIZE (10) reverses the division by 10 on display. For
                ' example, 12.5 is stored as 125.
                Me.feeder_drinkers(i).feed_line = dg_table(i, ind, -1) * ARRAY_SIZE
                ind += 1
            End If

            If Me.drinker_line = True Then
                Me.feeder_drinkers(i).drinker = dg_table(i, ind, -1) * ARRAY_SIZE
            End If
        Next i

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case TableVersion.VER7
                Me.ValueValidationVer7(row_num, col_num, dg_table)
        End Select
    End Sub

    Private Sub ValueValidationVer7(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0

        Dim value As Object = dg_table(row_num, col_num, -1)

        ' A cleared cell gets back the last accepted value from help_array.
        If value.ToString = "" Then
            dg_table(row_num, col_num, -1) = Me.help_array(row_num, col_num)
            Exit Sub
        End If

        'We have to check if the value is a negative one. Since all the values on that table must be positive
        'We will behave like such.
        If Utilities.CheckMinus(value) = False Or IsNumeric(value) = False Then
            dg_table(row_num, col_num, -1) = Me.help_array(row_num, col_num)
            Exit Sub
        End If

        ' What a column means depends on the relay flags. Column 1 is the feeder position only
        ' when feeder_position is set. Otherwise it is a line length, which is why the limit there
        ' changes from 100 to 999.9.
        Select Case col_num
            Case 0 'Day
                min_value = 0
                max_value = 999
                Exit Select
            Case 1 'Feeder
                If Me.feeder_position = True Then
                    min_value = 0
                    max_value = 100
                    Exit Select
                Else
                    min_value = 0
                    max_value = 999.9
                    Exit Select
                End If
            ' Columns 2 and 3 can only be line lengths, so they share the 0 to 999.9 limit.
            Case 2
                min_value = 0
                max_value = 999.9
                Exit Select
            Case 3
                min_value = 0
                max_value = 999.9
                Exit Select
        End Select

        'Check if the value is betwwen the min and max
        If Utilities.CheckMinMaxValue(value, min_value, max_value) = False Then
            ' For example, with feeder position present, 150 entered in column 1 shows the message
            ' with 0 and 100 and is then replaced by the previous value.
            Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
            dg_table(row_num, col_num, -1) = Me.help_array(row_num, col_num)
        Else
            ' An accepted entry becomes the value restored by later rejected edits of this cell.
            Me.help_array(row_num, col_num) = value
        End If
    End Sub

End Class

''' <summary>
''' Groups the system parameter sub-structures. Pressure and Curtains are typed Object so that init
''' can choose which structure they hold based on the table version. init must run before either is
''' used, or both are Nothing.
''' </summary>
Public Structure SystemParameters_Struct
    Public Temp_Curve As Sys_TempCurve_Struct
    Public Rad_Heat As Sys_RadiantHeaters_Struct
    Public Vent_Level As Sys_VentLevels_Struct
    Public Stir_Fan As Sys_StirFan_Struct
    ''' <summary>
    ''' Holds one of three static pressure structures chosen in init. Code reading it must cast to
    ''' the type that matches the version passed to init.
    ''' </summary>
    Public Pressure As Object
    Public Cool_Pad As Sys_CoolPad_Struct
    Public Foggers As Sys_Foggers_Struct
    Public Humidity As Sys_Humidity_struct
    Public Min_Max_Level As Sys_MinMaxLevel_Struct
    ''' <summary>
    ''' Holds the basic curtains structure, or the Ver7 structure from VER11 on, as chosen in init.
    ''' </summary>
    Public Curtains As Object
    Public Light As Sys_Light_Struct
    Public ActiveSilo As Byte '=1 Active silo #1, =2 Active silo #2
    Public Emergency As Sys_EmergencySet_Struct
    Public AlarmMode As Byte '=0 NO ACTION, =1 EMERGENY TUNNEL
    Public Min_Vent As Sys_MinVent_Struct

    Public Sub init(ByVal ver As TableVersion)
        ' This default stays for every version below VER11. It is replaced only in the VER11
        ' branch.
        Curtains = New Sys_CurtainsSetup_Struct

        ' For example, a version below VER7 gets Sys_StaticPressure_Struct, VER7 up to just below
        ' VER11 gets the Ver3 structure, and VER11 or later gets Ver5 for pressure and Ver7 for
        ' curtains.
        If ver < TableVersion.VER7 Then
            Pressure = New Sys_StaticPressure_Struct
        ElseIf ver < TableVersion.VER11 Then
            Pressure = New Sys_StaticPressure_Struct_Ver3()
        Else
            If ver >= TableVersion.VER11 Then
                Pressure = New Sys_StaticPressure_Struct_Ver5()
                Curtains = New Sys_CurtainsSetup_Struct_Ver7()
            End If
        End If
    End Sub
End Structure
