''' <summary>
''' State and option enums for validation, loading, collecting and configuration. Their base names
''' number from 0 in declaration order, so an unset value is the first name. That means
''' VALIDATE_DONE and DB_VALIDATE_DONE rather than IDLE or DB_IDLE (both 5), Collect_Complete_OK
''' rather than a failure, and CheckAll.
''' </summary>
Public Enum ControllersValidationStates
    VALIDATE_DONE
    VALIDATE_SUCCEEDED
    VALIDATE_FAILED
    VALIDATE_START
    VALIDATING
    IDLE
End Enum

Public Enum ConfigurationType
    Hardware
    Program
    IOMap
    Global_configuration
    HardwareSetup = Hardware
    System = Hardware
    SystemConfigurationType = Hardware
    Program_Config = Program
    ProgramConfig = Program
    Setup = Program
    IOMapType = IOMap
End Enum

Public Enum ControllerInfoCheckLevel
    'Safest level, everything must be the same
    CheckAll

    'Low Level
    CheckTypeOnly
    CheckIDOnly
    CheckMajorOnly

    'Medium Level
    CheckMajorAndMinor
    CheckMajorAndID

    'High Level
    CheckMajorAndMinorAndID

    'Checks for Controls Process Type (Breed)
    CheckProcessTypeDiffOnly
    Nodes
End Enum
Public Enum ControllerLoadingState
    IDLE
    LOADING
    DONE_OK
    DONE_ERROR
End Enum

Public Enum CollectStatus
    Collect_Complete_OK
    Collect_Aborted_By_User
    Collect_Complete_With_Error
    Collect_Faild_General
    Collect_Failed_Network
End Enum

Public Enum DatabaseValidationStates
    DB_VALIDATE_DONE
    DB_VALIDATE_SUCCEEDED
    DB_VALIDATE_FAILED
    DB_VALIDATE_START
    DB_VALIDATING
    DB_IDLE
End Enum
