<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddListModem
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
	Public WithEvents _lblType_0 As System.Windows.Forms.Label
	Public WithEvents fracontroller As System.Windows.Forms.GroupBox
    Public WithEvents txtphone As System.Windows.Forms.TextBox
    Public WithEvents txtname As System.Windows.Forms.TextBox
    Public WithEvents txtnumber As System.Windows.Forms.TextBox
    Public WithEvents lblphone As System.Windows.Forms.Label
    Public WithEvents lblFarmName As System.Windows.Forms.Label
    Public WithEvents lblnumber As System.Windows.Forms.Label
    Public WithEvents frafarm As System.Windows.Forms.GroupBox
    Friend WithEvents cmdcancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents grpAccount As System.Windows.Forms.GroupBox
    Public WithEvents txtSensorDBAccountPWD As System.Windows.Forms.TextBox
    Public WithEvents txtSensorDBAccountName As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents UpDnPrimery As System.Windows.Forms.NumericUpDown
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddListModem))
        Me.fracontroller = New System.Windows.Forms.GroupBox()
        Me.grpAccount = New System.Windows.Forms.GroupBox()
        Me.txtSensorDBAccountPWD = New System.Windows.Forms.TextBox()
        Me.txtSensorDBAccountName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UpDnPrimery = New System.Windows.Forms.NumericUpDown()
        Me._lblType_0 = New System.Windows.Forms.Label()
        Me.frafarm = New System.Windows.Forms.GroupBox()
        Me.txtphone = New System.Windows.Forms.TextBox()
        Me.txtname = New System.Windows.Forms.TextBox()
        Me.txtnumber = New System.Windows.Forms.TextBox()
        Me.lblphone = New System.Windows.Forms.Label()
        Me.lblFarmName = New System.Windows.Forms.Label()
        Me.lblnumber = New System.Windows.Forms.Label()
        Me.cmdcancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.fracontroller.SuspendLayout()
        Me.grpAccount.SuspendLayout()
        CType(Me.UpDnPrimery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frafarm.SuspendLayout()
        Me.SuspendLayout()
        '
        'fracontroller
        '
        Me.fracontroller.BackColor = System.Drawing.SystemColors.Control
        Me.fracontroller.Controls.Add(Me.grpAccount)
        Me.fracontroller.Controls.Add(Me.UpDnPrimery)
        Me.fracontroller.Controls.Add(Me._lblType_0)
        Me.fracontroller.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fracontroller.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fracontroller.Location = New System.Drawing.Point(292, 2)
        Me.fracontroller.Name = "fracontroller"
        Me.fracontroller.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fracontroller.Size = New System.Drawing.Size(169, 154)
        Me.fracontroller.TabIndex = 2
        Me.fracontroller.TabStop = False
        Me.fracontroller.Text = "Set Number of controllers"
        '
        'grpAccount
        '
        Me.grpAccount.Controls.Add(Me.txtSensorDBAccountPWD)
        Me.grpAccount.Controls.Add(Me.txtSensorDBAccountName)
        Me.grpAccount.Controls.Add(Me.Label1)
        Me.grpAccount.Controls.Add(Me.Label2)
        Me.grpAccount.Location = New System.Drawing.Point(11, 58)
        Me.grpAccount.Name = "grpAccount"
        Me.grpAccount.Size = New System.Drawing.Size(150, 86)
        Me.grpAccount.TabIndex = 28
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
        'UpDnPrimery
        '
        Me.UpDnPrimery.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.UpDnPrimery.Location = New System.Drawing.Point(113, 24)
        Me.UpDnPrimery.Maximum = New Decimal(New Integer() {63, 0, 0, 0})
        Me.UpDnPrimery.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UpDnPrimery.Name = "UpDnPrimery"
        Me.UpDnPrimery.Size = New System.Drawing.Size(48, 21)
        Me.UpDnPrimery.TabIndex = 27
        Me.UpDnPrimery.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.UpDnPrimery.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        '_lblType_0
        '
        Me._lblType_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblType_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblType_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblType_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblType_0.Location = New System.Drawing.Point(8, 26)
        Me._lblType_0.Name = "_lblType_0"
        Me._lblType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblType_0.Size = New System.Drawing.Size(85, 17)
        Me._lblType_0.TabIndex = 19
        Me._lblType_0.Text = "Controllers"
        '
        'frafarm
        '
        Me.frafarm.BackColor = System.Drawing.SystemColors.Control
        Me.frafarm.Controls.Add(Me.txtphone)
        Me.frafarm.Controls.Add(Me.txtname)
        Me.frafarm.Controls.Add(Me.txtnumber)
        Me.frafarm.Controls.Add(Me.lblphone)
        Me.frafarm.Controls.Add(Me.lblFarmName)
        Me.frafarm.Controls.Add(Me.lblnumber)
        Me.frafarm.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frafarm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frafarm.Location = New System.Drawing.Point(2, 2)
        Me.frafarm.Name = "frafarm"
        Me.frafarm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frafarm.Size = New System.Drawing.Size(285, 154)
        Me.frafarm.TabIndex = 1
        Me.frafarm.TabStop = False
        '
        'txtphone
        '
        Me.txtphone.AcceptsReturn = True
        Me.txtphone.BackColor = System.Drawing.SystemColors.Window
        Me.txtphone.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtphone.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtphone.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtphone.Location = New System.Drawing.Point(100, 92)
        Me.txtphone.MaxLength = 0
        Me.txtphone.Name = "txtphone"
        Me.txtphone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtphone.Size = New System.Drawing.Size(175, 20)
        Me.txtphone.TabIndex = 10
        '
        'txtname
        '
        Me.txtname.AcceptsReturn = True
        Me.txtname.BackColor = System.Drawing.SystemColors.Window
        Me.txtname.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtname.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtname.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtname.Location = New System.Drawing.Point(100, 58)
        Me.txtname.MaxLength = 0
        Me.txtname.Name = "txtname"
        Me.txtname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtname.Size = New System.Drawing.Size(175, 20)
        Me.txtname.TabIndex = 8
        '
        'txtnumber
        '
        Me.txtnumber.AcceptsReturn = True
        Me.txtnumber.BackColor = System.Drawing.SystemColors.Window
        Me.txtnumber.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtnumber.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtnumber.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtnumber.Location = New System.Drawing.Point(100, 24)
        Me.txtnumber.MaxLength = 4
        Me.txtnumber.Name = "txtnumber"
        Me.txtnumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtnumber.Size = New System.Drawing.Size(65, 20)
        Me.txtnumber.TabIndex = 6
        Me.txtnumber.Visible = False
        '
        'lblphone
        '
        Me.lblphone.BackColor = System.Drawing.SystemColors.Control
        Me.lblphone.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblphone.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblphone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblphone.Location = New System.Drawing.Point(10, 92)
        Me.lblphone.Name = "lblphone"
        Me.lblphone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblphone.Size = New System.Drawing.Size(89, 21)
        Me.lblphone.TabIndex = 9
        Me.lblphone.Text = "Phone #"
        '
        'lblFarmName
        '
        Me.lblFarmName.BackColor = System.Drawing.SystemColors.Control
        Me.lblFarmName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFarmName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFarmName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFarmName.Location = New System.Drawing.Point(10, 58)
        Me.lblFarmName.Name = "lblFarmName"
        Me.lblFarmName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFarmName.Size = New System.Drawing.Size(89, 21)
        Me.lblFarmName.TabIndex = 7
        Me.lblFarmName.Text = "Farm Name"
        '
        'lblnumber
        '
        Me.lblnumber.BackColor = System.Drawing.SystemColors.Control
        Me.lblnumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblnumber.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnumber.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblnumber.Location = New System.Drawing.Point(10, 24)
        Me.lblnumber.Name = "lblnumber"
        Me.lblnumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblnumber.Size = New System.Drawing.Size(89, 21)
        Me.lblnumber.TabIndex = 5
        Me.lblnumber.Text = "Label1"
        Me.lblnumber.Visible = False
        '
        'cmdcancel
        '
        Me.cmdcancel.Location = New System.Drawing.Point(247, 171)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.Size = New System.Drawing.Size(82, 24)
        Me.cmdcancel.TabIndex = 22
        Me.cmdcancel.Text = "Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(140, 171)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 24)
        Me.cmdOk.TabIndex = 23
        Me.cmdOk.Text = "OK"
        '
        'frmAddListModem
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(469, 210)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdcancel)
        Me.Controls.Add(Me.fracontroller)
        Me.Controls.Add(Me.frafarm)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 20)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddListModem"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.fracontroller.ResumeLayout(False)
        Me.grpAccount.ResumeLayout(False)
        Me.grpAccount.PerformLayout()
        CType(Me.UpDnPrimery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frafarm.ResumeLayout(False)
        Me.frafarm.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
