' Edits twelve curtain modes, each one byte held in curtain_setup.mode, as a twelve-row table with
' a combo box per row. CopyData moves the twelve bytes through conv_buf in index order.
' UpdateDataGridVer4 shows each byte as a PPE_Set_Curtain_Setup label, and UpdateStructVer4 turns
' the chosen combo value back into a byte. Each override acts only when Table_Version is 4, and
' the array must first be sized by Initialize, which the constructor calls.
Option Explicit On

Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities

''' <summary>
''' VBFixedArray(11) and ReDim mode(11) both mean indices 0 to 11, twelve bytes, matching the twelve
''' rows and the twelve converter calls.
''' </summary>
Friend Structure Sys_CurtainSetup_Struct
    <VBFixedArray(11)> Public mode() As Byte
    Public Sub Initialize()
        ReDim mode(11)
    End Sub
End Structure

Public Class Sys_CurtainSetup
    Inherits cTable
    Private curtain_setup As Sys_CurtainSetup_Struct

    Public Sub New()
        MyBase.New()

        m_intTableCommandID = 116
        curtain_setup.Initialize()
        _ShowColumnsHeader = False
        m_strTableName = ""

    End Sub
    ''' <summary>
    ''' Takes a 1-based index: Mode(1) reads mode(0), so an index of 0 or above 12 falls outside the
    ''' array and throws.
    ''' </summary>
    Public ReadOnly Property Mode(index As Integer) As String

        Get
            Mode = Language("PPE_Set_Curtain_Setup" & curtain_setup.mode(index - 1))
        End Get
    End Property
    Public Overrides Sub CopyData(data_direction As DataDirection)

        Select Case Table_Version
            Case 4
                CopyDataVer4(data_direction)
        End Select


    End Sub

    Private Sub CopyDataVer4(data_direction As DataDirection)
        Dim Length As Integer

        Length = 1

        Dim i As Integer
        For i = 0 To 11

            ElementConverter(conv_buf, curtain_setup.mode(i), data_direction, Length, IsBigEndian)

        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 4
                Return DisplayDataGridVer4(dg_display)
        End Select
    End Function

    Private Function DisplayDataGridVer4(ByRef dg_display As datagridDisplay) As Boolean
        Dim row_num As Integer

        dg_display.set_ColumnAlignment(1, DataGridViewContentAlignment.MiddleCenter)

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        For row_num = 0 To m_intTableTotalRows - 1
            dg_display.CellPresentation(row_num, 1) = New DataGridViewComboBoxCell
        Next

        For row_num = 0 To m_intTableTotalRows - 1
            ' Each row lists suffixes 1 to 7, so the combo offers seven modes and a stored mode of
            ' 0 has no matching entry.
            For i As Integer = 1 To 7
                dg_display.ComboCellList(row_num, 1) = Language("PPE_Set_Curtain_Setup" & i)
            Next
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 4
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 12

        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 4
                UpdateDataGridVer4(dg_table)

        End Select
    End Sub

    Private Sub UpdateDataGridVer4(ByRef dg_table As datagridTable)
        Dim i As Integer

        'point names
        For i = 0 To 11
            ' Row labels run from PPE_Set_Point89 for row 0 to PPE_Set_Point100 for row 11.
            dg_table(i, 0) = Language("PPE_Set_Point" & i + 89)
            dg_table(i, 1) = Language("PPE_Set_Curtain_Setup" & curtain_setup.mode(i))
        Next

        UpdateHelpArray(dg_table)
    End Sub

    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 4
                UpdateStructVer4(dg_table, dg_display)
        End Select
    End Sub

    Private Sub UpdateStructVer4(dg_table As datagridTable, dg_display As datagridDisplay)
        Dim i As Integer

        For i = 0 To 11

            ' The +1 lines the read value up with the 1-based suffixes listed in
            ' DisplayDataGridVer4. For example, a value of 0 is stored as mode 1, which
            ' UpdateDataGridVer4 shows as PPE_Set_Curtain_Setup1.
            curtain_setup.mode(i) = CByte(dg_display(i, 1)) + 1

        Next

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 4


        End Select
    End Sub


End Class
