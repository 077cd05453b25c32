' Shows and edits two text entries held as fixed-width byte strings in an 8×18 buffer. CopyData
' converts all 144 bytes row by row through conv_buf. ConvertDataFromStructureToDataTable decodes
' rows 0 and 1 into numbered grid rows, and UpdateStruct encodes the edited text back into those
' same two rows. Rows 2 to 7 are not touched by the grid, so they keep whatever CopyData last
' placed there.
Option Explicit On
Imports DalnoMex
Imports System.Windows.Forms
Public Class GoldPlug
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Bounds are inclusive, giving 8 rows of 18 bytes each.
    ''' </summary>
    Private gold_plug(7, 17) As Byte


    Public Sub New()
        m_intTableCommandID = 70

        _ShowColumnsHeader = True
        m_strTableName = ""

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Dim key_len As Integer = 1
        For I As Integer = 0 To 7
            For J As Integer = 0 To 17
                Utilities.ElementConverterA(conv_buf, gold_plug(I, J), data_direction, key_len)

            Next
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("PP_Num"))
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("PP_Interface"))
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim J As Integer
        Dim I As Integer
        Dim gp(3) As String
        ' Column 0 just numbers the rows from 1.
        For I = 0 To m_intTableTotalRows - 1
            dg_table(I, 0) = I + 1
        Next
        ' Bytes 0 to 16 are decoded as characters with zero bytes skipped, and byte 17 is never
        ' read. Trim then strips the space padding that UpdateStruct writes, so a saved entry
        ' reads back as it was typed.
        For I = 0 To 1
            gp(I) = ""
            For J = 0 To 16
                If gold_plug(I, J) > 0 Then
                    gp(I) = gp(I) & Chr(gold_plug(I, J))
                End If
            Next
        Next
        For I = 0 To m_intTableTotalRows - 1
            dg_table(I, 1) = Trim(gp(I))
        Next

        UpdateHelpArray(dg_table)

    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        For J As Integer = 0 To 1
            For K As Integer = 0 To 17
                ' Each row becomes 17 characters padded with 32 (space) and ended by 0 at index
                ' 17. For example, "AB" becomes 65, 66, fifteen 32s, then 0, and any text past the
                ' 17th character is dropped.
                If K = 17 Then
                    gold_plug(J, K) = 0
                Else
                    If Mid(CStr(dg_table(J, 1)), K + 1, 1) = "" Then
                        gold_plug(J, K) = 32
                    Else
                        gold_plug(J, K) = Asc(Mid(CStr(dg_table(J, 1)), K + 1, 1))
                    End If
                End If
            Next
        Next

    End Sub


End Class
