Imports Xunit

''' <summary>
''' The main screen's houses share the site's one parameters manager; each Main Screen press
''' starts a main-screen thread beside any still running, and they read the houses one at a time.
''' </summary>
<Collection("WinForms")>
Public Class MainScreenThreadsTests

    <Fact>
    Public Sub MainScreenPressedAgainReadsTheHousesWithoutManagerErrors()
        Using farm As New ProgramFarm()
            farm.Connect()
            For i As Integer = 1 To 5
                farm.ToolButton("btnMainScreen").PerformClick()
            Next
            ProgramFarm.WaitFor(Of String)(Function() Nothing, 10)

            Assert.DoesNotContain("clsMainScreenParametersManager", farm.LogText())
        End Using
    End Sub
End Class
