Imports System.ComponentModel
Imports System.Net

Public Class frmDownloadUpdate

    Dim myWebClient As New WebClient()

    Public Sub New(ByVal myWebClient As WebClient)
        ' Required for windows form designer support
        InitializeComponent()

        ' The webclient which is used to 
        ' download the file passed by the form instantiating this class
        Me.myWebClient = myWebClient
        Me.Text = Language.Item("COMMON_Downloading")
        btnCancel.Text = Language.Item("COMMON_Cancel")
        lblCopied.Text = Language.Item("COMMON_Copied")
        lblDownload.Text = Language.Item("COMMON_Download_To")
    End Sub


    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Stops the download on the client the caller passed in; closing the form alone would
        ' leave it running.
        myWebClient.CancelAsync()
        Me.Close()

    End Sub
End Class
