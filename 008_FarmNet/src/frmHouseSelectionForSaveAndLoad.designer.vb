<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHouseSelectionForSaveAndLoad
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                RemoveHandler DirectCast(Me.Controls("chkselectAll"), RadioButton).CheckedChanged, AddressOf SelectAll
                RemoveHandler DirectCast(Me.Controls("UnchkselectAll"), RadioButton).CheckedChanged, AddressOf UnSelectAll
                For i As Integer = 0 To Me.Controls.Count - 1
                    If Me.Controls(i).Name.Contains("CtrlCheckBox_") Then
                        RemoveHandler DirectCast(Me.Controls(i), CheckBox).CheckedChanged, AddressOf chkbox_checkChange
                    End If
                Next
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
        Me.BtnSave = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(135, 346)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 27)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'BtnSave
        '
        Me.BtnSave.Location = New System.Drawing.Point(45, 346)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(75, 27)
        Me.BtnSave.TabIndex = 4
        Me.BtnSave.Text = "save"
        Me.BtnSave.UseVisualStyleBackColor = True
        '
        'frmHouseSelectionForSaveAndLoad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(263, 387)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.BtnSave)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHouseSelectionForSaveAndLoad"
        Me.Text = "frmHouseSelectionForSaveAndLoad"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents BtnSave As System.Windows.Forms.Button
End Class
