<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRelayTestLayoutConfig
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
        Me.btnSaveClose = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblRow = New System.Windows.Forms.Label()
        Me.lblCol = New System.Windows.Forms.Label()
        Me.cmbNumberOfRows = New System.Windows.Forms.ComboBox()
        Me.cmbNumberOfRelays = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 106)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnSaveClose
        '
        Me.btnSaveClose.Location = New System.Drawing.Point(93, 106)
        Me.btnSaveClose.Name = "btnSaveClose"
        Me.btnSaveClose.Size = New System.Drawing.Size(98, 23)
        Me.btnSaveClose.TabIndex = 1
        Me.btnSaveClose.Text = "Save And Close"
        Me.btnSaveClose.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(197, 106)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblRow
        '
        Me.lblRow.AutoSize = True
        Me.lblRow.Location = New System.Drawing.Point(42, 24)
        Me.lblRow.Name = "lblRow"
        Me.lblRow.Size = New System.Drawing.Size(144, 13)
        Me.lblRow.TabIndex = 3
        Me.lblRow.Text = "Number Of Rows To Display:"
        '
        'lblCol
        '
        Me.lblCol.AutoSize = True
        Me.lblCol.Location = New System.Drawing.Point(42, 55)
        Me.lblCol.Name = "lblCol"
        Me.lblCol.Size = New System.Drawing.Size(153, 13)
        Me.lblCol.TabIndex = 4
        Me.lblCol.Text = "Number Of Switches In a Row:"
        '
        'cmbNumberOfRows
        '
        Me.cmbNumberOfRows.FormattingEnabled = True
        Me.cmbNumberOfRows.Location = New System.Drawing.Point(197, 20)
        Me.cmbNumberOfRows.Name = "cmbNumberOfRows"
        Me.cmbNumberOfRows.Size = New System.Drawing.Size(46, 21)
        Me.cmbNumberOfRows.TabIndex = 5
        '
        'cmbNumberOfRelays
        '
        Me.cmbNumberOfRelays.FormattingEnabled = True
        Me.cmbNumberOfRelays.Location = New System.Drawing.Point(197, 51)
        Me.cmbNumberOfRelays.Name = "cmbNumberOfRelays"
        Me.cmbNumberOfRelays.Size = New System.Drawing.Size(46, 21)
        Me.cmbNumberOfRelays.TabIndex = 6
        '
        'frmRelayTestLayoutConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 149)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmbNumberOfRelays)
        Me.Controls.Add(Me.cmbNumberOfRows)
        Me.Controls.Add(Me.lblCol)
        Me.Controls.Add(Me.lblRow)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSaveClose)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmRelayTestLayoutConfig"
        Me.Text = "Relay Test Form Layout"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnSave As Button
    Friend WithEvents btnSaveClose As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblRow As Label
    Friend WithEvents lblCol As Label
    Friend WithEvents cmbNumberOfRows As ComboBox
    Friend WithEvents cmbNumberOfRelays As ComboBox
End Class
