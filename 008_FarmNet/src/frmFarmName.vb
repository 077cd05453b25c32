' Edits the farm name stored in config_set.global_set for the current connection type. Load
' localizes the captions, fills the text box unless SetFarmName is True, and disables editing and
' saving for TCP/IP or Platinum connections. Save stores a trimmed, changed name, passes the
' previous name to mySite.ChangeFarmName and refreshes the main window caption. Keypresses are
' screened through CheckFolderCharacter.
Imports System
Imports Belrirel.CommonPlatinum
Imports Rotem_Global
Imports DalnoMex.Utilities

Public Class frmFarmName

    ''' <summary>
    ''' Load reads this, so it must be set through SetFarmName before the form is shown; when True
    ''' the label reads Set_Farm_Name and the text box is not filled from config.
    ''' </summary>
    Private set_local_farm_name As Boolean = False
    Property SetFarmName As Boolean
        Get
            Return set_local_farm_name
        End Get
        Set(ByVal value As Boolean)
            set_local_farm_name = value
        End Set
    End Property

    Private Sub frmFarmName_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Language.Item("COMMON_Farm_Name")
        lblFarmName.Text = Language.Item("COMMON_Farm_Name")
        If set_local_farm_name Then lblFarmName.Text = Language.Item("Set_Farm_Name")
        btnClose.Text = Language.Item("COMMON_Close")
        btnSave.Text = Language.Item("COMMON_Save")
        If Not set_local_farm_name Then
            txtFarmName.Text = config_set.global_set(config_set.comm_set.conn_type)
        End If
        If (config_set.comm_set.conn_type = TransportDevices.TCP_IP) Or (config_set.comm_set.conn_type = TransportDevices.Platinum_Connection) Then 'platinum network
            txtFarmName.Enabled = False
            btnSave.Enabled = False
            btnSave.Enabled = False
            btnClose.Visible = True
            btnClose.Enabled = True
        End If

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Read before the overwrite so ChangeFarmName receives the name being replaced.
        Dim old_farm_name As String = config_set.global_set(config_set.comm_set.conn_type)

        ' Example: typing "  North " while "North" is stored trims to an equal name, so nothing is
        ' saved and the form simply closes.
        If Trim(txtFarmName.Text) <> "" And Trim(txtFarmName.Text) <> config_set.global_set(config_set.comm_set.conn_type) Then
            config_set.global_set(config_set.comm_set.conn_type) = Trim(txtFarmName.Text)
            ' Saved now: the program's close keeps the farm name that Config.xml holds.
            config_set.Save()

            mySite.ChangeFarmName(old_farm_name)
            g_frmMainForm.SetApplicationCaption(True)

            Me.Close()
        Else

            ' Trimmed check: a blank or spaces-only name shows the message.
            If Trim(txtFarmName.Text) = "" Then
                MessageBox.Show("No Farm Name were selected!", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Me.Close()
            End If
        End If


    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub txtFarmName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFarmName.KeyPress
        Dim my_message As String = Language.Item("COMMON_Message2") & vbNewLine
        ' A True result marks the key handled so it never reaches the text box; otherwise the
        ' tooltip is switched off.
        If CheckFolderCharacter(e.KeyChar, my_message, txtFarmName, ToolTipFileName) Then
            e.Handled = True
        Else
            ToolTipFileName.Active = False
        End If
    End Sub


End Class
