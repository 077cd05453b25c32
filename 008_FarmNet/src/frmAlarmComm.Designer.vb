<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAlarmComm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgvAlarms = New System.Windows.Forms.DataGridView
        Me.colHouse = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colTime = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAlarm = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnClose = New System.Windows.Forms.Button
        CType(Me.dgvAlarms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvAlarms
        '
        Me.dgvAlarms.AllowUserToAddRows = False
        Me.dgvAlarms.AllowUserToDeleteRows = False
        Me.dgvAlarms.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAlarms.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvAlarms.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colHouse, Me.colTime, Me.colAlarm})
        Me.dgvAlarms.Location = New System.Drawing.Point(12, 12)
        Me.dgvAlarms.Name = "dgvAlarms"
        Me.dgvAlarms.ReadOnly = True
        Me.dgvAlarms.RowHeadersVisible = False
        Me.dgvAlarms.Size = New System.Drawing.Size(560, 300)
        Me.dgvAlarms.TabIndex = 0
        '
        'colHouse
        '
        Me.colHouse.FillWeight = 25
        Me.colHouse.Name = "colHouse"
        '
        'colTime
        '
        Me.colTime.FillWeight = 25
        Me.colTime.Name = "colTime"
        '
        'colAlarm
        '
        Me.colAlarm.FillWeight = 50
        Me.colAlarm.Name = "colAlarm"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(497, 322)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.TabIndex = 1
        '
        'frmAlarmComm
        '
        Me.ClientSize = New System.Drawing.Size(584, 359)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgvAlarms)
        Me.Name = "frmAlarmComm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.dgvAlarms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents dgvAlarms As System.Windows.Forms.DataGridView
    Friend WithEvents colHouse As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAlarm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
