<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmRelaysLayout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRelaysLayout))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.btnPreviuos = New System.Windows.Forms.ToolStripButton()
        Me.lblCurrentHouse = New System.Windows.Forms.ToolStripLabel()
        Me.btnNext = New System.Windows.Forms.ToolStripButton()
        Me.ImageListWinchRelay = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlFormBtn = New System.Windows.Forms.Panel()
        Me.lblReverse = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblBtnCloseBackround = New System.Windows.Forms.Label()
        Me.ToolStrip1.SuspendLayout()
        Me.pnlFormBtn.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.btnPreviuos, Me.lblCurrentHouse, Me.btnNext})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(706, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.AutoSize = False
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(500, 22)
        '
        'btnPreviuos
        '
        Me.btnPreviuos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnPreviuos.Image = CType(resources.GetObject("btnPreviuos.Image"), System.Drawing.Image)
        Me.btnPreviuos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPreviuos.Name = "btnPreviuos"
        Me.btnPreviuos.Size = New System.Drawing.Size(23, 22)
        Me.btnPreviuos.Text = "<"
        Me.btnPreviuos.Visible = False
        '
        'lblCurrentHouse
        '
        Me.lblCurrentHouse.Name = "lblCurrentHouse"
        Me.lblCurrentHouse.Size = New System.Drawing.Size(50, 22)
        Me.lblCurrentHouse.Text = "House 1"
        '
        'btnNext
        '
        Me.btnNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(23, 22)
        Me.btnNext.Text = ">"
        Me.btnNext.Visible = False
        '
        'ImageListWinchRelay
        '
        Me.ImageListWinchRelay.ImageStream = CType(resources.GetObject("ImageListWinchRelay.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListWinchRelay.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListWinchRelay.Images.SetKeyName(0, "WinchSwitchUp.jpg")
        Me.ImageListWinchRelay.Images.SetKeyName(1, "WinchSwitchCenter.jpg")
        Me.ImageListWinchRelay.Images.SetKeyName(2, "WinchSwitchDown.jpg")
        '
        'pnlFormBtn
        '
        Me.pnlFormBtn.Controls.Add(Me.lblReverse)
        Me.pnlFormBtn.Controls.Add(Me.Button1)
        Me.pnlFormBtn.Controls.Add(Me.btnClose)
        Me.pnlFormBtn.Controls.Add(Me.lblBtnCloseBackround)
        Me.pnlFormBtn.Location = New System.Drawing.Point(-108, 229)
        Me.pnlFormBtn.Name = "pnlFormBtn"
        Me.pnlFormBtn.Size = New System.Drawing.Size(922, 60)
        Me.pnlFormBtn.TabIndex = 402
        '
        'lblReverse
        '
        Me.lblReverse.AutoSize = True
        Me.lblReverse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblReverse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReverse.Location = New System.Drawing.Point(85, 32)
        Me.lblReverse.Name = "lblReverse"
        Me.lblReverse.Size = New System.Drawing.Size(97, 13)
        Me.lblReverse.TabIndex = 402
        Me.lblReverse.Text = "Reversed Relay"
        '
        'Button1
        '
        Me.Button1.AutoEllipsis = True
        Me.Button1.BackColor = System.Drawing.Color.Yellow
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Location = New System.Drawing.Point(64, 28)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(21, 21)
        Me.Button1.TabIndex = 401
        Me.Button1.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(631, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(78, 22)
        Me.btnClose.TabIndex = 400
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblBtnCloseBackround
        '
        Me.lblBtnCloseBackround.BackColor = System.Drawing.Color.Navy
        Me.lblBtnCloseBackround.Location = New System.Drawing.Point(482, 12)
        Me.lblBtnCloseBackround.Name = "lblBtnCloseBackround"
        Me.lblBtnCloseBackround.Size = New System.Drawing.Size(376, 48)
        Me.lblBtnCloseBackround.TabIndex = 403
        '
        'frmRelaysLayout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(706, 519)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlFormBtn)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmRelaysLayout"
        Me.Text = "frmRelaysLayout"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.pnlFormBtn.ResumeLayout(False)
        Me.pnlFormBtn.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents btnPreviuos As ToolStripButton
    Friend WithEvents lblCurrentHouse As ToolStripLabel
    Friend WithEvents btnNext As ToolStripButton
    Friend WithEvents ImageListWinchRelay As ImageList
    Friend WithEvents pnlFormBtn As Panel
    Friend WithEvents lblReverse As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents lblBtnCloseBackround As Label
End Class
