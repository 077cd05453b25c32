Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The language files hold a row for every key the code asks for in a literal: the program's files
''' ask Language.csv (modGlobals.Language), a controller's files (its m_objLanguageControl) and its
''' tables' parts (cTable.Language, LangCollection) ask the file cController.LoadControlLanguageFromCSV
''' names for its type. A key with no row shows blank and is logged as "MyCol ItemA Searched Key".
''' </summary>
Public Class LanguageKeysTests

    <Fact>
    Public Sub EveryKeyTheCodeAsksForInALiteralHasItsRow()
        Dim root As String = Path.Combine(Path.GetDirectoryName(New Uri(GetType(LanguageKeysTests).Assembly.CodeBase).LocalPath), "..", "..", "..")
        Dim program As String = Path.Combine("008_FarmNet", "src")
        ' Each file and the parts (their src folder) and program files that read it.
        Dim files As New Dictionary(Of String, String()) From {
            {"Language.csv", {"*.vb"}},
            {"Language223.CSV", {"021_Ralsator", "015_Controller403Tables", "001_Controller405Tables", "002_Controller406Tables", "003_Controller408Tables",
                                 "004_Controller409Tables", "017_PlatinumPigs", "cControl2_23*.vb", "cControl_40*.vb", "cControl_PlatinumPigs.vb"}},
            {"Language282.CSV", {"019_RFS6Tables", "022_Belrirel", "cControl_RFS6.vb", "cControl2_82.vb"}},
            {"LANGUAGE_PLATINUM_PRO.CSV", {"018_PlatinumPro", "cControl_PlatinumPro*.vb"}},
            {"LANGUAGE_AC.CSV", {"005_AC2000Broiler", "010_AC2000Breeder", "cControl_AC2000*.vb"}},
            {"LANGUAGE_RSW2.CSV", {"013_RSW2Tables", "cControl_Rsw2.vb"}},
            {"LANGUAGE_SMART_FAMILY.CSV", {"027_Smart", "cControl_Smart.vb"}}}
        Dim missing As New List(Of String)
        For Each file In files
            Dim rows As New HashSet(Of String)(IO.File.ReadLines(Path.Combine(root, program, "LanguageFiles", file.Key)).Select(Function(l) l.Split(ControlChars.Tab)(0)))
            For Each source As String In file.Value
                Dim inProgram As Boolean = source.EndsWith(".vb")
                ' In the program's files Language is the program's collection; a controller's is m_objLanguageControl.
                Dim asks As String = If(file.Key = "Language.csv", "Language", If(inProgram, "m_objLanguageControl|LanguageControl|LangCollection", "Language|LangCollection|m_objLanguageControl"))
                For Each f As String In If(inProgram, Directory.GetFiles(Path.Combine(root, program), source),
                                           Directory.GetFiles(Path.Combine(root, source, "src"), "*.vb", SearchOption.AllDirectories))
                    For Each line As String In IO.File.ReadLines(f).Where(Function(l) Not l.TrimStart().StartsWith("'"))
                        ' (an interpolated string with no expression is a literal key too: Language($"AlarmSetting_FeedHeader"))
                        For Each m As Match In Regex.Matches(line, "(?<![\w.])(?:Me\.|MyBase\.|modGlobals\.)?(?:" & asks & ")(?:\.Item)?\(\s*\$?""([^""{]+)""\s*\)")
                            If Not rows.Contains(m.Groups(1).Value) Then missing.Add(file.Key & ": " & m.Groups(1).Value & " (" & Path.GetFileName(f) & ")")
                        Next
                    Next
                Next
            Next
        Next
        Assert.Empty(missing.Distinct())
    End Sub

    ''' <summary>
    ''' The 4.06 Light hot key lays out its base's four columns (light, relay, target, current) with a
    ''' row a light relay; it took a column a relay too (ten, Column5-9 empty, the window 1331 px wide).
    ''' </summary>
    <Fact>
    Public Sub The406LightHotKeyHasFourColumns()
        For Each table As SolnoLio.cTable In {New Controller_406_Tables.HK_Light, New Controller_406_Tables.HK_Light_XA}
            table.SetRowsAndColsNum()
            Assert.Equal(4, table.TableTotalColumns)
            Assert.Equal(Controller_406_Tables.modConsts.NofRelays, table.TableTotalRows)
        Next
    End Sub

    ''' <summary>
    ''' The history browser names a collected table's columns from its TabelsColumnsLanguages row; the
    ''' RSW2 histories list a name more than the table has columns (their record index's), which
    ''' logged IndexOutOfRangeException (Cannot find column 3).
    ''' </summary>
    <Collection("WinForms")>
    Public Class Browser
        <Fact>
        Public Sub ANameMoreThanTheColumnsIsLeftOut()
            Using program As New ProgramController(<ControllerStandIn Address="127.0.0.1" Port="0"/>)
                Dim db As New DalnoMex.cVelvonoDB(DalnoMex.modConsts.SettingFolder, "House_7.RDB")
                db.CreateTable("TabelsColumnsLanguages", New List(Of String) From {"TableName", "TableColumnLanguages"})
                db.InsertData("TabelsColumnsLanguages", "Silo1 Filling", "Date,Filling 1,Inventory 1,Index 1")
                Dim table As New DataTable("Silo1 Filling")
                table.Columns.AddRange({New DataColumn("Date"), New DataColumn("Filling"), New DataColumn("Inventory")})
                Using browser As New FarmNet.frmNewHistoryBrowser
                    Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
                    browser.GetType().GetField("m_objSelectedCollectResultDB", flags).SetValue(browser, db)
                    browser.GetType().GetField("m_objDTSelectedTable", flags).SetValue(browser, table)
                    browser.GetType().GetMethod("SetTableLanguageColumn", flags).Invoke(browser, Nothing)
                End Using
                Assert.Equal({"Date", "Filling 1", "Inventory 1"}, table.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName))
                Assert.DoesNotContain("SetTableLanguageColumn", program.LoggedText())
            End Using
        End Sub
    End Class
End Class
