''' <summary>
''' Lets the user keep the list of email recipients held in config_set.EMail_Setting, where a check
''' mark on an address selects it for sending. Load copies the stored addresses into the ListView.
''' New and Edit go through a modal frmMailAddressEditor, and Delete removes the selected row. All
''' changes stay in the ListView until Save rebuilds the stored list from it and persists it, while
''' Cancel closes without writing anything back.
''' </summary>
Public Class frmMailAddress

    Private m_frmEditor As frmMailAddressEditor
    ''' <summary>
    ''' The last item reported as selected. Edit and Delete act on it and are enabled only while a
    ''' row is selected, which keeps it set when they run.
    ''' </summary>
    Private m_objSelectedAddress As ListViewItem

    Private Sub frmMailAddress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim colAddress As ColumnHeader
        Dim lstitm As ListViewItem
        For i As Integer = 0 To config_set.EMail_Setting.AddressesSetting.Count - 1
            lstitm = New ListViewItem(config_set.EMail_Setting.AddressesSetting.Item(i).Address)
            lstitm.Checked = config_set.EMail_Setting.AddressesSetting.Item(i).SelectedForSendTo
            lstAddresses.Items.Add(lstitm)
        Next
        ' A single column a little narrower than the list, with its header hidden, so each row
        ' shows only its checkbox and address.
        colAddress = lstAddresses.Columns.Add(Language.Item("COMMON_SelectForReceive").ToString, lstAddresses.Width - 25, HorizontalAlignment.Left)
        lstAddresses.HeaderStyle = ColumnHeaderStyle.None
        lblSelectFromList.Text = Language.Item("COMMON_SelectMailAddress")
        btnCancel.Text = Language.Item("COMMON_Cancel")
        btnDelete.Text = Language.Item("COMMON_Delete")
        btnEdit.Text = Language.Item("COMMON_Edit")
        btnNew.Text = Language.Item("COMMON_New")
        btnSave.Text = Language.Item("COMMON_Save")
        Me.Text = Language.Item("COMMON_RecipientAddress")
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim _dlgRes As DialogResult
        m_frmEditor = New frmMailAddressEditor
        _dlgRes = m_frmEditor.ShowDialog()
        ' Any result other than Cancel is accepted, and the new address is appended already
        ' checked for sending.
        If Not _dlgRes = Windows.Forms.DialogResult.Cancel Then
            Dim lstitm As New ListViewItem(m_frmEditor.MailAddress)
            lstitm.Checked = True
            lstAddresses.Items.Add(lstitm)
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        m_frmEditor.Dispose()
        m_frmEditor = Nothing
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        m_frmEditor = New frmMailAddressEditor
        m_frmEditor.MailAddress = m_objSelectedAddress.Text
        If Not m_frmEditor.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            ' The item is removed before it is added again, because a ListViewItem cannot be added
            ' while it still belongs to a list. It keeps its check state, but the edited address
            ' moves to the end of the list.
            lstAddresses.Items.RemoveAt(m_objSelectedAddress.Index)
            m_objSelectedAddress.Text = m_frmEditor.MailAddress
            lstAddresses.Items.Add(m_objSelectedAddress)
        End If
        m_frmEditor.Dispose()
        m_frmEditor = Nothing
    End Sub

    Private Sub lstAddresses_ItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lstAddresses.ItemSelectionChanged
        If e.IsSelected Then
            m_objSelectedAddress = e.Item
            btnEdit.Enabled = True
            btnDelete.Enabled = True
        End If
        ' m_objSelectedAddress is not cleared when the selection is lost; disabling the buttons is
        ' what stops it being used.
        If lstAddresses.SelectedItems.Count = 0 Then
            btnEdit.Enabled = False
            btnDelete.Enabled = False
        End If


    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        lstAddresses.Items.RemoveAt(m_objSelectedAddress.Index)
        m_objSelectedAddress = Nothing
        btnEdit.Enabled = False
        btnDelete.Enabled = False
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The stored list is cleared and rebuilt in ListView order, so an empty list saves no
        ' addresses at all.
        config_set.EMail_Setting.AddressesSetting.Clear()

        If lstAddresses.Items.Count > 0 Then
            Dim _obj As MailAddress_Setting
            For i As Integer = 0 To lstAddresses.Items.Count - 1 Step 1
                _obj = New MailAddress_Setting
                _obj.Address = lstAddresses.Items.Item(i).Text
                _obj.SelectedForSendTo = lstAddresses.Items.Item(i).Checked

                config_set.EMail_Setting.AddressesSetting.Add(_obj)
            Next
        End If

        ' Only this button writes to config_set; edits in the ListView are lost when the form
        ' closes any other way.
        config_set.Save()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
