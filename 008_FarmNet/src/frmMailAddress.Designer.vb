<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMailAddress
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpAddressMng = New System.Windows.Forms.GroupBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.lblSelectFromList = New System.Windows.Forms.Label()
        Me.lstAddresses = New System.Windows.Forms.ListView()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpAddressMng.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpAddressMng
        '
        Me.grpAddressMng.Controls.Add(Me.btnDelete)
        Me.grpAddressMng.Controls.Add(Me.btnEdit)
        Me.grpAddressMng.Controls.Add(Me.btnNew)
        Me.grpAddressMng.Controls.Add(Me.lblSelectFromList)
        Me.grpAddressMng.Controls.Add(Me.lstAddresses)
        Me.grpAddressMng.Location = New System.Drawing.Point(13, 12)
        Me.grpAddressMng.Name = "grpAddressMng"
        Me.grpAddressMng.Size = New System.Drawing.Size(290, 184)
        Me.grpAddressMng.TabIndex = 3
        Me.grpAddressMng.TabStop = False
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(187, 147)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "btnDelete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Enabled = False
        Me.btnEdit.Location = New System.Drawing.Point(106, 147)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnEdit.TabIndex = 2
        Me.btnEdit.Text = "btnEdit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(25, 147)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(75, 23)
        Me.btnNew.TabIndex = 1
        Me.btnNew.Text = "btnNew"
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'lblSelectFromList
        '
        Me.lblSelectFromList.AutoSize = True
        Me.lblSelectFromList.Location = New System.Drawing.Point(19, 24)
        Me.lblSelectFromList.Name = "lblSelectFromList"
        Me.lblSelectFromList.Size = New System.Drawing.Size(86, 13)
        Me.lblSelectFromList.TabIndex = 4
        Me.lblSelectFromList.Text = "lblSelectFromList"
        '
        'lstAddresses
        '
        Me.lstAddresses.CheckBoxes = True
        Me.lstAddresses.Location = New System.Drawing.Point(19, 40)
        Me.lstAddresses.Name = "lstAddresses"
        Me.lstAddresses.Size = New System.Drawing.Size(248, 94)
        Me.lstAddresses.TabIndex = 6
        Me.lstAddresses.UseCompatibleStateImageBehavior = False
        Me.lstAddresses.View = System.Windows.Forms.View.Details
        '
        'btnSave
        '
        Me.btnSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnSave.Location = New System.Drawing.Point(67, 212)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(174, 212)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmMailAddress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(317, 251)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.grpAddressMng)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "frmMailAddress"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmMailAddress"
        Me.grpAddressMng.ResumeLayout(False)
        Me.grpAddressMng.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpAddressMng As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents lblSelectFromList As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lstAddresses As System.Windows.Forms.ListView
End Class
