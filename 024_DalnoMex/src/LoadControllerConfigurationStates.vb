''' <summary>
''' Stages numbered 0 to 5, running from IDLE through four load steps to DONE.
''' </summary>
Public Enum LoadControllerConfigurationStates As Integer
    IDLE = 0
    LOAD_HARDWARE_SETUP
    LOAD_DEVICES_GROUPS_DEFINITION
    LOAD_DEVICE_MAP
    LOAD_INSTALL
    DONE
    ''' <summary>
    ''' The names below are aliases that take the values of the stages above, so they compare equal
    ''' to them.
    ''' </summary>
    DONE_LOAD_CONTROLLER_CONFIG_PROCESS = DONE
    LOAD_CONTROLLER_INSTALL_DATA = LOAD_INSTALL
    LOAD_DEVICES_GROUP = LOAD_DEVICES_GROUPS_DEFINITION
    LOAD_DEVICES_MAP = LOAD_DEVICE_MAP
    LOAD_SYSTEM_CONFIG = LOAD_HARDWARE_SETUP
    NO_LOAD_CONFIG_PROCESS = IDLE
End Enum
