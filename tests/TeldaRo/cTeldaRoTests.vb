' Checks cTeldaRo's log file in a new temporary folder for each test. The first test sets a 10000
' size limit and writes past it. It then expects the old content moved into a single archive file
' and a new file started. The second test uses the constructor without the size argument and
' expects all 100 lines kept in order, while no archive folder exists yet.
Imports System.IO
Imports TeldaRo
Imports Xunit

Public Class cTeldaRoTests
    <Fact>
    Public Sub WritesItsFileAndArchivesItWhenTooBig()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "teldaro_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim archive As String = Path.Combine(folder, "Archive")
        Dim logger As New cTeldaRo("app.log", folder & Path.DirectorySeparatorChar, archive, "1.0", 10000)

        logger.WriteLoggerFile("first line", True)
        Assert.Contains("first line", File.ReadAllText(Path.Combine(folder, "app.log")))
        Assert.False(Directory.Exists(archive) AndAlso Directory.GetFiles(archive).Length > 0)

        ' 12000 characters take the file past the 10000 limit; after the next write, the archive
        ' holds one file and the current file holds only the newer text.
        logger.WriteLoggerFile(New String("x"c, 12000), True)
        logger.WriteLoggerFile("after archive", True)

        Assert.Single(Directory.GetFiles(archive))
        Dim current As String = File.ReadAllText(Path.Combine(folder, "app.log"))
        Assert.Contains("after archive", current)
        Assert.DoesNotContain("first line", current)
    End Sub

    <Fact>
    Public Sub KeepsEveryLineBeforeTheArchiveFolderIsMade()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "teldaro_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim logger As New cTeldaRo("app.log", folder & Path.DirectorySeparatorChar, Path.Combine(folder, "Archive"), "1.0")

        For i As Integer = 1 To 100
            logger.WriteLoggerFile("line " & i, True)
        Next

        Assert.Equal(Enumerable.Range(1, 100).Select(Function(i) "line " & i),
                     File.ReadAllLines(Path.Combine(folder, "app.log")).Where(Function(l) l.StartsWith("line ")))
    End Sub
End Class
