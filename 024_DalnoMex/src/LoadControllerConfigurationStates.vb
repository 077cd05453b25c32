''' <summary>
''' Values 0 to 5 follow declaration order, so inserting a member renumbers every later state.
''' </summary>
Public Enum LoadControllerConfigurationStates As Integer
    IDLE = 0
    LOAD_HARDWARE_SETUP
    LOAD_DEVICES_GROUPS_DEFINITION
    LOAD_DEVICE_MAP
    LOAD_INSTALL
    DONE
End Enum
