<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewCollect_Errors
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
        Me.dgvErrorsList = New System.Windows.Forms.DataGridView
        Me.btnClose = New System.Windows.Forms.Button
        CType(Me.dgvErrorsList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvErrorsList
        '
        Me.dgvErrorsList.AllowUserToAddRows = False
        Me.dgvErrorsList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvErrorsList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvErrorsList.Location = New System.Drawing.Point(12, 12)
        Me.dgvErrorsList.Name = "dgvErrorsList"
        Me.dgvErrorsList.ReadOnly = True
        Me.dgvErrorsList.RowHeadersVisible = False
        Me.dgvErrorsList.Size = New System.Drawing.Size(560, 300)
        Me.dgvErrorsList.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(497, 322)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.TabIndex = 1
        '
        'frmNewCollect_Errors
        '
        Me.ClientSize = New System.Drawing.Size(584, 359)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgvErrorsList)
        Me.Name = "frmNewCollect_Errors"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.dgvErrorsList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents dgvErrorsList As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
