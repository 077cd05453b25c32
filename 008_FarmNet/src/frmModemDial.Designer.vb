<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmModemDial
    Inherits FarmNet.modMain.ConnectionForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.btnDial = New System.Windows.Forms.ToolStripButton
        Me.btnHangUp = New System.Windows.Forms.ToolStripButton
        Me.btnAddRecord = New System.Windows.Forms.ToolStripButton
        Me.btnEditRecord = New System.Windows.Forms.ToolStripButton
        Me.btnDeleteRecord = New System.Windows.Forms.ToolStripButton
        Me.btnExit = New System.Windows.Forms.ToolStripButton
        Me.FarmListGrid = New System.Windows.Forms.DataGridView
        Me.ToolStrip1.SuspendLayout()
        CType(Me.FarmListGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnDial, Me.btnHangUp, Me.btnAddRecord, Me.btnEditRecord, Me.btnDeleteRecord, Me.btnExit})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'btnDial
        '
        Me.btnDial.Name = "btnDial"
        '
        'btnHangUp
        '
        Me.btnHangUp.Name = "btnHangUp"
        '
        'btnAddRecord
        '
        Me.btnAddRecord.Name = "btnAddRecord"
        '
        'btnEditRecord
        '
        Me.btnEditRecord.Name = "btnEditRecord"
        '
        'btnDeleteRecord
        '
        Me.btnDeleteRecord.Name = "btnDeleteRecord"
        '
        'btnExit
        '
        Me.btnExit.Name = "btnExit"
        '
        'FarmListGrid
        '
        Me.FarmListGrid.AllowUserToAddRows = False
        Me.FarmListGrid.AllowUserToDeleteRows = False
        Me.FarmListGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.FarmListGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FarmListGrid.MultiSelect = False
        Me.FarmListGrid.Name = "FarmListGrid"
        Me.FarmListGrid.ReadOnly = True
        Me.FarmListGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.FarmListGrid.TabIndex = 1
        '
        'frmModemDial
        '
        Me.ClientSize = New System.Drawing.Size(480, 360)
        Me.Controls.Add(Me.FarmListGrid)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "frmModemDial"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.FarmListGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnDial As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnHangUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAddRecord As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEditRecord As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDeleteRecord As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents FarmListGrid As System.Windows.Forms.DataGridView
End Class
