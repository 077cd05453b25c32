' Holds a curtain table of eleven records and moves it between a byte buffer, an editable grid and
' back. Each record holds a day value, a minimum and maximum curtain setting, off and on values
' and two exit bytes. CopyData unpacks or packs the records through conv_buf.
' ConvertDataFromStructureToDataTable fills ten grid rows from records 1 to 10, ValueValidation
' checks each edited cell against per-column ranges and the last accepted value in help_array, and
' UpdateStruct writes the grid back into the same records. Each public override acts only when
' Table_Version is 1.
Imports System.Windows.Forms
Imports System.Windows
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class NaturalCurtain
    Inherits cTable

    ''' <summary>
    ''' One record; CopyDataVer1 fixes the byte order of the fields, which differs both from the
    ''' declaration order here and from the grid column order.
    ''' </summary>
    Private Structure NaturalCurtain_Struct
        Dim Day As Short 'PPE_Natural_Day0  - PPE_Natural_Day7
        Dim Curtains_Min As Byte 'PPE_Natural_Min_Vent0  - PPE_Natural_Min_Vent6
        Dim Curtains_Max As Byte 'PPE_Natural_Max_Vent0  - PPE_Natural_Max_Vent6
        Dim Off As Short 'PPE_Natural_Off0  - PPE_Natural_Off6
        Dim _On As Short 'PPE_Natural_On0  - PPE_Natural_On6
        <VBFixedArray(1)> Dim _Exit() As Byte 'PPE_Cool_Out_Hum0 - PPE_Cool_Out_Hum6
        ''' <summary>
        ''' _Exit stays Nothing until this runs; it sizes the array to two elements, indices 0 and
        ''' 1, so every element must be initialised before CopyData or the grid methods touch _Exit.
        ''' </summary>
        Sub Initialize()
            ReDim _Exit(1)
        End Sub
    End Structure


    Dim ARRAY_SIZE As Int16 = 11
    ''' <summary>
    ''' Eleven records, indices 0 to 10; the grid shows only 1 to 10, so record 0 is filled from the
    ''' buffer but never displayed or edited.
    ''' </summary>
    Dim nat_curt(ARRAY_SIZE - 1) As NaturalCurtain_Struct

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = TABLES.Menu_1_6P_curtains
        'Initializing array
        For i As Integer = 0 To ARRAY_SIZE - 1
            nat_curt(i).Initialize()
        Next
        '-------------------
        m_strTableName = "Menu_1_6P"
        Me.enable_send_to = True
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Me.Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select
    End Sub

    ''' <summary>
    ''' Walks the buffer from offset 1 in steps of the length Len reports for one record, converting
    ''' one record per step; data_direction chooses whether buffer bytes go into the records or the
    ''' other way. A runtime error jumps to CopyData_Error and ends the copy, leaving the records
    ''' already handled as they are.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        On Error GoTo CopyData_Error
        Dim intIndex As Int32
        Dim start_index As Integer = 1

        Dim loopCnt As Int32 = 0

        For intIndex = start_index To Me.m_intTotalTableDataSize - 1 Step (Len(nat_curt(0)))

            ' The buffer order is Day, _On, Off, Curtains_Min, Curtains_Max, then the two exit
            ' bytes; reordering these calls changes the buffer layout.
            ElementConverter(Me.conv_buf, nat_curt(loopCnt).Day, data_direction, start_index, Me.IsBigEndian)
            ElementConverter(Me.conv_buf, nat_curt(loopCnt)._On, data_direction, start_index, Me.IsBigEndian)
            ElementConverter(Me.conv_buf, nat_curt(loopCnt).Off, data_direction, start_index, Me.IsBigEndian)
            ElementConverter(Me.conv_buf, nat_curt(loopCnt).Curtains_Min, data_direction, start_index, Me.IsBigEndian)
            ElementConverter(Me.conv_buf, nat_curt(loopCnt).Curtains_Max, data_direction, start_index, Me.IsBigEndian)
            '------------------------
            ElementConverter(Me.conv_buf, nat_curt(loopCnt)._Exit(0), data_direction, start_index, Me.IsBigEndian)
            ElementConverter(Me.conv_buf, nat_curt(loopCnt)._Exit(1), data_direction, start_index, Me.IsBigEndian)

            loopCnt += 1
        Next

CopyData_Error:

    End Sub

    ''' <summary>
    ''' For any version other than 1 nothing is returned, so the result is False, the Boolean
    ''' default.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Select Case Me.Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else

        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Dim lang_str As String
        Dim title As String
        Dim datagrid_format As String = "{0:0}"


        ' Every header key is PPE_Natural_Min_Vent with the column number appended, and every
        ' column shows whole numbers centred.
        For i As Integer = 0 To m_intTableTotalColumns - 1
            lang_str = "PPE_Natural_Min_Vent" + i.ToString
            title = CStr(Me.Language(lang_str))
            dg_display.TheDataGrid.Columns(i).HeaderText = title
            dg_display.ColumnFormat(i) = datagrid_format
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        ' Thicker dividers after columns 0, 2 and 4 set apart the day, the min/max pair, the
        ' off/on pair and the exit pair.
        dg_display.TheDataGrid.Columns(0).DividerWidth = 3
        dg_display.TheDataGrid.Columns(2).DividerWidth = 3
        dg_display.TheDataGrid.Columns(4).DividerWidth = 3

        Return True

    End Function


    Public Overrides Sub SetRowsAndColsNum()
        Select Case Me.Table_Version
            Case 1
                ' Seven columns match the seven record fields; ten rows match records 1 to 10.
                m_intTableTotalColumns = 7
                m_intTableTotalRows = 10
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)


        Select Case Me.Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
        End Select

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        ' Grid row i comes from record i + 1, so row 0 shows nat_curt(1); the column order is Day,
        ' Min, Max, Off, On, Exit0, Exit1.
        For i As Integer = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = nat_curt(i + 1).Day
            dg_table(i, 1) = nat_curt(i + 1).Curtains_Min
            dg_table(i, 2) = nat_curt(i + 1).Curtains_Max
            dg_table(i, 3) = nat_curt(i + 1).Off
            dg_table(i, 4) = nat_curt(i + 1)._On
            dg_table(i, 5) = nat_curt(i + 1)._Exit(0)
            dg_table(i, 6) = nat_curt(i + 1)._Exit(1)
        Next

        ' Runs after the grid is filled; ValueValidationVer1 falls back on help_array whenever it
        ' rejects an edit.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, _
                                  Optional ByRef AbortTransmit As Boolean = False)

        Select Case Me.Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
        End Select
    End Sub

    ''' <summary>
    ''' Reverses UpdateDataGridVer1 with the same row offset. CShort and CByte raise an overflow if
    ''' a cell lies outside the field type; the ranges kept by ValueValidationVer1 (up to 999 for
    ''' Short columns, up to 100 or 30 for Byte columns) stay inside them.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        'Copy  to struct table
        For i As Integer = 0 To m_intTableTotalRows - 1
            nat_curt(i + 1).Day = CShort(dg_table(i, 0))
            nat_curt(i + 1).Curtains_Min = CByte(dg_table(i, 1))
            nat_curt(i + 1).Curtains_Max = CByte(dg_table(i, 2))
            nat_curt(i + 1).Off = CShort(dg_table(i, 3))
            nat_curt(i + 1)._On = CShort(dg_table(i, 4))
            nat_curt(i + 1)._Exit(0) = CByte(dg_table(i, 5))
            nat_curt(i + 1)._Exit(1) = CByte(dg_table(i, 6))
        Next

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case Me.Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
        End Select
    End Sub

    ''' <summary>
    ''' Checks one edited cell; a rejected value is replaced by that cell's help_array value, and an
    ''' accepted one is copied into help_array.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim curr_val As Object

        curr_val = dg_table(row_num, col_num)

        ' Empty, then negative or non-numeric input is restored without a message; Or evaluates
        ' both checks.
        If curr_val.ToString = "" Then 'if value = null
            dg_table(row_num, col_num) = CType(help_array(row_num, col_num), Object)
            Exit Sub
        End If
        'if value is negative or the cell is not number

        If Not CheckMinus(curr_val) Or Not IsNumeric(curr_val) Then
            dg_table(row_num, col_num) = CType(help_array(row_num, col_num), Object)
            Exit Sub
        End If

        Select Case col_num
            Case Is = 0
                min_val = 0
                max_val = 999
                'if value is in range
                If CheckMinMaxValue(curr_val, min_val, max_val) Then
                    ' When a row's day goes from 0 to a value while both exit cells are 0, the
                    ' exit cells take the row above's values in both grid and help_array. Example:
                    ' row 3 had day 0 and exits 0, 0; entering 12 copies row 2's exits. Row 0 has
                    ' no row above, so it is excluded.
                    If help_array(row_num, col_num) = 0 _
                        And dg_table(row_num, 5) = 0 And dg_table(row_num, 6) = 0 _
                        And row_num <> 0 Then
                        dg_table(row_num, 5) = dg_table(row_num - 1, 5)
                        dg_table(row_num, 6) = dg_table(row_num - 1, 6)
                        help_array(row_num, 5) = dg_table(row_num - 1, 5)
                        help_array(row_num, 6) = dg_table(row_num - 1, 6)
                    End If
                    help_array(row_num, col_num) = curr_val
                Else
                    ShowMinMaxMsg(CStr(Language("PPE_Message3")), min_val, max_val)
                    dg_table(row_num, col_num) = CType(help_array(row_num, col_num), Object)
                    Exit Sub
                End If

                Exit Sub
            Case Is = 1
                min_val = 0
                ' The minimum's upper bound is the same row's maximum in column 2, or 100 when
                ' that is 0; with a maximum of 60, a minimum of 70 is refused.
                If dg_table(row_num, col_num + 1) = 0 Then
                    max_val = 100
                Else
                    max_val = dg_table(row_num, col_num + 1)
                End If
            Case Is = 2
                ' The maximum may not fall below the row's minimum; a minimum of 20 allows 20 to
                ' 100.
                min_val = dg_table(row_num, col_num - 1)
                max_val = 100
            Case Is = 3, 4
                min_val = 0
                max_val = 999
            Case Is = 5, 6
                min_val = 1
                max_val = 30
            ' Any other column keeps both bounds at 0.
            Case Else
        End Select
        'if value is in range
        If Not CheckMinMaxValue(curr_val, min_val, max_val) Then
            ShowMinMaxMsg(CStr(Language("PPE_Message3")), min_val, max_val)
            dg_table(row_num, col_num) = CType(help_array(row_num, col_num), Object)
            Exit Sub
        Else
            help_array(row_num, col_num) = curr_val
        End If
    End Sub


End Class
