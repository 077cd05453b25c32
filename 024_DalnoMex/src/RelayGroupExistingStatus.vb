''' <summary>
''' Group_Exist is 0, so a zeroed value reads as existing.
''' </summary>
Public Enum RelayGroupExistingStatus As Integer
    Group_Exist = 0
    Group_Not_Exist
End Enum
