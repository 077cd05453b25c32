Imports System.Reflection
Imports DalnoMex
Imports Xunit

''' <summary>
''' Every table a 2.82 house opens from its Setting menu (Language282.CSV, as the house builds its
''' menu; History's as the history manager makes them) and from its Hot Keys list finds its size and
''' layout in the shipped ControllersCommands.DB (without one a table keeps the layout version the table
''' opened before it left: History Setup lost its CO2 items after Bird Scale Setting).
''' </summary>
<Collection("WinForms")>
Public Class MenuTablesSizes282Tests
    Implements IDisposable

    ' The program's data folders and main window, as a user starts it.
    Private ReadOnly m_objProgram As New ProgramWindow()

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objProgram.Dispose()
    End Sub

    ''' <summary>The table and the tables it reads with (its related tables, and theirs).</summary>
    Friend Shared Sub AddWithRelated(table As SolnoLio.cTable, tables As List(Of SolnoLio.cTable))
        If table Is Nothing OrElse tables.Contains(table) Then Return
        tables.Add(table)
        If table.RelatedObjects IsNot Nothing Then
            For Each related As Object In table.RelatedObjects
                If TypeOf related Is SolnoLio.cTable Then AddWithRelated(CType(related, SolnoLio.cTable), tables)
            Next
        End If
    End Sub

    <Fact>
    Public Sub EveryMenuAndHotKeyTableHasItsSize()
        ' The house as the site loads a 2.82.5: its version, the commands set of the shipped DB, its language.
        Dim control As New FarmNet.cControl2_82(Nothing)
        control.ControlType = ControllerType.Platinum3_082_AC2000CO2
        control.CtrlVerMajor = 2
        control.CtrlVerMinor = 82
        control.CtrlVerRevision = 5
        control.InitTablePreferencesBasicData()
        Dim commands As XElement = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        control.CommandsData = commands
        control.LoadControlLanguageFromCSV()
        control.InitiateTablePreferences()
        control.InitControlerSpecailMembers()
        Assert.True(control.BuildMenu())
        Dim menus As SolnoLio.clsControllerMenu = CType(GetType(FarmNet.cController).GetField("m_objControllerMenus", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(control), SolnoLio.clsControllerMenu)
        ' The menus SetReferenceToRequestedControllerTable hands a key to; History (and Scale History from
        ' any menu) goes to the history manager, which makes its tables by SetReferenceToHistoryCommand.
        Dim creators As New Dictionary(Of String, String) From {{"CONTROL", "ControlMenuTables"}, {"DEVICE", "DeviceMenuTables"}, {"MANAGEMENT", "ManageMenuTables"},
            {"SCALE", "ScaleMenuTables"}, {"TEST", "TestMenuTables"}, {"SERVICE", "ServiceMenuTables"}, {"INSTALLATION", "InstallMenuTables"}, {"HISTORY", "SetReferenceToHistoryCommand"}}
        Dim clearRelated As MethodInfo = GetType(FarmNet.cController).GetMethod("ClearTableRelatedObjectsList", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim requestedKey As FieldInfo = GetType(FarmNet.cController).GetField("m_strHistoryTableRequestedKey", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim missing As New List(Of String)
        Dim opened As Integer = 0
        For i As Integer = 0 To menus.NumberOfMenuItems("Main Menu") - 1
            Dim menu As String = menus.MainMenuItemKey(CByte(i))
            If Not creators.ContainsKey(menu.ToUpper) Then Continue For
            For j As Integer = 0 To menus.NumberOfMenuItems(menu) - 1
                Dim key As String = menus.MenuItemKey(menu, CByte(j))
                FarmNet.modGlobals.TableObj = Nothing
                FarmNet.modGlobals.g_objRelaysTest = Nothing
                clearRelated.Invoke(control, Nothing)
                If menu.ToUpper = "HISTORY" OrElse key = "Scale History" Then
                    ' The key the menu's click keeps for the history manager, which names the table by it.
                    requestedKey.SetValue(control, key)
                    control.SetReferenceToHistoryCommand(FarmNet.modGlobals.TableObj, key)
                Else
                    GetType(FarmNet.cControl2_82).GetMethod(creators(menu.ToUpper), BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {key})
                    If FarmNet.modGlobals.TableObj IsNot Nothing Then control.InitializeRequestedTableObject(FarmNet.modGlobals.TableObj, key)
                End If
                Dim tables As New List(Of SolnoLio.cTable)
                If FarmNet.modGlobals.TableObj IsNot Nothing Then
                    AddWithRelated(FarmNet.modGlobals.TableObj, tables)
                ElseIf FarmNet.modGlobals.g_objRelaysTest IsNot Nothing Then
                    ' Test > Switches And Relays: the relay test.
                    FarmNet.modGlobals.ApplicationTimersClassObj.relaysTableTimer.Stop()
                    control.CloseRelayTestForm()
                    AddWithRelated(CType(FarmNet.modGlobals.g_objRelaysTest, SolnoLio.cTable), tables)
                End If
                Assert.True(tables.Count > 0, menu & " > " & key & " opens no table")
                opened += 1
                ' A table of command 0 reads nothing itself (its related tables do).
                For Each table As SolnoLio.cTable In tables.Where(Function(t) t.TableCmd <> 0)
                    If commands.Element("Command_" & table.TableCmd) Is Nothing Then missing.Add(menu & " > " & key & ": " & table.GetType.Name & " " & table.TableCmd)
                Next
            Next
        Next
        Assert.True(opened > 60, opened & " items")
        ' The hot keys list.
        Dim hotKeys = CType(GetType(FarmNet.cController).GetField("m_listStrHotHeysCaptionKeys", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(control), SortedList(Of Integer, String))
        For Each hotKey As Byte In hotKeys.Keys
            Dim args As Object() = {hotKey, Nothing}
            GetType(FarmNet.cControl2_82).GetMethod("CreateRequestedHotKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, args)
            Dim tables As New List(Of SolnoLio.cTable)
            AddWithRelated(CType(args(1), SolnoLio.cTable), tables)
            For Each table As SolnoLio.cTable In tables.Where(Function(t) t.TableCmd <> 0)
                If commands.Element("Command_" & table.TableCmd) Is Nothing Then missing.Add("Hot key " & hotKey & ": " & table.GetType.Name & " " & table.TableCmd)
            Next
        Next
        Assert.True(missing.Count = 0, String.Join(vbLf, missing.Distinct()))
    End Sub

End Class
