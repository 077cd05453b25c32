''' <summary>
''' The errors of the last collect (house, table, error), shown by the site when a collect ends
''' with errors. One window serves the program (DefInstance).
''' </summary>
Public Class frmNewCollect_Errors

    Private Shared m_frmDefInstance As frmNewCollect_Errors

    Public Shared ReadOnly Property DefInstance As frmNewCollect_Errors
        Get
            If m_frmDefInstance Is Nothing OrElse m_frmDefInstance.IsDisposed Then
                m_frmDefInstance = New frmNewCollect_Errors
            End If
            Return m_frmDefInstance
        End Get
    End Property

    Private Sub frmNewCollect_Errors_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Language("COMMON_Collect_Errors")
        btnClose.Text = Language("COMMON_Close")
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
