''' <summary>
''' Declares the codes shared by the communication layer: protocol NACK error values, the protocol
''' kinds, and CommunicationErrorCodes for failures. The block after
''' CE_TRANSPORTER_ERROR_CODES_START mirrors the transport-level errors.
''' </summary>
Public Enum ProtocolError
    NackNoError = &H0
    NackShiftOut = &HE
    NackUnknown = &H70
    NackAdd = &H74
    NackRange = &H75
    NackBOF = &H76
    NackTimeout = &H77
    NackID = &H78
    NackHardware = &H79
    NackReadOnly = &H7A
    NackPassword = &H7B
    NackVersion = &H7C
    NackBlock = &H7D
    NackHeader = &H7E
    NackBusy = &H7F
    NackIllegalReq = &H73
    NackChecksum = &H80
    ''' <summary>
    ''' The six names from here on all equal NackNoError (0), so testing against any of them checks
    ''' the same success value; NackIllegalReq (&amp;H73) is listed late but falls between
    ''' NackUnknown and NackAdd in value.
    ''' </summary>
    NONE = NackNoError
    NO_ERROR = NackNoError
    PROTOCOL_OK = NackNoError
    ProtocolErr_NONE = NackNoError
    SUCCESS = NackNoError
    SUCCESSFUL = NackNoError
End Enum

Public Enum Protocols
    NONE
    VelvonoNetProtocol
    RotenNetMultiPortAdapter
    ''' <summary>
    ''' TelvirioNetMultiPortAdapter and GW_Protocol are aliases of RotenNetMultiPortAdapter, so all
    ''' three equal 2 and compare equal.
    ''' </summary>
    TelvirioNetMultiPortAdapter = RotenNetMultiPortAdapter
    GW_Protocol = RotenNetMultiPortAdapter
End Enum

Public Enum CommunicationErrorCodes
    CE_None

    CE_CreatingTransporter
    CE_CreatingProtocol
    CE_CreatingFTP
    CE_ConnectionFailed
    CE_ConnectionAbort
    CE_ConnectionHangedup
    CE_General
    CE_CreatingIntenetDevice
    CE_ReceivingIChipData
    CE_CreatingModemDevice
    CE_CreatingSerialDevice

    ''' <summary>
    ''' The marker value is 12, so CE_ComPortNotExist is 13 and CE_ConnectionAbortedByUser is 28.
    ''' </summary>
    CE_TRANSPORTER_ERROR_CODES_START
    CE_ComPortNotExist
    CE_ComPortAlreadyOpen
    CE_ModemFailedToInit
    CE_ModemConnectionFailedDueToNoCarriar
    CE_ModemConnectionFailedDueToBusy
    CE_ModemConnectionFailedDueToNoDialTone
    CE_ModemConnectionFailedDueToNoAnswer
    CE_ModemConnectionFailedDueToTimeout
    CE_ModemHungupFailed
    CE_ModemGeneralError
    CE_ModemPortAccessDenied
    CE_InternetTimeOut
    CE_InternetSocketClose
    CE_InternetOtherConnectionExist
    CE_InvalidConnectionSetupParameters
    CE_ConnectionAbortedByUser

    CE_InternetDeviceOffline
    CE_InternetDeviceIPEmpty
    CE_InternetSNETConnected
    CE_InternetDeviceNotFound
    CE_InternetIncorrectConnectionParams
    CE_InternetFaildToConnectToServer
    CE_InternetFaildToGetAccountInfo
    CE_InternetAccountAccessError
    CE_InternetGeneralError
    CE_InternetErrorParsingIChipData

    NOERROR = CE_None
End Enum
