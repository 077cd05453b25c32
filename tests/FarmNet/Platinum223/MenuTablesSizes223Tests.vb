Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' Every table that a 2.23 house's Setting menu (Language223.CSV, as BuildMenu reads it for the
''' house), the items' Set windows and its hot-key list open has its size and layout version in the
''' commands set the site hands the house from DB\ControllersCommands.DB: each item goes through the
''' controller's own menu method (as SetReferenceToRequestedControllerTable routes it) and
''' InitializeRequestedTableObject, its Set window through Set_Refernce (shown; a table the DB does
''' not give reads nothing: an empty window), each hot key through CreateRequestedHotKey, in each
''' vent mode and on either side of firmware 3.01.
''' </summary>
<Collection("WinForms")>
Public Class MenuTablesSizes223Tests
    Inherits PlatinumHouseRun

    <Fact>
    Public Sub EveryTableOfTheMenuAndTheHotKeysHasItsSize()
        Start(ControllerType.Classic_Platinum_23, {3, 23, 1})
        Assert.Equal("cControl2_23", Control.GetType().Name)
        ' Fan 1's two relays, so that Feeders And Drinkers opens (it needs a fan).
        CType(MenuTablesWalk.Field("_RelaysLayout").GetValue(Control), Object())(1) = Ralsator.modConsts.Relays.FAN_1_HI
        CType(MenuTablesWalk.Field("_RelaysLayout").GetValue(Control), Object())(2) = Ralsator.modConsts.Relays.FAN_1_LO
        Dim missing As List(Of String) = MenuTablesWalk.TablesWithoutSize(Control, {0, 1, 2, 3, 4, 5}, setWindows:=True)
        Assert.True(missing.Count = 0, String.Join(Environment.NewLine, missing))
    End Sub

End Class

''' <summary>
''' Walks a 2.23-family house's menu and hot keys, as the program opens them: names each table
''' whose command the house's commands set does not hold, or hands each table to a rule.
''' </summary>
Friend Module MenuTablesWalk

    Private ReadOnly MenuMethods As New Dictionary(Of String, String) From {
        {"CONTROL", "ControlMenuTables"}, {"DEVICE", "DeviceMenuTables"}, {"MANAGEMENT", "ManageMenuTables"},
        {"SCALE", "ScaleMenuTables"}, {"TEST", "TestMenuTables"}, {"SERVICE", "ServiceMenuTables"},
        {"INSTALLATION", "InstallMenuTables"}}
    Private Const ANY As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Public Function TablesWithoutSize(control As FarmNet.cController, hotKeys As Byte(), Optional setWindows As Boolean = False) As List(Of String)
        Dim missing As New SortedSet(Of String)
        Dim commands As XElement = CType(Field("m_objControllerCommandsData").GetValue(control), XElement)
        ' A plain cEmptyTable is a command with no bytes (Bird Inventory's add); command 0 is a
        ' display of other tables, 1 the version table that the site reads by itself.
        ForEachTable(control, hotKeys, Sub(item, t, again)
                                           If t.GetType() IsNot GetType(SolnoLio.cEmptyTable) AndAlso t.TableCmd > 1 AndAlso commands.Element(CStr("Command_" & t.TableCmd)) Is Nothing Then missing.Add(item & ": " & t.GetType().FullName & " " & t.TableCmd)
                                       End Sub, setWindows)
        Return missing.ToList()
    End Function

    ''' <summary>
    ''' The Set button on the table the house has open (TableObj), as the main window enables it
    ''' (EnableDisableTablesSetpointBtn) and clicks it (Set_Refernce): the Set window opened until its
    ''' read ends, shown, then closed. Gives the set point it read, with its related tables
    ''' (RelatedObjects), or Nothing where the button is disabled.
    ''' </summary>
    Public Function OpenSetWindow(control As FarmNet.cController, menu As String, key As String) As SolnoLio.cTable
        If FarmNet.modGlobals.TableObj Is Nothing OrElse Not CBool(control.GetType().GetMethod("EnableDisableTablesSetpointBtn", ANY).Invoke(control, {""})) Then Return Nothing
        Field("m_strSelectedMenu").SetValue(control, menu.ToUpper)
        ' The window's read works out the house's vent and curtain state again (UpdateVariables); the
        ' walk keeps its own.
        Dim ventAndCurtain As Object = Field("m_boolVentAndCurtainTableCanOpen").GetValue(control)
        FarmNet.modGlobals.SetTableObj = Nothing
        control.Set_Refernce(key)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop While FarmNet.modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled AndAlso watch.ElapsedMilliseconds < 15000
        ' Closing the window lets its set point go (frmSet's closing), so it is taken before.
        Dim setPoint As SolnoLio.cTable = FarmNet.modGlobals.SetTableObj
        Dim setForm As Form = CType(GetType(FarmNet.modGlobals).GetField("set_form", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing), Form)
        Dim shown As Boolean = setForm IsNot Nothing AndAlso setForm.Visible
        If setForm IsNot Nothing Then setForm.Close()
        Field("m_boolVentAndCurtainTableCanOpen").SetValue(control, ventAndCurtain)
        Assert.True(shown, menu & " / " & key & ": the Set window is shown")
        Return setPoint
    End Function

    Public Function Field(name As String) As FieldInfo
        Return GetType(FarmNet.cController).Assembly.GetTypes().Select(Function(c) c.GetField(name, ANY)).First(Function(f) f IsNot Nothing)
    End Function

    ''' <summary>
    ''' Opens each item of the house's menus (but the relay test's) and each hot key, in each vent
    ''' mode and on either side of firmware 3.01, and hands each table it makes, and the tables
    ''' read with it, to visit, with a function that opens the item again and gives that table anew;
    ''' with setWindows, also the tables each item's Set window reads (OpenSetWindow).
    ''' </summary>
    Public Sub ForEachTable(control As FarmNet.cController, hotKeys As IEnumerable(Of Byte), visit As Action(Of String, SolnoLio.cTable, Func(Of SolnoLio.cTable)), Optional setWindows As Boolean = False)
        Dim configurator As SolnoLio.TablesPreferencesInitiator = CType(Field("m_objTablesConfigurator").GetValue(control), SolnoLio.TablesPreferencesInitiator)
        Dim tables = Function(front As SolnoLio.cTable) {CObj(front)}.Concat(If(front.RelatedObjects, New List(Of Object))).OfType(Of SolnoLio.cTable)().ToList()
        Dim check = Sub(item As String, open As Func(Of SolnoLio.cTable))
                        Dim table As SolnoLio.cTable = open()
                        If table Is Nothing Then Return
                        Dim opened As List(Of SolnoLio.cTable) = tables(table)
                        For i As Integer = 0 To opened.Count - 1
                            Dim index As Integer = i
                            visit(item, opened(i), Function() tables(open())(index))
                        Next
                    End Sub
        configurator.EmergencyCardSlotLocation = New List(Of Integer) From {1}
        Field("m_boolVentAndCurtainTableCanOpen").SetValue(control, True)
        ' A refused table's message is closed as the user closes it.
        Using closer As New Timer With {.Interval = 50}
            AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.Close())
            closer.Start()
            For Each mode In {VentMode.PRECISION, VentMode.STANDARD, VentMode.Relay}
                For Each from301 In {False, True}
                    Field("m_enumVentMode").SetValue(control, mode)
                    Field("m_boolControllerVersion301AndUp").SetValue(control, from301)
                    For i As Byte = 0 To CByte(control.NumberOfMainMenuItems - 1)
                        Dim menu As String = control.MainMenuItemKey(i)
                        If Not MenuMethods.ContainsKey(menu.ToUpper) Then Continue For
                        For j As Byte = 0 To CByte(control.NumberOfMenuItems(menu) - 1)
                            Dim key As String = control.MenuItemKey(menu, j)
                            ' These two open the relay test window, not a table.
                            If key = "Switches And Relays" OrElse key = "Relays Extension" Then Continue For
                            Dim open = Function() As SolnoLio.cTable
                                           FarmNet.modGlobals.TableObj = Nothing
                                           control.GetType().GetMethod("ClearTableRelatedObjectsList", ANY).Invoke(control, Nothing)
                                           control.GetType().GetMethod(MenuMethods(menu.ToUpper), ANY).Invoke(control, {key})
                                           If FarmNet.modGlobals.TableObj IsNot Nothing Then control.InitializeRequestedTableObject(FarmNet.modGlobals.TableObj, key)
                                           Return FarmNet.modGlobals.TableObj
                                       End Function
                            check(menu & " / " & key, open)
                            If setWindows Then check(menu & " / " & key & " > Set", Function() If(open() Is Nothing, Nothing, OpenSetWindow(control, menu, key)))
                        Next
                    Next
                    For Each hotKey As Byte In hotKeys
                        check("hot key " & hotKey, Function()
                                                      Dim args As Object() = {hotKey, Nothing}
                                                      control.GetType().GetMethod("CreateRequestedHotKey", ANY).Invoke(control, args)
                                                      Return CType(args(1), SolnoLio.cTable)
                                                  End Function)
                    Next
                Next
            Next
        End Using
    End Sub

End Module
