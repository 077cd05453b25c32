' Unit tests for the DalnoMex helpers: saving font settings as XML and reading them back, copying
' log files, the XML table store, decoding DOS and packed dates, collect intervals, an Excel round
' trip, and the main screen parameter manager loaded from the shipped CSV. Every test that writes
' files gets its own temp folder from NewFolder, so no two tests share a file. The Excel test
' first fills the store's language and general-info tables, because the export takes its headers
' and sheet name from them.
Imports System.IO
Imports DalnoMex
Imports Xunit

' Windows Forms under Mono runs on one thread at a time: the grid test and the Excel reader
' (which pumps messages) share this collection, so xunit runs them one after the other.
<Collection("WinForms")>
Public Class DalnoMexTests
    Private Shared Function NewFolder() As String
        ' The "N" format gives 32 hex digits with no dashes, so each call makes a new, unique
        ' folder name.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "dalnomex_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub FontSettingsSerialiseAndReadBack()
        Dim saved As New Fonts
        ' Only entry 2 is changed after Initialize, so the read-back below shows whether that one
        ' entry survived the file.
        saved.Initialize()
        saved.TableCaption_FontName(2) = "Tahoma"
        saved.TableCaption_FontSize(2) = 14
        saved.TableCaption_FontStyle(2) = Drawing.FontStyle.Bold
        Dim file As String = Path.Combine(NewFolder(), "Fonts")

        Utilities.SerializeObjectToXMLFile(GetType(Fonts), saved, file)
        ' Declared as Object to match the type the deserialiser takes; it is cast back to Fonts
        ' only when it is merged.
        Dim loaded As Object = New Fonts
        Assert.True(Utilities.DeserializeXMLFileToObject(GetType(Fonts), loaded, file))

        ' The loaded settings are merged into a freshly initialised set, as they would be applied
        ' over the defaults.
        Dim current As New Fonts
        current.Initialize()
        current.copy_exist_set(CType(loaded, Fonts))
        Assert.Equal("Tahoma", current.TableCaption_FontName(2))
        ' The size is compared as a Single, so the literal carries the F suffix.
        Assert.Equal(14.0F, current.TableCaption_FontSize(2))
        Assert.Equal(Drawing.FontStyle.Bold, current.TableCaption_FontStyle(2))
    End Sub

    <Fact>
    Public Sub CopyFilesReplacesAFileCopiedBefore()
        Dim source As String = NewFolder()
        ' The trailing separator lets the assertion below build the copied file's path by plain
        ' string joining.
        Dim target As String = NewFolder() & Path.DirectorySeparatorChar
        ' The second pass copies a file of the same name over the first copy, so the target must
        ' end up with the later text.
        For Each text As String In {"first", "second"}
            File.WriteAllText(Path.Combine(source, "House1.log"), text)
            Utilities.CopyFiles(source, target, "*.log", FileIO.SearchOption.SearchTopLevelOnly)
        Next
        Assert.Equal("second", File.ReadAllText(target & "House1.log"))
    End Sub

    <Fact>
    Public Sub XmlStoreCreatesQueriesAndUpdatesATable()
        Dim folder As String = NewFolder()
        Dim db As New cVelvonoDB(folder, "House.RDB")
        Assert.True(db.CreateTable("Flocks", New List(Of String) From {"Id", "Name"}))
        Assert.True(db.InsertData("Flocks", "1", "Spring"))
        Assert.True(db.InsertData("Flocks", "2", "Autumn"))
        Assert.True(db.UpdateTable("Flocks", New List(Of String) From {"Name"}, New List(Of String) From {"Winter"}, "Id = '2'"))
        ' A further table leaves the rows of the first one in place.
        Assert.True(db.CreateTable("Houses", New List(Of String) From {"Number"}))
        Assert.True(db.InsertData("Houses", "7"))

        ' A new instance reads what the first one wrote.
        Dim reopened As New cVelvonoDB(folder, "House.RDB")
        Assert.True(reopened.IsValidDB())
        Dim result As DataTable = Nothing
        Assert.True(reopened.QueryTable("Flocks", New List(Of String) From {"Name"}, "Id = '2'", result))
        Assert.Equal(1, result.Rows.Count)
        Assert.Equal("Winter", result.Rows(0)("Name"))
        Assert.Equal("Spring", reopened.GetTable("Flocks").Rows(0)("Name"))
        Assert.Equal("7", reopened.GetTable("Houses").Rows(0)("Number"))
    End Sub

    ''' <summary>
    ''' One column of the rows a query picks, as the history browser reads a table's column names.
    ''' </summary>
    <Fact>
    Public Sub XmlStoreReadsOneColumnOfTheRowsAQueryPicks()
        Dim db As New cVelvonoDB(NewFolder(), "House.RDB")
        db.CreateTable("TabelsColumnsLanguages", New List(Of String) From {"TableName", "TableColumnLanguages"})
        db.InsertData("TabelsColumnsLanguages", "Feed", "Day,Feed")
        db.InsertData("TabelsColumnsLanguages", "History View", "Day,Temperature")

        ' Two rows and a filter that matches one of them: exactly one value comes back, and the
        ' same holds with the flag set to True.
        Dim values As List(Of Object) = db.GetOneColumnDataFromTable("TabelsColumnsLanguages", "TableColumnLanguages", 0, 0, False, "TableName = 'History View'")
        Assert.Equal(1, values.Count)
        Assert.Equal("Day,Temperature", values(0))
        values = db.GetOneColumnDataFromTable("TabelsColumnsLanguages", "TableColumnLanguages", 0, 0, True, "TableName = 'Feed'")
        Assert.Equal(1, values.Count)
        Assert.Equal("Day,Feed", values(0))
    End Sub

    ''' <summary>
    ''' A DOS timestamp keeps the seconds halved: 10:20:30 on 15 June 2020 holds 15 in its seconds field.
    ''' </summary>
    <Fact>
    Public Sub DosTimestampShowsItsSeconds()
        ' DOS layout: year since 1980 in bits 25 and up, month from bit 21, day from bit 16, hour
        ' from bit 11, minute from bit 5, and seconds divided by two in the low five bits. So 40
        ' is 2020, and the 15 at the end reads back as 30 seconds.
        Dim stamp As Long = (40L << 25) Or (6L << 21) Or (15L << 16) Or (10L << 11) Or (20L << 5) Or 15L
        Assert.Equal("10:20:30", Utilities.FromDosTimeFormatToTime(stamp, Date_Part.Time_Only))
    End Sub

    ''' <summary>A packed date (year 24, month 3, day 5) reads back as 5 March 2024 in any culture.</summary>
    <Fact>
    Public Sub APackedDateReadsBackAsDayMonthYear()
        ' Year from bit 9 up, month in bits 5 to 8, day in bits 0 to 4: 24*512 + 3*32 + 5 = 12389.
        Assert.Equal(New Date(2024, 3, 5), Utilities.Convert_UShort_To_Date(CUShort(24 * 512 + 3 * 32 + 5)))
    End Sub

    ''' <summary>A collect interval asked in hours as a date is that many hours from now.</summary>
    <Fact>
    Public Sub ACollectIntervalInHoursAskedAsADateIsThatIntervalFromNow()
        Dim due As Date = CDate(Utilities.ConvertCollectTimeResulotion(COLLECT_RESULOTION.Two_Hours, COLLECT_RESULOTION_TIME_FORMAT.InHour, REFERENCE_TIME.Now, , True))
        ' Now is read after the call, so the gap comes out just under 120 minutes; the range
        ' allows for that.
        Assert.InRange((due - Now).TotalMinutes, 119.0, 120.0)
    End Sub

    <Fact>
    Public Sub ExcelWorkbookIsWrittenAndReadBack()
        ' The export takes its headers and sheet names from the house database beside the file.
        Dim folder As String = NewFolder()
        Dim db As New cVelvonoDB(folder, "House.RDB")
        ' Maps the Feed table to the header list "Day,Feed". The sheet gets those two columns,
        ' with no RecordIndex column.
        db.CreateTable("TabelsColumnsLanguages", New List(Of String) From {"Table", "Columns"})
        db.InsertData("TabelsColumnsLanguages", "Feed", "Day,Feed")
        Dim infoColumns As New List(Of String)
        For i As Integer = 0 To 12
            infoColumns.Add("Info" & i)
        Next
        db.CreateTable("HouseGeneralInfo", infoColumns)
        db.InsertData("HouseGeneralInfo", "", "", "", "", "", "", "", "", "", "", "", "", "Daily Feed")

        Dim data As New DataSet
        Dim feed As DataTable = data.Tables.Add("Feed")
        feed.Columns.Add("RecordIndex")
        feed.Columns.Add("GrowthDay")
        feed.Columns.Add("Feed")
        feed.Rows.Add("0", "1", "120")
        feed.Rows.Add("1", "2", "135")
        Dim file As String = Path.Combine(folder, "Export.xlsx")

        Assert.True(VelvonoExcel.CreateWorkbookFromDataSet(file, data))
        Dim content As DataSet = Nothing
        Assert.True(VelvonoExcel.GetExcelAsDataSet(file, content))

        Dim sheet As DataTable = content.Tables("Daily Feed")
        Assert.Equal({"Day", "Feed"}, sheet.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal(2, sheet.Rows.Count)
        ' Row 1's Day holds "2", the second row's GrowthDay, so the headers are applied to the
        ' data columns after RecordIndex.
        Assert.Equal("2", sheet.Rows(1)("Day"))
        Assert.Equal("135", sheet.Rows(1)("Feed"))
    End Sub

    <Fact>
    Public Sub MainScreenParametersLoadFromTheShippedCsv()
        ' The CSV is read from the LanguageFiles folder beside the test assembly, so it has to be
        ' copied to the output.
        Dim csv As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LanguageFiles", "LanguageMainScreen.CSV")
        Dim manager As New clsMainScreenParametersManager(csv, Lang.ENGLISH)

        Assert.Equal("Growth Day", manager.GetItemNameByKey(MainScreenParametersKeys.Growth_Day))
        Assert.Equal("Outside Temperature", manager.GetItemNameByKey(MainScreenParametersKeys.Outside_Temperature))
        manager.SetMainScreenRowsDivision()
        ' The section markers go; each section keeps the keys between its markers.
        Assert.Equal(MainScreenParametersKeys.SENSORS_START - MainScreenParametersKeys.STATUS_START - 1, manager.NOFStatusLinesInMainScreenGrid)
        Assert.Equal(MainScreenParametersKeys.RELAYS_START - MainScreenParametersKeys.SENSORS_START - 1, manager.NOFSensorsLinesInMainScreenGrid)
        Assert.Equal(35, manager.GetItemIndexInGrid(MainScreenParametersKeys.Tunnel_Temperature))
    End Sub

    <Fact>
    Public Sub AParameterFromAVersionOnIsRelevantToEveryLaterVersion()
        Dim csv As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LanguageFiles", "LanguageMainScreen.CSV")
        Dim manager As New clsMainScreenParametersManager(csv, Lang.ENGLISH)
        ' Light 1 Status is there from the 4.8 Platinum Plus on; 5.1 comes later.
        manager.LoadSpecificTypes(New List(Of ControllerInfo) From {New ControllerInfo With {.ControllerType = ControllerType.PLATINUM_PLUS, .ControllerVersionMajor = 5, .ControllerVersionMinor = 1}})
        Assert.True(manager.ItemRelevant(MainScreenParametersKeys.Light_1_Status))

        ' From 4.8.2 on: 4.8.3 and 4.9.0 come later.
        For Each version As Integer() In {New Integer() {4, 8, 3}, New Integer() {4, 9, 0}}
            ' Version 4.9.0 has a lower revision (0) than 4.8.2 (2), so it passes only if the
            ' version is compared as a whole, not field by field.
            Dim item As New MainScreenParameterExtendDefinition With {.Key = MainScreenParametersKeys.Light_1_Status, .ReleventInfo = "[PLATINUM_PLUS],[4.8.2]"}
            Assert.True(New clsMainScreenParametersManager(ControllerType.PLATINUM_PLUS, version, New List(Of MainScreenParameterExtendDefinition) From {item}).ItemRelevant(0))
        Next
    End Sub
End Class
