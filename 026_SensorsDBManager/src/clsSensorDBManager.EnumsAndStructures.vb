' Declares the nested enumerations and structures that clsSensorDBManager uses for sensor
' descriptions, sensor readings, upload state tracking, server and database error codes, and log
' selection. No methods or class fields are here, only type declarations.
Imports System.Data.SqlClient
Imports SensorsDBManager.DataTablesFunctions
Imports SolnoLio.EnumRTDS
Imports SolnoLio
Partial Public Class clsSensorDBManager : Inherits cUnits
    ''' <summary>
    ''' Members take implicit values from 0, so Text is 0 and WindSpeed is 10.
    ''' </summary>
    Private Enum SensorUnitType
        Text
        Temperature
        Weight
        Pressure
        Length
        Capacity
        Time
        Percent
        Digital
        Number
        WindSpeed
    End Enum

    Private Structure structSensorDescription
        Dim SensorID As String
        Dim SensorName As String
        Dim SensorType As Integer
        Dim SenorUnitType As Integer
    End Structure

    Private Structure structSensorReadDetails
        Dim TagID As String
        Dim GrowthDay As Integer
        ''' <summary>
        ''' Typed As Object, so it can hold a reading of any type.
        ''' </summary>
        Dim Value As Object
        Dim RTime As String
        Dim ControllerID As Integer
        Dim FarmID As String
        Dim HouseID As Integer
        Dim FlockID As Integer
        Dim RDate As Date
    End Structure

    Private Structure structTableSensorsInProcessData
        Dim ControllerType As Integer
        Dim ControllerID As Integer
        Dim ControllerVersion As String
        Dim TableSensorsToProcess As DataTable
        Dim Flock As Integer
        ''' <summary>
        ''' Unsigned, so its range is 0 to 4294967295 and it cannot be negative.
        ''' </summary>
        Dim TableSignature As UInteger
    End Structure

    ''' <summary>
    ''' Values run implicitly from IDLE = 0 to ABORT = 6, in declaration order.
    ''' </summary>
    Private Enum RealTimeUploadStates
        IDLE
        START_REALTIME_TAGS_UPLAOD_PROCESS
        INSERT_REALTIME_TAGS_TO_SERVER
        START_ALARMS_UPLOAD_PROCESS
        UPDATE_REALTIME_ALARMS_IN_SERVER
        IN_PROCESS
        ABORT
    End Enum

    Private Enum DB_Scheme_Versions
        Base
        LastSensorsDownloadFromDB
        VersionsInfoDownloadFromDB
    End Enum

    Private Enum WCFResponseOption
        WCFIPAddressNotFound
        WCFEndpointNotFound
        WCFInterfaceFunctionNotSupportedAtRemoteError
        WCFInterfaceCallError
        WCFAtServerReturnError
        WCFErrorData
        WCFResponseOK
    End Enum

    ''' <summary>
    ''' Database and account failures occupy -1006 to -1000 and interface failures -804 to -800.
    ''' Because each value is explicit, declaration order does not affect the numbers: Err_Data is
    ''' -803 even though it is listed before -804.
    ''' </summary>
    Private Enum WCFAndDBErrorCodes
        Err_OpenDBConnectionFailed = -1006
        Err_AccountNameNotFound = -1005
        Err_AccountWrongPwd = -1004
        Err_AccountNameAndPwdNotFound = -1003
        Err_AccountIDNotFound = -1002
        Err_ExecuteSPFailed = -1001
        Err_General = -1000
        Err_Data = -803
        Err_WrongAddress = -804
        Err_EndPointNotFound = -802
        Err_ActionNotSupported = -801
        Err_InterfaceCall = -800
        Err_None = 0
    End Enum

    Public Enum LogOptions
        LogServiceRgistrationProcess = 0
        LogRealTimeUploadProcess
        LogAlarmsUploadProcess
        LogTagsUploadProcess
    End Enum

    Public Enum ServerTablesTamplates
        Tags
        RealTimeTags
        Alarms
        RealTimeAlarms
        TagsMetaData
        ''' <summary>
        ''' This is an alias, so ALARMS_TABLE and Alarms both equal 2.
        ''' </summary>
        ALARMS_TABLE = Alarms
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so a variable left at its default of 0 matches no member.
    ''' </summary>
    Friend Enum SetTagsOptions
        Accounts = 1
        ForgetPassword = 2
        Houses = 3
        Register = 4
        TemperatureHistory = 5
        Tags = 6
        TagDiscription = 7
        RealTimeTag = 8
        Alarms = 9
        RealTimeAlarms = 10
    End Enum

    ''' <summary>
    ''' IDLE is 0 and the rest follow implicitly, ending with DONE = 4.
    ''' </summary>
    Friend Enum UploadStates
        IDLE = 0
        [START]
        IN_PROCESS
        ABORT
        DONE
    End Enum

    ''' <summary>
    ''' Level of a WEBConfig log line, written in the house field of the log (OK leaves it out).
    ''' </summary>
    Friend Enum ERRORLEVELS As Byte
        OK = 0
        ''' <summary>
        ''' Takes the implicit value 1.
        ''' </summary>
        FATALERROR
    End Enum


End Class
