<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUploadSettingToController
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
        Me.lblFile = New System.Windows.Forms.Label
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.lblMap = New System.Windows.Forms.Label
        Me.grdUploadMap = New System.Windows.Forms.DataGridView
        Me.lblHouseInProcess = New System.Windows.Forms.Label
        Me.lblTableInProcess = New System.Windows.Forms.Label
        Me.prgTables = New System.Windows.Forms.ProgressBar
        Me.btnStart = New System.Windows.Forms.Button
        Me.btnAbort = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog
        CType(Me.grdUploadMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFile
        '
        Me.lblFile.Location = New System.Drawing.Point(12, 9)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(400, 18)
        Me.lblFile.TabIndex = 0
        Me.lblFile.Text = "Setting file:"
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(12, 28)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(319, 20)
        Me.txtFile.TabIndex = 1
        Me.txtFile.ReadOnly = True
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(337, 26)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 24)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse..."
        '
        'lblMap
        '
        Me.lblMap.Location = New System.Drawing.Point(12, 58)
        Me.lblMap.Name = "lblMap"
        Me.lblMap.Size = New System.Drawing.Size(400, 18)
        Me.lblMap.TabIndex = 3
        Me.lblMap.Text = "Load each house from the house of the file:"
        '
        'grdUploadMap
        '
        Me.grdUploadMap.Location = New System.Drawing.Point(12, 78)
        Me.grdUploadMap.Name = "grdUploadMap"
        Me.grdUploadMap.Size = New System.Drawing.Size(400, 190)
        Me.grdUploadMap.TabIndex = 4
        Me.grdUploadMap.AllowUserToAddRows = False
        Me.grdUploadMap.AllowUserToDeleteRows = False
        Me.grdUploadMap.RowHeadersVisible = False
        Me.grdUploadMap.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'lblHouseInProcess
        '
        Me.lblHouseInProcess.Location = New System.Drawing.Point(12, 282)
        Me.lblHouseInProcess.Name = "lblHouseInProcess"
        Me.lblHouseInProcess.Size = New System.Drawing.Size(400, 18)
        Me.lblHouseInProcess.TabIndex = 5
        '
        'lblTableInProcess
        '
        Me.lblTableInProcess.Location = New System.Drawing.Point(12, 302)
        Me.lblTableInProcess.Name = "lblTableInProcess"
        Me.lblTableInProcess.Size = New System.Drawing.Size(400, 18)
        Me.lblTableInProcess.TabIndex = 6
        '
        'prgTables
        '
        Me.prgTables.Location = New System.Drawing.Point(12, 324)
        Me.prgTables.Name = "prgTables"
        Me.prgTables.Size = New System.Drawing.Size(400, 20)
        Me.prgTables.TabIndex = 7
        Me.prgTables.Step = 1
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(175, 380)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 28)
        Me.btnStart.TabIndex = 8
        Me.btnStart.Text = "Start"
        '
        'btnAbort
        '
        Me.btnAbort.Location = New System.Drawing.Point(256, 380)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(75, 28)
        Me.btnAbort.TabIndex = 9
        Me.btnAbort.Text = "Abort"
        Me.btnAbort.Enabled = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(337, 380)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 28)
        Me.btnClose.TabIndex = 10
        Me.btnClose.Text = "Close"
        '
        'dlgOpenFile
        '
        Me.dlgOpenFile.Filter = "Setting files (*.set)|*.set"
        '
        'frmUploadSettingToController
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
        Me.Controls.Add(Me.grdUploadMap)
        Me.Controls.Add(Me.lblMap)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.lblFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "frmUploadSettingToController"
        Me.Text = "Upload Settings To Controllers"
        CType(Me.grdUploadMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lblMap As System.Windows.Forms.Label
    Friend WithEvents grdUploadMap As System.Windows.Forms.DataGridView
    Friend WithEvents lblHouseInProcess As System.Windows.Forms.Label
    Friend WithEvents lblTableInProcess As System.Windows.Forms.Label
    Friend WithEvents prgTables As System.Windows.Forms.ProgressBar
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnAbort As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
End Class
