' Builds the language dialog in code, without a designer: a drop-down of the Lang values with OK
' and Cancel buttons. OK stores the chosen value in config_set, saves it and then re-texts and
' re-lays out the main window. Cancel, Escape or an empty selection only close the dialog.
Imports DalnoMex

''' <summary>
''' Language: the languages of the language files (Lang); the chosen one is saved in Config.xml and
''' the main window's texts are loaded again in it.
''' </summary>
Public Class frmLanguage
    Inherits System.Windows.Forms.Form

    Private WithEvents cmbLanguage As New ComboBox
    Private WithEvents btnOk As New Button
    Private WithEvents btnCancel As New Button

    Public Sub New()
        Me.Text = Language("COMMON_Language")
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(260, 80)
        cmbLanguage.DropDownStyle = ComboBoxStyle.DropDownList
        cmbLanguage.SetBounds(12, 12, 236, 21)
        For Each lng As Lang In [Enum].GetValues(GetType(Lang))
            ' The three marker values are not languages, so they stay out of the list. Contains
            ' drops an enum value already listed, so two names that share one value appear once.
            If lng <> Lang.KEY And lng <> Lang.END_OF_LANGUAGE And lng <> Lang.ALL And Not cmbLanguage.Items.Contains(lng) Then cmbLanguage.Items.Add(lng)
        Next
        ' When no item equals the saved value, the list starts unselected and OK then changes
        ' nothing.
        cmbLanguage.SelectedItem = config_set.global_set.languageIndex
        btnOk.SetBounds(92, 45, 75, 25)
        btnOk.Text = Language("COMMON_OK")
        btnCancel.SetBounds(173, 45, 75, 25)
        btnCancel.Text = Language("COMMON_Cancel")
        Me.AcceptButton = btnOk
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {cmbLanguage, btnOk, btnCancel})
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If cmbLanguage.SelectedItem IsNot Nothing Then
            config_set.global_set.languageIndex = CType(cmbLanguage.SelectedItem, Lang)
            config_set.Save()
            ' The choice is stored and saved first, so the main window is re-texted with the new
            ' language already in config_set.
            g_frmMainForm.SetLanguageOfControlsText()
            SetLayoutByLang(g_frmMainForm)
        End If
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
