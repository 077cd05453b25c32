Imports System.IO
Imports System.Reflection
Imports DalnoMex
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports Xunit

''' <summary>
''' The collect's Excel file: clsHistoryCollectManager hands each collect's tables to
''' clsCollectExcelFilesManager as "house folder\EXCEL_Files\flock+house.xlsx"; the manager reads the
''' house's collect DB (the .RDB in the house folder) for the tables the house collects, merges the
''' new tables into the workbook and raises SavingEXCELComplete. The files are read back with OpenXml.
''' </summary>
Public Class CollectExcelTests
    Implements IDisposable

    Private ReadOnly m_strHouseFolder As String = Path.Combine(Path.GetTempPath(), "collectexcel_" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar

    Public Sub New()
        Directory.CreateDirectory(m_strHouseFolder & "EXCEL_Files")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_strHouseFolder, True)
    End Sub

    ' The collect DB as the collect writes it: HouseGeneralInfo with the collected tables' names
    ' (CollectedTablesLanguageNames and CollectedTablesKeyNames, the 13th and 14th columns).
    Private Sub CreateHouseDB(ByVal strCollectedKeys As String)
        Dim objDB As New cVelvonoDB(m_strHouseFolder, "1H1.RDB")
        objDB.CreateTable("HouseGeneralInfo", New List(Of String) From {"FarmName", "FarmID", "HouseName", "HouseNumber", "ControllerType", "ControllerVersion", "FlockNumber", "GrowthDay", "ScaleMode", "TemperatureUnits", "WeightUnits",
        "ConnectionType", "CollectedTablesLanguageNames", "CollectedTablesKeyNames", "CollectTargetFolder", "CollectDateAndTime"})
        objDB.InsertData("HouseGeneralInfo", "Farm", "1", "H1", "1", "PLATINUM", "1.0", "1", "5", "0", "0", "0", "0", strCollectedKeys, strCollectedKeys, m_strHouseFolder, "")
        objDB.Dispose()
    End Sub

    Private Function ExcelFile() As String
        Return m_strHouseFolder & "EXCEL_Files\" & "1H1" & ".xlsx"
    End Function

    ' One history table as the collect reads it: RecordIndex first, then the table's columns.
    Private Shared Function HistoryTable(ByVal strName As String, ByVal ParamArray arrTemps() As Double) As DataTable
        Dim dt As New DataTable(strName)
        dt.Columns.Add("RecordIndex", GetType(Integer))
        dt.Columns.Add("Day", GetType(Integer))
        dt.Columns.Add("Time", GetType(Date))
        dt.Columns.Add("Temperature", GetType(Double))
        For i As Integer = 0 To arrTemps.Length - 1
            dt.Rows.Add(i, i + 1, New Date(2026, 12, 14, 6, i, 0), arrTemps(i))
        Next
        Return dt
    End Function

    Private Class CompletionWaiter
        Public ReadOnly Status As New TaskCompletionSource(Of String)
        Public Sub OnComplete(ByVal ComplitionStatus As String, ByVal EXCELFileFullName As String)
            Status.TrySetResult(ComplitionStatus)
        End Sub
    End Class

    ' Saves as the collect does: AddCollectResultForSaving, then the SavingEXCELComplete status.
    Private Function SaveCollect(ByVal ParamArray arrTables() As DataTable) As String
        Dim typeManager As Type = Assembly.Load("FarmNet").GetType("FarmNet.clsCollectExcelFilesManager")
        Dim objManager As Object = Activator.CreateInstance(typeManager, True)
        Dim objWaiter As New CompletionWaiter()
        Dim evt As EventInfo = typeManager.GetEvent("SavingEXCELComplete")
        evt.AddEventHandler(objManager, [Delegate].CreateDelegate(evt.EventHandlerType, objWaiter, "OnComplete"))
        Dim ds As New DataSet()
        For Each dt As DataTable In arrTables
            ds.Tables.Add(dt)
        Next
        typeManager.GetMethod("AddCollectResultForSaving").Invoke(objManager, {ExcelFile(), ds})
        Assert.True(objWaiter.Status.Task.Wait(30000), "SavingEXCELComplete was not raised")
        Return objWaiter.Status.Task.Result
    End Function

    ' Each sheet's rows as text, read with OpenXml; with the number format code of each cell.
    Private Function ReadWorkbook(ByRef dictFormats As Dictionary(Of String, String)) As Dictionary(Of String, List(Of String))
        Dim dictSheets As New Dictionary(Of String, List(Of String))
        dictFormats = New Dictionary(Of String, String)
        Using doc = SpreadsheetDocument.Open(ExcelFile(), False)
            Dim wb = doc.WorkbookPart
            Dim listShared = wb.SharedStringTablePart.SharedStringTable.Elements(Of SharedStringItem)().Select(Function(s) s.InnerText).ToList()
            Dim styles = wb.WorkbookStylesPart.Stylesheet
            For Each sh As Sheet In wb.Workbook.Sheets.Elements(Of Sheet)()
                Dim listRows As New List(Of String)
                For Each r As Row In CType(wb.GetPartById(sh.Id), WorksheetPart).Worksheet.Descendants(Of Row)()
                    listRows.Add(String.Join(";", r.Elements(Of Cell)().Select(Function(c) If(c.DataType IsNot Nothing AndAlso c.DataType.Value = CellValues.SharedString, listShared(CInt(c.CellValue.Text)), c.CellValue.Text))))
                    For Each c As Cell In r.Elements(Of Cell)()
                        If c.StyleIndex IsNot Nothing Then
                            Dim intFmt As UInteger = CType(styles.CellFormats.ElementAt(CInt(c.StyleIndex.Value)), CellFormat).NumberFormatId.Value
                            dictFormats(sh.Name.Value & "!" & c.CellReference.Value) = styles.NumberingFormats.Elements(Of NumberingFormat)().First(Function(n) n.NumberFormatId.Value = intFmt).FormatCode.Value
                        End If
                    Next
                Next
                dictSheets.Add(sh.Name.Value, listRows)
            Next
        End Using
        Return dictSheets
    End Function

    <Fact>
    Public Sub CollectWritesTheTablesToTheHouseWorkbook()
        CreateHouseDB("Daily")

        Assert.Equal("OK", SaveCollect(HistoryTable("Daily", 21.5, 22.25)))

        Dim dictFormats As Dictionary(Of String, String) = Nothing
        Dim dictSheets = ReadWorkbook(dictFormats)
        ' Sheet1 of the new workbook is gone; RecordIndex is not written; times keep their format.
        Assert.Equal({"Daily"}, dictSheets.Keys.ToArray())
        Assert.Equal({"Day;Time;Temperature",
                      "1;" & New Date(2026, 12, 14, 6, 0, 0).ToOADate().ToString("R", Globalization.CultureInfo.InvariantCulture) & ";21.5",
                      "2;" & New Date(2026, 12, 14, 6, 1, 0).ToOADate().ToString("R", Globalization.CultureInfo.InvariantCulture) & ";22.25"}, dictSheets("Daily").ToArray())
        Assert.Equal("hh:mm:ss", dictFormats("Daily!B2"))
    End Sub

    <Fact>
    Public Sub NextCollectReplacesTheHouseTablesAndKeepsTheOtherSheets()
        CreateHouseDB("Daily,Alarms")
        Assert.Equal("OK", SaveCollect(HistoryTable("Daily", 20), HistoryTable("Hourly", 30), HistoryTable("Alarms", 40, 41)))

        ' Daily is one of the house's collected tables and Hourly is not: both sheets are replaced.
        ' Alarms, not collected now, stays.
        Dim strStatus As String = SaveCollect(HistoryTable("Daily", 25, 26), HistoryTable("Hourly", 35))

        Assert.Equal("OK", strStatus)
        Dim dictFormats As Dictionary(Of String, String) = Nothing
        Dim dictSheets = ReadWorkbook(dictFormats)
        Assert.Equal({"Alarms", "Daily", "Hourly"}, dictSheets.Keys.ToArray())
        Assert.Equal({"Day", "1", "2"}, dictSheets("Daily").Select(Function(s) s.Split(";"c)(0)).ToArray())
        Assert.Equal("26", dictSheets("Daily")(2).Split(";"c)(2))
        Assert.Equal({"Day", "1", "2"}, dictSheets("Alarms").Select(Function(s) s.Split(";"c)(0)).ToArray())
        Assert.Equal("41", dictSheets("Alarms")(2).Split(";"c)(2))
        Assert.Equal("35", dictSheets("Hourly")(1).Split(";"c)(2))
    End Sub

    <Fact>
    Public Sub ATableTheHouseDoesNotListIsSavedAgainOnTheNextCollect()
        CreateHouseDB("Daily")
        Assert.Equal("OK", SaveCollect(HistoryTable("Daily", 20), HistoryTable("Hourly", 30)))

        ' The collect hands over the whole table each time: the earlier rows and the new one.
        Assert.Equal("OK", SaveCollect(HistoryTable("Daily", 20), HistoryTable("Hourly", 30, 31)))

        Dim dictSheets = ReadWorkbook(Nothing)
        Assert.Equal({"Day", "1", "2"}, dictSheets("Hourly").Select(Function(s) s.Split(";"c)(0)).ToArray())
        Assert.Equal("31", dictSheets("Hourly")(2).Split(";"c)(2))
    End Sub

    <Fact>
    Public Sub AnEmptyWorkbookIsWrittenAgainWholeAndReportedSaved()
        CreateHouseDB("Daily")
        File.WriteAllBytes(ExcelFile(), {})

        Assert.Equal("OK", SaveCollect(HistoryTable("Daily", 21.5)))
        Assert.Equal({"Day", "1"}, ReadWorkbook(Nothing)("Daily").Select(Function(s) s.Split(";"c)(0)).ToArray())
    End Sub

    <Fact>
    Public Sub SaveFailsWhereTheHouseFolderHoldsNoCollectDB()
        ' The collect DB is looked for in the folder above EXCEL_Files; here there is none.
        Dim strStatus As String = SaveCollect(HistoryTable("Daily", 20))

        Assert.StartsWith("[ERROR]", strStatus)
        Assert.False(File.Exists(ExcelFile()))
    End Sub

    <Fact>
    Public Sub AWorkbookThatDoesNotLoadIsLeftAsItIs()
        CreateHouseDB("Daily")
        Assert.Equal("OK", SaveCollect(HistoryTable("Daily", 20), HistoryTable("Alarms", 40, 41)))
        ' The Daily sheet's header names Day twice, so the workbook no longer loads whole.
        Using doc = SpreadsheetDocument.Open(ExcelFile(), True)
            Dim sh As Sheet = doc.WorkbookPart.Workbook.Sheets.Elements(Of Sheet)().First(Function(s) s.Name.Value = "Daily")
            Dim listCells = CType(doc.WorkbookPart.GetPartById(sh.Id), WorksheetPart).Worksheet.Descendants(Of Cell)().ToList()
            listCells.First(Function(c) c.CellReference.Value = "B1").CellValue.Text = listCells.First(Function(c) c.CellReference.Value = "A1").CellValue.Text
        End Using

        Assert.StartsWith("[ERROR]", SaveCollect(HistoryTable("Daily", 25)))
        ' The Alarms sheet, after the one that failed, is still there.
        Assert.Equal({"Day", "1", "2"}, ReadWorkbook(Nothing)("Alarms").Select(Function(s) s.Split(";"c)(0)).ToArray())
    End Sub
End Class
