' Each of the three font buttons reads the stored name, size and style for the current connection
' type, opens PickFont on them, and on OK writes the picked font's three parts back to the same
' index and saves Config.xml. Cancelling the dialog leaves both the settings and the file
' untouched. Only the main screen button applies the font to a live control; table and caption
' fonts are only stored here.
Imports DalnoMex

''' <summary>
''' Fonts of the main screen, the tables and the table captions for the connection in use
''' (config_set.font_set, one entry a connection type), chosen with the font dialog and saved in
''' Config.xml; the main screen grid takes its new font at once.
''' </summary>
Public Class frmFont
    Inherits System.Windows.Forms.Form

    Private WithEvents btnMainScreen As New Button
    Private WithEvents btnTables As New Button
    Private WithEvents btnCaption As New Button
    Private WithEvents btnClose As New Button

    Public Sub New()
        Me.Text = Language("COMMON_Fonts")
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(240, 150)
        btnMainScreen.SetBounds(12, 12, 216, 25)
        btnMainScreen.Text = Language("COMMON_Main_Screen")
        btnTables.SetBounds(12, 43, 216, 25)
        btnTables.Text = Language("COMMON_Tables")
        btnCaption.SetBounds(12, 74, 216, 25)
        btnCaption.Text = Language("COMMON_Table_Caption")
        btnClose.SetBounds(153, 115, 75, 25)
        btnClose.Text = Language("COMMON_Close")
        Me.Controls.AddRange(New Control() {btnMainScreen, btnTables, btnCaption, btnClose})
    End Sub

    ''' <summary>
    ''' Shows the font dialog on the stored font; True and the font when the user picks one.
    ''' </summary>
    Private Function PickFont(ByVal Name As String, ByVal Size As Single, ByVal Style As FontStyle, ByRef Picked As Font) As Boolean
        Using dlg As New FontDialog
            Try
                ' An empty name or a size of zero or less falls back to the system default font's;
                ' if the Font still cannot be built, the exception is swallowed and the dialog
                ' opens on its own default font.
                dlg.Font = New Font(If(Name = "", SystemFonts.DefaultFont.Name, Name), If(Size > 0, Size, SystemFonts.DefaultFont.Size), Style)
            Catch ex As Exception
            End Try
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return False
            ' Picked is set only on OK, so callers read it only after a True result.
            Picked = dlg.Font
            Return True
        End Using
    End Function

    Private Sub btnMainScreen_Click(sender As Object, e As EventArgs) Handles btnMainScreen.Click
        ' conn_type indexes every font array, so each connection type keeps its own fonts and a
        ' change here leaves the other types as they were.
        Dim ct As Integer = config_set.comm_set.conn_type
        Dim picked As Font = Nothing
        With config_set.font_set
            If Not PickFont(.Main_Screen_FontName(ct), .Main_Screen_FontSize(ct), .Main_Screen_FontStyle(ct), picked) Then Exit Sub
            .Main_Screen_FontName(ct) = picked.Name
            .Main_Screen_FontSize(ct) = picked.Size
            .Main_Screen_FontStyle(ct) = picked.Style
        End With
        config_set.Save()
        ' The grid takes the picked Font object itself, after the settings are saved.
        g_frmMainForm.grdMainShow.Font = picked
    End Sub

    Private Sub btnTables_Click(sender As Object, e As EventArgs) Handles btnTables.Click
        Dim ct As Integer = config_set.comm_set.conn_type
        Dim picked As Font = Nothing
        With config_set.font_set
            If Not PickFont(.Tables_FontName(ct), .Tables_FontSize(ct), .Tables_FontStyle(ct), picked) Then Exit Sub
            .Tables_FontName(ct) = picked.Name
            .Tables_FontSize(ct) = picked.Size
            .Tables_FontStyle(ct) = picked.Style
        End With
        config_set.Save()
    End Sub

    Private Sub btnCaption_Click(sender As Object, e As EventArgs) Handles btnCaption.Click
        Dim ct As Integer = config_set.comm_set.conn_type
        Dim picked As Font = Nothing
        With config_set.font_set
            If Not PickFont(.TableCaption_FontName(ct), .TableCaption_FontSize(ct), .TableCaption_FontStyle(ct), picked) Then Exit Sub
            .TableCaption_FontName(ct) = picked.Name
            .TableCaption_FontSize(ct) = picked.Size
            .TableCaption_FontStyle(ct) = picked.Style
        End With
        config_set.Save()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
