<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewHistoryBrowser
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewHistoryBrowser))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripbtnOpen = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripbtnGraph = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripbtnPrint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripbtnExit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripbtnExcel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDropDownBtnExportTableToFile = New System.Windows.Forms.ToolStripDropDownButton()
        Me.CSVFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripBtnOpenCollectFolder = New System.Windows.Forms.ToolStripButton()
        Me.imglstToolStrip = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lstTables = New System.Windows.Forms.ListView()
        Me.imglstTables = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelInfo = New System.Windows.Forms.Panel()
        Me.txtFarmName = New System.Windows.Forms.TextBox()
        Me.lblFarmName = New System.Windows.Forms.Label()
        Me.tabBarns = New System.Windows.Forms.TabControl()
        Me.fdOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.grid = New System.Windows.Forms.DataGridView()
        Me.gridCaption = New System.Windows.Forms.Label()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PanelInfo.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripbtnOpen, Me.ToolStripSeparator1, Me.ToolStripbtnGraph, Me.ToolStripSeparator2, Me.ToolStripbtnPrint, Me.ToolStripSeparator3, Me.ToolStripbtnExit, Me.ToolStripSeparator4, Me.ToolStripbtnExcel, Me.ToolStripDropDownBtnExportTableToFile, Me.ToolStripBtnOpenCollectFolder})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(781, 39)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripbtnOpen
        '
        Me.ToolStripbtnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripbtnOpen.Image = CType(resources.GetObject("ToolStripbtnOpen.Image"), System.Drawing.Image)
        Me.ToolStripbtnOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripbtnOpen.Name = "ToolStripbtnOpen"
        Me.ToolStripbtnOpen.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripbtnOpen.Text = "Open"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripbtnGraph
        '
        Me.ToolStripbtnGraph.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripbtnGraph.Image = CType(resources.GetObject("ToolStripbtnGraph.Image"), System.Drawing.Image)
        Me.ToolStripbtnGraph.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripbtnGraph.Name = "ToolStripbtnGraph"
        Me.ToolStripbtnGraph.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripbtnGraph.Text = "Graph"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripbtnPrint
        '
        Me.ToolStripbtnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripbtnPrint.Image = CType(resources.GetObject("ToolStripbtnPrint.Image"), System.Drawing.Image)
        Me.ToolStripbtnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripbtnPrint.Name = "ToolStripbtnPrint"
        Me.ToolStripbtnPrint.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripbtnPrint.Text = "Print"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripbtnExit
        '
        Me.ToolStripbtnExit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripbtnExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripbtnExit.Image = CType(resources.GetObject("ToolStripbtnExit.Image"), System.Drawing.Image)
        Me.ToolStripbtnExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripbtnExit.Name = "ToolStripbtnExit"
        Me.ToolStripbtnExit.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripbtnExit.Text = "Exit"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripbtnExcel
        '
        Me.ToolStripbtnExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripbtnExcel.Image = CType(resources.GetObject("ToolStripbtnExcel.Image"), System.Drawing.Image)
        Me.ToolStripbtnExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripbtnExcel.Name = "ToolStripbtnExcel"
        Me.ToolStripbtnExcel.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripbtnExcel.Text = "ToolStripButton1"
        '
        'ToolStripDropDownBtnExportTableToFile
        '
        Me.ToolStripDropDownBtnExportTableToFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownBtnExportTableToFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CSVFileToolStripMenuItem, Me.TextFileToolStripMenuItem, Me.CopyToClipboardToolStripMenuItem})
        Me.ToolStripDropDownBtnExportTableToFile.Enabled = False
        Me.ToolStripDropDownBtnExportTableToFile.Image = CType(resources.GetObject("ToolStripDropDownBtnExportTableToFile.Image"), System.Drawing.Image)
        Me.ToolStripDropDownBtnExportTableToFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownBtnExportTableToFile.Name = "ToolStripDropDownBtnExportTableToFile"
        Me.ToolStripDropDownBtnExportTableToFile.Size = New System.Drawing.Size(45, 36)
        Me.ToolStripDropDownBtnExportTableToFile.Text = "ToolStripDropDownButton1"
        '
        'CSVFileToolStripMenuItem
        '
        Me.CSVFileToolStripMenuItem.Name = "CSVFileToolStripMenuItem"
        Me.CSVFileToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.CSVFileToolStripMenuItem.Text = "CSV File"
        '
        'TextFileToolStripMenuItem
        '
        Me.TextFileToolStripMenuItem.Name = "TextFileToolStripMenuItem"
        Me.TextFileToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.TextFileToolStripMenuItem.Text = "Text File"
        '
        'CopyToClipboardToolStripMenuItem
        '
        Me.CopyToClipboardToolStripMenuItem.Name = "CopyToClipboardToolStripMenuItem"
        Me.CopyToClipboardToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.CopyToClipboardToolStripMenuItem.Text = "Copy To Clipboard"
        '
        'ToolStripBtnOpenCollectFolder
        '
        Me.ToolStripBtnOpenCollectFolder.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripBtnOpenCollectFolder.Image = CType(resources.GetObject("ToolStripBtnOpenCollectFolder.Image"), System.Drawing.Image)
        Me.ToolStripBtnOpenCollectFolder.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnOpenCollectFolder.Name = "ToolStripBtnOpenCollectFolder"
        Me.ToolStripBtnOpenCollectFolder.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripBtnOpenCollectFolder.Text = "ToolStripButton1"
        '
        'imglstToolStrip
        '
        Me.imglstToolStrip.ImageStream = CType(resources.GetObject("imglstToolStrip.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstToolStrip.TransparentColor = System.Drawing.Color.Transparent
        Me.imglstToolStrip.Images.SetKeyName(0, "shell32_dll_Ico7_ico_Ico1.ico")
        Me.imglstToolStrip.Images.SetKeyName(1, "Project3W.ico")
        Me.imglstToolStrip.Images.SetKeyName(2, "Project222.ico")
        Me.imglstToolStrip.Images.SetKeyName(3, "exit.ico")
        Me.imglstToolStrip.Images.SetKeyName(4, "Excel-32.gif")
        Me.imglstToolStrip.Images.SetKeyName(5, "file-export-icon.png")
        Me.imglstToolStrip.Images.SetKeyName(6, "OpenFolder.jpg")
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.AliceBlue
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lstTables)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 39)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(216, 399)
        Me.Panel1.TabIndex = 3
        '
        'lstTables
        '
        Me.lstTables.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lstTables.BackColor = System.Drawing.Color.AliceBlue
        Me.lstTables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lstTables.HoverSelection = True
        Me.lstTables.LargeImageList = Me.imglstTables
        Me.lstTables.Location = New System.Drawing.Point(0, 0)
        Me.lstTables.MultiSelect = False
        Me.lstTables.Name = "lstTables"
        Me.lstTables.Scrollable = False
        Me.lstTables.Size = New System.Drawing.Size(214, 397)
        Me.lstTables.TabIndex = 4
        Me.lstTables.UseCompatibleStateImageBehavior = False
        Me.lstTables.View = System.Windows.Forms.View.Tile
        '
        'imglstTables
        '
        Me.imglstTables.ImageStream = CType(resources.GetObject("imglstTables.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstTables.TransparentColor = System.Drawing.Color.Transparent
        Me.imglstTables.Images.SetKeyName(0, "")
        Me.imglstTables.Images.SetKeyName(1, "")
        Me.imglstTables.Images.SetKeyName(2, "")
        Me.imglstTables.Images.SetKeyName(3, "")
        Me.imglstTables.Images.SetKeyName(4, "")
        Me.imglstTables.Images.SetKeyName(5, "")
        Me.imglstTables.Images.SetKeyName(6, "")
        Me.imglstTables.Images.SetKeyName(7, "")
        Me.imglstTables.Images.SetKeyName(8, "")
        Me.imglstTables.Images.SetKeyName(9, "")
        Me.imglstTables.Images.SetKeyName(10, "")
        Me.imglstTables.Images.SetKeyName(11, "")
        Me.imglstTables.Images.SetKeyName(12, "")
        Me.imglstTables.Images.SetKeyName(13, "")
        Me.imglstTables.Images.SetKeyName(14, "p_control3.ico")
        Me.imglstTables.Images.SetKeyName(15, "s_history6.ico")
        Me.imglstTables.Images.SetKeyName(16, "p_install12.ico")
        Me.imglstTables.Images.SetKeyName(17, "s_history5.ico")
        Me.imglstTables.Images.SetKeyName(18, "s_managment8.ico")
        Me.imglstTables.Images.SetKeyName(19, "s_test5.ico")
        Me.imglstTables.Images.SetKeyName(20, "s_test7.ico")
        '
        'PanelInfo
        '
        Me.PanelInfo.AutoScroll = True
        Me.PanelInfo.AutoSize = True
        Me.PanelInfo.Controls.Add(Me.txtFarmName)
        Me.PanelInfo.Controls.Add(Me.lblFarmName)
        Me.PanelInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelInfo.Location = New System.Drawing.Point(0, 0)
        Me.PanelInfo.Name = "PanelInfo"
        Me.PanelInfo.Size = New System.Drawing.Size(563, 98)
        Me.PanelInfo.TabIndex = 4
        '
        'txtFarmName
        '
        Me.txtFarmName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtFarmName.Location = New System.Drawing.Point(18, 27)
        Me.txtFarmName.Name = "txtFarmName"
        Me.txtFarmName.ReadOnly = True
        Me.txtFarmName.Size = New System.Drawing.Size(150, 20)
        Me.txtFarmName.TabIndex = 5
        Me.txtFarmName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblFarmName
        '
        Me.lblFarmName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblFarmName.Location = New System.Drawing.Point(18, 10)
        Me.lblFarmName.Name = "lblFarmName"
        Me.lblFarmName.Size = New System.Drawing.Size(150, 13)
        Me.lblFarmName.TabIndex = 4
        Me.lblFarmName.Text = "Farm Name"
        Me.lblFarmName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tabBarns
        '
        Me.tabBarns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabBarns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.tabBarns.Location = New System.Drawing.Point(216, 139)
        Me.tabBarns.Name = "tabBarns"
        Me.tabBarns.SelectedIndex = 0
        Me.tabBarns.Size = New System.Drawing.Size(565, 299)
        Me.tabBarns.TabIndex = 6
        '
        'fdOpenFile
        '
        Me.fdOpenFile.DefaultExt = "mdb"
        Me.fdOpenFile.Filter = "History files|*.mdb"
        '
        'grid
        '
        Me.grid.AllowUserToAddRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grid.DefaultCellStyle = DataGridViewCellStyle2
        Me.grid.EnableHeadersVisualStyles = False
        Me.grid.Location = New System.Drawing.Point(276, 220)
        Me.grid.MultiSelect = False
        Me.grid.Name = "grid"
        Me.grid.Size = New System.Drawing.Size(216, 139)
        Me.grid.TabIndex = 7
        Me.grid.Visible = False
        '
        'gridCaption
        '
        Me.gridCaption.Location = New System.Drawing.Point(359, 269)
        Me.gridCaption.Name = "gridCaption"
        Me.gridCaption.Size = New System.Drawing.Size(100, 23)
        Me.gridCaption.TabIndex = 8
        Me.gridCaption.Text = "Label3"
        Me.gridCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PrintDocument1
        '
        '
        'PageSetupDialog1
        '
        Me.PageSetupDialog1.Document = Me.PrintDocument1
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.AliceBlue
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.PanelInfo)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(216, 39)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(565, 100)
        Me.Panel2.TabIndex = 5
        '
        'frmNewHistoryBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(781, 438)
        Me.Controls.Add(Me.gridCaption)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.tabBarns)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNewHistoryBrowser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "History Browser"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.PanelInfo.ResumeLayout(False)
        Me.PanelInfo.PerformLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents imglstToolStrip As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripbtnOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripbtnGraph As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripbtnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripbtnExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lstTables As System.Windows.Forms.ListView
    Friend WithEvents tabBarns As System.Windows.Forms.TabControl
    Friend WithEvents fdOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents imglstTables As System.Windows.Forms.ImageList
    Friend WithEvents grid As System.Windows.Forms.DataGridView
    Friend WithEvents gridCaption As System.Windows.Forms.Label
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PanelInfo As System.Windows.Forms.Panel
    Friend WithEvents txtFarmName As System.Windows.Forms.TextBox
    Friend WithEvents lblFarmName As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ToolStripbtnExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripDropDownBtnExportTableToFile As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents CSVFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripBtnOpenCollectFolder As System.Windows.Forms.ToolStripButton

End Class
