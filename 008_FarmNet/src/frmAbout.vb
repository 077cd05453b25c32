''' <summary>
''' About: the program's name, version, copyright and description from its assembly.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets the Handles clause on btnOk_Click hook up the button's click.
    ''' </summary>
    Private WithEvents btnOk As New Button
    Private lblInfo As New Label

    Public Sub New()
        Me.Text = Language("COMMON_About") & " " & My.Application.Info.ProductName
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(360, 150)
        lblInfo.SetBounds(12, 12, 336, 96)
        lblInfo.Text = My.Application.Info.ProductName & vbCrLf &
                       Language("COMMON_Version") & " " & My.Application.Info.Version.ToString & vbCrLf &
                       My.Application.Info.Copyright & vbCrLf & My.Application.Info.Description
        ' Placed at 360 - 12 - 75 = 273, so its right edge keeps the same 12-pixel margin as the
        ' label.
        btnOk.SetBounds(273, 115, 75, 25)
        btnOk.Text = Language("COMMON_OK")
        ' AcceptButton makes Enter click OK, which closes the window.
        Me.AcceptButton = btnOk
        Me.Controls.AddRange(New Control() {lblInfo, btnOk})
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub

End Class
