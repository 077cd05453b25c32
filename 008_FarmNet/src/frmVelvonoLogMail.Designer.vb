<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVelvonoLogMail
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
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.lblBody = New System.Windows.Forms.Label()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.txtAttach = New System.Windows.Forms.TextBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.btnAddAttach = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblSubject
        '
        Me.lblSubject.AutoSize = True
        Me.lblSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblSubject.ForeColor = System.Drawing.Color.Navy
        Me.lblSubject.Location = New System.Drawing.Point(25, 24)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(64, 16)
        Me.lblSubject.TabIndex = 0
        Me.lblSubject.Text = "Subject:"
        '
        'lblBody
        '
        Me.lblBody.AutoSize = True
        Me.lblBody.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblBody.ForeColor = System.Drawing.Color.Navy
        Me.lblBody.Location = New System.Drawing.Point(13, 63)
        Me.lblBody.Name = "lblBody"
        Me.lblBody.Size = New System.Drawing.Size(76, 16)
        Me.lblBody.TabIndex = 1
        Me.lblBody.Text = "Message:"
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(89, 22)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(357, 20)
        Me.txtSubject.TabIndex = 2
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(89, 63)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(357, 176)
        Me.RichTextBox1.TabIndex = 3
        Me.RichTextBox1.Text = ""
        '
        'txtAttach
        '
        Me.txtAttach.Location = New System.Drawing.Point(89, 259)
        Me.txtAttach.Name = "txtAttach"
        Me.txtAttach.Size = New System.Drawing.Size(357, 20)
        Me.txtAttach.TabIndex = 5
        '
        'btnSend
        '
        Me.btnSend.Enabled = False
        Me.btnSend.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnSend.ForeColor = System.Drawing.Color.Navy
        Me.btnSend.Location = New System.Drawing.Point(199, 305)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(75, 23)
        Me.btnSend.TabIndex = 6
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'btnAddAttach
        '
        Me.btnAddAttach.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnAddAttach.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnAddAttach.ForeColor = System.Drawing.Color.Navy
        Me.btnAddAttach.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAddAttach.Location = New System.Drawing.Point(14, 258)
        Me.btnAddAttach.Name = "btnAddAttach"
        Me.btnAddAttach.Size = New System.Drawing.Size(75, 21)
        Me.btnAddAttach.TabIndex = 4
        Me.btnAddAttach.Text = "Attach..."
        Me.btnAddAttach.UseVisualStyleBackColor = True
        '
        'frmVelvonoLogMail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(473, 357)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.txtAttach)
        Me.Controls.Add(Me.btnAddAttach)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.lblBody)
        Me.Controls.Add(Me.lblSubject)
        Me.Name = "frmVelvonoLogMail"
        Me.Text = "rr"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents lblBody As System.Windows.Forms.Label
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents btnAddAttach As System.Windows.Forms.Button
    Friend WithEvents txtAttach As System.Windows.Forms.TextBox
    Friend WithEvents btnSend As System.Windows.Forms.Button
End Class
