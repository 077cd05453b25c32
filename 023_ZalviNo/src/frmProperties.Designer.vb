<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProperties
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageChart = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnColor = New System.Windows.Forms.Button()
        Me.lblColor = New System.Windows.Forms.Label()
        Me.NumericUpDownWall = New System.Windows.Forms.NumericUpDown()
        Me.lblWallWidth = New System.Windows.Forms.Label()
        Me.ComboBoxLegend = New System.Windows.Forms.ComboBox()
        Me.btnBackColor = New System.Windows.Forms.Button()
        Me.lblLegendsPosition = New System.Windows.Forms.Label()
        Me.CheckBoxLegends = New System.Windows.Forms.CheckBox()
        Me.CheckBoxHeader = New System.Windows.Forms.CheckBox()
        Me.lblBackColor = New System.Windows.Forms.Label()
        Me.TabPageSeries = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NumericUpDownSeriesWidth = New System.Windows.Forms.NumericUpDown()
        Me.lblSeriesWidth = New System.Windows.Forms.Label()
        Me.ListViewSeries = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ChangeColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControl1.SuspendLayout()
        Me.TabPageChart.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumericUpDownWall, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageSeries.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericUpDownSeriesWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageChart)
        Me.TabControl1.Controls.Add(Me.TabPageSeries)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(352, 305)
        Me.TabControl1.TabIndex = 0
        '
        'TabPageChart
        '
        Me.TabPageChart.Controls.Add(Me.GroupBox1)
        Me.TabPageChart.Location = New System.Drawing.Point(4, 22)
        Me.TabPageChart.Name = "TabPageChart"
        Me.TabPageChart.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageChart.Size = New System.Drawing.Size(319, 279)
        Me.TabPageChart.TabIndex = 0
        Me.TabPageChart.Text = "Graph"
        Me.TabPageChart.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnColor)
        Me.GroupBox1.Controls.Add(Me.lblColor)
        Me.GroupBox1.Controls.Add(Me.NumericUpDownWall)
        Me.GroupBox1.Controls.Add(Me.lblWallWidth)
        Me.GroupBox1.Controls.Add(Me.ComboBoxLegend)
        Me.GroupBox1.Controls.Add(Me.btnBackColor)
        Me.GroupBox1.Controls.Add(Me.lblLegendsPosition)
        Me.GroupBox1.Controls.Add(Me.CheckBoxLegends)
        Me.GroupBox1.Controls.Add(Me.CheckBoxHeader)
        Me.GroupBox1.Controls.Add(Me.lblBackColor)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(282, 250)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'btnColor
        '
        Me.btnColor.Location = New System.Drawing.Point(127, 89)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.Size = New System.Drawing.Size(39, 18)
        Me.btnColor.TabIndex = 11
        Me.btnColor.UseVisualStyleBackColor = True
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblColor.Location = New System.Drawing.Point(16, 92)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(34, 13)
        Me.lblColor.TabIndex = 10
        Me.lblColor.Text = "Color:"
        '
        'NumericUpDownWall
        '
        Me.NumericUpDownWall.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDownWall.Location = New System.Drawing.Point(127, 201)
        Me.NumericUpDownWall.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.NumericUpDownWall.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDownWall.Name = "NumericUpDownWall"
        Me.NumericUpDownWall.Size = New System.Drawing.Size(39, 20)
        Me.NumericUpDownWall.TabIndex = 9
        Me.NumericUpDownWall.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'lblWallWidth
        '
        Me.lblWallWidth.AutoSize = True
        Me.lblWallWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblWallWidth.Location = New System.Drawing.Point(16, 204)
        Me.lblWallWidth.Name = "lblWallWidth"
        Me.lblWallWidth.Size = New System.Drawing.Size(62, 13)
        Me.lblWallWidth.TabIndex = 8
        Me.lblWallWidth.Text = "Wall Width:"
        '
        'ComboBoxLegend
        '
        Me.ComboBoxLegend.FormattingEnabled = True
        Me.ComboBoxLegend.Items.AddRange(New Object() {"Top", "Right", "Bottom", "Left"})
        Me.ComboBoxLegend.Location = New System.Drawing.Point(127, 158)
        Me.ComboBoxLegend.Name = "ComboBoxLegend"
        Me.ComboBoxLegend.Size = New System.Drawing.Size(110, 21)
        Me.ComboBoxLegend.TabIndex = 7
        '
        'btnBackColor
        '
        Me.btnBackColor.Location = New System.Drawing.Point(127, 121)
        Me.btnBackColor.Name = "btnBackColor"
        Me.btnBackColor.Size = New System.Drawing.Size(39, 18)
        Me.btnBackColor.TabIndex = 6
        Me.btnBackColor.UseVisualStyleBackColor = True
        '
        'lblLegendsPosition
        '
        Me.lblLegendsPosition.AutoSize = True
        Me.lblLegendsPosition.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblLegendsPosition.Location = New System.Drawing.Point(16, 161)
        Me.lblLegendsPosition.Name = "lblLegendsPosition"
        Me.lblLegendsPosition.Size = New System.Drawing.Size(86, 13)
        Me.lblLegendsPosition.TabIndex = 5
        Me.lblLegendsPosition.Text = "Legend Position:"
        '
        'CheckBoxLegends
        '
        Me.CheckBoxLegends.AutoSize = True
        Me.CheckBoxLegends.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.CheckBoxLegends.Location = New System.Drawing.Point(19, 42)
        Me.CheckBoxLegends.Name = "CheckBoxLegends"
        Me.CheckBoxLegends.Size = New System.Drawing.Size(97, 17)
        Me.CheckBoxLegends.TabIndex = 4
        Me.CheckBoxLegends.Text = "Show Legends"
        Me.CheckBoxLegends.UseVisualStyleBackColor = True
        '
        'CheckBoxHeader
        '
        Me.CheckBoxHeader.AutoSize = True
        Me.CheckBoxHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.CheckBoxHeader.Location = New System.Drawing.Point(19, 19)
        Me.CheckBoxHeader.Name = "CheckBoxHeader"
        Me.CheckBoxHeader.Size = New System.Drawing.Size(115, 17)
        Me.CheckBoxHeader.TabIndex = 3
        Me.CheckBoxHeader.Text = "Show Header Text"
        Me.CheckBoxHeader.UseVisualStyleBackColor = True
        '
        'lblBackColor
        '
        Me.lblBackColor.AutoSize = True
        Me.lblBackColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblBackColor.Location = New System.Drawing.Point(16, 126)
        Me.lblBackColor.Name = "lblBackColor"
        Me.lblBackColor.Size = New System.Drawing.Size(62, 13)
        Me.lblBackColor.TabIndex = 1
        Me.lblBackColor.Text = "Back Color:"
        '
        'TabPageSeries
        '
        Me.TabPageSeries.Controls.Add(Me.GroupBox2)
        Me.TabPageSeries.Location = New System.Drawing.Point(4, 22)
        Me.TabPageSeries.Name = "TabPageSeries"
        Me.TabPageSeries.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageSeries.Size = New System.Drawing.Size(344, 279)
        Me.TabPageSeries.TabIndex = 1
        Me.TabPageSeries.Text = "Series"
        Me.TabPageSeries.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.NumericUpDownSeriesWidth)
        Me.GroupBox2.Controls.Add(Me.lblSeriesWidth)
        Me.GroupBox2.Controls.Add(Me.ListViewSeries)
        Me.GroupBox2.Location = New System.Drawing.Point(17, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(319, 250)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(243, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Right click on the item in order to change its color."
        '
        'NumericUpDownSeriesWidth
        '
        Me.NumericUpDownSeriesWidth.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDownSeriesWidth.Location = New System.Drawing.Point(71, 211)
        Me.NumericUpDownSeriesWidth.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.NumericUpDownSeriesWidth.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDownSeriesWidth.Name = "NumericUpDownSeriesWidth"
        Me.NumericUpDownSeriesWidth.Size = New System.Drawing.Size(52, 20)
        Me.NumericUpDownSeriesWidth.TabIndex = 2
        Me.NumericUpDownSeriesWidth.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'lblSeriesWidth
        '
        Me.lblSeriesWidth.AutoSize = True
        Me.lblSeriesWidth.Location = New System.Drawing.Point(13, 213)
        Me.lblSeriesWidth.Name = "lblSeriesWidth"
        Me.lblSeriesWidth.Size = New System.Drawing.Size(38, 13)
        Me.lblSeriesWidth.TabIndex = 1
        Me.lblSeriesWidth.Text = "Width:"
        '
        'ListViewSeries
        '
        Me.ListViewSeries.LabelEdit = True
        Me.ListViewSeries.Location = New System.Drawing.Point(16, 39)
        Me.ListViewSeries.Name = "ListViewSeries"
        Me.ListViewSeries.Size = New System.Drawing.Size(283, 158)
        Me.ListViewSeries.TabIndex = 0
        Me.ListViewSeries.UseCompatibleStateImageBehavior = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChangeColorToolStripMenuItem, Me.RenameToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(140, 48)
        '
        'ChangeColorToolStripMenuItem
        '
        Me.ChangeColorToolStripMenuItem.Name = "ChangeColorToolStripMenuItem"
        Me.ChangeColorToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.ChangeColorToolStripMenuItem.Text = "Change Color"
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.RenameToolStripMenuItem.Text = "Rename"
        '
        'frmProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(352, 305)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProperties"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Graph Properties"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageChart.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.NumericUpDownWall, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageSeries.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.NumericUpDownSeriesWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPageChart As TabPage
    Friend WithEvents TabPageSeries As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents CheckBoxHeader As CheckBox
    Friend WithEvents lblBackColor As Label
    Friend WithEvents CheckBoxLegends As CheckBox
    Friend WithEvents lblLegendsPosition As Label
    Friend WithEvents ComboBoxLegend As ComboBox
    Friend WithEvents btnBackColor As Button
    Friend WithEvents lblWallWidth As Label
    Friend WithEvents NumericUpDownWall As NumericUpDown
    Friend WithEvents btnColor As Button
    Friend WithEvents lblColor As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents lblSeriesWidth As Label
    Friend WithEvents ListViewSeries As ListView
    Friend WithEvents NumericUpDownSeriesWidth As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ChangeColorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RenameToolStripMenuItem As ToolStripMenuItem
End Class
