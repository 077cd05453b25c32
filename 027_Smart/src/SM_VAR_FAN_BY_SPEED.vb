''' <summary>
''' Holds single-precision settings and two Short arrays that stay Nothing until initialize sizes
''' each to five elements, indices 0 to 4.
''' </summary>
Public Structure SM_VAR_FAN_BY_SPEED
    Public Diff, Band_Width As Single
    Public MV_Off As Single
    Public Volt_Min, Volt_Max As Single
    Public min(), max() As Short
    Public MV_FromDay As Short

    Sub initialize()
        ReDim min(4) : ReDim max(4)
    End Sub
End Structure
