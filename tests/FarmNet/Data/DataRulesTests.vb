Imports System.IO
Imports DalnoMex
Imports Xunit

''' <summary>
''' The rules the data jobs rest on: when the auto collect is due, and which tables a controller
''' family's settings file holds.
''' </summary>
Public Class DataRulesTests

    ''' <summary>
    ''' The auto collect's resolutions as frmAutoCollect saves them: once a day (OnceADay) at
    ''' CollectTime, due only within the minute before that time; every N hours, due within the
    ''' minute before each Nth hour counted from 1 Jan 2000.
    ''' </summary>
    <Fact>
    Public Sub TheAutoCollectIsDueOnlyInTheMinuteBeforeItsTime()
        If Now.Second >= 58 Then Threading.Thread.Sleep(3000)
        Dim nextMinute As Date = Now.AddMinutes(1)
        Dim schedule As New FarmNet.AutoCollectSetting
        schedule.initialize()
        schedule.TimeIntervals = COLLECT_RESULOTION.OnceADay
        schedule.CollectTime = nextMinute.ToString("HH:mm")
        Dim seconds As Integer
        Assert.True(schedule.TimeToCollect(seconds))
        Assert.InRange(seconds, 1, 59)

        schedule.CollectTime = Now.AddMinutes(5).ToString("HH:mm")
        Assert.False(schedule.TimeToCollect(seconds))
        Assert.Equal(-1, seconds)

        schedule.TimeIntervals = COLLECT_RESULOTION.Two_Hours
        Dim toNext As Integer = 7200 - CInt(Math.Floor((Now - New Date(2000, 1, 1)).TotalSeconds)) Mod 7200
        Assert.Equal(toNext < 60, schedule.TimeToCollect(seconds))
    End Sub

    ''' <summary>
    ''' The family of a controller (SaveAndLoadWhereClauseQuery) names the tables saved and loaded
    ''' in DB/SaveAndLoad.DB; clsSaveAndLoad makes each by its class name in the family's part
    ''' (TablesAssemblyName), and a name that stands for no table ends the list there.
    ''' </summary>
    <Fact>
    Public Sub TheAC2000FamilySavesItsControlTablesEachATableOfItsPart()
        Dim program As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        Dim db As XElement = XElement.Load(Path.Combine(program, "DB", "SaveAndLoad.DB"))
        Dim control As New FarmNet.cControl_AC2000Broiler(Nothing)
        Assert.True(control.SaveAndLoadEnabeld)
        Dim tables = control.SaveAndLoadWhereClauseQuery().SelectMany(Function(family) db.<SaveAndLoadTables>.Elements(family).Elements).ToList()
        Assert.Contains("Temperature", tables.Select(Function(t) t.@KeyName))
        Dim part As Reflection.Assembly = Reflection.Assembly.Load(control.TablesAssemblyName())
        For Each table As XElement In tables
            Dim tableType As Type = part.GetTypes().FirstOrDefault(Function(t) t.Name = table.@Name AndAlso Not t.IsNested)
            Assert.True(tableType IsNot Nothing AndAlso GetType(SolnoLio.cTable).IsAssignableFrom(tableType), table.@Name)
        Next
    End Sub
End Class
