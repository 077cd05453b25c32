' GetIChipData asks cInternetConnection for every chip of the account, then scans them for the
' requested serial number. The first matching chip decides the outcome: it must be online, must
' not be SNET-connected and must have an LTCP1 address, which is then split into IP and port.
' Every failure returns False with a code left in ErrorInfo, whose context fields (connection
' type, serial, account, URL) are refreshed on each call.
Imports System.Net

''' <summary>
''' Finds an iChip in its internet account (through cInternetConnection) and gives the address and
''' port of its LTCP1 listener ("address:port"), which the Internet transporter connects to.
''' </summary>
Public Class clsIchip

    Private m_objError As New CommunicarionErrorInfo("clsIchip")

    Public ReadOnly Property ErrorInfo As CommunicarionErrorInfo
        Get
            Return m_objError
        End Get
    End Property

    Public Function GetIChipData(ByVal IChipSerialNumber As String, ByVal AccountName As String, ByVal AccountPassword As String, ByVal ServerURL As String,
                                 ByRef ServerIpAddress As IPAddress, ByRef PortNumber As Integer) As Boolean
        Dim objConnection As New cInternetConnection
        m_objError.ConnectionType = TransportersType.Internet
        m_objError.InternetDeviceSN = IChipSerialNumber
        m_objError.Account = AccountName
        m_objError.URL = ServerURL

        ' A failed account query passes on the connection object's own error code and description.
        If Not objConnection.GetAll(AccountName, AccountPassword, ServerURL) Then
            m_objError.ErrorCode = objConnection.ErrorInfo.ErrorCode
            m_objError.ErrorDescription = objConnection.ErrorInfo.ErrorDescription
            Return False
        End If

        For Index As Integer = 0 To objConnection.Count - 1
            Dim objChip As ChipData = objConnection(Index)
            ' Null entries and other serials are skipped; a match returns on every path, so later
            ' duplicates are never examined.
            If objChip Is Nothing OrElse objChip.SerialNumber <> IChipSerialNumber Then Continue For

            If Not objChip.ONLINE Then
                SetError(CommunicationErrorCodes.CE_InternetDeviceOffline)
                Return False
            End If
            If objChip.SNETConnected Then
                SetError(CommunicationErrorCodes.CE_InternetSNETConnected)
                Return False
            End If
            If String.IsNullOrEmpty(objChip.LTCP1Address) Then
                SetError(CommunicationErrorCodes.CE_InternetDeviceIPEmpty)
                Return False
            End If
            ' A value without a colon leaves Parts with one element, so Parts(1) throws; a
            ' non-numeric port makes CInt throw. Both are reported as a parsing error with the
            ' exception text.
            Try
                Dim Parts() As String = objChip.LTCP1Address.Split(":"c)
                ServerIpAddress = IPAddress.Parse(Parts(0))
                PortNumber = CInt(Parts(1))
            Catch ex As Exception
                SetError(CommunicationErrorCodes.CE_InternetErrorParsingIChipData, ex.ToString)
                Return False
            End Try
            Return True
        Next

        ' Reached when no chip matches, including when the account holds no chips.
        SetError(CommunicationErrorCodes.CE_InternetDeviceNotFound)
        Return False
    End Function

    ''' <summary>
    ''' The description stays empty unless one is given.
    ''' </summary>
    Private Sub SetError(ByVal ErrorCode As CommunicationErrorCodes, Optional ByVal ErrorDescription As String = "")
        m_objError.FunctionName = "GetIChipData"
        m_objError.ErrorCode = ErrorCode
        m_objError.ErrorDescription = ErrorDescription
    End Sub
End Class
