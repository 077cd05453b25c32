''' <summary>
''' NONE is 0, the Remove_ reasons are 1 and 2, and the Add_ reasons are 3 to 6.
''' </summary>
Public Enum ReasonsForChangingHouseCollectState As Integer
    NONE = 0
    Remove_ControllerNotFoundInScan
    Remove_ByUserFromCollectForm
    Add_ControllerReFoundInScan
    Add_ByUserFromCollectForm
    Add_NewConroller
    Add_ByDefault
End Enum
