<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHiddenCols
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
        Me.clbHiddenCols = New System.Windows.Forms.CheckedListBox
        Me.btnRestore = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'clbHiddenCols
        '
        Me.clbHiddenCols.Location = New System.Drawing.Point(12, 12)
        Me.clbHiddenCols.Name = "clbHiddenCols"
        Me.clbHiddenCols.Size = New System.Drawing.Size(240, 190)
        Me.clbHiddenCols.TabIndex = 0
        Me.clbHiddenCols.CheckOnClick = True
        '
        'btnRestore
        '
        Me.btnRestore.Location = New System.Drawing.Point(96, 212)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(75, 26)
        Me.btnRestore.TabIndex = 1
        Me.btnRestore.Text = "Restore"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(177, 212)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 26)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'frmHiddenCols
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(264, 250)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.clbHiddenCols)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.CancelButton = Me.btnCancel
        Me.Name = "frmHiddenCols"
        Me.Text = "Hidden Columns"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents clbHiddenCols As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
