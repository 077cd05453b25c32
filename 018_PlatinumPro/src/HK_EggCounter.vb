' Displays one unsigned egg counter per device in the "EggCounter" group, and that group's size
' sets the array length, the record size and the grid's row count. InitializeTable must run before
' CopyData or the grid conversion, because it builds the array and sizes the record. CopyData
' moves the counters between the buffer and the array, and ConvertDataFromStructureToDataTable
' shows one row per counter.
Imports DalnoMex
Imports System.Windows.Forms

Public Class HK_EggCounter
    Inherits cPlatinumProTable

    Protected m_structHK As HK_EggCounterStruct

    Public Sub New()
        m_intTableCommandID = 280
    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_structHK = New HK_EggCounterStruct(m_objDevicesGroupsManager.MaxDevicesInGroup("EggCounter", TypeOfIO.None))
        ' Record and total sizes follow the array length fixed just above; a single record makes
        ' up the whole table.
        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size
        m_intTotalTableDataSize = m_intRecordSize
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        CopyDataVer1(data_direction)
    End Sub
    Public Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        ' t starts at 1 and is handed to every conversion, with counters taken in index order.
        Dim t As Integer = 1
        For i As Integer = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("EggCounter", TypeOfIO.None) - 1
            ElementConverterA(conv_buf, m_structHK.EggCounter(i), data_direction, t)
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("HK_EggCounter")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("TotalEggs")

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        MyBase.m_intTableTotalColumns = 2
        MyBase.m_intTableTotalRows = m_objDevicesGroupsManager.MaxDevicesInGroup("EggCounter", TypeOfIO.None)
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        For i As Integer = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("EggCounter", TypeOfIO.None) - 1
            ' Column 0 shows a 1-based device number, so the counter at index 0 appears as 1.
            dg_table(i, 0, -1) = i + 1
            dg_table(i, 1, -1) = String.Format("{0:0}", m_structHK.EggCounter(i))
        Next
    End Sub
    Protected Structure HK_EggCounterStruct
        Public EggCounter() As UInteger

        Public Sub New(ByVal TotalEggCounter As UInteger)
            ' CLng keeps the subtraction out of unsigned arithmetic. A count of 3 gives ReDim(2),
            ' which is three elements, and a count of 0 gives ReDim(-1), an empty array.
            ReDim EggCounter(CLng(TotalEggCounter) - 1)
        End Sub
    End Structure
End Class
