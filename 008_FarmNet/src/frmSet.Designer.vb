<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSet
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
        Me.lblGridCaption = New System.Windows.Forms.Label
        Me.datagrid = New System.Windows.Forms.DataGridView
        Me.Label2 = New System.Windows.Forms.Label
        Me.datagrid2 = New System.Windows.Forms.DataGridView
        Me.Label3 = New System.Windows.Forms.Label
        Me.datagrid3 = New System.Windows.Forms.DataGridView
        Me.combo1 = New System.Windows.Forms.ComboBox
        Me.MonthCalendar1 = New System.Windows.Forms.MonthCalendar
        Me.cmdSend = New System.Windows.Forms.Button
        Me.lblNote = New System.Windows.Forms.Label
        CType(Me.datagrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datagrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datagrid3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblGridCaption
        '
        Me.lblGridCaption.Location = New System.Drawing.Point(12, 9)
        Me.lblGridCaption.Name = "lblGridCaption"
        Me.lblGridCaption.Size = New System.Drawing.Size(560, 25)
        Me.lblGridCaption.TabIndex = 0
        Me.lblGridCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'datagrid
        '
        Me.datagrid.AllowUserToAddRows = False
        Me.datagrid.AllowUserToDeleteRows = False
        Me.datagrid.Location = New System.Drawing.Point(12, 34)
        Me.datagrid.Name = "datagrid"
        Me.datagrid.RowHeadersVisible = False
        Me.datagrid.Size = New System.Drawing.Size(560, 250)
        Me.datagrid.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 290)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(560, 20)
        Me.Label2.TabIndex = 2
        '
        'datagrid2
        '
        Me.datagrid2.AllowUserToAddRows = False
        Me.datagrid2.AllowUserToDeleteRows = False
        Me.datagrid2.Location = New System.Drawing.Point(12, 310)
        Me.datagrid2.Name = "datagrid2"
        Me.datagrid2.RowHeadersVisible = False
        Me.datagrid2.Size = New System.Drawing.Size(560, 80)
        Me.datagrid2.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 395)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(560, 20)
        Me.Label3.TabIndex = 4
        '
        'datagrid3
        '
        Me.datagrid3.AllowUserToAddRows = False
        Me.datagrid3.AllowUserToDeleteRows = False
        Me.datagrid3.Location = New System.Drawing.Point(12, 415)
        Me.datagrid3.Name = "datagrid3"
        Me.datagrid3.RowHeadersVisible = False
        Me.datagrid3.Size = New System.Drawing.Size(560, 80)
        Me.datagrid3.TabIndex = 5
        '
        'combo1
        '
        Me.combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combo1.Location = New System.Drawing.Point(12, 500)
        Me.combo1.Name = "combo1"
        Me.combo1.Size = New System.Drawing.Size(200, 21)
        Me.combo1.TabIndex = 6
        '
        'MonthCalendar1
        '
        Me.MonthCalendar1.Location = New System.Drawing.Point(200, 60)
        Me.MonthCalendar1.MaxSelectionCount = 1
        Me.MonthCalendar1.Name = "MonthCalendar1"
        Me.MonthCalendar1.TabIndex = 7
        Me.MonthCalendar1.Visible = False
        '
        'cmdSend
        '
        Me.cmdSend.Location = New System.Drawing.Point(472, 500)
        Me.cmdSend.Name = "cmdSend"
        Me.cmdSend.Size = New System.Drawing.Size(100, 28)
        Me.cmdSend.TabIndex = 8
        Me.cmdSend.Text = "Send"
        Me.cmdSend.UseVisualStyleBackColor = True
        '
        'lblNote
        '
        Me.lblNote.AutoSize = True
        Me.lblNote.Location = New System.Drawing.Point(12, 290)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.TabIndex = 9
        Me.lblNote.Visible = False
        '
        'frmSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 540)
        Me.Controls.Add(Me.MonthCalendar1)
        Me.Controls.Add(Me.cmdSend)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.combo1)
        Me.Controls.Add(Me.datagrid3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.datagrid2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.datagrid)
        Me.Controls.Add(Me.lblGridCaption)
        Me.MaximizeBox = False
        Me.Name = "frmSet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Setting"
        CType(Me.datagrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datagrid2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datagrid3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblGridCaption As System.Windows.Forms.Label
    Friend WithEvents datagrid As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents datagrid2 As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents datagrid3 As System.Windows.Forms.DataGridView
    Friend WithEvents combo1 As System.Windows.Forms.ComboBox
    Friend WithEvents MonthCalendar1 As System.Windows.Forms.MonthCalendar
    Friend WithEvents cmdSend As System.Windows.Forms.Button
    Friend WithEvents lblNote As System.Windows.Forms.Label
End Class
