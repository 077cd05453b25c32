<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChart
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnProperties = New System.Windows.Forms.Button()
        Me.cmbGraphType = New System.Windows.Forms.ComboBox()
        Me.chk2DZoom = New System.Windows.Forms.CheckBox()
        Me.chk3D = New System.Windows.Forms.CheckBox()
        Me.HScrollBar = New System.Windows.Forms.HScrollBar()
        Me.Chart = New Dundas.Charting.WinControl.Chart()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnProperties)
        Me.Panel1.Controls.Add(Me.cmbGraphType)
        Me.Panel1.Controls.Add(Me.chk2DZoom)
        Me.Panel1.Controls.Add(Me.chk3D)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(784, 32)
        Me.Panel1.TabIndex = 0
        '
        'btnProperties
        '
        Me.btnProperties.Location = New System.Drawing.Point(310, 5)
        Me.btnProperties.Name = "btnProperties"
        Me.btnProperties.Size = New System.Drawing.Size(90, 23)
        Me.btnProperties.TabIndex = 3
        Me.btnProperties.Text = "Properties"
        Me.btnProperties.UseVisualStyleBackColor = True
        '
        'cmbGraphType
        '
        Me.cmbGraphType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGraphType.FormattingEnabled = True
        Me.cmbGraphType.Items.AddRange(New Object() {"Line", "Area", "Bar", "Column", "Point", "Bubble", "Step Line", "Spline"})
        Me.cmbGraphType.Location = New System.Drawing.Point(180, 6)
        Me.cmbGraphType.Name = "cmbGraphType"
        Me.cmbGraphType.Size = New System.Drawing.Size(110, 21)
        Me.cmbGraphType.TabIndex = 2
        '
        'chk2DZoom
        '
        Me.chk2DZoom.AutoSize = True
        Me.chk2DZoom.Location = New System.Drawing.Point(70, 8)
        Me.chk2DZoom.Name = "chk2DZoom"
        Me.chk2DZoom.Size = New System.Drawing.Size(70, 17)
        Me.chk2DZoom.TabIndex = 1
        Me.chk2DZoom.Text = "2D Zoom"
        Me.chk2DZoom.UseVisualStyleBackColor = True
        '
        'chk3D
        '
        Me.chk3D.AutoSize = True
        Me.chk3D.Location = New System.Drawing.Point(12, 8)
        Me.chk3D.Name = "chk3D"
        Me.chk3D.Size = New System.Drawing.Size(40, 17)
        Me.chk3D.TabIndex = 0
        Me.chk3D.Text = "3D"
        Me.chk3D.UseVisualStyleBackColor = True
        '
        'HScrollBar
        '
        Me.HScrollBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HScrollBar.LargeChange = 1
        Me.HScrollBar.Location = New System.Drawing.Point(0, 544)
        Me.HScrollBar.Maximum = 0
        Me.HScrollBar.Name = "HScrollBar"
        Me.HScrollBar.Size = New System.Drawing.Size(784, 17)
        Me.HScrollBar.TabIndex = 2
        '
        'Chart
        '
        Me.Chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart.Location = New System.Drawing.Point(0, 32)
        Me.Chart.Name = "Chart"
        Me.Chart.Size = New System.Drawing.Size(784, 512)
        Me.Chart.TabIndex = 1
        '
        'frmChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.Chart)
        Me.Controls.Add(Me.HScrollBar)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmChart"
        Me.ShowIcon = False
        Me.Text = "Graph"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As Panel
    Friend WithEvents btnProperties As Button
    Friend WithEvents cmbGraphType As ComboBox
    Friend WithEvents chk2DZoom As CheckBox
    Friend WithEvents chk3D As CheckBox
    Friend WithEvents HScrollBar As HScrollBar
    Friend WithEvents Chart As Dundas.Charting.WinControl.Chart
End Class
