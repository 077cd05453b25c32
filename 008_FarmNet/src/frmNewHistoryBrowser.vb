' Lets the user pick a folder of collect result files and browse them house by house.
' GetCollectResultFiles loads each valid .RDB file as a cVelvonoDB, keyed by a two-digit house
' number plus its DBKey. OpenSelectedFile then builds one tab per house and fills the table list
' from the selected house's table names. Clicking a table runs ReadUpdateAndDisplayGrid: it reads,
' sorts and renames the table, then sizes and centres the grid over the tabs with a caption above
' it. The toolbar prints, charts, exports or opens files from whatever the grid shows.
' m_objSelectedCollectResultDB, m_objDTSelectedTable and m_objDTHouseInfo are shared state that
' each step reads or replaces, so the house must be chosen before the table and the table before
' any output.
Imports System.ComponentModel
Imports Microsoft.Win32
Imports ZalviNo
Imports DalnoMex

Public Class frmNewHistoryBrowser

    ''' <summary>
    ''' Bound to the grid, PrintDocument1 and gridCaption once in the constructor; BuildDataGrid
    ''' must be called with the current grid before each print run, as the print click does.
    ''' </summary>
    Private PrintDoc As cPrinter

    ''' <summary>
    ''' The table currently shown; ReadUpdateAndDisplayGrid replaces it with the sorted copy and
    ''' SetTableLanguageColumn renames its columns in place, so it no longer matches the file's
    ''' column names.
    ''' </summary>
    Private m_objDTSelectedTable As System.Data.DataTable
    Private m_objDTTablesLanguageColumnNames As New SortedList(Of String, DataTable) 'key = Table Name, Value = Num,TableLanguageName,ColumnLanguageName1,....
    ''' <summary>
    ''' Order of this sorted list is the order of the table list, so tables appear sorted by key,
    ''' not by their displayed names.
    ''' </summary>
    Private m_listStrTablesLanguageNames As New SortedList(Of String, String) 'key = Table Name, Value = Multi Language Name
    ''' <summary>
    ''' Despite the note, the key is the tab key built in GetCollectResultFiles: the two-digit house
    ''' number followed by DBKey, e.g. "03" &amp; DBKey.
    ''' </summary>
    Private m_listCollectExcel As New SortedList(Of String, String) 'key = DBKey, Value = File Path

    ''' <summary>
    ''' HouseGeneralInfo table of the selected house; row 0 is read for controller type, farm name,
    ''' house number and the info panel fields, so it must be set before SetInfoPanel runs.
    ''' </summary>
    Private m_objDTHouseInfo As System.Data.DataTable
    ''' <summary>
    ''' Running position of the next info label and text box; AddInfoOnScreen advances X after each
    ''' field and resets both X and Y when a field starts a new row.
    ''' </summary>
    Private m_intInfoControlStartPositionX As Integer
    Private m_intInfoControlStartPositionY As Integer

    ''' <summary>
    ''' Reused as scratch: InitListView leaves it holding the last listed name, and the graph click
    ''' sets it to the shown table's name before building the chart.
    ''' </summary>
    Private m_strSelectedTablesMultiLanguageName As String

    ''' <summary>
    ''' Filled by GetCollectResultFiles and read by tab key; keys sort as strings, so house 123
    ''' ("123…") sorts before house 13 ("13…") because "2" precedes "3".
    ''' </summary>
    Private m_listObjCollectResultDB As New SortedList(Of String, cVelvonoDB)
    ''' <summary>
    ''' During loading this holds each file in turn; afterwards it is the first house, and tab
    ''' changes switch it to the selected house.
    ''' </summary>
    Private m_objSelectedCollectResultDB As cVelvonoDB

#Region "Init"

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ' Created after InitializeComponent because the grid, PrintDocument1 and gridCaption exist
        ' only from then on.
        PrintDoc = New cPrinter(grid, PrintDocument1, gridCaption)

    End Sub

    Private Sub frmNewHistoryBrowser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' Kept hidden while the folder dialog is up; if the user cancels, DS comes back False
            ' and the rest of the setup is skipped.
            Me.Hide()

            ' Passed ByRef; GetCollectResultFiles sets it False only when the folder dialog is not
            ' confirmed.
            Dim DS As Boolean = True

            GetCollectResultFiles(DS)

            If Not DS = True Then
                Me.Hide()
                Exit Sub
            End If

            ' InitForm must run before OpenSelectedFile: it sets the language texts and the start
            ' position that SetInfoPanel uses when OpenSelectedFile builds the info panel.
            InitForm()
            InitToolStrip()
            OpenSelectedFile()

            Me.Show()
        Catch ex As Exception
            ' Also shows the localized load error that GetCollectResultFiles throws when the
            ' chosen folder yields no valid file.
            MessageBox.Show(ex.Message, ex.Source)
        End Try

    End Sub

#End Region

#Region "Toolstrip Buttons Events"

    ''' <summary>
    ''' handles the on print action
    ''' </summary>
    ''' <param name="sender">not in use</param>
    ''' <param name="e">not in use</param>
    ''' <remarks></remarks>
    Private Sub ToolStripbtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripbtnPrint.Click


        Try
            ' With no columns loaded, or no table shown, there is nothing to print.
            If grid.ColumnCount <= 0 OrElse Not grid.Visible Then
                Exit Sub
            End If

            Dim result As DialogResult = PageSetupDialog1.ShowDialog()

            If result = Windows.Forms.DialogResult.OK Then
                ' The grid is handed over again on each print so the printout reflects the table
                ' currently shown, not the one from a previous print.
                PrintDoc.BuildDataGrid(grid)
                PrintDocument1.Print()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, ex.Source)
        End Try

    End Sub

    ''' <summary>
    ''' handles the printout of the document
    ''' </summary>
    ''' <param name="sender">not in use</param>
    ''' <param name="e">the params of the print out action</param>
    ''' <remarks></remarks>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Raised once per page; the header is rebuilt every time from the farm name and the flock
        ' number text box of the info panel.
        Try
            'first print the page header, print the grid caption and print the colums headers.
            PrintDoc.PageHeader = Format(Now, "dddd, d MMM yyyy") & ",   " & lblFarmName.Text & ": " & txtFarmName.Text.Trim
            PrintDoc.PageHeader = PrintDoc.PageHeader & ",   " & PanelInfo.Controls("FlockNumber").Text & ": " & PanelInfo.Controls("txtFlockNumber").Text.Trim
            PrintDoc.PrintPageHeader(e.Graphics)
            PrintDoc.PrintGridHeader(e.Graphics)
            PrintDoc.PrintColsHeaders(e.Graphics)

            ' PrintDataGrid returns True while rows remain; setting HasMorePages to True makes
            ' PrintDocument raise this event again for the next page.
            If PrintDoc.PrintDataGrid(e.Graphics) Then
                'there are more rows in grid - loop this function
                PrintDoc.PrintFooter(e)
                e.HasMorePages = True
            Else  'no more rows - printout the grid footer 
                PrintDoc.PrintFooter(e)
                e.HasMorePages = False
                ' Page counting is reset only after the last page, so a later print job does not
                ' continue the previous job's page numbers.
                PrintDoc.PageNumber = 0
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, ex.Source)
        End Try

    End Sub

    ''' <summary>
    ''' handle the close form action
    ''' </summary>
    ''' <param name="sender">not in use</param>
    ''' <param name="e">not in use</param>
    ''' <remarks></remarks>
    Private Sub ToolStripbtnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripbtnExit.Click

        Me.Close()

    End Sub

    Private Sub ToolStripbtnExcel_Click(sender As Object, e As EventArgs) Handles ToolStripbtnExcel.Click

        ' The same text serves as the GetValue default below, so one comparison detects both a
        ' missing excel.exe entry and a missing Path value.
        Dim ExcelPath As String = "Excel Not Installed"
        ' The key is the tab name, which is the same key used in m_listObjCollectResultDB. When
        ' this house had no .xls file there is nothing to open.
        Dim ExcelDBPath As String = Nothing
        ' Returns early when this house has no .xls file recorded.
        If Not m_listCollectExcel.TryGetValue(tabBarns.SelectedTab.Name, ExcelDBPath) Then Exit Sub

        ' Searches two registry areas in turn and stops at the first one that lists an excel.exe
        ' subkey.
        Dim MyKeyNames As String() = {"App Paths", "ProgramFilesDir"}
        Dim MyKey As RegistryKey

        For i As Integer = 0 To MyKeyNames.Length - 1
            MyKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\" & MyKeyNames(i))
            ' Array.Exists calls FindItemInArray with no argument for the searched name, so the
            ' shared SearchedValue must be set before each search.
            Utilities.SearchedValue = "excel.exe"
            If Array.Exists(MyKey.GetSubKeyNames, AddressOf Utilities.FindItemInArray) Then
                MyKey = MyKey.OpenSubKey("excel.exe")
                ' The Path value is a folder; "EXCEL.EXE" is appended to it below to form the
                ' executable path.
                ExcelPath = MyKey.GetValue("Path", "Excel Not Installed")
                Exit For
            End If
        Next

        Dim Start As New ProcessStartInfo()

        ' With shell execution off, FileName must be an executable, so the .xls file is passed as
        ' an argument rather than opened directly.
        Start.UseShellExecute = False

        If Not ExcelPath = "Excel Not Installed" Then
            Start.FileName = ExcelPath & "EXCEL.EXE"
            ' The path is quoted so a folder or file name with spaces reaches the program as one
            ' argument.
            Start.Arguments = """" & ExcelDBPath & """" ' The file in which you want to print
            ToolStripbtnExcel.ToolTipText = CStr(Language.Item("COMMON_HBToolTipOpenCollectExcelFile"))
        Else
            Start.FileName = "Explorer.EXE"
            ' Without the program, only the folder is opened: everything before the last
            ' backslash, e.g. "D:\Collect\H3\EXCEL_Files\a.xls" gives "D:\Collect\H3\EXCEL_Files".
            Start.Arguments = ExcelDBPath.Substring(0, ExcelDBPath.LastIndexOf("\"))
            ToolStripbtnExcel.ToolTipText = CStr(Language.Item("COMMON_HBToolTipOpenCollectExcelFolder"))
        End If

        Process.Start(Start)

    End Sub

    Private Sub ToolStripbtnOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripbtnOpen.Click

        Try
            Dim DS = True
            ' On cancel the current houses stay loaded, because GetCollectResultFiles clears its
            ' lists only after the dialog returns OK.
            GetCollectResultFiles(DS)

            If Not DS = True Then Exit Sub

            OpenSelectedFile()
            ' OpenSelectedFile hides the grid, so the actions that need a shown table are disabled
            ' until a table is clicked again.
            ToolStripbtnGraph.Enabled = False
            ToolStripbtnPrint.Enabled = False

        Catch ex As Exception
            MessageBox.Show(ex.Message, ex.Source)
        End Try

    End Sub

#End Region

#Region "General"

    ''' <summary>
    ''' handles the selection of table from the list
    ''' </summary>
    ''' <param name="sender">the listview control (from selection list)</param>
    ''' <param name="e">the params of the mouse click event</param>
    ''' <remarks></remarks>
    Private Sub lstTables_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstTables.MouseClick

        Try
            ' Hidden first so that, if reading the table fails, no stale table stays on screen.
            grid.Visible = False
            gridCaption.Visible = False
            ReadUpdateAndDisplayGrid()

            ' Charts are disabled for tables whose key contains Alarm, Heaters or Event and
            ' enabled for all others.
            ToolStripbtnGraph.Enabled = Not (lstTables.SelectedItems(0).Name.Contains("Alarm") Or lstTables.SelectedItems(0).Name.Contains("Heaters") Or lstTables.SelectedItems(0).Name.Contains("Event"))

            'added 13.1.13
            Dim contType As String = CStr(m_objDTHouseInfo.Rows(0).Item("ControllerType"))
            ' The two version-specific names are mapped onto existing enum names before parsing;
            ' any other name not in ControllerType makes Enum.Parse throw, which the handler's
            ' message box reports.
            If contType = "PLATINUM_PLUS_2_23" Then contType = "PLATINUM_PLUS"
            If contType = "PLATINUM_PLUS_2_82" Then contType = "PLATINUM_2_82"
            Dim ct As ControllerType = CInt([Enum].Parse(GetType(ControllerType), contType))

            If ct = ControllerType.Platinum_working Or ct = ControllerType.Platinum_RFS Or ct = ControllerType.Platinum_Breeder Or ct = ControllerType.Platinum_Pig Or ct = ControllerType.Panther Or ct = ControllerType.Tiger1 Or ct = ControllerType.Broiler3_2_5_Working Then
                If lstTables.SelectedItems(0).Name.Contains("Heaters") Then
                    ToolStripbtnGraph.Enabled = Not (lstTables.SelectedItems(0).Name.Contains("Heaters"))
                End If
            End If

            ' Enabled even when the table was empty and the grid stayed hidden; the print and
            ' graph handlers check grid.Visible before acting.
            ToolStripbtnPrint.Enabled = True
            ToolStripDropDownBtnExportTableToFile.Enabled = True

            ' Refreshes the panel because ReadUpdateAndDisplayGrid re-reads m_objDTHouseInfo.
            SetInfoPanel()

        Catch ex As Exception
            MessageBox.Show(ex.Message, ex.Source)
        End Try

    End Sub

    Private Sub tabBarns_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabBarns.SelectedIndexChanged

        Try
            ' The grid stays hidden until a table of the new house is clicked, since InitListView
            ' rebuilds the list with nothing selected.
            grid.Visible = False
            gridCaption.Visible = False
            ToolStripDropDownBtnExportTableToFile.Enabled = False

            ' Tab names are the keys of m_listObjCollectResultDB, as set in InitTabsNumber.
            m_objSelectedCollectResultDB = m_listObjCollectResultDB(tabBarns.SelectedTab.Name)
            ToolStripbtnExcel.Enabled = m_listCollectExcel.ContainsKey(tabBarns.SelectedTab.Name)
            ' The table names must be reloaded for this house before InitListView reads them.
            GetTablesLanguageNames()

            InitListView(tabBarns.SelectedIndex)
            If Not lstTables.SelectedItems.Count = 0 Then
                ReadUpdateAndDisplayGrid()
            End If
            'added 13.1.13
            m_objDTHouseInfo = m_objSelectedCollectResultDB.GetTable("HouseGeneralInfo")
            SetInfoPanel()

        Catch ex As Exception
            MessageBox.Show(ex.Message, ex.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the grid centred over the tab control, clamped so it never starts left of the tabs or
    ''' above the tab strip plus the info panel. Example: tabs at Left 0 and 800 wide with a
    ''' 1000-wide grid give 0 + 400 - 500 = -100, clamped to 0.
    ''' </summary>
    Private Sub frmNewHistoryBrowser_SizeChanged(sender As System.Object, e As System.EventArgs) Handles MyBase.SizeChanged


        Dim gridTop As Double
        Dim gridLeft As Double

        gridLeft = Me.tabBarns.Left + (Me.tabBarns.Width / 2) - (Me.grid.Width / 2)
        gridTop = Me.tabBarns.Top + (Me.tabBarns.Height / 2) - (Me.grid.Height / 2)

        ' check if x is less than left right location
        If gridLeft < Me.tabBarns.Left Then gridLeft = Me.tabBarns.Left
        If gridTop < Me.tabBarns.Top + Me.tabBarns.ItemSize.Height + PanelInfo.Height Then gridTop = Me.tabBarns.Top + Me.tabBarns.ItemSize.Height + PanelInfo.Height

        grid.Left = CInt(gridLeft)
        grid.Top = CInt(gridTop)
        gridCaption.Width = grid.Width
        gridCaption.Height = 30
        ' The caption sits just above the column headers, moving with the grid.
        gridCaption.Top = grid.Top - grid.ColumnHeadersHeight - 2
        gridCaption.Left = grid.Left

    End Sub

    Private Sub ToolStripbtnGraph_Click(sender As Object, e As EventArgs) Handles ToolStripbtnGraph.Click

        ' Needs a shown table; the grid is hidden whenever no table has been displayed.
        If Not grid.Visible Then Exit Sub

        ' Copies every grid cell column by column into a fresh table, taking each column caption
        ' from the grid header text.
        Dim tbl As New datagridTable
        Dim dt As New DataTable
        tbl.Initialize(dt)
        tbl.AddColumns(grid.ColumnCount)
        tbl.AddRows(grid.RowCount)

        For C = 0 To grid.ColumnCount - 1
            For r = 0 To grid.RowCount - 1
                tbl.Item(r, C, -1) = grid.Item(C, r).Value
            Next
            tbl.GetDataTable().Columns(C).Caption = grid.Columns(C).HeaderText
        Next

        ' TableName is not changed by the column renaming, so it still matches the key in the
        ' language-name list.
        m_strSelectedTablesMultiLanguageName = m_listStrTablesLanguageNames(m_objDTSelectedTable.TableName)

        ' The chart is built from the selected table, titled with the application title and the
        ' house number, and labelled with the table's language name.
        Dim ch As New Chart(m_objDTSelectedTable, My.Application.Info.Title & ", " & Language.Item("COMMON_House") & ":" & m_objDTHouseInfo.Rows(0).Item("HouseNumber"), "", m_strSelectedTablesMultiLanguageName, 50, 0)
        ch.Language = CType(Language, MyCol) 'pass my language to chart form
        ch.AllowUpdateChart = False ' not update grid!
        ch.AxisYInterval = 0
        ch.InitializeChart()
        ch.ShowChart()

    End Sub

    Private Sub CSVFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CSVFileToolStripMenuItem.Click

        ' CSV and text exports write the same comma-separated content; only the file extension
        ' differs.
        Dim grid_String = ConvertGridToString()
        SaveTableToFile("CSV", grid_String)
    End Sub

    Private Sub TextFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TextFileToolStripMenuItem.Click

        Dim grid_String = ConvertGridToString()
        SaveTableToFile("TEXT", grid_String)
    End Sub

    Private Sub CopyToClipboardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToClipboardToolStripMenuItem.Click

        Dim grid_String = ConvertGridToString()
        SaveTableClipboard(grid_String)
    End Sub

    Private Sub ToolStripBtnOpenCollectFolder_Click(sender As Object, e As EventArgs) Handles ToolStripBtnOpenCollectFolder.Click
        Dim Start As New ProcessStartInfo()
        ' Opens the folder shown in the info panel, which SetInfoPanel fills with either the
        ' stored target folder or the database folder.
        Dim ExcelDBPath As String = PanelInfo.Controls("txtCollectTargetFolder").Text

        Start.UseShellExecute = False
        Start.FileName = "Explorer.EXE"
        Start.Arguments = ExcelDBPath

        Process.Start(Start)
    End Sub

#End Region

    Private Sub InitForm()

        ' Hebrew mirrors the layout: panels and controls switch to right-to-left and the farm name
        ' label and box are placed against the right edge of the info panel.
        If config_set.global_set.languageIndex = Lang.Hebrew Then
            Panel1.Dock = DockStyle.Right
            PanelInfo.Dock = DockStyle.Fill
            Panel1.RightToLeft = Windows.Forms.RightToLeft.Yes
            Panel2.RightToLeft = Windows.Forms.RightToLeft.Yes
            PanelInfo.RightToLeft = Windows.Forms.RightToLeft.Yes
            ToolStrip1.RightToLeft = Windows.Forms.RightToLeft.Yes
            tabBarns.RightToLeft = Windows.Forms.RightToLeft.Yes
            lstTables.RightToLeftLayout = True
            tabBarns.RightToLeftLayout = True
            ' The label ends 10 pixels from the panel's right edge and the text box ends 10 pixels
            ' left of the label.
            lblFarmName.Left = PanelInfo.Left + PanelInfo.Width - lblFarmName.Width - 10
            txtFarmName.Left = lblFarmName.Left - txtFarmName.Width - 10
            grid.BringToFront()
            gridCaption.BringToFront()
            grid.RightToLeft = Windows.Forms.RightToLeft.Yes

        End If

        grid.Visible = False
        gridCaption.Visible = False

        Me.Text = CStr(Language.Item("COMMON_Tool_Tip10"))
        lblFarmName.Text = CStr(Language.Item("COMMON_Farm"))

        ToolStripbtnOpen.ToolTipText = CStr(Language.Item("COMMON_Open"))
        ToolStripbtnGraph.ToolTipText = CStr(Language.Item("COMMON_Tool_Tip7"))
        ToolStripbtnPrint.ToolTipText = CStr(Language.Item("COMMON_Tool_Tip8"))
        ToolStripbtnExit.ToolTipText = CStr(Language.Item("COMMON_Tool_Tip16"))
        ToolStripbtnExcel.ToolTipText = CStr(Language.Item("COMMON_HBToolTipOpenCollectExcelFile"))
        ToolStripDropDownBtnExportTableToFile.ToolTipText = CStr(Language.Item("COMMON_HBExportTable"))
        ToolStripBtnOpenCollectFolder.ToolTipText = CStr(Language.Item("COMMON_HBOpenCollectResultFolder"))

        CSVFileToolStripMenuItem.Text = CStr(Language.Item("COMMON_HBExportToCSV"))
        TextFileToolStripMenuItem.Text = CStr(Language.Item("COMMON_HBExportToTXT"))
        CopyToClipboardToolStripMenuItem.Text = CStr(Language.Item("COMMON_HBExportToClipBoard"))

        If Not config_set.global_set.languageIndex = Lang.Hebrew Then
            ' In other languages the label and box share the same left edge; AddInfoOnScreen
            ' places text boxes below their labels.
            lblFarmName.Left = 10
            txtFarmName.Left = 10
        End If

        ' The first extra info field starts 20 pixels right of the farm name label, on the label's
        ' row.
        m_intInfoControlStartPositionX = lblFarmName.Left + lblFarmName.Width + 20
        m_intInfoControlStartPositionY = lblFarmName.Top


    End Sub

    Private Sub InitToolStrip()


        Try

            ' The image list indexes must follow this order; adding or reordering images changes
            ' the button icons.
            ToolStripbtnOpen.Image = imglstToolStrip.Images(0)
            ToolStripbtnGraph.Image = imglstToolStrip.Images(1)
            ToolStripbtnPrint.Image = imglstToolStrip.Images(2)
            ToolStripbtnExit.Image = imglstToolStrip.Images(3)
            ToolStripbtnExcel.Image = imglstToolStrip.Images(4)
            ToolStripDropDownBtnExportTableToFile.Image = imglstToolStrip.Images(5)
            ToolStripBtnOpenCollectFolder.Image = imglstToolStrip.Images(6)

            ' Stay disabled until a table is shown by lstTables_MouseClick.
            ToolStripbtnGraph.Enabled = False
            ToolStripbtnPrint.Enabled = False

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' sets the news and their correct language
    ''' </summary>
    ''' <param name="TabIndex"></param>
    ''' <remarks></remarks>
    Private Sub InitListView(Optional ByVal TabIndex As Integer = 0)
        Dim strCurrentTableName As String = ""
        ' Each item's Name is the table key, which ReadUpdateAndDisplayGrid passes to GetTable;
        ' its Text is the language name shown to the user.
        Try
            lstTables.Clear()
            For i = 0 To m_listStrTablesLanguageNames.Count - 1
                strCurrentTableName = m_listStrTablesLanguageNames.Keys(i)

                m_strSelectedTablesMultiLanguageName = m_listStrTablesLanguageNames(strCurrentTableName)

                ' Tables whose key contains SETUP, in any letter case, are kept out of the list.
                If Not strCurrentTableName.ToUpper.Contains("SETUP") Then
                    lstTables.Items.Add(strCurrentTableName, m_strSelectedTablesMultiLanguageName, -1)
                End If

            Next

            lstTables.Font = New System.Drawing.Font("Tahoma", 9, FontStyle.Bold)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub GetCollectResultFiles(Optional ByRef DirectorySelect As Boolean = True)
        Dim CollectResultFolder As String
        Dim ShowDialogResult As System.Windows.Forms.DialogResult
        Dim CheckedDirectory As System.IO.DirectoryInfo
        Dim HouseNumber As Short
        Dim HouseNumberString As String = Nothing
        Try
            'Ask user to insert the collect result files path
            CollectResultFolder = config_set.CollectSetting.FarmCollectPreferences(mySite.FarmName).CollectDir
            FolderBrowserDialog.SelectedPath = ""
            FolderBrowserDialog.ShowNewFolderButton = False
            FolderBrowserDialog.Description = "Select the folder containing the collect result files."

            If My.Computer.FileSystem.DirectoryExists(CollectResultFolder) Then
                FolderBrowserDialog.SelectedPath = CollectResultFolder
            End If
            ShowDialogResult = FolderBrowserDialog.ShowDialog()

            If Not ShowDialogResult = Windows.Forms.DialogResult.OK Then
                DirectorySelect = False
                Exit Sub
            End If

            CollectResultFolder = FolderBrowserDialog.SelectedPath

            ' Cleared only after OK, so a cancelled dialog leaves the loaded houses untouched.
            m_listObjCollectResultDB.Clear()
            m_listCollectExcel.Clear()


            CheckedDirectory = New System.IO.DirectoryInfo(CollectResultFolder)
            HouseNumber = 1
            Dim CollectDBText As String = "CollectDB"

            ' Searches every subfolder for .RDB files, skipping any whose directory path contains
            ' a folder name beginning with "Archive".
            For Each file As System.IO.FileInfo In New System.IO.DirectoryInfo(CollectResultFolder).GetFiles("*.RDB", System.IO.SearchOption.AllDirectories)
                Try
                    If Not file.DirectoryName.Contains(System.IO.Path.DirectorySeparatorChar & "Archive") Then 'instad of Archive Folder
                        m_objSelectedCollectResultDB = New cVelvonoDB(file.DirectoryName, file.Name)
                        If m_objSelectedCollectResultDB.IsValidDB Then
                            ' The house number comes from row 0 of HouseGeneralInfo and is padded
                            ' to two digits, e.g. 3 becomes "03", so tabs sort by house for
                            ' numbers up to 99.
                            HouseNumber = CShort(m_objSelectedCollectResultDB.GetOneColumnDataFromTable("HouseGeneralInfo", "HouseNumber", 0, 0, False, "").Item(0))
                            Try
                                HouseNumberString = String.Format("{0:00}", HouseNumber)
                            Catch ex As Exception
                                'do nothing
                            End Try
                            ' The same key is used for the .xls map and the tab name. A second
                            ' file with the same house number and DBKey makes Add throw, which
                            ' lands in the last branch of the inner catch.
                            m_listObjCollectResultDB.Add(HouseNumberString & m_objSelectedCollectResultDB.DBKey, m_objSelectedCollectResultDB)
                            GetCollectEXCELResultFile(file.DirectoryName, (HouseNumberString & m_objSelectedCollectResultDB.DBKey))
                        End If
                    End If
                Catch ex As Exception
                    ' Load errors are told apart by their message text; each is logged and
                    ' reported, and the loop goes on with the next file.
                    If ex.Message.Contains("Invalid character in the given encoding") Then
                        Utilities.WriteErrorToFile("cVelvonoDB", "LoadDB", 0, 0, "Root element is missing [" & file.Name & "]:" & vbNewLine & ex.ToString, 0, False, "", False)
                        ' The localized message contains the word CollectDB, which is replaced
                        ' with the failing file's path.
                        MessageBox.Show(CStr(Language.Item("COMMON_CollectDBFileError_CorrectFormat").Replace(CollectDBText, file.DirectoryName & "/" & file.Name)))
                    ElseIf ex.Message.Contains("Root element is missing") Then
                        Utilities.WriteErrorToFile("cVelvonoDB", "LoadDB", 0, 0, "Cannot open the CollectDB file. File is not correct. [" & file.Name & "]:" & vbNewLine, 0, False, "", False)
                        MessageBox.Show(CStr(Language.Item("COMMON_CollectDBFileError_CorrectFile").Replace(CollectDBText, file.DirectoryName & "/" & file.Name)))
                    ElseIf ex.Message.Contains("being used by another process") Then
                        Utilities.WriteErrorToFile("cVelvonoDB", "LoadDB", 0, 0, "The process cannot access the CollectDB file. Because it is being used by another process. [" & file.Name & "]:" & vbNewLine, 0, False, "", False)
                        MessageBox.Show(CStr(Language.Item("COMMON_CollectDBFileError_AccessFile").Replace(CollectDBText, file.DirectoryName & "/" & file.Name)))
                    Else
                        Utilities.WriteErrorToFile("cVelvonoDB", "LoadDB", 0, 0, "Cannot open the CollectDB file. File is empty", 0, False, "", False)
                        MessageBox.Show(CStr(Language.Item("COMMON_CollectDBFileError_EmptyFile").Replace(CollectDBText, file.DirectoryName & "/" & file.Name)))
                    End If
                End Try
            Next
            ' With no valid file loaded, Values(0) throws and the outer catch turns this into the
            ' localized load error.
            m_objSelectedCollectResultDB = m_listObjCollectResultDB.Values(0)
            GetTablesLanguageNames()
        Catch ex As Exception
            Utilities.WriteErrorToFile("History Browser", "GetCollectMDBFiles", 0, 0, ex.ToString, 0, False, "", False)
            Throw New Exception(CStr(Language.Item("COMMON_ErrorLoadCollectResultFile")))
        End Try
    End Sub

    Private Sub SortTableForDisplay()
        Dim sortColumns As String = ""
        ' Clone copies only the schema, so the column type can still be changed before any row is
        ' added.
        Dim sortedTable As DataTable = m_objDTSelectedTable.Clone()
        Dim sortView As DataView
        Dim dgrDataTableRows As DataRow
        Try
            sortColumns = "RecordIndex"
            If m_objDTSelectedTable.TableName = "History View" Then
                sortColumns = m_objDTSelectedTable.Columns(1).ColumnName & "," & m_objDTSelectedTable.Columns(2).ColumnName
            End If

            If m_objDTSelectedTable.Columns.Contains("RecordIndex") Then
                sortColumns = "RecordIndex"

                ' Switching RecordIndex to Int32 makes the sort numeric: 9 before 10, instead of
                ' the text order "1", "10", "2".
                sortedTable.Columns("RecordIndex").DataType = System.Type.GetType("System.Int32")

                For Each dgrSelectedTableRows As DataRow In m_objDTSelectedTable.Rows
                    dgrDataTableRows = sortedTable.NewRow

                    For Each dgcSelectedTableClmns As DataColumn In m_objDTSelectedTable.Columns
                        If dgcSelectedTableClmns.ColumnName = "RecordIndex" Then
                            ' Each RecordIndex value is converted to an integer; a value that
                            ' cannot be converted throws to the outer catch with the copy only
                            ' partly filled.
                            dgrDataTableRows(dgcSelectedTableClmns.ColumnName) = CInt(dgrSelectedTableRows(dgcSelectedTableClmns.ColumnName))
                        Else
                            dgrDataTableRows(dgcSelectedTableClmns.ColumnName) = dgrSelectedTableRows(dgcSelectedTableClmns.ColumnName)
                        End If
                    Next

                    sortedTable.Rows.Add(dgrDataTableRows)
                Next

                sortView = New DataView(sortedTable)

                Try
                    ' The sort is applied to the DataView; ToTable below produces the rows in that
                    ' order.
                    sortView.Sort = sortColumns
                Catch ex As Exception
                    Utilities.WriteErrorToFile("cVelvonoDB", "GetTableSortedForDisplay", 0, 0, "While try to sort " & "'" & m_objDTSelectedTable.TableName & "' (Original table will return):" & vbNewLine & ex.ToString, 0, False, "", False)
                    If m_objDTSelectedTable.TableName = "History View" Then
                        sortColumns = CStr(m_objSelectedCollectResultDB.GetOneColumnDataFromTable("TabelsColumnsLanguages", "TableColumnLanguages", 0, 0, False, "TableName = 'History View'").Item(0))
                    End If

                    ' The fallback sorts on the first two names in the comma-separated list.
                    sortView.Sort = sortColumns.Split(","c)(0) & "," & sortColumns.Split(","c)(1)
                End Try

                sortedTable = sortView.ToTable
                ' RecordIndex is only a sort key and is not shown in the grid.
                sortedTable.Columns.Remove("RecordIndex")

                m_objDTSelectedTable = sortedTable
            End If
        Catch ex As Exception
            ' After any failure m_objDTSelectedTable becomes sortedTable as it stands only when it
            ' holds every row, such as the unsorted copy still holding RecordIndex; otherwise the
            ' original table is kept.
            Utilities.WriteErrorToFile("cVelvonoDB", "GetTableSortedForDisplay", 0, 0, "While try to sort " & "'" & m_objDTSelectedTable.TableName & "' (Original table will return):" & vbNewLine & ex.ToString, 0, False, "", False)
            If Not sortedTable Is Nothing AndAlso sortedTable.Rows.Count = m_objDTSelectedTable.Rows.Count Then
                m_objDTSelectedTable = sortedTable
            End If
        End Try
    End Sub

    Private Sub GetCollectEXCELResultFile(ByVal CollectResultFolder As String, ByVal DBKey As String)

        ' The .xls files are looked for in an EXCEL_Files subfolder of the .RDB file's own folder.
        CollectResultFolder = CollectResultFolder & "\EXCEL_Files"
        ' The enabled state is overwritten on each call; InitTabsNumber and the tab change then
        ' set it for the selected house.
        ToolStripbtnExcel.Enabled = False
        If Not IO.Directory.Exists(CollectResultFolder) Then Exit Sub

        If Not IO.Directory.GetFiles(CollectResultFolder, "*.xls*").Length > 0 Then Exit Sub

        ToolStripbtnExcel.Enabled = True
        ' The "*.xls*" pattern matches .xls and .xlsx files (on every platform; Windows alone also
        ' matches .xlsx with "*.xls"). Only the first file returned is kept.
        m_listCollectExcel.Add(DBKey, IO.Directory.GetFiles(CollectResultFolder, "*.xls*")(0))

    End Sub

    ''' <summary>
    ''' gets the tables language name
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetTablesLanguageNames()

        Dim listTableKeyNamesTemporary As List(Of Object)
        Dim listTableLanguageNDsTemporary As List(Of Object)


        ' Both values are comma-separated lists in row 0 of HouseGeneralInfo, paired by position:
        ' the i-th key gets the i-th language name.
        listTableKeyNamesTemporary = New List(Of Object)(m_objSelectedCollectResultDB.GetOneColumnDataFromTable("HouseGeneralInfo", "CollectedTablesKeyNames", 0, 0, False, "").Item(0).ToString.Split(","c))
        listTableLanguageNDsTemporary = New List(Of Object)(m_objSelectedCollectResultDB.GetOneColumnDataFromTable("HouseGeneralInfo", "CollectedTablesLanguageNames", 0, 0, False, "").Item(0).ToString.Split(","c))

        ' On a count mismatch the keys serve as their own names, e.g. keys "A,B,C" with names
        ' "X,Y" list A, B and C.
        If listTableKeyNamesTemporary.Count <> listTableLanguageNDsTemporary.Count Then
            Utilities.WriteErrorToFile("cVelvonoDB", "GetTablesLanguageNames", 0, 0, "number of tables key do not match the number of tables multi language name. Set tables names to ENGLISH.", 0, False, "", False)
            listTableLanguageNDsTemporary.Clear()
            listTableLanguageNDsTemporary.AddRange(listTableKeyNamesTemporary.ToArray)
        End If

        ' Rebuilt for each house; a key repeated in the list makes Add throw to the caller.
        m_listStrTablesLanguageNames.Clear()

        For intEachScreenCurrentItem = 0 To listTableLanguageNDsTemporary.Count - 1
            m_listStrTablesLanguageNames.Add(CStr(listTableKeyNamesTemporary(intEachScreenCurrentItem)), CStr(listTableLanguageNDsTemporary(intEachScreenCurrentItem)))
        Next

    End Sub

    ''' <summary>
    ''' adds new information to the panel
    ''' </summary>
    ''' <param name="FieldName">the field name</param>
    ''' <param name="FieldValue">the field value</param>
    ''' <param name="NewLine">whether the new info should start a new line</param>
    ''' <remarks></remarks>
    Private Sub AddInfoOnScreen(ByVal FieldName As String, ByVal FieldValue As String, Optional ByVal NewLine As Boolean = False)

        ' Each field is a caption label named FieldName with a disabled text box named "txt" &
        ' FieldName below it; SetInfoPanel and ControlInfoExist find them by these names.
        Dim NewLabel As New Label

        ' A new row starts at the farm name label's left edge, 3 pixels below the farm name box.
        If NewLine Then
            m_intInfoControlStartPositionX = lblFarmName.Left
            m_intInfoControlStartPositionY = txtFarmName.Bottom + 3
        End If

        NewLabel.Left = m_intInfoControlStartPositionX
        NewLabel.Top = m_intInfoControlStartPositionY

        NewLabel.Visible = True
        NewLabel.Name = FieldName
        NewLabel.Font = lblFarmName.Font
        NewLabel.BackColor = lblFarmName.BackColor
        NewLabel.Height = lblFarmName.Height
        NewLabel.Width = lblFarmName.Width
        NewLabel.TextAlign = ContentAlignment.MiddleCenter
        ' The caption text is the language entry "COMMON_" & FieldName.
        NewLabel.Text = CStr(Language.Item("COMMON_" & FieldName))

        'added 12.1.13
        If Not IsNothing(PanelInfo.Controls("txtControllerType")) Then
            ' For pig controllers the flock caption reads "Group"; SetInfoPanel also sets this
            ' caption after all fields are placed.
            If PanelInfo.Controls("txtControllerType").Text.ToUpper.Contains("PIG") Then
                If Not IsNothing(PanelInfo.Controls("FlockNumber")) Then
                    PanelInfo.Controls("FlockNumber").Text = CStr(Language.Item("COMMON_Group"))

                End If
            End If
        End If

        PanelInfo.Controls.Add(NewLabel)

        ' Then add the textbox on next line bellow the caption label
        Dim NewText As New TextBox
        NewText.Top = NewLabel.Bottom + 4
        NewText.Visible = True
        NewText.Text = FieldValue
        NewText.TextAlign = HorizontalAlignment.Center
        NewText.Width = txtFarmName.Width
        ' The target folder gets a double-width, left-aligned box so long paths stay readable.
        If FieldName = "CollectTargetFolder" Then
            NewText.Width = NewText.Width * 2
            NewText.TextAlign = HorizontalAlignment.Left
        End If

        NewText.Name = "txt" & FieldName
        NewText.Font = txtFarmName.Font
        NewText.Height = txtFarmName.Height
        NewText.BackColor = txtFarmName.BackColor
        NewText.Left = m_intInfoControlStartPositionX
        NewText.Enabled = False

        ' The next field starts 20 pixels after this box, e.g. X = 10 with a 100-pixel box moves
        ' the next field to X = 130.
        m_intInfoControlStartPositionX += NewText.Width + 20


        PanelInfo.Controls.Add(NewText)

    End Sub

    ''' <summary>
    ''' sets the panel information
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInfoPanel()
        ' the fields that we will add info on panel
        Dim InfoList As New List(Of String)(New String() {"HouseName", "HouseNumber", "ControllerType", "FlockNumber", "ControllerVersion", "CollectDateAndTime", "CollectTargetFolder"})
        ' The list order is the display order: ControllerType starts a second row, so HouseName
        ' and HouseNumber stay on the farm name's row.
        Dim InfoListValue As Object
        Dim FirstInRow As Boolean = False

        'Get source data for each field
        '------------------------------
        For Each CurrentHouseInfoName As String In InfoList
            Try
                ' Controls are created only the first time a field has data; later calls only
                ' update their text and visibility, so positions stay as first laid out.
                If m_objDTHouseInfo.Columns.Contains(CurrentHouseInfoName) Then
                    InfoListValue = m_objDTHouseInfo.Rows(0).Item(CurrentHouseInfoName)

                    ' Whenever any loaded house has an .xls file, the folder of the selected
                    ' database is shown in place of the stored target folder.
                    If CurrentHouseInfoName = "CollectTargetFolder" And m_listCollectExcel.Count > 0 Then
                        InfoListValue = m_objSelectedCollectResultDB.DBFolder
                    End If

                    If CurrentHouseInfoName = "ControllerType" Then
                        InfoListValue = InfoListValue.ToString.Replace("_", " ")
                        FirstInRow = True
                    Else
                        FirstInRow = False
                    End If
                    'Display the field
                    '-----------------
                    If Not ControlInfoExist(CurrentHouseInfoName) Then
                        AddInfoOnScreen(CurrentHouseInfoName, CStr(InfoListValue), FirstInRow)
                    Else
                        PanelInfo.Controls("txt" & CurrentHouseInfoName).Visible = True
                        PanelInfo.Controls(CurrentHouseInfoName).Visible = True
                        PanelInfo.Controls("txt" & CurrentHouseInfoName).Text = CStr(InfoListValue)
                    End If
                ElseIf ControlInfoExist(CurrentHouseInfoName) Then
                    'no source - hide the field
                    PanelInfo.Controls("txt" & CurrentHouseInfoName).Text = ""
                    ' A field missing from this house's info table is emptied and hidden along
                    ' with its caption rather than removed.
                    PanelInfo.Controls("txt" & CurrentHouseInfoName).Visible = False
                    PanelInfo.Controls(CurrentHouseInfoName).Visible = False
                End If

            Catch ex As Exception
                Throw New Exception(ex.ToString)
            End Try
        Next

        If Not IsNothing(PanelInfo.Controls("txtControllerType")) AndAlso Not IsNothing(PanelInfo.Controls("FlockNumber")) Then
            If PanelInfo.Controls("txtControllerType").Text.ToUpper.Contains("PIG") Then
                PanelInfo.Controls("FlockNumber").Text = CStr(Language.Item("COMMON_Group"))
            Else
                PanelInfo.Controls("FlockNumber").Text = CStr(Language.Item("COMMON_FlockNumber"))
            End If
        End If

        ' The farm name text box is a designer control, so it is filled directly rather than
        ' through AddInfoOnScreen.
        Me.txtFarmName.Text = CStr(m_objDTHouseInfo.Rows(0).Item("FarmName"))

    End Sub

    ''' <summary>
    ''' Only the caption label's name is checked; SetInfoPanel then relies on the matching "txt"
    ''' box, which AddInfoOnScreen always adds together with it.
    ''' </summary>
    Private Function ControlInfoExist(ByVal ControlName As String) As Boolean

        For intCurrentcontrolIndex = 0 To PanelInfo.Controls.Count - 1
            If PanelInfo.Controls(intCurrentcontrolIndex).Name = ControlName Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' opens the selected file. if the file is valid it loads the tables and lists
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OpenSelectedFile()


        ' Tabs come first: InitTabsNumber selects the first house and builds the info panel, and
        ' InitListView then lists the table names GetCollectResultFiles loaded for that house.
        InitTabsNumber()

        grid.Visible = False
        gridCaption.Visible = False
        InitListView()
    End Sub

    ''' <summary>
    ''' creates the tabs names (Barns names)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitTabsNumber()
        Dim intTabsCount As Integer
        Dim intTabIndex As Integer = 0
        Try

            If tabBarns.TabCount > 0 Then tabBarns.TabPages.Clear()
            Dim strBarnNumber As String
            Dim strFlockNumber As String
            For intTabsCount = 0 To Me.m_listObjCollectResultDB.Count - 1
                strFlockNumber = " (Flock "
                ' The tab text is built from HouseName and FlockNumber, e.g. "House 3 (Flock 12)",
                ' while the tab name is the list key.
                strBarnNumber = CStr(m_listObjCollectResultDB.Values(intTabsCount).GetTable("HouseGeneralInfo").Rows(0).Item("HouseName"))
                strFlockNumber &= m_listObjCollectResultDB.Values(intTabsCount).GetTable("HouseGeneralInfo").Rows(0).Item("FlockNumber") & ")"

                tabBarns.TabPages.Add(m_listObjCollectResultDB.Keys(intTabsCount), "House " & strBarnNumber & strFlockNumber)

            Next

            ' The first tab is selected explicitly, and the .xls button state is set for it.
            tabBarns.SelectedIndex = 0
            ToolStripbtnExcel.Enabled = m_listCollectExcel.ContainsKey(tabBarns.SelectedTab.Name)
            m_objDTHouseInfo = m_listObjCollectResultDB.Values(0).GetTable("HouseGeneralInfo")
            SetInfoPanel()
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "InitTabsNumber", 0, 0, ex.ToString, 0, False, "", False)
            Throw
        End Try

    End Sub

    Private Sub SetTablesForm(ByVal ShowHeader As Boolean, ByVal EnableSorting As Boolean)

        Dim grid_width, grid_height, strip_height As Integer
        Dim i, row_count, col_count, col_width As Integer
        Dim extra_v, extra_h As Integer
        Dim max_rows As Integer

        ' Only an 800x600 screen gets the smaller visible row count; every other resolution shows
        ' up to 20 rows before scrolling.
        If My.Computer.Screen.Bounds.Width = 800 And My.Computer.Screen.Bounds.Height = 600 Then
            max_rows = 14
        Else
            max_rows = 20
        End If

        ' extra_h is the height added when a horizontal scrollbar appears and extra_v the width
        ' added for a vertical one.
        If m_objDTSelectedTable.Rows.Count = max_rows Then
            extra_h = 18
        Else
            extra_h = 17
        End If
        extra_v = 16

        row_count = grid.Rows.Count - 1
        col_count = grid.Columns.Count - 1
        grid.Show()
        grid.Hide()
        grid.RowHeadersWidth = 25

        grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing

        grid.ColumnHeadersHeight = 35


        grid.ColumnHeadersVisible = ShowHeader

        strip_height = 0
        If ShowHeader Then
            strip_height = grid.ColumnHeadersHeight
        Else
            strip_height = 0
        End If
        ' Width is the sum of the column widths plus the row headers and 3 pixels, capped at 60
        ' pixels narrower than the tabs when wider than them.
        grid_width = 0
        For i = 0 To grid.Columns.Count - 1
            grid_width += grid.Columns(i).Width
        Next
        grid_width += grid.RowHeadersWidth + 3

        'make sure grid not too wide
        If grid_width > tabBarns.Width Then grid_width = tabBarns.Width - 60

        grid_height = 0
        'make sure grid has only 'max_rows' visible  and get height for 'max_rows'
        If m_objDTSelectedTable.Rows.Count > max_rows Then
            For i = 0 To max_rows - 1
                grid_height += grid.Rows(i).Height
            Next

        Else
            For i = 0 To m_objDTSelectedTable.Rows.Count - 1
                grid_height += grid.Rows(i).Height
            Next
        End If
        grid_height += strip_height + 3

        'check if we need sliders
        For i = 0 To col_count
            col_width += grid.Columns(i).Width
        Next
        ' More rows than max_rows adds a vertical scrollbar, widening the grid by extra_v so the
        ' columns are not squeezed.
        If row_count > max_rows Then
            'vertical slider exists,need to extend width of grid 
            If col_width > grid_width Then
                grid.ScrollBars = ScrollBars.Both


                grid_width += extra_v
                grid_height += extra_h
            Else
                grid.ScrollBars = ScrollBars.Vertical
                grid_width += extra_v
            End If
        Else
            If col_width > grid_width Then
                grid.ScrollBars = ScrollBars.Horizontal
                grid_height += extra_h
            Else
                grid.ScrollBars = ScrollBars.None
            End If
        End If

        grid.Width = grid_width
        grid.Height = grid_height

        grid.AllowUserToAddRows = False

        ' Centred over the tab control; the SizeChanged handler keeps this centring on resize and
        ' clamps the position.
        grid.Left = CInt(tabBarns.Left + (tabBarns.Width / 2) - (grid.Width / 2))
        grid.Top = CInt(tabBarns.Top + (tabBarns.Height / 2) - (grid.Height / 2))

        grid.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(config_set.AppColorsSettings.ColCaptionBackColor(0))
        grid.ColumnHeadersDefaultCellStyle.ForeColor = Color.FromArgb(config_set.AppColorsSettings.ColCaptionForeColor(0))

        grid.RowHeadersDefaultCellStyle.BackColor = Color.FromArgb(config_set.AppColorsSettings.ColCaptionBackColor(0))

        grid.RowsDefaultCellStyle.BackColor = Color.FromArgb(config_set.AppColorsSettings.OddRowsBackColor(0))
        grid.RowsDefaultCellStyle.ForeColor = Color.FromArgb(config_set.AppColorsSettings.OddRowsForeColor(0))
        grid.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(config_set.AppColorsSettings.EvenRowsBackColor(0))
        grid.AlternatingRowsDefaultCellStyle.ForeColor = Color.FromArgb(config_set.AppColorsSettings.EvenRowsForeColor(0))

        For i = 0 To col_count - 1
            grid.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            grid.Columns(i).Resizable = DataGridViewTriState.[False]
        Next

        grid.AllowUserToResizeRows = False
        grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

        grid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        grid.MultiSelect = False
        grid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        gridCaption.Width = grid.Width
        gridCaption.Height = 38
        ' The caption is placed above the grid like in the resize handler, and shows the selected
        ' list item's language name.
        gridCaption.Top = grid.Top - grid.ColumnHeadersHeight - 2
        gridCaption.Left = grid.Left
        gridCaption.BackColor = Color.FromArgb(config_set.AppColorsSettings.TableCaptionBackColor(0))
        gridCaption.ForeColor = Color.FromArgb(config_set.AppColorsSettings.TableCaptionForeColor(0))
        gridCaption.Font = New Font("Arial", 15, FontStyle.Bold)

        gridCaption.Text = lstTables.SelectedItems(0).Text
        gridCaption.RightToLeft = RightToLeft.No
        If config_set.global_set.languageIndex = Lang.Hebrew Then
            gridCaption.RightToLeft = RightToLeft.Yes
        End If

        'set columns not sortable
        For i = 0 To grid.Columns.Count - 1
            grid.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable

        Next
        grid.Show()
        gridCaption.Visible = True
        grid.Focus()

    End Sub

    Private Function ConvertGridToString() As String
        ' Output is comma-separated with a header row of the grid's column captions. Example:
        ' columns A and B with one row 1, 2 give "A,B" CrLf "1,2" CrLf.
        Dim col_splitter As String = ","
        Dim strRow As String = ""

        For i = 0 To grid.Columns.Count - 1
            If i = grid.Columns.Count - 1 Then
                col_splitter = ""
            End If
            strRow = strRow & grid.Columns(i).HeaderText & col_splitter
        Next
        strRow = strRow & ControlChars.CrLf

        For j = 0 To grid.RowCount - 1
            col_splitter = ","
            For i = 0 To grid.Columns.Count - 1
                If i = grid.Columns.Count - 1 Then
                    col_splitter = ""
                End If
                strRow = strRow & grid.Item(i, j).Value.ToString & col_splitter
            Next

            strRow = strRow & ControlChars.CrLf
        Next

        Return strRow
    End Function

    Private Sub SaveTableToFile(FileFormat As String, grid_content As String)
        Dim file_extension As String = ".csv"
        ' The file name is built from the table caption, e.g.
        ' "HistoryBrowser_<caption>_Table.csv"; any format other than "TEXT" is saved as .csv.
        Dim file_name As String = "HistoryBrowser_" & Me.gridCaption.Text & "_Table"
        Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim col_splitter As String = ","
        If FileFormat = "TEXT" Then
            file_extension = ".txt"
        End If
        file_name = file_name & file_extension

        Dim MyFolderBrowser As FolderBrowserDialog = New FolderBrowserDialog
        MyFolderBrowser.RootFolder = Environment.SpecialFolder.MyComputer
        MyFolderBrowser.SelectedPath = path

        Dim MyResult As DialogResult = MyFolderBrowser.ShowDialog()
        If (MyResult = Windows.Forms.DialogResult.OK) Then
            file_name = MyFolderBrowser.SelectedPath & "\" & file_name
            ' An existing file of the same name is overwritten, because append is False.
            My.Computer.FileSystem.WriteAllText(file_name, grid_content, False)
        End If

    End Sub

    Private Sub SaveTableClipboard(grid_content As String)
        My.Computer.Clipboard.Clear()
        ' The text always holds at least the header line break, so SetText never receives an empty
        ' string.
        My.Computer.Clipboard.SetText(grid_content)
    End Sub

    ''' <summary>
    ''' gets the data from the selected table and re present it in the Data Grid 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReadUpdateAndDisplayGrid()

        Try
            Me.Cursor = Utilities.SetBusyCursor ' Cursors.WaitCursor

            ' The data source is detached first; Rows.Clear cannot be used while the grid is
            ' bound.
            grid.DataSource = Nothing
            grid.Rows.Clear()
            grid.Columns.Clear()
            ' The selected item's Name is the table key, not the displayed language name.
            m_objDTSelectedTable = m_objSelectedCollectResultDB.GetTable(lstTables.SelectedItems(0).Name)

            SortTableForDisplay()
            ' An empty table leaves the grid hidden, as the caller already hid it; the Finally
            ' block still restores the cursor.
            If NoDataToDisplay() Then Exit Sub

            m_objDTHouseInfo = m_objSelectedCollectResultDB.GetTable("HouseGeneralInfo")
            ' Columns are renamed after sorting, since sorting looks up RecordIndex by its
            ' original name.
            SetTableLanguageColumn()

            grid.DataSource = m_objDTSelectedTable
            ' For alarm and event tables, one column is widened to 300 pixels and left-aligned
            ' (right-aligned in Hebrew); which column depends on the controller type: 3 for the
            ' listed types, 2 for AC2000, 0 for the rest.
            If Me.m_objDTSelectedTable.TableName.Contains("Alarm") Or Me.m_objDTSelectedTable.TableName.Contains("Event") Then
                'what is the controllertype of the collect result db?
                Dim contType As String = CStr(m_objDTHouseInfo.Rows(0).Item("ControllerType"))
                If contType = "PLATINUM_PLUS_2_23" Then contType = "PLATINUM_PLUS"
                If contType = "PLATINUM_PLUS_2_82" Then contType = "PLATINUM_2_82"

                Dim ct As ControllerType = CInt([Enum].Parse(GetType(ControllerType), contType))

                If ct = ControllerType.Platinum_working Or ct = ControllerType.Platinum_RFS Or ct = ControllerType.Platinum_Breeder Or ct = ControllerType.Platinum_Pig Or ct = ControllerType.Panther Or ct = ControllerType.Tiger1 Or ct = ControllerType.Broiler3_2_5_Working Then
                    grid.Columns(3).Width = 300
                    grid.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    If config_set.global_set.languageIndex = Lang.Hebrew Then
                        grid.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End If
                ElseIf ct = ControllerType.AC2000 Then
                    grid.Columns(2).Width = 300
                    grid.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    If config_set.global_set.languageIndex = Lang.Hebrew Then
                        grid.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End If

                Else
                    grid.Columns(0).Width = 300
                    grid.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    If config_set.global_set.languageIndex = Lang.Hebrew Then
                        grid.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End If
                End If
            End If

            SetTablesForm(True, False)

            grid.Visible = True
            gridCaption.Visible = True

        Catch ex As Exception
            ' On any failure the grid is hidden and the error is logged, then rethrown to the
            ' calling handler's message box.
            grid.Visible = False
            gridCaption.Visible = False
            Utilities.WriteErrorToFile("History Browser", "ReadUpdateAndDisplayGrid", 0, 0, ex.ToString, 0, False, "", False)
            Throw
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub SetTableLanguageColumn()
        Dim TableColumnLanguage As New List(Of String)

        Try
            Dim currentTable As DataTable = m_objSelectedCollectResultDB.GetTable("TabelsColumnsLanguages")
            ' The language row is chosen by the table's name; if no row matches, indexing the
            ' empty result throws and the catch leaves the original column names.
            Dim CurrentRow As DataRow = currentTable.Select("TableName = '" & m_objDTSelectedTable.TableName & "'")(0)

            If Not CurrentRow Is Nothing Then
                TableColumnLanguage.AddRange(CurrentRow.Item("TableColumnLanguages").split(","))

                If TableColumnLanguage.Contains("No") Then
                    ' Only the first "No" entry is removed, so the remaining names line up with
                    ' the table's columns from the first column on.
                    TableColumnLanguage.Remove("No")
                End If

                ' A table may list a name more than the collected table has columns (the RSW2
                ' histories name their record index too): the names past its columns are left out.
                For i = 0 To Math.Min(TableColumnLanguage.Count, m_objDTSelectedTable.Columns.Count) - 1
                    If Not TableColumnLanguage(i) = "" Then
                        ' Names are applied by position and empty entries keep the column's name,
                        ' e.g. "No,Time,,Temp" renames columns 0 and 2 only. A name already used
                        ' by another column makes the rename throw, leaving the rest unchanged.
                        m_objDTSelectedTable.Columns(i).ColumnName = TableColumnLanguage(i)
                    End If
                Next
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("cVelvonoDB", "SetTableLanguageColumn", 0, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' checks if there is data in the table
    ''' </summary>
    ''' <returns>true - there is no data, false - there is data in the table</returns>
    ''' <remarks></remarks>
    Private Function NoDataToDisplay() As Boolean

        ' True for a missing table or one with no rows; in both cases the user is told there is
        ' nothing to display.
        NoDataToDisplay = False

        If Not m_objDTSelectedTable Is Nothing Then
            If m_objDTSelectedTable.Rows.Count = 0 Then NoDataToDisplay = True
        Else
            NoDataToDisplay = True
        End If

        If NoDataToDisplay = True Then
            MessageBox.Show(CStr(Language.Item("COMMON_NoDataToDisplay")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Function

End Class
