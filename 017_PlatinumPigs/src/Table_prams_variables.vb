' Stores a water-and-feed parameter record and moves it between a byte buffer and a one-row,
' two-column grid. CopyData reads or writes the fields in a fixed order: three bytes, then the
' WaterFrom singles, then the WaterTo singles. After each copy it sets the cycle mode to daily.
' The grid always shows the feed-cycle label beside the "daily" text, and UpdateStruct stores
' FeedCycle as 0. The constructor must run Init before any CopyData, because Init sizes the two
' arrays that CopyData walks.
Option Explicit On
Imports DalnoMex
Imports SolnoLio
Public Structure Sys_WaterAndFeed_Struct
    Dim FeedCycle As Byte
    Dim FeedDays As Byte
    Dim FeedWeek As Byte
    Dim WaterFrom() As Single
    Dim WaterTo() As Single
    Sub Init()
        ' ReDim with upper bound 1 gives two elements each, so CopyData handles 2 WaterFrom and 2
        ' WaterTo values.
        ReDim WaterFrom(1)
        ReDim WaterTo(1)
    End Sub
End Structure
Public Class Sys_WaterAndFeedPig
    Inherits cPlatinumTable

#Region "Declarations"
    Public m_structWaterAndFeed As Sys_WaterAndFeed_Struct
    Private m_strListCycleOptions As New List(Of String)
    Dim m_intSelectedFeedDays(1) As Byte
    Private Enum FeedCycleModes
        WEEK_CYCLE = 0
        DAY_CYCLE = 1
        DAILY = 2
    End Enum
    Private Enum CycleDays
        Daily = 0
        _2_Days = 2
        _3_Days = 3
        _4_Days = 4
        _5_Days = 5
        _6_Days = 6
        Week = 7
    End Enum
    Private m_enumCycleMode As FeedCycleModes
    Private m_enumCycleDays As CycleDays
    Private m_intSelectedDays As New List(Of Integer)
    Private m_objDownGridProperties As New GridProperties
    Private m_objMoreGridData As New List(Of GridProperties)
#End Region

#Region "init"

    Public Sub New()
        m_intTableCommandID = 135
        _ShowColumnsHeader = False
        ' Without this, WaterFrom and WaterTo stay Nothing, and reading their Length in CopyData
        ' throws.
        m_structWaterAndFeed.Init()
        m_strTableName = "Sys_Param_WaterAndFeed_Header"
    End Sub


    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Adds "daily" as the only cycle option, so it matches the fixed text shown in the grid.
        m_strListCycleOptions.AddRange({CStr(Language("WeekDays_Daily"))})
    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' The same position variable goes to every call in turn, so the order of these calls is
        ' the buffer layout; reordering them changes which bytes each field uses.
        Dim variable_place As Integer = 1
        ElementConverter(conv_buf, m_structWaterAndFeed.FeedCycle, data_direction, variable_place, IsBigEndian)
        ElementConverter(conv_buf, m_structWaterAndFeed.FeedDays, data_direction, variable_place, IsBigEndian)
        ElementConverter(conv_buf, m_structWaterAndFeed.FeedWeek, data_direction, variable_place, IsBigEndian)
        Dim i As Byte
        For i = 0 To m_structWaterAndFeed.WaterFrom.Length - 1
            ElementConverter(conv_buf, m_structWaterAndFeed.WaterFrom(i), data_direction, variable_place, IsBigEndian)
        Next
        For i = 0 To m_structWaterAndFeed.WaterTo.Length - 1
            ElementConverter(conv_buf, m_structWaterAndFeed.WaterTo(i), data_direction, variable_place, IsBigEndian)
        Next
        ' Runs after both reading and writing, and sets the mode to daily whatever FeedCycle
        ' holds.
        SetSelectedCycleMode()
    End Sub
    Private Sub SetSelectedCycleMode()
        m_enumCycleMode = FeedCycleModes.DAILY
    End Sub
#End Region
    Public Overrides Sub SetRowsAndColsNum()
        ' Matches the label and value cells filled in ConvertDataFromStructureToDataTable.
        m_intTableTotalRows = 1
        m_intTableTotalColumns = 2
    End Sub
#Region "Data Convert"
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
        dg_table(0, 1) = Language("WeekDays_Daily")

    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Ignores the grid contents; FeedCycle is always stored as 0.
        m_structWaterAndFeed.FeedCycle = 0
    End Sub


    Public Overrides Sub UpdateVariables(ByRef param As Byte)
        ' Passes the enum's numeric value back through param; for example, Week gives 7 and Daily
        ' gives 0.
        param = m_enumCycleDays
    End Sub

#End Region

End Class
