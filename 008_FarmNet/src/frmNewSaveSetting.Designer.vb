<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewSaveSetting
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
        Me.lblHouses = New System.Windows.Forms.Label
        Me.clbHouses = New System.Windows.Forms.CheckedListBox
        Me.lblFolder = New System.Windows.Forms.Label
        Me.txtFolder = New System.Windows.Forms.TextBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.lblFileName = New System.Windows.Forms.Label
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.lblHouseInProcess = New System.Windows.Forms.Label
        Me.lblTableInProcess = New System.Windows.Forms.Label
        Me.prgTables = New System.Windows.Forms.ProgressBar
        Me.btnStart = New System.Windows.Forms.Button
        Me.btnAbort = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.SuspendLayout()
        '
        'lblHouses
        '
        Me.lblHouses.Location = New System.Drawing.Point(12, 9)
        Me.lblHouses.Name = "lblHouses"
        Me.lblHouses.Size = New System.Drawing.Size(400, 18)
        Me.lblHouses.TabIndex = 0
        Me.lblHouses.Text = "Houses to download:"
        '
        'clbHouses
        '
        Me.clbHouses.Location = New System.Drawing.Point(12, 28)
        Me.clbHouses.Name = "clbHouses"
        Me.clbHouses.Size = New System.Drawing.Size(400, 150)
        Me.clbHouses.TabIndex = 1
        Me.clbHouses.CheckOnClick = True
        '
        'lblFolder
        '
        Me.lblFolder.Location = New System.Drawing.Point(12, 186)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(400, 18)
        Me.lblFolder.TabIndex = 2
        Me.lblFolder.Text = "Target folder:"
        '
        'txtFolder
        '
        Me.txtFolder.Location = New System.Drawing.Point(12, 205)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(319, 20)
        Me.txtFolder.TabIndex = 3
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(337, 203)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 24)
        Me.btnBrowse.TabIndex = 4
        Me.btnBrowse.Text = "Browse..."
        '
        'lblFileName
        '
        Me.lblFileName.Location = New System.Drawing.Point(12, 233)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(400, 18)
        Me.lblFileName.TabIndex = 5
        Me.lblFileName.Text = "Setting file name:"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(12, 252)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(400, 20)
        Me.txtFileName.TabIndex = 6
        '
        'lblHouseInProcess
        '
        Me.lblHouseInProcess.Location = New System.Drawing.Point(12, 282)
        Me.lblHouseInProcess.Name = "lblHouseInProcess"
        Me.lblHouseInProcess.Size = New System.Drawing.Size(400, 18)
        Me.lblHouseInProcess.TabIndex = 7
        '
        'lblTableInProcess
        '
        Me.lblTableInProcess.Location = New System.Drawing.Point(12, 302)
        Me.lblTableInProcess.Name = "lblTableInProcess"
        Me.lblTableInProcess.Size = New System.Drawing.Size(400, 18)
        Me.lblTableInProcess.TabIndex = 8
        '
        'prgTables
        '
        Me.prgTables.Location = New System.Drawing.Point(12, 324)
        Me.prgTables.Name = "prgTables"
        Me.prgTables.Size = New System.Drawing.Size(400, 20)
        Me.prgTables.TabIndex = 9
        Me.prgTables.Step = 1
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(175, 380)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 28)
        Me.btnStart.TabIndex = 10
        Me.btnStart.Text = "Start"
        '
        'btnAbort
        '
        Me.btnAbort.Location = New System.Drawing.Point(256, 380)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(75, 28)
        Me.btnAbort.TabIndex = 11
        Me.btnAbort.Text = "Abort"
        Me.btnAbort.Enabled = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(337, 380)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 28)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "Close"
        '
        'dlgFolder
        '
        '
        'frmNewSaveSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 420)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnAbort)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.prgTables)
        Me.Controls.Add(Me.lblTableInProcess)
        Me.Controls.Add(Me.lblHouseInProcess)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtFolder)
        Me.Controls.Add(Me.lblFolder)
        Me.Controls.Add(Me.clbHouses)
        Me.Controls.Add(Me.lblHouses)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "frmNewSaveSetting"
        Me.Text = "Download Settings From Controllers"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblHouses As System.Windows.Forms.Label
    Friend WithEvents clbHouses As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblFolder As System.Windows.Forms.Label
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents lblHouseInProcess As System.Windows.Forms.Label
    Friend WithEvents lblTableInProcess As System.Windows.Forms.Label
    Friend WithEvents prgTables As System.Windows.Forms.ProgressBar
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnAbort As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dlgFolder As System.Windows.Forms.FolderBrowserDialog
End Class
