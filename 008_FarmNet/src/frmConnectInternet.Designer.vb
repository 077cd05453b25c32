<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConnectInternet
    Inherits FarmNet.modMain.ConnectionForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnectInternet))
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnDial = New System.Windows.Forms.ToolStripButton()
        Me.btnHangUp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnAddRecord = New System.Windows.Forms.ToolStripButton()
        Me.btnDeleteRecord = New System.Windows.Forms.ToolStripButton()
        Me.btnEditRecord = New System.Windows.Forms.ToolStripButton()
        Me.btnAccountManager = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnExit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.FarmListGrid = New System.Windows.Forms.DataGridView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1.SuspendLayout()
        CType(Me.FarmListGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnDial, Me.btnHangUp, Me.ToolStripSeparator1, Me.btnAddRecord, Me.btnDeleteRecord, Me.btnEditRecord, Me.btnAccountManager, Me.ToolStripSeparator2, Me.btnExit, Me.ToolStripSeparator3})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(479, 39)
        Me.ToolStrip1.TabIndex = 27
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnDial
        '
        Me.btnDial.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDial.Image = CType(resources.GetObject("btnDial.Image"), System.Drawing.Image)
        Me.btnDial.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDial.Name = "btnDial"
        Me.btnDial.Size = New System.Drawing.Size(36, 36)
        Me.btnDial.Text = "ToolStripButton1"
        '
        'btnHangUp
        '
        Me.btnHangUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnHangUp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHangUp.Image = CType(resources.GetObject("btnHangUp.Image"), System.Drawing.Image)
        Me.btnHangUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHangUp.Name = "btnHangUp"
        Me.btnHangUp.Size = New System.Drawing.Size(36, 36)
        Me.btnHangUp.Text = "ToolStripButton2"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'btnAddRecord
        '
        Me.btnAddRecord.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAddRecord.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddRecord.Image = CType(resources.GetObject("btnAddRecord.Image"), System.Drawing.Image)
        Me.btnAddRecord.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAddRecord.Name = "btnAddRecord"
        Me.btnAddRecord.Size = New System.Drawing.Size(36, 36)
        Me.btnAddRecord.Text = "ToolStripButton4"
        '
        'btnDeleteRecord
        '
        Me.btnDeleteRecord.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDeleteRecord.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteRecord.Image = CType(resources.GetObject("btnDeleteRecord.Image"), System.Drawing.Image)
        Me.btnDeleteRecord.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDeleteRecord.Name = "btnDeleteRecord"
        Me.btnDeleteRecord.Size = New System.Drawing.Size(36, 36)
        Me.btnDeleteRecord.Text = "ToolStripButton5"
        '
        'btnEditRecord
        '
        Me.btnEditRecord.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnEditRecord.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEditRecord.Image = CType(resources.GetObject("btnEditRecord.Image"), System.Drawing.Image)
        Me.btnEditRecord.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEditRecord.Name = "btnEditRecord"
        Me.btnEditRecord.Size = New System.Drawing.Size(36, 36)
        Me.btnEditRecord.Text = "ToolStripButton6"
        '
        'btnAccountManager
        '
        Me.btnAccountManager.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAccountManager.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAccountManager.Image = CType(resources.GetObject("btnAccountManager.Image"), System.Drawing.Image)
        Me.btnAccountManager.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAccountManager.Name = "btnAccountManager"
        Me.btnAccountManager.Size = New System.Drawing.Size(36, 36)
        Me.btnAccountManager.Text = "ToolStripButton6"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'btnExit
        '
        Me.btnExit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Image = CType(resources.GetObject("btnExit.Image"), System.Drawing.Image)
        Me.btnExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(36, 36)
        Me.btnExit.Text = "ToolStripButton7"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        '
        'FarmListGrid
        '
        Me.FarmListGrid.AllowUserToAddRows = False
        Me.FarmListGrid.AllowUserToDeleteRows = False
        Me.FarmListGrid.AllowUserToResizeColumns = False
        Me.FarmListGrid.AllowUserToResizeRows = False
        Me.FarmListGrid.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FarmListGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.FarmListGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FarmListGrid.DefaultCellStyle = DataGridViewCellStyle6
        Me.FarmListGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FarmListGrid.Location = New System.Drawing.Point(0, 39)
        Me.FarmListGrid.MultiSelect = False
        Me.FarmListGrid.Name = "FarmListGrid"
        Me.FarmListGrid.ReadOnly = True
        Me.FarmListGrid.RowHeadersWidth = 20
        Me.FarmListGrid.RowTemplate.ReadOnly = True
        Me.FarmListGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.FarmListGrid.Size = New System.Drawing.Size(479, 268)
        Me.FarmListGrid.TabIndex = 28
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "dial.gif")
        Me.ImageList1.Images.SetKeyName(1, "hang up.gif")
        Me.ImageList1.Images.SetKeyName(2, "auto dial.gif")
        Me.ImageList1.Images.SetKeyName(3, "doc1.ico")
        Me.ImageList1.Images.SetKeyName(4, "Delete2.ico")
        Me.ImageList1.Images.SetKeyName(5, "doc3.ico")
        Me.ImageList1.Images.SetKeyName(6, "Project9.ico")
        Me.ImageList1.Images.SetKeyName(7, "Account.ico")
        '
        'frmConnectInternet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(479, 307)
        Me.ControlBox = False
        Me.Controls.Add(Me.FarmListGrid)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmConnectInternet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmConnectInternet"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.FarmListGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnDial As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnHangUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnAddRecord As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDeleteRecord As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEditRecord As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAccountManager As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FarmListGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
