' Keeps ten filling lines and exchanges them with conv_buf and with a grid of ten rows and twelve
' columns. Each line has eight hopper amounts, a start time, a feeder-on value and a status byte.
' All overrides act only for Table_Version 1. CopyData fills or drains m_structMaleFilling.
' PrepareGridForDisplay sets headers and prepares each row's status cell from the Status values
' already held. ConvertDataFromStructureToDataTable writes the rows, showing status as language
' text. UpdateStruct reads the rows back and takes status from the display grid rather than the
' data table.
Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio
Partial Public Class MaleFilling
    Inherits cRSW2Table

    Private Const FILL_LINE As Integer = 10
    ''' <summary>
    ''' HOPPER_LINE is the upper bound of Hopper, so each line has HOPPER_LINE + 1 = 8 hoppers.
    ''' </summary>
    Private Const HOPPER_LINE As Integer = 7

    ''' <summary>
    ''' Because this is a class, each line object is created once in MaleFilling_Struct and its
    ''' fields are changed in place through Line(I).
    ''' </summary>
    Private Class FillHopper_Struct
        Public Hopper() As Single
        Public StartTime As Short
        Public FeederOn As UShort

        '===========================================================================
        Public Sub New()

            ' ReDim with HOPPER_LINE gives indices 0 to 7, eight Singles that match grid columns 4
            ' to 11.
            ReDim Hopper(HOPPER_LINE)
        End Sub
    End Class

    Private Class MaleFilling_Struct

        Public Line() As FillHopper_Struct
        ''' <summary>
        ''' One status byte per line, kept apart from Line and copied after all the lines.
        ''' </summary>
        Public Status() As Byte

        '===========================================================================
        Public Sub New()

            ReDim Line(FILL_LINE - 1)

            For I As Integer = 0 To (FILL_LINE - 1)
                Line(I) = New FillHopper_Struct
            Next

            ReDim Status(FILL_LINE - 1)
        End Sub

    End Class

    Private m_structMaleFilling As MaleFilling_Struct

    Dim m_dgt As datagridTable

    '==================   New Class Procedure(s) =============================
    '===========================================================================
    Public Sub New()

        MyBase.New()

        MyBase.m_intTableCommandID = 75

        ' Built here so the arrays exist before any CopyData or grid call.
        m_structMaleFilling = New MaleFilling_Struct

        MyBase.enable_send_to = True
    End Sub

    '==================   PUBLIC Class Procedure(s) =============================

    '===========================================================================
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If MyBase.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    '===========================================================================
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim I As Byte
        Dim Cnt As Byte, index As Integer = 1


        ' Per line, the buffer holds the eight hoppers, then StartTime, then FeederOn. Both
        ' directions run the same sequence through the shared index, which starts at 1.
        For I = 0 To (FILL_LINE - 1)
            For Cnt = 0 To (HOPPER_LINE)
                ElementConverter(conv_buf, m_structMaleFilling.Line(I).Hopper(Cnt), data_direction, index, IsBigEndian)
            Next
            ElementConverter(conv_buf, m_structMaleFilling.Line(I).StartTime, data_direction, index, IsBigEndian)
            ElementConverter(conv_buf, m_structMaleFilling.Line(I).FeederOn, data_direction, index, IsBigEndian)
        Next

        'here we insert the valuse of m_structMaleFilling.Status()
        For I = 0 To 9
            ' The status bytes follow all ten lines, and the fixed bound 9 equals FILL_LINE - 1.
            ElementConverter(conv_buf, m_structMaleFilling.Status(I), data_direction, index, IsBigEndian)
        Next

    End Sub

    '===========================================================================
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If MyBase.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If

        Return True

    End Function
    '=====================
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        ' Column 0 is the generated line number and is not read back.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        For I As Integer = 0 To 3
            dg_display.TheDataGrid.Columns(I).HeaderText = Language("RSW2_Filling_Col" & I).ToString
            dg_display.ColumnAlignment(I) = DataGridViewContentAlignment.MiddleCenter
        Next

        ' Hopper columns 4 to 11 get the headers -1- to -8-, computed as I - 3.
        For I As Integer = 4 To (m_intTableTotalColumns - 1)
            dg_display.TheDataGrid.Columns(I).HeaderText = "-" & I - 3 & "-"
            dg_display.ColumnAlignment(I) = DataGridViewContentAlignment.MiddleCenter
        Next

        For I As Integer = 0 To m_intTableTotalRows - 1

            ' This uses Status as currently held, so the cell setup reflects device data only if
            ' CopyData has already run. A row whose status is 2 gets a read-only status cell.
            Select Case m_structMaleFilling.Status(I)
                Case 2
                    dg_display.TheDataGrid.Rows(I).Cells(3).ReadOnly = True
                Case Else

                    'Allow modifications for Start and Stop Driving
                    dg_display.TheDataGrid.Rows(I).Cells(3).ReadOnly = False

                    ' For any other status, the cell becomes a combo supplied with the texts for
                    ' status 0 and status 1.
                    dg_display.CellPresentation(I, 3) = New DataGridViewComboBoxCell
                    dg_display.ComboCellList(I, 3) = Language("RSW2_Filling_Status0")
                    dg_display.ComboCellList(I, 3) = Language("RSW2_Filling_Status1")

            End Select
        Next

        Return True

    End Function

    '===========================================================================
    Public Overrides Sub SetRowsAndColsNum()
        MyBase.m_intTableTotalColumns = 12
        MyBase.m_intTableTotalRows = FILL_LINE
    End Sub

    '===========================================================================
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If MyBase.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    '===========================================================================
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        For I As Integer = 0 To (MyBase.m_intTableTotalRows - 1)
            dg_table.AddData(I + 1, I, 0)
            dg_table.AddData(FromNumToTime(m_structMaleFilling.Line(I).StartTime), I, 1)
            dg_table.AddData(m_structMaleFilling.Line(I).FeederOn, I, 2)
            ' The status cell shows language text chosen by the byte; for example, status 1 uses
            ' the key RSW2_Filling_Status1.
            dg_table.AddData(Language("RSW2_Filling_Status" & m_structMaleFilling.Status(I)), I, 3)
            dg_table.AddData(m_structMaleFilling.Line(I).Hopper(0), I, 4)
            dg_table.AddData(m_structMaleFilling.Line(I).Hopper(1), I, 5)
            dg_table.AddData(m_structMaleFilling.Line(I).Hopper(2), I, 6)
            dg_table.AddData(m_structMaleFilling.Line(I).Hopper(3), I, 7)
            dg_table.AddData(m_structMaleFilling.Line(I).Hopper(4), I, 8)
            dg_table.AddData(m_structMaleFilling.Line(I).Hopper(5), I, 9)
            dg_table.AddData(m_structMaleFilling.Line(I).Hopper(6), I, 10)
            dg_table.AddData(m_structMaleFilling.Line(I).Hopper(7), I, 11)
        Next

        ' Update Value Help information
        MyBase.UpdateHelpArray(dg_table)


    End Sub

    '===========================================================================
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                           ByRef dg_display As datagridDisplay, _
                           Optional ByRef AbortTransmit As Boolean = False)

        If MyBase.Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, _
                           ByVal dg_display As datagridDisplay)

        ' Every row is rebuilt from the grid, and column 0 is ignored.
        For I As Integer = 0 To (MyBase.m_intTableTotalRows - 1)
            m_structMaleFilling.Line(I).StartTime = FromTimeToNum(CStr(dg_table.Item(I, 1)))
            ' CUShort throws on negative values, on values above 65535 and on non-numeric text.
            ' The CSng calls below also throw on non-numeric text.
            m_structMaleFilling.Line(I).FeederOn = CUShort(dg_table.Item(I, 2))
            ' Status is read from dg_display, not dg_table, because the table cell holds the
            ' language text written by UpdateDataGridVer1. CByte requires a value from 0 to 255.
            m_structMaleFilling.Status(I) = CByte(dg_display.Item(I, 3))
            m_structMaleFilling.Line(I).Hopper(0) = CSng(dg_table.Item(I, 4))
            m_structMaleFilling.Line(I).Hopper(1) = CSng(dg_table.Item(I, 5))
            m_structMaleFilling.Line(I).Hopper(2) = CSng(dg_table.Item(I, 6))
            m_structMaleFilling.Line(I).Hopper(3) = CSng(dg_table.Item(I, 7))
            m_structMaleFilling.Line(I).Hopper(4) = CSng(dg_table.Item(I, 8))
            m_structMaleFilling.Line(I).Hopper(5) = CSng(dg_table.Item(I, 9))
            m_structMaleFilling.Line(I).Hopper(6) = CSng(dg_table.Item(I, 10))
            m_structMaleFilling.Line(I).Hopper(7) = CSng(dg_table.Item(I, 11))
        Next
    End Sub

    '===========================================================================
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, _
                                        ByVal col_num As Integer, _
                                        ByRef dg_table As datagridTable)
        ' Only version 1 tables are checked, through ValueValidationVer1.
        If MyBase.Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

End Class
