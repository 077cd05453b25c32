Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Length of the breeder's feed cycle in days (skip-a-day feeding), one byte. The Feed Cycle
''' table (Skip) and the Time/Growth Day table carry it as a related table.
''' </summary>
Public Class FeedCycle

    Inherits cAC2000Table

    Public Const MAX_CYCLE_DAYS As Byte = 7
    Protected m_byteCycleDays As Byte = 1

    Public Sub New()
        m_intTableCommandID = &H51
    End Sub

    Public Property CycleDays As Byte
        Get
            Return m_byteCycleDays
        End Get
        Set(value As Byte)
            m_byteCycleDays = value
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Utilities.ElementConverter(conv_buf, m_byteCycleDays, data_direction, 1, IsBigEndian)
    End Sub

End Class

''' <summary>
''' The Feed Cycle table: row 0 the cycle length (from the related FeedCycle), then one row a day
''' of the longest cycle with 1 for a feeding day and 0 for a skipped day. Days past the cycle
''' length are read-only. Sending writes the days and then the cycle length.
''' </summary>
Public Class Skip

    Inherits cAC2000Table

    Protected m_byteFeedDays(FeedCycle.MAX_CYCLE_DAYS - 1) As Byte
    Private m_objFeedCycle As FeedCycle

    Public Sub New()
        m_intTableCommandID = &H52
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i As Integer = 0 To _RelatedObjects.Count - 1
            If TypeOf _RelatedObjects(i) Is FeedCycle Then m_objFeedCycle = _RelatedObjects(i)
        Next
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim index As Integer = 1
        For i As Integer = 0 To m_byteFeedDays.Length - 1
            Utilities.ElementConverter(conv_buf, m_byteFeedDays(i), data_direction, index, IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("Ac2_Config_Col1"))
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("Ac2_Config_Col2"))
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = m_byteFeedDays.Length + 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        dg_table(0, 0) = Language("Feed Cycle")
        dg_table(0, 1) = m_objFeedCycle.CycleDays
        For i As Integer = 0 To m_byteFeedDays.Length - 1
            dg_table(i + 1, 0) = Language("Day") & " " & (i + 1)
            dg_table(i + 1, 1) = m_byteFeedDays(i)
        Next
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' The cycle length takes 1 to MAX_CYCLE_DAYS; a day takes 0 (skip) or 1 (feed), and only the
    ''' days within the cycle length.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object = 0, max_val As Object = 1
        Dim data As Object = dg_table(row_num, col_num)

        If Not Utilities.CheckMinus(data) Or Not IsNumeric(data) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If row_num = 0 Then
            min_val = 1
            max_val = FeedCycle.MAX_CYCLE_DAYS
        ElseIf row_num > Val(dg_table(0, 1)) Then
            max_val = 0
        End If
        If Not Utilities.CheckMinMaxValue(data, min_val, max_val) Then
            Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = data
        End If
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_objFeedCycle.CycleDays = CByte(dg_table(0, 1))
        For i As Integer = 0 To m_byteFeedDays.Length - 1
            m_byteFeedDays(i) = CByte(dg_table(i + 1, 1))
        Next
    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        CopyData(DataDirection.StructToArray)
        If Not MyBase.TransmitData(Primery, offset) Then Return False
        m_objFeedCycle.CopyData(DataDirection.StructToArray)
        Return m_objFeedCycle.TransmitData(Primery, 0)
    End Function

End Class
