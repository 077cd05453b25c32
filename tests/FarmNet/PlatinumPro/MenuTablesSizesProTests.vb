Imports System.Reflection
Imports DalnoMex
Imports FarmNet
Imports Xunit

''' <summary>
''' Every table that the Platinum Pro house's menus (LANGUAGE_PLATINUM_PRO.CSV, as BuildMenu reads
''' it for the house), their Set windows, its relay test and its hot-key list open, and the tables
''' each reads with it, has its size and layout in the shipped ControllersCommands.DB (Version_26). A table the DB does
''' not give keeps the layout version the table opened before it left in the tables' preferences
''' (the relay test read 19-byte records after the Control tables, and lost its names).
''' </summary>
Partial Public Class PlatinumProHouseTests

    <Fact>
    Public Sub EveryTableTheMenusRelayTestAndHotKeysOpenHasItsSize()
        FocusOnTheHouse()
        Dim missing As New List(Of String)
        Dim check As Action(Of String, List(Of SolnoLio.cTable)) = Sub(item, tables)
                                                                       ' A table of command 0 reads nothing itself (its related tables do), nor do System
                                                                       ' Parameters (its set points do) and Hardware Checklist (the house's cards).
                                                                       For Each table As SolnoLio.cTable In tables.Where(Function(t) t.TableCmd <> 0 AndAlso Not TypeOf t Is PlatinumPro.SystemParameters AndAlso Not TypeOf t Is PlatinumPro.HardwareCheckList)
                                                                           If m_xmlCommands.Element("Command_" & table.TableCmd) Is Nothing Then missing.Add(item & ": " & table.GetType().FullName & " " & table.TableCmd)
                                                                       Next
                                                                   End Sub
        Dim related As FieldInfo = GetType(cController).GetField("_TableRelatedObjectList", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim factory As PlatinumPro.PlatinumProTableFactory = CType(GetType(cControl_PlatinumPro).GetField("m_objTablesFactory", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl), PlatinumPro.PlatinumProTableFactory)
        ' A table refused for the house's cards says so in a message box: closed, as a user would.
        Dim closer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name.Contains("MessageBox")).ToList()
                                        f.Close()
                                    Next
                                End Sub
        closer.Start()
        Dim opened As Integer = 0
        For intMain As Integer = 0 To m_objControl.NumberOfMainMenuItems - 1
            Dim menu As String = m_objControl.MainMenuItemKey(CByte(intMain))
            ' The history tables are read record by record (EachHistoryTableHasItsRecordLayoutInTheShippedFile).
            If menu.ToUpper = "HISTORY" Then Continue For
            For intItem As Integer = 0 To m_objControl.NumberOfMenuItems(menu) - 1
                Dim key As String = m_objControl.MenuItemKey(menu, CByte(intItem))
                If key = "Scale History" OrElse key = "Feed Conversion" Then Continue For
                modGlobals.TableObj = Nothing
                m_objControl.SetReferenceToRequestedControllerTable(menu, key, key, New List(Of TableGridEventsHandlerDefinition))
                ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
                Dim tables As New List(Of SolnoLio.cTable)
                ' A table refused for a card this house lacks: the one the factory makes for a house with it.
                MenuTablesSizes282Tests.AddWithRelated(TryCast(If(modGlobals.TableObj, factory.CreateTable(menu, key)), SolnoLio.cTable), tables)
                For Each table As Object In CType(related.GetValue(m_objControl), List(Of Object))
                    MenuTablesSizes282Tests.AddWithRelated(TryCast(table, SolnoLio.cTable), tables)
                Next
                If tables.Count > 0 Then opened += 1
                check(menu & "/" & key, tables)
                ' Its Set window, where the Set button is enabled: the set point and its related tables.
                Dim setWindow As New List(Of SolnoLio.cTable)
                MenuTablesSizes282Tests.AddWithRelated(MenuTablesWalk.OpenSetWindow(m_objControl, menu, key), setWindow)
                check(menu & "/" & key & " > Set", setWindow)
            Next
        Next
        closer.Stop()
        Assert.True(opened > 70, opened & " items")
        ' The Relay button: the house's relay test.
        m_objControl.LoadRelayTest(False, False)
        Dim relayTest As New List(Of SolnoLio.cTable)
        MenuTablesSizes282Tests.AddWithRelated(TryCast(modGlobals.g_objRelaysTest, SolnoLio.cTable), relayTest)
        check("relay test", relayTest)
        modGlobals.ApplicationTimersClassObj.StopAllTimers()
        m_objControl.CloseRelayTestForm()
        Dim hotKeys As IList(Of Integer) = CType(GetType(cController).GetField("m_listStrHotHeysCaptionKeys", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl), SortedList(Of Integer, String)).Keys
        For Each hotKey As Integer In hotKeys.ToList()
            Dim args As Object() = {CByte(hotKey), Nothing}
            GetType(cControl_PlatinumPro).GetMethod("CreateRequestedHotKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(m_objControl, args)
            Dim tables As New List(Of SolnoLio.cTable)
            MenuTablesSizes282Tests.AddWithRelated(TryCast(args(1), SolnoLio.cTable), tables)
            check("hot key " & hotKey, tables)
        Next
        Assert.True(hotKeys.Count > 5, hotKeys.Count & " hot keys")
        Assert.True(missing.Count = 0, "Platinum Pro tables without a size: " & String.Join("; ", missing.Distinct()))
    End Sub

End Class
