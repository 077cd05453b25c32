' Keeps an eight-record wind table and moves it between a byte buffer and an eight-by-eight grid.
' Each record holds a speed and four byte values. CopyData unpacks or packs the records through
' conv_buf. ConvertDataFromStructureToDataTable writes fixed label columns 0 to 2 plus the speed
' and four values into columns 3 to 7, ValueValidation checks edits against help_array and
' neighbouring rows, and UpdateStruct reads columns 3 to 7 back. Grid row i maps straight to
' wind_prog(i), and each public override acts only when Table_Version is 1.
Imports System.Windows.Forms
Imports System.Windows
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities


''' <summary>
''' One record: a Single speed and a four-element Byte array max, indices 0 to 3; the array is
''' Nothing until Initialize runs.
''' </summary>
Friend Structure WindProgram_Struct
    Dim Speed As Single 'PPE_Wind_Rain_Speed
    <VBFixedArray(3)> Dim max() As Byte 'PPE_Combo_Yes_No0 -  PPE_Combo_Yes_No1 
    Sub Initialize()
        ReDim max(3)
    End Sub
End Structure

Public Class WindProgram
    Inherits cTable

    Dim ARRAY_SIZE As Int16 = 8
    ''' <summary>
    ''' Eight records, one per grid row, with no index offset.
    ''' </summary>
    Dim wind_prog(ARRAY_SIZE - 1) As WindProgram_Struct

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = TABLES.Menu_1_7P_windProgram
        '-------------------------------------------------

        'Initializing array
        For i As Integer = 0 To ARRAY_SIZE - 1
            wind_prog(i).Initialize()
        Next
        '-------------------
        m_strTableName = "Menu_1_7P"
        Me.enable_send_to = True
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Me.Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select
    End Sub

    ''' <summary>
    ''' Steps through the buffer from offset 1 by the length Len reports for one record, converting
    ''' Speed and then max(0) to max(3) per step; data_direction picks the direction. A runtime
    ''' error jumps to CopyData_Error and ends the copy, leaving the records already converted as
    ''' they are.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        On Error GoTo CopyData_Error
        Dim intIndex As Int32
        Dim start_index As Integer = 1

        Dim loopCnt As Int32 = 0

        For intIndex = start_index To Me.m_intTotalTableDataSize - 1 Step (Len(wind_prog(0)))

            ElementConverter(conv_buf, wind_prog(loopCnt).Speed, data_direction, start_index, Me.IsBigEndian)
            ElementConverter(conv_buf, wind_prog(loopCnt).max(0), data_direction, start_index, Me.IsBigEndian)
            ElementConverter(conv_buf, wind_prog(loopCnt).max(1), data_direction, start_index, Me.IsBigEndian)
            ElementConverter(conv_buf, wind_prog(loopCnt).max(2), data_direction, start_index, Me.IsBigEndian)
            ElementConverter(conv_buf, wind_prog(loopCnt).max(3), data_direction, start_index, Me.IsBigEndian)
            loopCnt += 1
        Next

CopyData_Error:

    End Sub

    ''' <summary>
    ''' Returns False, the Boolean default, for any version other than 1.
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
        Dim datagrid_format As String = "{0:0.0}"

        ' Header keys are PPE_Wind_Rain_Program plus the column number; all columns are centred.
        For i As Integer = 0 To m_intTableTotalColumns - 1
            lang_str = "PPE_Wind_Rain_Program" + i.ToString
            title = Language(lang_str).ToString
            dg_display.TheDataGrid.Columns(i).HeaderText = title
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        ' Only the speed column gets one decimal; columns 4 to 7 show whole numbers and label
        ' columns 0 to 2 keep the default format.
        dg_display.ColumnFormat(3) = datagrid_format
        dg_display.ColumnFormat(4) = "{0:0}"
        dg_display.ColumnFormat(5) = "{0:0}"
        dg_display.ColumnFormat(6) = "{0:0}"
        dg_display.ColumnFormat(7) = "{0:0}"

        ' The label columns hold fixed text and are read-only; UpdateStructVer1 never reads them.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        dg_display.TheDataGrid.Columns(2).ReadOnly = True

        dg_display.TheDataGrid.Columns(2).DividerWidth = 3

        Return True


    End Function


    Public Overrides Sub SetRowsAndColsNum()
        Select Case Me.Table_Version
            Case 1
                ' Three label columns, the speed and four values make eight columns; eight rows
                ' match the eight records.
                m_intTableTotalColumns = 8
                m_intTableTotalRows = 8
        End Select
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Select Case Me.Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        'Writing table data
        For i As Integer = 0 To m_intTableTotalRows - 1
            Select Case i
                Case Is = 0
                    dg_table(i, 0) = CType(Language("PPE_Combo_Yes_No0"), Object)
                    dg_table(i, 1) = CType(Language("PPE_Combo_Yes_No0"), Object)
                    dg_table(i, 2) = CType(Language("PPE_Low_High0"), Object)
                Case Is = 1
                    dg_table(i, 0) = CType(Language("PPE_Combo_Yes_No0"), Object)
                    dg_table(i, 1) = CType(Language("PPE_Combo_Yes_No0"), Object)
                    dg_table(i, 2) = CType(Language("PPE_Low_High1"), Object)
                Case Is = 2
                    dg_table(i, 0) = CType(Language("PPE_Combo_Yes_No0"), Object)
                    dg_table(i, 1) = CType(Language("PPE_Combo_Yes_No1"), Object)
                    dg_table(i, 2) = CType(Language("PPE_Low_High0"), Object)
                Case Is = 3
                    dg_table(i, 0) = CType(Language("PPE_Combo_Yes_No0"), Object)
                    dg_table(i, 1) = CType(Language("PPE_Combo_Yes_No1"), Object)
                    dg_table(i, 2) = CType(Language("PPE_Low_High1"), Object)
                Case Is = 4
                    dg_table(i, 0) = CType(Language("PPE_Combo_Yes_No1"), Object)
                    dg_table(i, 1) = CType(Language("PPE_Combo_Yes_No0"), Object)
                    dg_table(i, 2) = CType(Language("PPE_Low_High0"), Object)
                Case Is = 5
                    dg_table(i, 0) = CType(Language("PPE_Combo_Yes_No1"), Object)
                    dg_table(i, 1) = CType(Language("PPE_Combo_Yes_No0"), Object)
                    dg_table(i, 2) = CType(Language("PPE_Low_High1"), Object)
                Case Is = 6
                    dg_table(i, 0) = CType(Language("PPE_Combo_Yes_No1"), Object)
                    dg_table(i, 1) = CType(Language("PPE_Combo_Yes_No1"), Object)
                    dg_table(i, 2) = CType(Language("PPE_Low_High0"), Object)
                Case Is = 7
                    dg_table(i, 0) = CType(Language("PPE_Combo_Yes_No1"), Object)
                    dg_table(i, 1) = CType(Language("PPE_Combo_Yes_No1"), Object)
                    dg_table(i, 2) = CType(Language("PPE_Low_High1"), Object)
            End Select

        Next


        For i As Integer = 0 To m_intTableTotalRows - 1

            ' Speed passes through WindSpeedViewOld for display and through WindSpeedTransmitOld
            ' in UpdateStructVer1 on the way back.
            dg_table(i, 3) = WindSpeedViewOld(wind_prog(i).Speed)
            dg_table(i, 4) = wind_prog(i).max(0)
            dg_table(i, 5) = wind_prog(i).max(1)
            dg_table(i, 6) = wind_prog(i).max(2)
            dg_table(i, 7) = wind_prog(i).max(3)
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
    ''' Only columns 3 to 7 are copied back. CByte overflows on values outside 0 to 255; validation
    ''' keeps columns 4 to 7 within 0 to 100.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        'Copy  to struct table
        For i As Integer = 0 To m_intTableTotalRows - 1

            wind_prog(i).Speed = WindSpeedTransmitOld(CSng(dg_table(i, 3)))
            wind_prog(i).max(0) = CByte(dg_table(i, 4))
            wind_prog(i).max(1) = CByte(dg_table(i, 5))
            wind_prog(i).max(2) = CByte(dg_table(i, 6))
            wind_prog(i).max(3) = CByte(dg_table(i, 7))

        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case Me.Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
        End Select
    End Sub

    ''' <summary>
    ''' Checks one edited cell, restoring help_array's value on rejection and storing the new value
    ''' there on acceptance.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim curr_val As Object

        curr_val = dg_table(row_num, col_num)

        ' Empty, negative or non-numeric input is restored without a message, so label text that
        ' is not numeric is reverted here.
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
            Case Is = 3
                ' Speeds come in row pairs 0-1, 2-3, 4-5 and 6-7, with the even row as the lower
                ' speed. The even row ranges from the converted 0 up to the odd row's value, and
                ' the odd row from the even row's value up to the converted 99.9. Example: with
                ' row 5 at 40, row 4 accepts values only up to 40.
                Select Case row_num
                    Case Is = 0, 2, 4, 6
                        min_val = WindSpeedViewOld(0)
                        max_val = dg_table(row_num + 1, col_num)
                    Case Is = 1, 3, 5, 7
                        min_val = dg_table(row_num - 1, col_num)
                        max_val = WindSpeedViewOld(99.9)
                End Select
            ' Columns 4 to 7 accept 0 to 100, which keeps them within Byte for CByte in
            ' UpdateStructVer1.
            Case 4 To 7
                min_val = 0
                max_val = 100
            ' The label columns keep both bounds at 0.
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
