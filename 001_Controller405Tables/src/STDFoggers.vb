' Holds a fixed array of fogger schedule records, each a day, a start and end time, a target
' humidity and on and off seconds, and moves them between a byte buffer and an editable grid.
' CopyData serializes or fills the whole array in both directions.
' ConvertDataFromStructureToDataTable fills the grid and then calls UpdateHelpArray, which
' ValueValidation relies on for the last accepted value of each cell. UpdateStruct writes the
' edited grid back into the array. The grid shows 20 rows that map to records 1 through 20, so
' record 0 is carried in the buffer but never shown or edited.
Imports SolnoLio
Imports System.Windows.Forms

Public Class STDFoggers
    Inherits SolnoLio.cTable
    ''' <summary>
    ''' The array holds 21 records, one more than the 20 grid rows, because the grid skips slot 0.
    ''' </summary>
    Dim ARRAY_SIZE As Int16 = 21
    Dim m_objFoggers(ARRAY_SIZE - 1) As Foggers_Struct

    Public Structure Foggers_Struct
        Dim Day As Int16
        Dim FromTime As Int16
        Dim ToTime As Int16
        Dim ToHum As Int16
        Dim OnSec As Int16
        Dim OffSec As Int16
    End Structure

    Public Sub New()
        MyBase.new()
        ' Command ID sent to the base class to identify this table.
        m_intTableCommandID = 159
        Me._ShowColumnsHeader = True
        Me.enable_send_to = True
        ' Len of a structure of six Int16 fields gives a record size of 12 bytes.
        m_intRecordSize = Len(m_objFoggers(0))
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        ' One cursor is shared by every converter call, so the field order below and across
        ' records fixes the buffer layout, starting at 1.
        Dim i As Integer = 1
        Dim index As Integer = 0

        For index = 0 To ARRAY_SIZE - 1
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objFoggers(index).Day, data_direction, i)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objFoggers(index).FromTime, data_direction, i)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objFoggers(index).ToTime, data_direction, i)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objFoggers(index).ToHum, data_direction, i)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objFoggers(index).OnSec, data_direction, i)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objFoggers(index).OffSec, data_direction, i)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_StartTime")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_EndTime")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_ToHumidity")
        dg_display.TheDataGrid.Columns(4).HeaderText = Language("PP_OnSec")
        dg_display.TheDataGrid.Columns(5).HeaderText = Language("PP_OffSec")


        Dim i As Integer
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.ColumnFormat(0) = "{0:0}"
        ' For a plain number, the literal colon puts the last two digits after it, so 830 would
        ' show as 08:30.
        dg_display.ColumnFormat(1) = "{0:00:00}"
        dg_display.ColumnFormat(2) = "{0:00:00}"
        dg_display.ColumnFormat(3) = "{0:0}"
        dg_display.ColumnFormat(4) = "{0:0}"
        dg_display.ColumnFormat(5) = "{0:0}"
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' These must stay within ARRAY_SIZE - 1, because rows are read from and written to index
        ' row + 1.
        m_intTableTotalRows = 20
        m_intTableTotalColumns = 6
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            ' Grid row i shows record i + 1, so record 0 is never displayed.
            dg_table.AddData(m_objFoggers(i + 1).Day, i, 0)
            dg_table.AddData(DalnoMex.Utilities.FromNumToTime(m_objFoggers(i + 1).FromTime), i, 1)
            dg_table.AddData(DalnoMex.Utilities.FromNumToTime(m_objFoggers(i + 1).ToTime), i, 2)
            dg_table.AddData(m_objFoggers(i + 1).ToHum, i, 3)
            dg_table.AddData(m_objFoggers(i + 1).OnSec, i, 4)
            dg_table.AddData(m_objFoggers(i + 1).OffSec, i, 5)

        Next
        ' Stores the values just loaded as the last accepted ones, so ValueValidation has
        ' something to restore.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer

        For i = 1 To m_intTableTotalRows
            ' Grid values are narrowed to Int16 when assigned, and no range check is made here
            ' beyond what ValueValidation already did.
            m_objFoggers(i).Day = dg_table(i - 1, 0)
            m_objFoggers(i).FromTime = DalnoMex.Utilities.FromTimeToNum(dg_table(i - 1, 1))
            m_objFoggers(i).ToTime = DalnoMex.Utilities.FromTimeToNum(dg_table(i - 1, 2))
            m_objFoggers(i).ToHum = dg_table(i - 1, 3)
            m_objFoggers(i).OnSec = dg_table(i - 1, 4)
            m_objFoggers(i).OffSec = dg_table(i - 1, 5)
        Next

    End Sub

    ''' <summary>
    ''' Times (columns 1 and 2) go through Check_Time; the other cells must be plain numbers in their
    ''' range (humidity 0 to 100, day and seconds 0 to 999), else the last accepted value comes back.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 999
        Dim grid_value As Object = dg_table(row_num, col_num)

        If col_num = 1 Or col_num = 2 Then
            ' Check_Time receives the previous accepted value, and its result is saved both in the
            ' cell and as the new fallback.
            grid_value = DalnoMex.Utilities.Check_Time(grid_value, help_array(row_num, col_num))
            dg_table(row_num, col_num) = grid_value
            help_array(row_num, col_num) = grid_value
            Exit Sub
        End If
        ' A non-numeric entry, or one CheckMinus rejects, is put back to the last accepted value
        ' with no message.
        If Not (DalnoMex.Utilities.CheckMinus(grid_value)) Or Not IsNumeric(grid_value) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Only the humidity column is capped at 100. For example, entering 150 there shows the
        ' range message and restores the old value, while 150 in the seconds column is accepted.
        If col_num = 3 Then max_value = 100
        If Not (DalnoMex.Utilities.CheckMinMaxValue(grid_value, min_value, max_value)) Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = grid_value
        End If
    End Sub

End Class
