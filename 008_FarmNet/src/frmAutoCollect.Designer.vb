<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutoCollect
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
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkActivate = New System.Windows.Forms.CheckBox()
        Me.lblResulotionNote = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.lblCollectAt = New System.Windows.Forms.Label()
        Me.cmbAutoCollectResulotion = New System.Windows.Forms.ComboBox()
        Me.lblIntervals = New System.Windows.Forms.Label()
        Me.txtOnceADayTime = New System.Windows.Forms.TextBox()
        Me.btnCollectSetting = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.btnClose.Location = New System.Drawing.Point(107, 172)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(87, 27)
        Me.btnClose.TabIndex = 15
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.btnSave.Location = New System.Drawing.Point(20, 172)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(87, 27)
        Me.btnSave.TabIndex = 14
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkActivate)
        Me.GroupBox1.Controls.Add(Me.lblResulotionNote)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown1)
        Me.GroupBox1.Controls.Add(Me.lblCollectAt)
        Me.GroupBox1.Controls.Add(Me.cmbAutoCollectResulotion)
        Me.GroupBox1.Controls.Add(Me.lblIntervals)
        Me.GroupBox1.Controls.Add(Me.txtOnceADayTime)
        Me.GroupBox1.Location = New System.Drawing.Point(20, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(310, 143)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        '
        'chkActivate
        '
        Me.chkActivate.AutoSize = True
        Me.chkActivate.Location = New System.Drawing.Point(12, 18)
        Me.chkActivate.Name = "chkActivate"
        Me.chkActivate.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkActivate.Size = New System.Drawing.Size(128, 17)
        Me.chkActivate.TabIndex = 25
        Me.chkActivate.Text = ":Activate Auto Collect"
        Me.chkActivate.UseVisualStyleBackColor = True
        '
        'lblResulotionNote
        '
        Me.lblResulotionNote.AutoSize = True
        Me.lblResulotionNote.Enabled = False
        Me.lblResulotionNote.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblResulotionNote.Location = New System.Drawing.Point(12, 60)
        Me.lblResulotionNote.Name = "lblResulotionNote"
        Me.lblResulotionNote.Size = New System.Drawing.Size(110, 15)
        Me.lblResulotionNote.TabIndex = 24
        Me.lblResulotionNote.Text = "(Starting From 24:00)"
        Me.lblResulotionNote.Visible = False
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NumericUpDown1.Location = New System.Drawing.Point(171, 81)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {25, 0, 0, -2147483648})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(18, 20)
        Me.NumericUpDown1.TabIndex = 22
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Visible = False
        '
        'lblCollectAt
        '
        Me.lblCollectAt.AutoSize = True
        Me.lblCollectAt.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblCollectAt.Location = New System.Drawing.Point(12, 84)
        Me.lblCollectAt.Name = "lblCollectAt"
        Me.lblCollectAt.Size = New System.Drawing.Size(56, 15)
        Me.lblCollectAt.TabIndex = 21
        Me.lblCollectAt.Text = "Collect At:"
        Me.lblCollectAt.Visible = False
        '
        'cmbAutoCollectResulotion
        '
        Me.cmbAutoCollectResulotion.Enabled = False
        Me.cmbAutoCollectResulotion.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cmbAutoCollectResulotion.FormattingEnabled = True
        Me.cmbAutoCollectResulotion.Location = New System.Drawing.Point(128, 42)
        Me.cmbAutoCollectResulotion.Name = "cmbAutoCollectResulotion"
        Me.cmbAutoCollectResulotion.Size = New System.Drawing.Size(145, 23)
        Me.cmbAutoCollectResulotion.TabIndex = 20
        '
        'lblIntervals
        '
        Me.lblIntervals.AutoSize = True
        Me.lblIntervals.Enabled = False
        Me.lblIntervals.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblIntervals.Location = New System.Drawing.Point(12, 45)
        Me.lblIntervals.Name = "lblIntervals"
        Me.lblIntervals.Size = New System.Drawing.Size(113, 15)
        Me.lblIntervals.TabIndex = 19
        Me.lblIntervals.Text = "Auto Collect Intervals:"
        '
        'txtOnceADayTime
        '
        Me.txtOnceADayTime.BackColor = System.Drawing.Color.White
        Me.txtOnceADayTime.ForeColor = System.Drawing.Color.Black
        Me.txtOnceADayTime.Location = New System.Drawing.Point(129, 81)
        Me.txtOnceADayTime.Name = "txtOnceADayTime"
        Me.txtOnceADayTime.ReadOnly = True
        Me.txtOnceADayTime.Size = New System.Drawing.Size(60, 20)
        Me.txtOnceADayTime.TabIndex = 23
        Me.txtOnceADayTime.Text = "00:00"
        Me.txtOnceADayTime.Visible = False
        '
        'btnCollectSetting
        '
        Me.btnCollectSetting.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCollectSetting.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.btnCollectSetting.Location = New System.Drawing.Point(194, 172)
        Me.btnCollectSetting.Name = "btnCollectSetting"
        Me.btnCollectSetting.Size = New System.Drawing.Size(87, 27)
        Me.btnCollectSetting.TabIndex = 20
        Me.btnCollectSetting.Text = "Collect Setup"
        Me.btnCollectSetting.UseVisualStyleBackColor = True
        '
        'frmAutoCollect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(372, 212)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCollectSetting)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Name = "frmAutoCollect"
        Me.Text = "frmAutoCollect"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblResulotionNote As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtOnceADayTime As System.Windows.Forms.TextBox
    Friend WithEvents lblCollectAt As System.Windows.Forms.Label
    Friend WithEvents cmbAutoCollectResulotion As System.Windows.Forms.ComboBox
    Friend WithEvents lblIntervals As System.Windows.Forms.Label
    Friend WithEvents chkActivate As System.Windows.Forms.CheckBox
    Friend WithEvents btnCollectSetting As System.Windows.Forms.Button
End Class
