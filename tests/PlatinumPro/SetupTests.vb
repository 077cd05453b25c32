Imports DalnoMex
Imports SolnoLio
Imports Xunit

Partial Public Class PlatinumProTests

    ''' <summary>
    ''' Installation / Setup, table version 3, of a PP_6: the feed area row (11) is labelled Feed
    ''' Area, not Wind Speed Unit a second time (the wind speed row is 3).
    ''' </summary>
    <Fact>
    Public Sub SetupVersion3LabelsTheFeedAreaRow()
        Dim prefs As TablesPreferencesInitiator = Preferences(49, 0, 3)
        prefs.Configurator = New ControllerConfiguration.clsControllerConfiguratorManager(m_strFolder, "Farm1", New ControllerInfo(ControllerType.PP_6, 3, 20, 1, 1, 20), New List(Of String) From {"HW1", "PRG1", "IO1"})
        prefs.platinumtype = ControllerType.PP_6
        For Each pair As String() In {New String() {"PP_Instl_Setup12", "Wind Speed Unit"}, New String() {"PP_Instl_Setup13", "Feed Area"}}
            Dim word As New ControllerLanguage(Lang.ENGLISH)
            word.KeyLanguagesStr.AddRange({pair(0), pair(1), ""})
            prefs.LangCollection.Add(word, pair(0))
        Next
        Dim table As New PlatinumPro.Setup()
        table.InitializeTable(prefs)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Assert.Equal({"Wind Speed Unit", "Feed Area"}, {dg_table(3, 0).ToString, dg_table(11, 0).ToString})
    End Sub
End Class
