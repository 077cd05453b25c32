<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCollectTargetUploadSetup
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
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpFTPLogingDetails = New System.Windows.Forms.GroupBox()
        Me.txtFTPPWD = New System.Windows.Forms.TextBox()
        Me.txtFTPUserName = New System.Windows.Forms.TextBox()
        Me.lblFTPPWD = New System.Windows.Forms.Label()
        Me.lblFTPUserName = New System.Windows.Forms.Label()
        Me.grpFTPServerDetails = New System.Windows.Forms.GroupBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.txtFTPFolder = New System.Windows.Forms.TextBox()
        Me.txtFTPPortNumber = New System.Windows.Forms.TextBox()
        Me.txtFTPAddress = New System.Windows.Forms.TextBox()
        Me.lblFTPFolder = New System.Windows.Forms.Label()
        Me.lblFTPPortNumber = New System.Windows.Forms.Label()
        Me.lblFTPAddress = New System.Windows.Forms.Label()
        Me.grpEmailDetails = New System.Windows.Forms.GroupBox()
        Me.btnMailAddress = New System.Windows.Forms.Button()
        Me.txtMailSubject = New System.Windows.Forms.TextBox()
        Me.txtMailAddress = New System.Windows.Forms.TextBox()
        Me.lblMailSubject = New System.Windows.Forms.Label()
        Me.grpFTPLogingDetails.SuspendLayout()
        Me.grpFTPServerDetails.SuspendLayout()
        Me.grpEmailDetails.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(168, 260)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 8
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(297, 260)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'grpFTPLogingDetails
        '
        Me.grpFTPLogingDetails.Controls.Add(Me.txtFTPPWD)
        Me.grpFTPLogingDetails.Controls.Add(Me.txtFTPUserName)
        Me.grpFTPLogingDetails.Controls.Add(Me.lblFTPPWD)
        Me.grpFTPLogingDetails.Controls.Add(Me.lblFTPUserName)
        Me.grpFTPLogingDetails.Location = New System.Drawing.Point(24, 145)
        Me.grpFTPLogingDetails.Name = "grpFTPLogingDetails"
        Me.grpFTPLogingDetails.Size = New System.Drawing.Size(499, 95)
        Me.grpFTPLogingDetails.TabIndex = 18
        Me.grpFTPLogingDetails.TabStop = False
        Me.grpFTPLogingDetails.Text = "grpFTPLogingDetails"
        Me.grpFTPLogingDetails.Visible = False
        '
        'txtFTPPWD
        '
        Me.txtFTPPWD.Location = New System.Drawing.Point(131, 55)
        Me.txtFTPPWD.Name = "txtFTPPWD"
        Me.txtFTPPWD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFTPPWD.Size = New System.Drawing.Size(100, 20)
        Me.txtFTPPWD.TabIndex = 7
        '
        'txtFTPUserName
        '
        Me.txtFTPUserName.Location = New System.Drawing.Point(131, 24)
        Me.txtFTPUserName.Name = "txtFTPUserName"
        Me.txtFTPUserName.Size = New System.Drawing.Size(100, 20)
        Me.txtFTPUserName.TabIndex = 6
        '
        'lblFTPPWD
        '
        Me.lblFTPPWD.AutoSize = True
        Me.lblFTPPWD.Location = New System.Drawing.Point(16, 59)
        Me.lblFTPPWD.Name = "lblFTPPWD"
        Me.lblFTPPWD.Size = New System.Drawing.Size(43, 13)
        Me.lblFTPPWD.TabIndex = 15
        Me.lblFTPPWD.Text = "lblPWD"
        '
        'lblFTPUserName
        '
        Me.lblFTPUserName.AutoSize = True
        Me.lblFTPUserName.Location = New System.Drawing.Point(16, 28)
        Me.lblFTPUserName.Name = "lblFTPUserName"
        Me.lblFTPUserName.Size = New System.Drawing.Size(67, 13)
        Me.lblFTPUserName.TabIndex = 14
        Me.lblFTPUserName.Text = "lblUserName"
        '
        'grpFTPServerDetails
        '
        Me.grpFTPServerDetails.Controls.Add(Me.btnHelp)
        Me.grpFTPServerDetails.Controls.Add(Me.txtFTPFolder)
        Me.grpFTPServerDetails.Controls.Add(Me.txtFTPPortNumber)
        Me.grpFTPServerDetails.Controls.Add(Me.txtFTPAddress)
        Me.grpFTPServerDetails.Controls.Add(Me.lblFTPFolder)
        Me.grpFTPServerDetails.Controls.Add(Me.lblFTPPortNumber)
        Me.grpFTPServerDetails.Controls.Add(Me.lblFTPAddress)
        Me.grpFTPServerDetails.Location = New System.Drawing.Point(25, 20)
        Me.grpFTPServerDetails.Name = "grpFTPServerDetails"
        Me.grpFTPServerDetails.Size = New System.Drawing.Size(499, 120)
        Me.grpFTPServerDetails.TabIndex = 17
        Me.grpFTPServerDetails.TabStop = False
        Me.grpFTPServerDetails.Text = "grpFTPServerDetails"
        Me.grpFTPServerDetails.Visible = False
        '
        'btnHelp
        '
        Me.btnHelp.BackgroundImage = My.Resources.Resources.help_browser
        Me.btnHelp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnHelp.Location = New System.Drawing.Point(465, 20)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(28, 26)
        Me.btnHelp.TabIndex = 20
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'txtFTPFolder
        '
        Me.txtFTPFolder.Location = New System.Drawing.Point(131, 85)
        Me.txtFTPFolder.Name = "txtFTPFolder"
        Me.txtFTPFolder.Size = New System.Drawing.Size(100, 20)
        Me.txtFTPFolder.TabIndex = 5
        '
        'txtFTPPortNumber
        '
        Me.txtFTPPortNumber.Location = New System.Drawing.Point(131, 54)
        Me.txtFTPPortNumber.Name = "txtFTPPortNumber"
        Me.txtFTPPortNumber.Size = New System.Drawing.Size(100, 20)
        Me.txtFTPPortNumber.TabIndex = 4
        '
        'txtFTPAddress
        '
        Me.txtFTPAddress.Location = New System.Drawing.Point(131, 23)
        Me.txtFTPAddress.Name = "txtFTPAddress"
        Me.txtFTPAddress.Size = New System.Drawing.Size(333, 20)
        Me.txtFTPAddress.TabIndex = 3
        '
        'lblFTPFolder
        '
        Me.lblFTPFolder.AutoSize = True
        Me.lblFTPFolder.Location = New System.Drawing.Point(16, 89)
        Me.lblFTPFolder.Name = "lblFTPFolder"
        Me.lblFTPFolder.Size = New System.Drawing.Size(77, 13)
        Me.lblFTPFolder.TabIndex = 18
        Me.lblFTPFolder.Text = "lblTargetFolder"
        '
        'lblFTPPortNumber
        '
        Me.lblFTPPortNumber.AutoSize = True
        Me.lblFTPPortNumber.Location = New System.Drawing.Point(16, 58)
        Me.lblFTPPortNumber.Name = "lblFTPPortNumber"
        Me.lblFTPPortNumber.Size = New System.Drawing.Size(73, 13)
        Me.lblFTPPortNumber.TabIndex = 17
        Me.lblFTPPortNumber.Text = "lblPortNumber"
        '
        'lblFTPAddress
        '
        Me.lblFTPAddress.AutoSize = True
        Me.lblFTPAddress.Location = New System.Drawing.Point(16, 27)
        Me.lblFTPAddress.Name = "lblFTPAddress"
        Me.lblFTPAddress.Size = New System.Drawing.Size(75, 13)
        Me.lblFTPAddress.TabIndex = 16
        Me.lblFTPAddress.Text = "lblFTPAddress"
        '
        'grpEmailDetails
        '
        Me.grpEmailDetails.Controls.Add(Me.btnMailAddress)
        Me.grpEmailDetails.Controls.Add(Me.txtMailSubject)
        Me.grpEmailDetails.Controls.Add(Me.txtMailAddress)
        Me.grpEmailDetails.Controls.Add(Me.lblMailSubject)
        Me.grpEmailDetails.Location = New System.Drawing.Point(25, 20)
        Me.grpEmailDetails.Name = "grpEmailDetails"
        Me.grpEmailDetails.Size = New System.Drawing.Size(499, 119)
        Me.grpEmailDetails.TabIndex = 19
        Me.grpEmailDetails.TabStop = False
        Me.grpEmailDetails.Text = "grpEmailDetails"
        '
        'btnMailAddress
        '
        Me.btnMailAddress.Location = New System.Drawing.Point(16, 37)
        Me.btnMailAddress.Name = "btnMailAddress"
        Me.btnMailAddress.Size = New System.Drawing.Size(109, 23)
        Me.btnMailAddress.TabIndex = 1
        Me.btnMailAddress.Text = "lblMailAddress"
        Me.btnMailAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMailAddress.UseVisualStyleBackColor = True
        '
        'txtMailSubject
        '
        Me.txtMailSubject.Location = New System.Drawing.Point(131, 70)
        Me.txtMailSubject.Name = "txtMailSubject"
        Me.txtMailSubject.Size = New System.Drawing.Size(333, 20)
        Me.txtMailSubject.TabIndex = 3
        '
        'txtMailAddress
        '
        Me.txtMailAddress.BackColor = System.Drawing.Color.White
        Me.txtMailAddress.Location = New System.Drawing.Point(131, 38)
        Me.txtMailAddress.Name = "txtMailAddress"
        Me.txtMailAddress.Size = New System.Drawing.Size(333, 20)
        Me.txtMailAddress.TabIndex = 2
        '
        'lblMailSubject
        '
        Me.lblMailSubject.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMailSubject.Location = New System.Drawing.Point(16, 70)
        Me.lblMailSubject.Name = "lblMailSubject"
        Me.lblMailSubject.Size = New System.Drawing.Size(109, 20)
        Me.lblMailSubject.TabIndex = 24
        Me.lblMailSubject.Text = "lblMailSubject"
        Me.lblMailSubject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmCollectTargetUploadSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(540, 302)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.grpFTPLogingDetails)
        Me.Controls.Add(Me.grpEmailDetails)
        Me.Controls.Add(Me.grpFTPServerDetails)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCollectTargetUploadSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmCollectTargetUploadSetup"
        Me.grpFTPLogingDetails.ResumeLayout(False)
        Me.grpFTPLogingDetails.PerformLayout()
        Me.grpFTPServerDetails.ResumeLayout(False)
        Me.grpFTPServerDetails.PerformLayout()
        Me.grpEmailDetails.ResumeLayout(False)
        Me.grpEmailDetails.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSave As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents grpFTPLogingDetails As GroupBox
    Friend WithEvents txtFTPPWD As TextBox
    Friend WithEvents txtFTPUserName As TextBox
    Friend WithEvents lblFTPPWD As Label
    Friend WithEvents lblFTPUserName As Label
    Friend WithEvents grpFTPServerDetails As GroupBox
    Friend WithEvents txtFTPFolder As TextBox
    Friend WithEvents txtFTPPortNumber As TextBox
    Friend WithEvents txtFTPAddress As TextBox
    Friend WithEvents lblFTPFolder As Label
    Friend WithEvents lblFTPPortNumber As Label
    Friend WithEvents lblFTPAddress As Label
    Friend WithEvents grpEmailDetails As GroupBox
    Friend WithEvents txtMailSubject As TextBox
    Friend WithEvents txtMailAddress As TextBox
    Friend WithEvents lblMailSubject As Label
    Friend WithEvents btnMailAddress As Button
    Friend WithEvents btnHelp As Button
End Class
