<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBlockSize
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
        Me.grpBlockValue = New System.Windows.Forms.GroupBox()
        Me.lblValidLimit = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.txtBlockSize = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.grpDisconnect = New System.Windows.Forms.GroupBox()
        Me.lblDisconnectMessage = New System.Windows.Forms.Label()
        Me.btnCancel2 = New System.Windows.Forms.Button()
        Me.btnDisconnect = New System.Windows.Forms.Button()
        Me.chkReConnect = New System.Windows.Forms.CheckBox()
        Me.grpBlockValue.SuspendLayout()
        Me.grpDisconnect.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpBlockValue
        '
        Me.grpBlockValue.Controls.Add(Me.chkReConnect)
        Me.grpBlockValue.Controls.Add(Me.lblValidLimit)
        Me.grpBlockValue.Controls.Add(Me.lblMessage)
        Me.grpBlockValue.Controls.Add(Me.txtBlockSize)
        Me.grpBlockValue.Controls.Add(Me.btnCancel)
        Me.grpBlockValue.Controls.Add(Me.btnSave)
        Me.grpBlockValue.Location = New System.Drawing.Point(12, 12)
        Me.grpBlockValue.Name = "grpBlockValue"
        Me.grpBlockValue.Size = New System.Drawing.Size(260, 150)
        Me.grpBlockValue.TabIndex = 8
        Me.grpBlockValue.TabStop = False
        '
        'lblValidLimit
        '
        Me.lblValidLimit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblValidLimit.ForeColor = System.Drawing.Color.Red
        Me.lblValidLimit.Location = New System.Drawing.Point(169, 16)
        Me.lblValidLimit.Name = "lblValidLimit"
        Me.lblValidLimit.Size = New System.Drawing.Size(60, 30)
        Me.lblValidLimit.TabIndex = 12
        Me.lblValidLimit.Text = "From 32 to 256"
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblMessage.ForeColor = System.Drawing.Color.Navy
        Me.lblMessage.Location = New System.Drawing.Point(15, 23)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(112, 16)
        Me.lblMessage.TabIndex = 10
        Me.lblMessage.Text = "Set Block Size:"
        '
        'txtBlockSize
        '
        Me.txtBlockSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtBlockSize.Location = New System.Drawing.Point(127, 18)
        Me.txtBlockSize.MaxLength = 3
        Me.txtBlockSize.Name = "txtBlockSize"
        Me.txtBlockSize.Size = New System.Drawing.Size(40, 26)
        Me.txtBlockSize.TabIndex = 8
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(149, 114)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(37, 114)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 9
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'grpDisconnect
        '
        Me.grpDisconnect.Controls.Add(Me.lblDisconnectMessage)
        Me.grpDisconnect.Controls.Add(Me.btnCancel2)
        Me.grpDisconnect.Controls.Add(Me.btnDisconnect)
        Me.grpDisconnect.Location = New System.Drawing.Point(12, 12)
        Me.grpDisconnect.Name = "grpDisconnect"
        Me.grpDisconnect.Size = New System.Drawing.Size(260, 150)
        Me.grpDisconnect.TabIndex = 9
        Me.grpDisconnect.TabStop = False
        '
        'lblDisconnectMessage
        '
        Me.lblDisconnectMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblDisconnectMessage.ForeColor = System.Drawing.Color.Navy
        Me.lblDisconnectMessage.Location = New System.Drawing.Point(18, 22)
        Me.lblDisconnectMessage.Name = "lblDisconnectMessage"
        Me.lblDisconnectMessage.Size = New System.Drawing.Size(230, 60)
        Me.lblDisconnectMessage.TabIndex = 13
        Me.lblDisconnectMessage.Text = "In order to change block size,you need to disconnect from the site."
        '
        'btnCancel2
        '
        Me.btnCancel2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel2.Location = New System.Drawing.Point(149, 114)
        Me.btnCancel2.Name = "btnCancel2"
        Me.btnCancel2.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel2.TabIndex = 14
        Me.btnCancel2.Text = "Cancel"
        Me.btnCancel2.UseVisualStyleBackColor = True
        '
        'btnDisconnect
        '
        Me.btnDisconnect.Location = New System.Drawing.Point(37, 114)
        Me.btnDisconnect.Name = "btnDisconnect"
        Me.btnDisconnect.Size = New System.Drawing.Size(75, 23)
        Me.btnDisconnect.TabIndex = 12
        Me.btnDisconnect.Text = "Disconnect"
        Me.btnDisconnect.UseVisualStyleBackColor = True
        '
        'chkReConnect
        '
        Me.chkReConnect.AutoSize = True
        Me.chkReConnect.Location = New System.Drawing.Point(14, 86)
        Me.chkReConnect.Name = "chkReConnect"
        Me.chkReConnect.Size = New System.Drawing.Size(164, 17)
        Me.chkReConnect.TabIndex = 13
        Me.chkReConnect.Text = "Select To Re-Connect again."
        Me.chkReConnect.UseVisualStyleBackColor = True
        '
        'frmBlockSize
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 174)
        Me.ControlBox = False
        Me.Controls.Add(Me.grpBlockValue)
        Me.Controls.Add(Me.grpDisconnect)
        Me.Name = "frmBlockSize"
        Me.Text = "frmBlockSize"
        Me.grpBlockValue.ResumeLayout(False)
        Me.grpBlockValue.PerformLayout()
        Me.grpDisconnect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpBlockValue As System.Windows.Forms.GroupBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents txtBlockSize As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents grpDisconnect As System.Windows.Forms.GroupBox
    Friend WithEvents lblDisconnectMessage As System.Windows.Forms.Label
    Friend WithEvents btnCancel2 As System.Windows.Forms.Button
    Friend WithEvents btnDisconnect As System.Windows.Forms.Button
    Friend WithEvents lblValidLimit As System.Windows.Forms.Label
    Friend WithEvents chkReConnect As System.Windows.Forms.CheckBox
End Class
