Imports System.IO
Imports System.Reflection
Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' History / Feed (85) and the Feed Inventory set point (Sys_FeedInventory) of the Platinum Pro.
''' </summary>
Partial Public Class PlatinumProTests

    ''' <summary>
    ''' Feed history of table version 2 (no per-bird field): the block reading asks for records of
    ''' the controller's 70 bytes.
    ''' </summary>
    <Theory>
    <InlineData(GetType(PlatinumPro.HistoryFeedBroiler))>
    <InlineData(GetType(PlatinumPro.HistoryFeedBreeder))>
    Public Sub TheVersion2FeedHistoryReadsRecordsWithoutPerBird(tableType As Type)
        Dim table As cTable = CType(Activator.CreateInstance(tableType), cTable)

        table.InitializeTable(Preferences(85, 70, 2))
        Assert.Equal(70L, GetType(cTable).GetField("m_intRecordSize", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(table))
    End Sub

    ''' <summary>
    ''' Feed Inventory in pounds: a silo of 150000 lb (68100 kg, under the controller's 99999 kg) is
    ''' taken.
    ''' </summary>
    <Fact>
    Public Sub TheFeedInventoryTakesASiloOfPoundsUnderItsKilosLimit()
        Dim table As New PlatinumPro.Sys_FeedInventory With {.NumberOfSilos = 2, .WeightUnit = WeightUnits.LB,
            .FeedInventory = New List(Of Single) From {100.0F, 200.0F},
            .DevicesGroupsManager = New DevicesGroupsManager.cDevicesGroupsManager(Path.Combine(m_strFolder, "DevicesGroups"))}
        table.InitializeTable(Preferences(&H70, 1, 1), New List(Of Object) From {New PlatinumPro.FeedQuantityUpdate})
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)

        dg_table(0, 1) = "150000"
        Validate(table, 0, 1, dg_table)
        Assert.Equal("150000", dg_table(0, 1).ToString)
    End Sub

    ''' <summary>
    ''' The feed history chart shows the per-bird column (from version 3) and every feeder total,
    ''' but no change column.
    ''' </summary>
    <Theory>
    <InlineData(GetType(PlatinumPro.HistoryFeed), 1, "GrowthDay,FeederTotal,Feeder_1,Feeder_2,Feeder_3,Feeder_4")>
    <InlineData(GetType(PlatinumPro.HistoryFeedBroiler), 2, "GrowthDay,FeederTotal,Feeder_1,Feeder_2,Feeder_3,Feeder_4")>
    <InlineData(GetType(PlatinumPro.HistoryFeedBroiler), 3, "GrowthDay,PerBird,FeederTotal,Feeder_1,Feeder_2,Feeder_3,Feeder_4")>
    <InlineData(GetType(PlatinumPro.HistoryFeedBreeder), 3, "GrowthDay,PerBird,FeederTotal,Feeder_1,Feeder_2,Feeder_3,Feeder_4,Feeder_5,Feeder_6,Feeder_7,Feeder_8,Feeder_9,Feeder_10")>
    Public Sub TheFeedHistoryChartShowsTheFeederTotalsWithoutTheChanges(tableType As Type, version As Integer, expected As String)
        DalnoMex.modConsts.SettingFolder = m_strFolder & Path.DirectorySeparatorChar
        Dim table As cTable = CType(Activator.CreateInstance(tableType), cTable)
        table.InitializeTable(Preferences(85, 74, version))
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.ConvertDataFromStructureToDataTable(dg_table)
        dg_table.GetDataTable.Rows.Add(dg_table.GetDataTable.Columns.Cast(Of DataColumn).Select(Function(c) CObj("1")).ToArray)
        Assert.True(table.LoadChart(dg_table, m_strFolder & Path.DirectorySeparatorChar, "Controller:7"))
        Dim chart As ZalviNo.Chart = GetType(cTable).GetField("m_objChart", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(table)
        Try
            Dim shown As DataTable = GetType(ZalviNo.Chart).GetField("data_table", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(chart)
            Assert.Equal(expected, String.Join(",", shown.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
        Finally
            chart.CloseChart()
        End Try
    End Sub
End Class
