<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewCollect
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
        Me.tvHouses = New System.Windows.Forms.TreeView
        Me.lblHouseNum = New System.Windows.Forms.Label
        Me.prgPlusHouse = New System.Windows.Forms.ProgressBar
        Me.txtTableName = New System.Windows.Forms.TextBox
        Me.prgTable = New System.Windows.Forms.ProgressBar
        Me.lblProgressBar = New System.Windows.Forms.Label
        Me.lblFiles = New System.Windows.Forms.Label
        Me.prgBarFiles = New System.Windows.Forms.ProgressBar
        Me.btnStart = New System.Windows.Forms.Button
        Me.btnAbort = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'tvHouses
        '
        Me.tvHouses.CheckBoxes = True
        Me.tvHouses.Location = New System.Drawing.Point(12, 12)
        Me.tvHouses.Name = "tvHouses"
        Me.tvHouses.Size = New System.Drawing.Size(460, 220)
        Me.tvHouses.TabIndex = 0
        '
        'lblHouseNum
        '
        Me.lblHouseNum.Location = New System.Drawing.Point(12, 242)
        Me.lblHouseNum.Name = "lblHouseNum"
        Me.lblHouseNum.Size = New System.Drawing.Size(140, 20)
        '
        'prgPlusHouse
        '
        Me.prgPlusHouse.Location = New System.Drawing.Point(160, 240)
        Me.prgPlusHouse.Name = "prgPlusHouse"
        Me.prgPlusHouse.Size = New System.Drawing.Size(312, 20)
        '
        'txtTableName
        '
        Me.txtTableName.Location = New System.Drawing.Point(12, 270)
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.ReadOnly = True
        Me.txtTableName.Size = New System.Drawing.Size(140, 20)
        '
        'prgTable
        '
        Me.prgTable.Location = New System.Drawing.Point(160, 270)
        Me.prgTable.Name = "prgTable"
        Me.prgTable.Size = New System.Drawing.Size(312, 20)
        '
        'lblProgressBar
        '
        Me.lblProgressBar.Location = New System.Drawing.Point(12, 298)
        Me.lblProgressBar.Name = "lblProgressBar"
        Me.lblProgressBar.Size = New System.Drawing.Size(460, 20)
        '
        'lblFiles
        '
        Me.lblFiles.Location = New System.Drawing.Point(12, 324)
        Me.lblFiles.Name = "lblFiles"
        Me.lblFiles.Size = New System.Drawing.Size(140, 20)
        '
        'prgBarFiles
        '
        Me.prgBarFiles.Location = New System.Drawing.Point(160, 324)
        Me.prgBarFiles.Name = "prgBarFiles"
        Me.prgBarFiles.Size = New System.Drawing.Size(312, 20)
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(235, 356)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 25)
        Me.btnStart.TabIndex = 1
        '
        'btnAbort
        '
        Me.btnAbort.Location = New System.Drawing.Point(316, 356)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(75, 25)
        Me.btnAbort.TabIndex = 2
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(397, 356)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.TabIndex = 3
        '
        'frmNewCollect
        '
        Me.ClientSize = New System.Drawing.Size(484, 393)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.tvHouses, Me.lblHouseNum, Me.prgPlusHouse, Me.txtTableName, Me.prgTable, Me.lblProgressBar, Me.lblFiles, Me.prgBarFiles, Me.btnStart, Me.btnAbort, Me.btnClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmNewCollect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents tvHouses As System.Windows.Forms.TreeView
    Friend WithEvents lblHouseNum As System.Windows.Forms.Label
    Friend WithEvents prgPlusHouse As System.Windows.Forms.ProgressBar
    Friend WithEvents txtTableName As System.Windows.Forms.TextBox
    Friend WithEvents prgTable As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgressBar As System.Windows.Forms.Label
    Friend WithEvents lblFiles As System.Windows.Forms.Label
    Friend WithEvents prgBarFiles As System.Windows.Forms.ProgressBar
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnAbort As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
