' Fetches chip account data from a web server in two HTTP requests that share one cookie
' container. The Mode=0 request returns XML with a KEY, which the native EncodeMD5String routine
' combines with the password; the Mode=1 request then sends the user and that result, and its XML
' reply is kept in m_XMLData. Item and Count read the ICHIP elements of that stored document, with
' Item turning one element's attributes into a ChipData by position. Every failure overwrites a
' single error object exposed through ErrorInfo, so only the most recent failure can be read
' there.
Imports VelvonoNetProtocol
Imports System.Net
Imports System.IO

'HttpWebRequest request; represents the connection to the ichip server
'HttpWebResponse response; represents the connection response from the server after the connection was established
'XmlDocument m_xmlDoc; the response from the server - the chip file is in xml format

Public Class cInternetConnection

    ''' <summary>
    ''' Holds whichever server reply was loaded last; it is created empty in the constructor, so
    ''' Count is 0 until GetAll loads a reply.
    ''' </summary>
    Private m_XMLData As System.Xml.XmlDocument
    Private request As HttpWebRequest
    Private response As HttpWebResponse
    Private reader As StreamReader
    Private chip_data As String

    ''' <summary>
    ''' One error object shared by every member; each failure replaces its function name, code and
    ''' description.
    ''' </summary>
    Private m_objError As New CommunicarionErrorInfo("cInternetConnection")

    ' check the code from c++ DLL
    Public Declare Sub EncodeMD5String Lib "MD5Dll" (ByVal RandStr As String, _
                    ByVal UserInput As String, ByVal MD5Result As String)


    'Compute the MD5 value of the key received from the server together with the
    'user input "Password". The result is sent as the "Pass" value of the request.


    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    ' only hce metod that enable the class to access a information from the internet
    Public Function GetAll(ByVal strUser As String, ByVal strPwd As String, ByVal strURL As String) As Boolean
        Dim Succeeded As Boolean = True
        Dim request_url As String
        Dim strEncodeResult As String
        Dim strRandKey As String

        ' The URL is recorded before any request, so every error raised during this call carries
        ' it.
        m_objError.URL = strURL

        ' Sharing one container means any cookies set by the Mode=0 reply are sent again with the
        ' Mode=1 request.
        Dim myContainer As CookieContainer = New CookieContainer

        ' The query string is appended directly, so strURL is expected to carry no query of its
        ' own.
        request_url = strURL & "?Mode=0"
        Try
            request = DirectCast(WebRequest.Create(request_url), System.Net.HttpWebRequest)
            request.CookieContainer = myContainer
            response = DirectCast(request.GetResponse(), System.Net.HttpWebResponse)
            ' The response is closed even when Load throws; that exception then reaches the outer
            ' Catch and is reported as a failed connection.
            Try
                m_XMLData.Load(response.GetResponseStream())
            Finally
                response.Close()
            End Try

        Catch Ex As Exception
            SetError("GetAll", CommunicationErrorCodes.CE_InternetFaildToConnectToServer, Ex.ToString)
            Return False
        End Try

        ' Checked before indexing, so a reply without KEY gives a general error rather than an
        ' exception.
        If m_XMLData.GetElementsByTagName("KEY").Count = 0 Then
            SetError("GetAll", CommunicationErrorCodes.CE_InternetGeneralError, "KEY element missing from server response")
            Return False
        End If
        strRandKey = m_XMLData.GetElementsByTagName("KEY")(0).InnerXml
        ' Reserves 32 characters for the routine's result, the length of an MD5 digest written as
        ' hex; that text becomes the Pass value below.
        strEncodeResult = New String(vbNullChar, 32)
        EncodeMD5String(strRandKey, strPwd, strEncodeResult)

        ' The user name is escaped for the query string; the encoded result is appended as it is.
        request_url = strURL & "?Mode=1&User=" & Uri.EscapeDataString(strUser) & "&Pass=" & strEncodeResult
        Try
            request = DirectCast(WebRequest.Create(request_url), System.Net.HttpWebRequest)
            request.CookieContainer = myContainer

            ' A failure of the second request gets its own code, separate from a failure to reach
            ' the server at all.
            Try
                response = DirectCast(request.GetResponse(), System.Net.HttpWebResponse)
            Catch Ex As Exception
                SetError("GetAll", CommunicationErrorCodes.CE_InternetFaildToGetAccountInfo, Ex.ToString)
                Return False
            End Try

            Try
                m_XMLData.Load(response.GetResponseStream())
            Finally
                response.Close()
            End Try
            chip_data = m_XMLData.InnerXml
            ' The server reports a refused login as an ERROR element; its text becomes the error
            ' description, while m_XMLData keeps the error reply.
            If m_XMLData.GetElementsByTagName("ERROR").Count > 0 Then
                SetError("GetAll", CommunicationErrorCodes.CE_InternetAccountAccessError, m_XMLData.GetElementsByTagName("ERROR")(0).InnerText)
                Return False
            End If

            Return True

        Catch Ex As Xml.XmlException
            SetError("GetAll", CommunicationErrorCodes.CE_InternetGeneralError, Ex.ToString)
            Return False
        Catch Ex As Exception
            SetError("GetAll", CommunicationErrorCodes.CE_InternetGeneralError, Ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Zero-based: with three ICHIP elements, Index 0 to 2 return data, while Index 3 or any
    ''' negative index returns Nothing without setting an error.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As ChipData
        Get
            Try
                Dim ObjNodeList As System.Xml.XmlNodeList
                Dim objNode As System.Xml.XmlNode
                Dim ObjChipData As ChipData

                ObjNodeList = m_XMLData.GetElementsByTagName("ICHIP")

                If Index < 0 Then Return Nothing
                If ObjNodeList.Count = 0 Then Return Nothing
                If ObjNodeList.Count - 1 < Index Then Return Nothing

                objNode = ObjNodeList(Index)
                ObjChipData = New ChipData
                ' Attributes are read by position, so an element with fewer than 13 attributes
                ' throws here and Item returns Nothing after recording the error.
                ObjChipData.SetChipData(objNode.Attributes)

                Return ObjChipData

            Catch Ex As Exception
                SetError("Item", CommunicationErrorCodes.CE_InternetGeneralError, Ex.ToString)
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns -1 only when reading the document throws, so it can be told apart from a document
    ''' that has no ICHIP elements.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Try
                Dim ObjNodeList As System.Xml.XmlNodeList

                ObjNodeList = m_XMLData.GetElementsByTagName("ICHIP")
                Return ObjNodeList.Count
            Catch ex As Exception
                SetError("Count", CommunicationErrorCodes.CE_InternetGeneralError, ex.ToString)
                Return -1
            End Try
        End Get
    End Property

    Public ReadOnly Property ErrorInfo() As CommunicarionErrorInfo
        Get

            Return m_objError

        End Get
    End Property

    Private Sub Class_Initialize_Renamed()
        m_XMLData = New System.Xml.XmlDocument
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_XMLData = Nothing
    End Sub

    ''' <summary>
    ''' All three fields are replaced together, and a call without a description clears the previous
    ''' one.
    ''' </summary>
    Private Sub SetError(ByVal FunctionName As String, ByVal ErrorCode As CommunicationErrorCodes, Optional ByVal ErrorDescription As String = "")
        m_objError.FunctionName = FunctionName
        m_objError.ErrorCode = ErrorCode
        m_objError.ErrorDescription = ErrorDescription
    End Sub

End Class

''' <summary>
''' Read-only snapshot of one ICHIP element; its values stay at their defaults until SetChipData
''' fills them, and only code in the same assembly can call that.
''' </summary>
Public Class ChipData
    Private m_strSN As String
    Private m_strHSTN As String
    Private m_blnONLINE As Boolean
    Private m_strWWW As String
    Private m_strLATI As String
    Private m_strLTCP1 As String
    Private m_strLTCP2 As String
    Private m_strSNET As String
    Private m_strConDisTime As String
    Private m_blnSNETConnected As Boolean
    Private m_blnLATIConnected As Boolean
    Private m_lngTZOffset As Integer
    Private m_IP As String
    Public Sub New()
    End Sub


    'Serial Number of the chip
    'ONLINE - boolean 1=CHIP AVAILABLE
    'HostName- could be empty
    'WebsiteURL 
    'HOME (iChip) URL
    'LTCP1 - URL
    'LTCP2 - URL
    'SNET URL
    'last connection disconnection date and time (string 30 char)
    'Boolean - is chip connected to the SNET server
    'Boolean - is chip connected to the LATI server
    'TimeZoneOffset - GM TIME

    'IP (not in use)

    Public ReadOnly Property SerialNumber() As String
        Get

            Return m_strSN

        End Get
    End Property

    Public ReadOnly Property ONLINE() As Boolean
        Get

            Return m_blnONLINE

        End Get
    End Property

    Public ReadOnly Property HostName() As String
        Get

            Return m_strHSTN

        End Get
    End Property

    Public ReadOnly Property WebAddress() As String
        Get

            Return m_strWWW

        End Get
    End Property

    Public ReadOnly Property LATIAddress() As String
        Get

            Return m_strLATI

        End Get
    End Property

    Public ReadOnly Property LTCP1Address() As String
        Get

            Return m_strLTCP1

        End Get
    End Property

    Public ReadOnly Property LTCP2Address() As String
        Get

            Return m_strLTCP2

        End Get
    End Property

    Public ReadOnly Property SNETAddress() As String
        Get

            Return m_strSNET

        End Get
    End Property

    Public ReadOnly Property ConDisTime() As String
        Get

            Return m_strConDisTime

        End Get
    End Property

    Public ReadOnly Property SNETConnected() As Boolean
        Get

            Return m_blnSNETConnected

        End Get
    End Property

    Public ReadOnly Property LATIConnected() As Boolean
        Get

            Return m_blnLATIConnected

        End Get
    End Property

    Public ReadOnly Property TZOffset() As Integer
        Get

            Return m_lngTZOffset

        End Get
    End Property

    Public ReadOnly Property IP() As String
        Get

            Return m_IP

        End Get
    End Property

    ''' <summary>
    ''' Values are taken in attribute order, not by attribute name, so the server must send them in
    ''' this order. CBool accepts "1" and "0" as well as "True" and "False", and any other text,
    ''' like non-numeric text passed to CInt, throws back to the caller.
    ''' </summary>
    Friend Sub SetChipData(ByVal objAttr As System.Xml.XmlAttributeCollection)
        m_strSN = objAttr.Item(0).InnerText
        m_strHSTN = objAttr.Item(1).InnerText
        m_blnONLINE = CBool(objAttr.Item(2).InnerText)
        m_strWWW = objAttr.Item(3).InnerText
        m_strLATI = objAttr.Item(4).InnerText
        m_strLTCP1 = objAttr.Item(5).InnerText
        m_strLTCP2 = objAttr.Item(6).InnerText
        m_strSNET = objAttr.Item(7).InnerText
        m_strConDisTime = objAttr.Item(8).InnerText
        m_blnSNETConnected = CBool(objAttr.Item(9).InnerText)
        m_blnLATIConnected = CBool(objAttr.Item(10).InnerText)
        m_lngTZOffset = CInt(objAttr.Item(11).InnerText)
        m_IP = objAttr.Item(12).InnerText
    End Sub
End Class
