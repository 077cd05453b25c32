Imports Communication
Imports DalnoMex
Imports Xunit

''' <summary>
''' Every table the AC2000 broiler's and breeder's menus open (the table of each menu item and the
''' tables it reads with it) has its size in DB\ControllersCommands.DB: a table without one opens
''' empty and sends nothing. The AC2000 has no hot keys (CreateHotKey gives none). History tables
''' are read record by record and need no size.
''' </summary>
<Collection("WinForms")>
Public Class MenuTablesSizesAC2000Tests
    Implements IDisposable

    ' The program's data folders and main window, as a user starts it.
    Private ReadOnly m_objProgram As New ProgramWindow()
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager

    ''' <summary>
    ''' A house found by the site (clsSite's steps), its menu built from LANGUAGE_AC.CSV, in focus.
    ''' </summary>
    Private Function Connected(type As ControllerType, minor As Integer) As FarmNet.cController
        Dim controller = <Controller ID="1" Type=<%= CInt(type) %> ProtocolVersion="1" SubType="0" BigEndian="false"/>
        For command As Integer = 1 To 90
            controller.Add(<Table Command=<%= command %> Size="2048"/>)
        Next
        m_objStandIn = New ControllerStandIn.StandIn(<ControllerStandIn Address="127.0.0.1" Port="0"><%= controller %></ControllerStandIn>)
        BitConverter.GetBytes(CUShort(type << 8)).CopyTo(m_objStandIn.Controllers(1).Tables(1).Bytes, 0)
        BitConverter.GetBytes(CUInt(8 << 16 Or minor << 8)).CopyTo(m_objStandIn.Controllers(1).Tables(1).Bytes, 2)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, FarmNet.modGlobals.EventManagerObj, m_objProgram.Folder)
        Dim control As FarmNet.cController = If(type = ControllerType.AC2000_BREEDER,
            New FarmNet.cControl_AC2000Breeder(m_objCommunication.MessageAssembly),
            New FarmNet.cControl_AC2000Broiler(m_objCommunication.MessageAssembly))
        control.ControlNumber = 1
        control.ControlType = type
        Assert.True(control.SetControllerVersion(False))
        control.InitTablePreferencesBasicData()
        Dim root As New XElement("CommandsSet")
        Utilities.GetControllerCommandsData(root, type, 8, CShort(minor), 0, 0)
        control.CommandsData = root
        control.CreateMainScreenObject()
        control.ReceiveOnce()
        control.LoadControlLanguageFromCSV()
        Assert.True(control.BuildMenu())
        control.InitiateTablePreferences()
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        site.m_objHouseInFocus = New LinkedListNode(Of FarmNet.cController)(control)
        Return control
    End Function

    ''' <summary>
    ''' Each menu item opened as the tables menu opens it. The history manager's items (the History
    ''' menu and the management tables kept in history) are handed to the controller as the manager
    ''' hands them on.
    ''' </summary>
    <Theory>
    <InlineData(ControllerType.AC2000_BROILER, 13)>
    <InlineData(ControllerType.AC2000_BREEDER, 10)>
    Public Sub EveryMenuTableHasItsSize(type As ControllerType, minor As Integer)
        Dim control As FarmNet.cController = Connected(type, minor)
        Dim history As Object = GetType(FarmNet.cController).GetField("m_objHistoryDBManager", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(control)

        Dim unsized As New List(Of String)
        For intMain As Integer = 0 To control.NumberOfMainMenuItems - 1
            Dim strMenu As String = control.MainMenuItemKey(CByte(intMain))
            For intItem As Integer = 0 To control.NumberOfMenuItems(strMenu) - 1
                Dim strKey As String = control.MenuItemKey(strMenu, CByte(intItem))
                If strKey = "Relays" Then Continue For                  ' the relay test: layout 21 and status 56
                FarmNet.modGlobals.TableObj = Nothing
                control.SetReferenceToRequestedControllerTable(strMenu, strKey, strKey, Nothing)
                Dim table As SolnoLio.cTable = FarmNet.modGlobals.TableObj
                Dim timer As Timer = CType(history.GetType().GetProperty("m_objManagerTimer", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(history), Timer)
                If table Is Nothing AndAlso timer.Enabled Then
                    ' The history manager's read: its timer stopped, its table made as it makes it.
                    timer.Stop()
                    control.SetReferenceToHistoryCommand(table, CStr(history.GetType().GetField("m_strRequestedHistoryTable", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(history)))
                ElseIf FarmNet.modGlobals.g_objPortCommThread IsNot Nothing Then
                    ' The read's thread ends; the table is not shown (the timer that shows it stopped).
                    FarmNet.modGlobals.g_objPortCommThread.Join(10000)
                    FarmNet.modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Stop()
                End If
                If table Is Nothing Then
                    unsized.Add(strMenu & "/" & strKey & ": no table")
                    Continue For
                End If
                For Each opened As SolnoLio.cTable In {table}.Concat(If(table.RelatedObjects, New List(Of Object)).Cast(Of SolnoLio.cTable)())
                    ' A table of command 0 reads only the tables it holds.
                    If opened.TableCmd <> 0 AndAlso Not TypeOf opened Is SolnoLio.cHistoryTable AndAlso Not opened.ReadTableSizeFromController AndAlso opened.TableSize = 0 Then
                        unsized.Add(strMenu & "/" & strKey & ": " & opened.GetType().Name & " " & opened.TableCmd)
                    End If
                Next
            Next
        Next
        Assert.True(unsized.Count = 0, String.Join(vbLf, unsized))
    End Sub

    ''' <summary>
    ''' A table the DB gives no size (here the breeder's Temperature, its entry taken out) writes
    ''' nothing: its send ends failed, not done ("Transmit Table OK").
    ''' </summary>
    <Fact>
    Public Sub SendOfATableWithNoSizeFails()
        Dim db As XElement = XElement.Load(modConsts.DBFolder & "ControllersCommands.DB")
        db.<AC2000_BREEDER>.Elements().Elements("Command_11").Remove()
        db.Save(modConsts.DBFolder & "ControllersCommands.DB")
        Dim control As FarmNet.cController = Connected(ControllerType.AC2000_BREEDER, 10)
        control.SetReferenceToRequestedControllerTable("CONTROL", "Temperature", "Temperature", Nothing)
        FarmNet.modGlobals.g_objPortCommThread.Join(10000)
        FarmNet.modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Stop()
        Assert.IsType(Of AC2000_Broiler.ControlTemperature)(FarmNet.modGlobals.TableObj)
        ' The send's thread (the one TransmitAll starts), on the table as read.
        control.TransmitDataToController()
        Assert.Equal(ReadWriteTablesStates.TRANSMITING_DATA_FAILED, control.ReadingTableProcessState())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objProgram.Dispose()
        Try
            If m_objCommunication IsNot Nothing Then m_objCommunication.Disconnect()
        Catch ex As Exception
        End Try
        If m_objStandIn IsNot Nothing Then m_objStandIn.Stop()
    End Sub
End Class
