<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNetworkSetup
    Inherits FarmNet.modMain.ConnectionForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblConnection = New System.Windows.Forms.Label
        Me.cmbConnection = New System.Windows.Forms.ComboBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.cmbPort = New System.Windows.Forms.ComboBox
        Me.lblBaudRate = New System.Windows.Forms.Label
        Me.cmbBaudRate = New System.Windows.Forms.ComboBox
        Me.lblModem = New System.Windows.Forms.Label
        Me.cmbModem = New System.Windows.Forms.ComboBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblConnection
        '
        Me.lblConnection.Location = New System.Drawing.Point(12, 15)
        Me.lblConnection.Name = "lblConnection"
        Me.lblConnection.Size = New System.Drawing.Size(120, 20)
        '
        'cmbConnection
        '
        Me.cmbConnection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConnection.Location = New System.Drawing.Point(140, 12)
        Me.cmbConnection.Name = "cmbConnection"
        Me.cmbConnection.Size = New System.Drawing.Size(180, 21)
        Me.cmbConnection.TabIndex = 0
        '
        'lblPort
        '
        Me.lblPort.Location = New System.Drawing.Point(12, 45)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(120, 20)
        '
        'cmbPort
        '
        Me.cmbPort.Location = New System.Drawing.Point(140, 42)
        Me.cmbPort.Name = "cmbPort"
        Me.cmbPort.Size = New System.Drawing.Size(180, 21)
        Me.cmbPort.TabIndex = 1
        '
        'lblBaudRate
        '
        Me.lblBaudRate.Location = New System.Drawing.Point(12, 75)
        Me.lblBaudRate.Name = "lblBaudRate"
        Me.lblBaudRate.Size = New System.Drawing.Size(120, 20)
        '
        'cmbBaudRate
        '
        Me.cmbBaudRate.Location = New System.Drawing.Point(140, 72)
        Me.cmbBaudRate.Name = "cmbBaudRate"
        Me.cmbBaudRate.Size = New System.Drawing.Size(180, 21)
        Me.cmbBaudRate.TabIndex = 2
        '
        'lblModem
        '
        Me.lblModem.Location = New System.Drawing.Point(12, 105)
        Me.lblModem.Name = "lblModem"
        Me.lblModem.Size = New System.Drawing.Size(120, 20)
        '
        'cmbModem
        '
        Me.cmbModem.Location = New System.Drawing.Point(140, 102)
        Me.cmbModem.Name = "cmbModem"
        Me.cmbModem.Size = New System.Drawing.Size(180, 21)
        Me.cmbModem.TabIndex = 3
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(164, 140)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.TabIndex = 4
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(245, 140)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 5
        '
        'frmNetworkSetup
        '
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(334, 177)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblConnection, Me.cmbConnection, Me.lblPort, Me.cmbPort, Me.lblBaudRate, Me.cmbBaudRate, Me.lblModem, Me.cmbModem, Me.btnOk, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNetworkSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblConnection As System.Windows.Forms.Label
    Friend WithEvents cmbConnection As System.Windows.Forms.ComboBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents cmbPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblBaudRate As System.Windows.Forms.Label
    Friend WithEvents cmbBaudRate As System.Windows.Forms.ComboBox
    Friend WithEvents lblModem As System.Windows.Forms.Label
    Friend WithEvents cmbModem As System.Windows.Forms.ComboBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
