Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports FarmNet
Imports Xunit

''' <summary>
''' Every table an RSW2, RFS6 or Smart house's Setting menu opens (the menus BuildMenu reads from its
''' language file, Test > Version included) has its size in the commands set the site hands the
''' house from DB\ControllersCommands.DB: a table without one reads nothing (the version showed
''' 0.00r00). Each item is opened as the tables menu opens it; a History item's records are sized
''' by the records, the history property table the manager reads first by the DB.
''' </summary>
<Collection("WinForms")>
Public Class MenuTablesSizesFeedersTests

    <Theory>
    <InlineData(ControllerType.RSW2)>
    <InlineData(ControllerType.RFS6)>
    <InlineData(ControllerType.SMART)>
    Public Sub EveryMenuTableHasItsSize(type As ControllerType)
        Dim standIn As XElement = If(type = ControllerType.RSW2, Rsw2ControllerTests.StandIn(),
                                     If(type = ControllerType.RFS6, RFS6ControllerTests.StandIn(), SmartControllerTests.StandIn()))
        Using program As New ProgramController(standIn)
            Dim control As cController
            Select Case type
                Case ControllerType.RSW2 : control = New cControl_Rsw2(program.Communication.MessageAssembly)
                Case ControllerType.RFS6 : control = New cControl_RFS6(program.Communication.MessageAssembly)
                Case Else : control = New cControl_Smart(program.Communication.MessageAssembly)
            End Select
            program.Load(control, type)
            Dim history As Object = GetType(cController).GetField("m_objHistoryDBManager", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(control)
            Dim historyTimer As Timer = CType(history.GetType().GetProperty("m_objManagerTimer", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(history), Timer)

            Dim unsized As New List(Of String)
            Dim opened As Integer = 0
            ' A table's message (a mode the house lacks) is closed as the user closes it.
            Using closer As New Timer With {.Interval = 50}
                AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.Close())
                closer.Start()
                For i As Integer = 0 To control.NumberOfMainMenuItems - 1
                    Dim menu As String = control.MainMenuItemKey(CByte(i))
                    For j As Integer = 0 To control.NumberOfMenuItems(menu) - 1
                        Dim key As String = control.MenuItemKey(menu, CByte(j))
                        modGlobals.TableObj = Nothing
                        control.SetReferenceToRequestedControllerTable(menu, key, key, New List(Of TableGridEventsHandlerDefinition))
                        Dim table As SolnoLio.cTable = modGlobals.TableObj
                        If historyTimer.Enabled Then
                            historyTimer.Stop()
                            control.SetReferenceToHistoryDBPropertyCommand(table, key)
                        ElseIf modGlobals.g_objPortCommThread IsNot Nothing Then
                            ' The read ends; its table is not shown (the timer that shows it stopped).
                            modGlobals.g_objPortCommThread.Join(10000)
                            modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Stop()
                        End If
                        If table Is Nothing Then
                            unsized.Add(menu & " / " & key & ": no table")
                            Continue For
                        End If
                        opened += 1
                        For Each t As SolnoLio.cTable In {table}.Concat(If(table.RelatedObjects, New List(Of Object)).Cast(Of SolnoLio.cTable)())
                            If t.TableCmd <> 0 AndAlso Not t.ReadTableSizeFromController AndAlso t.TableSize = 0 Then unsized.Add(menu & " / " & key & ": " & t.GetType().Name & " " & t.TableCmd)
                        Next
                    Next
                Next
            End Using
            Assert.True(unsized.Count = 0, String.Join(Environment.NewLine, unsized))
            Assert.True(opened > 5, opened & " items")
        End Using
    End Sub

End Class
