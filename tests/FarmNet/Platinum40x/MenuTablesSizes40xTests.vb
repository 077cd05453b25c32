Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' Every table that a 4.0x house's menus (Language223.CSV, as BuildMenu reads it for the version),
''' their Set windows and its hot-key list open has its size and layout in ControllersCommands.DB for
''' that version: each item is opened as the tables menu opens it (SetReferenceToRequestedControllerTable,
''' until its read ends), its Set window as the Set button opens it (MenuTablesWalk.OpenSetWindow),
''' each hot key as the Hot Keys list makes it (CreateHotKey). A table the DB does not give reads 0
''' bytes and opens empty.
''' </summary>
<Collection("WinForms")>
Public Class MenuTablesSizes40xTests
    Inherits PlatinumHouseRun

    <Theory>
    <InlineData(3)>
    <InlineData(5)>
    <InlineData(6)>
    <InlineData(8)>
    <InlineData(9)>
    Public Sub EveryTableTheMenusAndHotKeysOpenHasItsSize(minor As Integer)
        Start(ControllerType.Classic_Platinum_23, {4, minor, 1})
        ' A stir fan on relay 1 (receive once, byte 10 + relay: the 4.06-4.09's STIRFAN1, 96), so
        ' that their Stir Fan Levels and Stir Fan Program open, EXH_FAN1 (85) on relay 2, so that
        ' Levels Of Ventilation opens, the 4.06-4.09's FEEDER_WIN_OP and FEEDER_WIN_CL (159, 160) on
        ' relays 3 and 4 and a vent controller analog output (byte 91 on: Vent_Controller_AO, 23),
        ' so that their Feeders And Drinkers and the 4.03's and 4.05's open.
        Dim receiveOnce(91) As Byte
        receiveOnce(11) = 96
        receiveOnce(12) = 85
        receiveOnce(13) = CByte(Controller_406_Tables.modConsts.Relays.FEEDER_WIN_OP)
        receiveOnce(14) = CByte(Controller_406_Tables.modConsts.Relays.FEEDER_WIN_CL)
        receiveOnce(91) = CByte(Ralsator.modConsts.Analog_Outputs.Vent_Controller_AO)
        SetBytes(144, receiveOnce)
        Control.ReceiveOnce()
        Control.InitiateTablePreferences()
        ' Level control by weight, so that Min/Max Level has its Set window (by CO2 its set point is
        ' Sys_SoftMinMaxLevel, 109).
        CType(MenuTablesWalk.Field("m_objTablesConfigurator").GetValue(Control), Object).LevelControl = Controller_403_Tables.modConsts.LevelControl.by_weight
        Dim commands As XElement = CType(GetType(FarmNet.cController).GetField("m_objControllerCommandsData", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Control), XElement)
        Dim missing As New List(Of String)
        Dim check As Action(Of String, Object) = Sub(item, table)
                                                     ' System Parameters reads none of its own: it reads and sends its Sys_ tables.
                                                     If TypeOf table Is Controller_403_Tables.SystemParameters Then Return
                                                     ' A table of command 0 reads none of its own (Temp And Timer Settings' Set window: its related tables).
                                                     If CInt(table.TableCmd) = 0 Then Return
                                                     If commands.Element("Command_" & CInt(table.TableCmd)) Is Nothing Then missing.Add(item & ": " & table.GetType().FullName & " " & CInt(table.TableCmd))
                                                 End Sub
        Dim related As FieldInfo = GetType(FarmNet.cController).GetField("_TableRelatedObjectList", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' A table refused for the house's layout says so in a message box: closed, as a user would.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name.Contains("MessageBox")).ToList()
                                        f.Close()
                                    Next
                                End Sub
        closer.Start()
        For intMain As Integer = 0 To Control.NumberOfMainMenuItems - 1
            Dim menu As String = Control.MainMenuItemKey(CByte(intMain))
            ' The history tables are read record by record by the history manager, not by a size.
            If menu.ToUpper = "HISTORY" Then Continue For
            For intItem As Integer = 0 To Control.NumberOfMenuItems(menu) - 1
                Dim key As String = Control.MenuItemKey(menu, CByte(intItem))
                FarmNet.modGlobals.TableObj = Nothing
                Control.SetReferenceToRequestedControllerTable(menu, key, key, New List(Of TableGridEventsHandlerDefinition))
                RunUntil(Function() Not FarmNet.modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
                If FarmNet.modGlobals.TableObj Is Nothing Then Continue For
                check(menu & "/" & key, FarmNet.modGlobals.TableObj)
                For Each table As Object In CType(related.GetValue(Control), List(Of Object))
                    check(menu & "/" & key & " (related)", table)
                Next
                ' Its Set window, where the Set button is enabled: the set point and its related tables.
                Dim setPoint As SolnoLio.cTable = MenuTablesWalk.OpenSetWindow(Control, menu, key)
                If setPoint Is Nothing Then Continue For
                check(menu & "/" & key & " > Set", setPoint)
                For Each table As Object In If(setPoint.RelatedObjects, New List(Of Object))
                    check(menu & "/" & key & " > Set (related)", table)
                Next
            Next
        Next
        closer.Stop()
        FarmNet.modGlobals.ApplicationTimersClassObj.StopAllTimers()
        Dim hotKeys As IList(Of Integer) = CType(GetType(FarmNet.cController).GetField("m_listStrHotHeysCaptionKeys", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Control), SortedList(Of Integer, String)).Keys
        For Each key As Integer In hotKeys.ToList()
            Dim table As Object = Control.CreateHotKey(CByte(key), Sub(data) Return, Sub(data) Return, Sub(data) Return)
            check("hot key " & key, table)
            Control.RemoveHotKeyTable(table.ToString, CONTROLLER_ID, CByte(key))
        Next
        Assert.True(missing.Count = 0, "4." & minor.ToString("00") & " tables without a size: " & String.Join("; ", missing.Distinct()))
    End Sub
End Class
