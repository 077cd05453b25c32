Imports System.Reflection
Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' History / Feed (85) of the Platinum Pro.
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
End Class
