''' <summary>
''' Three states: Group_Exist is 0, Group_Not_Exist is 1 and Signal_Not_Define_Yet is 2. Every later
''' name aliases 0 or 1, so a zeroed value reads as existing.
''' </summary>
Public Enum RelayGroupExistingStatus As Integer
    Group_Exist = 0
    Group_Not_Exist
    Signal_Not_Define_Yet
    OK = Group_Exist
    Yes = Group_Exist
    Exist = Group_Exist
    Exists = Group_Exist
    grsExisd = Group_Exist
    if_the_Relay_Exist = Group_Exist
    RelayGroupExist = Group_Exist
    NotExist = Group_Not_Exist
    NotExisting = Group_Not_Exist
    NotExists = Group_Not_Exist
    if_the_Relay_Not_Exist = Group_Not_Exist
    RelayGroupNonExist = Group_Not_Exist
End Enum
