''' <summary>
''' Holds two-element Battery and temp arrays plus cycle and set values; call Initialize before
''' using either array.
''' </summary>
Friend Structure EmergencyStatus_Struct
    Public Sub Initialize()
        ReDim Battery(1), temp(1)
    End Sub
    <VBFixedArray(1)> Public Battery() As Byte
    Public Cycle_On As Short
    Public Cycle_Off As Short
    Public P_Set As Single
    <VBFixedArray(1)> Public temp() As Single
End Structure
