' A dialog for adding or editing one internet-reached farm entry, working on the current row of
' the shared g_objFarmListDBManager. On load it fills its fields from that row, unless EditMode is
' ADD_NEW_ROW or the row is empty. OK checks the fields that the connection type needs, copies
' every field back to the row and calls SaveRecord. Cancel closes without saving and sets a flag
' that the caller reads through CanceldBtnPressed.
Imports System.Windows.Forms
Imports FarmNet.modGlobals
Imports FarmNet.frmFarmNet
Public Class frmAddListInternet
	''' <summary>
	''' Only the Cancel button sets this to True, so closing after OK or through the window frame
	''' leaves it False.
	''' </summary>
	Private m_boolCancelBtnPressed As Boolean = False
	Private m_strDefaultNames As String
	Private m_intEditMode As Byte
	''' <summary>
	''' Load compares m_intEditMode against this value. Any other value, UPDATE_ROW included, loads
	''' the current row into the fields.
	''' </summary>
	Private ADD_NEW_ROW As Short = 0
	Private UPDATE_ROW As Short = 1
	Public WriteOnly Property EditMode() As Byte
		Set(ByVal Value As Byte)
			m_intEditMode = Value
		End Set
	End Property
	Public ReadOnly Property CanceldBtnPressed() As Boolean
		Get
			CanceldBtnPressed = m_boolCancelBtnPressed
		End Get
	End Property

	Public WriteOnly Property DefaultNames() As String
		Set(ByVal Value As String)
			m_strDefaultNames = Value
		End Set
	End Property

	Private Sub frmAddListInternet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim dt As DataTable
		dt = New DataTable
		' Reset on each load so that a reused form instance does not report a cancel from an
		' earlier showing.
		m_boolCancelBtnPressed = False
		' Set before any Value assignment, because NumericUpDown throws
		' ArgumentOutOfRangeException for a Value outside Minimum to Maximum, such as a stored
		' count above 63.
		UpDnPrimery.Maximum = 63

        lblDeviceSN.Text = Language.Item("InternetDeviceSN")
        Label3.Text = Language.Item("InternetAccountPassword")
        lblSelectAccount.Text = Language.Item("Account")

        lblDeviceName.Text = Language.Item("COMMON_Farm_Name")
		fracontroller.Text = Language.Item("COMMON_set_controller_num")
		cmdcancel.Text = Language.Item("COMMON_Cancel")
		cmdOk.Text = Language.Item("COMMON_OK")
		_lblType_0.Text = Language.Item("COMMON_Controllers")

        If config_set.Preferences_set.comm_set.internet_comm_params.DirectInternetConnection Then
            pnlDirect.Visible = True
        Else
            pnlDirect.Visible = False
        End If
        If Not (g_objFarmListDBManager.CurrentRowIsEmpty) And Not m_intEditMode = ADD_NEW_ROW Then
            txtAccountName.Text = g_objFarmListDBManager.AccountName
            txtAccountPwd.Text = g_objFarmListDBManager.AccountPwd
            txtFarmName.Text = g_objFarmListDBManager.FarmName
            txtDeviceSN.Text = g_objFarmListDBManager.iChipSN

            UpDnPrimery.Value = g_objFarmListDBManager.NumberOfControllersInSite

            txtDirectIP.Text = g_objFarmListDBManager.DirectIP
            txtDirectPort.Text = g_objFarmListDBManager.DirectPort

            txtSensorDBAccountName.Text = g_objFarmListDBManager.SensorDBAccountName
            txtSensorDBAccountPWD.Text = g_objFarmListDBManager.SensorDBAccountPWD
        Else
            UpDnPrimery.Value = 1
            txtSensorDBAccountName.Text = ""
            txtSensorDBAccountPWD.Text = ""
        End If
        ' This only shows the group and never hides it, so when the setting is off the group keeps
        ' its designer visibility.
        If config_set.SensorsUpload_Set.EnableSensorDBRemoteUpload Then grpAccount.Visible = True

        Me.TopMost = True
        txtFarmName.Focus()
        txtFarmName.Select()
    End Sub

    Private Sub cmdcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcancel.Click
		m_boolCancelBtnPressed = True
		Me.Close()
	End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' A direct connection needs an IP address and port; otherwise the device SN, account name
        ' and password are needed. Each failed check shows a message, focuses the field and
        ' returns with nothing saved, leaving the form open.
        If Not config_set.Preferences_set.comm_set.internet_comm_params.DirectInternetConnection Then
            If txtDeviceSN.Text = "" Then
                MessageBox.Show(Language.Item("Device_SN_Empty"))
                txtDeviceSN.Focus()
                Exit Sub
            End If
            If txtAccountName.Text = "" Then
                MessageBox.Show(Language.Item("AccountNm_Field_Empty"))
                txtAccountName.Focus()
                Exit Sub
            End If

            If txtAccountPwd.Text = "" Then
                MessageBox.Show(Language.Item("AccountPwd_Field_Empty"))
                txtAccountPwd.Focus()
                Exit Sub
            End If

        Else
            If txtDirectIP.Text = "" Then
                MessageBox.Show("Enter IP Address")
                txtDirectIP.Focus()
                Exit Sub
            End If

            If txtDirectPort.Text = "" Then
                MessageBox.Show("Enter Port Number")
                txtDirectPort.Focus()
                Exit Sub
            End If

        End If

        If txtFarmName.Text = "" Then
            MessageBox.Show(Language.Item("Farm_Name_Field_Empty"))
            txtFarmName.Focus()
            Exit Sub
        End If
        ' Every field is written whatever the connection type, so values in hidden fields are
        ' saved too.
        g_objFarmListDBManager.AccountName = txtAccountName.Text
        g_objFarmListDBManager.AccountPwd = txtAccountPwd.Text
        g_objFarmListDBManager.FarmName = txtFarmName.Text
        g_objFarmListDBManager.iChipSN = txtDeviceSN.Text

        ' This must run before the new count is stored below. For example, a stored 4 and a
        ' spinner showing 6 clears the image, then 6 is saved.
        If CDec(g_objFarmListDBManager.NumberOfControllersInSite) <> UpDnPrimery.Value Then
            g_objFarmListDBManager.ClearImage()
        End If

        g_objFarmListDBManager.NumberOfControllersInSite = CInt(UpDnPrimery.Value)

        g_objFarmListDBManager.DirectIP = txtDirectIP.Text
        g_objFarmListDBManager.DirectPort = txtDirectPort.Text


        g_objFarmListDBManager.SensorDBAccountName = txtSensorDBAccountName.Text
        g_objFarmListDBManager.SensorDBAccountPWD = txtSensorDBAccountPWD.Text

        ' The cancel flag stays False on this path, which tells the caller that the record was
        ' saved.
        g_objFarmListDBManager.SaveRecord()

        Me.Close()
    End Sub
End Class
