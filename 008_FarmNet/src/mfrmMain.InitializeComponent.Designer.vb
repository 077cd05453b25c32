Partial Class mfrmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mfrmMain))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarHiddenCols = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RelaysTestScreenLayoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetBlockSizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowApplicationLogFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewVelvonoNetLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ResetVelvonoNetLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RestartLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewTransporterLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ResetTransporterLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ProtocolLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewRNPLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ResetRNPLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SendLogToVelvonoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenConfigFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenVelvonoNetFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowSiloEventsLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DisplaySiloEventsTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CollectSiloEventsDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NetworkSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CustomizeMainScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SirenActivationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FarmNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CollectMainScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VisionSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AutoCollectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FTPEMailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FTPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EMailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RegisterForWEBServicesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CommunicationManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Manual_2_23 = New System.Windows.Forms.ToolStripMenuItem
        Me.Manual_2_83 = New System.Windows.Forms.ToolStripMenuItem
        Me.Manual_AC_Broiler = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HideShowColumnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VelvonoNet_New_Features = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.btnMainScreen = New System.Windows.Forms.ToolStripButton
        Me.btnSetting = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.btnCommunicator = New System.Windows.Forms.ToolStripButton
        Me.btnVision = New System.Windows.Forms.ToolStripButton
        Me.btnRelay = New System.Windows.Forms.ToolStripButton
        Me.btnRelayExtension = New System.Windows.Forms.ToolStripButton
        Me.btnAlarm = New System.Windows.Forms.ToolStripButton
        Me.btnHotKeys = New System.Windows.Forms.ToolStripDropDownButton
        Me.HotKey0 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey1 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey2 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey3 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey4 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey5 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey6 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey7 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey8 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey9 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey10 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey11 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey12 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey13 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey14 = New System.Windows.Forms.ToolStripMenuItem
        Me.HotKey15 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.btnSet = New System.Windows.Forms.ToolStripButton
        Me.btnGraph = New System.Windows.Forms.ToolStripButton
        Me.btnPrint = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.btnCollect = New System.Windows.Forms.ToolStripButton
        Me.btnHistoryBrowse = New System.Windows.Forms.ToolStripButton
        Me.btnCollectErrors = New System.Windows.Forms.ToolStripButton
        Me.btnUploadSettings = New System.Windows.Forms.ToolStripButton
        Me.btnDownloadSettings = New System.Windows.Forms.ToolStripButton
        Me.btnSendTo = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.btnModem = New System.Windows.Forms.ToolStripButton
        Me.btnInternet = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.btnHelp = New System.Windows.Forms.ToolStripButton
        Me.btnExit = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMsg = New System.Windows.Forms.ToolStripTextBox
        Me.btnTwitter = New System.Windows.Forms.ToolStripButton
        Me.MainScreenPanel = New System.Windows.Forms.Panel
        Me.grdMainShow = New System.Windows.Forms.DataGridView
        Me.TabMainScreen = New System.Windows.Forms.TabControl
        Me.SettingTablesScreenPanel = New System.Windows.Forms.Panel
        Me.lblUpperInfo = New System.Windows.Forms.Label
        Me.lblSettingGridHeader = New System.Windows.Forms.Label
        Me.dogGrid = New System.Windows.Forms.DataGridView
        Me.doggrid2 = New System.Windows.Forms.DataGridView
        Me.cmdSend = New System.Windows.Forms.Button
        Me.MonthCalendar1 = New System.Windows.Forms.MonthCalendar
        Me.HousesSettingTablesTabs = New System.Windows.Forms.TabControl
        Me.PanelTablesMenu = New System.Windows.Forms.Panel
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ImgListMainMenu = New System.Windows.Forms.ImageList(Me.components)
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ImgListMenuStrip = New System.Windows.Forms.ImageList(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label14 = New System.Windows.Forms.Label
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.pnlVentsInfo = New System.Windows.Forms.Panel
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lblCapacityUnit = New System.Windows.Forms.Label
        Me.lblNatural = New System.Windows.Forms.Label
        Me.picNatural = New System.Windows.Forms.Label
        Me.lblTunnel = New System.Windows.Forms.Label
        Me.lblCycleRotate = New System.Windows.Forms.Label
        Me.lblCycle = New System.Windows.Forms.Label
        Me.lblCycleContinue = New System.Windows.Forms.Label
        Me.lblCycleNone = New System.Windows.Forms.Label
        Me.picTunnel = New System.Windows.Forms.PictureBox
        Me.picCycleRotate = New System.Windows.Forms.PictureBox
        Me.picCycle = New System.Windows.Forms.PictureBox
        Me.picCycleContinue = New System.Windows.Forms.PictureBox
        Me.picCycleNone = New System.Windows.Forms.PictureBox
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Transmit_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.ImageListTablesMenu = New System.Windows.Forms.ImageList(Me.components)
        Me.ilVentLevels = New System.Windows.Forms.ImageList(Me.components)
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.PictureBox7 = New System.Windows.Forms.PictureBox
        Me.PictureBox8 = New System.Windows.Forms.PictureBox
        Me.PictureBox9 = New System.Windows.Forms.PictureBox
        Me.PictureBox10 = New System.Windows.Forms.PictureBox
        Me.ImgListButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.ImgListLight = New System.Windows.Forms.ImageList(Me.components)
        Me.ImgListRelay = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarHiddenCols, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.MainScreenPanel.SuspendLayout()
        CType(Me.grdMainShow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SettingTablesScreenPanel.SuspendLayout()
        CType(Me.dogGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.doggrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.pnlVentsInfo.SuspendLayout()
        CType(Me.picTunnel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCycleRotate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCycle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCycleContinue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCycleNone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusBar1
        '
        Me.StatusBar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar1.Location = New System.Drawing.Point(0, 412)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarHiddenCols, Me.StatusBarPanel2})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(922, 24)
        Me.StatusBar1.TabIndex = 13
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.StatusBarPanel1.Width = 674
        '
        'StatusBarHiddenCols
        '
        Me.StatusBarHiddenCols.Name = "StatusBarHiddenCols"
        Me.StatusBarHiddenCols.Width = 200
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.StatusBarPanel2.Icon = CType(resources.GetObject("StatusBarPanel2.Icon"), System.Drawing.Icon)
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 31
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Document = Me.PrintDocument1
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'PageSetupDialog1
        '
        Me.PageSetupDialog1.Document = Me.PrintDocument1
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.SetupToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(922, 24)
        Me.MenuStrip1.TabIndex = 43
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(91, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LanguageToolStripMenuItem, Me.ColorToolStripMenuItem, Me.RelaysTestScreenLayoutToolStripMenuItem, Me.SetBlockSizeToolStripMenuItem, Me.ShowApplicationLogFileToolStripMenuItem, Me.OpenConfigFileToolStripMenuItem, Me.OpenVelvonoNetFolderToolStripMenuItem, Me.ShowSiloEventsLogToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(45, 20)
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'LanguageToolStripMenuItem
        '
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        Me.LanguageToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.LanguageToolStripMenuItem.Text = "Language"
        '
        'ColorToolStripMenuItem
        '
        Me.ColorToolStripMenuItem.Name = "ColorToolStripMenuItem"
        Me.ColorToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ColorToolStripMenuItem.Text = "Fonts And Colors"
        '
        'RelaysTestScreenLayoutToolStripMenuItem
        '
        Me.RelaysTestScreenLayoutToolStripMenuItem.Name = "RelaysTestScreenLayoutToolStripMenuItem"
        Me.RelaysTestScreenLayoutToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.RelaysTestScreenLayoutToolStripMenuItem.Text = "Relays Test Screen Layout"
        '
        'SetBlockSizeToolStripMenuItem
        '
        Me.SetBlockSizeToolStripMenuItem.Name = "SetBlockSizeToolStripMenuItem"
        Me.SetBlockSizeToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.SetBlockSizeToolStripMenuItem.Text = "Set Block Size"
        '
        'ShowApplicationLogFileToolStripMenuItem
        '
        Me.ShowApplicationLogFileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowLogToolStripMenuItem, Me.RestartLogToolStripMenuItem, Me.ProtocolLogToolStripMenuItem, Me.SendLogToVelvonoToolStripMenuItem})
        Me.ShowApplicationLogFileToolStripMenuItem.Name = "ShowApplicationLogFileToolStripMenuItem"
        Me.ShowApplicationLogFileToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ShowApplicationLogFileToolStripMenuItem.Text = "Application Logs:"
        '
        'ShowLogToolStripMenuItem
        '
        Me.ShowLogToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewVelvonoNetLogToolStripMenuItem, Me.ResetVelvonoNetLogToolStripMenuItem})
        Me.ShowLogToolStripMenuItem.Name = "ShowLogToolStripMenuItem"
        Me.ShowLogToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.ShowLogToolStripMenuItem.Text = "Core Log"
        '
        'ViewVelvonoNetLogToolStripMenuItem
        '
        Me.ViewVelvonoNetLogToolStripMenuItem.Name = "ViewVelvonoNetLogToolStripMenuItem"
        Me.ViewVelvonoNetLogToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.ViewVelvonoNetLogToolStripMenuItem.Text = "View Log"
        '
        'ResetVelvonoNetLogToolStripMenuItem
        '
        Me.ResetVelvonoNetLogToolStripMenuItem.Name = "ResetVelvonoNetLogToolStripMenuItem"
        Me.ResetVelvonoNetLogToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.ResetVelvonoNetLogToolStripMenuItem.Text = "Clear Log"
        '
        'RestartLogToolStripMenuItem
        '
        Me.RestartLogToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewTransporterLogToolStripMenuItem, Me.ResetTransporterLogToolStripMenuItem})
        Me.RestartLogToolStripMenuItem.Name = "RestartLogToolStripMenuItem"
        Me.RestartLogToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.RestartLogToolStripMenuItem.Text = "Transporter Devices Log"
        '
        'ViewTransporterLogToolStripMenuItem
        '
        Me.ViewTransporterLogToolStripMenuItem.Name = "ViewTransporterLogToolStripMenuItem"
        Me.ViewTransporterLogToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.ViewTransporterLogToolStripMenuItem.Text = "View Log"
        '
        'ResetTransporterLogToolStripMenuItem
        '
        Me.ResetTransporterLogToolStripMenuItem.Name = "ResetTransporterLogToolStripMenuItem"
        Me.ResetTransporterLogToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.ResetTransporterLogToolStripMenuItem.Text = "Reset Log"
        Me.ResetTransporterLogToolStripMenuItem.Visible = False
        '
        'ProtocolLogToolStripMenuItem
        '
        Me.ProtocolLogToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewRNPLogToolStripMenuItem, Me.ResetRNPLogToolStripMenuItem})
        Me.ProtocolLogToolStripMenuItem.Name = "ProtocolLogToolStripMenuItem"
        Me.ProtocolLogToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.ProtocolLogToolStripMenuItem.Text = "Protocol Log"
        '
        'ViewRNPLogToolStripMenuItem
        '
        Me.ViewRNPLogToolStripMenuItem.Name = "ViewRNPLogToolStripMenuItem"
        Me.ViewRNPLogToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.ViewRNPLogToolStripMenuItem.Text = "View Log"
        '
        'ResetRNPLogToolStripMenuItem
        '
        Me.ResetRNPLogToolStripMenuItem.Name = "ResetRNPLogToolStripMenuItem"
        Me.ResetRNPLogToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.ResetRNPLogToolStripMenuItem.Text = "Reset Log"
        Me.ResetRNPLogToolStripMenuItem.Visible = False
        '
        'SendLogToVelvonoToolStripMenuItem
        '
        Me.SendLogToVelvonoToolStripMenuItem.Name = "SendLogToVelvonoToolStripMenuItem"
        Me.SendLogToVelvonoToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.SendLogToVelvonoToolStripMenuItem.Text = "Send Log To Velvono"
        '
        'OpenConfigFileToolStripMenuItem
        '
        Me.OpenConfigFileToolStripMenuItem.Name = "OpenConfigFileToolStripMenuItem"
        Me.OpenConfigFileToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.OpenConfigFileToolStripMenuItem.Text = "Open Config File"
        '
        'OpenVelvonoNetFolderToolStripMenuItem
        '
        Me.OpenVelvonoNetFolderToolStripMenuItem.Name = "OpenVelvonoNetFolderToolStripMenuItem"
        Me.OpenVelvonoNetFolderToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.OpenVelvonoNetFolderToolStripMenuItem.Text = "Open VelvonoNet Folder"
        '
        'ShowSiloEventsLogToolStripMenuItem
        '
        Me.ShowSiloEventsLogToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisplaySiloEventsTableToolStripMenuItem, Me.CollectSiloEventsDataToolStripMenuItem})
        Me.ShowSiloEventsLogToolStripMenuItem.Name = "ShowSiloEventsLogToolStripMenuItem"
        Me.ShowSiloEventsLogToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ShowSiloEventsLogToolStripMenuItem.Text = "Silo Events Log"
        Me.ShowSiloEventsLogToolStripMenuItem.Visible = False
        '
        'DisplaySiloEventsTableToolStripMenuItem
        '
        Me.DisplaySiloEventsTableToolStripMenuItem.Name = "DisplaySiloEventsTableToolStripMenuItem"
        Me.DisplaySiloEventsTableToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.DisplaySiloEventsTableToolStripMenuItem.Text = "Display Silo Events Table"
        '
        'CollectSiloEventsDataToolStripMenuItem
        '
        Me.CollectSiloEventsDataToolStripMenuItem.Name = "CollectSiloEventsDataToolStripMenuItem"
        Me.CollectSiloEventsDataToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.CollectSiloEventsDataToolStripMenuItem.Text = "Collect Silo Events Data"
        '
        'SetupToolStripMenuItem
        '
        Me.SetupToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NetworkSetupToolStripMenuItem, Me.CustomizeMainScreenToolStripMenuItem, Me.SirenActivationToolStripMenuItem, Me.FarmNameToolStripMenuItem, Me.CollectMainScreenToolStripMenuItem, Me.VisionSetupToolStripMenuItem, Me.AutoCollectToolStripMenuItem, Me.FTPEMailToolStripMenuItem, Me.RegisterForWEBServicesToolStripMenuItem})
        Me.SetupToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SetupToolStripMenuItem.Name = "SetupToolStripMenuItem"
        Me.SetupToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.SetupToolStripMenuItem.Text = "&Setup"
        '
        'NetworkSetupToolStripMenuItem
        '
        Me.NetworkSetupToolStripMenuItem.Name = "NetworkSetupToolStripMenuItem"
        Me.NetworkSetupToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.NetworkSetupToolStripMenuItem.Text = "Network Setup"
        '
        'CustomizeMainScreenToolStripMenuItem
        '
        Me.CustomizeMainScreenToolStripMenuItem.Enabled = False
        Me.CustomizeMainScreenToolStripMenuItem.Name = "CustomizeMainScreenToolStripMenuItem"
        Me.CustomizeMainScreenToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.CustomizeMainScreenToolStripMenuItem.Text = "Customize Main Screen"
        '
        'SirenActivationToolStripMenuItem
        '
        Me.SirenActivationToolStripMenuItem.Enabled = False
        Me.SirenActivationToolStripMenuItem.Name = "SirenActivationToolStripMenuItem"
        Me.SirenActivationToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.SirenActivationToolStripMenuItem.Text = "Siren Activation"
        '
        'FarmNameToolStripMenuItem
        '
        Me.FarmNameToolStripMenuItem.Name = "FarmNameToolStripMenuItem"
        Me.FarmNameToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.FarmNameToolStripMenuItem.Text = "Farm Name"
        '
        'CollectMainScreenToolStripMenuItem
        '
        Me.CollectMainScreenToolStripMenuItem.Name = "CollectMainScreenToolStripMenuItem"
        Me.CollectMainScreenToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.CollectMainScreenToolStripMenuItem.Text = "Collect Main Screen"
        '
        'VisionSetupToolStripMenuItem
        '
        Me.VisionSetupToolStripMenuItem.Enabled = False
        Me.VisionSetupToolStripMenuItem.Name = "VisionSetupToolStripMenuItem"
        Me.VisionSetupToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.VisionSetupToolStripMenuItem.Text = "Vision Setup"
        Me.VisionSetupToolStripMenuItem.Visible = False
        '
        'AutoCollectToolStripMenuItem
        '
        Me.AutoCollectToolStripMenuItem.Name = "AutoCollectToolStripMenuItem"
        Me.AutoCollectToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.AutoCollectToolStripMenuItem.Text = "Auto Collect"
        '
        'FTPEMailToolStripMenuItem
        '
        Me.FTPEMailToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FTPToolStripMenuItem, Me.EMailToolStripMenuItem})
        Me.FTPEMailToolStripMenuItem.Name = "FTPEMailToolStripMenuItem"
        Me.FTPEMailToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.FTPEMailToolStripMenuItem.Text = "FTP / EMail"
        '
        'FTPToolStripMenuItem
        '
        Me.FTPToolStripMenuItem.Name = "FTPToolStripMenuItem"
        Me.FTPToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.FTPToolStripMenuItem.Tag = "FTP"
        Me.FTPToolStripMenuItem.Text = "FTP"
        '
        'EMailToolStripMenuItem
        '
        Me.EMailToolStripMenuItem.Name = "EMailToolStripMenuItem"
        Me.EMailToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.EMailToolStripMenuItem.Tag = "EMail"
        Me.EMailToolStripMenuItem.Text = "E-Mail"
        '
        'RegisterForWEBServicesToolStripMenuItem
        '
        Me.RegisterForWEBServicesToolStripMenuItem.Name = "RegisterForWEBServicesToolStripMenuItem"
        Me.RegisterForWEBServicesToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.RegisterForWEBServicesToolStripMenuItem.Text = "Register For WEB Services"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CommunicationManualToolStripMenuItem, Me.Manual_2_23, Me.Manual_2_83, Me.Manual_AC_Broiler, Me.ToolStripSeparator1, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(41, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'CommunicationManualToolStripMenuItem
        '
        Me.CommunicationManualToolStripMenuItem.Name = "CommunicationManualToolStripMenuItem"
        Me.CommunicationManualToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.CommunicationManualToolStripMenuItem.Text = "Communication Manual"
        '
        'Manual_2_23
        '
        Me.Manual_2_23.Name = "Manual_2_23"
        Me.Manual_2_23.Size = New System.Drawing.Size(226, 22)
        Me.Manual_2_23.Text = "2.23 Manual"
        Me.Manual_2_23.Visible = False
        '
        'Manual_2_83
        '
        Me.Manual_2_83.Name = "Manual_2_83"
        Me.Manual_2_83.Size = New System.Drawing.Size(226, 22)
        Me.Manual_2_83.Text = "2.83 manual"
        Me.Manual_2_83.Visible = False
        '
        'Manual_AC_Broiler
        '
        Me.Manual_AC_Broiler.Name = "Manual_AC_Broiler"
        Me.Manual_AC_Broiler.Size = New System.Drawing.Size(226, 22)
        Me.Manual_AC_Broiler.Text = "AC2000/Plus/SE Broiler Manual"
        Me.Manual_AC_Broiler.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(223, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'HideShowColumnsToolStripMenuItem
        '
        Me.HideShowColumnsToolStripMenuItem.Name = "HideShowColumnsToolStripMenuItem"
        Me.HideShowColumnsToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.HideShowColumnsToolStripMenuItem.Text = "Hide/Show Hidden Columns"
        '
        'VelvonoNet_New_Features
        '
        Me.VelvonoNet_New_Features.Name = "VelvonoNet_New_Features"
        Me.VelvonoNet_New_Features.Size = New System.Drawing.Size(226, 22)
        Me.VelvonoNet_New_Features.Text = "New Features"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnMainScreen, Me.btnSetting, Me.ToolStripSeparator2, Me.btnCommunicator, Me.btnVision, Me.btnRelay, Me.btnRelayExtension, Me.btnAlarm, Me.btnHotKeys, Me.ToolStripSeparator3, Me.btnSet, Me.btnGraph, Me.btnPrint, Me.ToolStripSeparator4, Me.btnCollect, Me.btnHistoryBrowse, Me.btnCollectErrors, Me.btnUploadSettings, Me.btnDownloadSettings, Me.btnSendTo, Me.ToolStripSeparator5, Me.btnModem, Me.btnInternet, Me.ToolStripSeparator6, Me.btnHelp, Me.btnExit, Me.ToolStripSeparator7, Me.ToolStripMsg})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(922, 25)
        Me.ToolStrip1.TabIndex = 57
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnMainScreen
        '
        Me.btnMainScreen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnMainScreen.Enabled = False
        Me.btnMainScreen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMainScreen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMainScreen.Name = "btnMainScreen"
        Me.btnMainScreen.Size = New System.Drawing.Size(23, 22)
        Me.btnMainScreen.Text = "ToolStripButton3"
        '
        'btnSetting
        '
        Me.btnSetting.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSetting.Enabled = False
        Me.btnSetting.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSetting.Name = "btnSetting"
        Me.btnSetting.Size = New System.Drawing.Size(23, 22)
        Me.btnSetting.Text = "ToolStripButton4"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btnCommunicator
        '
        Me.btnCommunicator.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCommunicator.Enabled = False
        Me.btnCommunicator.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCommunicator.Name = "btnCommunicator"
        Me.btnCommunicator.Size = New System.Drawing.Size(23, 22)
        Me.btnCommunicator.Text = "ToolStripButton3"
        Me.btnCommunicator.Visible = False
        '
        'btnVision
        '
        Me.btnVision.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnVision.Enabled = False
        Me.btnVision.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnVision.Name = "btnVision"
        Me.btnVision.Size = New System.Drawing.Size(23, 22)
        Me.btnVision.Text = "ToolStripButton5"
        Me.btnVision.Visible = False
        '
        'btnRelay
        '
        Me.btnRelay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRelay.Enabled = False
        Me.btnRelay.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRelay.Name = "btnRelay"
        Me.btnRelay.Size = New System.Drawing.Size(23, 22)
        Me.btnRelay.Text = "ToolStripButton6"
        '
        'btnRelayExtension
        '
        Me.btnRelayExtension.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRelayExtension.Enabled = False
        Me.btnRelayExtension.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRelayExtension.Name = "btnRelayExtension"
        Me.btnRelayExtension.Size = New System.Drawing.Size(23, 22)
        Me.btnRelayExtension.Text = "ToolStripButton3"
        Me.btnRelayExtension.Visible = False
        '
        'btnAlarm
        '
        Me.btnAlarm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAlarm.Enabled = False
        Me.btnAlarm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAlarm.Name = "btnAlarm"
        Me.btnAlarm.Size = New System.Drawing.Size(23, 22)
        Me.btnAlarm.Text = "ToolStripButton7"
        '
        'btnHotKeys
        '
        Me.btnHotKeys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnHotKeys.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HotKey0, Me.HotKey1, Me.HotKey2, Me.HotKey3, Me.HotKey4, Me.HotKey5, Me.HotKey6, Me.HotKey7, Me.HotKey8, Me.HotKey9, Me.HotKey10, Me.HotKey11, Me.HotKey12, Me.HotKey13, Me.HotKey14, Me.HotKey15})
        Me.btnHotKeys.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHotKeys.Name = "btnHotKeys"
        Me.btnHotKeys.Size = New System.Drawing.Size(13, 22)
        Me.btnHotKeys.Text = "ToolStripButton8"
        Me.btnHotKeys.Visible = False
        '
        'HotKey0
        '
        Me.HotKey0.Name = "HotKey0"
        Me.HotKey0.Size = New System.Drawing.Size(192, 22)
        Me.HotKey0.Text = "curve status"
        '
        'HotKey1
        '
        Me.HotKey1.Name = "HotKey1"
        Me.HotKey1.Size = New System.Drawing.Size(192, 22)
        Me.HotKey1.Text = "curtain position"
        '
        'HotKey2
        '
        Me.HotKey2.Name = "HotKey2"
        Me.HotKey2.Size = New System.Drawing.Size(192, 22)
        Me.HotKey2.Text = "temperature and humidity"
        '
        'HotKey3
        '
        Me.HotKey3.Name = "HotKey3"
        Me.HotKey3.Size = New System.Drawing.Size(192, 22)
        Me.HotKey3.Text = "egg room status"
        '
        'HotKey4
        '
        Me.HotKey4.Name = "HotKey4"
        Me.HotKey4.Size = New System.Drawing.Size(192, 22)
        Me.HotKey4.Text = "bird scales"
        '
        'HotKey5
        '
        Me.HotKey5.Name = "HotKey5"
        Me.HotKey5.Size = New System.Drawing.Size(192, 22)
        Me.HotKey5.Text = "light status"
        '
        'HotKey6
        '
        Me.HotKey6.Name = "HotKey6"
        Me.HotKey6.Size = New System.Drawing.Size(192, 22)
        Me.HotKey6.Text = "feed line status"
        '
        'HotKey7
        '
        Me.HotKey7.Name = "HotKey7"
        Me.HotKey7.Size = New System.Drawing.Size(192, 22)
        Me.HotKey7.Text = "aaaa"
        '
        'HotKey8
        '
        Me.HotKey8.Name = "HotKey8"
        Me.HotKey8.Size = New System.Drawing.Size(192, 22)
        Me.HotKey8.Text = "bbbb"
        '
        'HotKey9
        '
        Me.HotKey9.Name = "HotKey9"
        Me.HotKey9.Size = New System.Drawing.Size(192, 22)
        Me.HotKey9.Text = "jhjhjh"
        '
        'HotKey10
        '
        Me.HotKey10.Name = "HotKey10"
        Me.HotKey10.Size = New System.Drawing.Size(192, 22)
        Me.HotKey10.Text = "errererrr"
        '
        'HotKey11
        '
        Me.HotKey11.Name = "HotKey11"
        Me.HotKey11.Size = New System.Drawing.Size(192, 22)
        Me.HotKey11.Text = "xxxxxx"
        '
        'HotKey12
        '
        Me.HotKey12.Name = "HotKey12"
        Me.HotKey12.Size = New System.Drawing.Size(192, 22)
        Me.HotKey12.Text = "zzzzzzzz"
        '
        'HotKey13
        '
        Me.HotKey13.Name = "HotKey13"
        Me.HotKey13.Size = New System.Drawing.Size(192, 22)
        Me.HotKey13.Text = "cccccc"
        '
        'HotKey14
        '
        Me.HotKey14.Name = "HotKey14"
        Me.HotKey14.Size = New System.Drawing.Size(192, 22)
        Me.HotKey14.Text = "bbbbbbbb"
        '
        'HotKey15
        '
        Me.HotKey15.Name = "HotKey15"
        Me.HotKey15.Size = New System.Drawing.Size(192, 22)
        Me.HotKey15.Text = "aaaaaaaa"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'btnSet
        '
        Me.btnSet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSet.Enabled = False
        Me.btnSet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Size = New System.Drawing.Size(23, 22)
        Me.btnSet.Text = "ToolStripButton9"
        '
        'btnGraph
        '
        Me.btnGraph.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnGraph.Enabled = False
        Me.btnGraph.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGraph.Name = "btnGraph"
        Me.btnGraph.Size = New System.Drawing.Size(23, 22)
        Me.btnGraph.Text = "ToolStripButton10"
        Me.btnGraph.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPrint.Enabled = False
        Me.btnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(23, 22)
        Me.btnPrint.Text = "ToolStripButton11"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'btnCollect
        '
        Me.btnCollect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCollect.Enabled = False
        Me.btnCollect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCollect.Name = "btnCollect"
        Me.btnCollect.Size = New System.Drawing.Size(23, 22)
        Me.btnCollect.Text = "ToolStripButton12"
        '
        'btnHistoryBrowse
        '
        Me.btnHistoryBrowse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnHistoryBrowse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHistoryBrowse.Name = "btnHistoryBrowse"
        Me.btnHistoryBrowse.Size = New System.Drawing.Size(23, 22)
        Me.btnHistoryBrowse.Text = "ToolStripButton13"
        '
        'btnCollectErrors
        '
        Me.btnCollectErrors.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCollectErrors.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCollectErrors.Name = "btnCollectErrors"
        Me.btnCollectErrors.Size = New System.Drawing.Size(23, 22)
        Me.btnCollectErrors.Text = "ToolStripButton3"
        Me.btnCollectErrors.Visible = False
        '
        'btnUploadSettings
        '
        Me.btnUploadSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnUploadSettings.Enabled = False
        Me.btnUploadSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnUploadSettings.Name = "btnUploadSettings"
        Me.btnUploadSettings.Size = New System.Drawing.Size(23, 22)
        Me.btnUploadSettings.Text = "ToolStripButton14"
        Me.btnUploadSettings.Visible = False
        '
        'btnDownloadSettings
        '
        Me.btnDownloadSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDownloadSettings.Enabled = False
        Me.btnDownloadSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDownloadSettings.Name = "btnDownloadSettings"
        Me.btnDownloadSettings.Size = New System.Drawing.Size(23, 22)
        Me.btnDownloadSettings.Text = "ToolStripButton15"
        Me.btnDownloadSettings.Visible = False
        '
        'btnSendTo
        '
        Me.btnSendTo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSendTo.Enabled = False
        Me.btnSendTo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSendTo.Name = "btnSendTo"
        Me.btnSendTo.Size = New System.Drawing.Size(23, 22)
        Me.btnSendTo.Text = "ToolStripButton16"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'btnModem
        '
        Me.btnModem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnModem.Enabled = False
        Me.btnModem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnModem.Name = "btnModem"
        Me.btnModem.Size = New System.Drawing.Size(23, 22)
        Me.btnModem.Text = "ToolStripButton18"
        '
        'btnInternet
        '
        Me.btnInternet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnInternet.Enabled = False
        Me.btnInternet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnInternet.Name = "btnInternet"
        Me.btnInternet.Size = New System.Drawing.Size(23, 22)
        Me.btnInternet.Text = "ToolStripButton3"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'btnHelp
        '
        Me.btnHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnHelp.Enabled = False
        Me.btnHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(23, 22)
        Me.btnHelp.Text = "ToolStripButton19"
        '
        'btnExit
        '
        Me.btnExit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnExit.Enabled = False
        Me.btnExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(23, 22)
        Me.btnExit.Text = "ToolStripButton20"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripMsg
        '
        Me.ToolStripMsg.AutoSize = False
        Me.ToolStripMsg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolStripMsg.Name = "ToolStripMsg"
        Me.ToolStripMsg.ReadOnly = True
        Me.ToolStripMsg.Size = New System.Drawing.Size(300, 23)
        Me.ToolStripMsg.Visible = False
        '
        'btnTwitter
        '
        Me.btnTwitter.Name = "btnTwitter"
        Me.btnTwitter.Size = New System.Drawing.Size(23, 23)
        '
        'MainScreenPanel
        '
        Me.MainScreenPanel.BackColor = System.Drawing.Color.LightGray
        Me.MainScreenPanel.Controls.Add(Me.grdMainShow)
        Me.MainScreenPanel.Controls.Add(Me.TabMainScreen)
        Me.MainScreenPanel.Location = New System.Drawing.Point(592, 94)
        Me.MainScreenPanel.Name = "MainScreenPanel"
        Me.MainScreenPanel.Size = New System.Drawing.Size(301, 291)
        Me.MainScreenPanel.TabIndex = 59
        Me.MainScreenPanel.Visible = False
        '
        'grdMainShow
        '
        Me.grdMainShow.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdMainShow.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdMainShow.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdMainShow.DefaultCellStyle = DataGridViewCellStyle10
        Me.grdMainShow.EnableHeadersVisualStyles = False
        Me.grdMainShow.Location = New System.Drawing.Point(96, 183)
        Me.grdMainShow.Name = "grdMainShow"
        Me.grdMainShow.Size = New System.Drawing.Size(85, 68)
        Me.grdMainShow.TabIndex = 4
        '
        'TabMainScreen
        '
        Me.TabMainScreen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TabMainScreen.ItemSize = New System.Drawing.Size(0, 25)
        Me.TabMainScreen.Location = New System.Drawing.Point(36, 32)
        Me.TabMainScreen.Name = "TabMainScreen"
        Me.TabMainScreen.Padding = New System.Drawing.Point(10, 3)
        Me.TabMainScreen.SelectedIndex = 0
        Me.TabMainScreen.Size = New System.Drawing.Size(262, 117)
        Me.TabMainScreen.TabIndex = 3
        '
        'SettingTablesScreenPanel
        '
        Me.SettingTablesScreenPanel.Controls.Add(Me.lblUpperInfo)
        Me.SettingTablesScreenPanel.Controls.Add(Me.lblSettingGridHeader)
        Me.SettingTablesScreenPanel.Controls.Add(Me.dogGrid)
        Me.SettingTablesScreenPanel.Controls.Add(Me.doggrid2)
        Me.SettingTablesScreenPanel.Controls.Add(Me.cmdSend)
        Me.SettingTablesScreenPanel.Controls.Add(Me.MonthCalendar1)
        Me.SettingTablesScreenPanel.Controls.Add(Me.HousesSettingTablesTabs)
        Me.SettingTablesScreenPanel.Controls.Add(Me.PanelTablesMenu)
        Me.SettingTablesScreenPanel.Location = New System.Drawing.Point(41, 76)
        Me.SettingTablesScreenPanel.Name = "SettingTablesScreenPanel"
        Me.SettingTablesScreenPanel.Size = New System.Drawing.Size(523, 320)
        Me.SettingTablesScreenPanel.TabIndex = 60
        Me.SettingTablesScreenPanel.Visible = False
        '
        'lblUpperInfo
        '
        Me.lblUpperInfo.AutoEllipsis = True
        Me.lblUpperInfo.BackColor = System.Drawing.Color.White
        Me.lblUpperInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUpperInfo.Location = New System.Drawing.Point(250, 162)
        Me.lblUpperInfo.Name = "lblUpperInfo"
        Me.lblUpperInfo.Size = New System.Drawing.Size(39, 30)
        Me.lblUpperInfo.TabIndex = 78
        Me.lblUpperInfo.Text = "Label2"
        Me.lblUpperInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblUpperInfo.Visible = False
        '
        'lblSettingGridHeader
        '
        Me.lblSettingGridHeader.AutoSize = True
        Me.lblSettingGridHeader.Location = New System.Drawing.Point(242, 154)
        Me.lblSettingGridHeader.Name = "lblSettingGridHeader"
        Me.lblSettingGridHeader.Size = New System.Drawing.Size(39, 13)
        Me.lblSettingGridHeader.TabIndex = 77
        Me.lblSettingGridHeader.Text = "Label1"
        Me.lblSettingGridHeader.Visible = False
        '
        'dogGrid
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dogGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dogGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dogGrid.DefaultCellStyle = DataGridViewCellStyle3
        Me.dogGrid.EnableHeadersVisualStyles = False
        Me.dogGrid.Location = New System.Drawing.Point(205, 130)
        Me.dogGrid.Name = "dogGrid"
        Me.dogGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dogGrid.Size = New System.Drawing.Size(128, 77)
        Me.dogGrid.StandardTab = True
        Me.dogGrid.TabIndex = 76
        Me.dogGrid.Visible = False
        '
        'doggrid2
        '
        Me.doggrid2.AllowUserToAddRows = False
        Me.doggrid2.AllowUserToDeleteRows = False
        Me.doggrid2.AllowUserToResizeColumns = False
        Me.doggrid2.AllowUserToResizeRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.doggrid2.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.doggrid2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.doggrid2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.doggrid2.ColumnHeadersVisible = False
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.doggrid2.DefaultCellStyle = DataGridViewCellStyle6
        Me.doggrid2.Enabled = False
        Me.doggrid2.EnableHeadersVisualStyles = False
        Me.doggrid2.Location = New System.Drawing.Point(197, 122)
        Me.doggrid2.Name = "doggrid2"
        Me.doggrid2.RowHeadersVisible = False
        Me.doggrid2.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.doggrid2.Size = New System.Drawing.Size(128, 77)
        Me.doggrid2.TabIndex = 75
        Me.doggrid2.Visible = False
        '
        'cmdSend
        '
        Me.cmdSend.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cmdSend.Location = New System.Drawing.Point(213, 144)
        Me.cmdSend.Name = "cmdSend"
        Me.cmdSend.Size = New System.Drawing.Size(96, 32)
        Me.cmdSend.TabIndex = 74
        Me.cmdSend.Text = "Send"
        Me.cmdSend.UseVisualStyleBackColor = True
        Me.cmdSend.Visible = False
        '
        'MonthCalendar1
        '
        Me.MonthCalendar1.BackColor = System.Drawing.Color.SeaShell
        Me.MonthCalendar1.CausesValidation = False
        Me.MonthCalendar1.Location = New System.Drawing.Point(183, 83)
        Me.MonthCalendar1.Name = "MonthCalendar1"
        Me.MonthCalendar1.TabIndex = 73
        Me.MonthCalendar1.Visible = False
        '
        'HousesSettingTablesTabs
        '
        Me.HousesSettingTablesTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HousesSettingTablesTabs.Location = New System.Drawing.Point(206, 0)
        Me.HousesSettingTablesTabs.Name = "HousesSettingTablesTabs"
        Me.HousesSettingTablesTabs.SelectedIndex = 0
        Me.HousesSettingTablesTabs.Size = New System.Drawing.Size(317, 320)
        Me.HousesSettingTablesTabs.TabIndex = 67
        '
        'PanelTablesMenu
        '
        Me.PanelTablesMenu.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelTablesMenu.Location = New System.Drawing.Point(0, 0)
        Me.PanelTablesMenu.Name = "PanelTablesMenu"
        Me.PanelTablesMenu.Size = New System.Drawing.Size(206, 320)
        Me.PanelTablesMenu.TabIndex = 66
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 23)
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 23)
        '
        'ImgListMainMenu
        '
        Me.ImgListMainMenu.ImageStream = CType(resources.GetObject("ImgListMainMenu.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgListMainMenu.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgListMainMenu.Images.SetKeyName(0, "MainScreen.gif")
        Me.ImgListMainMenu.Images.SetKeyName(1, "settings.ico")
        Me.ImgListMainMenu.Images.SetKeyName(2, "vision.ico")
        Me.ImgListMainMenu.Images.SetKeyName(3, "relay.gif")
        Me.ImgListMainMenu.Images.SetKeyName(4, "PP_Menu_6_1.ico")
        Me.ImgListMainMenu.Images.SetKeyName(5, "alarm3.ico")
        Me.ImgListMainMenu.Images.SetKeyName(6, "Project7.ico")
        Me.ImgListMainMenu.Images.SetKeyName(7, "Project8657_4.ico")
        Me.ImgListMainMenu.Images.SetKeyName(8, "Project3W1.ico")
        Me.ImgListMainMenu.Images.SetKeyName(9, "print.gif")
        Me.ImgListMainMenu.Images.SetKeyName(10, "collect.ico")
        Me.ImgListMainMenu.Images.SetKeyName(11, "cabview_dll_Ico5_ico_Ico3.ico")
        Me.ImgListMainMenu.Images.SetKeyName(12, "doc1.ico")
        Me.ImgListMainMenu.Images.SetKeyName(13, "FauxS-14_3.ico")
        Me.ImgListMainMenu.Images.SetKeyName(14, "Project209_2.ico")
        Me.ImgListMainMenu.Images.SetKeyName(15, "Project15.ico")
        Me.ImgListMainMenu.Images.SetKeyName(16, "Scan.gif")
        Me.ImgListMainMenu.Images.SetKeyName(17, "modem.gif")
        Me.ImgListMainMenu.Images.SetKeyName(18, "internet.ico")
        Me.ImgListMainMenu.Images.SetKeyName(19, "help.ico")
        Me.ImgListMainMenu.Images.SetKeyName(20, "exit.ico")
        Me.ImgListMainMenu.Images.SetKeyName(21, "CommNet Icon.ico")
        Me.ImgListMainMenu.Images.SetKeyName(22, "Earth Upload (1).png")
        Me.ImgListMainMenu.Images.SetKeyName(23, "Location FTP (1).png")
        Me.ImgListMainMenu.Images.SetKeyName(24, "email.ico")
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Orchid
        Me.Label8.Location = New System.Drawing.Point(94, 28)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Tunnel Level"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(35, 28)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Rotate"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(190, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Cycle"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(94, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Continuous"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(33, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "None"
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(72, 25)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox5.TabIndex = 0
        Me.PictureBox5.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(13, 24)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(16, 17)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox4.TabIndex = 0
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(168, 3)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox3.TabIndex = 0
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(72, 3)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(13, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ImgListMenuStrip
        '
        Me.ImgListMenuStrip.ImageStream = CType(resources.GetObject("ImgListMenuStrip.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgListMenuStrip.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgListMenuStrip.Images.SetKeyName(0, "siren activation.ico")
        Me.ImgListMenuStrip.Images.SetKeyName(1, "font.ico")
        Me.ImgListMenuStrip.Images.SetKeyName(2, "customize main screen.ico")
        Me.ImgListMenuStrip.Images.SetKeyName(3, "Network Setup 16 16.ico")
        Me.ImgListMenuStrip.Images.SetKeyName(4, "language.ico")
        Me.ImgListMenuStrip.Images.SetKeyName(5, "Project10.ico")
        Me.ImgListMenuStrip.Images.SetKeyName(6, "Farm Name.ico")
        Me.ImgListMenuStrip.Images.SetKeyName(7, "com.ico")
        Me.ImgListMenuStrip.Images.SetKeyName(8, "vision.ico")
        Me.ImgListMenuStrip.Images.SetKeyName(9, "doc1.ico")
        Me.ImgListMenuStrip.Images.SetKeyName(10, "favicon5.ico")
        Me.ImgListMenuStrip.Images.SetKeyName(11, "Collect 16 16.ico")
        Me.ImgListMenuStrip.Images.SetKeyName(12, "Logs.ico")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 44
        Me.Label3.Text = "Label3"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(73, 5)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(52, 21)
        Me.ComboBox1.TabIndex = 43
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.Label14)
        Me.Panel3.Controls.Add(Me.ComboBox2)
        Me.Panel3.Location = New System.Drawing.Point(253, 256)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(132, 33)
        Me.Panel3.TabIndex = 80
        Me.Panel3.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(45, 13)
        Me.Label14.TabIndex = 44
        Me.Label14.Text = "Label14"
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(73, 5)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(52, 21)
        Me.ComboBox2.TabIndex = 43
        '
        'pnlVentsInfo
        '
        Me.pnlVentsInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlVentsInfo.Controls.Add(Me.lblInfo)
        Me.pnlVentsInfo.Controls.Add(Me.lblCapacityUnit)
        Me.pnlVentsInfo.Controls.Add(Me.lblNatural)
        Me.pnlVentsInfo.Controls.Add(Me.picNatural)
        Me.pnlVentsInfo.Controls.Add(Me.lblTunnel)
        Me.pnlVentsInfo.Controls.Add(Me.lblCycleRotate)
        Me.pnlVentsInfo.Controls.Add(Me.lblCycle)
        Me.pnlVentsInfo.Controls.Add(Me.lblCycleContinue)
        Me.pnlVentsInfo.Controls.Add(Me.lblCycleNone)
        Me.pnlVentsInfo.Controls.Add(Me.picTunnel)
        Me.pnlVentsInfo.Controls.Add(Me.picCycleRotate)
        Me.pnlVentsInfo.Controls.Add(Me.picCycle)
        Me.pnlVentsInfo.Controls.Add(Me.picCycleContinue)
        Me.pnlVentsInfo.Controls.Add(Me.picCycleNone)
        Me.pnlVentsInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.pnlVentsInfo.Location = New System.Drawing.Point(89, 273)
        Me.pnlVentsInfo.Name = "pnlVentsInfo"
        Me.pnlVentsInfo.Size = New System.Drawing.Size(618, 35)
        Me.pnlVentsInfo.TabIndex = 81
        Me.pnlVentsInfo.Visible = False
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(383, 2)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(39, 13)
        Me.lblInfo.TabIndex = 7
        Me.lblInfo.Text = "INFO"
        Me.lblInfo.Visible = False
        '
        'lblCapacityUnit
        '
        Me.lblCapacityUnit.Location = New System.Drawing.Point(411, 9)
        Me.lblCapacityUnit.Name = "lblCapacityUnit"
        Me.lblCapacityUnit.Size = New System.Drawing.Size(67, 13)
        Me.lblCapacityUnit.TabIndex = 6
        Me.lblCapacityUnit.Text = "CapacityUnit"
        Me.lblCapacityUnit.Visible = False
        '
        'lblNatural
        '
        Me.lblNatural.Location = New System.Drawing.Point(522, 9)
        Me.lblNatural.Name = "lblNatural"
        Me.lblNatural.Size = New System.Drawing.Size(70, 13)
        Me.lblNatural.TabIndex = 5
        Me.lblNatural.Text = "Natural Level"
        Me.lblNatural.Visible = False
        '
        'picNatural
        '
        Me.picNatural.BackColor = System.Drawing.Color.LightGreen
        Me.picNatural.Location = New System.Drawing.Point(498, 7)
        Me.picNatural.Name = "picNatural"
        Me.picNatural.Size = New System.Drawing.Size(19, 20)
        Me.picNatural.TabIndex = 4
        Me.picNatural.Visible = False
        '
        'lblTunnel
        '
        Me.lblTunnel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblTunnel.ForeColor = System.Drawing.Color.LightSalmon
        Me.lblTunnel.Location = New System.Drawing.Point(296, 9)
        Me.lblTunnel.Name = "lblTunnel"
        Me.lblTunnel.Size = New System.Drawing.Size(81, 13)
        Me.lblTunnel.TabIndex = 1
        Me.lblTunnel.Text = "Tunnel Level"
        '
        'lblCycleRotate
        '
        Me.lblCycleRotate.Location = New System.Drawing.Point(234, 9)
        Me.lblCycleRotate.Name = "lblCycleRotate"
        Me.lblCycleRotate.Size = New System.Drawing.Size(39, 13)
        Me.lblCycleRotate.TabIndex = 1
        Me.lblCycleRotate.Text = "Rotate"
        '
        'lblCycle
        '
        Me.lblCycle.Location = New System.Drawing.Point(177, 9)
        Me.lblCycle.Name = "lblCycle"
        Me.lblCycle.Size = New System.Drawing.Size(33, 13)
        Me.lblCycle.TabIndex = 1
        Me.lblCycle.Text = "Cycle"
        '
        'lblCycleContinue
        '
        Me.lblCycleContinue.Location = New System.Drawing.Point(89, 9)
        Me.lblCycleContinue.Name = "lblCycleContinue"
        Me.lblCycleContinue.Size = New System.Drawing.Size(60, 13)
        Me.lblCycleContinue.TabIndex = 1
        Me.lblCycleContinue.Text = "Continuous"
        '
        'lblCycleNone
        '
        Me.lblCycleNone.Location = New System.Drawing.Point(27, 9)
        Me.lblCycleNone.Name = "lblCycleNone"
        Me.lblCycleNone.Size = New System.Drawing.Size(33, 13)
        Me.lblCycleNone.TabIndex = 1
        Me.lblCycleNone.Text = "None"
        '
        'picTunnel
        '
        Me.picTunnel.Location = New System.Drawing.Point(274, 7)
        Me.picTunnel.Name = "picTunnel"
        Me.picTunnel.Size = New System.Drawing.Size(16, 16)
        Me.picTunnel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picTunnel.TabIndex = 0
        Me.picTunnel.TabStop = False
        '
        'picCycleRotate
        '
        Me.picCycleRotate.Location = New System.Drawing.Point(212, 7)
        Me.picCycleRotate.Name = "picCycleRotate"
        Me.picCycleRotate.Size = New System.Drawing.Size(16, 17)
        Me.picCycleRotate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCycleRotate.TabIndex = 0
        Me.picCycleRotate.TabStop = False
        '
        'picCycle
        '
        Me.picCycle.Location = New System.Drawing.Point(155, 7)
        Me.picCycle.Name = "picCycle"
        Me.picCycle.Size = New System.Drawing.Size(16, 16)
        Me.picCycle.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCycle.TabIndex = 0
        Me.picCycle.TabStop = False
        '
        'picCycleContinue
        '
        Me.picCycleContinue.Location = New System.Drawing.Point(67, 7)
        Me.picCycleContinue.Name = "picCycleContinue"
        Me.picCycleContinue.Size = New System.Drawing.Size(16, 16)
        Me.picCycleContinue.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCycleContinue.TabIndex = 0
        Me.picCycleContinue.TabStop = False
        '
        'picCycleNone
        '
        Me.picCycleNone.Location = New System.Drawing.Point(10, 7)
        Me.picCycleNone.Name = "picCycleNone"
        Me.picCycleNone.Size = New System.Drawing.Size(16, 16)
        Me.picCycleNone.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCycleNone.TabIndex = 0
        Me.picCycleNone.TabStop = False
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem1, Me.OpenToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(101, 48)
        '
        'ExitToolStripMenuItem1
        '
        Me.ExitToolStripMenuItem1.Name = "ExitToolStripMenuItem1"
        Me.ExitToolStripMenuItem1.Size = New System.Drawing.Size(100, 22)
        Me.ExitToolStripMenuItem1.Text = "Exit"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'Panel4
        '
        Me.Panel4.Location = New System.Drawing.Point(210, 115)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(50, 39)
        Me.Panel4.TabIndex = 83
        Me.Panel4.Visible = False
        '
        'Transmit_Timer
        '
        Me.Transmit_Timer.Interval = 1000
        '
        'ImageListTablesMenu
        '
        Me.ImageListTablesMenu.ImageStream = CType(resources.GetObject("ImageListTablesMenu.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTablesMenu.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListTablesMenu.Images.SetKeyName(0, "")
        Me.ImageListTablesMenu.Images.SetKeyName(1, "")
        Me.ImageListTablesMenu.Images.SetKeyName(2, "")
        Me.ImageListTablesMenu.Images.SetKeyName(3, "")
        Me.ImageListTablesMenu.Images.SetKeyName(4, "")
        Me.ImageListTablesMenu.Images.SetKeyName(5, "")
        Me.ImageListTablesMenu.Images.SetKeyName(6, "")
        Me.ImageListTablesMenu.Images.SetKeyName(7, "")
        Me.ImageListTablesMenu.Images.SetKeyName(8, "")
        Me.ImageListTablesMenu.Images.SetKeyName(9, "")
        Me.ImageListTablesMenu.Images.SetKeyName(10, "")
        Me.ImageListTablesMenu.Images.SetKeyName(11, "")
        Me.ImageListTablesMenu.Images.SetKeyName(12, "")
        Me.ImageListTablesMenu.Images.SetKeyName(13, "")
        Me.ImageListTablesMenu.Images.SetKeyName(14, "")
        Me.ImageListTablesMenu.Images.SetKeyName(15, "")
        Me.ImageListTablesMenu.Images.SetKeyName(16, "")
        Me.ImageListTablesMenu.Images.SetKeyName(17, "")
        Me.ImageListTablesMenu.Images.SetKeyName(18, "")
        Me.ImageListTablesMenu.Images.SetKeyName(19, "")
        Me.ImageListTablesMenu.Images.SetKeyName(20, "")
        Me.ImageListTablesMenu.Images.SetKeyName(21, "")
        Me.ImageListTablesMenu.Images.SetKeyName(22, "")
        Me.ImageListTablesMenu.Images.SetKeyName(23, "")
        Me.ImageListTablesMenu.Images.SetKeyName(24, "")
        Me.ImageListTablesMenu.Images.SetKeyName(25, "")
        Me.ImageListTablesMenu.Images.SetKeyName(26, "")
        Me.ImageListTablesMenu.Images.SetKeyName(27, "")
        Me.ImageListTablesMenu.Images.SetKeyName(28, "")
        Me.ImageListTablesMenu.Images.SetKeyName(29, "")
        Me.ImageListTablesMenu.Images.SetKeyName(30, "")
        Me.ImageListTablesMenu.Images.SetKeyName(31, "")
        Me.ImageListTablesMenu.Images.SetKeyName(32, "")
        Me.ImageListTablesMenu.Images.SetKeyName(33, "")
        Me.ImageListTablesMenu.Images.SetKeyName(34, "")
        Me.ImageListTablesMenu.Images.SetKeyName(35, "")
        Me.ImageListTablesMenu.Images.SetKeyName(36, "")
        Me.ImageListTablesMenu.Images.SetKeyName(37, "")
        Me.ImageListTablesMenu.Images.SetKeyName(38, "")
        Me.ImageListTablesMenu.Images.SetKeyName(39, "")
        Me.ImageListTablesMenu.Images.SetKeyName(40, "")
        Me.ImageListTablesMenu.Images.SetKeyName(41, "")
        Me.ImageListTablesMenu.Images.SetKeyName(42, "")
        Me.ImageListTablesMenu.Images.SetKeyName(43, "")
        Me.ImageListTablesMenu.Images.SetKeyName(44, "")
        Me.ImageListTablesMenu.Images.SetKeyName(45, "")
        Me.ImageListTablesMenu.Images.SetKeyName(46, "")
        Me.ImageListTablesMenu.Images.SetKeyName(47, "")
        Me.ImageListTablesMenu.Images.SetKeyName(48, "")
        Me.ImageListTablesMenu.Images.SetKeyName(49, "")
        Me.ImageListTablesMenu.Images.SetKeyName(50, "")
        Me.ImageListTablesMenu.Images.SetKeyName(51, "")
        Me.ImageListTablesMenu.Images.SetKeyName(52, "")
        Me.ImageListTablesMenu.Images.SetKeyName(53, "")
        Me.ImageListTablesMenu.Images.SetKeyName(54, "")
        Me.ImageListTablesMenu.Images.SetKeyName(55, "")
        Me.ImageListTablesMenu.Images.SetKeyName(56, "")
        Me.ImageListTablesMenu.Images.SetKeyName(57, "")
        Me.ImageListTablesMenu.Images.SetKeyName(58, "")
        Me.ImageListTablesMenu.Images.SetKeyName(59, "")
        Me.ImageListTablesMenu.Images.SetKeyName(60, "")
        Me.ImageListTablesMenu.Images.SetKeyName(61, "")
        Me.ImageListTablesMenu.Images.SetKeyName(62, "")
        Me.ImageListTablesMenu.Images.SetKeyName(63, "")
        Me.ImageListTablesMenu.Images.SetKeyName(64, "")
        Me.ImageListTablesMenu.Images.SetKeyName(65, "")
        Me.ImageListTablesMenu.Images.SetKeyName(66, "")
        Me.ImageListTablesMenu.Images.SetKeyName(67, "")
        Me.ImageListTablesMenu.Images.SetKeyName(68, "")
        Me.ImageListTablesMenu.Images.SetKeyName(69, "")
        Me.ImageListTablesMenu.Images.SetKeyName(70, "")
        Me.ImageListTablesMenu.Images.SetKeyName(71, "")
        Me.ImageListTablesMenu.Images.SetKeyName(72, "")
        Me.ImageListTablesMenu.Images.SetKeyName(73, "")
        Me.ImageListTablesMenu.Images.SetKeyName(74, "")
        Me.ImageListTablesMenu.Images.SetKeyName(75, "")
        Me.ImageListTablesMenu.Images.SetKeyName(76, "")
        Me.ImageListTablesMenu.Images.SetKeyName(77, "")
        '
        'ilVentLevels
        '
        Me.ilVentLevels.ImageStream = CType(resources.GetObject("ilVentLevels.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilVentLevels.TransparentColor = System.Drawing.Color.Transparent
        Me.ilVentLevels.Images.SetKeyName(0, "Vent1.bmp")
        Me.ilVentLevels.Images.SetKeyName(1, "Vent2.bmp")
        Me.ilVentLevels.Images.SetKeyName(2, "Vent3.bmp")
        Me.ilVentLevels.Images.SetKeyName(3, "Vent4.bmp")
        Me.ilVentLevels.Images.SetKeyName(4, "newTunnel.bmp")
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(277, 31)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(70, 13)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "Natural Level"
        Me.Label15.Visible = False
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.LightGreen
        Me.Label16.Location = New System.Drawing.Point(252, 28)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(19, 20)
        Me.Label16.TabIndex = 4
        Me.Label16.Visible = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label17.Location = New System.Drawing.Point(10, 48)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(76, 13)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "Chill Range:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label18.Location = New System.Drawing.Point(10, 28)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(79, 13)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Air Capacity:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.ForeColor = System.Drawing.Color.Orchid
        Me.Label19.Location = New System.Drawing.Point(358, 6)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(69, 13)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Tunnel Level"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(275, 6)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(39, 13)
        Me.Label20.TabIndex = 1
        Me.Label20.Text = "Rotate"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(182, 6)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(33, 13)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Cycle"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(94, 6)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(60, 13)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = "Continuous"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(33, 6)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(33, 13)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "None"
        '
        'PictureBox6
        '
        Me.PictureBox6.Location = New System.Drawing.Point(336, 3)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox6.TabIndex = 0
        Me.PictureBox6.TabStop = False
        '
        'PictureBox7
        '
        Me.PictureBox7.Location = New System.Drawing.Point(253, 2)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(16, 17)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox7.TabIndex = 0
        Me.PictureBox7.TabStop = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Location = New System.Drawing.Point(160, 3)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox8.TabIndex = 0
        Me.PictureBox8.TabStop = False
        '
        'PictureBox9
        '
        Me.PictureBox9.Location = New System.Drawing.Point(72, 3)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox9.TabIndex = 0
        Me.PictureBox9.TabStop = False
        '
        'PictureBox10
        '
        Me.PictureBox10.Location = New System.Drawing.Point(13, 3)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox10.TabIndex = 0
        Me.PictureBox10.TabStop = False
        '
        'ImgListButtons
        '
        Me.ImgListButtons.ImageStream = CType(resources.GetObject("ImgListButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgListButtons.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgListButtons.Images.SetKeyName(0, "untitled.bmp")
        Me.ImgListButtons.Images.SetKeyName(1, "untitled2.bmp")
        Me.ImgListButtons.Images.SetKeyName(2, "KeyboardImage1.png")
        Me.ImgListButtons.Images.SetKeyName(3, "KeyboardImage2.png")
        '
        'ImgListLight
        '
        Me.ImgListLight.ImageStream = CType(resources.GetObject("ImgListLight.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgListLight.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgListLight.Images.SetKeyName(0, "Relay Off.ico")
        Me.ImgListLight.Images.SetKeyName(1, "Relay On.ico")
        '
        'ImgListRelay
        '
        Me.ImgListRelay.ImageStream = CType(resources.GetObject("ImgListRelay.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgListRelay.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgListRelay.Images.SetKeyName(0, "SwitchOn.jpg")
        Me.ImgListRelay.Images.SetKeyName(1, "SwitchOff.jpg")
        Me.ImgListRelay.Images.SetKeyName(2, "SwitchAuto.jpg")
        '
        'mfrmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.ClientSize = New System.Drawing.Size(922, 436)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.pnlVentsInfo)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.SettingTablesScreenPanel)
        Me.Controls.Add(Me.MainScreenPanel)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(11, 56)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "mfrmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarHiddenCols, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MainScreenPanel.ResumeLayout(False)
        CType(Me.grdMainShow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SettingTablesScreenPanel.ResumeLayout(False)
        Me.SettingTablesScreenPanel.PerformLayout()
        CType(Me.dogGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.doggrid2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnlVentsInfo.ResumeLayout(False)
        Me.pnlVentsInfo.PerformLayout()
        CType(Me.picTunnel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCycleRotate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCycle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCycleContinue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCycleNone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
