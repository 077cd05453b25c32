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
End Class
