''' <summary>
''' Renames a house column of the main screen: current_name in; Save gives new_name and
''' dialog_selection = Save; Cancel leaves dialog_selection 0.
''' </summary>
Public Class frmRenameController

    Public current_name As String = ""
    Public new_name As String = ""
    ''' <summary>
    ''' Save when the user saved a new name; 0 when the form was left otherwise.
    ''' </summary>
    Public dialog_selection As DalnoMex.eFormDialogResult

    Private Sub frmRenameController_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblName.Text = current_name
        txtName.Text = current_name
        txtName.SelectAll()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        new_name = txtName.Text.Trim
        dialog_selection = DalnoMex.eFormDialogResult.Save
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
