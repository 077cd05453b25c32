<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddListInternet
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents frafarm As System.Windows.Forms.GroupBox
	Public WithEvents lblDeviceName As System.Windows.Forms.Label
	Friend WithEvents cmdOk As System.Windows.Forms.Button
	Friend WithEvents cmdcancel As System.Windows.Forms.Button
	Public WithEvents fracontroller As System.Windows.Forms.GroupBox
	Friend WithEvents UpDnPrimery As System.Windows.Forms.NumericUpDown
	Public WithEvents _lblType_0 As System.Windows.Forms.Label
	Friend WithEvents lblSelectAccount As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents txtAccountName As System.Windows.Forms.TextBox
	Friend WithEvents txtFarmName As System.Windows.Forms.TextBox
	Friend WithEvents txtAccountPwd As System.Windows.Forms.TextBox
	Friend WithEvents txtDeviceSN As System.Windows.Forms.TextBox
	Public WithEvents lblDeviceSN As System.Windows.Forms.Label
    Friend WithEvents pnlDirect As System.Windows.Forms.Panel
    Friend WithEvents txtDirectIP As System.Windows.Forms.TextBox
    Public WithEvents lblDirectIPAdd As System.Windows.Forms.Label
    Friend WithEvents txtDirectPort As System.Windows.Forms.TextBox
    Friend WithEvents lblDirectPortNum As System.Windows.Forms.Label
    Friend WithEvents grpAccount As System.Windows.Forms.GroupBox
    Public WithEvents txtSensorDBAccountPWD As System.Windows.Forms.TextBox
    Public WithEvents txtSensorDBAccountName As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.frafarm = New System.Windows.Forms.GroupBox()
		Me.txtDeviceSN = New System.Windows.Forms.TextBox()
		Me.lblDeviceSN = New System.Windows.Forms.Label()
		Me.txtAccountPwd = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.txtAccountName = New System.Windows.Forms.TextBox()
		Me.txtFarmName = New System.Windows.Forms.TextBox()
		Me.lblSelectAccount = New System.Windows.Forms.Label()
		Me.lblDeviceName = New System.Windows.Forms.Label()
		Me.cmdOk = New System.Windows.Forms.Button()
		Me.cmdcancel = New System.Windows.Forms.Button()
		Me.fracontroller = New System.Windows.Forms.GroupBox()
		Me.UpDnPrimery = New System.Windows.Forms.NumericUpDown()
		Me._lblType_0 = New System.Windows.Forms.Label()
		Me.pnlDirect = New System.Windows.Forms.Panel()
		Me.txtDirectIP = New System.Windows.Forms.TextBox()
		Me.lblDirectIPAdd = New System.Windows.Forms.Label()
		Me.txtDirectPort = New System.Windows.Forms.TextBox()
		Me.lblDirectPortNum = New System.Windows.Forms.Label()
		Me.grpAccount = New System.Windows.Forms.GroupBox()
		Me.txtSensorDBAccountPWD = New System.Windows.Forms.TextBox()
		Me.txtSensorDBAccountName = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.frafarm.SuspendLayout()
		Me.fracontroller.SuspendLayout()
		CType(Me.UpDnPrimery, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlDirect.SuspendLayout()
		Me.grpAccount.SuspendLayout()
		Me.SuspendLayout()
		'
		'frafarm
		'
		Me.frafarm.BackColor = System.Drawing.SystemColors.Control
		Me.frafarm.Controls.Add(Me.txtDeviceSN)
		Me.frafarm.Controls.Add(Me.lblDeviceSN)
		Me.frafarm.Controls.Add(Me.txtAccountPwd)
		Me.frafarm.Controls.Add(Me.Label3)
		Me.frafarm.Controls.Add(Me.txtAccountName)
		Me.frafarm.Controls.Add(Me.txtFarmName)
		Me.frafarm.Controls.Add(Me.lblSelectAccount)
		Me.frafarm.Controls.Add(Me.lblDeviceName)
		Me.frafarm.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frafarm.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frafarm.Location = New System.Drawing.Point(3, 2)
		Me.frafarm.Name = "frafarm"
		Me.frafarm.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frafarm.Size = New System.Drawing.Size(312, 165)
		Me.frafarm.TabIndex = 55
		Me.frafarm.TabStop = False
		'
		'txtDeviceSN
		'
		Me.txtDeviceSN.Location = New System.Drawing.Point(117, 44)
		Me.txtDeviceSN.Name = "txtDeviceSN"
		Me.txtDeviceSN.Size = New System.Drawing.Size(114, 20)
		Me.txtDeviceSN.TabIndex = 2
		'
		'lblDeviceSN
		'
		Me.lblDeviceSN.BackColor = System.Drawing.SystemColors.Control
		Me.lblDeviceSN.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDeviceSN.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDeviceSN.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDeviceSN.Location = New System.Drawing.Point(7, 45)
		Me.lblDeviceSN.Name = "lblDeviceSN"
		Me.lblDeviceSN.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDeviceSN.Size = New System.Drawing.Size(89, 21)
		Me.lblDeviceSN.TabIndex = 31
		Me.lblDeviceSN.Text = "Device SN:"
		Me.lblDeviceSN.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'txtAccountPwd
		'
		Me.txtAccountPwd.Location = New System.Drawing.Point(117, 98)
		Me.txtAccountPwd.Name = "txtAccountPwd"
		Me.txtAccountPwd.Size = New System.Drawing.Size(114, 20)
		Me.txtAccountPwd.TabIndex = 4
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(7, 101)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(104, 14)
		Me.Label3.TabIndex = 29
		Me.Label3.Text = "Account Password:"
		'
		'txtAccountName
		'
		Me.txtAccountName.Location = New System.Drawing.Point(117, 71)
		Me.txtAccountName.Name = "txtAccountName"
		Me.txtAccountName.Size = New System.Drawing.Size(114, 20)
		Me.txtAccountName.TabIndex = 3
		'
		'txtFarmName
		'
		Me.txtFarmName.Location = New System.Drawing.Point(117, 16)
		Me.txtFarmName.Name = "txtFarmName"
		Me.txtFarmName.Size = New System.Drawing.Size(114, 20)
		Me.txtFarmName.TabIndex = 1
		'
		'lblSelectAccount
		'
		Me.lblSelectAccount.AutoSize = True
		Me.lblSelectAccount.Location = New System.Drawing.Point(7, 75)
		Me.lblSelectAccount.Name = "lblSelectAccount"
		Me.lblSelectAccount.Size = New System.Drawing.Size(81, 14)
		Me.lblSelectAccount.TabIndex = 10
		Me.lblSelectAccount.Text = "Account Name:"
		'
		'lblDeviceName
		'
		Me.lblDeviceName.BackColor = System.Drawing.SystemColors.Control
		Me.lblDeviceName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDeviceName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDeviceName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDeviceName.Location = New System.Drawing.Point(7, 17)
		Me.lblDeviceName.Name = "lblDeviceName"
		Me.lblDeviceName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDeviceName.Size = New System.Drawing.Size(89, 21)
		Me.lblDeviceName.TabIndex = 9
		Me.lblDeviceName.Text = "Farm Name:"
		Me.lblDeviceName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'cmdOk
		'
		Me.cmdOk.Location = New System.Drawing.Point(158, 185)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.Size = New System.Drawing.Size(80, 24)
		Me.cmdOk.TabIndex = 8
		Me.cmdOk.Text = "OK"
		'
		'cmdcancel
		'
		Me.cmdcancel.Location = New System.Drawing.Point(258, 185)
		Me.cmdcancel.Name = "cmdcancel"
		Me.cmdcancel.Size = New System.Drawing.Size(82, 24)
		Me.cmdcancel.TabIndex = 9
		Me.cmdcancel.Text = "Cancel"
		'
		'fracontroller
		'
		Me.fracontroller.BackColor = System.Drawing.SystemColors.Control
		Me.fracontroller.Controls.Add(Me.grpAccount)
		Me.fracontroller.Controls.Add(Me.UpDnPrimery)
		Me.fracontroller.Controls.Add(Me._lblType_0)
		Me.fracontroller.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fracontroller.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fracontroller.Location = New System.Drawing.Point(330, 3)
		Me.fracontroller.Name = "fracontroller"
		Me.fracontroller.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fracontroller.Size = New System.Drawing.Size(155, 164)
		Me.fracontroller.TabIndex = 66
		Me.fracontroller.TabStop = False
		Me.fracontroller.Text = "Set Number of controllers"
		'
		'UpDnPrimery
		'
		Me.UpDnPrimery.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.UpDnPrimery.Location = New System.Drawing.Point(100, 23)
		Me.UpDnPrimery.Maximum = New Decimal(New Integer() {63, 0, 0, 0})
		Me.UpDnPrimery.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.UpDnPrimery.Name = "UpDnPrimery"
		Me.UpDnPrimery.Size = New System.Drawing.Size(48, 21)
		Me.UpDnPrimery.TabIndex = 7
		Me.UpDnPrimery.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.UpDnPrimery.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'_lblType_0
		'
		Me._lblType_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblType_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblType_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblType_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblType_0.Location = New System.Drawing.Point(9, 25)
		Me._lblType_0.Name = "_lblType_0"
		Me._lblType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblType_0.Size = New System.Drawing.Size(85, 17)
		Me._lblType_0.TabIndex = 19
		Me._lblType_0.Text = "Controllers"
		'
		'pnlDirect
		'
		Me.pnlDirect.Controls.Add(Me.txtDirectIP)
		Me.pnlDirect.Controls.Add(Me.lblDirectIPAdd)
		Me.pnlDirect.Controls.Add(Me.txtDirectPort)
		Me.pnlDirect.Controls.Add(Me.lblDirectPortNum)
		Me.pnlDirect.Location = New System.Drawing.Point(9, 36)
		Me.pnlDirect.Name = "pnlDirect"
		Me.pnlDirect.Size = New System.Drawing.Size(270, 106)
		Me.pnlDirect.TabIndex = 17
		Me.pnlDirect.Visible = False
		'
		'txtDirectIP
		'
		Me.txtDirectIP.Location = New System.Drawing.Point(111, 6)
		Me.txtDirectIP.Name = "txtDirectIP"
		Me.txtDirectIP.Size = New System.Drawing.Size(114, 20)
		Me.txtDirectIP.TabIndex = 5
		'
		'lblDirectIPAdd
		'
		Me.lblDirectIPAdd.BackColor = System.Drawing.SystemColors.Control
		Me.lblDirectIPAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDirectIPAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDirectIPAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDirectIPAdd.Location = New System.Drawing.Point(41, 7)
		Me.lblDirectIPAdd.Name = "lblDirectIPAdd"
		Me.lblDirectIPAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDirectIPAdd.Size = New System.Drawing.Size(18, 21)
		Me.lblDirectIPAdd.TabIndex = 35
		Me.lblDirectIPAdd.Text = "IP:"
		Me.lblDirectIPAdd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'txtDirectPort
		'
		Me.txtDirectPort.Location = New System.Drawing.Point(111, 33)
		Me.txtDirectPort.Name = "txtDirectPort"
		Me.txtDirectPort.Size = New System.Drawing.Size(114, 20)
		Me.txtDirectPort.TabIndex = 6
		'
		'lblDirectPortNum
		'
		Me.lblDirectPortNum.AutoSize = True
		Me.lblDirectPortNum.Location = New System.Drawing.Point(30, 37)
		Me.lblDirectPortNum.Name = "lblDirectPortNum"
		Me.lblDirectPortNum.Size = New System.Drawing.Size(29, 13)
		Me.lblDirectPortNum.TabIndex = 34
		Me.lblDirectPortNum.Text = "Port:"
		'
		'grpAccount
		'
		Me.grpAccount.Controls.Add(Me.txtSensorDBAccountPWD)
		Me.grpAccount.Controls.Add(Me.txtSensorDBAccountName)
		Me.grpAccount.Controls.Add(Me.Label1)
		Me.grpAccount.Controls.Add(Me.Label2)
		Me.grpAccount.Location = New System.Drawing.Point(2, 66)
		Me.grpAccount.Name = "grpAccount"
		Me.grpAccount.Size = New System.Drawing.Size(150, 86)
		Me.grpAccount.TabIndex = 29
		Me.grpAccount.TabStop = False
		Me.grpAccount.Text = "Upload To Account:"
		Me.grpAccount.Visible = False
		'
		'txtSensorDBAccountPWD
		'
		Me.txtSensorDBAccountPWD.AcceptsReturn = True
		Me.txtSensorDBAccountPWD.BackColor = System.Drawing.SystemColors.Window
		Me.txtSensorDBAccountPWD.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSensorDBAccountPWD.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSensorDBAccountPWD.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSensorDBAccountPWD.Location = New System.Drawing.Point(64, 57)
		Me.txtSensorDBAccountPWD.MaxLength = 0
		Me.txtSensorDBAccountPWD.Name = "txtSensorDBAccountPWD"
		Me.txtSensorDBAccountPWD.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSensorDBAccountPWD.Size = New System.Drawing.Size(74, 20)
		Me.txtSensorDBAccountPWD.TabIndex = 35
		'
		'txtSensorDBAccountName
		'
		Me.txtSensorDBAccountName.AcceptsReturn = True
		Me.txtSensorDBAccountName.BackColor = System.Drawing.SystemColors.Window
		Me.txtSensorDBAccountName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSensorDBAccountName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSensorDBAccountName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSensorDBAccountName.Location = New System.Drawing.Point(64, 28)
		Me.txtSensorDBAccountName.MaxLength = 0
		Me.txtSensorDBAccountName.Name = "txtSensorDBAccountName"
		Me.txtSensorDBAccountName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSensorDBAccountName.Size = New System.Drawing.Size(74, 20)
		Me.txtSensorDBAccountName.TabIndex = 33
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(17, 57)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(30, 21)
		Me.Label1.TabIndex = 34
		Me.Label1.Text = "PWD:"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 23)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(51, 31)
		Me.Label2.TabIndex = 32
		Me.Label2.Text = "Account Name"
		'
		'frmAddListInternet
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(498, 233)
		Me.Controls.Add(Me.fracontroller)
		Me.Controls.Add(Me.cmdcancel)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.pnlDirect)
		Me.Controls.Add(Me.frafarm)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Name = "frmAddListInternet"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmAddListInternet"
		Me.frafarm.ResumeLayout(False)
		Me.frafarm.PerformLayout()
		Me.fracontroller.ResumeLayout(False)
		CType(Me.UpDnPrimery, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlDirect.ResumeLayout(False)
		Me.pnlDirect.PerformLayout()
		Me.grpAccount.ResumeLayout(False)
		Me.grpAccount.PerformLayout()
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
