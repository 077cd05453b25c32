''' <summary>
''' Six drive types held in a byte and numbered 0 to 5 in declaration order.
''' </summary>
Public Enum JalberaDriveTypes As Byte
    VX51HR = 0
    VX51HO '= 1
    VX51HE ' = 2
    VX55HO '= 3
    VX55HR '= 4
    VX55HE '= 5
End Enum
