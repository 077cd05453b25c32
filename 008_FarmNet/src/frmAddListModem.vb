' Dialog for adding or editing one farm record held by the shared g_objFarmListDBManager. On load
' it localizes the labels and fills the fields from the manager's current row, or with blank
' defaults. OK validates, writes the fields back and saves. Cancel only sets a flag that the
' caller reads through CanceldBtnPressed.
Option Strict Off
Option Explicit On
Friend Class frmAddListModem
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set True only by Cancel, so closing through OK or the window frame leaves it False.
    ''' </summary>
    Private m_boolCancelBtnPressed As Boolean = False

    Public ReadOnly Property CanceldBtnPressed() As Boolean
        Get
            Return m_boolCancelBtnPressed
        End Get
    End Property
    Private Sub frmAddListModem_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        UpDnPrimery.Maximum = 63
        lblFarmName.Text = CStr(Language("COMMON_Farm_Name"))
        lblnumber.Text = CStr(Language("COMMON_Farm_Number"))
        lblphone.Text = CStr(Language("COMMON_Phone_Number"))
        fracontroller.Text = CStr(Language("COMMON_set_controller_num"))
        cmdcancel.Text = CStr(Language("COMMON_Cancel"))
        cmdOk.Text = CStr(Language("COMMON_OK"))
        _lblType_0.Text = CStr(Language("COMMON_Controllers"))

        ' A non-empty current row means editing that farm; otherwise the form starts blank with
        ' one controller.
        If g_objFarmListDBManager.CurrentRowIsEmpty = False Then
            txtname.Text = g_objFarmListDBManager.FarmName
            txtphone.Text = g_objFarmListDBManager.FarmPhone
            UpDnPrimery.Value = g_objFarmListDBManager.NumberOfControllersInSite

            txtSensorDBAccountName.Text = g_objFarmListDBManager.SensorDBAccountName
            txtSensorDBAccountPWD.Text = g_objFarmListDBManager.SensorDBAccountPWD
        Else
            txtnumber.Text = ""
            txtname.Text = ""
            txtphone.Text = ""
            UpDnPrimery.Value = 1

            txtSensorDBAccountName.Text = ""
            txtSensorDBAccountPWD.Text = ""
        End If

        ' The account group is only ever made visible here, when remote sensor upload is enabled.
        If config_set.SensorsUpload_Set.EnableSensorDBRemoteUpload Then
            grpAccount.Visible = True
        End If

        TopMost = True
    End Sub

    Private Sub cmdcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcancel.Click
        m_boolCancelBtnPressed = True
        Me.Close()
    End Sub
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click


        ' The phone field is checked before the name; on the first empty one, focus moves to it
        ' and nothing is saved.
        If txtphone.Text = "" Then
            MessageBox.Show(CStr(Language("Device_SN_Empty")))
            txtphone.Focus()
            Return
        End If
        If txtname.Text = "" Then
            MessageBox.Show(CStr(Language("Farm_Name_Field_Empty")))
            txtname.Focus()
            Return
        End If

        g_objFarmListDBManager.FarmPhone = txtphone.Text
        g_objFarmListDBManager.FarmName = txtname.Text
        ' This comparison must come before the count is overwritten below; for example, changing 4
        ' to 5 clears the image, while keeping 4 does not.
        If g_objFarmListDBManager.NumberOfControllersInSite <> UpDnPrimery.Value Then
            g_objFarmListDBManager.ClearImage()
        End If

        g_objFarmListDBManager.NumberOfControllersInSite = CInt(UpDnPrimery.Value)

        ' Account fields are written even when their group is hidden.
        g_objFarmListDBManager.SensorDBAccountName = txtSensorDBAccountName.Text
        g_objFarmListDBManager.SensorDBAccountPWD = txtSensorDBAccountPWD.Text

        g_objFarmListDBManager.SaveRecord()

        Me.Close()

    End Sub
End Class
