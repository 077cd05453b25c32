''' <summary>
''' Kinds of analog output, numbered explicitly 0 to 4, with None as 0.
''' </summary>
Public Enum AnalogOutput
    None = 0
    VariableFan = 1
    Light = 2
    VariableHeat = 3
    VariableFan2 = 4
End Enum
