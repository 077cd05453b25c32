''' <summary>
''' Names the two controller sub-types: AC_BROILER as 0 and AC_PULLET as 1.
''' </summary>
Public Enum ACControllerSubType
    AC_BROILER
    AC_PULLET
End Enum
