''' <summary>
''' Plain record of Int16 and Byte fields; its two-element _Exit array exists only after Initialize
''' runs.
''' </summary>
Friend Structure NaturalCurtain_Struct


    Public Day As Int16
    Public _On As Int16
    Public Off As Int16
    Public Curtains_Min As Byte
    Public Curtains_Max As Byte
    <VBFixedArray(1)> Public _Exit() As Byte

    Public Sub Initialize()

        ReDim _Exit(1)

    End Sub

End Structure
