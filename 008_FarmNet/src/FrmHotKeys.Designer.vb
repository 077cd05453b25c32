<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmHotKeys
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
        Me.lblUpperInfo = New System.Windows.Forms.Label
        Me.lblGridCaption = New System.Windows.Forms.Label
        Me.datagrid = New System.Windows.Forms.DataGridView
        Me.datagrid2 = New System.Windows.Forms.DataGridView
        CType(Me.datagrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datagrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblUpperInfo
        '
        Me.lblUpperInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblUpperInfo.Name = "lblUpperInfo"
        Me.lblUpperInfo.Size = New System.Drawing.Size(460, 20)
        Me.lblUpperInfo.TabIndex = 0
        Me.lblUpperInfo.Visible = False
        '
        'lblGridCaption
        '
        Me.lblGridCaption.Location = New System.Drawing.Point(12, 9)
        Me.lblGridCaption.Name = "lblGridCaption"
        Me.lblGridCaption.Size = New System.Drawing.Size(460, 25)
        Me.lblGridCaption.TabIndex = 1
        Me.lblGridCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'datagrid
        '
        Me.datagrid.AllowUserToAddRows = False
        Me.datagrid.AllowUserToDeleteRows = False
        Me.datagrid.Location = New System.Drawing.Point(12, 34)
        Me.datagrid.Name = "datagrid"
        Me.datagrid.ReadOnly = True
        Me.datagrid.RowHeadersVisible = False
        Me.datagrid.Size = New System.Drawing.Size(460, 220)
        Me.datagrid.TabIndex = 2
        '
        'datagrid2
        '
        Me.datagrid2.AllowUserToAddRows = False
        Me.datagrid2.AllowUserToDeleteRows = False
        Me.datagrid2.Location = New System.Drawing.Point(12, 260)
        Me.datagrid2.Name = "datagrid2"
        Me.datagrid2.ReadOnly = True
        Me.datagrid2.RowHeadersVisible = False
        Me.datagrid2.Size = New System.Drawing.Size(460, 80)
        Me.datagrid2.TabIndex = 3
        Me.datagrid2.Visible = False
        '
        'FrmHotKeys
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 350)
        Me.Controls.Add(Me.datagrid2)
        Me.Controls.Add(Me.datagrid)
        Me.Controls.Add(Me.lblGridCaption)
        Me.Controls.Add(Me.lblUpperInfo)
        Me.MaximizeBox = False
        Me.Name = "FrmHotKeys"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.datagrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datagrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblUpperInfo As System.Windows.Forms.Label
    Friend WithEvents lblGridCaption As System.Windows.Forms.Label
    Friend WithEvents datagrid As System.Windows.Forms.DataGridView
    Friend WithEvents datagrid2 As System.Windows.Forms.DataGridView
End Class
