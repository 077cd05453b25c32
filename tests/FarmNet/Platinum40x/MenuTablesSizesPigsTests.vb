Imports DalnoMex
Imports Xunit

''' <summary>
''' Every table that a pig house's Setting menu (PP_PIGS_MENU.CSV, as cControl_PlatinumPigs.BuildMenu
''' reads it) and its hot-key list open has its size and layout version in the commands set the
''' site hands the house from DB\ControllersCommands.DB (the walk of MenuTablesSizes223Tests).
''' </summary>
<Collection("WinForms")>
Public Class MenuTablesSizesPigsTests
    Inherits PlatinumHouseRun

    <Fact>
    Public Sub EveryTableOfTheMenuAndTheHotKeysHasItsSize()
        Start(ControllerType.Platinum3_23_AC2000Pigs, {4, 6, 1})
        Assert.Equal("cControl_PlatinumPigs", Control.GetType().Name)
        Dim missing As List(Of String) = MenuTablesWalk.TablesWithoutSize(Control, {0, 1, 2, 4, 5, 6, 8})
        Assert.True(missing.Count = 0, String.Join(Environment.NewLine, missing))
    End Sub

End Class
