' A dialog for editing the communication block size held in config_set.comm_set.block_size, with
' all labels taken from Language lookups. When the site is connected, it first shows a disconnect
' panel, and the value panel appears only after disconnecting. Typing is filtered live against
' m_strBlockSize, the last accepted text, and the 32 to 256 range is enforced on save. Save and
' both cancel buttons close the form and reconnect if the checkbox is ticked.
Imports DalnoMex.Utilities

Public Class frmBlockSize
    ''' <summary>
    ''' Last text that passed the TextChanged filter, used to roll back rejected input.
    ''' </summary>
    Private m_strBlockSize As String

    Private Sub frmPassword_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = My.Application.Info.ProductName

        btnCancel.Text = Language("COMMON_Cancel")
        btnCancel2.Text = Language("COMMON_Cancel")
        btnDisconnect.Text = Language("COMMON_Internet_Disconnect")

        lblMessage.Text = Language("COMMON_SetBlockSize")
        btnSave.Text = Language("COMMON_OK")
        lblDisconnectMessage.Text = Language("COMMON_ChangeBlockSizeMessage").ToString.Replace("^", vbCrLf)

        lblValidLimit.Text = Language("COMMON_BLockSizeLimit")
        chkReConnect.Text = Language("COMMON_Select2ReConnect")

        txtBlockSize.Text = config_set.comm_set.block_size
        m_strBlockSize = txtBlockSize.Text
        txtBlockSize.Focus()

        If mySite.CommunicationStatusIsConnect Then
            grpDisconnect.Visible = True
            grpBlockValue.Visible = False
        Else
            grpDisconnect.Visible = False
            grpBlockValue.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' Both cancel buttons reconnect when chkReConnect is ticked, even though nothing was saved.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click, btnCancel2.Click
        Me.Close()

        If chkReConnect.Checked Then
            mySite.ConnectToSite(False, False)
        End If

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Values below 32 pass the live filter so partial entries like "1" on the way to "128" are
        ' allowed; for example "16" is rejected here and the box reverts to the saved config
        ' value.
        If Val(txtBlockSize.Text) > 256 Or Val(txtBlockSize.Text) < 32 Then
            ShowMinMaxMsg(Language("COMMON_ValueRange"), 32, 256)
            txtBlockSize.Text = config_set.comm_set.block_size
            txtBlockSize.SelectionStart = txtBlockSize.TextLength + 1
            txtBlockSize.Focus()
        Else
            config_set.comm_set.block_size = txtBlockSize.Text

            Me.Close()

            If chkReConnect.Checked Then
                mySite.ConnectToSite(False, False)
            End If

        End If
    End Sub

    Private Sub txtBlockSize_TextChanged(sender As Object, e As EventArgs) Handles txtBlockSize.TextChanged
        ' Empty text fails IsNumeric, so clearing the box restores the previous value; the
        ' reassignment re-fires this handler with already-accepted text.
        If Not IsNumeric(txtBlockSize.Text) Then
            txtBlockSize.Text = m_strBlockSize
            txtBlockSize.SelectionStart = txtBlockSize.TextLength + 1
            txtBlockSize.Focus()
        Else
            If Val(txtBlockSize.Text) > 256 Then
                txtBlockSize.Text = m_strBlockSize
                txtBlockSize.SelectionStart = txtBlockSize.TextLength + 1
                txtBlockSize.Focus()
            Else
                m_strBlockSize = txtBlockSize.Text
            End If
        End If
    End Sub


    Private Sub btnDisconnect_Click(sender As Object, e As EventArgs) Handles btnDisconnect.Click

        mySite.DisconnectConnection()
        ' Swaps panels without reconnecting; reconnection happens only on close via chkReConnect.
        grpDisconnect.Visible = False
        grpBlockValue.Visible = True

    End Sub
End Class
