Imports System.IO.Ports
Imports DalnoMex

''' <summary>
''' Network setup: how the program reaches the farm (local cable, modem or internet), the serial
''' port and baud rate of the cable, and the port of the modem. OK saves them in Config.xml and
''' connects to the site again.
''' </summary>
Friend Class frmNetworkSetup
    Inherits modMain.ConnectionForm

    Private ReadOnly m_arrayTransports() As Utilities.TransportDevices = {Utilities.TransportDevices.LocalSerial, Utilities.TransportDevices.RemoteSerial, Utilities.TransportDevices.Internet}
    Private ReadOnly m_arrayBaudRates() As Integer = {9600, 19200, 38400, 57600, 115200}

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmNetworkSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Language("COMMON_Network_Setup")
        lblConnection.Text = Language("COMMON_Connection_Type")
        lblPort.Text = Language("COMMON_Port")
        lblBaudRate.Text = Language("COMMON_Baud_Rate")
        lblModem.Text = Language("COMMON_Modem_Port")
        btnOk.Text = Language("COMMON_OK")
        btnCancel.Text = Language("COMMON_Cancel")

        cmbConnection.Items.Clear()
        cmbConnection.Items.AddRange({Language("COMMON_Local_Connection"), Language("COMMON_Modem_Connection"), Language("COMMON_Internet_Connection")})
        cmbConnection.SelectedIndex = Math.Max(0, Array.IndexOf(m_arrayTransports, config_set.comm_set.conn_type))

        cmbPort.Items.Clear()
        cmbModem.Items.Clear()
        For Each strPort As String In SerialPort.GetPortNames()
            cmbPort.Items.Add(strPort)
            cmbModem.Items.Add(strPort)
        Next
        cmbPort.Text = config_set.comm_set.port_name
        cmbModem.Text = config_set.comm_set.modem_name

        cmbBaudRate.Items.Clear()
        For Each intRate As Integer In m_arrayBaudRates
            cmbBaudRate.Items.Add(intRate.ToString)
        Next
        cmbBaudRate.Text = If(config_set.comm_set.baud_rate > 0, config_set.comm_set.baud_rate.ToString, "9600")
    End Sub

    Private Sub cmbConnection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbConnection.SelectedIndexChanged
        ' The cable takes a port and a baud rate, the modem its port; the internet neither.
        cmbPort.Enabled = (cmbConnection.SelectedIndex = 0)
        cmbBaudRate.Enabled = (cmbConnection.SelectedIndex = 0)
        cmbModem.Enabled = (cmbConnection.SelectedIndex = 1)
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim newType As Utilities.TransportDevices = m_arrayTransports(Math.Max(0, cmbConnection.SelectedIndex))
        config_set.comm_set.port_name = cmbPort.Text.Trim
        config_set.comm_set.baud_rate = CInt(Val(cmbBaudRate.Text))
        config_set.comm_set.modem_name = cmbModem.Text.Trim
        Me.Close()
        ' A new connection type goes through the site, which drops the open link, switches and
        ' opens the new type's farm list (the form it reopens once the link is down); a switch the
        ' user cancels keeps the form of the type in use.
        If newType <> config_set.comm_set.conn_type Then
            Dim previousForm As ConnectionFormsType = NextConnectionFormToOpen
            NextConnectionFormToOpen = {ConnectionFormsType.NetworkSetup, ConnectionFormsType.ModemFarmList, ConnectionFormsType.InternetFarmList}(Math.Max(0, cmbConnection.SelectedIndex))
            mySite.ChangeCommunicationDevice(newType, 0)
            If config_set.comm_set.conn_type <> newType Then NextConnectionFormToOpen = previousForm
        Else
            mySite.ConnectToSite()
        End If
        config_set.Save()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
