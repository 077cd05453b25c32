Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports FarmNet
Imports Xunit

''' <summary>
''' The ends of the site's Send To and collect as a user meets them: the Send To window closed
''' during a send, and the Collect button after a collect and the Setting view.
''' </summary>
<Collection("WinForms")>
Public Class SendToAndCollectEndTests

    Private Shared Function OpenSendTo(site As Object) As Form
        site.ShowSendTo()
        Return Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "frmNewSendTo")
    End Function

    Private Shared Sub Click(form As Form, name As String)
        form.Controls.Find(name, True).OfType(Of Button)().Single().PerformClick()
    End Sub

    ''' <summary>
    ''' An RSW2's Light sent to houses 8 and 9; the Send To window closed while the stand-in holds
    ''' house 8's write: the program goes on, house 8 keeps the bytes, house 9 is not written, the
    ''' wait box closes, and Send To opens and sends again.
    ''' </summary>
    <Fact>
    Public Sub ClosingSendToDuringASendStopsOnlyTheHousesNotYetSent()
        Using program As New ProgramController(Rsw2ControllerTests.StandIn())
            Dim control As New cControl_Rsw2(program.Communication.MessageAssembly)
            program.Load(control, DalnoMex.ControllerType.RSW2)
            Dim site As Object = GetType(modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
            site.m_objHouseInFocus = site.controllers_list.AddFirst(control)
            For Each id As Integer In {8, 9}
                program.StandIn.Controllers(id) = New ControllerStandIn.Controller With {.ID = id, .Type = 4, .ProtocolVersion = 515}
                program.StandIn.Controllers(id).Tables(57) = New ControllerStandIn.Table With {.Command = 57, .Bytes = New Byte(39) {}}
                site.controllers_list.AddLast(New cControl_Rsw2(program.Communication.MessageAssembly) With {.ControlNumber = id, .NameItem = CStr(id)})
            Next
            program.OpenTable(control, "CONTROL", "Light")
            Dim sendEnded = Function() Not CType(site.sendToThread, Thread).IsAlive AndAlso
                                       Not Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "frmUserMessages")

            Dim sendTo As Form = OpenSendTo(site)
            Dim houses As CheckedListBox = sendTo.Controls.Find("clbHouses", True).OfType(Of CheckedListBox)().Single()
            houses.SetItemChecked(0, True)
            houses.SetItemChecked(1, True)
            ' The stand-in answers nothing while its store is held: house 8's write waits there.
            Dim store As Object = GetType(ControllerStandIn.StandIn).GetField("m_objLock", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(program.StandIn)
            Monitor.Enter(store)
            Try
                Click(sendTo, "btnSend")
                Thread.Sleep(1000)
                Click(sendTo, "btnClose")
            Finally
                Monitor.Exit(store)
            End Try
            ProgramController.WaitFor(sendEnded)
            Assert.True(sendEnded(), "the send goes on, or the wait box stays")
            Assert.Equal(program.StoredBytes(57), program.StandIn.Controllers(8).Tables(57).Bytes)
            Assert.Equal(New Byte(39) {}, program.StandIn.Controllers(9).Tables(57).Bytes)
            Assert.DoesNotContain("Cannot call Invoke", program.LoggedText())

            sendTo = OpenSendTo(site)
            Try
                sendTo.Controls.Find("clbHouses", True).OfType(Of CheckedListBox)().Single().SetItemChecked(1, True)
                Click(sendTo, "btnSend")
                ProgramController.WaitFor(Function() program.StandIn.Controllers(9).Tables(57).Bytes.SequenceEqual(program.StoredBytes(57)) AndAlso sendEnded())
                Assert.Equal(program.StoredBytes(57), program.StandIn.Controllers(9).Tables(57).Bytes)
            Finally
                sendTo.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Send To a house still to validate (the site finds no such house to send to): the send's
    ''' thread reports the house as not sent and ends without an exception, which would end FarmNet.
    ''' The thread's work runs here, on the targets SendTo hands it.
    ''' </summary>
    <Fact>
    Public Sub SendToAHouseStillToValidateReportsItAsNotSent()
        Using program As New ProgramController(Rsw2ControllerTests.StandIn())
            Dim control As New cControl_Rsw2(program.Communication.MessageAssembly)
            program.Load(control, DalnoMex.ControllerType.RSW2)
            Dim site As Object = GetType(modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
            site.m_objHouseInFocus = site.controllers_list.AddFirst(control)
            site.controllers_list.AddLast(New cControl_Rsw2(program.Communication.MessageAssembly) With {.ControlNumber = 8, .NameItem = "8", .ControllerNeedToValidate = True})
            Dim sendTo As Form = OpenSendTo(site)
            Try
                Dim errors As New DataTable()
                errors.Columns.Add("House")
                errors.Columns.Add("Result")
                site.GetType().GetField("m_dtCollectErrors", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(site, errors)
                site.GetType().GetField("m_listIntSendToTargetHouseIds", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(site, New List(Of Integer) From {8})
                site.GetType().GetMethod("SendTo_Thread", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(site, Nothing)
                Dim shown As DataTable = CType(sendTo.Controls.Find("DataGridView1", True).OfType(Of DataGridView)().Single().DataSource, DataTable)
                Assert.Equal("8", CStr(shown.Rows.Cast(Of DataRow)().Single()(0)))
            Finally
                sendTo.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' An exit during a collect disposes the house's collect manager, its collect DB with it, while the collect's
    ''' thread runs on: the thread's next table loads (LoadDataBaseToTableObject) with no exception. The collect DB
    ''' read there, Nothing, threw NullReferenceException on that thread and ended FarmNet.
    ''' </summary>
    <Fact>
    Public Sub AnExitDuringACollectLeavesTheNextTableToLoad()
        Using program As New ProgramController(Rsw2ControllerTests.StandIn())
            Dim collect As New clsHistoryCollectManager(True)
            GetType(clsHistoryTableReadManager).GetField("m_objTable", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(collect, New Controller_403_Tables.HistoryTemperature())
            collect.Dispose()
            GetType(clsHistoryCollectManager).GetMethod("LoadDataBaseToTableObject", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(collect, Nothing)
        End Using
    End Sub

    ''' <summary>
    ''' After a collect, Setting and back to Main Screen: the Collect button is enabled and collects.
    ''' </summary>
    <Fact>
    Public Sub AfterACollectTheSettingViewLeavesTheCollectButtonEnabled()
        Using farm As New ProgramFarm()
            CollectTests.SetTemperatureHistory(farm, 1, 21.5F, 22.5F)
            farm.Connect()
            CollectTests.Collect(farm, True)
            farm.ToolButton("btnSetting").PerformClick()
            farm.ToolButton("btnMainScreen").PerformClick()
            Assert.True(farm.ToolButton("btnCollect").Enabled)
            CollectTests.Collect(farm, True)
        End Using
    End Sub

    ''' <summary>
    ''' A collect aborted while house 1's history is read, the house's read ending after the collect: the
    ''' Collect button is enabled, also after Setting and Main Screen, and the next collect runs and ends.
    ''' </summary>
    <Fact>
    Public Sub ACollectAbortedDuringAHousesHistoryLeavesTheCollectButtonEnabled()
        Using farm As New ProgramFarm()
            CollectTests.SetTemperatureHistory(farm, 1, 21.5F, 22.5F)
            farm.Connect()
            farm.ToolButton("btnCollect").PerformClick()
            Dim form As Form = ProgramFarm.OpenForm("frmNewCollect")
            Dim house As TreeNode = CType(form.Controls.Find("tvHouses", True)(0), TreeView).Nodes(0)
            house.Checked = True
            house.Nodes("Temperature").Checked = True
            ' The house's collect thread raises HouseCollectDone when it ends; the site's handler (added first) has run by then.
            Dim houseEnded As Boolean = False
            AddHandler FarmNet.modGlobals.EventManagerObj.HouseCollectDone, Sub(id) houseEnded = True
            Dim store As Object = GetType(ControllerStandIn.StandIn).GetField("m_objLock", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(farm.StandIn)
            Monitor.Enter(store)
            Try
                Click(form, "btnStart")
                Assert.NotNull(ProgramFarm.WaitFor(Function() If(farm.Site.GetType().GetField("m_enumCollectState", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(farm.Site).ToString() = "COLLECTING", "", Nothing), 30))
                Click(form, "btnAbort")
                Assert.True(ProgramFarm.WaitFor(Function() If(farm.ToolButton("btnCollect").Enabled, "", Nothing), 60) IsNot Nothing, "abort end")
            Finally
                Monitor.Exit(store)
            End Try
            ' The ceiling only keeps a broken program from hanging the run.
            Assert.True(ProgramFarm.WaitFor(Function() If(houseEnded, "", Nothing), 900) IsNot Nothing, "house's end")
            Assert.Contains("m_boolAbortCollectingProcess = TRUE", farm.LogText())
            farm.ToolButton("btnSetting").PerformClick()
            farm.ToolButton("btnMainScreen").PerformClick()
            Assert.True(farm.ToolButton("btnCollect").Enabled)
            CollectTests.Collect(farm, True)
        End Using
    End Sub
End Class
