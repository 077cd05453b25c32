' Holds five cooling rows, each with two times, a starting temperature, a humidity limit and two
' on/off values, and moves them between the raw buffer conv_buf, a grid table and the grid
' display. CopyData converts every field to or from conv_buf in a fixed order.
' ConvertDataFromStructureToDataTable fills the grid and takes a snapshot through UpdateHelpArray,
' and UpdateStruct writes the edited cells back. Table versions 1 and 2 share one buffer layout;
' version 2 only changes how the temperature column is labelled, shown and stored, as a difference
' instead of a temperature. Other versions are ignored, and PrepareGridForDisplay returns False
' for them.
Imports SolnoLio.cTable
Imports SolnoLio.cAC2000Table
Imports System.Windows.Forms.DataGridView
Imports System.Windows.Forms.DataGridTextBoxColumn
Imports System.Windows.Forms
Imports DalnoMex.Utilities
Imports DalnoMex.datagridDisplay
Imports System.Math
Imports DalnoMex.DataDirection
Imports DalnoMex.AC2000Type

Partial Public Class ControlCooling
    Inherits cAC2000Table

    'humid and cooling structure
    Structure Cooling
        ''' <summary>
        ''' Two entries, indexes 0 and 1, shown in grid columns 1 and 2 through FromNumToTime.
        ''' </summary>
        Dim time() As Short
        Dim from_temp As Single
        Dim till_humid As Short
        ''' <summary>
        ''' Stored in tenths: the grid shows each value divided by 10, and the value is multiplied
        ''' by 10 again when stored.
        ''' </summary>
        Dim on_off() As Short

        Sub initialize()

            ' Dynamic arrays inside a structure are Nothing until ReDim, so every row must be
            ' initialized before CopyData or the grid code indexes time or on_off.
            ReDim time(1)
            ReDim on_off(1)

        End Sub

    End Structure

    ''' <summary>
    ''' Upper bound 4 gives five rows, which matches the five rows set in SetRowsAndColsNum.
    ''' </summary>
    Dim m_structCooling(4) As Cooling

    'constructor
    Public Sub New()

        Dim i As Integer

        m_intTableCommandID = Tablesi.Control_Cooling
        'cooling init
        For i = 0 To m_structCooling.Length - 1
            m_structCooling(i).initialize()
        Next i
        'define the table name
        m_strTableName = "Cooling"
        enable_send_to = True

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 1 Or Table_Version = 2 Then

            ' Versions 1 and 2 use the same buffer layout, so both go through the version 1 copy.
            Call CopyDataVer1(data_direction)

        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim i As Integer
        Dim j As Integer

        j = 1
        For i = 0 To m_structCooling.Length - 1
            ' j starts at 1 and is handed to every call, so these six calls run in this order for
            ' each row, row 0 through row 4.
            ElementConverter(conv_buf, m_structCooling(i).time(0), data_direction, j, isBigEndian)
            ElementConverter(conv_buf, m_structCooling(i).time(1), data_direction, j, isBigEndian)
            ElementConverter(conv_buf, m_structCooling(i).from_temp, data_direction, j, isBigEndian)
            ElementConverter(conv_buf, m_structCooling(i).till_humid, data_direction, j, isBigEndian)
            ElementConverter(conv_buf, m_structCooling(i).on_off(0), data_direction, j, isBigEndian)
            ElementConverter(conv_buf, m_structCooling(i).on_off(1), data_direction, j, isBigEndian)
        Next i

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Table_Version = 1 Or Table_Version = 2 Then

            Return DisplayDataGridVer1(dg_display)

        Else

            Return False

        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Dim i As Integer

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = "###"
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

        ' Columns 1 to 6 take headers Ac2_Cool_Col0 to Ac2_Cool_Col5, one index lower than the
        ' column; for example, column 3 gets Ac2_Cool_Col2.
        For i = 1 To m_intTableTotalColumns - 1

            dg_display.TheDataGrid.Columns(i).HeaderText = (Language("Ac2_Cool_Col" & CStr(i - 1))).ToString
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter

        Next i

        ' Version 2 replaces the column 3 header with the tunnel temperature-difference label.
        If Table_Version = 2 Then
            dg_display.TheDataGrid.Columns(3).HeaderText = Language("CoolTemperatueDiffTunnel").ToString
        End If

        dg_display.ColumnFormat(1) = "{00:00}"
        dg_display.ColumnFormat(2) = "{00:00}"
        dg_display.ColumnFormat(3) = "{0:0.0}"
        dg_display.ColumnFormat(5) = "{0:0.0}"
        dg_display.ColumnFormat(6) = "{0:0.0}"
        dg_display.ColumnFormat(7) = "{0.0}"

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 7
        m_intTableTotalRows = 5

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Or Table_Version = 2 Then

            Call UpdateDataGridVer1(dg_table)

        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1

            ' Column 0 is a 1-based row number and is read-only in the display.
            dg_table(i, 0) = i + 1

            dg_table(i, 1) = FromNumToTime(m_structCooling(i).time(0))
            dg_table(i, 2) = FromNumToTime(m_structCooling(i).time(1))

            dg_table(i, 3) = TempToView(m_structCooling(i).from_temp, False)

            If Table_Version = 2 Then
                ' In version 2 the TempToView value just written is replaced by the DiffToView
                ' form.
                dg_table(i, 3) = DiffToView(m_structCooling(i).from_temp)
            End If

            dg_table(i, 4) = m_structCooling(i).till_humid
            ' Tenths to units: a stored 25 is shown as 2.5.
            dg_table(i, 5) = m_structCooling(i).on_off(0) / 10
            dg_table(i, 6) = m_structCooling(i).on_off(1) / 10

        Next i

        ' Snapshot of the filled grid, so validation can restore a rejected cell.
        Call UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Or Table_Version = 2 Then

            Call UpdateStructVer1(dg_table, dg_display)

        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As datagridDisplay)

        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1

            m_structCooling(i).time(0) = DalnoMex.Utilities.FromTimeToNum(dg_table(i, 1))
            m_structCooling(i).time(1) = DalnoMex.Utilities.FromTimeToNum(dg_table(i, 2))

            m_structCooling(i).from_temp = TempToTransmit(dg_table(i, 3))

            If Table_Version = 2 Then
                ' In version 2 the TempToTransmit result is overwritten, so the cell is read as a
                ' difference.
                m_structCooling(i).from_temp = DiffToTransmit(dg_table(i, 3))
            End If

            m_structCooling(i).till_humid = dg_table(i, 4)

            ' This reverses the display scaling: 2.5 entered becomes 25. Val turns text that is
            ' not numeric into 0.
            m_structCooling(i).on_off(0) = Val(dg_table(i, 5)) * 10
            m_structCooling(i).on_off(1) = Val(dg_table(i, 6)) * 10

        Next i

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Or Table_Version = 2 Then

            ' Both versions use the same validation routine.
            Call ValueValidationVer1(row_num, col_num, dg_table)

        End If

    End Sub

End Class
