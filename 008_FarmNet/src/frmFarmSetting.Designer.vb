<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFarmSetting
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
        Me.btnNext = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblWizardHeader = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbCommOptions = New System.Windows.Forms.ComboBox()
        Me.lblCommunicationOption = New System.Windows.Forms.Label()
        Me.txtFarmOwner = New System.Windows.Forms.TextBox()
        Me.lblFarmOwner = New System.Windows.Forms.Label()
        Me.cmbNOFControllers = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFarmName = New System.Windows.Forms.TextBox()
        Me.lblFarmName = New System.Windows.Forms.Label()
        Me.cmbDefaultComm = New System.Windows.Forms.ComboBox()
        Me.lblDefaultConnection = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.cmbNOFControllers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(199, 301)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 9
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.lblWizardHeader)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(410, 83)
        Me.Panel1.TabIndex = 10
        '
        'lblWizardHeader
        '
        Me.lblWizardHeader.AutoSize = True
        Me.lblWizardHeader.Location = New System.Drawing.Point(117, 35)
        Me.lblWizardHeader.Name = "lblWizardHeader"
        Me.lblWizardHeader.Size = New System.Drawing.Size(177, 13)
        Me.lblWizardHeader.TabIndex = 1
        Me.lblWizardHeader.Text = "Welcome To Farm Definition Wizard"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbDefaultComm)
        Me.GroupBox1.Controls.Add(Me.lblDefaultConnection)
        Me.GroupBox1.Controls.Add(Me.cmbCommOptions)
        Me.GroupBox1.Controls.Add(Me.lblCommunicationOption)
        Me.GroupBox1.Controls.Add(Me.txtFarmOwner)
        Me.GroupBox1.Controls.Add(Me.lblFarmOwner)
        Me.GroupBox1.Controls.Add(Me.cmbNOFControllers)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtFarmName)
        Me.GroupBox1.Controls.Add(Me.lblFarmName)
        Me.GroupBox1.Location = New System.Drawing.Point(22, 99)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(367, 181)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'cmbCommOptions
        '
        Me.cmbCommOptions.FormattingEnabled = True
        Me.cmbCommOptions.Location = New System.Drawing.Point(198, 104)
        Me.cmbCommOptions.Name = "cmbCommOptions"
        Me.cmbCommOptions.Size = New System.Drawing.Size(121, 21)
        Me.cmbCommOptions.TabIndex = 16
        '
        'lblCommunicationOption
        '
        Me.lblCommunicationOption.AutoSize = True
        Me.lblCommunicationOption.Location = New System.Drawing.Point(47, 108)
        Me.lblCommunicationOption.Name = "lblCommunicationOption"
        Me.lblCommunicationOption.Size = New System.Drawing.Size(144, 13)
        Me.lblCommunicationOption.TabIndex = 15
        Me.lblCommunicationOption.Text = "Farm Communication Options"
        '
        'txtFarmOwner
        '
        Me.txtFarmOwner.Location = New System.Drawing.Point(198, 78)
        Me.txtFarmOwner.Name = "txtFarmOwner"
        Me.txtFarmOwner.Size = New System.Drawing.Size(121, 20)
        Me.txtFarmOwner.TabIndex = 14
        '
        'lblFarmOwner
        '
        Me.lblFarmOwner.AutoSize = True
        Me.lblFarmOwner.Location = New System.Drawing.Point(47, 82)
        Me.lblFarmOwner.Name = "lblFarmOwner"
        Me.lblFarmOwner.Size = New System.Drawing.Size(111, 13)
        Me.lblFarmOwner.TabIndex = 13
        Me.lblFarmOwner.Text = "Farm Owner/Manager"
        '
        'cmbNOFControllers
        '
        Me.cmbNOFControllers.Location = New System.Drawing.Point(271, 48)
        Me.cmbNOFControllers.Name = "cmbNOFControllers"
        Me.cmbNOFControllers.Size = New System.Drawing.Size(48, 20)
        Me.cmbNOFControllers.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(47, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Number Of Controllers"
        '
        'txtFarmName
        '
        Me.txtFarmName.Location = New System.Drawing.Point(198, 23)
        Me.txtFarmName.Name = "txtFarmName"
        Me.txtFarmName.Size = New System.Drawing.Size(121, 20)
        Me.txtFarmName.TabIndex = 10
        '
        'lblFarmName
        '
        Me.lblFarmName.AutoSize = True
        Me.lblFarmName.Location = New System.Drawing.Point(47, 27)
        Me.lblFarmName.Name = "lblFarmName"
        Me.lblFarmName.Size = New System.Drawing.Size(61, 13)
        Me.lblFarmName.TabIndex = 9
        Me.lblFarmName.Text = "Farm Name"
        '
        'cmbDefaultComm
        '
        Me.cmbDefaultComm.FormattingEnabled = True
        Me.cmbDefaultComm.Location = New System.Drawing.Point(198, 131)
        Me.cmbDefaultComm.Name = "cmbDefaultComm"
        Me.cmbDefaultComm.Size = New System.Drawing.Size(121, 21)
        Me.cmbDefaultComm.TabIndex = 22
        '
        'lblDefaultConnection
        '
        Me.lblDefaultConnection.AutoSize = True
        Me.lblDefaultConnection.Location = New System.Drawing.Point(47, 135)
        Me.lblDefaultConnection.Name = "lblDefaultConnection"
        Me.lblDefaultConnection.Size = New System.Drawing.Size(143, 13)
        Me.lblDefaultConnection.TabIndex = 21
        Me.lblDefaultConnection.Text = "Default Communication Type"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(87, 301)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'frmFarmSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(410, 354)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnNext)
        Me.Name = "frmFarmSetting"
        Me.Text = "Farm Definition Wizard"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.cmbNOFControllers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnNext As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblWizardHeader As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cmbDefaultComm As ComboBox
    Friend WithEvents lblDefaultConnection As Label
    Friend WithEvents cmbCommOptions As ComboBox
    Friend WithEvents lblCommunicationOption As Label
    Friend WithEvents txtFarmOwner As TextBox
    Friend WithEvents lblFarmOwner As Label
    Friend WithEvents cmbNOFControllers As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents txtFarmName As TextBox
    Friend WithEvents lblFarmName As Label
    Friend WithEvents Button1 As Button
End Class
