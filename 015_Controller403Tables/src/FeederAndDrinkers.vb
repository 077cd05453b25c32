' Shows and edits a ten-row schedule of day, feeder position, feed line and drinker line values,
' moving it between a byte buffer and a data grid. SetRowsAndColsNum runs first: it checks the
' relay layout and sets the three flags that decide which value columns exist. Every later step
' skips the same disabled columns in the same order, so grid column indexes stay in step with
' struct fields. Each entry point acts only for table version 7.
Imports System.Windows.Forms
Imports DalnoMex
Imports Controller_403_Tables.modConsts
Imports SolnoLio
Imports ZalviNo

Public Class FeederAndDrinkers

    Inherits cPlatinumTable

    ''' <summary>
    ''' Fixed row count of the table. It also serves as the ×10 scale factor in UpdateStructVer7.
    ''' </summary>
    Private Const ARRAY_SIZE As Integer = 10

    ''' <summary>
    ''' One struct per row. The whole array is converted to and from the buffer even when some of
    ''' its fields are not shown.
    ''' </summary>
    Private feeder_drinkers(ARRAY_SIZE - 1) As FeederAndDrinkers_Struct
    Protected feeder_position As Boolean
    Protected feeder_line As Boolean
    Protected drinker_line As Boolean

    ''' <summary>
    ''' Set by SetRowsAndColsNum when no feeder or line relay pair exists, so the table has only the
    ''' day column.
    ''' </summary>
    Protected do_not_open As Boolean

    Public Sub New()
        m_intTableCommandID = 137
        _ShowColumnsHeader = True

        feeder_position = False
        feeder_line = False
        drinker_line = False

    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)

        If Table_Version = 7 Then
            CopyDataVer7(data_direction)
        Else

        End If

    End Sub

    ''' <summary>
    ''' Converts each row's fields in the fixed order day, feeder, dummy, drinker, feed_line. This
    ''' order is the buffer layout, so it must not change. Note that drinker comes before feed_line
    ''' here, although the grid shows the feed line first. The dummy field is moved but never
    ''' displayed.
    ''' </summary>
    Private Sub CopyDataVer7(data_direction As DataDirection)

        Dim i As Integer
        Dim scale_mode As Integer = 1

        For i = 0 To ARRAY_SIZE - 1
            ElementConverter(conv_buf, feeder_drinkers(i).day, data_direction, scale_mode, IsBigEndian)
            ElementConverter(conv_buf, feeder_drinkers(i).feeder, data_direction, scale_mode, IsBigEndian)
            ElementConverter(conv_buf, feeder_drinkers(i).dummy, data_direction, scale_mode, IsBigEndian)
            ElementConverter(conv_buf, feeder_drinkers(i).drinker, data_direction, scale_mode, IsBigEndian)
            ElementConverter(conv_buf, feeder_drinkers(i).feed_line, data_direction, scale_mode, IsBigEndian)
        Next

    End Sub

    ''' <summary>
    ''' Only version 7 sets the grid up. Any other version falls out of the If without an explicit
    ''' Return.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 7 Then
            Return DisplayDataGridVer7(dg_display)
        Else

        End If

    End Function

    ''' <summary>
    ''' Header text is written in the same order that SetRowsAndColsNum counted the columns: day,
    ''' then feeder position, feed line and drinker line when each is enabled. The header key chosen
    ''' for each line depends on the length unit.
    ''' </summary>
    Public Overridable Function DisplayDataGridVer7(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Dim cellIndex As Integer

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")
        cellIndex = 1
        If feeder_position Then
            dg_display.TheDataGrid.Columns(cellIndex).HeaderText = Language("PP_Feeder_And_Drinkers0")
            cellIndex += 1
        End If
        If feeder_line Then
            If LengthUnit = LengthUnits.METERIC Then
                dg_display.TheDataGrid.Columns(cellIndex).HeaderText = Language("PP_Feeder_And_Drinkers3")
            Else
                dg_display.TheDataGrid.Columns(cellIndex).HeaderText = Language("PP_Feeder_And_Drinkers1")
            End If
            cellIndex += 1
        End If
        If drinker_line Then
            If LengthUnit = LengthUnits.METERIC Then
                dg_display.TheDataGrid.Columns(cellIndex).HeaderText = Language("PP_Feeder_And_Drinkers4")
            Else
                dg_display.TheDataGrid.Columns(cellIndex).HeaderText = Language("PP_Feeder_And_Drinkers2")
            End If
            cellIndex += 1
        End If

        ' The format is chosen by comparing header text. Day and feeder position are whole
        ' numbers, and every line column shows one decimal.
        For cellIndex = 0 To m_intTableTotalColumns - 1

            dg_display.ColumnAlignment(cellIndex) = DataGridViewContentAlignment.MiddleCenter
            If dg_display.TheDataGrid.Columns(cellIndex).HeaderText = Language("PP_Day") Or
               dg_display.TheDataGrid.Columns(cellIndex).HeaderText = Language("PP_Feeder_And_Drinkers0") Then
                dg_display.ColumnFormat(cellIndex) = "{0:0}"
            Else
                dg_display.ColumnFormat(cellIndex) = "{0:0.0}"
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Builds the column count from relay pairs. A column exists only when both relays of its pair
    ''' appear in _RelaysLayout. If any pair is present, one more column is added for the day. For
    ''' example, with both feeder window relays and only FEED_LINE_UP present, the count is 1 + 1 =
    ''' 2.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 7 Then
            m_intTableTotalRows = ARRAY_SIZE
            m_intTableTotalColumns = 0
            SearchedValue = Relays.FEEDER_WIN_OP
            ' Array.Exists calls FindItemInArray for each layout entry. That callback compares
            ' against SearchedValue, so SearchedValue must be set before each search.
            Dim feed_pos_op As Boolean = Array.Exists(DirectCast(_RelaysLayout, Object()), AddressOf FindItemInArray)
            SearchedValue = Relays.FEEDER_WIN_CL
            Dim feed_pos_cl As Boolean = Array.Exists(DirectCast(_RelaysLayout, Object()), AddressOf FindItemInArray)
            If feed_pos_op And feed_pos_cl Then
                m_intTableTotalColumns += 1
                feeder_position = True
            End If

            SearchedValue = Relays.FEED_LINE_UP
            Dim feed_line_up As Boolean = Array.Exists(DirectCast(_RelaysLayout, Object()), AddressOf FindItemInArray)
            SearchedValue = Relays.FEED_LINE_DN
            Dim feed_line_dn As Boolean = Array.Exists(DirectCast(_RelaysLayout, Object()), AddressOf FindItemInArray)
            If feed_line_up And feed_line_dn Then
                m_intTableTotalColumns += 1
                feeder_line = True
            End If

            SearchedValue = Relays.DRINK_LINE_UP
            Dim drink_line_up As Boolean = Array.Exists(DirectCast(_RelaysLayout, Object()), AddressOf FindItemInArray)
            SearchedValue = Relays.DRINK_LINE_DN
            Dim drink_line_dn As Boolean = Array.Exists(DirectCast(_RelaysLayout, Object()), AddressOf FindItemInArray)
            If drink_line_up And drink_line_dn Then
                m_intTableTotalColumns += 1
                drinker_line = True
            End If

            If m_intTableTotalColumns > 0 Then
                m_intTableTotalColumns += 1
                do_not_open = False
            Else
                ' With no pair present, the grid still gets a single day column, and do_not_open
                ' records that nothing else is editable.
                m_intTableTotalColumns = 1
                do_not_open = True
            End If

        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 7 Then
            UpdateDataGridVer7(dg_table)
        End If

    End Sub

    ''' <summary>
    ''' The line values are stored in tenths and shown divided by 10. For example, a stored 125 is
    ''' shown as 12.5.
    ''' </summary>
    Private Sub UpdateDataGridVer7(ByRef dg_table As DalnoMex.datagridTable)

        Dim i As Integer
        Dim cellIndex As Integer


        For i = 0 To ARRAY_SIZE - 1
            cellIndex = 1
            dg_table(i, 0) = feeder_drinkers(i).day
            If feeder_position Then
                dg_table(i, cellIndex) = feeder_drinkers(i).feeder
                cellIndex += 1
            End If
            If feeder_line Then
                dg_table(i, cellIndex) = feeder_drinkers(i).feed_line / 10
                cellIndex += 1
            End If
            If drinker_line Then
                dg_table(i, cellIndex) = feeder_drinkers(i).drinker / 10
            End If
        Next i

        ' Snapshots the freshly loaded values into help_array, which ValueValidationVer7 uses to
        ' restore a cell after bad input.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)


        If Table_Version = 7 Then
            UpdateStructVer7(dg_table, dg_display)
        Else
            Return
        End If

    End Sub

    ''' <summary>
    ''' Reads the grid back into the struct using the same column skipping as UpdateDataGridVer7.
    ''' </summary>
    Private Sub UpdateStructVer7(dg_table As DalnoMex.datagridTable, dg_display As DalnoMex.datagridDisplay)
        Dim i, j As Integer

        For i = 0 To m_intTableTotalRows - 1
            feeder_drinkers(i).day = dg_table(i, 0)
            j = 1
            If feeder_position Then
                feeder_drinkers(i).feeder = dg_table(i, j)
                j += 1
            End If
            If feeder_line Then
                ' ARRAY_SIZE is 10, so this reverses the divide by 10 on display. For example,
                ' 12.5 becomes 125.
                feeder_drinkers(i).feed_line = dg_table(i, j) * ARRAY_SIZE
                j += 1
            End If
            If drinker_line Then
                feeder_drinkers(i).drinker = dg_table(i, j) * ARRAY_SIZE
            End If
        Next i

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 7 Then
            ValueValidationVer7(row_num, col_num, dg_table)
        Else
        End If

    End Sub

    ''' <summary>
    ''' An empty, negative or non-numeric entry is replaced by the last accepted value from
    ''' help_array without any message. A value outside its range shows a min/max message and is
    ''' also reverted. Only a value that passes every check is stored into help_array.
    ''' </summary>
    Private Sub ValueValidationVer7(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim min, max As Object

        min = 0
        max = 0

        Dim temp_val As Object = dg_table(row_num, col_num)

        If temp_val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        If CheckMinus(temp_val) = False Or IsNumeric(temp_val) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        Select Case col_num
            Case 0
                min = 0
                max = 999
            ' Column 1 holds the feeder position only when that column is enabled. Otherwise it
            ' holds a line value in tenths, which gets the 0–999.9 range.
            Case 1
                If feeder_position Then
                    min = 0
                    max = 100
                Else
                    min = 0
                    max = 999.9
                End If
            Case 2, 3
                min = 0
                max = 999.9

        End Select

        If CheckMinMaxValue(temp_val, min, max) = False Then
            ShowMinMaxMsg(Language("PB_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        help_array(row_num, col_num) = temp_val

    End Sub

End Class
