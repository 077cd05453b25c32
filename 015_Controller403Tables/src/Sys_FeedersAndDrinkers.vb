' Edits the feeders-and-drinkers settings table (command 138), whose layout is chosen by
' Table_Version. Only version 7 is handled, and any other version leaves the data, grid and struct
' untouched. CopyData moves data from the conversion buffer into m_structFeedDrink,
' ConvertDataFromStructureToDataTable fills an eight-row, two-column grid from the struct, and
' UpdateStruct copies it back. SetRowsAndColsNum must run before the grid is filled, because the
' label loop depends on the row count. Validation is passed to the version 7 routine of this
' partial class.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Partial Public Class Sys_FeedersAndDrinkers
    Inherits cTable

    Public m_structFeedDrink As Sys_FeedersAndDrinkers_Struct
    Private install_setup As Setup

    Public Sub New()
        m_intTableCommandID = 138
        Me.m_strTableName = "PP_Set_Feeders_Drinkers"
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Select Case Table_Version()

            Case 7
                CopyDataVer7(data_direction)
            Case Else

        End Select

    End Sub

    Private Sub CopyDataVer7(ByVal data_direction As DataDirection)
        ' The same counter is handed to every converter call, so the order of these calls, not the
        ' grid order, fixes where each field sits in the buffer.
        Dim converters_count As Integer = 1

        Utilities.ElementConverterA(conv_buf, m_structFeedDrink.feed_of_line, data_direction, converters_count)
        Utilities.ElementConverterA(conv_buf, m_structFeedDrink.feeder_time, data_direction, converters_count)
        Utilities.ElementConverterA(conv_buf, m_structFeedDrink.drinker_time, data_direction, converters_count)
        Utilities.ElementConverterA(conv_buf, m_structFeedDrink.feed_line_time, data_direction, converters_count)
        Utilities.ElementConverterA(conv_buf, m_structFeedDrink.adjust_time, data_direction, converters_count)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Select Case Table_Version()

            Case 7
                ' Other versions fall through, and the function then returns its default value,
                ' False.
                Return DisplayDataGridVer7(dg_display)
            Case Else
        End Select

    End Function
    Private Function DisplayDataGridVer7(ByRef dg_display As datagridDisplay) As Boolean

        ' Setting columns style
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Row 0 holds the adjust time, shown as a four-digit clock value. Rows 1, 4 and 6 are
        ' section headers and carry no value.
        dg_display.CellFormat(0, 1) = "{0:00:00}"
        dg_display.CellFormat(2, 1) = "{0:0}"
        dg_display.CellFormat(3, 1) = "{0:0}"
        dg_display.CellFormat(5, 1) = "{0:0}"
        dg_display.CellFormat(7, 1) = "{0:0}"
        dg_display.SetRowAsHeader(1, 0)
        dg_display.SetRowAsHeader(4, 0)
        dg_display.SetRowAsHeader(6, 0)

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        Select Case Table_Version()
            Case 7
                Me.m_intTableTotalColumns = 2
                Me.m_intTableTotalRows = 8
            Case Else

        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Select Case Table_Version()
            Case 7
                UpdateDataGridVer7(dg_table)
            Case Else
        End Select

    End Sub

    Private Sub UpdateDataGridVer7(ByRef dg_table As datagridTable)

        Dim i As Integer

        For i = 0 To Me.m_intTableTotalRows - 1
            dg_table(i, 0) = Language("PP_Set_Feeders_Drinkers" & i)
        Next i

        ' Rows 5 and 7 get a unit-specific label: key 8 for imperial lengths and key 7 otherwise.
        ' This overwrites the labels the loop above set for those rows.
        If (Me.length_unit = LengthUnits.Imperial) Then
            dg_table(5, 0) = Language("PP_Set_Feeders_Drinkers8")
            dg_table(7, 0) = Language("PP_Set_Feeders_Drinkers8")
        Else
            dg_table(5, 0) = Language("PP_Set_Feeders_Drinkers7")
            dg_table(7, 0) = Language("PP_Set_Feeders_Drinkers7")
        End If

        ' The value rows are 0, 2, 3, 5 and 7, and UpdateStructVer7 reads the same cells back, so
        ' both mappings must change together.
        dg_table(0, 1) = Utilities.FromNumToTime(m_structFeedDrink.adjust_time)
        dg_table(2, 1) = m_structFeedDrink.feed_of_line
        dg_table(3, 1) = m_structFeedDrink.feeder_time
        dg_table(5, 1) = m_structFeedDrink.feed_line_time
        dg_table(7, 1) = m_structFeedDrink.drinker_time

        UpdateHelpArray(dg_table)

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case Table_Version()
            Case 7
                UpdateStructVer7(dg_table, dg_display)
            Case Else

        End Select

    End Sub

    Private Sub UpdateStructVer7(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        ' The clock text in row 0 is turned back into a number, the reverse of the FromNumToTime
        ' call used when filling the grid.
        m_structFeedDrink.adjust_time = Utilities.FromTimeToNum(dg_table(0, 1))
        m_structFeedDrink.feed_of_line = dg_table(2, 1)
        m_structFeedDrink.feeder_time = dg_table(3, 1)
        m_structFeedDrink.feed_line_time = dg_table(5, 1)
        m_structFeedDrink.drinker_time = dg_table(7, 1)

    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Select Case Table_Version()
            Case 7
                ValueValidationVer7(row_num, col_num, dg_table)
            Case Else
        End Select
    End Sub

End Class
