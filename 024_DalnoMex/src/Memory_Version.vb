''' <summary>
''' Each value equals the number in its name, 1 to 30; NONE is a zeroed Memory_Version.
''' </summary>
Public Enum Memory_Version As Integer
    NONE = 0
    VER1 = 1
    VER2
    VER3
    VER4
    VER5
    VER6
    VER7
    VER8
    VER9
    VER10
    VER11
    VER12
    VER13
    VER14
    VER15
    VER16
    VER17
    VER18
    VER19
    VER20
    VER21
    VER22
    VER23
    VER24
    VER25
    VER26
    VER27
    VER28
    VER29
    VER30
End Enum
