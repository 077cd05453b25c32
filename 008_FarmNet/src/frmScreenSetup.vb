' Each value is kept per connection type, indexed by config_set.comm_set.conn_type. Load copies
' the current entries into the check box and the three color buttons. Each button's BackColor then
' holds the user's pick until OK writes all four values back to the same index and saves. Cancel,
' or closing the window, writes nothing.
Imports DalnoMex

''' <summary>
''' Customize the main screen for the connection in use (one entry a connection type): the
''' customized screen on or off (config_set.main_screen_set) and the back colors of the main grid's
''' three row bands (config_set.AppColorsSettings). OK saves Config.xml.
''' </summary>
Public Class frmScreenSetup
    Inherits System.Windows.Forms.Form

    Private chkCustom As New CheckBox
    Private WithEvents btnFirst As New Button
    Private WithEvents btnSecond As New Button
    Private WithEvents btnThird As New Button
    Private WithEvents btnOk As New Button
    Private WithEvents btnCancel As New Button

    ''' <summary>
    ''' The controls are built here at fixed positions rather than by a designer. AcceptButton and
    ''' CancelButton make Enter run OK and Esc run Cancel.
    ''' </summary>
    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(260, 170)
        chkCustom.SetBounds(12, 12, 236, 20)
        btnFirst.SetBounds(12, 40, 236, 25)
        btnSecond.SetBounds(12, 71, 236, 25)
        btnThird.SetBounds(12, 102, 236, 25)
        btnOk.SetBounds(92, 135, 75, 25)
        btnCancel.SetBounds(173, 135, 75, 25)
        Me.AcceptButton = btnOk
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {chkCustom, btnFirst, btnSecond, btnThird, btnOk, btnCancel})
    End Sub

    Private Sub frmScreenSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ct As Integer = config_set.comm_set.conn_type
        Me.Text = Language("COMMON_Customize_Main_Screen")
        chkCustom.Text = Language("COMMON_Customize_Main_Screen")
        btnFirst.Text = Language("COMMON_First_Color")
        btnSecond.Text = Language("COMMON_Second_Color")
        btnThird.Text = Language("COMMON_Third_Color")
        btnOk.Text = Language("COMMON_OK")
        btnCancel.Text = Language("COMMON_Cancel")
        chkCustom.Checked = config_set.main_screen_set.cust_main_screen(ct)
        With config_set.AppColorsSettings
            ' Or-ing with &HFF000000 forces the alpha byte to full, so a stored value without
            ' alpha still shows as an opaque color: stored &H00FF0000 becomes &HFFFF0000, opaque
            ' red.
            btnFirst.BackColor = Color.FromArgb(.MainFirstBackColor(ct) Or &HFF000000)
            btnSecond.BackColor = Color.FromArgb(.MainSecondBackColor(ct) Or &HFF000000)
            btnThird.BackColor = Color.FromArgb(.MainThirdBackColor(ct) Or &HFF000000)
        End With
    End Sub

    Private Sub ColorButton_Click(sender As Object, e As EventArgs) Handles btnFirst.Click, btnSecond.Click, btnThird.Click
        Using dlg As New ColorDialog
            dlg.Color = CType(sender, Button).BackColor
            ' Only OK in the dialog changes the button; cancelling it keeps the previous color.
            If dlg.ShowDialog(Me) = DialogResult.OK Then CType(sender, Button).BackColor = dlg.Color
        End Using
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' The index is read again here, so the values go to the connection type in effect when OK
        ' is pressed.
        Dim ct As Integer = config_set.comm_set.conn_type
        config_set.main_screen_set.cust_main_screen(ct) = chkCustom.Checked
        With config_set.AppColorsSettings
            ' ToArgb keeps the alpha byte, so the saved values carry full alpha.
            .MainFirstBackColor(ct) = btnFirst.BackColor.ToArgb
            .MainSecondBackColor(ct) = btnSecond.BackColor.ToArgb
            .MainThirdBackColor(ct) = btnThird.BackColor.ToArgb
        End With
        config_set.Save()
        ' Repaints the main grid so it can pick up the new values at once.
        g_frmMainForm.grdMainShow.Refresh()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
