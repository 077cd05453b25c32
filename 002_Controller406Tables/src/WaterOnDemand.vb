' Holds a 50-record water-on-demand schedule, each record a valve, a day and a start and end time,
' sent under table command 165. CopyData moves the records between the structure array and
' conv_buf in either direction. ConvertDataFromStructureToDataTable and UpdateStruct move them
' between the array and the grid. PrepareGridForDisplay sets captions, alignment and formats for
' the four columns that SetRowsAndColsNum declares.
Imports Ralsator
Imports DalnoMex
Imports SolnoLio

Public Class WaterOnDemand
    Inherits cPlatinumTable

    Public Sub New()
        m_intTableCommandID = 165
        Me._ShowColumnsHeader = True
        enable_send_to = True
        ' Len of one structure element gives the byte size of a single record.
        m_intRecordSize = Len(m_structWaterOnDemand(0))
    End Sub

    ''' <summary>
    ''' The loops below use 0 To 49 and SetRowsAndColsNum uses ARRAY_SIZE rows, so the loop bounds
    ''' must stay equal to ARRAY_SIZE - 1.
    ''' </summary>
    Private Const ARRAY_SIZE As Short = 50
    Private m_structWaterOnDemand(ARRAY_SIZE - 1) As WaterOnDemand_Struct

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim i As Short
        Dim j As Short = 1

        ' Each record's fields are converted in the order Valve, Day, FromTime, ToTime, all
        ' sharing the position variable j that starts at 1. The order is the same in both
        ' directions, so reordering these calls changes the buffer layout.
        For i = 0 To 49

            ElementConverter(Me.conv_buf, Me.m_structWaterOnDemand(i).Valve, data_direction, j, MyBase.IsBigEndian)
            ElementConverter(Me.conv_buf, Me.m_structWaterOnDemand(i).Day, data_direction, j, MyBase.IsBigEndian)
            ElementConverter(Me.conv_buf, Me.m_structWaterOnDemand(i).FromTime, data_direction, j, MyBase.IsBigEndian)
            ElementConverter(Me.conv_buf, Me.m_structWaterOnDemand(i).ToTime, data_direction, j, MyBase.IsBigEndian)

        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.CaptionText = Me.m_strTableCaption

        Dim i As Integer
        For i = 0 To Me.m_intTableTotalColumns - 1 'columns
            dg_display.ColumnAlignment(i) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Next 'column

        dg_display.TheDataGrid.Columns(0).HeaderText = Me.Language("PP_WOD_Header1").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Me.Language("PP_WOD_Header2").ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = Me.Language("PP_WOD_Header3").ToString
        dg_display.TheDataGrid.Columns(3).HeaderText = Me.Language("PP_WOD_Header4").ToString


        dg_display.ColumnFormat(0) = "{0:0}"

        'Added on version 4.82
        dg_display.ColumnFormat(1) = "{00:00}"
        dg_display.ColumnFormat(2) = "{00:00}"

        dg_display.ColumnFormat(3) = "{0:0}"

        Return True

    End Function

    ''' <summary>
    ''' The grid holds Day, start time, end time and Valve in columns 0 to 3, which is how the
    ''' conversion methods below fill and read them.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = ARRAY_SIZE
        m_intTableTotalColumns = 4 'Valve , Day, Start Time , End Time
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim i As Integer

        For i = 0 To 49 'rows
            dg_table.AddData(Me.m_structWaterOnDemand(i).Day, i, 0)
            ' Times are stored as numbers and shown as time text, and UpdateStruct turns them back
            ' with FromTimeToNum.
            dg_table.AddData(FromNumToTime((Me.m_structWaterOnDemand(i).FromTime)), i, 1)
            dg_table.AddData(FromNumToTime((Me.m_structWaterOnDemand(i).ToTime)), i, 2)
            dg_table.AddData(Me.m_structWaterOnDemand(i).Valve, i, 3)
        Next i

        MyBase.UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim i As Integer

        For i = 0 To 49 'rows
            Me.m_structWaterOnDemand(i).Day = CShort(dg_table(i, 0))
            Me.m_structWaterOnDemand(i).FromTime = FromTimeToNum(CStr(dg_table(i, 1)))
            Me.m_structWaterOnDemand(i).ToTime = FromTimeToNum(CStr(dg_table(i, 2)))
            ' Going through CSng lets a decimal cell such as 2.0 convert, and CShort then rounds
            ' it to a whole number.
            Me.m_structWaterOnDemand(i).Valve = CShort(CSng(dg_table(i, 3)))
        Next
    End Sub

End Class
