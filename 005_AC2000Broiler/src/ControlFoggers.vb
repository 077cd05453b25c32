' Holds five fogger settings rows and moves them between the controller's byte buffer, a grid
' table and the grid display, for table versions 1 and 2 only. CopyData reads or writes every
' field of each row in a fixed order through conv_buf. ConvertDataFromStructureToDataTable fills
' the grid from the structures, and UpdateStruct copies edited grid values back into them. In
' version 2 the temperature column carries a difference rather than an absolute temperature, so
' both directions switch converters on Table_Version.
Imports DalnoMex
Imports SolnoLio

Partial Public Class ControlFoggers
    Inherits cAC2000Table

    Public Structure Fooger

        Public time() As Short
        Public from_temp As Single
        Public till_humid As Short
        Public on_off() As Short

        ''' <summary>
        ''' Must run before any field is used, because the arrays start as Nothing. ReDim with upper
        ''' bound 1 gives each array two elements.
        ''' </summary>
        Public Sub initialize()
            ReDim time(1)
            ReDim on_off(1)
        End Sub

    End Structure

    ''' <summary>
    ''' Upper bound 4 gives five entries, matching the five grid rows set in SetRowsAndColsNum. The
    ''' row loops index this array directly by row number.
    ''' </summary>
    Private m_structFooger(4) As Fooger

    Public Sub New()
        m_intTableCommandID = Tablesi.Control_Foggers

        For i As Integer = 0 To m_structFooger.Length - 1
            m_structFooger(i).initialize()
        Next

        m_strTableName = "Foggers"
        enable_send_to = True
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 1 Or Table_Version = 2 Then
            CopyDataVer1(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        ' Starts at 1 and is passed to ElementConverter on every call, which moves it along the
        ' buffer. The field order below therefore fixes the byte layout for both reading and
        ' writing.
        Dim conv_buf_pos As Integer = 1

        For y As Integer = 0 To m_structFooger.Length - 1
            Utilities.ElementConverter(conv_buf, m_structFooger(y).time(0), data_direction, conv_buf_pos, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structFooger(y).time(1), data_direction, conv_buf_pos, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structFooger(y).from_temp, data_direction, conv_buf_pos, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structFooger(y).till_humid, data_direction, conv_buf_pos, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structFooger(y).on_off(0), data_direction, conv_buf_pos, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structFooger(y).on_off(1), data_direction, conv_buf_pos, IsBigEndian)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version = 1 Or Table_Version = 2 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            ' Nothing converts to False for a Boolean result, so versions other than 1 and 2
            ' report that the grid was not prepared.
            Return Nothing
        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.TheDataGrid.Columns(0).HeaderText = "###"
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        For i As Integer = 1 To m_intTableTotalColumns - 1
            ' Language keys are offset by one from the column index, so column 1 uses key
            ' Ac2_Fooger_Col0 and column 6 uses Ac2_Fooger_Col5.
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("Ac2_Fooger_Col" & i - 1).ToString
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        If Table_Version = 2 Then
            ' Version 2 relabels the temperature column because it then holds a difference,
            ' matching DiffToView and DiffToTransmit below.
            dg_display.TheDataGrid.Columns(3).HeaderText = Language("FoggersTemperatueDiffTarget").ToString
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

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Or Table_Version = 2 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        For i As Integer = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = i + 1
            dg_table(i, 1) = Utilities.FromNumToTime(m_structFooger(i).time(0))
            dg_table(i, 2) = Utilities.FromNumToTime(m_structFooger(i).time(1))
            dg_table(i, 3) = TempToView(m_structFooger(i).from_temp, False)
            If Table_Version = 2 Then
                ' Overwrites the absolute temperature written just above, so version 2 shows a
                ' difference in column 3.
                dg_table(i, 3) = DiffToView(m_structFooger(i).from_temp)
            End If
            dg_table(i, 4) = m_structFooger(i).till_humid
            ' Values are stored in tenths: a stored 25 shows as 2.5.
            dg_table(i, 5) = m_structFooger(i).on_off(0) / 10
            dg_table(i, 6) = m_structFooger(i).on_off(1) / 10
        Next

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Or Table_Version = 2 Then
            UpdateStructVer1(dg_table, dg_display)
        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        For i As Integer = 0 To m_intTableTotalRows - 1
            m_structFooger(i).time(0) = Utilities.FromTimeToNum(CStr(dg_table(i, 1)))
            m_structFooger(i).time(1) = Utilities.FromTimeToNum(CStr(dg_table(i, 2)))
            ' Converts from the display unit back to the transmitted form. In version 2 the next
            ' step replaces this with the difference conversion.
            m_structFooger(i).from_temp = TempToTransmit(CSng(dg_table(i, 3)))
            If Table_Version = 2 Then
                m_structFooger(i).from_temp = DiffToTransmit(CSng(dg_table(i, 3)))
            End If
            m_structFooger(i).till_humid = CShort(dg_table(i, 4))
            ' Reverses the display scaling: Val of "2.5" times 10 gives 25. Val yields 0 for text
            ' that does not start with a number.
            m_structFooger(i).on_off(0) = CShort(Val(dg_table(i, 5)) * 10)
            m_structFooger(i).on_off(1) = CShort(Val(dg_table(i, 6)) * 10)
        Next

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        If Table_Version = 1 Or Table_Version = 2 Then
            ' Only versions 1 and 2 get any validation; other versions leave edited cells
            ' unchecked here.
            ValueValidationVer1(row_num, col_num, dg_table)
        End If

    End Sub


End Class
