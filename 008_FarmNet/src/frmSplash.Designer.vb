<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplash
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
        Me.lblSearch = New System.Windows.Forms.Label
        Me.prgSearch = New System.Windows.Forms.ProgressBar
        Me.lblHouse = New System.Windows.Forms.Label
        Me.lstFound = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'lblSearch
        '
        Me.lblSearch.Location = New System.Drawing.Point(12, 12)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(300, 20)
        '
        'prgSearch
        '
        Me.prgSearch.Location = New System.Drawing.Point(12, 36)
        Me.prgSearch.Name = "prgSearch"
        Me.prgSearch.Size = New System.Drawing.Size(300, 20)
        '
        'lblHouse
        '
        Me.lblHouse.Location = New System.Drawing.Point(12, 60)
        Me.lblHouse.Name = "lblHouse"
        Me.lblHouse.Size = New System.Drawing.Size(300, 20)
        '
        'lstFound
        '
        Me.lstFound.Location = New System.Drawing.Point(12, 84)
        Me.lstFound.Name = "lstFound"
        Me.lstFound.Size = New System.Drawing.Size(300, 134)
        '
        'frmSplash
        '
        Me.ClientSize = New System.Drawing.Size(324, 230)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblSearch, Me.prgSearch, Me.lblHouse, Me.lstFound})
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSplash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents prgSearch As System.Windows.Forms.ProgressBar
    Friend WithEvents lblHouse As System.Windows.Forms.Label
    Friend WithEvents lstFound As System.Windows.Forms.ListBox
End Class
